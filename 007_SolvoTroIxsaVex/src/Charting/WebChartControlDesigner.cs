/*
 * Design-time support for the VBChartWeb web control. It offers five verbs, and each opens a
 * designer dialog on the control's Chart and reports a component change when the dialog returns
 * OK. It also marks the control as in design time and gives it a reference back to this designer.
 * It hides the standard style properties, and shows the base design-time HTML only when the
 * control holds a chart.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Collections;
using System.Windows.Forms;
using System.Drawing;
using System.IO;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.Design;
using System.Web.UI.Design.WebControls;
using System.Web.UI.HtmlControls;
using SolvoTro.IxsaVex;
using SolvoTro.IxsaVex.Charting;
using SolvoTro.IxsaVex.Designer;
using SolvoTro.IxsaVex.Data;

namespace SolvoTro.IxsaVex.Charting
{
    /// <summary>
    /// Summary description for WebChartControlDesigner.
    /// </summary>
    public class WebChartControlDesigner : ControlDesigner
    {
        public WebChartControlDesigner()
        {
        }

        /// <summary>
        /// A new collection is built on each read, holding the verbs in the order of this array.
        /// </summary>
        public override DesignerVerbCollection Verbs
        {
            get
            {
                DesignerVerb[] verbs = {
                    new DesignerVerb("Chart Wizard...", new EventHandler(OnChartWizard)),
                    new DesignerVerb("Chart Designer...", new EventHandler(OnChartDesigner)),
                    new DesignerVerb("Layout Designer...", new EventHandler(OnLayoutDesigner)),
                    new DesignerVerb("Style Designer...", new EventHandler(OnStyleDesigner)),
                    new DesignerVerb("Chart Template Selector...", new EventHandler(OnTemplateSelector))};
        
                return new DesignerVerbCollection(verbs);
            }
        }

        private void OnChartWizard(object sender, System.EventArgs e)
        {
            try
            {
                // The component is cast to VBChartWeb and the wizard edits its Chart;
                // RaiseComponentChanged with a null member and null values only flags the
                // component as modified after OK.
                VBChartWeb ctrl = (VBChartWeb)this.Component;
                SolvoTro.IxsaVex.Designer.VBChartWizard wizard = new SolvoTro.IxsaVex.Designer.VBChartWizard(ctrl.Chart);
                if (DialogResult.OK == wizard.ShowDialog())
                {
                    this.RaiseComponentChanged(null, null, null);
                }
            }

            catch (FileNotFoundException ex)
            {
                if (ex.FileName.Substring(0, "IxsaVexWizard".Length).ToUpper() == "IxsaVexWizard".ToUpper())
                {
                }
                else if (ex.FileName.Substring(0, "VBChartWizard".Length).ToUpper() == "VBChartWizard".ToUpper())
                {
                }
            }

            catch (Exception)
            {
            }
        }

        /// <summary>
        /// Same pattern as the other verbs: open a dialog on ctrl.Chart and raise a change only on
        /// OK; unlike the wizard verb, exceptions here are not caught.
        /// </summary>
        private void OnTemplateSelector(object sender, System.EventArgs e)
        {
            VBChartWeb ctrl = (VBChartWeb)this.Component;
            SolvoTro.IxsaVex.Designer.ChartTemplateSelector designer = new SolvoTro.IxsaVex.Designer.ChartTemplateSelector(ctrl.Chart);
            if (DialogResult.OK == designer.ShowDialog())
            {
                this.RaiseComponentChanged(null, null, null);
            }
        }

        private void OnLayoutDesigner(object sender, System.EventArgs e)
        {
            VBChartWeb ctrl = (VBChartWeb)this.Component;
            SolvoTro.IxsaVex.Designer.ChartLayoutDesigner designer = new SolvoTro.IxsaVex.Designer.ChartLayoutDesigner(ctrl.Chart);
            if (DialogResult.OK == designer.ShowDialog())
            {
                this.RaiseComponentChanged(null, null, null);
            }
        }
	
        private void OnStyleDesigner(object sender, System.EventArgs e)
        {
            VBChartWeb ctrl = (VBChartWeb)this.Component;
            SolvoTro.IxsaVex.Designer.ChartStyleDesigner designer = new SolvoTro.IxsaVex.Designer.ChartStyleDesigner(ctrl.Chart);
            if (DialogResult.OK == designer.ShowDialog())
            {
                this.RaiseComponentChanged(null, null, null);
            }
        }
	
        private void OnChartDesigner(object sender, System.EventArgs e)
        {
            VBChartWeb ctrl = (VBChartWeb)this.Component;
            SolvoTro.IxsaVex.Designer.ChartStartupDesigner designer = new SolvoTro.IxsaVex.Designer.ChartStartupDesigner(ctrl.Chart);
            if (DialogResult.OK == designer.ShowDialog())
            {
                this.RaiseComponentChanged(null, null, null);
            }
        }

        /// <summary>
        /// Base setup must run first, because this.Component returns the component passed to it;
        /// the control then learns it runs in design time and gets this designer as a back
        /// reference.
        /// </summary>
        public override void Initialize(IComponent component)
        {
            base.Initialize(component);
            VBChartWeb ctrl = (VBChartWeb)this.Component;
            ctrl.InDesignTime = true;
            ctrl.controlDesigner = this;
        }

        protected override void PostFilterProperties(System.Collections.IDictionary properties) 
        {
            // These seven style properties are removed from the property list before the base
            // filter runs, so they are not shown for the control.
            properties.Remove("BackColor");
            properties.Remove("BorderColor");
            properties.Remove("BorderStyle");
            properties.Remove("BorderWidth");
            properties.Remove("Font");
            properties.Remove("CssClass");
            properties.Remove("ForeColor");
            base.PostFilterProperties(properties);

            // When CheckForFirstTimeChartStartup returns true, a change is raised so the designer
            // treats the component as modified.
            if (((VBChartWeb)this.Component).CheckForFirstTimeChartStartup() == true)
            {
                this.RaiseComponentChanged(null, null, null);
            }
        }

        public override string GetDesignTimeHtml()
        {
            VBChartWeb theControl = (VBChartWeb)this.Component;
            // A null theChart field makes the designer show a fixed text string instead of the
            // control's rendered HTML.
            if (theControl.theChart != null)
            {
                return base.GetDesignTimeHtml();
            }
            else
            {
                return "Unlicensed copy of VBChartWeb!";
            }
        }
    }
}

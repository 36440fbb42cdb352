/*
 * Gives a property grid a way to open the chart template selector. AccessChartTemplateSelector
 * holds the Chart reference; its converter displays prompt text, and the editor shows the selector
 * form modally for that chart and signals a component change when the form returns OK.
 */
using System;
using System.ComponentModel;
using System.Drawing.Design;
using System.Windows.Forms.Design;
using System.Globalization;

namespace SolvoTro.IxsaVex.Charting
{
	[TypeConverter(typeof(AccessChartTemplateSelectorTypeConverter)), Browsable(true), Description("Access the Style Designer Form.")]
	public class AccessChartTemplateSelector
	{
		/// <summary>
		/// The selector form receives this chart, and EditValue reads it again after the dialog, so
		/// it must be set before editing.
		/// </summary>
		private Chart propChart = null;

		internal Chart Chart
		{
			get
			{
				return propChart;
			}
			set
			{
				propChart = value;
			}
		}

		/// <summary>
		/// Constructor for AccessChartTemplateSelector.
		/// </summary>
		public AccessChartTemplateSelector() : base()
		{
		}
	}

	internal class AccessChartTemplateSelectorTypeConverter : TypeConverter
	{
		public override object ConvertTo(ITypeDescriptorContext pContext, CultureInfo pCulture, object pValue, Type pDestinationType)
		{

			// Only string requests get the prompt; everything else goes to the base converter.
			if (pDestinationType == typeof(string))
			{
				return "Click for Style Designer form";
			}

			return base.ConvertTo(pContext, pCulture, pValue, pDestinationType);
		}

	}

	internal class AccessChartTemplateSelectorEditor : UITypeEditor
	{
		public AccessChartTemplateSelectorEditor() : base()
		{
		}

		public override UITypeEditorEditStyle GetEditStyle(ITypeDescriptorContext context)
		{

			if (context != null && context.Instance != null)
			{
				return UITypeEditorEditStyle.Modal;
			}
			return base.GetEditStyle(context);
		}

		public override object EditValue(ITypeDescriptorContext context, IServiceProvider provider, object value)
		{
			IWindowsFormsEditorService edSvc = (IWindowsFormsEditorService)provider.GetService(typeof(IWindowsFormsEditorService));

			if (edSvc != null)
			{
				AccessChartTemplateSelector testGS = (AccessChartTemplateSelector)value;

				// A new form is built each time the editor runs.
				SolvoTro.IxsaVex.Designer.ChartTemplateSelector form = new SolvoTro.IxsaVex.Designer.ChartTemplateSelector(testGS.Chart);

				System.Windows.Forms.DialogResult dlgRes = edSvc.ShowDialog(form);

				if (dlgRes == System.Windows.Forms.DialogResult.OK)
				{
					// Raises ComponentChanged so the designer treats the component as modified.
					context.OnComponentChanged();
				}

				testGS.Chart.UnselectChartObject(true);
			}

			return value;
		}
	}

}

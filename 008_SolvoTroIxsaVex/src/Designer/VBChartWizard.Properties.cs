/*
 * Exposes the wizard's flags as properties over backing fields, fixes its default window size and
 * registry section name, releases its components on disposal, and can also run the wizard as a
 * standalone Windows Forms application.
 */
using System;
using System.Windows;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Design;

namespace SolvoTro.IxsaVex.Designer {
    public partial class VBChartWizard : WizardBaseChartDesigner {
        private bool Redraw {
            get { return _redraw; }
            set { _redraw = value; }
        }
        private bool RedrawPaint {
            get { return _redrawPaint; }
            set { _redrawPaint = value; }
        }
        public bool DefaultLoad {
            get { return defaultLoad; }
            set { defaultLoad = value; }
        }

        public bool IsCustomValue {
            get { return isCustomValue; }
            set { isCustomValue = value; }
        }    

        /// <summary>
        /// Gives a newly created wizard a starting size of 600 by 400 pixels.
        /// </summary>
        protected override System.Drawing.Size DefaultSize {
            get { return new System.Drawing.Size(600, 400); }
        }

        internal bool IsWizardAsApplication {
            get { return isWizardAsApplication; }
            set { isWizardAsApplication = value; }
        }

        /// <summary>
        /// Returns the same constant section name on every call.
        /// </summary>
        protected override string GetRegistrySectionName() {
            return "ChartTemplateSelector";
        }
        /// <summary>
        /// Frees the components container only when disposing is true and it exists; base disposal
        /// runs in every case.
        /// </summary>
        protected override void Dispose( bool disposing ) {
            if( disposing ) {
                if( components != null ) {
                    components.Dispose();
                }
            }
            base.Dispose( disposing );
        }
        /// <summary>
        /// Windows Forms needs a single-threaded apartment; Application.Run blocks until the wizard
        /// window closes.
        /// </summary>
        [STAThread]
        static void Main() {
            System.Windows.Forms.Application.Run( new VBChartWizard() );
        }
    }
}

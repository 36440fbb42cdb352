/*
 * Lets a property grid launch the chart wizard for a chart. AccessWizardDesigner holds the Chart,
 * the converter shows a prompt, and the editor opens the wizard modally. Unlike the other editors
 * here, any exception while building or showing the wizard is caught and the value returned
 * unchanged.
 */
using System;
using System.ComponentModel;
using System.Drawing.Design;
using System.Windows.Forms.Design;
using System.Globalization;
using System.IO;

namespace SolvoTro.IxsaVex.Charting
{
	[TypeConverter(typeof(AccessWizardDesignerTypeConverter)), Browsable(true), Description("Access the Chart Wizard.")]
	public class AccessWizardDesigner
	{
		/// <summary>
		/// Passed unchanged to the wizard form's constructor.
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
	}

	internal class AccessWizardDesignerTypeConverter : TypeConverter
	{
		public override object ConvertTo(ITypeDescriptorContext pContext, CultureInfo pCulture, object pValue, Type pDestinationType)
		{

			if (pDestinationType == typeof(string))
			{
				return "Click for Chart Wizard";
			}

			return base.ConvertTo(pContext, pCulture, pValue, pDestinationType);
		}

	}

	public class AccessWizardDesignerEditor : UITypeEditor
	{
		public AccessWizardDesignerEditor()
		{
		}

		public override UITypeEditorEditStyle GetEditStyle(ITypeDescriptorContext context)
		{
			// Modal edit style only when both the context and its instance exist.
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
				// Cast, form creation, dialog, change notice and unselect all sit in this try, so
				// a failure in any step ends the edit.
				try
				{
					AccessWizardDesigner testGS = (AccessWizardDesigner)value;

					SolvoTro.IxsaVex.Designer.VBChartWizard form = new SolvoTro.IxsaVex.Designer.VBChartWizard(testGS.Chart);
					System.Windows.Forms.DialogResult dlgRes = edSvc.ShowDialog(form);

					if (dlgRes == System.Windows.Forms.DialogResult.OK)
					{
						context.OnComponentChanged();
					}

					testGS.Chart.UnselectChartObject(true);
				}
				catch (FileNotFoundException ex)
				{
					// Both matched missing-file prefixes and any other FileNotFoundException end
					// the same way: nothing is reported.
					if (ex.FileName != null && ex.FileName.StartsWith("IxsaVexWizard", StringComparison.OrdinalIgnoreCase))
					{
						// return silently
					}
					else if (ex.FileName != null && ex.FileName.StartsWith("VBChartWizard", StringComparison.OrdinalIgnoreCase))
					{
						// return silently
					}
				}
				catch (Exception )
				{
				}
			}

			// Returned even after a caught exception, leaving the property as it was.
			return value;
		}
	}

}

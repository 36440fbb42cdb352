/*
 * Lets a property grid open the chart designer form. AccessChartStartupDesigner holds the Chart;
 * the converter shows a fixed prompt instead of a value, and the editor opens the form as a modal
 * dialog on that chart and returns the same object.
 */
using System;
using System.ComponentModel;
using System.Drawing.Design;
using System.Windows.Forms.Design;
using System.Globalization;

namespace SolvoTro.IxsaVex.Charting
{
	[TypeConverter(typeof(AccessChartStartupDesignerTypeConverter)), Browsable(true), Description("Access the Chart Designer Form.")]
	public class AccessChartStartupDesigner
	{
		private Chart propChart = null;

		internal Chart Chart
		{
			get
			{
				return propChart;
			}
			set
			{
				// Whatever chart is set here is passed as-is to the form's constructor.
				propChart = value;
			}
		}

		/// <summary>
		/// Constructor for AccessChartStartupDesigner.
		/// </summary>
		public AccessChartStartupDesigner() : base()
		{
		}
	}

	internal class AccessChartStartupDesignerTypeConverter : TypeConverter
	{
		public override object ConvertTo(ITypeDescriptorContext pContext, CultureInfo pCulture, object pValue, Type pDestinationType)
		{

			if (pDestinationType == typeof(string))
			{
				return "Click for Chart Designer form";
			}

			// Non-string targets use the default conversion.
			return base.ConvertTo(pContext, pCulture, pValue, pDestinationType);
		}

	}

	internal class AccessChartStartupDesignerEditor : UITypeEditor
	{
		public AccessChartStartupDesignerEditor() : base()
		{
		}

		public override UITypeEditorEditStyle GetEditStyle(ITypeDescriptorContext context)
		{

			if (context != null && context.Instance != null)
			{
				return UITypeEditorEditStyle.Modal;
			}
			// Without a context or instance the base edit style applies.
			return base.GetEditStyle(context);
		}

		public override object EditValue(ITypeDescriptorContext context, IServiceProvider provider, object value)
		{
			// If the host supplies no editor service, no form is shown and the value comes back
			// untouched.
			IWindowsFormsEditorService edSvc = (IWindowsFormsEditorService)provider.GetService(typeof(IWindowsFormsEditorService));

			if (edSvc != null)
			{
				AccessChartStartupDesigner testGS = (AccessChartStartupDesigner)value;

				SolvoTro.IxsaVex.Designer.ChartStartupDesigner form = new SolvoTro.IxsaVex.Designer.ChartStartupDesigner(testGS.Chart);

				System.Windows.Forms.DialogResult dlgRes = edSvc.ShowDialog(form);

				if (dlgRes == System.Windows.Forms.DialogResult.OK)
				{
					// Only an OK result raises the change notification.
					context.OnComponentChanged();
				}

				testGS.Chart.UnselectChartObject(true);
			}

			return value;
		}
	}

}

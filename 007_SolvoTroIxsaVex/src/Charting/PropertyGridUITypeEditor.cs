/*
 * Modal UITypeEditor that opens a PropertyGridForm over the property's current value so its
 * members can be edited in a grid.
 */
using System;
using System.Drawing.Design;
using System.CodeDom;
using System.Windows.Forms;
using System.Windows.Forms.Design;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// Summary description for PropertyGridUITypeEditor.
	/// </summary>
	public class PropertyGridUITypeEditor : UITypeEditor
	{
		private IWindowsFormsEditorService fEdSvc = null;

		public override UITypeEditorEditStyle GetEditStyle(System.ComponentModel.ITypeDescriptorContext pContext)
		{
			// Modal editing is offered only when there is a context with a target instance;
			// otherwise the base style applies.
			if (pContext != null && pContext.Instance != null)
			{
				return UITypeEditorEditStyle.Modal;
			}

			return base.GetEditStyle(pContext);
		}

		public override Object EditValue(System.ComponentModel.ITypeDescriptorContext pContext, IServiceProvider pProvider, Object pValue)
		{
			if (pContext != null && pContext.Instance != null && pProvider != null)
			{
				try
				{
					fEdSvc = (IWindowsFormsEditorService)pProvider.GetService(typeof(IWindowsFormsEditorService));

					if (fEdSvc != null)
					{
						PropertyGridForm f = new PropertyGridForm();

						// Fills the {0} and {1} placeholders of the form's caption with the
						// property name and the value's class name.
						f.Text = String.Format(f.Text, pContext.PropertyDescriptor.Name, pValue.GetType().Name);

						f.propertyGrid1.SelectedObject = pValue;
						f.context = pContext;
						// The grid edits pValue in place, so Changing is raised before the dialog
						// opens, and Changed follows however it closes.
						pContext.OnComponentChanging();
						if (f.ShowDialog() == DialogResult.OK)
						{
							pValue = f.propertyGrid1.SelectedObject;
						}
						pContext.OnComponentChanged();
					}
				}
				finally
				{
					// The editor service is only checked for presence; the field is cleared
					// whether or not the dialog ran.
					fEdSvc = null;
				}
			}

			// With no context, instance or provider, the value comes back unchanged.
			return pValue;
		}
	}
}

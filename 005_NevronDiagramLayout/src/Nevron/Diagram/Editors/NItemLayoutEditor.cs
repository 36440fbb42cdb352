using System;
using System.ComponentModel;
using System.Drawing.Design;
using System.Windows.Forms;

using Nevron.Editors;
using Nevron.Diagram.Layout;

namespace Nevron.Diagram.Editors
{
	#region NItemLayoutEditor

	/// <summary>
	/// Type editor of an item layout: edits a copy in a property grid and returns it on OK.
	/// </summary>
	public class NItemLayoutEditor : UITypeEditor
	{
		/// <summary>
		/// The editor opens a modal dialog.
		/// </summary>
		public override UITypeEditorEditStyle GetEditStyle(ITypeDescriptorContext context)
		{
			return UITypeEditorEditStyle.Modal;
		}

		/// <summary>
		/// Edits a copy of the item layout; returns the copy on OK and the original value otherwise.
		/// </summary>
		public override object EditValue(ITypeDescriptorContext context, IServiceProvider provider, object value)
		{
			NItemLayout itemLayout = value as NItemLayout;
			if(itemLayout == null)
				return value;

			NItemLayout copy = (NItemLayout)itemLayout.Clone();
			using(NHostableUserControl control = new NHostableUserControl())
			{
				PropertyGrid grid = new PropertyGrid();
				grid.Dock = DockStyle.Fill;
				grid.SelectedObject = copy;
				control.Text = "Item Layout";
				control.Size = new System.Drawing.Size(360, 400);
				control.Controls.Add(grid);

				return control.ShowInHostForm() == DialogResult.OK ? copy : value;
			}
		}
	}

	#endregion
}

// Design-time converters and editors named by the attributes of the chart's properties, in their plainest
// working form: each converter lets the PropertyGrid expand the object, each list editor edits the list's
// items, and each dialog editor opens the chart's own dialog.
using System;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Drawing.Design;
using System.Windows.Forms;
using System.Windows.Forms.Design;

namespace SolvoTro.IxsaVex.Charting
{
	public class ChartConverter : ExpandableObjectConverter { }
	public class BorderConverter : ExpandableObjectConverter { }
	public class CageConverter : ExpandableObjectConverter { }
	public class CageWallConverter : ExpandableObjectConverter { }
	public class GridConverter : ExpandableObjectConverter { }
	public class TextPainterConverter : ExpandableObjectConverter { }
	public class SeriesDrawingConverter : ExpandableObjectConverter { }
	public class ChartDesignersTypeConverter : ExpandableObjectConverter { }
	public class ChartEventWrapperConverter : ExpandableObjectConverter { }
	public class TrendStandardDeviationConverter : ExpandableObjectConverter { }

	/// <summary>Edits a GSAnchorStyles value as a flags list in a drop-down.</summary>
	public class GSAnchorEditor : UITypeEditor
	{
		/// <summary>
		/// DropDown makes the PropertyGrid show an arrow button that calls EditValue when clicked.
		/// </summary>
		public override UITypeEditorEditStyle GetEditStyle(ITypeDescriptorContext context)
		{
			return UITypeEditorEditStyle.DropDown;
		}

		public override object EditValue(ITypeDescriptorContext context, IServiceProvider provider, object value)
		{
			// With no editor service, or a value of another type, the value comes back unchanged
			// and nothing is shown.
			IWindowsFormsEditorService service = provider == null ? null : (IWindowsFormsEditorService)provider.GetService(typeof(IWindowsFormsEditorService));
			if (service == null || !(value is GSAnchorStyles))
				return value;
			CheckedListBox list = new CheckedListBox();
			list.CheckOnClick = true;
			// Only the four sides are offered, and the result is rebuilt from None, so any other
			// bits set in the incoming value are dropped. Example: for Top|Left, Top and Left
			// start checked; unchecking Left returns Top.
			GSAnchorStyles[] sides = { GSAnchorStyles.Top, GSAnchorStyles.Bottom, GSAnchorStyles.Left, GSAnchorStyles.Right };
			foreach (GSAnchorStyles side in sides)
				list.Items.Add(side, ((GSAnchorStyles)value & side) == side);
			// DropDownControl blocks until the drop-down closes, so CheckedItems read afterwards
			// hold the user's final choice.
			service.DropDownControl(list);
			GSAnchorStyles result = GSAnchorStyles.None;
			foreach (GSAnchorStyles side in list.CheckedItems)
				result |= side;
			return result;
		}
	}

	/// <summary>Opens a modal dialog on the value through its PropertyGrid.</summary>
	public class PropDialogEditor : UITypeEditor
	{
		public override UITypeEditorEditStyle GetEditStyle(ITypeDescriptorContext context)
		{
			return UITypeEditorEditStyle.Modal;
		}

		public override object EditValue(ITypeDescriptorContext context, IServiceProvider provider, object value)
		{
			// A null value is returned as is, without opening a dialog.
			if (value == null)
				return value;
			using (Form form = new Form())
			{
				PropertyGrid grid = new PropertyGrid();
				grid.Dock = DockStyle.Fill;
				// The grid edits the object in place and the same reference is returned, so
				// changes stay however the form is closed.
				grid.SelectedObject = value;
				form.Controls.Add(grid);
				form.Text = value.GetType().Name;
				form.ShowDialog();
			}
			return value;
		}
	}

	/// <summary>
	/// These add nothing, so they open the same modal PropertyGrid on their value.
	/// </summary>
	public class RotationEditor : PropDialogEditor { }
	public class TemplateEditor : PropDialogEditor { }
	public class GridTitlesEditor : PropDialogEditor { }

	public class SeriesDrawingListEditor : CollectionEditor
	{
		public SeriesDrawingListEditor(Type type) : base(type) { }
		/// <summary>
		/// The collection editor's Add button creates items of this type.
		/// </summary>
		protected override Type CreateCollectionItemType() { return typeof(SeriesDrawing); }
	}

	public class AxisXListEditor : CollectionEditor
	{
		public AxisXListEditor(Type type) : base(type) { }
		/// <summary>
		/// Same pattern: new items are AxisX.
		/// </summary>
		protected override Type CreateCollectionItemType() { return typeof(AxisX); }
	}

	public class BorderLabelListEditor : CollectionEditor
	{
		public BorderLabelListEditor(Type type) : base(type) { }
		/// <summary>
		/// Same pattern: new items are BorderLabel.
		/// </summary>
		protected override Type CreateCollectionItemType() { return typeof(BorderLabel); }
	}
}

namespace SolvoTro.IxsaVex.Charting.Design
{
	public class BackgroundConverter : ExpandableObjectConverter { }
}

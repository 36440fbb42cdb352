using System.Windows.Forms;
using Nevron.Diagram.Layout;
using Nevron.Diagram;

namespace Nevron.Diagram.WinForm.Components
{
	/// <summary>
	/// Button command. Use it to bring up the tree-layout dialog. The layout will be applied only to the selected nodes.
	/// </summary>
	public class NShowTreeLayoutDialogCommand : NDiagramButtonCommand
	{
		/// <summary>
		/// Range 6, id 114; the trailing ellipsis in the text marks that a dialog opens.
		/// </summary>
		public NShowTreeLayoutDialogCommand():
			base(6,
			114,
			"Tree layout...",
			"Tree layout"
			)
		{
		}


		#region Properties

		
		public override bool Enabled
		{
			get
			{
				// Only the document is checked here; a missing view makes Execute do nothing.
				if(this.m_Commander == null || this.m_Commander.Document == null)
					return false;
				return true;
			}
		}
		#endregion
		#region Command handling

		public override void Execute()
		{
			if(this.m_Commander == null)
				return;

			NDrawingView		pView = this.m_Commander.m_View;
			NDrawingDocument	pDocument = this.m_Commander.Document;
			if(pView == null || pDocument == null)
				return;
			
			// The layout takes the document's resolution and unit so dialog values match the
			// drawing.
			NTreeLayout layout = new NTreeLayout(pDocument);
			layout.Resolution = pDocument.Resolution;
			layout.MeasurementUnit = pDocument.MeasurementUnit;
			// Only the selected nodes are passed; an empty selection is passed as is.
			layout.ShowDialog(pView.Selection.Nodes);
		}
		#endregion
	}
}

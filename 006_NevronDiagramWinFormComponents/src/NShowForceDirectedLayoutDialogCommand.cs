/*
 * Creates a force-directed layout for the commander's document, gives it the document's resolution
 * and measurement unit, and shows its dialog for the selected nodes. Execute returns without
 * action unless both a view and a document are attached.
 */
using System.Windows.Forms;
using Nevron.Diagram.Layout;
using Nevron.Diagram;

namespace Nevron.Diagram.WinForm.Components
{
	/// <summary>
	/// A button command that shows a force directed layout dialog and applies the layout to the currently
	/// selected objects.
	/// </summary>
	public class NShowForceDirectedLayoutDialogCommand : NDiagramButtonCommand
	{
		public NShowForceDirectedLayoutDialogCommand():
			base(
			6,
			115, 
			"Force directed layout...",
			"Force directed layout"
			)
		{
		}


		#region Properties
		
		public override bool Enabled
		{
			get
			{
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
			
			NForceDirectedLayout layout = new NForceDirectedLayout(pDocument);

			// Both values are taken from the document before the dialog opens, so they are in
			// place when it is shown.
			layout.Resolution = pDocument.Resolution;
			layout.MeasurementUnit = pDocument.MeasurementUnit;

			// A new layout object is created on every click, and the nodes selected at that moment
			// are passed to its dialog.
			layout.ShowDialog(pView.Selection.Nodes);
		}
		#endregion
	}
}

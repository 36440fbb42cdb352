/*
 * Creates a table layout for the commander's document, copies the document's resolution and
 * measurement unit onto it, and opens its dialog for the selected nodes. Enabled checks only for a
 * document.
 */
using System.Windows.Forms;
using Nevron.Diagram.Layout;
using Nevron.Diagram;

namespace Nevron.Diagram.WinForm.Components
{
	/// <summary>
	/// A button command that shows a table layout dialog and applies the layout to the currently
	/// selected objects.
	/// </summary>
	public class NShowTableLayoutDialogCommand : NDiagramButtonCommand
	{
		public NShowTableLayoutDialogCommand()
			:
			base(
			6,
			116, 
			"Table layout...",
			"Table layout")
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
			
			// A fresh layout is built per click and configured with the document's resolution and
			// measurement unit before its dialog opens.
			NTableLayout layout = new NTableLayout(pDocument);
			layout.Resolution = pDocument.Resolution;
			layout.MeasurementUnit = pDocument.MeasurementUnit;
			// The selection's node list is read at click time and handed to the dialog.
			layout.ShowDialog(pView.Selection.Nodes);
		}
		#endregion
	}
}

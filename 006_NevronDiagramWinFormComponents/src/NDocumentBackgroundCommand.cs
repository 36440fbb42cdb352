/*
 * Lets the user edit the current drawing document's background style through a type editor; the
 * command is enabled only while a commander with a document is attached.
 */
using Nevron.Editors;
using Nevron.GraphicsCore;

namespace Nevron.Diagram.WinForm.Components
{
	public class NDocumentBackgroundCommand : NDiagramButtonCommand
	{
		public NDocumentBackgroundCommand():base(8, 137, "Background...", "Background")
		{
		}

		#region Public Overrides
		public override bool Enabled
		{
			get
			{
				if (this.m_Commander == null || this.m_Commander.Document == null)
					return false;

				return true;
			}
		}
		
		public override void Execute()
		{
			if (this.m_Commander == null)
				return;

			NDrawingDocument doc = this.m_Commander.Document;
			if (doc == null)
				return;
			
			NBackgroundStyle backgroundStyle;
			// The document keeps its old style unless the editor reports a new one.
			if (NBackgroundStyleTypeEditor.Edit(doc.BackgroundStyle, out backgroundStyle))
				doc.BackgroundStyle = backgroundStyle;
		}
		#endregion
	}
}

/*
 * Implements the file commands: opening a drawing, exporting the view as a PNG image, printing and
 * exiting. Each Execute returns early when m_Commander, or the view or document it needs, is null.
 * Open and exit first call SaveDocumentIfModified and stop if it returns false, so the current
 * drawing is dealt with before it is replaced or before the program exits. Print failures are
 * caught and shown in a message box instead of propagating.
 */
using System;
using System.Windows.Forms;

using Nevron.Dom;
using Nevron.GraphicsCore;
using Nevron.Diagram;
using Nevron.Diagram.Batches;
using Nevron.Diagram.Extensions;
using Nevron.Diagram.WinForm;
using Nevron.UI.WinForm.Controls;
using Nevron.UI.WinForm.Docking;

namespace Nevron.Diagram.WinForm.Components
{
	public class NOpenDrawingCommand : NDiagramButtonCommand
	{
		public NOpenDrawingCommand() : base((int)DiagramCommandRange.FileNew, (int)DiagramCommand.FileOpen, "Open...", "Open", new NShortcut(Keys.O, Keys.Control)) { }
		/// <summary>
		/// Needs only a commander and a view. A loaded document is not required, because opening
		/// supplies one.
		/// </summary>
		public override bool Enabled
		{
			get
			{
				if (m_Commander == null || m_Commander.m_View == null)
					return false;
				return true;
			}
		}
		public override void Execute()
		{
			if (m_Commander == null)
				return;
			NDrawingView view = m_Commander.m_View;
			if (view == null)
				return;
			// the user may save the current drawing first, or cancel
			if (!m_Commander.SaveDocumentIfModified())
				return;
			NPersistencyManager persistencyManager = new NPersistencyManager();
			// A null result leaves the view's current document in place.
			NDrawingDocument document = persistencyManager.LoadDrawingFromFile();
			if (document == null)
				return;
			// The loaded document replaces the view's document, and Refresh then redraws the view.
			view.Document = document;
			view.Refresh();
		}
	}

	public class NImageExportCommand : NDiagramButtonCommand
	{
		public NImageExportCommand() : base((int)DiagramCommandRange.FileNew, (int)DiagramCommand.FileImageExport, "Export image...", "Export image") { }
		public override bool Enabled
		{
			get
			{
				if (m_Commander == null || m_Commander.m_View == null)
					return false;
				return true;
			}
		}
		public override void Execute()
		{
			if (m_Commander == null)
				return;
			NDrawingView view = m_Commander.m_View;
			if (view == null || view.Document == null)
				return;
			SaveFileDialog dialog = new SaveFileDialog();
			// PNG is the only filter offered, which matches the format Save writes below.
			dialog.Filter = "PNG images (*.png)|*.png";
			if (dialog.ShowDialog() != DialogResult.OK)
				return;
			// the view is drawn as it shows the drawing now
			using (System.Drawing.Bitmap bitmap = new System.Drawing.Bitmap(Math.Max(1, view.Width), Math.Max(1, view.Height)))
			{
				// The bitmap was sized with Math.Max(1, ...) because Bitmap rejects a zero width
				// or height. For example, a 0 by 300 view gives a 1 by 300 image, and DrawToBitmap
				// fills the whole bitmap.
				view.DrawToBitmap(bitmap, new System.Drawing.Rectangle(0, 0, bitmap.Width, bitmap.Height));
				bitmap.Save(dialog.FileName, System.Drawing.Imaging.ImageFormat.Png);
			}
		}
	}

	public class NPrintCommand : NDiagramButtonCommand
	{
		public NPrintCommand() : base((int)DiagramCommandRange.FileNew, (int)DiagramCommand.FilePrint, "Print...", "Print", new NShortcut(Keys.P, Keys.Control)) { }
		public override bool Enabled
		{
			get
			{
				// Printing needs only a document, not a view.
				if (m_Commander == null || m_Commander.Document == null)
					return false;
				return true;
			}
		}
		public override void Execute()
		{
			if (m_Commander == null)
				return;
			NDrawingDocument document = m_Commander.Document;
			if (document == null)
				return;
			NPrintManager printManager = new NPrintManager(document);
			// Any exception thrown while printing is reported with its message text and is not
			// rethrown.
			try
			{
				printManager.Print();
			}
			catch (Exception ex)
			{
				MessageBox.Show("Failed to print. Exception was: " + ex.Message);
			}
		}
	}

	public class NExitCommand : NDiagramButtonCommand
	{
		public NExitCommand() : base((int)DiagramCommandRange.FileNew, (int)DiagramCommand.FileExit, "Exit", "Exit") { }
		public override void Execute()
		{
			if (m_Commander == null)
				return;
			// the user may save the current drawing first, or cancel
			if (!m_Commander.SaveDocumentIfModified())
				return;
			// Exit is reached only after SaveDocumentIfModified has returned true.
			m_Commander.Exit();
		}
	}
}

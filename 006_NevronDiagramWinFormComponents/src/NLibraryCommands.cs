/*
 * Commands that let the user open, save and close libraries in the commander's library browser,
 * and switch its views to thumbnails. Each one reaches the browser through
 * m_Commander.m_LibraryBrowser. It reports itself disabled, or returns without acting, while the
 * commander or the browser is missing. Save and close work on the browser's expanded group, so
 * they are disabled while no group is expanded. Opening and closing add and remove groups through
 * the browser's OpenLibraryGroup and CloseLibraryGroup.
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
	public class NOpenLibraryCommand : NDiagramButtonCommand
	{
		public NOpenLibraryCommand() : base((int)DiagramCommandRange.LibraryBrowserViewStyle, (int)DiagramCommand.OpenLibrary, "Open library...", "Open library") { }
		public override bool Enabled
		{
			get
			{
				if (m_Commander == null || m_Commander.m_LibraryBrowser == null)
					return false;
				return true;
			}
		}
		public override void Execute()
		{
			if (m_Commander == null)
				return;
			NLibraryBrowser libraryBrowser = m_Commander.m_LibraryBrowser;
			if (libraryBrowser == null)
				return;
			NPersistencyManager persistencyManager = new NPersistencyManager();
			// A null document means nothing was loaded, so no group is added; otherwise the
			// library becomes a new group, which the browser expands.
			NLibraryDocument document = persistencyManager.LoadLibraryFromFile();
			if (document == null)
				return;
			libraryBrowser.OpenLibraryGroup(document);
		}
	}

	public class NSaveLibraryCommand : NDiagramButtonCommand
	{
		public NSaveLibraryCommand() : base((int)DiagramCommandRange.LibraryBrowserViewStyle, (int)DiagramCommand.SaveLibrary, "Save library...", "Save library") { }
		public override bool Enabled
		{
			get
			{
				if (m_Commander == null || m_Commander.m_LibraryBrowser == null)
					return false;
				// Only the expanded group can be saved, so the command is unavailable while no
				// group is expanded.
				return m_Commander.m_LibraryBrowser.ExpandedGroup != null;
			}
		}
		public override void Execute()
		{
			if (m_Commander == null)
				return;
			NLibraryBrowser libraryBrowser = m_Commander.m_LibraryBrowser;
			if (libraryBrowser == null)
				return;
			NLibraryGroup libraryGroup = libraryBrowser.ExpandedGroup;
			if (libraryGroup == null)
				return;
			libraryGroup.SaveLibrary();
		}
	}

	public class NCloseLibraryCommand : NDiagramButtonCommand
	{
		public NCloseLibraryCommand() : base((int)DiagramCommandRange.LibraryBrowserViewStyle, (int)DiagramCommand.CloseLibrary, "Close library", "Close library") { }
		public override bool Enabled
		{
			get
			{
				if (m_Commander == null || m_Commander.m_LibraryBrowser == null)
					return false;
				return m_Commander.m_LibraryBrowser.ExpandedGroup != null;
			}
		}
		public override void Execute()
		{
			if (m_Commander == null)
				return;
			NLibraryBrowser libraryBrowser = m_Commander.m_LibraryBrowser;
			if (libraryBrowser == null)
				return;
			NLibraryGroup libraryGroup = libraryBrowser.ExpandedGroup;
			if (libraryGroup == null)
				return;
			// a modified library may be saved first, or the closing cancelled
			if (libraryGroup.Document != null && libraryGroup.Document.IsModified)
			{
				// Cancel keeps the group open. Yes closes it only after a successful save, so a
				// failed save leaves the library open with its changes. No closes it and drops the
				// changes.
				DialogResult result = MessageBox.Show("Do you want to save the library?", "Close library", MessageBoxButtons.YesNoCancel);
				if (result == DialogResult.Cancel)
					return;
				if (result == DialogResult.Yes && !libraryGroup.SaveLibrary())
					return;
			}
			// Closing removes and disposes the group, then expands the first remaining group, if
			// there is one.
			libraryBrowser.CloseLibraryGroup(libraryGroup);
		}
	}

	public class NLibraryViewStyleThumbnailsCommand : NDiagramCheckButtonCommand
	{
		public NLibraryViewStyleThumbnailsCommand() : base((int)DiagramCommandRange.LibraryBrowserViewStyle, (int)DiagramCommand.LibraryViewStyleThumbnails, "Thumbnails", "Thumbnails") { }
		public override bool Enabled
		{
			get
			{
				if (m_Commander == null || m_Commander.m_LibraryBrowser == null)
					return false;
				return true;
			}
		}
		public override bool Checked
		{
			get
			{
				if (m_Commander == null)
					return false;
				NLibraryBrowser libraryBrowser = m_Commander.m_LibraryBrowser;
				if (libraryBrowser == null)
					return false;
				// The check follows the browser-wide style, so it stays the same whichever group
				// is expanded.
				return libraryBrowser.ViewStyle == LibraryViewStyle.Thumbnails;
			}
		}
		public override void Execute()
		{
			if (m_Commander == null)
				return;
			NLibraryBrowser libraryBrowser = m_Commander.m_LibraryBrowser;
			if (libraryBrowser == null)
				return;
			// Setting the style invalidates the view of every group, so all of them repaint in the
			// new style, not only the expanded one.
			libraryBrowser.ViewStyle = LibraryViewStyle.Thumbnails;
		}
	}
}

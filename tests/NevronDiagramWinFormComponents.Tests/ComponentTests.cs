/*
 * Attaches each Windows Forms component (status bar, property browser, command bars manager, about
 * dialog and options category) to a Program's view or document. Each test then checks what the
 * component shows or writes back.
 */
using Nevron.Diagram;
using Nevron.Diagram.WinForm.Components;
using Nevron.UI.WinForm.Controls;
using Xunit;

namespace NevronDiagramWinFormComponents.Tests
{
	public class ComponentTests
	{
		[Fact]
		public void StatusBarShowsTheViewInItsSixPanels()
		{
			Program p = new Program();
			NDiagramStatusBar statusBar = new NDiagramStatusBar();
			statusBar.View = p.View;
			p.Select(p.A, p.B);

			statusBar.UpdateStatusBar();

			// PrimaryPanel shows the selection count, and MeasurementUnitPanel shows the view's
			// unit.
			Assert.Equal(6, statusBar.Panels.Count);
			Assert.Equal("2 nodes selected", statusBar.PrimaryPanel.Text);
			Assert.Equal("Pixel", statusBar.MeasurementUnitPanel.Text);
			p.Commander.StatusBar = statusBar;
			// The status bar toggle acts on the status bar assigned to the commander.
			p.Run(DiagramCommand.ToggleStatusbar);
			Assert.False(statusBar.Visible);
		}

		[Fact]
		public void PropertyBrowserShowsWhatItsModeNames()
		{
			Program p = new Program();
			NPropertyBrowser browser = new NPropertyBrowser();
			browser.View = p.View;
			p.Select(p.C);

			// In selection mode the grid shows the selected C. The other modes show the active
			// layer and the view.
			browser.UpdatePropertyGrid(true);
			Assert.Same(p.C, browser.PropertyGrid.SelectedObject);
			browser.Mode = PropertyBrowserMode.ActiveLayer;
			browser.UpdatePropertyGrid(false);
			Assert.Same(p.Document.ActiveLayer, browser.PropertyGrid.SelectedObject);
			browser.Mode = PropertyBrowserMode.View;
			browser.UpdatePropertyGrid(false);
			Assert.Same(p.View, browser.PropertyGrid.SelectedObject);
		}

		[Fact]
		public void CommandBarsManagerRoutesAContextToItsCommand()
		{
			Program p = new Program();
			NDiagramCommandBarsManager manager = new NDiagramCommandBarsManager();
			manager.View = p.View;
			p.Select(p.A, p.B);

			// There is one context per command, 161 in all, each found by its DiagramCommand
			// value.
			Assert.Equal(161, manager.Contexts.Count);
			Assert.True(manager.ExecuteContext(manager.Contexts.ContextFromID((int)DiagramCommand.AlignLefts)));
			// B is aligned to A's left edge at x = 10, and its y stays 50.
			Program.AssertBounds(p.B, 10, 50, 60, 30);
			Assert.Equal(9, manager.Toolbars[0].Commands.Count);
			Assert.Equal(7, manager.Contexts.ContextFromID((int)DiagramCommand.SubmenuAlign).Contexts.Count);
		}

		[Fact]
		public void AboutDialogLoadsItsPicture()
		{
			using(NAboutDialog dialog = new NAboutDialog())
			{
				System.Windows.Forms.PictureBox picture = null;
				// Keeps the last PictureBox among the dialog's direct controls.
				foreach(System.Windows.Forms.Control control in dialog.Controls)
					picture = control as System.Windows.Forms.PictureBox ?? picture;

				Assert.NotNull(picture.Image);
			}
		}

		[Fact]
		public void OptionsCategoryWritesMaxUndoLevelsBack()
		{
			Program p = new Program();
			NDrawingDocumentOptionsCategory category = new NDrawingDocumentOptionsCategory(p.Document);

			// Update(false) loads the document's values into the category, and Update(true) writes
			// the edited ones back to the history service.
			category.Update(false);
			category.MaxUndoLevels = 3;
			category.Update(true);

			Assert.Equal(3, p.Document.HistoryService.MaxUndoLevels);
		}
	}
}

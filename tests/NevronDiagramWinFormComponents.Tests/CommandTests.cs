/*
 * Runs the diagram commander's commands through Program the way a menu would and checks their
 * effect on the drawing, the view, the tools, the library browser and the history. Command ids are
 * the DiagramCommand values. Each test starts from a fresh Program with shapes A, B and C and a
 * connector from A to B.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using Nevron.Diagram;
using Nevron.Diagram.WinForm;
using Nevron.Diagram.WinForm.Components;
using Nevron.GraphicsCore;
using Xunit;

namespace NevronDiagramWinFormComponents.Tests
{
	public class CommandTests
	{
		[Fact]
		public void CommanderCreatesEveryCommandUnderItsOwnId()
		{
			Program p = new Program();

			// Ids run from 0 to 160 without gaps, and each command looked up reports that same id
			// and this commander.
			Assert.Equal(161, p.Commander.Commands.Count);
			for(int id = 0; id < 161; id++)
			{
				NDiagramCommand command = p.Commander.Commands.GetCommandFromId(id);
				Assert.Equal(id, command.Id);
				Assert.Same(p.Commander, command.Commander);
			}
		}

		[Fact]
		public void AlignSpaceAndSizeBatchesChangeTheSelectionAndUndo()
		{
			Program p = new Program();
			p.Select(p.B, p.A, p.C);

			// B is first in the selection and serves as the reference, with its right edge at 100
			// + 60 = 160. So A moves to x = 120 and C to x = 140, both keeping their y.
			Assert.True(p.Run(DiagramCommand.AlignRights));
			Program.AssertBounds(p.A, 120, 10, 40, 20);
			Program.AssertBounds(p.C, 140, 30, 20, 40);

			Assert.True(p.Run(DiagramCommand.MakeSameSize));
			// C takes B's 60 x 30 size and keeps its corner.
			Program.AssertBounds(p.C, 140, 30, 60, 30);

			// The two undos remove the size change and then the alignment, and the redo brings
			// back only the alignment.
			Assert.True(p.Run(DiagramCommand.EditUndo));
			Assert.True(p.Run(DiagramCommand.EditUndo));
			Program.AssertBounds(p.A, 10, 10, 40, 20);
			Assert.True(p.Run(DiagramCommand.EditRedo));
			Program.AssertBounds(p.A, 120, 10, 40, 20);

			p.Select(p.A, p.B);
			Assert.True(p.Run(DiagramCommand.AlignTops));
			// A is now the reference, so B moves up to A's top at y = 10.
			Program.AssertBounds(p.B, 100, 10, 60, 30);
			Assert.True(p.Run(DiagramCommand.IncreaseVerticalSpacing));
			Program.AssertBounds(p.B, 100, 20, 60, 30);
		}

		[Fact]
		public void NudgeTopIsEnabledByItsOwnStepAndMovesUp()
		{
			Program p = new Program();
			p.Select(p.B);
			p.Document.Settings.NudgeTop = 4;
			// With the bottom step at 0, the command's enabled state can depend only on its own
			// top step.
			p.Document.Settings.NudgeBottom = 0;

			Assert.True(p.Run(DiagramCommand.NudgeTop));
			// The top step of 4 moves B up from y = 50 to 46. Nudge right, with its setting left
			// untouched, then moves B by 1.
			Program.AssertBounds(p.B, 100, 46, 60, 30);
			Assert.True(p.Run(DiagramCommand.NudgeRight));
			Program.AssertBounds(p.B, 101, 46, 60, 30);
		}

		[Fact]
		public void ViewStateCommandsToggleAndSetTheViewFlags()
		{
			Program p = new Program();

			Assert.True(p.Checked(DiagramCommand.ToggleGrid));
			p.Run(DiagramCommand.ToggleGrid);
			Assert.False(p.View.Grid.Visible);
			p.Run(DiagramCommand.ToggleRulers);
			Assert.False(p.View.HorizontalRuler.Visible || p.View.VerticalRuler.Visible);
			p.Run(DiagramCommand.ToggleSnapToGrid);
			Assert.False(p.Checked(DiagramCommand.ToggleSnapToGrid));
			p.Run(DiagramCommand.SetGridStyleToMajorDots);
			Assert.Equal(GridStyle.MajorDots, p.View.Grid.GridStyle);
			p.Run(DiagramCommand.SetViewLayoutToFit);
			Assert.True(p.Checked(DiagramCommand.SetViewLayoutToFit));
			// Once the view layout is set to fit, zooming in is disabled.
			Assert.False(p.Command(DiagramCommand.ZoomIn).Enabled);
		}

		[Fact]
		public void ZoomPercentReadsBackTheTextItShows()
		{
			Program p = new Program();
			NZoomPercentCommand zoom = (NZoomPercentCommand)p.Command(DiagramCommand.ZoomPercent);

			// The test expects the text shown after zooming out from 150% to restore a scale of
			// 1.2, even after 400% has been applied in between.
			zoom.Execute("150%");
			p.View.ZoomOut();
			string shown = zoom.GetEditText();
			zoom.Execute("400%");
			zoom.Execute(shown);

			Assert.Equal(1.2f, p.View.ScaleX, 3);
		}

		[Fact]
		public void ToolAndConnectorTypeCommandsSwitchTheTools()
		{
			Program p = new Program();

			Assert.True(p.Checked(DiagramCommand.EnablePointerTool));
			p.Run(DiagramCommand.EnableCreateEllipseTool);
			Assert.True(p.Checked(DiagramCommand.EnableCreateEllipseTool));
			// Tool commands exclude each other, so enabling the ellipse tool unchecks the pointer
			// tool.
			Assert.False(p.Checked(DiagramCommand.EnablePointerTool));
			p.Run(DiagramCommand.SetNewConnectorToSingleArrow);
			Assert.True(p.View.Controller.Tools.IsToolEnabled(NDWFR.ToolCreateConnector));
			Assert.Equal(ConnectorType.SingleArrow, ((NCreateConnectorTool)p.View.Controller.Tools.GetToolByName(NDWFR.ToolCreateConnector)).ConnectorType);
		}

		[Fact]
		public void OrderGroupAndFlipCommandsRestructureTheDrawing()
		{
			Program p = new Program();
			p.Select(p.A);

			Assert.True(p.Run(DiagramCommand.ShapeBringToFront));
			Assert.Same(p.A, p.Document.ActiveLayer.Children[p.Document.ActiveLayer.Children.Count - 1]);
			// Bring to front is disabled once A is already the last child of the layer.
			Assert.False(p.Command(DiagramCommand.ShapeBringToFront).Enabled);

			p.Select(p.A, p.C);
			Assert.True(p.Run(DiagramCommand.ShapeFlipHorizontally));
			// The flip mirrors within the selection's bounds, which run from 10 to 220, so A's
			// right edge at 50 maps to 10 + 220 - 50 = 180.
			Program.AssertBounds(p.A, 180, 10, 40, 20);
			Assert.True(p.Run(DiagramCommand.ShapeGroup));
			NGroup group = (NGroup)p.View.Selection.AnchorNode;
			Assert.Equal(2, group.Shapes.Count);
			// Grouping moves A out of the layer into the group, and one undo puts it back.
			Assert.False(p.Document.ActiveLayer.Children.Contains(p.A));
			Assert.True(p.Run(DiagramCommand.EditUndo));
			Assert.True(p.Document.ActiveLayer.Children.Contains(p.A));
		}

		[Fact]
		public void FormatCommandsMakeTheAnchorTextBoldAndAligned()
		{
			Program p = new Program();
			p.Select(p.B);

			p.Run(DiagramCommand.MakeBoldText);
			p.Run(DiagramCommand.MakeItalicText);
			p.Run(DiagramCommand.AlignTextLeft);

			Assert.True(p.Checked(DiagramCommand.MakeBoldText));
			Assert.True(p.Checked(DiagramCommand.MakeItalicText));
			Assert.Equal(FontStyle.Bold | FontStyle.Italic, p.B.ComposeTextStyle().FontStyle.Style);
			Assert.Equal(Nevron.HorzAlign.Left, p.B.ComposeTextStyle().StringFormatStyle.HorzAlign);
			// Only the anchor B is formatted, so A's text style stays without bold.
			Assert.False(p.A.ComposeTextStyle().FontStyle.Style.HasFlag(FontStyle.Bold));
		}

		[Fact]
		public void EditCommandsCopyPasteAndDelete()
		{
			Program p = new Program();
			p.Select(p.A);

			p.Run(DiagramCommand.EditCopy);
			p.Run(DiagramCommand.EditPaste);
			NShape pasted = (NShape)p.View.Selection.AnchorNode;
			// The paste lands 10 past the copied A at (10, 10) and becomes the anchor of the
			// selection.
			Program.AssertBounds(pasted, 20, 20, 40, 20);
			Assert.True(p.Run(DiagramCommand.EditDelete));
			Assert.False(p.Document.ActiveLayer.Children.Contains(pasted));
			p.Run(DiagramCommand.EditSelectAll2DShapes);
			// The count is three because the connector is not a 2D shape.
			Assert.Equal(3, p.View.Selection.Count);
		}

		[Fact]
		public void NewDrawingReplacesAnUnmodifiedDocument()
		{
			Program p = new Program();
			p.Select(p.A);

			// Only the selection changed before FileNew, and the view and the commander both move
			// to the new, empty document.
			Assert.True(p.Run(DiagramCommand.FileNew));

			Assert.NotSame(p.Document, p.View.Document);
			Assert.Same(p.View.Document, p.Commander.Document);
			Assert.Equal(0, p.View.Document.ActiveLayer.Children.Count);
			Assert.Equal(0, p.View.Selection.Count);
		}

		[Fact]
		public void LayoutDialogCommandMeetsTheLicenceRefusal()
		{
			Program p = new Program();

			Assert.True(p.Command(DiagramCommand.ShowTableLayoutDialog).Enabled);
			// Program grants no layout permission, so the command shows as enabled but its Execute
			// throws LicenseException.
			Assert.Throws<LicenseException>(() => ((INDiagramButtonCommand)p.Command(DiagramCommand.ShowTableLayoutDialog)).Execute());
		}

		[Fact]
		public void LibraryCommandsAddAGroupAndSetTheViewStyle()
		{
			Program p = new Program();
			NLibraryBrowser browser = new NLibraryBrowser();
			p.Commander.LibraryBrowser = browser;

			p.Run(DiagramCommand.NewLibrary);
			p.Run(DiagramCommand.LibraryViewStyleList);

			// A new library group opens expanded under the text "New library", and its text then
			// follows the document title.
			Assert.Equal("New library", browser.ExpandedGroup.Text);
			Assert.Equal(LibraryViewStyle.List, browser.ViewStyle);
			Assert.True(p.Checked(DiagramCommand.LibraryViewStyleList));
			browser.ExpandedGroup.Document.Info.Title = "Flowchart";
			Assert.Equal("Flowchart", browser.ExpandedGroup.Text);
			string file = System.IO.Path.GetTempFileName();
			Assert.True(browser.ExpandedGroup.SaveLibrary(file));
			// The saved file's first line is the library title.
			Assert.Equal("Flowchart", System.IO.File.ReadAllLines(file)[0]);
			System.IO.File.Delete(file);
			p.Run(DiagramCommand.CloseLibrary);
			Assert.Null(browser.ExpandedGroup);
		}
	}
}

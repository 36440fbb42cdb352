/*
 * Supplies the layout commands for the current selection. Each is an NSelectionBatchCommand that
 * overrides Run and CanRun with a matching pair of calls on view.Selection.BatchLayout. Run
 * returns the NTransactionResult of the layout operation. CanRun calls the paired Can method with
 * the same inputs, apart from the alignment value, so the enabled state follows the operation Run
 * would perform. Most alignment, sizing and spacing commands take the selection's AnchorNode as
 * their reference. Grid sizing reads view.Grid, and the spacing decrease reads its step from
 * document.Settings.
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
	public class NSizeToGridCommand : NSelectionBatchCommand
	{
		public NSizeToGridCommand() : base((int)DiagramCommandRange.OrderedEdit, (int)DiagramCommand.SizeToGrid, "Size to grid") { }

		protected override NTransactionResult Run(NDrawingView view, NDrawingDocument document)
		{
			// Sizes to the grid the view uses: the grid's origin plus GetUsedCellSize, the same
			// pair that CanRun checks.
			return view.Selection.BatchLayout.SizeToGrid(view.Grid.Origin, view.Grid.GetUsedCellSize(), false);
		}
		protected override bool CanRun(NDrawingView view, NDrawingDocument document)
		{
			// Must pass the same origin and cell size as Run; otherwise the command could be
			// enabled for a grid Run does not use.
			return view.Selection.BatchLayout.CanSizeToGrid(view.Grid.Origin, view.Grid.GetUsedCellSize(), false);
		}
	}

	public class NAlignRightsCommand : NSelectionBatchCommand
	{
		public NAlignRightsCommand() : base((int)DiagramCommandRange.OrderedEdit, (int)DiagramCommand.AlignRights, "Align rights") { }

		protected override NTransactionResult Run(NDrawingView view, NDrawingDocument document)
		{
			// Aligns horizontally with HorzAlign.Right, relative to the selection's AnchorNode.
			return view.Selection.BatchLayout.AlignHorizontally(view.Selection.AnchorNode, HorzAlign.Right, false);
		}
		protected override bool CanRun(NDrawingView view, NDrawingDocument document)
		{
			// The Can check takes no alignment value, so every horizontal alignment would share
			// this same enabled test.
			return view.Selection.BatchLayout.CanAlignHorizontally(view.Selection.AnchorNode, false);
		}
	}

	public class NAlignTopsCommand : NSelectionBatchCommand
	{
		public NAlignTopsCommand() : base((int)DiagramCommandRange.OrderedEdit, (int)DiagramCommand.AlignTops, "Align tops") { }

		protected override NTransactionResult Run(NDrawingView view, NDrawingDocument document)
		{
			// Uses VertAlign.Top relative to the AnchorNode.
			return view.Selection.BatchLayout.AlignVertically(view.Selection.AnchorNode, VertAlign.Top, false);
		}
		protected override bool CanRun(NDrawingView view, NDrawingDocument document)
		{
			// The tops, middles and bottoms commands all use this same CanAlignVertically test;
			// only the VertAlign value in Run differs.
			return view.Selection.BatchLayout.CanAlignVertically(view.Selection.AnchorNode, false);
		}
	}

	public class NAlignMiddlesCommand : NSelectionBatchCommand
	{
		public NAlignMiddlesCommand() : base((int)DiagramCommandRange.OrderedEdit, (int)DiagramCommand.AlignMiddles, "Align middles") { }

		protected override NTransactionResult Run(NDrawingView view, NDrawingDocument document)
		{
			// Middles maps to VertAlign.Center.
			return view.Selection.BatchLayout.AlignVertically(view.Selection.AnchorNode, VertAlign.Center, false);
		}
		protected override bool CanRun(NDrawingView view, NDrawingDocument document)
		{
			return view.Selection.BatchLayout.CanAlignVertically(view.Selection.AnchorNode, false);
		}
	}

	public class NAlignBottomsCommand : NSelectionBatchCommand
	{
		public NAlignBottomsCommand() : base((int)DiagramCommandRange.OrderedEdit, (int)DiagramCommand.AlignBottoms, "Align bottoms") { }

		protected override NTransactionResult Run(NDrawingView view, NDrawingDocument document)
		{
			// Uses VertAlign.Bottom relative to the AnchorNode.
			return view.Selection.BatchLayout.AlignVertically(view.Selection.AnchorNode, VertAlign.Bottom, false);
		}
		protected override bool CanRun(NDrawingView view, NDrawingDocument document)
		{
			return view.Selection.BatchLayout.CanAlignVertically(view.Selection.AnchorNode, false);
		}
	}

	public class NMakeSameWidthCommand : NSelectionBatchCommand
	{
		public NMakeSameWidthCommand() : base((int)DiagramCommandRange.OrderedEdit, (int)DiagramCommand.MakeSameWidth, "Make same width") { }

		protected override NTransactionResult Run(NDrawingView view, NDrawingDocument document)
		{
			// The width is matched relative to the selection's AnchorNode.
			return view.Selection.BatchLayout.MakeSameWidth(view.Selection.AnchorNode, false);
		}
		protected override bool CanRun(NDrawingView view, NDrawingDocument document)
		{
			return view.Selection.BatchLayout.CanMakeSameWidth(view.Selection.AnchorNode, false);
		}
	}

	public class NMakeSameSizeCommand : NSelectionBatchCommand
	{
		public NMakeSameSizeCommand() : base((int)DiagramCommandRange.OrderedEdit, (int)DiagramCommand.MakeSameSize, "Make same size") { }

		protected override NTransactionResult Run(NDrawingView view, NDrawingDocument document)
		{
			// Both width and height are matched relative to the AnchorNode, whereas the command
			// above matches only the width.
			return view.Selection.BatchLayout.MakeSameSize(view.Selection.AnchorNode, false);
		}
		protected override bool CanRun(NDrawingView view, NDrawingDocument document)
		{
			return view.Selection.BatchLayout.CanMakeSameSize(view.Selection.AnchorNode, false);
		}
	}

	public class NMakeVerticalSpacingEqualCommand : NSelectionBatchCommand
	{
		public NMakeVerticalSpacingEqualCommand() : base((int)DiagramCommandRange.OrderedEdit, (int)DiagramCommand.MakeVerticalSpacingEqual, "Make vertical spacing equal") { }

		protected override NTransactionResult Run(NDrawingView view, NDrawingDocument document)
		{
			// Equal vertical spacing takes no anchor node, unlike the decrease and remove spacing
			// commands.
			return view.Selection.BatchLayout.MakeVerticalSpacingEqual();
		}
		protected override bool CanRun(NDrawingView view, NDrawingDocument document)
		{
			return view.Selection.BatchLayout.CanMakeVerticalSpacingEqual();
		}
	}

	public class NDecreaseVerticalSpacingCommand : NSelectionBatchCommand
	{
		public NDecreaseVerticalSpacingCommand() : base((int)DiagramCommandRange.OrderedEdit, (int)DiagramCommand.DecreaseVerticalSpacing, "Decrease vertical spacing") { }

		protected override NTransactionResult Run(NDrawingView view, NDrawingDocument document)
		{
			// The step comes from document.Settings.VerticalSpacingStep, so changing that setting
			// changes how much each run decreases the spacing.
			return view.Selection.BatchLayout.DecreaseVerticalSpacing(view.Selection.AnchorNode, document.Settings.VerticalSpacingStep);
		}
		protected override bool CanRun(NDrawingView view, NDrawingDocument document)
		{
			// Passes the same anchor and step as Run, so the enabled test matches the decrease Run
			// would apply.
			return view.Selection.BatchLayout.CanDecreaseVerticalSpacing(view.Selection.AnchorNode, document.Settings.VerticalSpacingStep);
		}
	}

	public class NRemoveVerticalSpacingCommand : NSelectionBatchCommand
	{
		public NRemoveVerticalSpacingCommand() : base((int)DiagramCommandRange.OrderedEdit, (int)DiagramCommand.RemoveVerticalSpacing, "Remove vertical spacing") { }

		protected override NTransactionResult Run(NDrawingView view, NDrawingDocument document)
		{
			// Removes the spacing relative to the AnchorNode, with no step value, unlike the
			// decrease command.
			return view.Selection.BatchLayout.RemoveVerticalSpacing(view.Selection.AnchorNode);
		}
		protected override bool CanRun(NDrawingView view, NDrawingDocument document)
		{
			return view.Selection.BatchLayout.CanRemoveVerticalSpacing(view.Selection.AnchorNode);
		}
	}

	public class NCenterInDocumentHorizontallyCommand : NSelectionBatchCommand
	{
		public NCenterInDocumentHorizontallyCommand() : base((int)DiagramCommandRange.OrderedEdit, (int)DiagramCommand.CenterInDocumentHorizontally, "Center horizontally") { }

		protected override NTransactionResult Run(NDrawingView view, NDrawingDocument document)
		{
			// CenterInDocument(true, false) is the horizontal form; the vertical command below
			// passes (false, true).
			return view.Selection.BatchLayout.CenterInDocument(true, false);
		}
		protected override bool CanRun(NDrawingView view, NDrawingDocument document)
		{
			// Both centering commands share CanCenterInDocument, which takes no direction
			// argument.
			return view.Selection.BatchLayout.CanCenterInDocument();
		}
	}

	public class NCenterInDocumentVerticallyCommand : NSelectionBatchCommand
	{
		public NCenterInDocumentVerticallyCommand() : base((int)DiagramCommandRange.OrderedEdit, (int)DiagramCommand.CenterInDocumentVertically, "Center vertically") { }

		protected override NTransactionResult Run(NDrawingView view, NDrawingDocument document)
		{
			// The flags are reversed from the horizontal command, so only the vertical direction
			// is requested.
			return view.Selection.BatchLayout.CenterInDocument(false, true);
		}
		protected override bool CanRun(NDrawingView view, NDrawingDocument document)
		{
			return view.Selection.BatchLayout.CanCenterInDocument();
		}
	}
}

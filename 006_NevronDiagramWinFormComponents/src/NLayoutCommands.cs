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
	public class NSizeToGridCommand : NBatchButtonCommand
	{
		public NSizeToGridCommand() : base((int)DiagramCommandRange.OrderedEdit, (int)DiagramCommand.SizeToGrid, "Size to grid", "Size to grid") { }
		public override void Execute()
		{
			if (m_Commander == null)
				return;
			NDrawingDocument document = m_Commander.Document;
			NDrawingView view = m_Commander.m_View;
			if (document == null || view == null)
				return;
			NTransactionResult result = view.Selection.BatchLayout.SizeToGrid(view.Grid.Origin, view.Grid.GetUsedCellSize(), false);
			view.ProcessTransactionResult(result);
		}
		protected override bool IsEnabled()
		{
			NDrawingView view = m_Commander.m_View;
			NDrawingDocument document = m_Commander.Document;
			return view.Selection.BatchLayout.CanSizeToGrid(view.Grid.Origin, view.Grid.GetUsedCellSize(), false);
		}
	}

	public class NAlignRightsCommand : NBatchButtonCommand
	{
		public NAlignRightsCommand() : base((int)DiagramCommandRange.OrderedEdit, (int)DiagramCommand.AlignRights, "Align rights", "Align rights") { }
		public override void Execute()
		{
			if (m_Commander == null)
				return;
			NDrawingDocument document = m_Commander.Document;
			NDrawingView view = m_Commander.m_View;
			if (document == null || view == null)
				return;
			NTransactionResult result = view.Selection.BatchLayout.AlignHorizontally(view.Selection.AnchorNode, HorzAlign.Right, false);
			view.ProcessTransactionResult(result);
		}
		protected override bool IsEnabled()
		{
			NDrawingView view = m_Commander.m_View;
			NDrawingDocument document = m_Commander.Document;
			return view.Selection.BatchLayout.CanAlignHorizontally(view.Selection.AnchorNode, false);
		}
	}

	public class NAlignTopsCommand : NBatchButtonCommand
	{
		public NAlignTopsCommand() : base((int)DiagramCommandRange.OrderedEdit, (int)DiagramCommand.AlignTops, "Align tops", "Align tops") { }
		public override void Execute()
		{
			if (m_Commander == null)
				return;
			NDrawingDocument document = m_Commander.Document;
			NDrawingView view = m_Commander.m_View;
			if (document == null || view == null)
				return;
			NTransactionResult result = view.Selection.BatchLayout.AlignVertically(view.Selection.AnchorNode, VertAlign.Top, false);
			view.ProcessTransactionResult(result);
		}
		protected override bool IsEnabled()
		{
			NDrawingView view = m_Commander.m_View;
			NDrawingDocument document = m_Commander.Document;
			return view.Selection.BatchLayout.CanAlignVertically(view.Selection.AnchorNode, false);
		}
	}

	public class NAlignMiddlesCommand : NBatchButtonCommand
	{
		public NAlignMiddlesCommand() : base((int)DiagramCommandRange.OrderedEdit, (int)DiagramCommand.AlignMiddles, "Align middles", "Align middles") { }
		public override void Execute()
		{
			if (m_Commander == null)
				return;
			NDrawingDocument document = m_Commander.Document;
			NDrawingView view = m_Commander.m_View;
			if (document == null || view == null)
				return;
			NTransactionResult result = view.Selection.BatchLayout.AlignVertically(view.Selection.AnchorNode, VertAlign.Center, false);
			view.ProcessTransactionResult(result);
		}
		protected override bool IsEnabled()
		{
			NDrawingView view = m_Commander.m_View;
			NDrawingDocument document = m_Commander.Document;
			return view.Selection.BatchLayout.CanAlignVertically(view.Selection.AnchorNode, false);
		}
	}

	public class NAlignBottomsCommand : NBatchButtonCommand
	{
		public NAlignBottomsCommand() : base((int)DiagramCommandRange.OrderedEdit, (int)DiagramCommand.AlignBottoms, "Align bottoms", "Align bottoms") { }
		public override void Execute()
		{
			if (m_Commander == null)
				return;
			NDrawingDocument document = m_Commander.Document;
			NDrawingView view = m_Commander.m_View;
			if (document == null || view == null)
				return;
			NTransactionResult result = view.Selection.BatchLayout.AlignVertically(view.Selection.AnchorNode, VertAlign.Bottom, false);
			view.ProcessTransactionResult(result);
		}
		protected override bool IsEnabled()
		{
			NDrawingView view = m_Commander.m_View;
			NDrawingDocument document = m_Commander.Document;
			return view.Selection.BatchLayout.CanAlignVertically(view.Selection.AnchorNode, false);
		}
	}

	public class NMakeSameWidthCommand : NBatchButtonCommand
	{
		public NMakeSameWidthCommand() : base((int)DiagramCommandRange.OrderedEdit, (int)DiagramCommand.MakeSameWidth, "Make same width", "Make same width") { }
		public override void Execute()
		{
			if (m_Commander == null)
				return;
			NDrawingDocument document = m_Commander.Document;
			NDrawingView view = m_Commander.m_View;
			if (document == null || view == null)
				return;
			NTransactionResult result = view.Selection.BatchLayout.MakeSameWidth(view.Selection.AnchorNode, false);
			view.ProcessTransactionResult(result);
		}
		protected override bool IsEnabled()
		{
			NDrawingView view = m_Commander.m_View;
			NDrawingDocument document = m_Commander.Document;
			return view.Selection.BatchLayout.CanMakeSameWidth(view.Selection.AnchorNode, false);
		}
	}

	public class NMakeSameSizeCommand : NBatchButtonCommand
	{
		public NMakeSameSizeCommand() : base((int)DiagramCommandRange.OrderedEdit, (int)DiagramCommand.MakeSameSize, "Make same size", "Make same size") { }
		public override void Execute()
		{
			if (m_Commander == null)
				return;
			NDrawingDocument document = m_Commander.Document;
			NDrawingView view = m_Commander.m_View;
			if (document == null || view == null)
				return;
			NTransactionResult result = view.Selection.BatchLayout.MakeSameSize(view.Selection.AnchorNode, false);
			view.ProcessTransactionResult(result);
		}
		protected override bool IsEnabled()
		{
			NDrawingView view = m_Commander.m_View;
			NDrawingDocument document = m_Commander.Document;
			return view.Selection.BatchLayout.CanMakeSameSize(view.Selection.AnchorNode, false);
		}
	}

	public class NMakeVerticalSpacingEqualCommand : NBatchButtonCommand
	{
		public NMakeVerticalSpacingEqualCommand() : base((int)DiagramCommandRange.OrderedEdit, (int)DiagramCommand.MakeVerticalSpacingEqual, "Make vertical spacing equal", "Make vertical spacing equal") { }
		public override void Execute()
		{
			if (m_Commander == null)
				return;
			NDrawingDocument document = m_Commander.Document;
			NDrawingView view = m_Commander.m_View;
			if (document == null || view == null)
				return;
			NTransactionResult result = view.Selection.BatchLayout.MakeVerticalSpacingEqual();
			view.ProcessTransactionResult(result);
		}
		protected override bool IsEnabled()
		{
			NDrawingView view = m_Commander.m_View;
			NDrawingDocument document = m_Commander.Document;
			return view.Selection.BatchLayout.CanMakeVerticalSpacingEqual();
		}
	}

	public class NDecreaseVerticalSpacingCommand : NBatchButtonCommand
	{
		public NDecreaseVerticalSpacingCommand() : base((int)DiagramCommandRange.OrderedEdit, (int)DiagramCommand.DecreaseVerticalSpacing, "Decrease vertical spacing", "Decrease vertical spacing") { }
		public override void Execute()
		{
			if (m_Commander == null)
				return;
			NDrawingDocument document = m_Commander.Document;
			NDrawingView view = m_Commander.m_View;
			if (document == null || view == null)
				return;
			NTransactionResult result = view.Selection.BatchLayout.DecreaseVerticalSpacing(view.Selection.AnchorNode, document.Settings.VerticalSpacingStep);
			view.ProcessTransactionResult(result);
		}
		protected override bool IsEnabled()
		{
			NDrawingView view = m_Commander.m_View;
			NDrawingDocument document = m_Commander.Document;
			return view.Selection.BatchLayout.CanDecreaseVerticalSpacing(view.Selection.AnchorNode, document.Settings.VerticalSpacingStep);
		}
	}

	public class NRemoveVerticalSpacingCommand : NBatchButtonCommand
	{
		public NRemoveVerticalSpacingCommand() : base((int)DiagramCommandRange.OrderedEdit, (int)DiagramCommand.RemoveVerticalSpacing, "Remove vertical spacing", "Remove vertical spacing") { }
		public override void Execute()
		{
			if (m_Commander == null)
				return;
			NDrawingDocument document = m_Commander.Document;
			NDrawingView view = m_Commander.m_View;
			if (document == null || view == null)
				return;
			NTransactionResult result = view.Selection.BatchLayout.RemoveVerticalSpacing(view.Selection.AnchorNode);
			view.ProcessTransactionResult(result);
		}
		protected override bool IsEnabled()
		{
			NDrawingView view = m_Commander.m_View;
			NDrawingDocument document = m_Commander.Document;
			return view.Selection.BatchLayout.CanRemoveVerticalSpacing(view.Selection.AnchorNode);
		}
	}

	public class NCenterInDocumentHorizontallyCommand : NBatchButtonCommand
	{
		public NCenterInDocumentHorizontallyCommand() : base((int)DiagramCommandRange.OrderedEdit, (int)DiagramCommand.CenterInDocumentHorizontally, "Center horizontally", "Center horizontally") { }
		public override void Execute()
		{
			if (m_Commander == null)
				return;
			NDrawingDocument document = m_Commander.Document;
			NDrawingView view = m_Commander.m_View;
			if (document == null || view == null)
				return;
			NTransactionResult result = view.Selection.BatchLayout.CenterInDocument(true, false);
			view.ProcessTransactionResult(result);
		}
		protected override bool IsEnabled()
		{
			NDrawingView view = m_Commander.m_View;
			NDrawingDocument document = m_Commander.Document;
			return view.Selection.BatchLayout.CanCenterInDocument();
		}
	}

	public class NCenterInDocumentVerticallyCommand : NBatchButtonCommand
	{
		public NCenterInDocumentVerticallyCommand() : base((int)DiagramCommandRange.OrderedEdit, (int)DiagramCommand.CenterInDocumentVertically, "Center vertically", "Center vertically") { }
		public override void Execute()
		{
			if (m_Commander == null)
				return;
			NDrawingDocument document = m_Commander.Document;
			NDrawingView view = m_Commander.m_View;
			if (document == null || view == null)
				return;
			NTransactionResult result = view.Selection.BatchLayout.CenterInDocument(false, true);
			view.ProcessTransactionResult(result);
		}
		protected override bool IsEnabled()
		{
			NDrawingView view = m_Commander.m_View;
			NDrawingDocument document = m_Commander.Document;
			return view.Selection.BatchLayout.CanCenterInDocument();
		}
	}
}

/*
 * Defines the edit commands. Copy, paste and delete act on the focused view through CanRun and Run
 * overrides. Undo and the three select-all commands reach the view and the document through
 * m_Commander. The CanRun overrides call the same view and pass the same view.Selection.Nodes that
 * Run passes, so the enabled state is tested against exactly what Run would act on. The select-all
 * commands hand the active layer's children, all of them or a filtered subset, to SingleSelect and
 * then refresh the view. The m_Commander-based members first check the commander and whichever of
 * view, document or active layer they use, then return false or do nothing when one is null.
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
	public class NCopyCommand : NFocusedViewCommand
	{
		public NCopyCommand() : base((int)DiagramCommand.EditCopy, "Copy", new NShortcut(Keys.C, Keys.Control)) { }

		/// <summary>
		/// Checks the same node collection that Run copies, so the answer matches what a copy would
		/// act on.
		/// </summary>
		protected override bool CanRun(NView view)
		{
			return view.CanCopy(view.Selection.Nodes);
		}
		protected override void Run(NView view)
		{
			view.Copy(view.Selection.Nodes);
		}
	}

	public class NPasteCommand : NFocusedViewCommand
	{
		public NPasteCommand() : base((int)DiagramCommand.EditPaste, "Paste", new NShortcut(Keys.V, Keys.Control)) { }

		protected override bool CanRun(NView view)
		{
			return view.CanPaste();
		}
		protected override void Run(NView view)
		{
			view.Paste();
		}
	}

	public class NDeleteCommand : NFocusedViewCommand
	{
		public NDeleteCommand() : base((int)DiagramCommand.EditDelete, "Delete", new NShortcut(Keys.Delete, Keys.None)) { }

		/// <summary>
		/// Uses the same selected nodes as Run, so the delete button reflects whether that exact
		/// set can be deleted.
		/// </summary>
		protected override bool CanRun(NView view)
		{
			return view.CanDelete(view.Selection.Nodes);
		}
		protected override void Run(NView view)
		{
			view.Delete(view.Selection.Nodes);
		}
	}

	public class NUndoCommand : NDiagramButtonCommand
	{
		public NUndoCommand() : base((int)DiagramCommandRange.EditCut, (int)DiagramCommand.EditUndo, "Undo", "Undo", new NShortcut(Keys.Z, Keys.Control)) { }
		/// <summary>
		/// Returns false without a commander or a document; otherwise it defers to the history
		/// service, so the button follows whether there is anything to undo.
		/// </summary>
		public override bool Enabled
		{
			get
			{
				if (m_Commander == null)
					return false;
				NDrawingDocument doc = m_Commander.Document;
				if (doc == null)
					return false;
				return doc.HistoryService.CanUndo();
			}
		}
		/// <summary>
		/// Builds the UI item through the commander's CreateUndoRedoUICommand with true as its
		/// flag, and returns null when there is no commander.
		/// </summary>
		public override object CreateUICommand()
		{
			if (m_Commander == null)
				return null;
			return m_Commander.CreateUndoRedoUICommand(this, true);
		}
		public override void Execute()
		{
			if (m_Commander == null)
				return;
			NDrawingDocument doc = m_Commander.Document;
			if (doc == null)
				return;
			// CanUndo is checked again before undoing, so a call made when there is nothing to
			// undo changes nothing.
			if (doc.HistoryService != null && doc.HistoryService.CanUndo())
				doc.HistoryService.Undo();
		}
	}

	public class NSelectAllCommand : NDiagramButtonCommand
	{
		public NSelectAllCommand() : base((int)DiagramCommandRange.EditCut, (int)DiagramCommand.EditSelectAll, "Select all", "Select all", new NShortcut(Keys.A, Keys.Control)) { }
		/// <summary>
		/// Requires a commander, a view, a document and an active layer, the same things Execute
		/// needs before it selects.
		/// </summary>
		public override bool Enabled
		{
			get
			{
				if (m_Commander == null || m_Commander.m_View == null || m_Commander.Document == null)
					return false;
				return m_Commander.Document.ActiveLayer != null;
			}
		}
		public override void Execute()
		{
			if (m_Commander == null)
				return;
			NDrawingView view = m_Commander.m_View;
			NDrawingDocument document = m_Commander.Document;
			if (view == null || document == null || document.ActiveLayer == null)
				return;
			// Only the children of the active layer are passed to SingleSelect, and SmartRefresh
			// then redraws the view so the new selection shows.
			view.Selection.SingleSelect(document.ActiveLayer.Children);
			view.SmartRefresh();
		}
	}

	public class NSelectAll1DShapesCommand : NDiagramButtonCommand
	{
		public NSelectAll1DShapesCommand() : base((int)DiagramCommandRange.EditCut, (int)DiagramCommand.EditSelectAll1DShapes, "Select all 1D shapes", "Select all 1D shapes") { }
		public override bool Enabled
		{
			get
			{
				if (m_Commander == null || m_Commander.m_View == null || m_Commander.Document == null)
					return false;
				return m_Commander.Document.ActiveLayer != null;
			}
		}
		public override void Execute()
		{
			if (m_Commander == null)
				return;
			NDrawingView view = m_Commander.m_View;
			NDrawingDocument document = m_Commander.Document;
			if (view == null || document == null || document.ActiveLayer == null)
				return;
			// Works like select all, except that the layer's children are first narrowed by
			// NFilters.GraphEdge.
			view.Selection.SingleSelect(document.ActiveLayer.Children.Filter(Nevron.Diagram.Filters.NFilters.GraphEdge));
			view.SmartRefresh();
		}
	}

	public class NSelectAll2DShapesCommand : NDiagramButtonCommand
	{
		public NSelectAll2DShapesCommand() : base((int)DiagramCommandRange.EditCut, (int)DiagramCommand.EditSelectAll2DShapes, "Select all 2D shapes", "Select all 2D shapes") { }
		public override bool Enabled
		{
			get
			{
				if (m_Commander == null || m_Commander.m_View == null || m_Commander.Document == null)
					return false;
				return m_Commander.Document.ActiveLayer != null;
			}
		}
		public override void Execute()
		{
			if (m_Commander == null)
				return;
			NDrawingView view = m_Commander.m_View;
			NDrawingDocument document = m_Commander.Document;
			if (view == null || document == null || document.ActiveLayer == null)
				return;
			// Works like select all, except that the layer's children are first narrowed by
			// NFilters.Shape2D.
			view.Selection.SingleSelect(document.ActiveLayer.Children.Filter(Nevron.Diagram.Filters.NFilters.Shape2D));
			view.SmartRefresh();
		}
	}
}

/*
 * Commands of the modify range that act on the current drawing view's selection: flipping,
 * rotating, reordering, grouping, decomposing, nudging, rerouting and updating model bounds. Each
 * command pairs a check with an action on one of the selection's batch objects, and its enabled
 * state comes from that check. The NSelectionBatchCommand subclasses supply only Run and CanRun.
 * The others read the view and document from m_Commander themselves. Group, decompose, reroute and
 * update-bounds pass their transaction result to the view's ProcessTransactionResult, while the
 * nudges refresh every view of the document instead.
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
	public class NFlipVerticalCommand : NSelectionBatchCommand
	{
		public NFlipVerticalCommand() : base((int)DiagramCommandRange.Modify, (int)DiagramCommand.ShapeFlipVertically, "Flip vertical", new NShortcut(Keys.J, Keys.Control)) { }

		/// <summary>
		/// FlipVertical(false) is matched by CanFlip(false), so the command is enabled on the same
		/// terms the flip runs with.
		/// </summary>
		protected override NTransactionResult Run(NDrawingView view, NDrawingDocument document)
		{
			return view.Selection.BatchTransform.FlipVertical(false);
		}
		protected override bool CanRun(NDrawingView view, NDrawingDocument document)
		{
			return view.Selection.BatchTransform.CanFlip(false);
		}
	}

	public class NRotateLeftCommand : NSelectionBatchCommand
	{
		public NRotateLeftCommand() : base((int)DiagramCommandRange.Modify, (int)DiagramCommand.ShapeRotateLeft, "Rotate left", new NShortcut(Keys.L, Keys.Control)) { }

		protected override NTransactionResult Run(NDrawingView view, NDrawingDocument document)
		{
			// The document's rotation step is negated to turn left. With a step of 15, the
			// selection turns by -15, and CanRun asks about that same angle.
			return view.Selection.BatchTransform.Rotate(-document.Settings.RotationStep, false);
		}
		protected override bool CanRun(NDrawingView view, NDrawingDocument document)
		{
			return view.Selection.BatchTransform.CanRotate(-document.Settings.RotationStep, false);
		}
	}

	/// <summary>
	/// The three reorder commands differ only in which BatchReorder pair they call, each checking
	/// with the matching Can method.
	/// </summary>
	public class NSendToBackCommand : NSelectionBatchCommand
	{
		public NSendToBackCommand() : base((int)DiagramCommandRange.Modify, (int)DiagramCommand.ShapeSendToBack, "Send to back") { }

		protected override NTransactionResult Run(NDrawingView view, NDrawingDocument document)
		{
			return view.Selection.BatchReorder.SendToBack(false);
		}
		protected override bool CanRun(NDrawingView view, NDrawingDocument document)
		{
			return view.Selection.BatchReorder.CanSendToBack(false);
		}
	}

	public class NBringForwardCommand : NSelectionBatchCommand
	{
		public NBringForwardCommand() : base((int)DiagramCommandRange.Modify, (int)DiagramCommand.ShapeBringForward, "Bring forward") { }

		protected override NTransactionResult Run(NDrawingView view, NDrawingDocument document)
		{
			return view.Selection.BatchReorder.BringForward(false);
		}
		protected override bool CanRun(NDrawingView view, NDrawingDocument document)
		{
			return view.Selection.BatchReorder.CanBringForward(false);
		}
	}

	public class NSendBackwardCommand : NSelectionBatchCommand
	{
		public NSendBackwardCommand() : base((int)DiagramCommandRange.Modify, (int)DiagramCommand.ShapeSendBackward, "Send backward") { }

		protected override NTransactionResult Run(NDrawingView view, NDrawingDocument document)
		{
			return view.Selection.BatchReorder.SendBackward(false);
		}
		protected override bool CanRun(NDrawingView view, NDrawingDocument document)
		{
			return view.Selection.BatchReorder.CanSendBackward(false);
		}
	}

	public class NGroupCommand : NDiagramButtonCommand
	{
		public NGroupCommand() : base((int)DiagramCommandRange.Modify, (int)DiagramCommand.ShapeGroup, "Group", "Group", new NShortcut(Keys.G, Keys.Control)) { }
		public override bool Enabled
		{
			get
			{
				if (m_Commander == null)
					return false;
				NDrawingView view = m_Commander.m_View;
				NDrawingDocument document = m_Commander.Document;
				if (view == null || document == null || document.ActiveLayer == null)
					return false;
				// Grouping needs a target layer, so a document without an active layer disables
				// the command, just as a missing view does.
				return view.Selection.BatchGroup.CanGroup(document.ActiveLayer, false);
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
			NGroup created = null;
			// The new group comes back through created. When one was made, it becomes the single
			// selected node before the result is processed, so the group alone is left selected.
			NTransactionResult result = view.Selection.BatchGroup.Group(document.ActiveLayer, false, out created);
			if (created != null)
				view.Selection.SingleSelect((INNode)created);
			view.ProcessTransactionResult(result);
		}
	}

	public class NDecomposeCommand : NDiagramButtonCommand
	{
		public NDecomposeCommand() : base((int)DiagramCommandRange.Modify, (int)DiagramCommand.ShapeDecompose, "Decompose", "Decompose", new NShortcut(Keys.D, Keys.Control | Keys.Shift)) { }
		public override bool Enabled
		{
			get
			{
				if (m_Commander == null)
					return false;
				NDrawingView view = m_Commander.m_View;
				NDrawingDocument document = m_Commander.Document;
				if (view == null || document == null || document.ActiveLayer == null)
					return false;
				return view.Selection.BatchDecompose.CanDecompose(document.ActiveLayer, false);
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
			NNodeList created = null;
			// Decompose hands back the nodes it produced; when there are any, they replace the
			// selection before the result is processed.
			NTransactionResult result = view.Selection.BatchDecompose.Decompose(document.ActiveLayer, false, out created);
			if (created != null)
				view.Selection.SingleSelect(created);
			view.ProcessTransactionResult(result);
		}
	}

	public class NNudgeRightCommand : NBatchButtonCommand
	{
		public NNudgeRightCommand() : base((int)DiagramCommandRange.Modify, (int)DiagramCommand.NudgeRight, "Nudge right", "Nudge right") { }
		public override void Execute()
		{
			if (m_Commander == null)
				return;
			NDrawingDocument document = m_Commander.Document;
			NDrawingView view = m_Commander.m_View;
			if (document == null || view == null)
				return;
			// The setting is divided by the view's horizontal scene-to-device scale. A setting of
			// 4 at a scale of 2 gives a delta of 2, and at a scale of 0.5 a delta of 8.
			float delta = document.Settings.NudgeRight / view.SceneScaleToDeviceX;
			view.Selection.BatchTranslate.Translate(CompassDirection.E, delta, false, false);
			// Every view showing the document is refreshed after the move, not only this one.
			document.SmartRefreshAllViews();
		}
		protected override bool IsEnabled()
		{
			// IsEnabled repeats the delta calculation from Execute and asks whether a move of
			// delta along x and 0 along y is allowed.
			NDrawingView view = m_Commander.m_View;
			NDrawingDocument document = m_Commander.Document;
			float delta = document.Settings.NudgeRight / view.SceneScaleToDeviceX;
			return view.Selection.BatchTranslate.CanTranslate(delta, 0, false, false);
		}
	}

	public class NNudgeBottomCommand : NBatchButtonCommand
	{
		public NNudgeBottomCommand() : base((int)DiagramCommandRange.Modify, (int)DiagramCommand.NudgeBottom, "Nudge bottom", "Nudge bottom") { }
		public override void Execute()
		{
			if (m_Commander == null)
				return;
			NDrawingDocument document = m_Commander.Document;
			NDrawingView view = m_Commander.m_View;
			if (document == null || view == null)
				return;
			// This works like the right nudge but uses the vertical scale, so NudgeBottom 3 at a
			// scale of 1.5 gives a delta of 2.
			float delta = document.Settings.NudgeBottom / view.SceneScaleToDeviceY;
			view.Selection.BatchTranslate.Translate(CompassDirection.Down, delta, false, false);
			document.SmartRefreshAllViews();
		}
		protected override bool IsEnabled()
		{
			NDrawingView view = m_Commander.m_View;
			NDrawingDocument document = m_Commander.Document;
			float delta = document.Settings.NudgeBottom / view.SceneScaleToDeviceY;
			// Here the delta is the second argument, the y offset, with 0 along x, mirroring the
			// right nudge.
			return view.Selection.BatchTranslate.CanTranslate(0, delta, false, false);
		}
	}

	public class NRerouteCommand : NDiagramButtonCommand
	{
		public NRerouteCommand() : base((int)DiagramCommandRange.Modify, (int)DiagramCommand.Reroute, "Reroute", "Reroute") { }
		public override bool Enabled
		{
			get
			{
				if (m_Commander == null || m_Commander.m_View == null)
					return false;
				// Enablement depends only on the selection; unlike grouping, no active layer or
				// document is needed.
				return m_Commander.m_View.Selection.BatchAction.CanReroute();
			}
		}
		public override void Execute()
		{
			if (m_Commander == null)
				return;
			NDrawingView view = m_Commander.m_View;
			if (view == null)
				return;
			// As with the other transaction commands, the view takes the result to finish the
			// change.
			NTransactionResult result = view.Selection.BatchAction.Reroute(false);
			view.ProcessTransactionResult(result);
		}
	}

	public class NUpdateModelBoundsCommand : NDiagramButtonCommand
	{
		public NUpdateModelBoundsCommand() : base((int)DiagramCommandRange.Modify, (int)DiagramCommand.UpdateModelBounds, "Update model bounds", "Update model bounds") { }
		public override bool Enabled
		{
			get
			{
				if (m_Commander == null || m_Commander.m_View == null)
					return false;
				// Like rerouting, this checks only the selection's BatchAction, with no document
				// or layer test.
				return m_Commander.m_View.Selection.BatchAction.CanUpdateModelBounds();
			}
		}
		public override void Execute()
		{
			if (m_Commander == null)
				return;
			NDrawingView view = m_Commander.m_View;
			if (view == null)
				return;
			NTransactionResult result = view.Selection.BatchAction.UpdateModelBounds(false);
			view.ProcessTransactionResult(result);
		}
	}
}

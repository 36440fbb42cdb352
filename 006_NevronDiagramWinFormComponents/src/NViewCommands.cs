/*
 * View-menu commands that show and change how the current drawing view looks: grid, shadow and
 * arrowhead visibility, snapping, grid style, view layout, and whether side controls such as the
 * property browser are shown. The NViewStateCommand subclasses supply IsChecked, which reads one
 * view setting for the check mark, and Apply, which toggles or sets it and usually repaints.
 * NToggleDockedControlCommand handles controls that may sit in a docking panel. The two option
 * menus list the grid-style and layout commands and show the image of whichever one is current.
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
	public class NToggleGridCommand : NViewStateCommand
	{
		public NToggleGridCommand() : base((int)DiagramCommandRange.View, (int)DiagramCommand.ToggleGrid, "Grid") { }

		protected override bool IsChecked(NDrawingView view)
		{
			return view.Grid.Visible;
		}
		protected override void Apply(NDrawingView view)
		{
			// A toggle reads the current value and stores its negation; Refresh then repaints so
			// the change is visible.
			view.Grid.Visible = !view.Grid.Visible;
			view.Refresh();
		}
	}

	public class NToggleShadowsCommand : NViewStateCommand
	{
		/// <summary>
		/// Shadows and arrowheads are switched through the view's GlobalVisibility settings.
		/// </summary>
		public NToggleShadowsCommand() : base((int)DiagramCommandRange.View, (int)DiagramCommand.ToggleShadows, "Shadows") { }

		protected override bool IsChecked(NDrawingView view)
		{
			return view.GlobalVisibility.ShowShadows;
		}
		protected override void Apply(NDrawingView view)
		{
			view.GlobalVisibility.ShowShadows = !view.GlobalVisibility.ShowShadows;
			view.Refresh();
		}
	}

	public class NToggleArrowheadsCommand : NViewStateCommand
	{
		public NToggleArrowheadsCommand() : base((int)DiagramCommandRange.View, (int)DiagramCommand.ToggleArrowheads, "Arrowheads") { }

		protected override bool IsChecked(NDrawingView view)
		{
			return view.GlobalVisibility.ShowArrowheads;
		}
		protected override void Apply(NDrawingView view)
		{
			view.GlobalVisibility.ShowArrowheads = !view.GlobalVisibility.ShowArrowheads;
			view.Refresh();
		}
	}

	/// <summary>
	/// Shows or hides one of the commander's controls, or the docking panel that holds it,
	/// as NToggleLibraryBrowserCommand does for the library browser.
	/// </summary>
	public abstract class NToggleDockedControlCommand : NDiagramCheckButtonCommand
	{
		/// <summary>
		/// Both captions the base takes get the same text, and every subclass is placed in the view
		/// range.
		/// </summary>
		protected NToggleDockedControlCommand(int id, string text) : base((int)DiagramCommandRange.View, id, text, text) { }

		/// <summary>
		/// Subclasses return the control to show or hide, or null when the commander or control is
		/// missing, which disables the command.
		/// </summary>
		protected abstract Control ToggledControl { get; }

		public override bool Enabled
		{
			get { return m_Commander != null && ToggledControl != null; }
		}
		public override bool Checked
		{
			get
			{
				if (m_Commander == null)
					return false;
				Control control = ToggledControl;
				if (control == null)
					return false;
				// A docking panel among the control's ancestors decides the state: the control
				// counts as shown while that panel's DockState is anything but Unknown. A control
				// with no such panel counts as shown while it is Visible.
				NDockingPanel dockingPanel = NControlHelper.GetParentOfType(control, typeof(NDockingPanel)) as NDockingPanel;
				if (dockingPanel == null)
					return control.Visible;
				else
					return dockingPanel.DockState != DockState.Unknown;
			}
		}
		public override void Execute()
		{
			if (m_Commander == null)
				return;
			Control control = ToggledControl;
			if (control == null)
				return;
			// The current state is read before acting, and the action inverts it. A shown panel is
			// closed and a hidden one displayed, while a control outside any panel has its Visible
			// flipped.
			bool checkedState = Checked;
			NDockingPanel dockingPanel = NControlHelper.GetParentOfType(control, typeof(NDockingPanel)) as NDockingPanel;
			if (dockingPanel != null)
			{
				if (checkedState)
					dockingPanel.Close();
				else
					dockingPanel.Display();
			}
			else
				control.Visible = !checkedState;
		}
	}

	public class NTogglePropertyBrowserCommand : NToggleDockedControlCommand
	{
		public NTogglePropertyBrowserCommand() : base((int)DiagramCommand.TogglePropertyBrowser, "Property browser") { }

		protected override Control ToggledControl
		{
			// m_Commander is checked here too, so ToggledControl yields null instead of failing
			// when no commander is attached.
			get { return m_Commander == null ? null : m_Commander.m_PropertyBrowser; }
		}
	}

	public class NTogglePanAndZoomCommand : NToggleDockedControlCommand
	{
		public NTogglePanAndZoomCommand() : base((int)DiagramCommand.TogglePanAndZoom, "Pan and zoom") { }

		protected override Control ToggledControl
		{
			get { return m_Commander == null ? null : m_Commander.m_PanAndZoomControl; }
		}
	}

	public class NToggleSnapToRulersCommand : NViewStateCommand
	{
		public NToggleSnapToRulersCommand() : base((int)DiagramCommandRange.View, (int)DiagramCommand.ToggleSnapToRulers, "Snap to rulers") { }

		protected override bool IsChecked(NDrawingView view)
		{
			// The snap toggles only change the snap manager's flag; no refresh follows, unlike the
			// grid and shadow toggles.
			return view.SnapManager.SnapTo.Rulers;
		}
		protected override void Apply(NDrawingView view)
		{
			view.SnapManager.SnapTo.Rulers = !view.SnapManager.SnapTo.Rulers;
		}
	}

	public class NToggleSnapRotationCommand : NViewStateCommand
	{
		public NToggleSnapRotationCommand() : base((int)DiagramCommandRange.View, (int)DiagramCommand.ToggleSnapRotation, "Snap rotation") { }

		protected override bool IsChecked(NDrawingView view)
		{
			return view.SnapManager.SnapTo.Rotation;
		}
		protected override void Apply(NDrawingView view)
		{
			view.SnapManager.SnapTo.Rotation = !view.SnapManager.SnapTo.Rotation;
		}
	}

	public class NSetGridStyleToMajorDotsCommand : NViewStateCommand
	{
		public NSetGridStyleToMajorDotsCommand() : base((int)DiagramCommandRange.View, (int)DiagramCommand.SetGridStyleToMajorDots, "Major dots") { }

		protected override bool IsChecked(NDrawingView view)
		{
			// A setting command is checked when the view already has its value, so the command for
			// the current grid style carries the check.
			return view.Grid.GridStyle == GridStyle.MajorDots;
		}
		protected override void Apply(NDrawingView view)
		{
			view.Grid.GridStyle = GridStyle.MajorDots;
			// SmartRefresh follows a grid-style or layout change, where the visibility toggles
			// above call Refresh.
			view.SmartRefresh();
		}
	}

	public class NSetGridStyleToInterlacedHorizontallyCommand : NViewStateCommand
	{
		public NSetGridStyleToInterlacedHorizontallyCommand() : base((int)DiagramCommandRange.View, (int)DiagramCommand.SetGridStyleToInterlacedHorizontally, "Interlaced horizontally") { }

		protected override bool IsChecked(NDrawingView view)
		{
			return view.Grid.GridStyle == GridStyle.InterlacedHorizontally;
		}
		protected override void Apply(NDrawingView view)
		{
			view.Grid.GridStyle = GridStyle.InterlacedHorizontally;
			view.SmartRefresh();
		}
	}

	public class NSetViewLayoutToNormalCommand : NViewStateCommand
	{
		public NSetViewLayoutToNormalCommand() : base((int)DiagramCommandRange.ViewLayout, (int)DiagramCommand.SetViewLayoutToNormal, "Normal") { }

		protected override bool IsChecked(NDrawingView view)
		{
			return view.ViewLayout == ViewLayout.Normal;
		}
		protected override void Apply(NDrawingView view)
		{
			// The layout commands follow the grid-style pattern: checked when the view's
			// ViewLayout equals their value, and applying sets it and calls SmartRefresh.
			view.ViewLayout = ViewLayout.Normal;
			view.SmartRefresh();
		}
	}

	public class NSetViewLayoutToFitCommand : NViewStateCommand
	{
		public NSetViewLayoutToFitCommand() : base((int)DiagramCommandRange.ViewLayout, (int)DiagramCommand.SetViewLayoutToFit, "Fit") { }

		protected override bool IsChecked(NDrawingView view)
		{
			return view.ViewLayout == ViewLayout.Fit;
		}
		protected override void Apply(NDrawingView view)
		{
			view.ViewLayout = ViewLayout.Fit;
			view.SmartRefresh();
		}
	}

	public class NSetViewLayoutToStretchCommand : NViewStateCommand
	{
		public NSetViewLayoutToStretchCommand() : base((int)DiagramCommandRange.ViewLayout, (int)DiagramCommand.SetViewLayoutToStretch, "Stretch") { }

		protected override bool IsChecked(NDrawingView view)
		{
			return view.ViewLayout == ViewLayout.Stretch;
		}
		protected override void Apply(NDrawingView view)
		{
			view.ViewLayout = ViewLayout.Stretch;
			view.SmartRefresh();
		}
	}

	public class NChangeGridStyleCommand : NDiagramOptionMenuCommand
	{
		public NChangeGridStyleCommand() : base((int)DiagramCommandRange.View, (int)DiagramCommand.ChangeGridStyle, "Grid style", "Grid style")
		{
			// The ids listed are the grid-style setting commands offered as this option menu's
			// items.
			m_Items = new int[] { (int)DiagramCommand.SetGridStyleToMajorLines, (int)DiagramCommand.SetGridStyleToMajorMinorLines, (int)DiagramCommand.SetGridStyleToMajorDots, (int)DiagramCommand.SetGridStyleToInterlaced, (int)DiagramCommand.SetGridStyleToInterlacedHorizontally, (int)DiagramCommand.SetGridStyleToInterlacedVertically };
		}
		public override bool Enabled
		{
			get
			{
				if (m_Commander == null || m_Commander.m_View == null)
					return false;
				// Only a view is needed; there is no selection, document or layer check.
				return true;
			}
		}
		public override bool GetSelectedItemImageInfo(out ImageList imageList, out int imageIndex)
		{
			// Both out values are set first, so every return path, including the early one and the
			// fall-through, leaves them assigned: null and -1 when no image is found.
			imageList = null;
			imageIndex = -1;
			if (m_Commander == null || m_Commander.m_View == null)
				return false;
			// Each grid style maps to the command that sets it, and that command's NDWFCR image
			// stands for the current choice; MajorDots, for example, returns the image of
			// SetGridStyleToMajorDots.
			switch (m_Commander.m_View.Grid.GridStyle)
			{
				case GridStyle.MajorLines:
					return NDWFCR.GetCommandImageInfo(DiagramCommand.SetGridStyleToMajorLines, out imageList, out imageIndex);
				case GridStyle.MajorMinorLines:
					return NDWFCR.GetCommandImageInfo(DiagramCommand.SetGridStyleToMajorMinorLines, out imageList, out imageIndex);
				case GridStyle.MajorDots:
					return NDWFCR.GetCommandImageInfo(DiagramCommand.SetGridStyleToMajorDots, out imageList, out imageIndex);
				case GridStyle.Interlaced:
					return NDWFCR.GetCommandImageInfo(DiagramCommand.SetGridStyleToInterlaced, out imageList, out imageIndex);
				case GridStyle.InterlacedHorizontally:
					return NDWFCR.GetCommandImageInfo(DiagramCommand.SetGridStyleToInterlacedHorizontally, out imageList, out imageIndex);
				case GridStyle.InterlacedVertically:
					return NDWFCR.GetCommandImageInfo(DiagramCommand.SetGridStyleToInterlacedVertically, out imageList, out imageIndex);
			}
			// A grid style without a case above returns false with no image.
			return false;
		}
	}

	public class NChangeViewLayoutCommand : NDiagramOptionMenuCommand
	{
		public NChangeViewLayoutCommand() : base((int)DiagramCommandRange.ViewLayout, (int)DiagramCommand.ChangeViewLayout, "View layout", "View layout")
		{
			// The five layout commands, including stretch-to-width and stretch-to-height, are the
			// items of this menu.
			m_Items = new int[] { (int)DiagramCommand.SetViewLayoutToNormal, (int)DiagramCommand.SetViewLayoutToFit, (int)DiagramCommand.SetViewLayoutToStretch, (int)DiagramCommand.SetViewLayoutToStretchToWidth, (int)DiagramCommand.SetViewLayoutToStretchToHeight };
		}
		public override bool Enabled
		{
			get
			{
				if (m_Commander == null || m_Commander.m_View == null)
					return false;
				return true;
			}
		}
		public override bool GetSelectedItemImageInfo(out ImageList imageList, out int imageIndex)
		{
			imageList = null;
			imageIndex = -1;
			if (m_Commander == null || m_Commander.m_View == null)
				return false;
			// This works like the grid-style menu: the current ViewLayout picks the command whose
			// image is shown, and a layout without a case returns false with no image.
			switch (m_Commander.m_View.ViewLayout)
			{
				case ViewLayout.Normal:
					return NDWFCR.GetCommandImageInfo(DiagramCommand.SetViewLayoutToNormal, out imageList, out imageIndex);
				case ViewLayout.Fit:
					return NDWFCR.GetCommandImageInfo(DiagramCommand.SetViewLayoutToFit, out imageList, out imageIndex);
				case ViewLayout.Stretch:
					return NDWFCR.GetCommandImageInfo(DiagramCommand.SetViewLayoutToStretch, out imageList, out imageIndex);
				case ViewLayout.StretchToWidth:
					return NDWFCR.GetCommandImageInfo(DiagramCommand.SetViewLayoutToStretchToWidth, out imageList, out imageIndex);
				case ViewLayout.StretchToHeight:
					return NDWFCR.GetCommandImageInfo(DiagramCommand.SetViewLayoutToStretchToHeight, out imageList, out imageIndex);
			}
			return false;
		}
	}
}

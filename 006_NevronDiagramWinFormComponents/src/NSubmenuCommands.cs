/*
 * Menu commands that each gather a fixed set of existing diagram commands, named by their command
 * ids, under one submenu item: grouping, rotate or flip, spacing, centring and operations. Every
 * class only passes its own id and captions to the base and fills m_Items. To change what a
 * submenu contains, edit its array.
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
	public class NSubmenuGroupingCommand : NDiagramMenuCommand
	{
		public NSubmenuGroupingCommand() : base((int)DiagramCommandRange.SubmenuItem, (int)DiagramCommand.SubmenuGrouping, "Grouping", "Grouping")
		{
			// m_Items holds command ids, not command objects, cast from DiagramCommand to int like
			// the id given to the base.
			m_Items = new int[] { (int)DiagramCommand.ShapeGroup, (int)DiagramCommand.ShapeUngroup };
		}
	}

	public class NSubmenuRotateOrFlipCommand : NDiagramMenuCommand
	{
		public NSubmenuRotateOrFlipCommand() : base((int)DiagramCommandRange.SubmenuItem, (int)DiagramCommand.SubmenuRotateOrFlip, "Rotate or Flip", "Rotate or Flip")
		{
			m_Items = new int[] { (int)DiagramCommand.ShapeFlipHorizontally, (int)DiagramCommand.ShapeFlipVertically, (int)DiagramCommand.ShapeRotateLeft, (int)DiagramCommand.ShapeRotateRight };
		}
	}

	public class NSubmenuSpacingCommand : NDiagramMenuCommand
	{
		public NSubmenuSpacingCommand() : base((int)DiagramCommandRange.SubmenuItem, (int)DiagramCommand.SubmenuSpacing, "Spacing", "Spacing")
		{
			// Horizontal and vertical spacing each come in the same four kinds: make equal,
			// increase, decrease and remove.
			m_Items = new int[] { (int)DiagramCommand.MakeHorizontalSpacingEqual, (int)DiagramCommand.IncreaseHorizontalSpacing, (int)DiagramCommand.DecreaseHorizontalSpacing, (int)DiagramCommand.RemoveHorizontalSpacing, (int)DiagramCommand.MakeVerticalSpacingEqual, (int)DiagramCommand.IncreaseVerticalSpacing, (int)DiagramCommand.DecreaseVerticalSpacing, (int)DiagramCommand.RemoveVerticalSpacing };
		}
	}

	public class NSubmenuCenterCommand : NDiagramMenuCommand
	{
		public NSubmenuCenterCommand() : base((int)DiagramCommandRange.SubmenuItem, (int)DiagramCommand.SubmenuCenter, "Center", "Center")
		{
			m_Items = new int[] { (int)DiagramCommand.CenterInDocumentHorizontally, (int)DiagramCommand.CenterInDocumentVertically };
		}
	}

	public class NSubmenuOperationsCommand : NDiagramMenuCommand
	{
		public NSubmenuOperationsCommand() : base((int)DiagramCommandRange.SubmenuItem, (int)DiagramCommand.SubmenuOperations, "Operations", "Operations")
		{
			// Reroute and UpdateModelBounds here are the same ids that NRerouteCommand and
			// NUpdateModelBoundsCommand are built with in the modify commands.
			m_Items = new int[] { (int)DiagramCommand.Reroute, (int)DiagramCommand.ShapeReflex, (int)DiagramCommand.Reverse, (int)DiagramCommand.UpdateModelBounds };
		}
	}
}

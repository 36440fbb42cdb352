/*
 * Commands of the tools range: buttons that enable a drawing tool, buttons that choose the
 * connector type for new connectors, and three plain buttons. The tool and connector commands only
 * pass a command id, a caption and either an NDWFR tool entry or a ConnectorType to their bases.
 * Customize and Options hand off to dialogs shown by the commander. Insert template adds a named
 * rectangle to the active layer inside a transaction and selects it.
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
	public class NEnableCreateEllipseToolCommand : NEnableToolCommand
	{
		/// <summary>
		/// Each tool command differs only in its id, caption and NDWFR entry; another tool command
		/// would follow the same pattern with its own DiagramCommand value.
		/// </summary>
		public NEnableCreateEllipseToolCommand() : base((int)DiagramCommand.EnableCreateEllipseTool, "Ellipse tool", NDWFR.ToolCreateEllipse) { }
	}

	public class NEnableCreateCircularArcToolCommand : NEnableToolCommand
	{
		public NEnableCreateCircularArcToolCommand() : base((int)DiagramCommand.EnableCreateCircularArcTool, "Circular arc tool", NDWFR.ToolCreateCircularArc) { }
	}

	public class NEnableCreatePolylineToolCommand : NEnableToolCommand
	{
		public NEnableCreatePolylineToolCommand() : base((int)DiagramCommand.EnableCreatePolylineTool, "Polyline tool", NDWFR.ToolCreatePolyline) { }
	}

	public class NEnableCreateClosedCurveToolCommand : NEnableToolCommand
	{
		public NEnableCreateClosedCurveToolCommand() : base((int)DiagramCommand.EnableCreateClosedCurveTool, "Closed curve tool", NDWFR.ToolCreateClosedCurve) { }
	}

	public class NEnableCreateTextToolCommand : NEnableToolCommand
	{
		public NEnableCreateTextToolCommand() : base((int)DiagramCommand.EnableCreateTextTool, "Text tool", NDWFR.ToolCreateText) { }
	}

	public class NEnablePanToolCommand : NEnableToolCommand
	{
		public NEnablePanToolCommand() : base((int)DiagramCommand.EnablePanTool, "Pan tool", NDWFR.ToolPan) { }
	}

	public class NSetNewConnectorToLineCommand : NSetNewConnectorTypeCommand
	{
		/// <summary>
		/// The connector commands likewise pass only an id, a caption and the ConnectorType to use.
		/// </summary>
		public NSetNewConnectorToLineCommand() : base((int)DiagramCommand.SetNewConnectorToLine, "Line", ConnectorType.Line) { }
	}

	public class NSetNewConnectorToSingleArrowCommand : NSetNewConnectorTypeCommand
	{
		public NSetNewConnectorToSingleArrowCommand() : base((int)DiagramCommand.SetNewConnectorToSingleArrow, "Single Arrow", ConnectorType.SingleArrow) { }
	}

	public class NSetNewConnectorToStep2FirstHorizontalCommand : NSetNewConnectorTypeCommand
	{
		public NSetNewConnectorToStep2FirstHorizontalCommand() : base((int)DiagramCommand.SetNewConnectorToStep2FirstHorizontal, "Side to Top/Bottom", ConnectorType.Step2FirstHorizontal) { }
	}

	public class NSetNewConnectorToDynamicHVCommand : NSetNewConnectorTypeCommand
	{
		public NSetNewConnectorToDynamicHVCommand() : base((int)DiagramCommand.SetNewConnectorToDynamicHV, "Dynamic HV", ConnectorType.DynamicHV) { }
	}

	public class NSetNewConnectorToDynamicPolylineCommand : NSetNewConnectorTypeCommand
	{
		public NSetNewConnectorToDynamicPolylineCommand() : base((int)DiagramCommand.SetNewConnectorToDynamicPolyline, "Dynamic Polyline", ConnectorType.DynamicPolyline) { }
	}

	public class NCustomizeCommand : NDiagramButtonCommand
	{
		public NCustomizeCommand() : base((int)DiagramCommandRange.Tools, (int)DiagramCommand.Customize, "Customize...", "Customize") { }
		public override void Execute()
		{
			if (m_Commander == null)
				return;
			// With no commander there is nothing to show the dialog, so the command does nothing.
			m_Commander.ShowCustomizeDialog();
		}
	}

	public class NOptionsCommand : NDiagramButtonCommand
	{
		public NOptionsCommand() : base((int)DiagramCommandRange.Tools, (int)DiagramCommand.Options, "Options...", "Options") { }
		public override void Execute()
		{
			if (m_Commander == null)
				return;
			m_Commander.ShowOptionsDialog();
		}
	}

	public class NInsertTemplateCommand : NDiagramButtonCommand
	{
		public NInsertTemplateCommand() : base((int)DiagramCommandRange.Tools, (int)DiagramCommand.InsertTemplate, "Insert template", "Insert template") { }
		public override bool Enabled
		{
			get
			{
				// The command is offered only when there is a view, a document and an active layer
				// to receive the shape.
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
			// the template is a shape of the default size at the centre of the page
			NPointF center = document.Bounds.Center;
			// Subtracting half of the 80 by 40 size centres the shape on the page centre. A centre
			// of (200, 150) gives a corner at (160, 130).
			NShape shape = new NRectangleShape(center.X - 40, center.Y - 20, 80, 40);
			shape.Name = "Template";
			// Adding the child between StartTransaction and Commit records the insertion as one
			// transaction named after the command.
			document.StartTransaction("Insert template");
			document.ActiveLayer.AddChild(shape);
			document.Commit();
			// The new shape becomes the only selection, and SmartRefresh then redraws the view.
			view.Selection.SingleSelect(shape);
			view.SmartRefresh();
		}
	}
}

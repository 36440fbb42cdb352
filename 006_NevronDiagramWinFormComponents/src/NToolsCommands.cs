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
	public class NEnableCreateEllipseToolCommand : NDiagramCheckButtonCommand
	{
		public NEnableCreateEllipseToolCommand() : base((int)DiagramCommandRange.Tools, (int)DiagramCommand.EnableCreateEllipseTool, "Ellipse tool", "Ellipse tool") { }
		public override bool Enabled
		{
			get
			{
				if (m_Commander == null || m_Commander.m_View == null)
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
				NDrawingView view = m_Commander.m_View;
				if (view == null)
					return false;
				return view.Controller.Tools.IsToolEnabled(NDWFR.ToolCreateEllipse);
			}
		}
		public override void Execute()
		{
			if (m_Commander == null)
				return;
			NDrawingView view = m_Commander.m_View;
			if (view == null)
				return;
			view.Controller.Tools.SingleEnableTool(NDWFR.ToolCreateEllipse);
		}
	}

	public class NEnableCreateCircularArcToolCommand : NDiagramCheckButtonCommand
	{
		public NEnableCreateCircularArcToolCommand() : base((int)DiagramCommandRange.Tools, (int)DiagramCommand.EnableCreateCircularArcTool, "Circular arc tool", "Circular arc tool") { }
		public override bool Enabled
		{
			get
			{
				if (m_Commander == null || m_Commander.m_View == null)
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
				NDrawingView view = m_Commander.m_View;
				if (view == null)
					return false;
				return view.Controller.Tools.IsToolEnabled(NDWFR.ToolCreateCircularArc);
			}
		}
		public override void Execute()
		{
			if (m_Commander == null)
				return;
			NDrawingView view = m_Commander.m_View;
			if (view == null)
				return;
			view.Controller.Tools.SingleEnableTool(NDWFR.ToolCreateCircularArc);
		}
	}

	public class NEnableCreatePolylineToolCommand : NDiagramCheckButtonCommand
	{
		public NEnableCreatePolylineToolCommand() : base((int)DiagramCommandRange.Tools, (int)DiagramCommand.EnableCreatePolylineTool, "Polyline tool", "Polyline tool") { }
		public override bool Enabled
		{
			get
			{
				if (m_Commander == null || m_Commander.m_View == null)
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
				NDrawingView view = m_Commander.m_View;
				if (view == null)
					return false;
				return view.Controller.Tools.IsToolEnabled(NDWFR.ToolCreatePolyline);
			}
		}
		public override void Execute()
		{
			if (m_Commander == null)
				return;
			NDrawingView view = m_Commander.m_View;
			if (view == null)
				return;
			view.Controller.Tools.SingleEnableTool(NDWFR.ToolCreatePolyline);
		}
	}

	public class NEnableCreateClosedCurveToolCommand : NDiagramCheckButtonCommand
	{
		public NEnableCreateClosedCurveToolCommand() : base((int)DiagramCommandRange.Tools, (int)DiagramCommand.EnableCreateClosedCurveTool, "Closed curve tool", "Closed curve tool") { }
		public override bool Enabled
		{
			get
			{
				if (m_Commander == null || m_Commander.m_View == null)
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
				NDrawingView view = m_Commander.m_View;
				if (view == null)
					return false;
				return view.Controller.Tools.IsToolEnabled(NDWFR.ToolCreateClosedCurve);
			}
		}
		public override void Execute()
		{
			if (m_Commander == null)
				return;
			NDrawingView view = m_Commander.m_View;
			if (view == null)
				return;
			view.Controller.Tools.SingleEnableTool(NDWFR.ToolCreateClosedCurve);
		}
	}

	public class NEnableCreateTextToolCommand : NDiagramCheckButtonCommand
	{
		public NEnableCreateTextToolCommand() : base((int)DiagramCommandRange.Tools, (int)DiagramCommand.EnableCreateTextTool, "Text tool", "Text tool") { }
		public override bool Enabled
		{
			get
			{
				if (m_Commander == null || m_Commander.m_View == null)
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
				NDrawingView view = m_Commander.m_View;
				if (view == null)
					return false;
				return view.Controller.Tools.IsToolEnabled(NDWFR.ToolCreateText);
			}
		}
		public override void Execute()
		{
			if (m_Commander == null)
				return;
			NDrawingView view = m_Commander.m_View;
			if (view == null)
				return;
			view.Controller.Tools.SingleEnableTool(NDWFR.ToolCreateText);
		}
	}

	public class NEnablePanToolCommand : NDiagramCheckButtonCommand
	{
		public NEnablePanToolCommand() : base((int)DiagramCommandRange.Tools, (int)DiagramCommand.EnablePanTool, "Pan tool", "Pan tool") { }
		public override bool Enabled
		{
			get
			{
				if (m_Commander == null || m_Commander.m_View == null)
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
				NDrawingView view = m_Commander.m_View;
				if (view == null)
					return false;
				return view.Controller.Tools.IsToolEnabled(NDWFR.ToolPan);
			}
		}
		public override void Execute()
		{
			if (m_Commander == null)
				return;
			NDrawingView view = m_Commander.m_View;
			if (view == null)
				return;
			view.Controller.Tools.SingleEnableTool(NDWFR.ToolPan);
		}
	}

	public class NSetNewConnectorToLineCommand : NDiagramCheckButtonCommand
	{
		public NSetNewConnectorToLineCommand() : base((int)DiagramCommandRange.Tools, (int)DiagramCommand.SetNewConnectorToLine, "Line", "Line") { }
		public override bool Enabled
		{
			get
			{
				if (m_Commander == null || m_Commander.m_View == null)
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
				NDrawingView view = m_Commander.m_View;
				if (view == null)
					return false;
				NCreateConnectorTool tool = view.Controller.Tools.GetToolByName(NDWFR.ToolCreateConnector) as NCreateConnectorTool;
				if (tool == null)
					return false;
				return tool.ConnectorType == ConnectorType.Line;
			}
		}
		public override void Execute()
		{
			if (m_Commander == null)
				return;
			NDrawingView view = m_Commander.m_View;
			if (view == null)
				return;
			NCreateConnectorTool tool = view.Controller.Tools.GetToolByName(NDWFR.ToolCreateConnector) as NCreateConnectorTool;
			if (tool == null)
				return;
			tool.ConnectorType = ConnectorType.Line;
			view.Controller.Tools.SingleEnableTool(NDWFR.ToolCreateConnector);
		}
	}

	public class NSetNewConnectorToSingleArrowCommand : NDiagramCheckButtonCommand
	{
		public NSetNewConnectorToSingleArrowCommand() : base((int)DiagramCommandRange.Tools, (int)DiagramCommand.SetNewConnectorToSingleArrow, "Single Arrow", "Single Arrow") { }
		public override bool Enabled
		{
			get
			{
				if (m_Commander == null || m_Commander.m_View == null)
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
				NDrawingView view = m_Commander.m_View;
				if (view == null)
					return false;
				NCreateConnectorTool tool = view.Controller.Tools.GetToolByName(NDWFR.ToolCreateConnector) as NCreateConnectorTool;
				if (tool == null)
					return false;
				return tool.ConnectorType == ConnectorType.SingleArrow;
			}
		}
		public override void Execute()
		{
			if (m_Commander == null)
				return;
			NDrawingView view = m_Commander.m_View;
			if (view == null)
				return;
			NCreateConnectorTool tool = view.Controller.Tools.GetToolByName(NDWFR.ToolCreateConnector) as NCreateConnectorTool;
			if (tool == null)
				return;
			tool.ConnectorType = ConnectorType.SingleArrow;
			view.Controller.Tools.SingleEnableTool(NDWFR.ToolCreateConnector);
		}
	}

	public class NSetNewConnectorToStep2FirstHorizontalCommand : NDiagramCheckButtonCommand
	{
		public NSetNewConnectorToStep2FirstHorizontalCommand() : base((int)DiagramCommandRange.Tools, (int)DiagramCommand.SetNewConnectorToStep2FirstHorizontal, "Side to Top/Bottom", "Side to Top/Bottom") { }
		public override bool Enabled
		{
			get
			{
				if (m_Commander == null || m_Commander.m_View == null)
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
				NDrawingView view = m_Commander.m_View;
				if (view == null)
					return false;
				NCreateConnectorTool tool = view.Controller.Tools.GetToolByName(NDWFR.ToolCreateConnector) as NCreateConnectorTool;
				if (tool == null)
					return false;
				return tool.ConnectorType == ConnectorType.Step2FirstHorizontal;
			}
		}
		public override void Execute()
		{
			if (m_Commander == null)
				return;
			NDrawingView view = m_Commander.m_View;
			if (view == null)
				return;
			NCreateConnectorTool tool = view.Controller.Tools.GetToolByName(NDWFR.ToolCreateConnector) as NCreateConnectorTool;
			if (tool == null)
				return;
			tool.ConnectorType = ConnectorType.Step2FirstHorizontal;
			view.Controller.Tools.SingleEnableTool(NDWFR.ToolCreateConnector);
		}
	}

	public class NSetNewConnectorToDynamicHVCommand : NDiagramCheckButtonCommand
	{
		public NSetNewConnectorToDynamicHVCommand() : base((int)DiagramCommandRange.Tools, (int)DiagramCommand.SetNewConnectorToDynamicHV, "Dynamic HV", "Dynamic HV") { }
		public override bool Enabled
		{
			get
			{
				if (m_Commander == null || m_Commander.m_View == null)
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
				NDrawingView view = m_Commander.m_View;
				if (view == null)
					return false;
				NCreateConnectorTool tool = view.Controller.Tools.GetToolByName(NDWFR.ToolCreateConnector) as NCreateConnectorTool;
				if (tool == null)
					return false;
				return tool.ConnectorType == ConnectorType.DynamicHV;
			}
		}
		public override void Execute()
		{
			if (m_Commander == null)
				return;
			NDrawingView view = m_Commander.m_View;
			if (view == null)
				return;
			NCreateConnectorTool tool = view.Controller.Tools.GetToolByName(NDWFR.ToolCreateConnector) as NCreateConnectorTool;
			if (tool == null)
				return;
			tool.ConnectorType = ConnectorType.DynamicHV;
			view.Controller.Tools.SingleEnableTool(NDWFR.ToolCreateConnector);
		}
	}

	public class NSetNewConnectorToDynamicPolylineCommand : NDiagramCheckButtonCommand
	{
		public NSetNewConnectorToDynamicPolylineCommand() : base((int)DiagramCommandRange.Tools, (int)DiagramCommand.SetNewConnectorToDynamicPolyline, "Dynamic Polyline", "Dynamic Polyline") { }
		public override bool Enabled
		{
			get
			{
				if (m_Commander == null || m_Commander.m_View == null)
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
				NDrawingView view = m_Commander.m_View;
				if (view == null)
					return false;
				NCreateConnectorTool tool = view.Controller.Tools.GetToolByName(NDWFR.ToolCreateConnector) as NCreateConnectorTool;
				if (tool == null)
					return false;
				return tool.ConnectorType == ConnectorType.DynamicPolyline;
			}
		}
		public override void Execute()
		{
			if (m_Commander == null)
				return;
			NDrawingView view = m_Commander.m_View;
			if (view == null)
				return;
			NCreateConnectorTool tool = view.Controller.Tools.GetToolByName(NDWFR.ToolCreateConnector) as NCreateConnectorTool;
			if (tool == null)
				return;
			tool.ConnectorType = ConnectorType.DynamicPolyline;
			view.Controller.Tools.SingleEnableTool(NDWFR.ToolCreateConnector);
		}
	}

	public class NCustomizeCommand : NDiagramButtonCommand
	{
		public NCustomizeCommand() : base((int)DiagramCommandRange.Tools, (int)DiagramCommand.Customize, "Customize...", "Customize") { }
		public override void Execute()
		{
			if (m_Commander == null)
				return;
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
			NShape shape = new NRectangleShape(center.X - 40, center.Y - 20, 80, 40);
			shape.Name = "Template";
			document.StartTransaction("Insert template");
			document.ActiveLayer.AddChild(shape);
			document.Commit();
			view.Selection.SingleSelect(shape);
			view.SmartRefresh();
		}
	}
}

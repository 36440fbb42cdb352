/*
 * Drives the connector-tool button: Execute switches the view's controller to the create-connector
 * tool, Checked reports whether that tool is enabled, and Enabled requires a commander with a
 * view. GetSelectedItemImageInfo reads the tool's current ConnectorType and borrows the image of
 * the matching set-new-connector command, so the button icon follows the connector type the tool
 * will draw. Every member reaches the view through m_Commander.m_View and returns a neutral result
 * when either is null.
 */
using Nevron.Diagram.WinForm.Components;

namespace Nevron.Diagram.WinForm.Components
{
	public class NEnableCreateConnectorCommand : NDiagramOptionMenuCommand,
		INDiagramCheckButtonCommand,
		INDiagramButtonCommand
	{
		public NEnableCreateConnectorCommand() :
			base(5,79, "Connector tool", "Connector tool")
		{
			// Initialize items
			m_Items = new int[] {
								   80, 81, 82, 83, 87, 88, 89, 90, 84, 85, 86
								};
		}
		
		#region Public Overrides
		public override bool GetSelectedItemImageInfo(out System.Windows.Forms.ImageList imageList, out int imageIndex)
		{
			// Out parameters must be assigned before the early returns below, so callers get a
			// null list and index -1 on any failure.
			imageList	= null;
			imageIndex	= -1;

			if(this.m_Commander == null)
				return false;

			NDrawingView view = this.m_Commander.m_View;
			
			if(view == null)
				return false;
						
			// Get the connector tool
			NCreateConnectorTool tool = view.Controller.Tools.GetToolByName(NDWFR.ToolCreateConnector) as NCreateConnectorTool;
			if(tool == null)
				return false;

			bool success = false;
			// Each case maps one connector type to the command with the same suffix, for example
			// Bezier to SetNewConnectorToBezier; a type without a case leaves success false and
			// the outputs at null and -1.
			switch(tool.ConnectorType)
			{
				case Diagram.ConnectorType.Line:
					success = NDWFCR.GetCommandImageInfo(DiagramCommand.SetNewConnectorToLine, out imageList, out imageIndex);
					break;
				case Diagram.ConnectorType.Bezier:
					success = NDWFCR.GetCommandImageInfo(DiagramCommand.SetNewConnectorToBezier, out imageList, out imageIndex);
					break;
				case Diagram.ConnectorType.SingleArrow:
					success = NDWFCR.GetCommandImageInfo(DiagramCommand.SetNewConnectorToSingleArrow, out imageList, out imageIndex);
					break;
				case Diagram.ConnectorType.DoubleArrow:
					success = NDWFCR.GetCommandImageInfo(DiagramCommand.SetNewConnectorToDoubleArrow, out imageList, out imageIndex);
					break;
				case Diagram.ConnectorType.Step2FirstHorizontal:
					success = NDWFCR.GetCommandImageInfo(DiagramCommand.SetNewConnectorToStep2FirstHorizontal, out imageList, out imageIndex);
					break;
				case Diagram.ConnectorType.Step2FirstVertical:
					success = NDWFCR.GetCommandImageInfo(DiagramCommand.SetNewConnectorToStep2FirstVertical, out imageList, out imageIndex);
					break;
				case Diagram.ConnectorType.Step3FirstHorizontal:
					success = NDWFCR.GetCommandImageInfo(DiagramCommand.SetNewConnectorToStep3FirstHorizontal, out imageList, out imageIndex);
					break;
				case Diagram.ConnectorType.Step3FirstVertical:
					success = NDWFCR.GetCommandImageInfo(DiagramCommand.SetNewConnectorToStep3FirstVertical, out imageList, out imageIndex);
					break;
				case Diagram.ConnectorType.DynamicHV:
					success = NDWFCR.GetCommandImageInfo(DiagramCommand.SetNewConnectorToDynamicHV, out imageList, out imageIndex);
					break;
				case Diagram.ConnectorType.DynamicPolyline:
					success = NDWFCR.GetCommandImageInfo(DiagramCommand.SetNewConnectorToDynamicPolyline, out imageList, out imageIndex);
					break;	
				case Diagram.ConnectorType.DynamicCurve:
					success = NDWFCR.GetCommandImageInfo(DiagramCommand.SetNewConnectorToDynamicCurve, out imageList, out imageIndex);
					break;
			}

			return success;
		}
		#endregion
		
		#region INDiagramCheckButtonCommand Implementation
		public virtual void Execute()
		{
			if(this.m_Commander == null)
				return;

			NDrawingView view = this.m_Commander.m_View;
			
			if(view == null)
				return;
			
			// The tool is chosen by the same name that Checked queries, so the button shows as
			// checked after this runs.
			view.Controller.Tools.SingleEnableTool(NDWFR.ToolCreateConnector);
		}
		
		public virtual bool Checked
		{
			get
			{
				if(this.m_Commander == null)
					return false;

				NDrawingView view = this.m_Commander.m_View;
				
				if(view == null)
					return false;
				
				return view.Controller.Tools.IsToolEnabled(NDWFR.ToolCreateConnector);
			}
		}
		
		public override bool Enabled
		{
			get
			{
				if(this.m_Commander == null || this.m_Commander.m_View == null)
					return false;

				return true;
			}
		}
		#endregion	
	}
}

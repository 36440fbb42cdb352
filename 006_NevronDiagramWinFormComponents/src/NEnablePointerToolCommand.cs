/*
 * Provides the pointer button: Execute enables a group of editing tools at once on the commander's
 * view, while Checked looks only at the selector tool and Enabled needs a commander with a view.
 */
using Nevron.Diagram.WinForm.Components;

namespace Nevron.Diagram.WinForm.Components
{
	public class NEnablePointerToolCommand : NDiagramCheckButtonCommand
	{
		public NEnablePointerToolCommand():
			base(5,66,"Pointer tool","Pointer tool")
		{
		}
		
		#region Public Overrides
		public override bool Enabled
		{
			get
			{
				if(this.m_Commander == null || this.m_Commander.m_View == null)
					return false;

				return true;
			}
		}
		
		public override bool Checked
		{
			get
			{
				if(this.m_Commander == null)
					return false;

				NDrawingView view = this.m_Commander.m_View;
				
				if(view == null)
					return false;
				
				return view.Controller.Tools.IsToolEnabled(NDWFR.ToolSelector);
			}
		}
		
		public override void Execute()
		{
			if(this.m_Commander == null)
				return;

			NDrawingView view = this.m_Commander.m_View;
			
			if(view == null)
				return;
			
			// All eight tools are enabled together in one SingleEnableTools call; Checked reports
			// true whenever the selector among them is enabled.
			string[] tools = new string[]{NDWFR.ToolCreateGuideline,
										  NDWFR.ToolHandle,
										  NDWFR.ToolMove,
										  NDWFR.ToolSelector,
										  NDWFR.ToolContextMenu,
										  NDWFR.ToolKeyboard,
										  NDWFR.ToolInplaceEdit,
										  NDWFR.ToolMouseEventDelegator};
			
			view.Controller.Tools.SingleEnableTools(tools);
		}
		#endregion	
	}
}

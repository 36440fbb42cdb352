/*
 * Provides a check button for the curve creation tool: Execute enables it on the commander's view
 * through SingleEnableTool, Checked mirrors IsToolEnabled for the same tool name, and Enabled
 * needs a commander with a view.
 */
using Nevron.Diagram.WinForm.Components;

namespace Nevron.Diagram.WinForm.Components
{
	public class NEnableCreateCurveToolCommand : NDiagramCheckButtonCommand
	{
		public NEnableCreateCurveToolCommand():
			base(5,74,"Curve tool","Curve tool")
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
				
				// Reads live controller state, so the check mark also follows tool changes made
				// elsewhere.
				return view.Controller.Tools.IsToolEnabled(NDWFR.ToolCreateCurve);
			}
		}
		
		public override void Execute()
		{
			if(this.m_Commander == null)
				return;

			NDrawingView view = this.m_Commander.m_View;
			
			if(view == null)
				return;
			
			view.Controller.Tools.SingleEnableTool(NDWFR.ToolCreateCurve);
		}
		
		#endregion
	}
}

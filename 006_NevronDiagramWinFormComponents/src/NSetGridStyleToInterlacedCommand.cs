/*
 * Provides the interlaced grid check button: Execute sets the view grid's style to Interlaced,
 * Checked is true while that style is active, and Enabled needs a commander with a view.
 */
using Nevron.Diagram.WinForm.Components;

namespace Nevron.Diagram.WinForm.Components
{
	public class NSetGridStyleToInterlacedCommand : NDiagramCheckButtonCommand
	{
		public NSetGridStyleToInterlacedCommand() :
			base(2,35,"Interlaced","Interlaced")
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
				
				return view.Grid.GridStyle == GridStyle.Interlaced;
			}
		}
		
		public override void Execute()
		{
			if(this.m_Commander == null)
				return;

			NDrawingView view = this.m_Commander.m_View;
			
			if(view == null)
				return;
			
			view.Grid.GridStyle = GridStyle.Interlaced;
			
			// Refreshes the view after the grid style is set so the new style is drawn.
			view.SmartRefresh();
		}
		#endregion	
	}
}

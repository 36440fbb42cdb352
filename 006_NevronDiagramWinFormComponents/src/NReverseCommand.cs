/*
 * Reverses the current selection of the commander's view as a batch action; Enabled asks the batch
 * action whether reversal is possible, and Execute passes the resulting transaction result to the
 * view for processing.
 */
using Nevron.Diagram.WinForm.Components;

namespace Nevron.Diagram.WinForm.Components
{
	public class NReverseCommand : NDiagramButtonCommand
	{
		public NReverseCommand() :
			base(7, 135, "Reverse", "Reverse")
		{
		}
		
		#region Public Overrides
		public override bool Enabled
		{
			get
			{
				if(this.m_Commander == null || this.m_Commander.m_View == null)
					return false;
				
				return this.m_Commander.m_View.Selection.BatchAction.CanReverse();
			}
		}
		
		public override void Execute()
		{
			if(this.m_Commander == null)
				return;

			NDrawingView view = this.m_Commander.m_View;
			
			if(view == null)
				return;
			
			Nevron.Diagram.NTransactionResult result = view.Selection.BatchAction.Reverse(false);
			view.ProcessTransactionResult(result);
		}
		#endregion
	}
}

/*
 * Aligns the left edges of the selected nodes against the selection's anchor node in one batch
 * transaction. It also reports whether that alignment is possible, which sets the command's
 * enabled state.
 */
using System.Windows.Forms;
using Nevron.Diagram;
using Nevron.GraphicsCore;

namespace Nevron.Diagram.WinForm.Components
{
	/// <summary>
	/// Batch button command. Use it to align the left sides of the selected objects.
	/// </summary>
	public class NAlignLeftsCommand : NBatchButtonCommand
	{
		public NAlignLeftsCommand():
			base(
			6,
			95, 
			"Align lefts",
			"Align lefts")
		{
		}

		#region Overrides
		public override void				Execute()
		{
			if(this.m_Commander == null)
				return;
			NDrawingDocument pDoc = this.m_Commander.Document;
			NDrawingView	 pView = this.m_Commander.m_View;
			if(pDoc == null || pView == null)
				return;
			
			// The anchor node is the alignment reference. IsEnabled passes the same node and false
			// flag, so the enabled state matches what Execute does.
			NTransactionResult result = pView.Selection.BatchLayout.AlignHorizontally(
				pView.Selection.AnchorNode, Nevron.HorzAlign.Left, false);
			pView.ProcessTransactionResult(result);
		}
		protected override bool				IsEnabled()
		{
			NDrawingView pView = this.m_Commander.m_View;
			return pView.Selection.BatchLayout.CanAlignHorizontally(pView.Selection.AnchorNode, false);
		}
		#endregion
	}
}

/*
 * Removes the horizontal spacing between the selected nodes in one batch transaction, using the
 * selection's anchor node as reference, and hands the result to the view for processing.
 */
using System.Windows.Forms;
using Nevron.Diagram;

namespace Nevron.Diagram.WinForm.Components
{
	/// <summary>
	/// Batch button command. Use it to remove the horizontal spacing between the selected objects.
	/// </summary>
    public class NRemoveHorizontalSpacingCommand : NBatchButtonCommand
    {
        public NRemoveHorizontalSpacingCommand()
            : base(6,
            107,
            "Remove horizontal spacing",
            "Remove horizontal spacing")
        {
        }

        #region Overrides
        public override void Execute()
        {
            if (this.m_Commander == null)
                return;

            NDrawingDocument pDoc = this.m_Commander.Document;
            NDrawingView pView = this.m_Commander.m_View;
            if (pDoc == null || pView == null)
                return;

            // The anchor node passed here is the same one IsEnabled checks, so the enabled state
            // and the action agree.
            NTransactionResult result = pView.Selection.BatchLayout.RemoveHorizontalSpacing(
                pView.Selection.AnchorNode);
            pView.ProcessTransactionResult(result);
        }

        protected override bool IsEnabled()
        {
            NDrawingView pView = this.m_Commander.m_View;
            // Enabled only when the batch layout reports that spacing can be removed for the
            // current anchor node.
            return pView.Selection.BatchLayout.CanRemoveHorizontalSpacing(pView.Selection.AnchorNode);
        }
        #endregion
    }
}

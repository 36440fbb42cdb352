/*
 * Ungroups the selected group on the document's active layer, bound to Ctrl+Shift+U. It then
 * selects the nodes that came out of the group and hands the transaction result to the view.
 * Enabled and Execute share the same guards: a commander, a view, a document and an active layer.
 * Enabled also asks the batch whether ungrouping is possible.
 */
using System.Windows.Forms;
using Nevron.Diagram;
using Nevron.Dom;
using Nevron.UI.WinForm.Controls;

namespace Nevron.Diagram.WinForm.Components
{
	/// <summary>
	/// Button command. Use it to ungroup the selected group.
	/// </summary>
    public class NUngroupCommand : NDiagramButtonCommand
    {
        public NUngroupCommand()
            : base(7,
            126,
            "Ungroup",
            "Ungroup",
            new NShortcut(System.Windows.Forms.Keys.U,
            System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.Shift))
        {
        }

        #region Properties


        public override bool Enabled
        {
            get
            {
                if (this.m_Commander == null)
                    return false;

                NDrawingView pView = this.m_Commander.m_View;
                NDrawingDocument pDocument = this.m_Commander.Document;
                if (pView == null || pDocument == null || pDocument.ActiveLayer == null)
                    return false;

                // The same layer and false flag are passed here as in Execute, so the button is
                // enabled exactly when Ungroup would be attempted on that layer.
                return pView.Selection.BatchUngroup.CanUngroup(pDocument.ActiveLayer, false);
            }
        }
        #endregion

        #region Command handling

        public override void Execute()
        {
            if (this.m_Commander == null)
                return;

            NDrawingView pView = this.m_Commander.m_View;
            NDrawingDocument pDocument = this.m_Commander.Document;
            if (pView == null || pDocument == null || pDocument.ActiveLayer == null)
                return;

            // The out list receives the nodes released by the ungroup; it stays null when none are
            // returned.
            NNodeList ungroupedItems = null;
            NTransactionResult result = pView.Selection.BatchUngroup.Ungroup(
                pDocument.ActiveLayer, false, out ungroupedItems);

            // Only a non-null list replaces the selection, so the released nodes become the
            // selection before the result is processed. Otherwise the old selection is kept.
            if (ungroupedItems != null)
            {
                pView.Selection.SingleSelect(ungroupedItems);
            }

            pView.ProcessTransactionResult(result);
        }
        #endregion
    }
}

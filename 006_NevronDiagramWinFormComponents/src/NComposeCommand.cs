/*
 * Composes the selected nodes into one composite shape on the document's active layer. It then
 * selects the new composite and hands the transaction result to the view. Enabled and Execute use
 * the same guards: a commander, a view, a document and an active layer must all exist. Enabled
 * also asks the batch whether composing is possible.
 */
using System.Windows.Forms;
using Nevron.Diagram;
using Nevron.Dom;
using Nevron.UI.WinForm.Controls;

namespace Nevron.Diagram.WinForm.Components
{
	/// <summary>
	/// Button command. Use it to compose the selected object.
	/// </summary>
    public class NComposeCommand : NDiagramButtonCommand
    {
        public NComposeCommand()
            : base(7,
            127,
            "Compose",
            "Compose",
            new NShortcut(System.Windows.Forms.Keys.C,
            System.Windows.Forms.Keys.Shift | System.Windows.Forms.Keys.Control))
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

                // The same active layer and false flag are passed here as in Execute, so the
                // button is enabled exactly when Compose would be asked to run on that layer.
                return this.m_Commander.m_View.Selection.BatchCompose.CanCompose(pDocument.ActiveLayer, false);
            }
        }
        #endregion

        #region Command handling

        public override void Execute()
        {
            if (this.m_Commander == null)
                return;

            NDrawingDocument pDocument = this.m_Commander.Document;
            NDrawingView pView = this.m_Commander.m_View;
            if (pDocument == null || pView == null || pDocument.ActiveLayer == null)
                return;

            NCompositeShape createdComposite = null;
            NTransactionResult result = pView.Selection.BatchCompose.Compose(
                pDocument.ActiveLayer, false, out createdComposite);

            // A null composite means none was returned, and then the selection is left as it was.
            // Otherwise the new composite becomes the only selected node before the result is
            // processed.
            if (createdComposite != null)
            {
                pView.Selection.SingleSelect((INNode)createdComposite);
            }
            pView.ProcessTransactionResult(result);
        }
        #endregion
    }
}

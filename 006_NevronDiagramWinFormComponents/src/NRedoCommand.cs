/*
 * Redoes the last undone change of the commander's document through its history service, bound to
 * Ctrl+Y. Enabled follows CanRedo. The UI element is built by the commander's
 * CreateUndoRedoUICommand rather than by the base class, with a false flag passed alongside this
 * command.
 */
using System.Windows.Forms;
using Nevron.Diagram;
using Nevron.Dom;
using Nevron.UI.WinForm.Controls;

namespace Nevron.Diagram.WinForm.Components
{
	/// <summary>
	/// Button command. Use it to redo the last undone operation.
	/// </summary>
    public class NRedoCommand : NDiagramButtonCommand
    {
        public NRedoCommand()
            : base(1,
            16,
            "Redo",
            "Redo",
            new NShortcut(System.Windows.Forms.Keys.Y, System.Windows.Forms.Keys.Control))
        {
        }

        #region Properties


        public override bool Enabled
        {
            get
            {
                if (this.m_Commander == null)
                    return false;

                NDrawingDocument doc = this.m_Commander.Document;
                if (doc == null)
                    return false;

                // No state is cached; each query asks the history service, so the button disables
                // once nothing is left to redo.
                return doc.HistoryService.CanRedo();
            }
        }

        #endregion

        #region Other Methods

        /// <summary>
        /// Returns null when no commander is attached, so no UI element is created for a detached
        /// command.
        /// </summary>
        public override object CreateUICommand()
        {
            if (this.m_Commander == null)
                return null;

            // just pass this down to the host control 
            // because the menubar command does not know the UI implementation
            return this.m_Commander.CreateUndoRedoUICommand(this, false);
        }
        #endregion

        #region Command handling

        public override void Execute()
        {
            if (this.m_Commander == null)
                return;

            NDrawingDocument doc = this.m_Commander.Document;
            if (doc == null)
                return;

            // Execute repeats the CanRedo test and also guards against a missing history service,
            // so a call with nothing to redo does nothing.
            if (doc.HistoryService != null && doc.HistoryService.CanRedo())
                doc.HistoryService.Redo();
        }
        #endregion
    }
}

/*
 * Moves the selected nodes up by the document's NudgeTop setting and then refreshes all views. The
 * setting is divided by the view's vertical scene-to-device scale to get a distance in scene
 * units.
 */
using System.Windows.Forms;
using Nevron.Diagram;
using Nevron.GraphicsCore;

namespace Nevron.Diagram.WinForm.Components
{
	/// <summary>
	/// Batch button command. Use it to nudge the selected objects up.
	/// </summary>
    public class NNudgeTopCommand : NBatchButtonCommand
    {
        public NNudgeTopCommand()
            : base(7,
            131,
            "Nudge top",
            "Nudge top")
        {
        }

        #region Overrides
        public override void Execute()
        {
            if (this.m_Commander == null)
                return;

            NDrawingDocument pDocument = this.m_Commander.Document;
            NDrawingView pView = this.m_Commander.m_View;
            if (pDocument == null || pView == null)
                return;

            // Example: NudgeTop 1 with a scale of 2 device units per scene unit gives a delta of
            // 0.5 scene units, so the on-screen step stays the same at any zoom.
            float delta = pDocument.Settings.NudgeTop / pView.SceneScaleToDeviceY;
            pView.Selection.BatchTranslate.Translate(CompassDirection.Up, delta, false, false);
            pDocument.SmartRefreshAllViews();
        }

        protected override bool IsEnabled()
        {
            NDrawingView pView = this.m_Commander.m_View;
            NDrawingDocument pDocument = this.m_Commander.Document;

            float delta = pDocument.Settings.NudgeTop / pView.SceneScaleToDeviceY;
            // The same delta is tested as an offset of 0 horizontally and -delta vertically, the
            // counterpart of the Up translation in Execute.
            return pView.Selection.BatchTranslate.CanTranslate(0, -delta, false, false);
        }
        #endregion
    }
}

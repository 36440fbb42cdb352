/*
 * Toggles whether the commander's view snaps to guidelines and shows as checked while that snap
 * option is on. It is enabled whenever a view is attached.
 */
using System.Windows.Forms;
using Nevron.Diagram;

namespace Nevron.Diagram.WinForm.Components
{
	/// <summary>
	/// Checkbox button command. Use it to toggle the snap to guidelines of the drawing view.
	/// </summary>
    public class NToggleSnapToGuidelinesCommand : NDiagramCheckButtonCommand
    {
        public NToggleSnapToGuidelinesCommand()
            : base(2,
            29,
            "Snap to guidelines",
            "Snap to guidelines")
        {
        }

        #region Properties


        public override bool Enabled
        {
            get
            {
                if (m_Commander == null || m_Commander.m_View == null)
                    return false;

                return true;
            }
        }

        public override bool Checked
        {
            get
            {
                if (m_Commander == null)
                    return false;

                NDrawingView view = m_Commander.View;
                if (view == null)
                    return false;

                // The check mark reads the snap flag directly, so a change made elsewhere shows on
                // the next query.
                return view.SnapManager.SnapTo.Guidelines;
            }
        }

        #endregion

        #region Command handling

        public override void Execute()
        {
            if (m_Commander == null)
                return;

            NDrawingView view = m_Commander.View;
            if (view == null)
                return;

            // Execute flips the current value rather than setting a fixed one, so each click
            // alternates on and off while Checked reads the same flag.
            view.SnapManager.SnapTo.Guidelines = !view.SnapManager.SnapTo.Guidelines;
        }
        #endregion
    }
}

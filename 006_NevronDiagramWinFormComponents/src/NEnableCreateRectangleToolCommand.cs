/*
 * A check button that enables the rectangle-creation tool through SingleEnableTool on the view's
 * controller. It is checked while that tool is enabled, and it needs only a commander with an
 * attached view to be enabled.
 */
using System.Windows.Forms;
using Nevron.Diagram;

namespace Nevron.Diagram.WinForm.Components
{
	/// <summary>
	/// Checkbox button command. Use it to enable the NDWFR.ToolCreateRectangle tool.
	/// </summary>
    public class NEnableCreateRectangleToolCommand : NDiagramCheckButtonCommand
    {
        public NEnableCreateRectangleToolCommand()
            : base(5,
            67,
            "Rectangle tool",
            "Rectangle tool")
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

                NDrawingView view = m_Commander.m_View;
                if (view == null)
                    return false;

                // The state is queried from the controller each time, so the check mark follows
                // tool changes made elsewhere.
                return (view.Controller.Tools.IsToolEnabled(NDWFR.ToolCreateRectangle)) ? true : false;
            }
        }

        #endregion

        #region Command handling

        public override void Execute()
        {
            if (m_Commander == null)
                return;

            NDrawingView view = m_Commander.m_View;
            if (view == null)
                return;

            // Clicking again while checked re-enables the same tool rather than switching it off;
            // the command never unchecks itself.
            view.Controller.Tools.SingleEnableTool(NDWFR.ToolCreateRectangle);
        }

        #endregion
    }
}

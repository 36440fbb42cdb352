/*
 * A check button that enables the line-creation tool through SingleEnableTool on the view's
 * controller. It shows as checked while that tool is enabled, and it is enabled whenever the
 * commander has a view.
 */
using System.Windows.Forms;
using Nevron.Diagram;

namespace Nevron.Diagram.WinForm.Components
{
	/// <summary>
	/// Checkbox button command. Use it to enable the NDWFR.ToolCreateLine tool.
	/// </summary>
    public class NEnableCreateLineToolCommand : NDiagramCheckButtonCommand
    {
        public NEnableCreateLineToolCommand()
            : base(5,
            69,
            "Line tool",
            "Line tool")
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

                // Checked reads the live tool state on each query, so it also reflects tool
                // changes made by other commands.
                return (view.Controller.Tools.IsToolEnabled(NDWFR.ToolCreateLine)) ? true : false;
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

            // Execute does not toggle: clicking while already checked calls SingleEnableTool again
            // instead of turning the tool off.
            view.Controller.Tools.SingleEnableTool(NDWFR.ToolCreateLine);
        }
        #endregion
    }
}

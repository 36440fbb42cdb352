/*
 * Sets the view's connector-creation tool to draw Bezier connectors and enables that tool. It
 * shows as checked while the tool's connector type is Bezier. The Double Arrow and Dynamic Curve
 * commands follow the same pattern on the same tool, so at most one of the three is checked at a
 * time.
 */
using System.Windows.Forms;
using Nevron.Diagram;

namespace Nevron.Diagram.WinForm.Components
{
	/// <summary>
	/// Checkbox button command. Use it to set the new connector type to Bezier.
	/// </summary>
    public class NSetNewConnectorToBezierCommand : NDiagramCheckButtonCommand
    {
        public NSetNewConnectorToBezierCommand()
            : base(5,
            81,
            "Bezier",
            "Bezier")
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

                // The tool is looked up by name and cast with as, so a missing tool or one of
                // another type yields null and the button shows unchecked.
                NCreateConnectorTool tool = view.Controller.Tools.GetToolByName(NDWFR.ToolCreateConnector) as NCreateConnectorTool;
                if (tool == null)
                    return false;

                // Only the connector type is compared, not whether the tool is enabled, so the
                // button can stay checked while a different tool is active.
                return tool.ConnectorType == Diagram.ConnectorType.Bezier;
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

            NCreateConnectorTool tool = view.Controller.Tools.GetToolByName(NDWFR.ToolCreateConnector) as NCreateConnectorTool;
            if (tool == null)
                return;

            // The type is set before the tool is enabled, so the tool is switched on already
            // configured to create Bezier connectors.
            tool.ConnectorType = ConnectorType.Bezier;
            view.Controller.Tools.SingleEnableTool(NDWFR.ToolCreateConnector);
        }
        #endregion
    }
}

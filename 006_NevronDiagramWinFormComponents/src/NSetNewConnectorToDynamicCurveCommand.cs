/*
 * Sets the view's connector-creation tool to the Dynamic Curve connector type and enables that
 * tool. It is checked while the tool holds that type. Its state and action both go through the
 * tool found by name on the view's controller, so the check mark reflects changes made by the
 * other connector-type commands.
 */
using System.Windows.Forms;
using Nevron.Diagram;

namespace Nevron.Diagram.WinForm.Components
{
	/// <summary>
	/// Checkbox button command. Use it to set the new connector type to Dynamic Curve.
	/// </summary>
    public class NSetNewConnectorToDynamicCurveCommand : NDiagramCheckButtonCommand
    {
        public NSetNewConnectorToDynamicCurveCommand()
            : base(5,
            86,
            "Dynamic Curve",
            "Dynamic Curve")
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

                // A name lookup with an as cast yields null when the tool is absent or of another
                // type; Checked then reports false.
                NCreateConnectorTool tool = view.Controller.Tools.GetToolByName(NDWFR.ToolCreateConnector) as NCreateConnectorTool;
                if (tool == null)
                    return false;

                // The check mark depends only on the stored connector type, not on which tool is
                // currently enabled.
                return tool.ConnectorType == Diagram.ConnectorType.DynamicCurve;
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

            // The connector type changes first and the tool is enabled second, so the tool starts
            // out configured for Dynamic Curve.
            tool.ConnectorType = ConnectorType.DynamicCurve;
            view.Controller.Tools.SingleEnableTool(NDWFR.ToolCreateConnector);
        }
        #endregion
    }
}

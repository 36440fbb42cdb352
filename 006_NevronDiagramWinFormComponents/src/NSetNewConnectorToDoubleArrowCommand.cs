/*
 * Sets the view's connector-creation tool to the Double Arrow connector type and enables that
 * tool. It is checked while the tool holds that type. It is enabled with any attached view, even
 * if the named tool is missing, in which case Execute returns without change.
 */
using System;
using System.Windows.Forms;
using Nevron.Diagram;

namespace Nevron.Diagram.WinForm.Components
{
	/// <summary>
	/// Checkbox button command. Use it to set the new connector type to Double Arrow.
	/// </summary>
    public class NSetNewConnectorToDoubleArrowCommand : NDiagramCheckButtonCommand
    {
        public NSetNewConnectorToDoubleArrowCommand()
            : base(5,
            83,
            "Double Arrow",
            "Double Arrow")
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

                // Fetching by name and casting with as gives null for an absent or differently
                // typed tool, which reads as unchecked.
                NCreateConnectorTool tool = view.Controller.Tools.GetToolByName(NDWFR.ToolCreateConnector) as NCreateConnectorTool;
                if (tool == null)
                    return false;

                // Checked tracks the tool's connector type alone, so switching to another tool
                // leaves this button checked until a different connector type is chosen.
                return tool.ConnectorType == Diagram.ConnectorType.DoubleArrow;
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

            // Assigning the type first means the tool is enabled already set to Double Arrow.
            // Clicking again while checked just repeats both steps.
            tool.ConnectorType = ConnectorType.DoubleArrow;
            view.Controller.Tools.SingleEnableTool(NDWFR.ToolCreateConnector);
        }
        #endregion
    }
}

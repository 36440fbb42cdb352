/*
 * Toggles italic text on the selection through a batch format. The anchor styleable's composed
 * text style decides the current state. Execute reads Checked before changing anything and applies
 * the opposite value.
 */
using System.Windows.Forms;
using Nevron.Diagram;
using Nevron.Diagram.Batches;
using Nevron.GraphicsCore;

namespace Nevron.Diagram.WinForm.Components
{
	/// <summary>
	/// Checkbutton command. Use it to make a selected objects text italic.
	/// </summary>
    public class NMakeItalicTextCommand : NDiagramCheckButtonCommand
    {
        public NMakeItalicTextCommand()
            : base(4,
            48,
            "Italic",
            "Italic")
        {
        }

        #region Properties


        public override bool Enabled
        {
            get
            {
                if (m_Commander == null || m_Commander.Document == null)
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

                INStyleable item = m_Commander.GetAnchorStyleable();
                if (item == null)
                    return false;

                NTextStyle style = item.ComposeTextStyle();
                if (style == null)
                    return false;

                // FontStyle is a flag set, so italic is tested by masking; Bold | Italic also
                // counts as checked.
                return (style.FontStyle.Style & System.Drawing.FontStyle.Italic) != 0;
            }
        }

        #endregion

        #region Command handling

        public override void Execute()
        {
            if (m_Commander == null)
                return;

            INStyleable item;
            NBatchFormat format;
            // Returns without change unless the commander supplies both the anchor styleable and
            // its batch format.
            if (m_Commander.GetAnchorStyleableAndBatchFormat(out item, out format) == false)
                return;

            // Example: if the anchor text is italic, Checked is true, so value is false and italic
            // is removed from the batch.
            bool value = !this.Checked;

            NTransactionResult result = format.MakeItalicText(value, false);
            m_Commander.m_View.ProcessTransactionResult(result);
        }
        #endregion
    }
}

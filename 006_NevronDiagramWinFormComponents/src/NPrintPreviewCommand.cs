/*
 * Shows a print preview of the commander's document through a print manager built for that
 * document. It is enabled whenever a document is attached.
 */
using System;
using System.Windows.Forms;
using Nevron.Diagram;
using Nevron.Diagram.Extensions;

namespace Nevron.Diagram.WinForm.Components
{
	/// <summary>
	/// Button command. Use it to show print preview for the document.
	/// </summary>
    public class NPrintPreviewCommand : NDiagramButtonCommand
    {
        public NPrintPreviewCommand()
            : base(0,
            5,
            "Print Preview...",
            "Print Preview")
        {
        }

        #region Properties


        public override bool Enabled
        {
            get
            {
                if (this.m_Commander == null || this.m_Commander.Document == null)
                    return false;

                return true;
            }
        }

        #endregion

        #region Command handling

        public override void Execute()
        {
            if (this.m_Commander == null)
                return;

            NDrawingDocument pDocument = this.m_Commander.Document;
            if (pDocument == null)
                return;

            // A new print manager is created on every click, so no preview state is kept between
            // invocations.
            NPrintManager pPrintManager = new NPrintManager(pDocument);
            // Any exception from showing the preview is caught and its message is shown in a
            // message box, so a failure does not propagate out of Execute.
            try
            {
                pPrintManager.ShowPrintPreview();
            }
            catch (Exception ex)
            {
                MessageBox.Show("Failed to show the print preview dialog. Exception was: " + ex.Message);
            }
        }
        #endregion
    }
}

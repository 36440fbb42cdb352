/*
 * Edits the current drawing document's page settings with the standard page setup dialog, copying
 * them into a fresh PageSettings object and back only when the user confirms.
 */
using System;
using System.Windows.Forms;
using System.Drawing.Printing;

using Nevron.Diagram.WinForm.Components;

namespace Nevron.Diagram.WinForm.Components
{
	public class NPageSetupCommand : NDiagramButtonCommand
	{
		public NPageSetupCommand():base(0, 3, "Page Setup...", "Page Setup")
		{
		}
		
		#region Public Overrides
		public override bool Enabled
		{
			get
			{
				if(this.m_Commander == null || this.m_Commander.Document == null)
					return false;

				return true;
			}
		}
		
		public override void Execute()
		{
			if(this.m_Commander == null)
				return;

			Nevron.Diagram.NDrawingDocument doc = this.m_Commander.Document;
			
			if(doc == null)
				return;

			// Any exception while building or showing the dialog is reported in a message box
			// instead of propagating, and the document's settings stay unchanged unless the OK
			// branch completed.
			try
			{
				PageSettings pageSettings = new PageSettings();
				doc.Settings.PageSettings.Apply(pageSettings);

				PageSetupDialog dlg = new PageSetupDialog();
				dlg.PageSettings = pageSettings;

				if(dlg.ShowDialog() == DialogResult.OK)
					doc.Settings.PageSettings.InitFromPageSettings(new Nevron.Diagram.NPageSettings(dlg.PageSettings));
			}
			catch(Exception ex)
			{
				MessageBox.Show("Failed to show page setup dialog. Exception was: " + ex.Message);
			}
		}
		#endregion	
	}
}

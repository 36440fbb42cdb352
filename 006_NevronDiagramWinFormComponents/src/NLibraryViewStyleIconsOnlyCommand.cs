/*
 * Provides the icons-only check button for the library browser: Execute sets the browser's
 * ViewStyle to Small, Checked is true while the style is Small, and Enabled needs a commander with
 * a library browser.
 */
using Nevron.Diagram.WinForm.Components;

namespace Nevron.Diagram.WinForm.Components
{
	public class NLibraryViewStyleIconsOnlyCommand: NDiagramCheckButtonCommand
	{
		public NLibraryViewStyleIconsOnlyCommand() :
			base(10, 158, "Icons Only", "Icons Only")
		{
		}
		
		#region Public Overrides
		public override bool Enabled
		{
			get
			{
				if(this.m_Commander == null || this.m_Commander.m_LibraryBrowser == null)
					return false;

				return true;
			}
		}
		
		public override bool Checked
		{
			get
			{
				if(this.m_Commander == null)
					return false;

				NLibraryBrowser browser = this.m_Commander.m_LibraryBrowser;
				
				if(browser == null)
					return false;
				
				return browser.ViewStyle == LibraryViewStyle.Small;
			}
		}
		
		public override void Execute()
		{
			if(this.m_Commander == null)
				return;

			NLibraryBrowser browser = this.m_Commander.m_LibraryBrowser;
			
			if(browser == null)
				return;
			
			// Execute only sets Small and does not toggle, so running it twice leaves the style
			// Small.
			browser.ViewStyle = LibraryViewStyle.Small;
		}
		#endregion
	}
}

/*
 * Switches the commander's library browser to the List view style and shows as checked while that
 * style is active. It depends on a library browser, not on a drawing view.
 */
using System.Windows.Forms;
using Nevron.Diagram;

namespace Nevron.Diagram.WinForm.Components
{
	/// <summary>
	/// A command that sets the library browser icon view style to icon list
	/// </summary>
	public class NLibraryViewStyleListCommand : NDiagramCheckButtonCommand
	{
		public NLibraryViewStyleListCommand():
			base(
			10,
			159, 
			"List",
			"List")
		{
		}


		#region Properties
		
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

				NLibraryBrowser pLibraryBrowser = this.m_Commander.m_LibraryBrowser;
				if(pLibraryBrowser == null)
					return false;

				// The check mark compares the browser's current style each time, so another
				// command switching the style also unchecks this one.
				return pLibraryBrowser.ViewStyle == LibraryViewStyle.List;
			}
		}

		#endregion

		#region Command handling
		public override void Execute()
		{
			if(this.m_Commander == null)
				return;

			NLibraryBrowser	pLibraryBrowser = this.m_Commander.m_LibraryBrowser;
			if(pLibraryBrowser == null)
				return;

			// Setting List when it is already List changes nothing, so repeated clicks never
			// uncheck the command.
			pLibraryBrowser.ViewStyle = LibraryViewStyle.List;
		}

		#endregion
	}
}

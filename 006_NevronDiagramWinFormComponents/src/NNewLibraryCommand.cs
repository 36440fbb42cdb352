/*
 * Adds an empty library group titled "New library" to the commander's library browser and makes it
 * the active group. It is enabled only while a library browser is attached.
 */
using System.Windows.Forms;
using Nevron.Diagram;

namespace Nevron.Diagram.WinForm.Components
{
	/// <summary>
	/// Create a new library command. This command creates an empty library group.
	/// </summary>
	public class NNewLibraryCommand : NDiagramButtonCommand
	{
		public NNewLibraryCommand():
			base(
			10,
			152,
			"New library",
			"New library")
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

		#endregion

		#region Command handling

		public override void Execute()
		{
			if(this.m_Commander == null)
				return;

			NLibraryBrowser	pLibraryBrowser = this.m_Commander.m_LibraryBrowser;
			if(pLibraryBrowser == null)
				return;

			// Each click adds another group with the same title; nothing here checks for an
			// existing one.
			NLibraryGroup pLibraryGroup = pLibraryBrowser.NewEmptyLibraryGroup("New library");
			pLibraryGroup.Active = true;
		}
		#endregion
	}
}

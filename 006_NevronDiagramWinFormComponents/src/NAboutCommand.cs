using System.Windows.Forms;
using Nevron.Diagram;

namespace Nevron.Diagram.WinForm.Components
{
	/// <summary>
	/// Button command. Use it to show the about dialog to the user.
	/// </summary>
	public class NAboutCommand : NDiagramButtonCommand
	{
		/// <summary>
		/// Range 9, id 151; it needs no commander, view or document.
		/// </summary>
		public NAboutCommand():
			base(9,
			151,
			"About...",
			"About"
			)
		{
		}

		#region Overrides

		public override void Execute()
		{
			// The dialog is modal and centred on its parent.
			NAboutDialog dlg = new NAboutDialog();
			dlg.StartPosition = FormStartPosition.CenterParent;
			dlg.ShowDialog();
		}
		#endregion
	}
}

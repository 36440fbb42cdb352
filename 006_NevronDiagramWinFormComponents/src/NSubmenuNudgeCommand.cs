using Nevron.Diagram;

namespace Nevron.Diagram.WinForm.Components
{
	/// <summary>
	/// Menu command. The 'Nudge' sub-menu command.
	/// </summary>
	public class NSubmenuNudgeCommand : NDiagramMenuCommand
	{
		/// <summary>
		/// Range 11, id 149; its items are the four nudge commands.
		/// </summary>
		public NSubmenuNudgeCommand():
			base(11,
			149, 
			"Nudge",
			"Nudge")
		{
			// These are command ids, including 131 for nudge top.
			this.m_Items = new int[]
				{
					129,
					130,
					131,
					132
				};
		}
	}
}

using Nevron.Diagram;

namespace Nevron.Diagram.WinForm.Components
{
	/// <summary>
	/// Menu command. The 'Align' layout sub-menu command.
	/// </summary>
	public class NSubmenuAlignCommand : NDiagramMenuCommand
	{
		/// <summary>
		/// Range 11, id 145; the items are align commands.
		/// </summary>
		public NSubmenuAlignCommand():
			base(11,
			145, 
			"Align",
			"Align")
		{
			// The order sets the menu order; 95 is align lefts, and 93 comes last.
			this.m_Items = new int[]
				{
					95,
					96,
					97,
					98,
					99,
					100,
					93
				};
		}
	}
}

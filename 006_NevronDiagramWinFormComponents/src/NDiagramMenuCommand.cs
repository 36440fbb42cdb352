using System;
using Nevron.UI.WinForm.Controls;
using Nevron.Diagram;

namespace Nevron.Diagram.WinForm.Components
{
	/// <summary>
	/// Base class for menu commands.
	/// </summary>
	public abstract class NDiagramMenuCommand : NDiagramCommand, INDiagramMenuCommand 
	{
		#region Constructors
		/// <summary>
		/// The constructors only forward to NDiagramCommand; a menu gets its child ids through
		/// Items.
		/// </summary>
		public NDiagramMenuCommand(int rangeId, int id):
			base(rangeId, id)
		{
		}
		public NDiagramMenuCommand(int rangeId, int id, string text, string tooltipText):
			base(rangeId, id, text, tooltipText)
		{
		}
		public NDiagramMenuCommand(int rangeId, int id, string text, string tooltipText, 
			NShortcut shortcut):
			base(rangeId, id, text, tooltipText, shortcut)
		{
		}
		#endregion

		#region Properties
		/// <summary>
		/// Gets or sets an array containing the item commands displayed in this menu item.
		/// </summary>
		public virtual int[] Items
		{
			// May return null, since m_Items starts null until a subclass or caller assigns it.
			get
			{
				return this.m_Items;
			}

			set
			{
				// Null is rejected; pass an empty array for a menu with no items.
				if(value == null)
					throw new System.ArgumentNullException();

				this.m_Items = value;
			}
		}
		/// <summary>
		/// Holds command ids, not command objects; subclasses fill it in their constructors.
		/// </summary>
		internal int[]		m_Items = null;
		#endregion

		#region Other Methods
		/// <summary>
		/// Creates a UI command object that will represent this NCE command
		/// </summary>
		public override object CreateUICommand()
		{
			// Without a commander there is no host to build the UI item, so no UI command is
			// created.
			if(this.m_Commander == null)
				return null;

			// just pass this down to the host control 
			// because the menu command does not know the UI implementation
			return this.m_Commander.CreateMenuUICommand(this);
		}
		#endregion
	}
}

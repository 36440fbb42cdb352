using System;
using System.Windows.Forms;

using Nevron.UI.WinForm.Controls;

namespace Nevron.Diagram.WinForm.Components
{
	/// <summary>
	/// A command that runs when it is clicked.
	/// </summary>
	public interface INDiagramButtonCommand
	{
		void Execute();
	}

	/// <summary>
	/// A command that shows a checked state.
	/// </summary>
	public interface INDiagramCheckButtonCommand
	{
		bool Checked { get; }
	}

	/// <summary>
	/// A command that opens a submenu of other commands, given by their ids.
	/// </summary>
	public interface INDiagramMenuCommand
	{
		int[] Items { get; }
	}

	/// <summary>
	/// A command shown as a combo box: it offers options and runs on the chosen or typed text.
	/// </summary>
	public interface INDiagramComboCommand
	{
		string[] Options { get; }
		void Execute(string text);
	}

	/// <summary>
	/// Base of the combo box commands.
	/// </summary>
	public abstract class NDiagramComboCommand : NDiagramCommand, INDiagramComboCommand
	{
		#region Constructors
		public NDiagramComboCommand(int rangeId, int id) : base(rangeId, id) { }
		public NDiagramComboCommand(int rangeId, int id, string text, string tooltipText) : base(rangeId, id, text, tooltipText) { }
		#endregion

		#region Public Interface
		/// <summary>
		/// Gets the options offered in the combo box.
		/// </summary>
		public virtual string[] Options
		{
			get
			{
				return m_ComboItems;
			}
		}
		/// <summary>
		/// Runs the command on the chosen or typed text.
		/// </summary>
		public abstract void Execute(string text);
		/// <summary>
		/// Gets the text the combo box shows for the current state.
		/// </summary>
		public virtual string GetEditText()
		{
			return "";
		}
		public override object CreateUICommand()
		{
			if (m_Commander == null)
				return null;
			return m_Commander.CreateComboUICommand(this);
		}
		#endregion

		#region Fields
		internal string[] m_ComboItems;
		#endregion
	}

	/// <summary>
	/// A menu command whose image is that of its currently selected item.
	/// </summary>
	public abstract class NDiagramOptionMenuCommand : NDiagramMenuCommand
	{
		#region Constructors
		public NDiagramOptionMenuCommand(int rangeId, int id) : base(rangeId, id) { }
		public NDiagramOptionMenuCommand(int rangeId, int id, string text, string tooltipText) : base(rangeId, id, text, tooltipText) { }
		#endregion

		#region Public Interface
		/// <summary>
		/// Gets the image of the item that is currently selected.
		/// </summary>
		public abstract bool GetSelectedItemImageInfo(out ImageList imageList, out int imageIndex);

		public override bool GetImageInfo(out ImageList imageList, out int imageIndex)
		{
			if (GetSelectedItemImageInfo(out imageList, out imageIndex))
				return true;
			return base.GetImageInfo(out imageList, out imageIndex);
		}
		#endregion
	}

	/// <summary>
	/// The command context of the undo and redo commands.
	/// </summary>
	public class NUndoRedoCommandContext : NCommandContext
	{
		public NUndoRedoCommandContext(bool undo)
		{
			m_bUndo = undo;
		}

		/// <summary>
		/// True for the undo context, false for the redo context.
		/// </summary>
		public bool Undo
		{
			get
			{
				return m_bUndo;
			}
		}

		internal bool m_bUndo;
	}
}

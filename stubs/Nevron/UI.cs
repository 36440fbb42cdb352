// Stand-in for the user interface toolkit the diagram components build on (namespaces Nevron.UI,
// Nevron.UI.WinForm, Nevron.UI.WinForm.Controls, Nevron.UI.WinForm.Docking): thin subclasses of the
// WinForms controls, and a plain command-bars model (contexts, ranges, toolbars) that keeps what it is given
// and shows nothing of its own.
using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Nevron.UI
{
	/// <summary>Type used to load the UI assembly.</summary>
	public class NUILoadAssemblyType
	{
	}
}

namespace Nevron.UI.WinForm
{
	/// <summary>The toolkit's runtime state.</summary>
	public static class NUIWinFormRuntime
	{
		/// <summary>The number of modal loops of the toolkit that are running: none here.</summary>
		public static int RunningLoops
		{
			get { return 0; }
		}
	}
}

namespace Nevron.UI.WinForm.Docking
{
	/// <summary>Where a docking panel is.</summary>
	public enum DockState
	{
		Unknown,
		Docked,
		Floating
	}

	/// <summary>A panel that can be closed and displayed again.</summary>
	public class NDockingPanel : Panel
	{
		private DockState m_DockState = DockState.Docked;

		public DockState DockState { get { return m_DockState; } }

		public void Close()
		{
			m_DockState = DockState.Unknown;
			Visible = false;
		}

		public void Display()
		{
			m_DockState = DockState.Docked;
			Visible = true;
		}
	}
}

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>A keyboard shortcut: a key with modifiers.</summary>
	[Serializable]
	public class NShortcut
	{
		private readonly Keys m_Key;
		private readonly Keys m_Modifiers;

		public NShortcut(Keys key, Keys modifiers)
		{
			m_Key = key;
			m_Modifiers = modifiers;
		}

		public Keys Key { get { return m_Key; } }
		public Keys Modifiers { get { return m_Modifiers; } }

		/// <summary>The key with its modifiers, as one Keys value.</summary>
		public Keys KeyData { get { return m_Key | m_Modifiers; } }

		public override string ToString()
		{
			string text = "";
			if((m_Modifiers & Keys.Control) != 0)
				text += "Ctrl+";
			if((m_Modifiers & Keys.Shift) != 0)
				text += "Shift+";
			if((m_Modifiers & Keys.Alt) != 0)
				text += "Alt+";
			return text + m_Key;
		}
	}

	public class NStatusBar : StatusBar
	{
		public NStatusBar()
		{
			ShowPanels = true;
		}
	}

	public class NStatusBarPanel : StatusBarPanel
	{
	}

	public class NButton : Button
	{
	}

	/// <summary>A combo box whose items may have images.</summary>
	public class NComboBox : ComboBox
	{
		public ImageList ImageList { get; set; }
	}

	/// <summary>An item of a list or combo box: an image index and a text.</summary>
	public class NListBoxItem
	{
		public NListBoxItem(int imageIndex, string text)
		{
			ImageIndex = imageIndex;
			Text = text;
		}

		public NListBoxItem(int imageIndex, string text, bool selected) : this(imageIndex, text)
		{
			Selected = selected;
		}

		public int ImageIndex { get; set; }
		public string Text { get; set; }
		public bool Selected { get; set; }

		public override string ToString()
		{
			return Text;
		}
	}

	/// <summary>A form with the toolkit's caption options.</summary>
	public class NForm : Form
	{
		public bool ShowCaptionImage { get; set; }

		public bool Sizable
		{
			get { return FormBorderStyle == FormBorderStyle.Sizable; }
			set { FormBorderStyle = value ? FormBorderStyle.Sizable : FormBorderStyle.FixedDialog; }
		}
	}

	/// <summary>A pane of bands, one of which is active (expanded).</summary>
	public class NNavigationPane : Panel
	{
		private NNavigationPaneBand m_ActiveBand;

		public NNavigationPaneBand ActiveBand
		{
			get { return m_ActiveBand; }
			set
			{
				m_ActiveBand = value;
				foreach(Control control in Controls)
				{
					NNavigationPaneBand band = control as NNavigationPaneBand;
					if(band != null)
						band.Visible = band == value;
				}
			}
		}
	}

	/// <summary>A band of a navigation pane.</summary>
	public class NNavigationPaneBand : Panel
	{
		public bool Active
		{
			get
			{
				NNavigationPane pane = Parent as NNavigationPane;
				return pane != null && pane.ActiveBand == this;
			}
			set
			{
				NNavigationPane pane = Parent as NNavigationPane;
				if(pane == null)
					return;
				if(value)
					pane.ActiveBand = this;
				else if(pane.ActiveBand == this)
					pane.ActiveBand = null;
			}
		}
	}

	public class NContextMenu : ContextMenu
	{
	}

	public static class NUIManager
	{
		/// <summary>Applies the toolkit's colour palette: the system colours serve.</summary>
		public static void ApplyPalette(Control control)
		{
		}
	}

	public static class NControlHelper
	{
		/// <summary>The nearest parent of the control that is of the type, or null.</summary>
		public static Control GetParentOfType(Control control, Type type)
		{
			for(Control parent = control == null ? null : control.Parent; parent != null; parent = parent.Parent)
			{
				if(type.IsInstanceOfType(parent))
					return parent;
			}
			return null;
		}
	}

	public enum ShowArrowStyle
	{
		None,
		Right,
		Bottom
	}

	/// <summary>The properties of a command context.</summary>
	public class NCommandContextProperties
	{
		public int ID { get; set; }
		public string Text { get; set; }
		public NShortcut Shortcut { get; set; }
		public ImageList ImageList { get; set; }
		public int ImageIndex { get; set; } = -1;
		public ShowArrowStyle ShowArrowStyle { get; set; }
		public bool Enabled { get; set; } = true;
		public bool Checked { get; set; }
	}

	/// <summary>A command of the command bars, with the contexts of its submenu.</summary>
	public class NCommandContext
	{
		private readonly NCommandContextProperties m_Properties = new NCommandContextProperties();
		private readonly NCommandContextCollection m_Contexts = new NCommandContextCollection();

		public int RangeID { get; set; }
		public string TooltipText { get; set; }
		public NCommandContextProperties Properties { get { return m_Properties; } }
		public NCommandContextCollection Contexts { get { return m_Contexts; } }
	}

	public class NComboBoxListProperties
	{
		public bool ColumnOnLeft { get; set; }
	}

	/// <summary>A command shown as a combo box.</summary>
	public class NComboBoxCommandContext : NCommandContext
	{
		private readonly NComboBoxListProperties m_ListProperties = new NComboBoxListProperties();
		private readonly NComboBox m_ComboBox = new NComboBox();

		public NComboBoxListProperties ListProperties { get { return m_ListProperties; } }
		public int PrefferedWidth { get; set; }
		public bool Editable { get; set; }
		public ComboBox.ObjectCollection Items { get { return m_ComboBox.Items; } }
		public NComboBox ComboBox { get { return m_ComboBox; } }
	}

	/// <summary>A list of command contexts.</summary>
	public class NCommandContextCollection : CollectionBase
	{
		public bool UniqueIDOnly { get; set; }

		public NCommandContext this[int index] { get { return (NCommandContext)List[index]; } }

		public int Add(NCommandContext context)
		{
			return List.Add(context);
		}

		/// <summary>The first context with the ID, or null.</summary>
		public NCommandContext ContextFromID(int id)
		{
			foreach(NCommandContext context in List)
			{
				if(context.Properties.ID == id)
					return context;
			}
			return null;
		}
	}

	/// <summary>A group of command contexts.</summary>
	public class NRange
	{
		public int ID { get; set; }
		public string Name { get; set; }
	}

	public class NRangeCollection : CollectionBase
	{
		public NRange this[int index] { get { return (NRange)List[index]; } }

		public int Add(NRange range)
		{
			return List.Add(range);
		}
	}

	/// <summary>A toolbar: a list of command contexts.</summary>
	public class NToolbar
	{
		private readonly NCommandContextCollection m_Commands = new NCommandContextCollection();

		public string Text { get; set; }
		public NCommandContextCollection Commands { get { return m_Commands; } }
	}

	public class NMenuBar : NToolbar
	{
	}

	public class NDockingToolbar : NToolbar
	{
	}

	public class NToolbarCollection : CollectionBase
	{
		public NToolbar this[int index] { get { return (NToolbar)List[index]; } }

		public int Add(NToolbar toolbar)
		{
			return List.Add(toolbar);
		}
	}

	public class CommandContextEventArgs : EventArgs
	{
		private readonly NCommandContext m_Context;

		public CommandContextEventArgs(NCommandContext context)
		{
			m_Context = context;
		}

		public NCommandContext Context { get { return m_Context; } }
	}

	/// <summary>
	/// The command bars model: contexts, ranges and toolbars. It keeps them and runs a context through
	/// ExecuteContext; showing them is left to the host.
	/// </summary>
	public class NCommandBarsManager : Component
	{
		private readonly NCommandContextCollection m_Contexts = new NCommandContextCollection();
		private readonly NRangeCollection m_Ranges = new NRangeCollection();
		private readonly NToolbarCollection m_Toolbars = new NToolbarCollection();

		public virtual NCommandContextCollection Contexts { get { return m_Contexts; } }
		public virtual NRangeCollection Ranges { get { return m_Ranges; } }
		public NToolbarCollection Toolbars { get { return m_Toolbars; } }

		/// <summary>Runs the context as if it were clicked.</summary>
		public bool ExecuteContext(NCommandContext context)
		{
			return OnCommandContextExecuted(new CommandContextEventArgs(context));
		}

		protected virtual bool OnCommandContextExecuted(CommandContextEventArgs e)
		{
			return false;
		}

		/// <summary>Shows the customize editor: there is none here.</summary>
		public virtual void ShowEditor()
		{
		}

		public virtual void Refresh()
		{
		}

		public virtual void SmartRefresh()
		{
		}
	}
}

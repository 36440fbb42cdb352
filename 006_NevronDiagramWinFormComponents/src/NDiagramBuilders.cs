using System;
using System.Collections;
using System.Windows.Forms;

using Nevron.UI.WinForm.Controls;

namespace Nevron.Diagram.WinForm.Components
{
	/// <summary>
	/// Base of the builders of the command bars manager: they take the manager's commander and contexts.
	/// </summary>
	public abstract class NDiagramCommandBarsBuilder : INReferenceHolder
	{
		public virtual void UpdateReferences(INReferenceProvider provider)
		{
			m_Provider = provider;
			m_Manager = provider == null ? null : provider.ProvideReference(typeof(NDiagramCommandBarsManager)) as NDiagramCommandBarsManager;
		}
		public virtual void CreateNonSerializedObjects()
		{
		}
		public virtual INReferenceProvider GetReferenceProvider()
		{
			return m_Provider;
		}
		/// <summary>
		/// A toolbar of the contexts of the commands with the ids; unknown ids are skipped.
		/// </summary>
		protected void Fill(NToolbar toolbar, string text, int[] ids)
		{
			toolbar.Text = text;
			if (m_Manager == null)
				return;
			foreach (int id in ids)
			{
				NCommandContext context = m_Manager.Contexts.ContextFromID(id);
				if (context != null)
					toolbar.Commands.Add(context);
			}
		}

		internal INReferenceProvider m_Provider;
		internal NDiagramCommandBarsManager m_Manager;
	}

	/// <summary>
	/// Builds the main menu: File, Edit, View, Tools, Layout, Modify, Format, Library and Help.
	/// </summary>
	public class NDiagramMainMenuBuilder : NDiagramCommandBarsBuilder
	{
		public virtual NMenuBar BuildMainMenu()
		{
			NMenuBar menuBar = new NMenuBar();
			menuBar.Text = "Main Menu";
			for (int i = 0; i < s_Menus.Length; i++)
			{
				NCommandContext menu = new NCommandContext();
				menu.Properties.Text = s_Menus[i];
				menu.Properties.ID = -1 - i;
				NToolbar items = new NToolbar();
				Fill(items, s_Menus[i], s_MenuItems[i]);
				foreach (NCommandContext context in items.Commands)
					menu.Contexts.Add(context);
				menuBar.Commands.Add(menu);
			}
			return menuBar;
		}

		internal static readonly string[] s_Menus = { "File", "Edit", "View", "Tools", "Layout", "Modify", "Format", "Library", "Help" };
		internal static readonly int[][] s_MenuItems =
		{
			new int[] { 0, 1, 2, 4, 3, 5, 6, 7 },
			new int[] { 15, 16, 11, 12, 13, 14, 8, 9, 10 },
			new int[] { 17, 18, 19, 20, 21, 22, 23, 24, 25, 26, 31, 38, 44, 45 },
			new int[] { 27, 28, 29, 30, 66, 67, 68, 69, 70, 71, 72, 73, 74, 75, 76, 77, 78, 79, 144, 91, 92 },
			new int[] { 145, 146, 147, 148, 114, 115, 116 },
			new int[] { 140, 141, 142, 143, 149, 150 },
			new int[] { 47, 48, 49, 50, 51, 52, 53, 54, 55, 56, 57, 58, 59, 60, 61, 62, 63, 64, 65, 137, 138, 139 },
			new int[] { 152, 153, 154, 155, 156, 157, 158, 159, 160 },
			new int[] { 151 }
		};
	}

	/// <summary>
	/// Builds the toolbars: Standard, Format and Tools.
	/// </summary>
	public class NDiagramToolbarsBuilder : NDiagramCommandBarsBuilder
	{
		public virtual NDockingToolbar[] BuildToolbars()
		{
			NDockingToolbar standard = new NDockingToolbar();
			Fill(standard, "Standard", new int[] { 0, 1, 2, 6, 11, 12, 13, 15, 16, 46 });
			NDockingToolbar format = new NDockingToolbar();
			Fill(format, "Format", new int[] { 47, 48, 49, 50, 51, 52 });
			NDockingToolbar tools = new NDockingToolbar();
			Fill(tools, "Tools", new int[] { 66, 67, 68, 69, 79 });
			return new NDockingToolbar[] { standard, format, tools };
		}
	}

	/// <summary>
	/// Fills the context menus of the views with the edit and order commands that are enabled.
	/// </summary>
	public class NDiagramContextMenuBuilder : NDiagramCommandBarsBuilder
	{
		public virtual void BuildContextMenu(NContextMenu contextMenu, object target)
		{
			if (m_Manager == null || m_Manager.Commander == null || m_Manager.Commander.Commands == null)
				return;
			NDiagramCommandCollection commands = m_Manager.Commander.Commands;
			foreach (int id in s_Items)
			{
				NDiagramCommand command = commands.GetCommandFromId(id);
				INDiagramButtonCommand button = command as INDiagramButtonCommand;
				if (button == null || !command.Enabled)
					continue;
				MenuItem item = new MenuItem(command.Text);
				item.Click += delegate { button.Execute(); };
				contextMenu.MenuItems.Add(item);
			}
		}

		internal static readonly int[] s_Items = { 11, 12, 13, 14, 121, 122, 125, 126 };
	}
}

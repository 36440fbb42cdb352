using System;
using System.Windows.Forms;

using Nevron.UI.WinForm.Controls;

namespace Nevron.Diagram.WinForm.Components
{
	/// <summary>
	/// How the library views show their shapes.
	/// </summary>
	public enum LibraryViewStyle
	{
		IconsAndDetails,
		IconsAndNames,
		Small,
		List,
		Thumbnails
	}

	/// <summary>
	/// A navigation pane of library groups, one expanded at a time.
	/// </summary>
	public class NLibraryBrowser : NNavigationPane, INReferenceProvider
	{
		#region Constructors
		public NLibraryBrowser()
		{
			m_ViewStyle = LibraryViewStyle.IconsAndNames;
		}
		#endregion

		#region Properties
		/// <summary>
		/// Gets/sets how the library views show their shapes.
		/// </summary>
		public LibraryViewStyle ViewStyle
		{
			get
			{
				return m_ViewStyle;
			}
			set
			{
				m_ViewStyle = value;
				foreach (NLibraryGroup group in Groups)
					group.View.Invalidate();
			}
		}
		/// <summary>
		/// Gets the expanded library group, or null.
		/// </summary>
		public NLibraryGroup ExpandedGroup
		{
			get
			{
				return ActiveBand as NLibraryGroup;
			}
		}
		/// <summary>
		/// Gets/sets the group whose context menu is shown.
		/// </summary>
		public NLibraryGroup ContextMenuGroup
		{
			get
			{
				return m_ContextMenuGroup;
			}
			set
			{
				m_ContextMenuGroup = value;
			}
		}
		/// <summary>
		/// Gets the library groups.
		/// </summary>
		public NLibraryGroup[] Groups
		{
			get
			{
				System.Collections.ArrayList groups = new System.Collections.ArrayList();
				foreach (Control control in Controls)
				{
					if (control is NLibraryGroup)
						groups.Add(control);
				}
				return (NLibraryGroup[])groups.ToArray(typeof(NLibraryGroup));
			}
		}
		/// <summary>
		/// Fills the context menus of the library views.
		/// </summary>
		public event BuildContextMenu DelegateBuildContextMenu
		{
			add
			{
				m_BuildContextMenu += value;
				foreach (NLibraryGroup group in Groups)
					group.View.DelegateBuildContextMenu += value;
			}
			remove
			{
				m_BuildContextMenu -= value;
				foreach (NLibraryGroup group in Groups)
					group.View.DelegateBuildContextMenu -= value;
			}
		}
		#endregion

		#region Methods
		/// <summary>
		/// Adds an expanded group holding a new empty library with the title.
		/// </summary>
		public NLibraryGroup NewEmptyLibraryGroup(string title)
		{
			NLibraryDocument document = new NLibraryDocument();
			document.Info.Title = title;
			document.IsModified = false;
			return OpenLibraryGroup(document);
		}
		/// <summary>
		/// Adds an expanded group holding the library.
		/// </summary>
		public NLibraryGroup OpenLibraryGroup(NLibraryDocument document)
		{
			NLibraryGroup group = new NLibraryGroup();
			group.Dock = DockStyle.Fill;
			Controls.Add(group);
			group.UpdateReferences(this);
			group.Document = document;
			group.Text = document.Info.Title;
			if (m_BuildContextMenu != null)
				group.View.DelegateBuildContextMenu += m_BuildContextMenu;
			group.Active = true;
			return group;
		}
		/// <summary>
		/// Removes the group; the next one, if any, is expanded.
		/// </summary>
		public void CloseLibraryGroup(NLibraryGroup group)
		{
			if (group == null)
				return;
			Controls.Remove(group);
			group.Dispose();
			NLibraryGroup[] groups = Groups;
			ActiveBand = groups.Length == 0 ? null : groups[0];
		}
		public object ProvideReference(Type parentType)
		{
			if (parentType.IsInstanceOfType(this))
				return this;
			return null;
		}
		#endregion

		#region Fields
		internal LibraryViewStyle m_ViewStyle;
		internal NLibraryGroup m_ContextMenuGroup;
		internal BuildContextMenu m_BuildContextMenu;
		#endregion
	}
}

/*
 * A typed list of options-dialog categories, plus a category that mirrors a drawing view's grid,
 * ruler and snap settings in browsable properties. Update(false) copies the view's settings into
 * the properties so they can be edited, and Update(true) writes them back. The collection's Update
 * passes the same direction to every category in it.
 */
using System;
using System.Collections;
using System.ComponentModel;

namespace Nevron.Diagram.WinForm.Components
{
	/// <summary>
	/// The categories of the options dialog.
	/// </summary>
	public class NOptionsCategoryCollection : CollectionBase
	{
		public NOptionsCategory this[int index]
		{
			get
			{
				return (NOptionsCategory)List[index];
			}
		}
		public int Add(NOptionsCategory category)
		{
			return List.Add(category);
		}
		/// <summary>
		/// Stores the values of every category to its object, or reads them from it.
		/// </summary>
		public void Update(bool store)
		{
			foreach (NOptionsCategory category in List)
				category.Update(store);
		}
	}

	/// <summary>
	/// The options of a drawing view.
	/// </summary>
	public class NDrawingViewOptionsCategory : NOptionsCategory
	{
		public NDrawingViewOptionsCategory(NDrawingView view)
		{
			m_View = view;
			m_sName = "View";
		}

		[Browsable(false)]
		public NDrawingView View
		{
			get
			{
				return m_View;
			}
		}
		[Category("Grid"), Description("Specifies whether the grid is shown")]
		public bool ShowGrid { get; set; }
		[Category("Grid"), Description("Specifies the grid style")]
		public GridStyle GridStyle { get; set; }
		[Category("Rulers"), Description("Specifies whether the rulers are shown")]
		public bool ShowRulers { get; set; }
		[Category("Snap"), Description("Specifies whether moved shapes snap to the grid")]
		public bool SnapToGrid { get; set; }

		public override void Update(bool store)
		{
			// A category built without a view does nothing in either direction.
			if (m_View == null)
				return;
			if (store)
			{
				m_View.Grid.Visible = ShowGrid;
				m_View.Grid.GridStyle = GridStyle;
				m_View.HorizontalRuler.Visible = ShowRulers;
				// A single ShowRulers value drives both rulers; reading it back gives true only
				// when both rulers are visible.
				m_View.VerticalRuler.Visible = ShowRulers;
				m_View.SnapManager.SnapTo.Grid = SnapToGrid;
				// The view is refreshed after storing so the new settings appear at once.
				m_View.Refresh();
			}
			else
			{
				ShowGrid = m_View.Grid.Visible;
				GridStyle = m_View.Grid.GridStyle;
				ShowRulers = m_View.HorizontalRuler.Visible && m_View.VerticalRuler.Visible;
				SnapToGrid = m_View.SnapManager.SnapTo.Grid;
			}
		}

		internal NDrawingView m_View;
	}
}

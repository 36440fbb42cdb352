using System;
using System.Drawing;
using System.ComponentModel;
using System.Drawing.Design;

using Nevron;
using Nevron.Filters;
using Nevron.Editors;
using Nevron.Reflection;
using Nevron.GraphicsCore;
using Nevron.Diagram;
using Nevron.Diagram.Geometry;
using Nevron.Diagram.Editors;
using Nevron.Diagram.DataStructures;
using Nevron.Diagram.Filters;
using Nevron.Drawing;

namespace Nevron.Diagram.Layout
{
	#region NItemLayout
	
	/// <summary>
	/// Specifies the layout of a list of items.
	/// </summary>
	[Serializable]
	[TypeConverter(typeof(ExpandableObjectConverter))]
	[Editor(typeof(NItemLayoutEditor), typeof(UITypeEditor))]
	public class NItemLayout : ICloneable, INMeasurements
	{
		#region Constructors

		/// <summary>
		/// Constructor.
		/// </summary>
		public NItemLayout()
		{
			// Defaults give a five unit margin and gap, with four columns or rows or a 400 by 400
			// limit, depending on the constrain mode.
			m_fHorzSpacing			= 5;
			m_fVertSpacing			= 5;
			m_Origin				= new NPointF(5, 5);
			
			m_ConstrainMode			= ItemLayoutConstrainMode.Expand;
			m_fMaxWidth				= 400;
			m_fMaxHeight			= 400;
			
			m_uiMaxColumnCount		= 4;
			m_nMaxRowCount			= 4;
			
			m_ExpandMode			= ItemLayoutExpandMode.Horizontal;
			m_ItemContentAlignment	= ContentAlignment.MiddleCenter;
			m_SizeMode				= ItemLayoutSizeMode.MinimalTable;
		}

		#endregion

		#region ICloneable Implementation
		
		/// <summary>
		/// Clones this item layout.
		/// </summary>
		/// <returns>The clone.</returns>
		public object Clone()
		{
			// A deep clone is used so that the copy shares no origin or other state with this
			// layout once the copy is edited.
			return (NItemLayout)NReflector.DeepClone(this);
		}
		
		#endregion

		#region INMeasurements Implementation

		/// <summary>
		/// Converts this objects measurments to the new measurment unit.
		/// </summary>
		/// <param name="converter">Measurement unit converter.</param>
		/// <param name="from">From measurement unit.</param>
		/// <param name="to">To measurment unit.</param>
		public virtual void ConvertMeasurementUnit(NMeasurementUnitConverter converter, NMeasurementUnit from, NMeasurementUnit to)
		{
			// Horizontal values convert along X and vertical ones along Y, so a converter with
			// different axis scales keeps the spacing and limits correct.
			m_Origin				= converter.ConvertPoint(from, to, m_Origin);
			m_fHorzSpacing			= converter.ConvertX(from, to, m_fHorzSpacing);
			m_fVertSpacing			= converter.ConvertY(from, to, m_fVertSpacing);
			m_fMaxWidth				= converter.ConvertX(from, to, m_fMaxWidth);
			m_fMaxHeight			= converter.ConvertY(from, to, m_fMaxHeight);
		}
		
		#endregion 

		#region Public Properties

		/// <summary>
		/// Gets/sets the item layout origin (in layout measurement unit).
		/// </summary>
		[Category("Position")]
		[Description("Gets/sets the item layout origin (in layout measurement unit)")]
		[Editor(typeof(PointFEditor), typeof(UITypeEditor))]
		public NPointF Origin
		{
			get
			{
				return m_Origin;
			}
			set
			{
				m_Origin = value;
			}
		}
		/// <summary>
		/// Gets/sets the item layout expand direction.
		/// </summary>
		[Category("Cells")]
		[DefaultValue(ItemLayoutExpandMode.Horizontal)]
		[Description("Gets/sets the item layout expand direction")]
		public ItemLayoutExpandMode ExpandMode
		{
			get
			{
				return m_ExpandMode;
			}
			set
			{
				m_ExpandMode = value;
			}
		}
		/// <summary>
		/// Gets/sets the alignment of the item content relative to the item bounds.
		/// </summary>
		[Category("Cells")]
		[DefaultValue(ContentAlignment.MiddleCenter)]
		[Description("Gets/sets the alignment of the item content relative to the item bounds")]
		public ContentAlignment ItemContentAlignment
		{
			get
			{
				return m_ItemContentAlignment;
			}
			set
			{
				m_ItemContentAlignment = value;
			}
		}
		/// <summary>
		/// Gets/sets the size mode that will be used to layout the items.
		/// </summary>
		[Category("Cells")]
		[Description("Gets/sets the mode in which the item bounds size is determined")]
		[DefaultValue(ItemLayoutSizeMode.MinimalTable)]
		public ItemLayoutSizeMode SizeMode
		{
			get
			{
				return m_SizeMode;
			}
			set
			{
				m_SizeMode = value;
			}
		}
		/// <summary>
		/// Gets/sets the horizontal spacing between the items.
		/// </summary>
		[Category("Cells")]
		[Description("Gets/sets the horizontal spacing between the items")]
		public float HorizontalSpacing
		{
			get
			{
				return m_fHorzSpacing;
			}
			set
			{
				m_fHorzSpacing = value;
			}
		}
		/// <summary>
		/// Gets/sets the vertical spacing between the items.
		/// </summary>
		[Category("Cells")]
		[Description("Gets/sets the vertical spacing between the items")]
		public float VerticalSpacing
		{
			get
			{
				return m_fVertSpacing;
			}
			set
			{
				m_fVertSpacing = value;
			}
		}
		/// <summary>
		/// Specifies the mode in which the item layout expansion is constrained.
		/// </summary>
		[Category("Constrains")]
		[DefaultValue(ItemLayoutConstrainMode.Expand)]
		[Description("Specifies the mode in which the item layout expansion is constrained")]
		public ItemLayoutConstrainMode ConstrainMode
		{
			get
			{
				return m_ConstrainMode;
			}
			set
			{
				m_ConstrainMode = value;
			}
		}
		/// <summary>
		/// Gets/sets the maximum width expand of the item layout (used if the ExpandMode is set to Horizontal and the ConstrainMode is set to Expand).
		/// </summary>
		[Category("Constrains")]
		[Description("Gets/sets the maximum width expand of the item layout (used if the ExpandMode is set to Horizontal and the ConstrainMode is set to Expand)")]
		public float MaxWidth
		{
			get
			{
				return m_fMaxWidth;
			}
			set
			{
				m_fMaxWidth = value;
			}
		}
		/// <summary>
		/// Gets/sets the maximum width expand of the item layout (used if the ExpandMode is set to Vertical and the ConstrainMode is set to Expand).
		/// </summary>
		[Category("Constrains")]
		[Description("Gets/sets the maximum width expand of the item layout (used if the ExpandMode is set to Vertical and the ConstrainMode is set to Expand)")]
		public float MaxHeight
		{
			get
			{
				return m_fMaxHeight;
			}
			set
			{
				m_fMaxHeight = value;
			}
		}
		/// <summary>
		/// Gets/sets the maximum column count of the item layout (used if the ExpandMode is set to Horizontal and the ConstrainMode is set to Dimenision).
		/// </summary>
		[Category("Constrains")]
		[DefaultValue(4L)]
		[Description("Gets/sets the maximum column count of the item layout (used if the ExpandMode is set to Horizontal and the ConstrainMode is set to Dimenision)")]
		public uint MaxColumnCount
		{
			get
			{
				return m_uiMaxColumnCount;
			}
			set
			{
				m_uiMaxColumnCount = value;
			}
		}
		/// <summary>
		/// Gets/sets the maximum row count of the item layout (used if the ExpandMode is set to Vertical and the ConstrainMode is set to Dimenision).
		/// </summary>
		[Category("Constrains")]
		[DefaultValue(4L)]
		[Description("Gets/sets the maximum row count of the item layout (used if the ExpandMode is set to Vertical and the ConstrainMode is set to Dimenision)")]
		public uint MaxRowCount
		{
			get
			{
				return m_nMaxRowCount;
			}
			set
			{
				m_nMaxRowCount = value;
			}
		}

		#endregion

		#region Public Methods

		/// <summary>
		/// Layouts the specified items.
		/// </summary>
		/// <param name="items">A collection containing the items to layout.</param>
		public virtual void Layout(NLayoutItemCollection items)
		{
			// Item bounds are set up before the iterator is chosen, because the equal size mode
			// reads the largest item size from them.
			items.InitializeItemBounds();

			NLayoutItemIterator iterator = null;
			// Only the three known size modes pick an iterator; any other value leaves it null,
			// and DoLayout then throws.
			switch(m_SizeMode)
			{
				case ItemLayoutSizeMode.MinimalTable:
					iterator = new NMinimalTableLayoutItemIterator(this, items);
					break;
                case ItemLayoutSizeMode.EqualToMaxItem:
					// Every cell takes the size of the largest item, for example items of 20 by 10
					// and 30 by 5 give cells of 30 by 10.
					iterator = new NEqualSizeLayoutItemIterator(this, items, items.GetMaxItemSize());
					break;
				case ItemLayoutSizeMode.Minimal:
					iterator = new NLayoutItemIterator(this, items);
					break;
			}

			iterator.DoLayout();
		}

		#endregion	
		
		#region Fields
		
		internal NPointF				m_Origin;
		internal float					m_fHorzSpacing;		
		internal float					m_fVertSpacing;
		
		internal uint					m_uiMaxColumnCount;
		internal uint					m_nMaxRowCount;		
		
		internal float					m_fMaxWidth;
		internal float					m_fMaxHeight;
		internal ItemLayoutConstrainMode m_ConstrainMode;

		internal ItemLayoutExpandMode	m_ExpandMode;
		internal ItemLayoutSizeMode		m_SizeMode;
		internal ContentAlignment		m_ItemContentAlignment;

		#endregion
	}
	
	#endregion
}

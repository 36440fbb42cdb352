using System;
using System.Collections;

using Nevron.GraphicsCore;

namespace Nevron.Diagram.Layout
{
	#region NLayoutItemIterator
	/// <summary>
	/// Helper class for item layouts; directs the layout manager.
	/// </summary>
	public class NLayoutItemIterator
	{
		#region Fields
		/// <summary>
		/// True if the layout should be performed horizontaly.
		/// </summary>
		public bool HorzExpand;

		/// <summary>
		/// The next location to position the next layout item.
		/// </summary>
		public NPointF NextLocation;
			
		/// <summary>
		/// Specifies the current alignment.
		/// </summary>
		public float CurAlign;

		/// <summary>
		/// Holds the maximum expansion on Width or Height.
		/// </summary>
		public float MaxExpand;

		/// <summary>
		/// Specifies the index of the previous item.
		/// </summary>
		public int PrevIndex;

		/// <summary>
		/// Specifies the maximum item index.
		/// </summary>
		public int MaxIndex;

		/// <summary>
		/// Specifies the index of the current item in the chart.
		/// </summary>
		public int CurItemIndex;
		
		/// <summary>
		/// The Item layout description to layout.
		/// </summary>
		public NItemLayout ItemLayout;

		/// <summary>
		/// The items collection to layout.
		/// </summary>
		public NLayoutItemCollection Items;
		#endregion

		#region Public methods

		/// <summary>
		/// Creates a new instance of the NLayoutItemIterator class
		/// </summary>
		public NLayoutItemIterator(NItemLayout itemLayout, NLayoutItemCollection items)
		{
			ItemLayout	= itemLayout;
			Items		= items;

			// Horizontal expansion fills rows left to right and wraps to a new row; otherwise the
			// items fill columns top to bottom and wrap to a new column.
			HorzExpand = itemLayout.m_ExpandMode == ItemLayoutExpandMode.Horizontal;

			if(HorzExpand)
			{
				MaxIndex	= (int)itemLayout.m_uiMaxColumnCount;
				// MaxExpand is an absolute coordinate, the limit plus the origin, so it can be
				// compared directly with a Right or Bottom edge.
				MaxExpand	= itemLayout.m_fMaxWidth + itemLayout.m_Origin.X;
				CurAlign	= itemLayout.m_Origin.Y;
			}
			else
			{
				MaxIndex	= (int)itemLayout.m_nMaxRowCount;
				MaxExpand	= itemLayout.m_fMaxHeight + itemLayout.m_Origin.Y;
				CurAlign	= itemLayout.m_Origin.X;
			}
			NextLocation = itemLayout.m_Origin;
			PrevIndex   = -1;
			CurItemIndex= 0;
		}

		/// <summary>
		/// This method should be overriden in order to provide additional size on the cell size for each next item.
		/// The previous item size can be processed as well.
		/// </summary>
		public virtual void DoLayout()
		{
			// The cursor is reset here so that DoLayout can run more than once on the same
			// iterator.
			NextLocation = ItemLayout.m_Origin;
			PrevIndex   = -1;
			CurItemIndex= 0;
			while(CurItemIndex < Items.Count)
			{
				NRectangleF bounds;

				NSizeF size = GetCurrentItemSize();

				if (HorzExpand)
					bounds = StepHorizontal(size);
				else
					bounds = StepVertical(size);

				// ItemBounds is overwritten with the cell, so GetCurrentItemSize must be read
				// before it, as it is above.
				Items[CurItemIndex].ItemBounds = bounds;
				Items[CurItemIndex].AlignContentToItemBounds(ItemLayout.m_ItemContentAlignment);
				++CurItemIndex;
			}
		}

		/// <summary>
		/// Retrieves the current item size (taken from the item layout bounds)
		/// </summary>
		public virtual NSizeF GetCurrentItemSize()
		{
			return Items[CurItemIndex].ItemBounds.Size;
		}

		/// <summary>
		/// Calculates the horizontal positioning of the items.
		/// </summary>
		public virtual NRectangleF StepHorizontal(NSizeF curSize)
		{
			NRectangleF bounds = new NRectangleF(NextLocation, curSize);

			switch(ItemLayout.m_ConstrainMode)
			{
				case ItemLayoutConstrainMode.Expand:
				{
					// An item that would cross the limit wraps to the origin of the next line, but
					// an item wider than the whole limit still goes at the start of a line and
					// overflows.
					if(bounds.Right > MaxExpand)
						bounds = new NRectangleF(new NPointF(ItemLayout.m_Origin.X, CurAlign), curSize);
				}
					break;

				case ItemLayoutConstrainMode.Dimension:
				{
					// PrevIndex counts the items already placed on the current line; once it
					// reaches MaxIndex the next item starts a new line and becomes item 0 of it.
					if(PrevIndex + 1>= MaxIndex)
					{
						PrevIndex = 0;
						bounds = new NRectangleF(new NPointF(ItemLayout.m_Origin.X, CurAlign), curSize);
					}
					else
						++PrevIndex;
				}
					break;
			}

			// CurAlign keeps the deepest edge seen so far plus the padding, so the next line
			// clears the tallest item of every earlier line and not only of the last one.
			float nextAlign = bounds.Bottom + ItemLayout.m_fVertSpacing;
			if(nextAlign > CurAlign)
				CurAlign = nextAlign;

			NextLocation = new NPointF(bounds.Right + ItemLayout.m_fHorzSpacing, bounds.Y);
			return bounds;
		}

		/// <summary>
		/// Calculates the vertical positioning of the items.
		/// </summary>
		public virtual NRectangleF StepVertical(NSizeF cellSize)
		{
			NRectangleF bounds = new NRectangleF(NextLocation, cellSize);

			switch(ItemLayout.m_ConstrainMode)
			{
				case ItemLayoutConstrainMode.Expand:
				{
					if(bounds.Bottom > MaxExpand)
						bounds = new NRectangleF(new NPointF(CurAlign, ItemLayout.m_Origin.Y), cellSize);
				}
					break;
					
				case ItemLayoutConstrainMode.Dimension:
				{
					if(PrevIndex + 1 >= MaxIndex)
					{
						PrevIndex = 0;
						bounds = new NRectangleF(new NPointF(CurAlign, ItemLayout.m_Origin.Y), cellSize);
					}
					else
						++PrevIndex;
				}
					break;
			}

			// This mirrors StepHorizontal with the axes swapped: the widest edge plus padding
			// becomes the X of the next column.
			float nextAlign = bounds.Right + ItemLayout.m_fHorzSpacing;
			if(nextAlign > CurAlign)
				CurAlign = nextAlign;

			NextLocation = new NPointF(bounds.X, bounds.Bottom + ItemLayout.m_fVertSpacing);
			return bounds;
		}

		#endregion
	}
	#endregion

	#region NMinimalTableLayoutItemIterator
	/// <summary>
	/// Summary description for NMinimalTableLayoutItemIterator.
	/// </summary>
	public class NMinimalTableLayoutItemIterator : NLayoutItemIterator
	{
		#region Constructor
		/// <summary>
		/// Default constructor
		/// </summary>
		public NMinimalTableLayoutItemIterator(NItemLayout itemLayout, NLayoutItemCollection items) : base(itemLayout, items)
		{
			m_arrSizeTable	= new ArrayList();
			m_arrSizeRow	= new ArrayList();
			
			uint rowCount, colCount;
			int itemsCount = items.Count;
			if(itemLayout.m_ConstrainMode == ItemLayoutConstrainMode.Dimension)
			{
				if(HorzExpand)
				{
					colCount = itemLayout.m_uiMaxColumnCount;
					// With 7 items and 3 columns this gives ceil(7 / 3) = 3 rows; the last row
					// holds a single item.
					rowCount = (uint)Math.Ceiling((float)itemsCount / (float)colCount);
				}
				else
				{
					rowCount = itemLayout.m_nMaxRowCount;
					colCount = (uint)Math.Ceiling((float)itemsCount / (float)rowCount);
				}
				
				PrepareTable(rowCount, colCount);
			}
			else
			{
				uint maxRowCount;
				uint maxColCount;

				if(HorzExpand)
				{
					// The search starts with one item per line and adds one per step until the
					// table is at least as wide as the limit or has more columns than items,
					// remembering the last size that still fit.
					maxRowCount = colCount = 1;
					maxColCount = rowCount = (uint)Math.Ceiling((float)itemsCount / (float)colCount);
					this.PrepareTable(rowCount, colCount);
					while(this.GetCurrentWidth() < MaxExpand && colCount <= itemsCount)
					{
						maxColCount = rowCount;
						maxRowCount = colCount;

						colCount++;
						rowCount = (uint)Math.Ceiling((float)itemsCount / (float)colCount);
						this.PrepareTable(rowCount, colCount);
					}
					
					// The remembered counts are passed in swapped order, reversing the swap made
					// inside the loop, so the table is rebuilt at the last size that fit below the
					// limit.
					this.PrepareTable(maxColCount, maxRowCount);

					// MaxExpand is narrowed to the real table extent.
					MaxExpand = this.GetCurrentWidth();
				}
				else
				{
					maxColCount = rowCount = 1;
					maxRowCount = colCount = (uint)Math.Ceiling((float)itemsCount / (float)rowCount);
					this.PrepareTable(rowCount, colCount);
					while(this.GetCurrentWidth() < MaxExpand && rowCount <= itemsCount)
					{
						maxColCount = rowCount;
						maxRowCount = colCount;

						rowCount++;
						colCount = (uint)Math.Ceiling((float)itemsCount / (float)rowCount);
						this.PrepareTable(rowCount, colCount);
					}
					
					this.PrepareTable(maxColCount, maxRowCount);

					MaxExpand = this.GetCurrentWidth();
				}
			}
		}
		#endregion

		#region Other Methods
		/// <summary>
		/// Retrieves the current item size
		/// </summary>
		public override NSizeF GetCurrentItemSize()
		{
			//we have the current row height and column width
			int row, col;
			if(HorzExpand)
			{
				// Both the row and the column index depend on the column count here, and on the
				// row count in the vertical branch below.
				row	= (int)Math.Floor((float)CurItemIndex / (float)m_arrSizeTable.Count);
				col	= CurItemIndex % m_arrSizeTable.Count;
			}
			else
			{
				col	= (int)Math.Floor((float)CurItemIndex / (float)m_arrSizeRow.Count);
				row	= CurItemIndex % m_arrSizeRow.Count;
			}
			
			// Each item gets the width of its column and the height of its row, so every cell in a
			// column shares a width and every cell in a row shares a height.
			return new NSizeF((float)m_arrSizeTable[col], (float)m_arrSizeRow[row]);
		}

		/// <summary>
		/// Calculates the column width and the row height of the table depending on the row count, column count
		/// and the passed items.
		/// </summary>
		internal void PrepareTable(uint rowCount, uint colCount)
		{
			m_arrSizeTable.Clear();
			m_arrSizeRow.Clear();

			for(uint col = 0; col < colCount; col++)
			{
				//calculate the egnth of the column - get the max width in this column
				float fMax = 0;
				for(uint row = 0; row < rowCount; row++)
				{
					NRectangleF ceil = GetItem(row, col, rowCount, colCount);
					// Cells past the last item report Empty and are skipped, so a short last row
					// does not shrink the column maximum below the other rows.
					if(!ceil.IsEmpty)
					{
						float width = ceil.Width;
						if(width > fMax) fMax = width;
					}
				}
				m_arrSizeTable.Add(fMax);
			}

			for(uint row = 0; row < rowCount; row++)
			{
				float fMax = 0;
				//calculate the height of the row - get the max height in this row
				for(uint col = 0; col < colCount; col++)
				{
					NRectangleF ceil = GetItem(row, col, rowCount, colCount);
					if(!ceil.IsEmpty)
					{
						float height = ceil.Height;
						if(height > fMax) fMax = height;
					}
				}
				m_arrSizeRow.Add(fMax);
			}
		}

		/// <summary>
		/// Calculates the current extent of the table in the expand direction.
		/// </summary>
		internal float GetCurrentWidth()
		{
			float dExpand = 0;
			if(HorzExpand)
			{
				int count	= m_arrSizeTable.Count;
				for(int i = 0; i < count; i++)
				{
					dExpand += (float)m_arrSizeTable[i];
				}
				// The padding counts only the gaps between columns: 3 columns of width 50 with
				// padding 10 give 150 + 20 = 170, plus the origin.
				dExpand += (count - 1) * ItemLayout.m_fHorzSpacing;
				dExpand += ItemLayout.m_Origin.X;
			}
			else
			{
				int count	= m_arrSizeRow.Count;
				for(int i = 0; i < count; i++)
				{
					dExpand += (float)m_arrSizeRow[i];
				}

				dExpand += (count - 1) * ItemLayout.m_fVertSpacing;
				dExpand += ItemLayout.m_Origin.Y;
			}
			return dExpand;
		}
		
		/// <summary>
		/// Retrieves the item at the given row/col.
		/// </summary>
		internal NRectangleF GetItem(uint row, uint col, uint rowCount, uint colCount)
		{
			int index;
			if(HorzExpand)
				index = (int)(row * colCount + col);
			else
				index = (int)(col * rowCount + row);

			if(index >= Items.Count)
				return NRectangleF.Empty;

			return Items[index].ItemBounds;
		}
		#endregion

		#region Data Members
		internal ArrayList m_arrSizeTable;
		internal ArrayList m_arrSizeRow;
		#endregion
	}
	#endregion
}

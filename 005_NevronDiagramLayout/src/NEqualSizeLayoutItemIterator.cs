using Nevron.GraphicsCore;

namespace Nevron.Diagram.Layout
{
	#region NEqualSizeLayoutItemIterator
	/// <summary>
	/// Item layout iterator that gives every item a cell of the same size.
	/// </summary>
	public class NEqualSizeLayoutItemIterator : NLayoutItemIterator
	{
		#region Constructor
		/// <summary>
		/// Creates an iterator whose cells all have the specified size.
		/// </summary>
		public NEqualSizeLayoutItemIterator(NItemLayout itemLayout, NLayoutItemCollection items, NSizeF cellSize) : base(itemLayout, items)
		{
			m_CellSize = cellSize;
		}
		#endregion

		#region Other Methods
		/// <summary>
		/// Retrieves the current item size: the common cell size.
		/// </summary>
		public override NSizeF GetCurrentItemSize()
		{
			return m_CellSize;
		}
		#endregion

		#region Data Members
		internal NSizeF m_CellSize;
		#endregion
	}
	#endregion
}

using Nevron.GraphicsCore;

namespace Nevron.Diagram.Layout
{
	#region NGraphClusterArranger
	/// <summary>
	/// Places the graph clusters laid out by the force directed layout next to each other.
	/// </summary>
	public class NGraphClusterArranger
	{
		/// <summary>
		/// Arranges the clusters in rows with the default item layout, starting at the top left corner
		/// of the area they cover, so that no two clusters overlap. A single cluster stays where it is.
		/// </summary>
		/// <param name="items">The graph layout items.</param>
		public static void Layout(NLayoutItemCollection items)
		{
			if(items.Count < 2)
				return;

			NItemLayout itemLayout = new NItemLayout();
			itemLayout.Origin = items.ContentBounds.Location;
			itemLayout.ItemContentAlignment = System.Drawing.ContentAlignment.TopLeft;
			itemLayout.Layout(items);
		}
	}
	#endregion
}

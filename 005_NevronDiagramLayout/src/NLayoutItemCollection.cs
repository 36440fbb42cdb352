using System;
using System.Collections;

using Nevron.GraphicsCore;

namespace Nevron.Diagram.Layout
{
	#region NLayoutItemCollection

	/// <summary>
	/// A collection of layout items.
	/// </summary>
	public class NLayoutItemCollection : CollectionBase
	{
		#region Public Methods

		/// <summary>
		/// Adds an item to the collection.
		/// </summary>
		public int Add(NLayoutItem item)
		{
			return List.Add(item);
		}

		/// <summary>
		/// Reads the geometry of every item from the document.
		/// </summary>
		public void UpdateFromDOM()
		{
			foreach(NLayoutItem item in List)
				item.UpdateFromDOM();
		}

		/// <summary>
		/// Writes the geometry of every item to the document.
		/// </summary>
		public void UpdateDOM()
		{
			foreach(NLayoutItem item in List)
				item.UpdateDOM();
		}

		/// <summary>
		/// Starts the animation of every item.
		/// </summary>
		public void StartAnimation()
		{
			foreach(NLayoutItem item in List)
				item.StartAnimation();
		}

		/// <summary>
		/// Animates every item.
		/// </summary>
		/// <param name="percent">Percent from total animation length.</param>
		public void Animate(float percent)
		{
			foreach(NLayoutItem item in List)
				item.Animate(percent);
		}

		/// <summary>
		/// Ends the animation of every item.
		/// </summary>
		public void EndAnimation()
		{
			foreach(NLayoutItem item in List)
				item.EndAnimation();
		}

		/// <summary>
		/// Translates every item by the specified delta.
		/// </summary>
		public void Translate(float dx, float dy)
		{
			foreach(NLayoutItem item in List)
				item.Translate(dx, dy);
		}

		/// <summary>
		/// Sets the item bounds of every item to its content bounds.
		/// </summary>
		public void InitializeItemBounds()
		{
			foreach(NLayoutItem item in List)
				item.ItemBounds = item.ContentBounds;
		}

		/// <summary>
		/// Gets the largest item width and the largest item height.
		/// </summary>
		public NSizeF GetMaxItemSize()
		{
			float width = 0;
			float height = 0;
			foreach(NLayoutItem item in List)
			{
				NRectangleF bounds = item.ItemBounds;
				width = Math.Max(width, bounds.Width);
				height = Math.Max(height, bounds.Height);
			}
			return new NSizeF(width, height);
		}

		#endregion

		#region Public Properties

		/// <summary>
		/// Gets the item at the specified index.
		/// </summary>
		public NLayoutItem this[int index]
		{
			get { return (NLayoutItem)List[index]; }
		}

		/// <summary>
		/// Gets the union of the content bounds of all items.
		/// </summary>
		public NRectangleF ContentBounds
		{
			get
			{
				NRectangleF union = NRectangleF.Empty;
				for(int i = 0; i < List.Count; i++)
				{
					NRectangleF bounds = this[i].ContentBounds;
					union = i == 0 ? bounds : NRectangleF.Union(union, bounds);
				}
				return union;
			}
		}

		#endregion
	}

	#endregion
}

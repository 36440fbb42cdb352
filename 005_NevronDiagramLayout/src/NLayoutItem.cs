using System.Drawing;

using Nevron.Dom;
using Nevron.Collections;
using Nevron.GraphicsCore;
using Nevron.Diagram;
using Nevron.Filters;
using Nevron;

namespace Nevron.Diagram.Layout
{
	/// <summary>
	/// NLayoutItem object defines an interface holding a shape with a node attached.
	/// </summary>
	public abstract class NLayoutItem
	{
		#region Fields
		
		/// <summary>
		/// Gets/sets the item bounds.
		/// </summary>
		internal NRectangleF		m_ItemBounds;	

		#endregion

		#region Public methods

		/// <summary>
		/// Updates the form the DOM.
		/// </summary>
		public abstract void		UpdateFromDOM();

		/// <summary>
		/// Updates the form the DOM.
		/// </summary>
		public abstract void		UpdateDOM();

		/// <summary>
		/// Translates the layout item by the specified delta.
		/// </summary>
		/// <param name="dx">X delta.</param>
		/// <param name="dy">Y delta.</param>
		public abstract void		Translate(float dx, float dy);

		/// <summary>
		/// Gets the bounds of the layout item..
		/// </summary>
		public abstract NRectangleF ContentBounds { get;}

		/// <summary>
		/// Starts the item animation.
		/// </summary>
		public virtual void		StartAnimation()
		{
		}

		/// <summary>
		/// Perform item animation
		/// </summary>
		/// <param name="percent">Percent from total animation length.</param>
		public virtual void		Animate(float percent)
		{
		}

		/// <summary>
		/// Ends the item animation.
		/// </summary>
		public virtual void		EndAnimation()
		{
		}

		/// <summary>
		/// Aligns the Content Bounds To The Item Bounds.
		/// </summary>
		/// <param name="alignment">Alignment.</param>
		public virtual void	AlignContentToItemBounds(ContentAlignment alignment)
		{
			// align the item content to the item bounds using the cell alignment
			NPointF	contentLocation = NPointF.Empty;

			// ContentBounds is read once here, so the translation below is computed against the
			// bounds as they were before any move.
			NRectangleF contentBounds = ContentBounds;

			// within the cell there is extra space, position the item cadr
			// according to the cell alignment
			switch(alignment)
			{
				// Every case places the content's top-left corner so that the leftover cell space
				// (cell size minus content size) falls on the opposite side; if the content is
				// larger than the cell that space is negative and the content overhangs instead.
				case ContentAlignment.BottomCenter:
					contentLocation = new NPointF(m_ItemBounds.X + (m_ItemBounds.Width - contentBounds.Width) / 2, m_ItemBounds.Bottom - contentBounds.Height);
					break;
				case ContentAlignment.BottomLeft:
					contentLocation = new NPointF(m_ItemBounds.X, m_ItemBounds.Bottom - contentBounds.Height);
					break;
				case ContentAlignment.BottomRight:
					contentLocation = new NPointF(m_ItemBounds.Right - contentBounds.Width, m_ItemBounds.Bottom - contentBounds.Height);
					break;
				case ContentAlignment.MiddleCenter:
					// Centering splits the slack evenly: a 100 wide cell at X 10 holding 60 wide
					// content gives X = 10 + (100 - 60) / 2 = 30.
					contentLocation = new NPointF(m_ItemBounds.X + (m_ItemBounds.Width - contentBounds.Width) / 2, m_ItemBounds.Y + (m_ItemBounds.Height - contentBounds.Height) / 2);
					break;
				case ContentAlignment.MiddleLeft:
					contentLocation = new NPointF(m_ItemBounds.X, m_ItemBounds.Y + (m_ItemBounds.Height - contentBounds.Height) / 2);
					break;
				case ContentAlignment.MiddleRight:
					contentLocation = new NPointF(m_ItemBounds.Right - contentBounds.Width, m_ItemBounds.Y + (m_ItemBounds.Height - contentBounds.Height) / 2);
					break;
				case ContentAlignment.TopCenter:
					contentLocation = new NPointF(m_ItemBounds.X + (m_ItemBounds.Width - contentBounds.Width) / 2, m_ItemBounds.Y);
					break;
				case ContentAlignment.TopLeft:
					contentLocation = new NPointF(m_ItemBounds.X, m_ItemBounds.Y);
					break;
				case ContentAlignment.TopRight:
					contentLocation = new NPointF(m_ItemBounds.Right - contentBounds.Width, m_ItemBounds.Y);
					break;
			}
		
			// The content is moved by a delta rather than being given a location, because
			// subclasses only expose Translate; an alignment value not listed leaves
			// contentLocation at Empty and moves the content toward the origin.
			Translate(contentLocation.X - contentBounds.X, contentLocation.Y - contentBounds.Y);
		}
		#endregion

		#region Public properties

		/// <summary>
		/// Gets/ the item bounds..
		/// </summary>
		public NRectangleF	ItemBounds
		{
			get{return m_ItemBounds;}
			set{m_ItemBounds = value;}
		}
		#endregion
	}
}

using System;

using Nevron.Dom;
using Nevron.Collections;
using Nevron.GraphicsCore;
using Nevron.Diagram;
using Nevron.Filters;

namespace Nevron.Diagram.Layout
{
	/// <summary>
	/// NLayoutItem object defines an interface holding a shape with a node attached.
	/// </summary>
	public class NNodeLayoutItem : NLayoutItem
	{
		#region Fields
		
		/// <summary>
		/// Gets/sets the attached node.
		/// </summary>
		internal INNode				m_Node;	

		/// <summary>
		/// Gets the bounds of the layout item.
		/// </summary>
		internal NRectangleF	m_Bounds;

		/// <summary>
		/// Start bounds.
		/// </summary>
		internal NRectangleF	m_StartBounds;

		#endregion

		#region Public methods

		/// <summary>
		/// Initializes a new NNodeLayoutItem object.
		/// </summary>
		/// <param name="node">Node to attach.</param>
		public	NNodeLayoutItem(INNode node)
		{
			// Every other member dereferences the node, so a null node is rejected here rather
			// than failing later.
			if(node == null)
				throw new ArgumentNullException("node");

			m_Node		= node;
		}

		/// <summary>
		/// Updates the from the DOM
		/// </summary>
		public override void UpdateFromDOM()
		{
			// The node is read through INBoundable, so nodes that do not implement it make this
			// cast null and the property access throws.
			m_Bounds = (m_Node as INBoundable).Bounds;
		}

		/// <summary>
		/// Updates the form the DOM
		/// </summary>
		public override void UpdateDOM()
		{
			(m_Node as INBoundable).Bounds = m_Bounds;
		}

		/// <summary>
		/// Translates the layout item by the specified delta
		/// </summary>
		/// <param name="x">X delta.</param>
		/// <param name="y">Y delta.</param>
		public override void Translate(float x, float y)
		{
			// Only the cached bounds move; the node itself is unchanged until UpdateDOM or Animate
			// writes them back.
			m_Bounds.Translate(x, y);
		}

		/// <summary>
		/// Perform item animation
		/// </summary>
		/// <param name="percent">Percent from total animation length.</param>
		public override void Animate(float percent)
		{
			// Each frame interpolates linearly from StartBounds to the target bounds: with a start
			// X of 0, a target X of 100 and percent 0.25, the node is drawn at X 25.
			NRectangleF b = new NRectangleF();

			b.X = m_StartBounds.X + (m_Bounds.X - m_StartBounds.X) * percent;
			b.Y = m_StartBounds.Y + (m_Bounds.Y - m_StartBounds.Y) * percent;
			b.Width = m_StartBounds.Width + (m_Bounds.Width - m_StartBounds.Width) * percent;
			b.Height = m_StartBounds.Height + (m_Bounds.Height - m_StartBounds.Height) * percent;
			(m_Node as INBoundable).Bounds = b;
		}

		/// <summary>
		/// Starts the item animation.
		/// </summary>
		public override void StartAnimation()
		{
			// This captures the node's current on-screen bounds before the target bounds are
			// applied, so it must run before Animate or the interpolation has no starting point.
			m_StartBounds = (m_Node as INBoundable).Bounds;
		}

		#endregion

		#region Public properties

		
		/// <summary>
		/// Gets the bounds of the layout item.
		/// </summary>
		public override NRectangleF ContentBounds
		{
			get{return m_Bounds;}
		}
		
		/// <summary>
		/// Gets/sets the bounds of the layout item.
		/// </summary>
		public NRectangleF	Bounds
		{
			get{return m_Bounds;}
			set{m_Bounds = value;}
		}

		/// <summary>
		/// Gets/sets the animation start bounds, used when animation capability is used
		/// in the item layout.
		/// </summary>
		public NRectangleF	StartBounds
		{
			get{return m_StartBounds;}
			set{m_StartBounds = value;}
		}

		/// <summary>
		/// Gets the attached node.
		/// </summary>
		public INNode Node
		{
			get{return m_Node;}
		}

		#endregion
	}

	public class NTreeVertexData
	{
		#region Fields

		/// <summary>
		/// Gets the bounds of the layout item.
		/// </summary>
		internal NRectangleF	m_Bounds;

		/// <summary>
		/// Start bounds.
		/// </summary>
		internal NRectangleF	m_StartBounds;

		#endregion

		#region Public methods

		/// <summary>
		/// Initializes a new NTreeVertexData object.
		/// </summary>
		public	NTreeVertexData()
		{
			m_Bounds		= NRectangleF.Empty;
			m_StartBounds	= NRectangleF.Empty;
		}

		#endregion

		#region Public properties

		/// <summary>
		/// Gets/sets the bounds of the layout item.
		/// </summary>
		public NRectangleF	Bounds
		{
			get{return m_Bounds;}
			set{m_Bounds = value;}
		}

		/// <summary>
		/// Gets/sets the animation start bounds, used when animation capability is used
		/// in the item layout.
		/// </summary>
		public NRectangleF	StartBounds
		{
			get{return m_StartBounds;}
			set{m_StartBounds = value;}
		}

		#endregion

		#region Other methods

		/// <summary>
		/// Translates the layout item item by the specified delta
		/// </summary>
		/// <param name="dx">X delta.</param>
		/// <param name="dy">Y delta.</param>
		public void Translate(float dx, float dy)
		{
			m_Bounds.Translate(dx, dy);
		}

		#endregion
	}
}

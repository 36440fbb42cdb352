using System;
using System.Collections;

using Nevron.GraphicsCore;
using Nevron.Diagram.DataStructures;

namespace Nevron.Diagram.Layout
{
	#region NTreeLayoutItem

	/// <summary>
	/// A layout item holding a tree, laid out by the tree layout.
	/// </summary>
	public class NTreeLayoutItem : NLayoutItem
	{
		#region Constructors

		/// <summary>
		/// Initializes a new NTreeLayoutItem object.
		/// </summary>
		/// <param name="tree">The tree to lay out.</param>
		public NTreeLayoutItem(NTree tree)
		{
			if(tree == null)
				throw new ArgumentNullException("tree");

			m_Tree = tree;

			// Every vertex gets fresh layout data in its Tag.
			foreach(NTreeVertex vertex in tree.Vertices)
				vertex.Tag = new NTreeVertexData();
		}

		#endregion

		#region Public Properties

		/// <summary>
		/// Gets the tree of this item.
		/// </summary>
		public NTree Tree
		{
			get{return m_Tree;}
		}

		/// <summary>
		/// Gets the union of the vertex bounds.
		/// </summary>
		public override NRectangleF ContentBounds
		{
			get
			{
				NRectangleF union = NRectangleF.Empty;
				NTreeVertex[] vertices = m_Tree.Vertices;
				for(int i = 0; i < vertices.Length; i++)
				{
					NRectangleF bounds = Data(vertices[i]).Bounds;
					union = i == 0 ? bounds : NRectangleF.Union(union, bounds);
				}
				return union;
			}
		}

		#endregion

		#region Public Methods

		/// <summary>
		/// Reads the vertex bounds from the shapes.
		/// </summary>
		public override void UpdateFromDOM()
		{
			foreach(NTreeVertex vertex in m_Tree.Vertices)
				Data(vertex).Bounds = vertex.Shape.Bounds;
		}

		/// <summary>
		/// Writes the vertex bounds to the shapes.
		/// </summary>
		public override void UpdateDOM()
		{
			foreach(NTreeVertex vertex in m_Tree.Vertices)
				vertex.Shape.Bounds = Data(vertex).Bounds;
		}

		/// <summary>
		/// Translates every vertex by the specified delta.
		/// </summary>
		public override void Translate(float dx, float dy)
		{
			foreach(NTreeVertex vertex in m_Tree.Vertices)
				Data(vertex).Translate(dx, dy);
		}

		/// <summary>
		/// Captures the current shape bounds as the start of the animation.
		/// </summary>
		public override void StartAnimation()
		{
			foreach(NTreeVertex vertex in m_Tree.Vertices)
				Data(vertex).StartBounds = vertex.Shape.Bounds;
		}

		/// <summary>
		/// Moves the shapes from their start bounds towards the computed bounds.
		/// </summary>
		/// <param name="percent">Percent from total animation length.</param>
		public override void Animate(float percent)
		{
			foreach(NTreeVertex vertex in m_Tree.Vertices)
			{
				NTreeVertexData data = Data(vertex);
				NRectangleF s = data.StartBounds;
				NRectangleF f = data.Bounds;
				vertex.Shape.Bounds = new NRectangleF(s.X + (f.X - s.X) * percent, s.Y + (f.Y - s.Y) * percent,
					s.Width + (f.Width - s.Width) * percent, s.Height + (f.Height - s.Height) * percent);
			}
		}

		/// <summary>
		/// Lays out the tree with the settings of the tree layout. The levels follow each other in the
		/// expand direction, ExpandSpacing apart, each as thick as its thickest node; the nodes of a level
		/// are aligned in it by LevelAlignment. In the span direction the subtrees of a parent's children
		/// are placed side by side, SpanSpacing apart (closer where their levels allow it when CompressSpan
		/// is set), and the parent is placed so that its ParentAlignOrigin point meets the
		/// ChildrenAlignOrigin point of the span of its children. The tree starts at (0, 0).
		/// </summary>
		/// <param name="layout">The tree layout.</param>
		public virtual void Layout(NTreeLayout layout)
		{
			m_Layout = layout;
			m_bHorizontal = layout.m_Expand == TreeLayoutExpand.LeftToRight || layout.m_Expand == TreeLayoutExpand.RightToLeft;
			m_Info = new Hashtable();
			m_LevelSizes = new ArrayList();

			// measure the nodes and the levels
			Measure(m_Tree.Root, 0);

			// place the subtrees in the span direction
			Contour contour = PlaceSubtree(m_Tree.Root);

			// the level positions in the expand direction
			float[] levelPositions = new float[m_LevelSizes.Count];
			for(int i = 1; i < levelPositions.Length; i++)
				levelPositions[i] = levelPositions[i - 1] + (float)m_LevelSizes[i - 1] + layout.m_fLevelSpacing;

			// write the bounds
			AssignBounds(m_Tree.Root, -contour.Min(), levelPositions);
		}

		#endregion

		#region Implementation

		private NTreeVertexData Data(NTreeVertex vertex)
		{
			return (NTreeVertexData)vertex.Tag;
		}

		private NodeInfo Info(NTreeVertex vertex)
		{
			return (NodeInfo)m_Info[vertex];
		}

		private static float AlignFactor(TreeLayoutAlign align)
		{
			switch(align)
			{
				case TreeLayoutAlign.Near:
					return 0;
				case TreeLayoutAlign.Far:
					return 1;
				default:
					return 0.5f;
			}
		}

		/// <summary>
		/// Records the span and expand size and the level of each vertex, and the thickness of each level.
		/// </summary>
		private void Measure(NTreeVertex vertex, int level)
		{
			NRectangleF bounds = Data(vertex).Bounds;
			NodeInfo info = new NodeInfo();
			info.Level = level;
			info.SpanSize = m_bHorizontal ? bounds.Height : bounds.Width;
			info.ExpandSize = m_bHorizontal ? bounds.Width : bounds.Height;
			m_Info[vertex] = info;

			if(m_LevelSizes.Count <= level)
				m_LevelSizes.Add(0f);
			if(info.ExpandSize > (float)m_LevelSizes[level])
				m_LevelSizes[level] = info.ExpandSize;

			foreach(NTreeVertex child in vertex.Children)
				Measure(child, level + 1);
		}

		/// <summary>
		/// Places the subtree of the vertex in the span direction, in coordinates local to the subtree,
		/// and returns its contour: the extent it covers on each of its levels.
		/// </summary>
		private Contour PlaceSubtree(NTreeVertex vertex)
		{
			NodeInfo info = Info(vertex);
			NTreeVertex[] children = vertex.Children;
			Contour contour = new Contour();

			if(children.Length == 0)
			{
				info.Span = 0;
				contour.Add(0, info.SpanSize);
				return contour;
			}

			// place the children subtrees side by side
			Contour childrenContour = null;
			float spacing = m_Layout.m_fNodeSpacing;
			foreach(NTreeVertex child in children)
			{
				Contour childContour = PlaceSubtree(child);
				float offset = 0;
				if(childrenContour != null)
				{
					if(m_Layout.m_bCompressSpan)
					{
						offset = float.MinValue;
						int common = Math.Min(childrenContour.Count, childContour.Count);
						for(int i = 0; i < common; i++)
							offset = Math.Max(offset, childrenContour.Max(i) + spacing - childContour.Min(i));
					}
					else
					{
						offset = childrenContour.Max() + spacing - childContour.Min();
					}
				}

				Info(child).Offset = offset;
				childContour.Translate(offset);
				childrenContour = childrenContour == null ? childContour : childrenContour.Merge(childContour);
			}

			// the span of the children themselves
			float childrenNear = float.MaxValue;
			float childrenFar = float.MinValue;
			foreach(NTreeVertex child in children)
			{
				NodeInfo childInfo = Info(child);
				childrenNear = Math.Min(childrenNear, childInfo.Offset + childInfo.Span);
				childrenFar = Math.Max(childrenFar, childInfo.Offset + childInfo.Span + childInfo.SpanSize);
			}

			if(m_Layout.m_SpanResize == TreeLayoutSpanResize.EqualToChildrenSize)
				info.SpanSize = childrenFar - childrenNear;

			// align the parent to its children
			float anchor = childrenNear + AlignFactor(m_Layout.m_ChildrenParentAlignOrigin) * (childrenFar - childrenNear);
			info.Span = anchor - AlignFactor(m_Layout.m_ParentChildrenAlignOrigin) * info.SpanSize;

			contour.Add(info.Span, info.Span + info.SpanSize);
			contour.Append(childrenContour);
			return contour;
		}

		/// <summary>
		/// Writes the final bounds of the subtree of the vertex, whose local span origin is at origin.
		/// </summary>
		private void AssignBounds(NTreeVertex vertex, float origin, float[] levelPositions)
		{
			NodeInfo info = Info(vertex);
			float levelSize = (float)m_LevelSizes[info.Level];
			if(m_Layout.m_ExpandResize == TreeLayoutExpandResize.EqualToLevelSize)
				info.ExpandSize = levelSize;

			float span = origin + info.Span;
			float expand = levelPositions[info.Level] + AlignFactor(m_Layout.m_LevelAlignment) * (levelSize - info.ExpandSize);

			NRectangleF bounds;
			switch(m_Layout.m_Expand)
			{
				case TreeLayoutExpand.BottomToTop:
					bounds = new NRectangleF(span, -expand - info.ExpandSize, info.SpanSize, info.ExpandSize);
					break;
				case TreeLayoutExpand.LeftToRight:
					bounds = new NRectangleF(expand, span, info.ExpandSize, info.SpanSize);
					break;
				case TreeLayoutExpand.RightToLeft:
					bounds = new NRectangleF(-expand - info.ExpandSize, span, info.ExpandSize, info.SpanSize);
					break;
				default:
					bounds = new NRectangleF(span, expand, info.SpanSize, info.ExpandSize);
					break;
			}
			Data(vertex).Bounds = bounds;

			foreach(NTreeVertex child in vertex.Children)
				AssignBounds(child, origin + Info(child).Offset, levelPositions);
		}

		/// <summary>
		/// The layout values of one vertex.
		/// </summary>
		private class NodeInfo
		{
			internal int Level;
			internal float SpanSize;
			internal float ExpandSize;
			// position of the node in its subtree's span coordinates
			internal float Span;
			// position of the subtree in its parent subtree's span coordinates
			internal float Offset;
		}

		/// <summary>
		/// The extent a subtree covers in the span direction on each level, from its root level down.
		/// </summary>
		private class Contour
		{
			private readonly ArrayList m_Near = new ArrayList();
			private readonly ArrayList m_Far = new ArrayList();

			internal int Count
			{
				get{return m_Near.Count;}
			}

			internal float Min(int level)
			{
				return (float)m_Near[level];
			}

			internal float Max(int level)
			{
				return (float)m_Far[level];
			}

			internal float Min()
			{
				float min = float.MaxValue;
				foreach(float value in m_Near)
					min = Math.Min(min, value);
				return min;
			}

			internal float Max()
			{
				float max = float.MinValue;
				foreach(float value in m_Far)
					max = Math.Max(max, value);
				return max;
			}

			internal void Add(float near, float far)
			{
				m_Near.Add(near);
				m_Far.Add(far);
			}

			internal void Append(Contour other)
			{
				for(int i = 0; i < other.Count; i++)
					Add(other.Min(i), other.Max(i));
			}

			internal void Translate(float offset)
			{
				for(int i = 0; i < Count; i++)
				{
					m_Near[i] = (float)m_Near[i] + offset;
					m_Far[i] = (float)m_Far[i] + offset;
				}
			}

			internal Contour Merge(Contour other)
			{
				Contour result = new Contour();
				int count = Math.Max(Count, other.Count);
				for(int i = 0; i < count; i++)
				{
					if(i >= Count)
						result.Add(other.Min(i), other.Max(i));
					else if(i >= other.Count)
						result.Add(Min(i), Max(i));
					else
						result.Add(Math.Min(Min(i), other.Min(i)), Math.Max(Max(i), other.Max(i)));
				}
				return result;
			}
		}

		#endregion

		#region Fields

		internal NTree m_Tree;
		private NTreeLayout m_Layout;
		private bool m_bHorizontal;
		private Hashtable m_Info;
		private ArrayList m_LevelSizes;

		#endregion
	}

	#endregion
}

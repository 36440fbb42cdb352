// Stand-in for the diagram core's graph structures (namespace Nevron.Diagram.DataStructures): graphs
// built from 2D shapes (vertices) and the connectors glued between them (edges), and trees built from
// a root shape or from a graph.
using System;
using System.Collections;

using Nevron.Dom;

namespace Nevron.Diagram.DataStructures
{
	/// <summary>A vertex or an edge; Tag holds the data a layout attaches to it.</summary>
	public abstract class NGraphPart
	{
		internal readonly NShape m_Shape;

		protected NGraphPart(NShape shape)
		{
			m_Shape = shape;
		}

		public NShape Shape { get { return m_Shape; } }

		public object Tag { get; set; }
	}

	/// <summary>A vertex of a graph, standing for a 2D shape.</summary>
	public class NGraphVertex : NGraphPart
	{
		internal readonly NGraphVertexList m_Neighbours = new NGraphVertexList();
		internal readonly NGraphVertexList m_Successors = new NGraphVertexList();
		internal int m_InDegree;

		internal NGraphVertex(NShape shape) : base(shape)
		{
		}

		/// <summary>The vertices joined to this one by an edge, in either direction, each once.</summary>
		public NGraphVertexList NeighbourVertices { get { return m_Neighbours; } }

		/// <summary>The vertices that edges from this one lead to, each once.</summary>
		public NGraphVertexList SuccessorVertices { get { return m_Successors; } }
	}

	/// <summary>An edge of a graph, standing for a connector glued at both ends.</summary>
	public class NGraphEdge : NGraphPart
	{
		internal readonly NGraphVertex m_From;
		internal readonly NGraphVertex m_To;

		internal NGraphEdge(NConnector connector, NGraphVertex from, NGraphVertex to) : base(connector)
		{
			m_From = from;
			m_To = to;
		}

		public NGraphVertex FromVertex { get { return m_From; } }
		public NGraphVertex ToVertex { get { return m_To; } }
	}

	/// <summary>A list of vertices.</summary>
	public class NGraphVertexList : IEnumerable
	{
		private readonly ArrayList m_List = new ArrayList();

		public int Count { get { return m_List.Count; } }

		public NGraphVertex this[int index] { get { return (NGraphVertex)m_List[index]; } }

		internal void Add(NGraphVertex vertex)
		{
			m_List.Add(vertex);
		}

		public bool Contains(NGraphVertex vertex)
		{
			return m_List.Contains(vertex);
		}

		public IEnumerator GetEnumerator()
		{
			return m_List.GetEnumerator();
		}
	}

	/// <summary>A connected graph of shapes.</summary>
	public class NGraph
	{
		internal readonly NGraphVertexList m_Vertices = new NGraphVertexList();
		internal readonly ArrayList m_Edges = new ArrayList();
		internal readonly Hashtable m_Parts = new Hashtable();

		public NGraphVertexList Vertices { get { return m_Vertices; } }

		public ICollection Edges { get { return m_Edges; } }

		/// <summary>
		/// Builds one graph for each group of connected shapes that the 2D shapes of the list belong to;
		/// a graph also takes the connected shapes that are not in the list. Other nodes are ignored.
		/// </summary>
		public static NGraph[] FromShapes(NNodeList nodes)
		{
			ArrayList graphs = new ArrayList();
			Hashtable taken = new Hashtable();
			foreach(INNode node in nodes)
			{
				NShape shape = node as NShape;
				if(shape == null || shape.Is1D || taken.ContainsKey(shape))
					continue;

				NGraph graph = new NGraph();
				Queue queue = new Queue();
				queue.Enqueue(shape);
				taken[shape] = graph.AddVertex(shape);
				while(queue.Count > 0)
				{
					NShape current = (NShape)queue.Dequeue();
					foreach(NConnector connector in current.m_Connectors)
					{
						NShape other = connector.m_FromShape == current ? connector.m_ToShape : connector.m_FromShape;
						if(other == null || taken.ContainsKey(other))
							continue;
						taken[other] = graph.AddVertex(other);
						queue.Enqueue(other);
					}
				}
				graph.AddEdges();
				graphs.Add(graph);
			}
			return (NGraph[])graphs.ToArray(typeof(NGraph));
		}

		/// <summary>The vertex or edge that stands for the shape, or null.</summary>
		public NGraphPart GetPartFromShape(NShape shape)
		{
			return shape == null ? null : (NGraphPart)m_Parts[shape];
		}

		/// <summary>
		/// A spanning tree in topological order: the root is the first vertex that no edge leads to; the
		/// tree then goes breadth first along the edges, outgoing ones first. Null when every vertex has an
		/// incoming edge.
		/// </summary>
		public NTree CreateTopoligicalOrderTree()
		{
			foreach(NGraphVertex vertex in m_Vertices)
			{
				if(vertex.m_InDegree == 0)
					return NTree.Build(vertex.Shape, this, true);
			}
			return null;
		}

		private NGraphVertex AddVertex(NShape shape)
		{
			NGraphVertex vertex = new NGraphVertex(shape);
			m_Vertices.Add(vertex);
			m_Parts[shape] = vertex;
			return vertex;
		}

		private void AddEdges()
		{
			foreach(NGraphVertex vertex in m_Vertices)
			{
				foreach(NConnector connector in vertex.Shape.m_Connectors)
				{
					if(connector.m_FromShape != vertex.Shape || m_Parts.ContainsKey(connector))
						continue;

					NGraphVertex to = GetPartFromShape(connector.m_ToShape) as NGraphVertex;
					if(to == null)
						continue;

					NGraphEdge edge = new NGraphEdge(connector, vertex, to);
					m_Edges.Add(edge);
					m_Parts[connector] = edge;
					to.m_InDegree++;
					if(!vertex.m_Successors.Contains(to))
						vertex.m_Successors.Add(to);
					if(to != vertex && !vertex.m_Neighbours.Contains(to))
						vertex.m_Neighbours.Add(to);
					if(to != vertex && !to.m_Neighbours.Contains(vertex))
						to.m_Neighbours.Add(vertex);
				}
			}
		}
	}

	/// <summary>A vertex of a tree.</summary>
	public class NTreeVertex
	{
		internal readonly NShape m_Shape;
		internal readonly NTreeVertex m_Parent;
		internal readonly ArrayList m_Children = new ArrayList();

		internal NTreeVertex(NShape shape, NTreeVertex parent)
		{
			m_Shape = shape;
			m_Parent = parent;
		}

		public NShape Shape { get { return m_Shape; } }

		public NTreeVertex Parent { get { return m_Parent; } }

		/// <summary>The children, in the order their connectors were glued.</summary>
		public NTreeVertex[] Children { get { return (NTreeVertex[])m_Children.ToArray(typeof(NTreeVertex)); } }

		public object Tag { get; set; }
	}

	/// <summary>A tree of shapes.</summary>
	public class NTree
	{
		internal NTreeVertex m_Root;
		internal readonly ArrayList m_Vertices = new ArrayList();
		internal readonly Hashtable m_Shapes = new Hashtable();

		public NTreeVertex Root { get { return m_Root; } }

		/// <summary>The vertices, breadth first from the root.</summary>
		public NTreeVertex[] Vertices { get { return (NTreeVertex[])m_Vertices.ToArray(typeof(NTreeVertex)); } }

		public bool ContainsShape(NShape shape)
		{
			return shape != null && m_Shapes.ContainsKey(shape);
		}

		/// <summary>The tree that starts at the shape and follows the connectors that leave it; null for a 1D shape.</summary>
		public static NTree FromShape(NShape root)
		{
			if(root == null || root.Is1D)
				return null;
			return Build(root, null, false);
		}

		internal static NTree Build(NShape rootShape, NGraph graph, bool followIncoming)
		{
			NTree tree = new NTree();
			tree.m_Root = tree.Add(rootShape, null);
			Queue queue = new Queue();
			queue.Enqueue(tree.m_Root);
			while(queue.Count > 0)
			{
				NTreeVertex current = (NTreeVertex)queue.Dequeue();
				for(int pass = 0; pass < (followIncoming ? 2 : 1); pass++)
				{
					foreach(NConnector connector in current.m_Shape.m_Connectors)
					{
						NShape other = pass == 0
							? (connector.m_FromShape == current.m_Shape ? connector.m_ToShape : null)
							: (connector.m_ToShape == current.m_Shape ? connector.m_FromShape : null);
						if(other == null || other.Is1D || tree.m_Shapes.ContainsKey(other))
							continue;
						if(graph != null && graph.GetPartFromShape(other) == null)
							continue;

						NTreeVertex child = tree.Add(other, current);
						current.m_Children.Add(child);
						queue.Enqueue(child);
					}
				}
			}
			return tree;
		}

		private NTreeVertex Add(NShape shape, NTreeVertex parent)
		{
			NTreeVertex vertex = new NTreeVertex(shape, parent);
			m_Vertices.Add(vertex);
			m_Shapes[shape] = vertex;
			return vertex;
		}
	}
}

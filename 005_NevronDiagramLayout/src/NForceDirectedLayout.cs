using System;
using System.ComponentModel;
using System.Windows.Forms;
using System.Drawing.Design;


using Nevron.Diagram;
using Nevron.Dom;
using Nevron.GraphicsCore;
using Nevron.Filters;
using Nevron.Editors;
using Nevron.Diagram.Filters;

namespace Nevron.Diagram.Layout
{
/// <summary>
/// A class representing an item for the force directed layout
/// </summary>
public class NGraphLayoutItem : NLayoutItem
{
	#region Constructors
	/// <summary>
	/// Constructor
	/// </summary>
	public NGraphLayoutItem(Nevron.Diagram.DataStructures.NGraph graph)
	{	
		if(graph ==  null)
		{
			throw( new ArgumentNullException("graph") );
		}

		// store the value
		m_Graph = graph;

		// initialize the vertices
		Nevron.Diagram.DataStructures.NGraphVertexList vertices = graph.Vertices;
		// Every vertex gets fresh layout data in its Tag. All later methods cast the Tag to
		// NGraphVertexData and rely on this having been done.
		for(int i = vertices.Count - 1; i >= 0; i --)
		{
			vertices[i].Tag = new NGraphVertexData();
		}
	}
	#endregion

	#region Methods
	/// <summary>
	/// Sets the vertex positions to random
	/// </summary>
	/// <param name="randomArea"></param>
	public void RandomizePositions(float randomArea)
	{
		// A new time-seeded Random is created on each call, so two calls within the same tick can
		// produce the same positions.
		Random rnd = new Random();
	
		Nevron.Diagram.DataStructures.NGraphVertexList vertices = m_Graph.Vertices;
		int count = vertices.Count;
		for(int i = 0; i < count; i ++)
		{
			NGraphVertexData data = vertices[i].Tag as NGraphVertexData;
			if(!data.m_Locked)
			{
				// The value falls between randomArea/2 and 1.49 * randomArea. With the default
				// area of 10, this gives 5 to 14.9.
				float x = (rnd.Next(100) * randomArea) / 100 + randomArea/2;
				float y = (rnd.Next(100) * randomArea) / 100 + randomArea/2;
				// The vertex moves by a delta, not to an absolute point, so Translate can keep the
				// children data in sync.
				float dx = x - data.m_Location.X;
				float dy = y - data.m_Location.Y;

				// translate the data and keep the children data in sync

				data.Translate(dx, dy);
			}
		}
	}
	#endregion

	#region Properties
	/// <summary>
	/// Gets the content bounds of this item 
	/// </summary>
	public override NRectangleF ContentBounds
	{
		get
		{
			Nevron.Diagram.DataStructures.NGraphVertexList vertices = m_Graph.Vertices;
			int count = vertices.Count;
			NRectangleF union = NRectangleF.Empty;
			for(int u = 0; u < count; u ++)
			{
				NGraphVertexData data = vertices[u].Tag as NGraphVertexData;

				// initialize
				if( u == 0 )
				{
					union = data.Bounds;
				}				
				else
				{
					union = NRectangleF.Union(union, data.Bounds);
				}
			}

			return union;
		}
	}
	/// <summary>
	/// Gets the associated graph
	/// </summary>
	public Nevron.Diagram.DataStructures.NGraph Graph
	{
		get
		{
			return m_Graph;
		}
	}
	#endregion

	#region Internal Methods
	/// <summary>
	/// Updates the internal vertex information from the DOM
	/// </summary>
	public override void UpdateFromDOM()
	{
		Nevron.Diagram.DataStructures.NGraphVertexList vertices = m_Graph.Vertices;
		int count = vertices.Count;
		for(int i = 0; i < count; i ++)
		{
			NGraphVertexData data = vertices[i].Tag as NGraphVertexData;
			NShape shape = vertices[i].Shape;

			// Location follows the pin point and Bounds follows the shape bounds. UpdateDOM writes
			// back only the Bounds, so data.Translate has to move both together.
			data.Location = shape.PinPoint;
			data.Bounds = shape.Bounds;
		}
	}
	
	/// <summary>
	/// Updates the DOM using the internal vertex information
	/// </summary>
	public override void UpdateDOM()
	{
		Nevron.Diagram.DataStructures.NGraphVertexList vertices = m_Graph.Vertices;
		int count = vertices.Count;
		for(int i = 0; i < count; i ++)
		{
			NGraphVertexData data = vertices[i].Tag as NGraphVertexData;
			NShape shape = vertices[i].Shape;

			shape.Bounds = data.Bounds;
		}
	}
	/// <summary>
	/// Translates this item by a certain distance in each coordinate
	/// </summary>
	/// <param name="dx">the value that must be added to each x coordinate</param>
	/// <param name="dy">the value that must be added to each y coordinate</param>
	public override void Translate(float dx, float dy)
	{
		// translate the vertices
		Nevron.Diagram.DataStructures.NGraphVertexList vertices = m_Graph.Vertices;
		int count = vertices.Count;
		for(int i = 0; i < count; i ++)
		{
			NGraphVertexData data = vertices[i].Tag as NGraphVertexData;

			// translate the data and keep the children data in sync
			data.Translate(dx, dy);
		}
	}
	/// <summary>
	/// Start animation of this item
	/// </summary>
	public override void StartAnimation()
	{
		Nevron.Diagram.DataStructures.NGraphVertexList vertices = m_Graph.Vertices;
		int count = vertices.Count;
		for(int i = 0; i < count; i ++)
		{
			NShape shape = vertices[i].Shape;
			NGraphVertexData data = vertices[i].Tag as NGraphVertexData;

			// The current pin point is captured as the start of the animation. Animate then runs
			// from this point toward the computed Location.
			data.StartLocation = shape.PinPoint;
		}
	}
	/// <summary>
	/// Animates this item
	/// </summary>
	/// <param name="percent">should be between 0 and 1 </param>
	public override void Animate(float percent)
	{	
		Nevron.Diagram.DataStructures.NGraphVertexList vertices = m_Graph.Vertices;
		int count = vertices.Count;
		for(int i = 0; i < count; i ++)
		{
			Nevron.Diagram.DataStructures.NGraphVertex vertex = vertices[i];
			NGraphVertexData data = vertex.Tag as NGraphVertexData;
			NPointF start = data.StartLocation;
			NPointF final = data.Location;
			// Straight linear interpolation: 0 gives the start point and 1 gives the final point.
			// For example, starting at 0 and ending at 100 with percent 0.25 gives 25.
			NPointF curr = new NPointF(start.X + (final.X - start.X) * percent,
								  start.Y + (final.Y - start.Y) * percent);
			// The shape is repositioned in root coordinates, matching the pin points captured from
			// the DOM.
			vertex.Shape.Reposition(CoordinateSystem.Root, curr);
		}
	}
	#endregion

	#region Force directed layout
	/// <summary>
	/// Layouts the graph using a spring algorithm
	/// </summary>
	/// <param name="layout"></param>
	public virtual void Layout(NForceDirectedLayout layout)
	{	
		// Each iteration first computes all forces from the current locations and only then moves
		// the vertices, so every vertex in one pass sees the same snapshot.
		NPointF stopForce = layout.m_StopForce;
		for(int i = 0; i < layout.m_MaxIterations; i ++)
		{
			CalculateElectricalForces(layout);
			NPointF maxForce = GetMaxForce();
			
			// The stop test runs before the move, so a graph already in balance is left untouched.
			// Without a stop, the loop ends after MaxIterations passes.
			if(maxForce.X < stopForce.X && maxForce.Y < stopForce.Y)
				break;

			ApplyResultingForces(layout);
		}
	}
	/// <summary>
	/// Calculates the forces for all nodes in one iteration
	/// </summary>
	/// <param name="layout"></param>
	private void CalculateElectricalForces(NForceDirectedLayout layout)
	{
		Nevron.Diagram.DataStructures.NGraphVertexList vertices = m_Graph.Vertices;
		int count = vertices.Count;
		for(int i = 0; i < count; i ++)
		{		
			CalculateVertexElectricalForce(layout, vertices[i]);
		}
	}
	/// <summary>
	/// Gets the largest force value
	/// </summary>
	/// <returns></returns>
	private NPointF GetMaxForce()
	{
		// reset
		NPointF max = NPointF.Empty;
		NPointF force = NPointF.Empty;
			
		Nevron.Diagram.DataStructures.NGraphVertexList vertices = m_Graph.Vertices;
		int count = vertices.Count;
		for(int i = 0; i < count; i ++)
		{
			force = (vertices[i].Tag as NGraphVertexData).CurrentForce;
			if(Math.Abs(force.X) > max.X)
				max.X = Math.Abs(force.X);
			if(Math.Abs(force.Y) > max.Y)
				max.Y = Math.Abs(force.Y);
		}

		return max;
	}
	/// <summary>
	/// Applies the calculated forces to the layout
	/// </summary>
	/// <param name="layout"></param>
	private void ApplyResultingForces(NForceDirectedLayout layout)
	{
		// calculate the new locations
		Nevron.Diagram.DataStructures.NGraphVertexList vertices = m_Graph.Vertices;		
		int count = vertices.Count;
		for(int i = 0; i < count; i ++)
		{
			ApplyVertexResultingForces(layout, vertices[i]);
		}
	}
	/// <summary>
	/// Calculates the spring and electric repulsive forces that apply to this vertex
	/// </summary>
	/// <param name="layout"></param>
	/// <param name="vertex"></param>
	private void CalculateVertexElectricalForce(NForceDirectedLayout layout, Nevron.Diagram.DataStructures.NGraphVertex vertex)
	{
		NGraphVertexData vertexData = vertex.Tag as NGraphVertexData;

		if(vertexData.m_Locked)
		{
			// Locked vertices get no force, so they never move and never hold back the stop test,
			// yet the others still feel their springs and repulsion.
			vertexData.m_CurrentForce = new NPointF(0, 0);
			return;
		}
		NPointF sforce = CalculateVertexSpringForce(layout, vertex);
		NPointF eforce = CalculateVertexElectricalRepulsiveForce(layout, vertex);
			
		vertexData.m_CurrentForce = new NPointF(sforce.X + eforce.X, 
			                                 sforce.Y + eforce.Y);
	}
	/// <summary>
	/// Moves the vertex using the calculated forces
	/// </summary>
	/// <param name="layout"></param>
	/// <param name="vertex"></param>
	private void ApplyVertexResultingForces(NForceDirectedLayout layout, Nevron.Diagram.DataStructures.NGraphVertex vertex)
	{	
		NGraphVertexData vertexData = vertex.Tag as NGraphVertexData;
		if(vertexData.m_Locked)
			return;
			
		// The summed force is scaled into a step length. With the default factor of 0.05, a force
		// of 200 moves the vertex 10 units, and the step is then capped by MaxForce.
		float dx = vertexData.m_CurrentForce.X * layout.m_ForceMagnitudeFactor;
		float dy = vertexData.m_CurrentForce.Y * layout.m_ForceMagnitudeFactor;
		if(Math.Abs(dx) > layout.m_MaxForce.X)
			dx = Math.Sign(dx) * layout.m_MaxForce.X;
		if(Math.Abs(dy) > layout.m_MaxForce.Y)
			dy = Math.Sign(dy) * layout.m_MaxForce.Y;
		
		// translate the data and keep the children data in sync
		vertexData.Translate(dx, dy);

		// set the current force to zero
		vertexData.m_CurrentForce = NPointF.Empty;
	}
	/// <summary>
	/// Calculates the spring forces relative to the neighbour vertices
	/// </summary>
	/// <param name="layout"></param>
	/// <param name="vertex"></param>
	/// <returns></returns>
	private NPointF CalculateVertexSpringForce(NForceDirectedLayout layout, Nevron.Diagram.DataStructures.NGraphVertex vertex)
	{		
		NGraphVertexData vertexData = vertex.Tag as NGraphVertexData;
		
		float distance, dx, dy;
		NPointF force = new NPointF(0.0f, 0.0f);
		NPointF vertexLocation = vertexData.m_Location;
		NPointF currentOtherVertexLocation = new NPointF();
		float k = layout.m_SpringLength;
		float stiffness = layout.m_SpringStiffness;
		Nevron.Diagram.DataStructures.NGraphVertexList neighbours = vertex.NeighbourVertices;
			
		int count = neighbours.Count;
		for(int i = 0; i < count; i ++)
		{
			currentOtherVertexLocation = (neighbours[i].Tag as NGraphVertexData).Location;
			dx = currentOtherVertexLocation.X - vertexLocation.X;
			dy = currentOtherVertexLocation.Y - vertexLocation.Y;			

			// Coincident neighbours would make the distance zero and the direction undefined, so
			// both deltas are pushed to MinDelta; the spring then acts along the diagonal.
			if(dx == 0 && dy == 0)
			{
				dx = layout.m_MinDelta;
				dy = layout.m_MinDelta;
			}

			distance = (float)Math.Sqrt(dx * dx + dy * dy);
			if(layout.m_LogarithmicSprings)
			{
				// Log of distance over spring length is zero at rest length, negative when closer
				// and positive when farther. A distance of zero is avoided by the MinDelta step
				// above.
				float mag = stiffness * (float)Math.Log(distance/k);
				force.X += mag * (dx / distance);
				force.Y += mag * (dy / distance);
			}
			else
			{
				// Linear spring: zero at rest length, pulling toward the neighbour when farther
				// and pushing away when nearer. With the defaults, a neighbour 150 away gives 1 *
				// (150 - 100) = 50 along the unit direction.
				float mag = stiffness * (distance - k);
				force.X += mag * (dx / distance);
				force.Y += mag * (dy / distance);
			}
		}
			
		return force;
	}
	/// <summary>
	/// Calculates the electric repulsive forces relative to the other vertices
	/// </summary>
	/// <param name="layout"></param>
	/// <param name="vertex"></param>
	/// <returns></returns>
	private NPointF CalculateVertexElectricalRepulsiveForce(NForceDirectedLayout layout, Nevron.Diagram.DataStructures.NGraphVertex vertex)
	{
		NGraphVertexData vertexData = vertex.Tag as NGraphVertexData;
		
		float distance, dx, dy;
			
		NPointF force = new NPointF(0.0f, 0.0f);
		NPointF vertexLocation = vertexData.m_Location;

		NPointF currentOtherVertexLocation = new NPointF();
		Nevron.Diagram.DataStructures.NGraphVertexList vertices = m_Graph.Vertices;
		int count = vertices.Count;
		for(int i = 0; i < count; i ++)
		{
			Nevron.Diagram.DataStructures.NGraphVertex otherVertex = vertices[i];
			// A vertex is skipped against itself, so it never adds a self-repulsion.
			if(otherVertex == vertex)
			{
				continue;
			}

			currentOtherVertexLocation = (otherVertex.Tag as NGraphVertexData).Location;
			
			dx = vertexLocation.X - currentOtherVertexLocation.X;
			dy = vertexLocation.Y - currentOtherVertexLocation.Y;
			
			// Each axis is lifted to MinDelta on its own, so two vertices sharing an x or y
			// coordinate still repel along that axis and the division by distance cubed never sees
			// zero.
			if(Math.Abs(dx) < layout.m_MinDelta)
				dx = layout.m_MinDelta;
			if(Math.Abs(dy) < layout.m_MinDelta)
				dy = layout.m_MinDelta;
			
			distance = (float)Math.Sqrt(dx * dx + dy * dy);
			
			// Dividing the raw delta by distance cubed gives a unit direction times repulsion over
			// distance squared. With the default repulsion of 50000 at distance 100, the magnitude
			// is 50000 / 10000 = 5.
			float distance3 = distance * distance * distance;
			force.X += layout.m_ElectricalRepulsion * dx/distance3;
			force.Y += layout.m_ElectricalRepulsion * dy/distance3;
		}
			
		return force;
	}
	#endregion

	#region Data members
	internal Nevron.Diagram.DataStructures.NGraph m_Graph;
	#endregion
}
/// <summary>
/// Represents force directed layout
/// </summary>
public class NForceDirectedLayout : NLayout
{	
	#region Constructors
	/// <summary>
	/// Constructor
	/// </summary>
	public NForceDirectedLayout()
	{
		// set the default label
		m_sName = "Force directed layout";
		// Both constructors set the same defaults. Change them together.
		m_SpringLength = 100;
		m_SpringStiffness = 1;
		m_ElectricalRepulsion = 50000;
		m_ForceMagnitudeFactor = 0.05f;
		m_MinDelta = 0.01f;
		m_LogarithmicSprings = false;
		m_RandomizePositions = false;
		m_RandomizationArea = 10;
		m_PreserveNodesPositions = false;
		m_MaxIterations = 500;
		// Iteration stops once both force components are below 0.5.
		m_StopForce = new NPointF(0.5f, 0.5f);
		// Each step is capped at 50 units per axis.
		m_MaxForce = new NPointF(50, 50);
	}
	/// <summary>
	/// Constructor
	/// </summary>
	public NForceDirectedLayout(NDocument document) : base(document)
	{
		// set the default label
		m_sName = "Force directed layout";
		m_SpringLength = 100;
		m_SpringStiffness = 1;
		m_ElectricalRepulsion = 50000;
		m_ForceMagnitudeFactor = 0.05f;
		m_MinDelta = 0.01f;
		m_LogarithmicSprings = false;
		m_RandomizePositions = false;
		m_RandomizationArea = 10;
		m_PreserveNodesPositions = false;
		m_MaxIterations = 500;
		m_StopForce = new NPointF(0.5f, 0.5f);
		m_MaxForce = new NPointF(50, 50);
	}
	#endregion

	#region Methods
	/// <summary>
	/// Converts the measurement units of all length properties
	/// </summary>
	/// <param name="converter"></param>
	/// <param name="from"></param>
	/// <param name="to"></param>
	public override void ConvertMeasurementUnit(NMeasurementUnitConverter converter, NMeasurementUnit from, NMeasurementUnit to)
	{
		base.ConvertMeasurementUnit(converter, from, to);
		// Lengths and forces are converted along X alike, so they stay in the same unit as the
		// shape coordinates.
		m_SpringLength = converter.ConvertX(from, to, m_SpringLength);
		m_ElectricalRepulsion = converter.ConvertX(from, to, m_ElectricalRepulsion);
		m_MinDelta = converter.ConvertX(from, to, m_MinDelta);
		m_StopForce = converter.ConvertPoint(from, to, m_StopForce);
		m_MaxForce = converter.ConvertPoint(from, to, m_MaxForce);
		m_RandomizationArea = converter.ConvertX(from, to, m_RandomizationArea);
	}
	/// <summary>
	/// Layouts the DOM nodes using a predefined algorithm
	/// </summary>
	/// <param name="nodes"></param>
	public override bool Layout(NNodeList nodes)
	{
		// No transaction is opened when the nodes cannot be laid out.
		if(!CanLayout(nodes))
		{
			return false;
		}

		Cursor oldCurrent = Cursor.Current;
		Cursor.Current = Cursors.WaitCursor;

		// All changes go into one transaction, so the entire layout is undone as a single step, or
		// rolled back on failure.
		StartTransaction(NDLR.TransactionForceDirectedLayout);
		try
		{
			CreateItems(nodes);
			// Perform the layout
			for(int i = 0; i < m_Items.Count; i ++)
			{
				(m_Items[i] as NGraphLayoutItem).Layout(this);
			}

			// With preserved positions the clusters are not rearranged, since moving them as a
			// whole would also move the locked shapes.
			if(!m_PreserveNodesPositions)
			{
				// Arrange graph clusters
				NGraphClusterArranger.Layout(m_Items);			
			}
			
			// use the calculated information
			UpdateDOM();
		}
		catch(Exception exc)
		{
			// On failure the transaction is rolled back and the cursor restored before returning
			// false, so the diagram stays unchanged.
			MessageBox.Show("Force directed layout failed. Exception was: " + exc.Message);
			Rollback();
			Cursor.Current = oldCurrent;
			return false;
		}
		// Commit happens only on success. The cursor is restored on both paths.
		Commit();
		Cursor.Current = oldCurrent;

		return true;
	}
	/// <summary>
	/// Gets the filter for gathering the graph vertices
	/// </summary>
	/// <returns></returns>
	public override NFilter GetLayoutFilter()
	{
		// The base filter is narrowed so only graph vertices are collected.
		NAndFilter andFilter = base.GetLayoutFilter() as NAndFilter;
		andFilter.Add(NFilters.GraphVertex);

		return andFilter;
	}
	/// <summary>
	/// Constructs the layout items
	/// </summary>
	/// <param name="nodes"></param>
	protected override void CreateItems(NNodeList nodes)
	{
		// Create the graph items
		m_Items = new NLayoutItemCollection();
		nodes = nodes.Filter(this.GetLayoutFilter());

		// Each connected group of shapes becomes its own graph and layout item, and each is laid
		// out independently.
		Nevron.Diagram.DataStructures.NGraph[] graphs = Nevron.Diagram.DataStructures.NGraph.FromShapes(nodes);
		for(int i = 0; i < graphs.Length; i ++)
		{
			m_Items.Add(new NGraphLayoutItem(graphs[i]));
		}

		// Lock the ones that are to be preserved
		if(m_PreserveNodesPositions)
		{
			// for each shape determine the vertex it belongs to and lock it
			for(int u = 0; u < nodes.Count; u ++)
			{
				Nevron.Diagram.DataStructures.NGraphVertex vertex = null;
				// The first graph that owns the shape supplies its vertex.
				for(int i = 0; i < m_Items.Count; i ++)
				{
					NGraphLayoutItem graphItem = m_Items[i] as NGraphLayoutItem;
					vertex = graphItem.Graph.GetPartFromShape(nodes[u] as NShape) as Nevron.Diagram.DataStructures.NGraphVertex;
					if(vertex != null)
					{
						break;
					}
				}

				(vertex.Tag as NGraphVertexData).Locked = true;
			}
		}
		
		// Perform the initial layout
		m_Items.UpdateFromDOM();
		
		// Randomize the positions if specified so
		if(m_RandomizePositions)
		{
			for(int i = 0; i < m_Items.Count; i ++)
			{
				NGraphLayoutItem graphItem = m_Items[i] as NGraphLayoutItem;
				graphItem.RandomizePositions(m_RandomizationArea);
			}
		}
	}
	#endregion

	#region Properties
	/// <summary>
	/// Gets/sets the spring length
	/// </summary>
	[Description("Gets/sets the spring length")]
	[Category("Force model")]
	public float SpringLength
	{
		get
		{
			return m_SpringLength;
		}
		set
		{
			m_SpringLength = value;
		}
	}
	/// <summary>
	/// Gets/sets the spring stiffness
	/// </summary>
	[Description("Gets/sets the spring stiffness")]
	[Category("Force model")]
	[DefaultValue(1)]
	public float SpringStiffness
	{
		get
		{
			return m_SpringStiffness;
		}
		set
		{
			m_SpringStiffness = value;
		}
	}
	/// <summary>
	/// Gets/sets the electrical repulsion
	/// </summary>
	[Description("Gets/sets the electrical repulsion")]
	[Category("Force model")]
	public float ElectricalRepulsion
	{
		get
		{
			return m_ElectricalRepulsion;
		}
		set
		{
			m_ElectricalRepulsion = value;
		}
	}
	/// <summary>
	/// Gets/sets the force magnitude factor
	/// </summary>
	[Description("Gets/sets the force magnitude factor")]
	[Category("Force model")]
	[DefaultValue(0.05f)]
	public float ForceMagnitudeFactor
	{
		get
		{
			return m_ForceMagnitudeFactor;
		}
		set
		{
			m_ForceMagnitudeFactor = value;
		}
	}
	/// <summary>
	/// Specifies whether the spring force is logarithmic
	/// </summary>
	[Description("Specifies whether the spring force is logarithmic")]
	[Category("Force model")]
	[DefaultValue(false)]
	public bool LogarithmicSprings
	{
		get
		{
			return m_LogarithmicSprings;
		}
		set
		{
			m_LogarithmicSprings = value;
		}
	}
	/// <summary>
	/// Gets/sets the max force
	/// </summary>
	[Description("Gets/sets the max force")]
	[Category("Force model")]
	[Editor(typeof(NPointFEditorForm), typeof(UITypeEditor))]
	public NPointF MaxForce
	{
		get
		{
			return m_MaxForce;
		}
		set
		{
			m_MaxForce = value;
		}
	}
	/// <summary>
	/// Specifies whether the vertex positions must be randomized before the force directed layout is applied
	/// </summary>
	[Description("Specifies whether the vertex positions must be randomized before the force directed layout is applied")]
	[Category("Position")]
	[DefaultValue(false)]
	public bool RandomizePositions
	{
		get
		{
			return m_RandomizePositions;
		}
		set
		{
			m_RandomizePositions = value;
		}
	}
	/// <summary>
	/// Specifies whether the nodes passed to the layout must remain on their current positions
	/// </summary>
	[Description("Specifies whether the nodes passed to the layout must remain on their current positions")]
	[Category("Position")]
	[DefaultValue(false)]
	public bool PreserveNodesPositions
	{
		get
		{
			return m_PreserveNodesPositions;
		}
		set
		{
			m_PreserveNodesPositions = value;
		}
	}
	/// <summary>
	/// Gets/sets the minimal allowed distance between vertices
	/// </summary>
	[Description("Gets/sets the minimal allowed distance between vertices")]
	[Category("Position")]
	public float MinDelta
	{
		get
		{
			return m_MinDelta;
		}
		set
		{
			// Zero or negative values are rejected, because MinDelta is what keeps the distance
			// divisions away from zero.
			if(value <= 0)
			{
				throw new ArgumentException("The min delta cannot be negative or 0");
			}

			m_MinDelta = value;
		}
	}
	/// <summary>
	/// Gets/sets the maximum iterations in which the layout must try to reach equilibrium
	/// </summary>
	[Description("Gets/sets the maximum iterations in which the layout must try to reach equilibrium")]
	[Category("Stop")]
	[DefaultValue(500)]
	public int MaxIterations
	{
		get
		{
			return m_MaxIterations;
		}
		set
		{
			m_MaxIterations = value;
		}
	}
	/// <summary>
	/// Gets/sets the stop force 
	/// </summary>
	[Description("Gets/sets the stop force ")]
	[Category("Stop")]
	[Editor(typeof(NPointFEditorForm), typeof(UITypeEditor))]
	public NPointF StopForce
	{
		get
		{
			return m_StopForce;
		}
		set
		{
			m_StopForce = value;
		}
	}	
	#endregion

	#region Data members
	// Force model
	internal float m_SpringLength;
	internal float m_SpringStiffness;
	internal float m_ElectricalRepulsion;
	internal float m_ForceMagnitudeFactor;
	internal float m_MinDelta;
	internal bool  m_LogarithmicSprings;
	internal NPointF m_MaxForce;
	// Stop conditions
	internal NPointF m_StopForce;
	internal int m_MaxIterations;
	// Randomization
	internal bool m_RandomizePositions;
	internal float m_RandomizationArea;
	internal bool m_PreserveNodesPositions;
	#endregion
}
}

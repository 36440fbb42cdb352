using System;
using System.ComponentModel;
using System.Windows.Forms;

using Nevron;
using Nevron.Dom;
using Nevron.Windows;
using Nevron.Interop;
using Nevron.GraphicsCore;
using Nevron.Diagram;
using Nevron.Diagram.DataStructures;
using Nevron.Presentation;
using Nevron.Diagram.Filters;
using Nevron.Filters;

namespace Nevron.Diagram.Layout
{
	#region NTreeLayout

	/// <summary>
	/// Specifies a tree layout.
	/// </summary>
    public class NTreeLayout : NLayout
	{
		#region Constructors

		/// <summary>
		/// Default constructor
		/// </summary>
		public NTreeLayout() : base()
		{
			// Both constructors set the same defaults and then load the normal compressed scheme,
			// which fixes alignment, resize and span compression.
			m_sName = "Tree layout";	
			
			m_Target						= TreeLayoutTarget.EntireTree;
			m_LevelAlignment				= TreeLayoutAlign.Center;			
			m_fLevelSpacing					= 30;
			m_fNodeSpacing					= 20;			
			this.LoadScheme(TreeLayoutScheme.NormalCompressed);
		}
		/// <summary>
		/// Constructor with parent document.
		/// </summary>
		/// <param name="document">Parent document.</param>
		public NTreeLayout(NDocument document) : base(document)
		{
			m_sName = "Tree layout";
			
			m_Target						= TreeLayoutTarget.EntireTree;
			m_LevelAlignment				= TreeLayoutAlign.Center;			
			m_fLevelSpacing					= 30;
			m_fNodeSpacing					= 20;
			this.LoadScheme(TreeLayoutScheme.NormalCompressed);
		}
		#endregion
		
		#region INMeasurements Implementation

		/// <summary>
		/// Converts this objects measurments to the new measurment unit.
		/// </summary>
		/// <param name="converter">Measurement unit converter.</param>
		/// <param name="from">From measurement unit.</param>
		/// <param name="to">To measurment unit.</param>
		public override void ConvertMeasurementUnit(NMeasurementUnitConverter converter, NMeasurementUnit from, NMeasurementUnit to)
		{
			base.ConvertMeasurementUnit (converter, from, to);
			
			// Level spacing is converted along X and node spacing along Y whatever the expand
			// direction, so both follow the converter's axis scales.
			m_fLevelSpacing = converter.ConvertX(from, to, m_fLevelSpacing);
			m_fNodeSpacing = converter.ConvertY(from, to, m_fNodeSpacing);
		}
		
		#endregion 

		#region Layout Operations

		/// <summary>
		/// Performs a layout onto the specified nodes.
		/// </summary>
		/// <param name="nodes">A list containing nodes onto which the layout must be performed.</param>
		public override bool Layout(NNodeList nodes)
		{
			// A layout that cannot run returns false before the cursor changes or a transaction
			// starts, so nothing needs undoing.
			if(!this.CanLayout(nodes))
				return false;

			// The wait cursor is restored on both the success and the failure paths, because the
			// code uses no finally block.
			Cursor prevCursor = Cursor.Current;
			Cursor.Current = Cursors.WaitCursor;

			// Start a transaction that supports undo/redo operations
			this.StartTransaction(NDLR.TransactionTreeLayout);

			try
			{	
				// Create NTreeItems that are sent to the treeLayouter
				this.CreateItems(nodes);

                // Root positions must be saved after the items are built but before any tree is
                // laid out, since laying out moves the roots.
                if (m_bPreserveRootsPosition)
                    this.SaveOldPositions();

				// Call the layout on each tree
				for (int i = 0; i < m_Items.Count; i++)
				{
                    NTreeLayoutItem item = m_Items[i] as NTreeLayoutItem;
                    item.Layout(this);
				}

                // When root positions are kept, each tree is moved back to its saved root centre
                // and the layouter that places the trees relative to each other is skipped.
                if (m_bPreserveRootsPosition)
                    this.OffsetByOldPositions();
                else
                    m_ItemLayout.Layout(m_Items);
                
                // Layout results are written back to the document only inside the transaction, so
                // a failure can be rolled back completely.
                this.UpdateDOM();
			}
			catch(Exception ex)
			{
				// Any failure is shown to the user and the transaction is rolled back, and the
				// method reports false rather than rethrowing.
				MessageBox.Show("Tree layout failed. Exception was: " + ex.Message);
				this.Rollback();

				Cursor.Current = prevCursor;
				return false;
			}

			// The commit happens only after a successful run, so the whole tree layout becomes one
			// undoable step.
			this.Commit();

			Cursor.Current = prevCursor;
			
			return true;
		}
		/// <summary>
		/// Gets the filter which this layout uses to filter shapes.
		/// </summary>
		public override NFilter GetLayoutFilter()
		{
			// Get filter
			NAndFilter filter = base.GetLayoutFilter() as NAndFilter;

			// add vertex filter
			filter.Add(NFilters.GraphVertex);
			return filter;
		}

		#endregion

		#region Public Properties

		/// <summary>
		/// Defines the target of the tree layout.
		/// </summary>
		[Category("General")]
		[Description("Defines the target of the tree layout")]
		[DefaultValue(TreeLayoutTarget.EntireTree)]
		public TreeLayoutTarget Target
		{
			get 
			{
				return m_Target; 
			}
			set 
			{
				m_Target = value;
			}
		}
		/// <summary>
		/// Specifies the expand direction of the tree layout.
		/// </summary>
		[Category("General")]
		[Description("Specifies the expand direction of the tree layout")]
		[DefaultValue(TreeLayoutExpand.TopToBottom)]
		public TreeLayoutExpand Expand
		{
			get 
			{
				return m_Expand; 
			}
			set 
			{
				m_Expand = value;
			}
		}
		/// <summary>
		/// Indicates whether the tree layout must compress the tree in the span direction.
		/// </summary>
		[Category("General")]
		[Description("Indicates whether the tree layout must compress the tree in the span direction")]
		[DefaultValue(true)]
		public bool CompressSpan
		{
			get 
			{
				return m_bCompressSpan;
			}
			set 
			{
				m_bCompressSpan = value;
			}
		}
        /// <summary>
        /// Specifies whether the tree layout must preserve the positions of the root vertices.
        /// </summary>
        [Category("Position")]
        [Description("Specifies whether the tree layout must preserve the positions of the root vertices")]
        [DefaultValue(false)]
        public bool PreserveRootsPosition
        {
            get
            {
                return m_bPreserveRootsPosition;
            }
            set
            {
                m_bPreserveRootsPosition = value;
            }
        }
        /// <summary>
		/// Specifies the resize applied by the tree layout in the expand direction.
		/// </summary>
		[Category("Resize")]
		[Description("Specifies the resize applied by the tree layout in the expand direction")]
		[DefaultValue(TreeLayoutExpandResize.DoNotResize)]
		public TreeLayoutExpandResize ExpandResize
		{
			get 
			{
				return m_ExpandResize; 
			}
			set 
			{
				m_ExpandResize = value;
			}
		}
		/// <summary>
		/// Specifies the resize applied by the tree layout in the span direction.
		/// </summary>
		[Category("Resize")]
		[DefaultValue(TreeLayoutSpanResize.DoNotResize)]
		[Description("Specifies the resize applied by the tree layout in the span direction")]
		public TreeLayoutSpanResize SpanResize
		{
			get 
			{
				return m_SpanResize; 
			}
			set 
			{
				m_SpanResize = value;
			}
		}
		/// <summary>
		/// Specifies the origin relative to the parent span size to which children nodes must align.
		/// </summary>
		[Category("Alignment")]
		[DefaultValue(TreeLayoutAlign.Center)]
		[Description("Specifies the origin relative to the parent span size to which children nodes must align")]
		public TreeLayoutAlign ParentAlignOrigin
		{
			get
			{
				return m_ParentChildrenAlignOrigin;
			}
			set
			{
				m_ParentChildrenAlignOrigin = value;
			}
		}
		/// <summary>
		/// Specifies the origin relative to the children span size to which parent nodes must align.
		/// </summary>
		[Category("Alignment")]
		[DefaultValue(TreeLayoutAlign.Center)]
		[Description("Specifies the origin relative to the children span size to which parent nodes must align")]
		public TreeLayoutAlign ChildrenAlignOrigin
		{
			get
			{
				return m_ChildrenParentAlignOrigin;
			}
			set
			{
				m_ChildrenParentAlignOrigin = value;
			}
		}		
		/// <summary>
		/// Specifies the origin relative to the level expand direction to which nodes in one level must be aligned.
		/// </summary>
		[Category("Alignment")]
		[DefaultValue(TreeLayoutAlign.Center)]
		[Description("Specifies the origin relative to the level expand direction to which nodes in one level must be aligned")]
		public TreeLayoutAlign LevelAlignment
		{
			get
			{
				return m_LevelAlignment;
			}
			set
			{
				m_LevelAlignment = value;
			}
		}
		/// <summary>
		/// Gets/sets the spacing between the nodes in the span direction.
		/// </summary>
		[Category("Spacing")]
		[Description("Gets/sets the spacing between the nodes in the span direction")]
		public float SpanSpacing
		{
			get 
			{
				return m_fNodeSpacing; 
			}
			set 
			{
				m_fNodeSpacing = value;
			}
		}
		/// <summary>
		/// Gets/sets the spacing between the nodes (levels) in the expand direction.
		/// </summary>
		[Category("Spacing")]
		[Description("Gets/sets the spacing between the nodes (levels) in the expand direction")]
		public float ExpandSpacing
		{
			get 
			{
				return m_fLevelSpacing; 
			}
			set 
			{
				m_fLevelSpacing = value;
			}
		}
		#endregion

		#region Public Methods

		/// <summary>
		/// Loads the associated with the specified scheme settings.
		/// </summary>
		/// <param name="scheme">Scheme.</param>
		public virtual void LoadScheme(TreeLayoutScheme scheme)
		{
			// The default branch leaves all settings unchanged for schemes it does not know.
			switch(scheme)
			{
				default:
					break;
				case TreeLayoutScheme.Normal:
					m_ParentChildrenAlignOrigin	= TreeLayoutAlign.Center;
					m_ChildrenParentAlignOrigin = TreeLayoutAlign.Center;
					m_SpanResize				= TreeLayoutSpanResize.DoNotResize;
					m_ExpandResize				= TreeLayoutExpandResize.DoNotResize;
					m_bCompressSpan				= false;
					break;
				case TreeLayoutScheme.NormalCompressed:
					m_ParentChildrenAlignOrigin	= TreeLayoutAlign.Center;
					m_ChildrenParentAlignOrigin = TreeLayoutAlign.Center;
					m_SpanResize				= TreeLayoutSpanResize.DoNotResize;
					m_ExpandResize				= TreeLayoutExpandResize.DoNotResize;
					m_bCompressSpan				= true;
					break;
				// Containment does not set span compression, so it keeps whatever value was loaded
				// before.
				case TreeLayoutScheme.Containment:
					m_ParentChildrenAlignOrigin	= TreeLayoutAlign.Center;
					m_ChildrenParentAlignOrigin = TreeLayoutAlign.Center;
					m_SpanResize				= TreeLayoutSpanResize.EqualToChildrenSize;
					m_ExpandResize				= TreeLayoutExpandResize.DoNotResize;
					break;
				case TreeLayoutScheme.Explorer:
					m_ParentChildrenAlignOrigin	= TreeLayoutAlign.Far;
					m_ChildrenParentAlignOrigin = TreeLayoutAlign.Near;
					m_SpanResize				= TreeLayoutSpanResize.DoNotResize;
					m_ExpandResize				= TreeLayoutExpandResize.DoNotResize;
					m_bCompressSpan				= false;
					break;
			}
		}

		#endregion

		#region Non-Public Methods

		/// <summary>
		/// Creates the NTreeLayoutItems from the specified nodes.
		/// </summary>
		/// <param name="nodes">A list containing nodes onto which the layout is beeing performed.</param>
		protected override void CreateItems(NNodeList nodes)
		{
			// Create new items
			m_Items = new NLayoutItemCollection();

			// Convert nodes to shapes and filter out shapes that are not vertices
			nodes = nodes.Filter(this.GetLayoutFilter());

			// Any other target value creates no items, so the layout then does nothing to the
			// shapes.
			switch(m_Target)
			{
				case TreeLayoutTarget.SubTree:
				{
					// Create trees that start from roots
					foreach(NShape root in nodes)
					{
						// A root that is already inside a built tree is skipped, so later shapes
						// still get a tree of their own.
						bool bContinue = false;
						foreach(NTreeLayoutItem item in m_Items)
							if(item.Tree.ContainsShape(root))
							{
								bContinue = true;
								break;
							}

						if(bContinue)
							continue;

						// Try to create a tree that starts at the given root
						NTree tree = NTree.FromShape(root);
						if(tree != null)			
							m_Items.Add(new NTreeLayoutItem(tree));
					}
				}
					break;

				case TreeLayoutTarget.EntireTree:
				{
					// Try to create trees from the given nodes
					NGraph[] graphs = NGraph.FromShapes(nodes);
					// Each graph is turned into a topological order tree; a graph that gives no
					// tree is left out of the layout.
					foreach(NGraph graph in graphs)
					{
						// Create a topological order tree from the graph
						NTree tree = graph.CreateTopoligicalOrderTree();
						if(tree != null)
						{
							// Create a new item from the tree
							m_Items.Add(new NTreeLayoutItem(tree));
						}
					}
				}
					break;
			}

			// Items read their current geometry from the document so that saved root positions and
			// layout start from what is on screen.
			m_Items.UpdateFromDOM();
		}

        /// <summary>
        /// Save the positions of the roots
        /// </summary>
        internal void SaveOldPositions()
        {
            // The saved positions line up with the items by index, so the item list must not be
            // rebuilt between saving and offsetting.
            int iCount = m_Items.Count;
            m_OldPositions = new NPointF[iCount];
            
            for (int i = 0; i < iCount; i++)
            {
                NTreeLayoutItem item = m_Items[i] as NTreeLayoutItem;
                NTreeVertexData data = item.Tree.Root.Tag as NTreeVertexData;
                m_OldPositions[i] = data.Bounds.Center;
            }            
        }
        /// <summary>
        /// Offsets the trees so that their roots return to the saved positions
        /// </summary>
        internal void OffsetByOldPositions()
        {
            int iCount = m_Items.Count;            

            for (int i = 0; i < iCount; i++)
            {
                NTreeLayoutItem item = m_Items[i] as NTreeLayoutItem;
                NTreeVertexData data = item.Tree.Root.Tag as NTreeVertexData;

                NPointF oldPos = m_OldPositions[i];
                NPointF newPos = data.Bounds.Center;

                // For example a root saved at (100, 50) and now at (40, 80) moves its whole tree
                // by (60, -30).
                item.Translate(oldPos.X - newPos.X, oldPos.Y - newPos.Y);                
            }            
        }

		#endregion

		#region Fields

		internal TreeLayoutTarget		m_Target;
		internal TreeLayoutExpand		m_Expand;
		internal bool					m_bCompressSpan;
		internal TreeLayoutExpandResize	m_ExpandResize;
		internal TreeLayoutSpanResize	m_SpanResize;
        internal bool                   m_bPreserveRootsPosition;
		internal TreeLayoutAlign		m_ParentChildrenAlignOrigin;
		internal TreeLayoutAlign		m_ChildrenParentAlignOrigin;
		internal TreeLayoutAlign		m_LevelAlignment;		
		internal float					m_fLevelSpacing;
		internal float					m_fNodeSpacing;
		/// <summary>
		/// Saved positions are only needed during one layout run and are not serialized.
		/// </summary>
		[NonSerialized]
		private NPointF[]				m_OldPositions;
		#endregion		
	}

	#endregion

	#region NTableLayout

	/// <summary>
	/// Specifies a table layout.
	/// </summary>
    public class NTableLayout : NLayout
	{
		#region Constructors

		/// <summary>
		/// Default constructor.
		/// </summary>
		public NTableLayout() : base()
		{
			m_sName = "Table layout";
			// By default only 2D shapes are arranged, which the filter below enforces.
			m_bApplyToShapes2DOnly		= true;
		}
		/// <summary>
		/// Constructor with parent document.
		/// </summary>
		/// <param name="document">Parent document.</param>
		public NTableLayout(NDocument document) : base(document)
		{
			m_sName = "Table layout";
			m_bApplyToShapes2DOnly		= true;
		}

		#endregion

		#region Layout Operations

		/// <summary>
		/// Performs a layout onto the specified nodes.
		/// </summary>
		/// <param name="nodes">A list containing nodes onto which the layout must be performed.</param>
		public override bool Layout(NNodeList nodes)
		{			
			if(!this.CanLayout(nodes))
				return false;

			Cursor prevCursor = Cursor.Current;
			Cursor.Current = Cursors.WaitCursor;

			// Start a transaction that supports undo/redo operations
			this.StartTransaction(NDLR.TransactionTableLayout);

			try
			{
				// Create NTableItems from the given nodes (and filter invalid items out)
				this.CreateItems(nodes);

				// The centre is measured before the layout and restored afterwards, for example an
				// old centre of (200, 100) and a new one of (50, 40) moves every item by (150,
				// 60).
				NPointF prevCenter = NPointF.Empty;
				if(m_bPreserveNodesCenter)
					prevCenter = m_Items.ContentBounds.Center;

				// Perform a layout
				m_ItemLayout.Layout(m_Items);

				if(m_bPreserveNodesCenter)
				{
					NPointF newCenter = m_Items.ContentBounds.Center;
					m_Items.Translate(prevCenter.X - newCenter.X, prevCenter.Y - newCenter.Y);
				}
                // Changes reach the document only inside the transaction, so a failure can roll
                // them back.
                this.UpdateDOM();
			}
			catch(Exception ex)
			{
				// On failure the transaction is rolled back, the cursor is restored and false is
				// returned instead of rethrowing.
				MessageBox.Show("Table layout failed. Exception was: " + ex.Message);
				this.Rollback();

				Cursor.Current = prevCursor;
				return false;
			}

			this.Commit();

			Cursor.Current = prevCursor;
			
			return true ;
		}
		/// <summary>
		/// Gets the filter which this layout uses to filter items.
		/// </summary>
		public override NFilter GetLayoutFilter()
		{
			// Get filter
			NAndFilter filter = base.GetLayoutFilter() as NAndFilter;

			// Add 2D shape filter if necessary
			if(m_bApplyToShapes2DOnly)
				filter.Add(NFilters.Shape2D);

			return filter;
		}
		#endregion

		#region Public Properties

		/// <summary>
		/// Specifies whether the table layout must be applied only to 2D shapes.
		/// </summary>
		[Category("Filter")]
		[DefaultValue(true)]
		[Description("Specifies whether the table layout must be applied only to 2D shapes")]
		public bool ApplyToShapes2DOnly
		{
			get 
			{ 
				return m_bApplyToShapes2DOnly; 
			}
			set 
			{
				m_bApplyToShapes2DOnly = value;
			}
		}
		/// <summary>
		/// Specifies whether the table layout must preserve the center of the arranged nodes.
		/// </summary>
		[Category("Position")]
		[DefaultValue(false)]
		[Description("Specifies whether the table layout must preserve the center of the arranged nodes")]
		public bool PreserveNodesCenter
		{
			get
			{
				return m_bPreserveNodesCenter;
			}
			set
			{
				m_bPreserveNodesCenter = value;
			}
		}
		
		#endregion

		#region Fields
		
		internal bool		m_bApplyToShapes2DOnly;
		internal bool		m_bPreserveNodesCenter;
		#endregion
	}

	#endregion
}

/*
 * Toolbar and menu commands that act on a drawing view, plus the collection that holds them. Each
 * command reaches the view and document through m_Commander, which it gets when the collection
 * wires it in through UpdateReferences. Enabled and Checked read the view's current state, and
 * Execute changes it. Every command shown here treats a missing commander, view or document as
 * disabled, unchecked and a no-op. The collection accepts only NDiagramCommand objects, answers or
 * forwards reference queries, and caches an id lookup that is dropped on each insert, remove or
 * set.
 */
using System;
using System.Collections;

using Nevron.Diagram;
using Nevron.Diagram.WinForm;

namespace Nevron.Diagram.WinForm.Components
{
	#region ViewCommands

	/// <summary>
	/// Check button that shows or hides both view rulers together.
	/// </summary>
	public class NToggleRulersCommand : NDiagramCheckButtonCommand

	{
		#region Constructors
		public NToggleRulersCommand() : base(2, 18, "Rulers", "Rulers")
		{
		}
		#endregion

		#region Overrides
		/// <summary>
		/// Enabled only when the command has a commander and that commander has a view; the other
		/// view commands below repeat this test.
		/// </summary>
		public override bool Enabled
		{	
			get
			{
				if(m_Commander == null || m_Commander.m_View == null)
					return false;

				return true;
			}
		}

		public override bool Checked	
		{
			get
			{
				if(m_Commander == null)
					return false;

				NDrawingView view = m_Commander.m_View;

				if(view == null)
					return false;

				// Checked only when both rulers are visible, so a single hidden ruler reads as
				// unchecked.
				return view.HorizontalRuler.Visible && view.VerticalRuler.Visible;
			}
		}

		public override void Execute()
		{
			if(m_Commander == null)
				return;

			NDrawingView view = m_Commander.m_View;

			if(view == null)
				return;

			// Both rulers are set from one flag, so a mixed state is resolved toward showing them.
			// For example, with only the horizontal ruler visible, showRulers is false and both
			// rulers become visible.
			bool showRulers = view.HorizontalRuler.Visible && view.VerticalRuler.Visible;

			view.HorizontalRuler.Visible = !showRulers;
			view.VerticalRuler.Visible = !showRulers;

			view.Refresh();
		}
		#endregion
	};
	#endregion

	#region ToolCommands
	/// <summary>
	/// Check button for the polygon creation tool. Checked calls IsToolEnabled with the same tool
	/// name that Execute passes to SingleEnableTool, so the button state comes from the tool
	/// collection rather than from a stored flag.
	/// </summary>
	public class NEnableCreatePolygonToolCommand : NDiagramCheckButtonCommand
	{
		#region Constructors
		public NEnableCreatePolygonToolCommand() : base(5, 73, "Polygon tool", "Polygon tool")
		{
		}
		#endregion

		#region Overrides
		public override bool Enabled
		{	
			get
			{
				if(m_Commander == null || m_Commander.m_View == null)
					return false;

				return true;
			}
		}

		public override bool Checked	
		{
			get
			{
				if(m_Commander == null)
					return false;

				NDrawingView view = m_Commander.m_View;

				if(view == null)
					return false;

				return view.Controller.Tools.IsToolEnabled(NDWFR.ToolCreatePolygon);
			}
		}

		public override void Execute()
		{
			if(m_Commander == null)
				return;

			NDrawingView view = m_Commander.m_View;
			if(view == null)
				return;

			view.Controller.Tools.SingleEnableTool(NDWFR.ToolCreatePolygon);
		}
		#endregion
	};

	/// <summary>
	/// Sets the connector type of the create-connector tool to Step3FirstVertical and then turns
	/// that tool on.
	/// </summary>
	public class NSetNewConnectorToStep3FirstVerticalCommand : NDiagramCheckButtonCommand
	{
		#region Constructors
		public NSetNewConnectorToStep3FirstVerticalCommand() : base(5, 89, "Top to Bottom", "Top to Bottom")
		{
		}
		#endregion

		#region Overrides
		public override bool Enabled
		{	
			get
			{
				if(m_Commander == null || m_Commander.m_View == null)
					return false;

				return true;
			}
		}

		public override bool Checked	
		{
			get
			{
				if(m_Commander == null)
					return false;

				NDrawingView view = m_Commander.m_View;

				if(view == null)
					return false;

				// The tool is looked up by name and cast. If no tool has that name, or it is of
				// another type, the button reads as unchecked.
				NCreateConnectorTool tool = view.Controller.Tools.GetToolByName(NDWFR.ToolCreateConnector) as NCreateConnectorTool;
				if(tool == null)
					return false;

				// Only the connector type is compared. The button therefore stays checked while
				// another tool is active, as long as the connector tool keeps this type.
				return tool.ConnectorType == ConnectorType.Step3FirstVertical;
			}
		}

		public override void Execute()
		{
			if(m_Commander == null)
				return;

			NDrawingView view = m_Commander.m_View;
			if(view == null)
				return;

			NCreateConnectorTool tool = view.Controller.Tools.GetToolByName(NDWFR.ToolCreateConnector) as NCreateConnectorTool;
			if(tool == null)
				return;

			// The type is set before SingleEnableTool is called, so the tool already has it when
			// it is turned on.
			tool.ConnectorType = ConnectorType.Step3FirstVertical;
			
			view.Controller.Tools.SingleEnableTool(NDWFR.ToolCreateConnector);
		}
		#endregion
	};

	/// <summary>
	/// Same steps as the vertical variant above, with Step3FirstHorizontal as the connector type.
	/// </summary>
	public class NSetNewConnectorToStep3FirstHorizontalCommand : NDiagramCheckButtonCommand
	{
		#region Constructors
		public NSetNewConnectorToStep3FirstHorizontalCommand() : base(5, 90, "Side to Side", "Side to Side")
		{
		}
		#endregion

		#region Overrides
		public override bool Enabled
		{	
			get
			{
				if(m_Commander == null || m_Commander.m_View == null)
					return false;

				return true;
			}
		}

		public override bool Checked	
		{
			get
			{
				if(m_Commander == null)
					return false;

				NDrawingView view = m_Commander.m_View;

				if(view == null)
					return false;

				NCreateConnectorTool tool = view.Controller.Tools.GetToolByName(NDWFR.ToolCreateConnector) as NCreateConnectorTool;
				if(tool == null)
					return false;

				return tool.ConnectorType == ConnectorType.Step3FirstHorizontal;
			}
		}

		public override void Execute()
		{
			if(m_Commander == null)
				return;

			NDrawingView view = m_Commander.m_View;
			if(view == null)
				return;

			NCreateConnectorTool tool = view.Controller.Tools.GetToolByName(NDWFR.ToolCreateConnector) as NCreateConnectorTool;
			if(tool == null)
				return;

			tool.ConnectorType = ConnectorType.Step3FirstHorizontal;
			
			view.Controller.Tools.SingleEnableTool(NDWFR.ToolCreateConnector);
		}
		#endregion
	};

	/// <summary>
	/// Same steps as the connector commands above, with Step2FirstVertical as the connector type.
	/// </summary>
	public class NSetNewConnectorToStep2FirstVerticalCommand : NDiagramCheckButtonCommand
	{
		#region Constructors
		public NSetNewConnectorToStep2FirstVerticalCommand() : base(5, 87, "Top/Bottom to Side", "Top/Bottom to Side")
		{
		}
		#endregion

		#region Overrides
		public override bool Enabled
		{	
			get
			{
				if(m_Commander == null || m_Commander.m_View == null)
					return false;

				return true;
			}
		}

		public override bool Checked	
		{
			get
			{
				if(m_Commander == null)
					return false;

				NDrawingView view = m_Commander.m_View;

				if(view == null)
					return false;

				NCreateConnectorTool tool = view.Controller.Tools.GetToolByName(NDWFR.ToolCreateConnector) as NCreateConnectorTool;
				if(tool == null)
					return false;

				return tool.ConnectorType == ConnectorType.Step2FirstVertical;
			}
		}

		public override void Execute()
		{
			if(m_Commander == null)
				return;

			NDrawingView view = m_Commander.m_View;
			if(view == null)
				return;

			NCreateConnectorTool tool = view.Controller.Tools.GetToolByName(NDWFR.ToolCreateConnector) as NCreateConnectorTool;
			if(tool == null)
				return;

			tool.ConnectorType = ConnectorType.Step2FirstVertical;
			
			view.Controller.Tools.SingleEnableTool(NDWFR.ToolCreateConnector);
		}
		#endregion
	};
	#endregion

	#region DiagramCommandCollection
	/// <summary>
	/// Typed list of NDiagramCommand built on CollectionBase. It passes itself to each command as
	/// the INReferenceProvider, so a command's lookups reach ProvideReference here before going to
	/// the outer provider.
	/// </summary>
	public class NDiagramCommandCollection : CollectionBase, INReferenceHolder, INReferenceProvider
	{
		#region Constructors
		public NDiagramCommandCollection()
		{
			// A null table means GetCommandFromId must build it again from the current items.
			m_CommandsById = null;
		}
		#endregion

		#region ReferenceHolder Members
		/// <summary>
		/// Calls UpdateReferences on all children in the collection.
		/// </summary>
		public virtual void UpdateReferences(INReferenceProvider provider)
		{	
			// The provider is kept so that ProvideReference can forward to it. The commander is
			// resolved from it by type, and a null provider clears both fields.
			m_Provider = provider;

			if(m_Provider != null)
				m_Commander = m_Provider.ProvideReference(typeof(NDiagramCommander)) as NDiagramCommander;
			else
				m_Commander = null;

			// Update each child
			int count = Count;
			for(int i = 0; i < count; i++)
			{
				// Each child is rewired with this collection as its provider, not with the outer
				// one, so every query from a command passes through ProvideReference below.
				INReferenceHolder child = this[i];
				if(child != null)
					child.UpdateReferences(this);
			}
		}

		/// <summary>
		/// Called to create all references to non serialized objects.
		/// </summary>
		public virtual void CreateNonSerializedObjects()
		{
			// Update each child
			int count = Count;
			for(int i = 0; i < count; i++)
			{
				INReferenceHolder child = this[i];
				if(child != null)
					child.CreateNonSerializedObjects();
			}
		}
		#endregion

		#region INReferenceProvider Members
		/// <summary>
		/// Gets the parent reference provider.
		/// </summary>
		public virtual INReferenceProvider GetReferenceProvider()
		{
			return m_Provider;
		}

		/// <summary>
		/// Provides a reference by type.
		/// </summary>
		/// <param name="parentType">Type of the parent that can provide the required reference.
		/// If the parent cannot provide a reference of the specified type the query is forwarded to the parent module.</param>
		public virtual object ProvideReference(Type parentType)
		{
			// Returns this collection when the requested type matches it, for example
			// INReferenceProvider or CollectionBase. Otherwise the request goes up to the stored
			// provider, and with no provider the result is null.
			if(parentType.IsInstanceOfType(this))
				return this;

			if(m_Provider != null)
				return m_Provider.ProvideReference(parentType);

			return null;
		}
		#endregion

		#region Public Properties
		/// <summary>
		/// Gets/sets the DiagramCommand at the specified position.
		/// </summary>
		public NDiagramCommand this[int index]
		{
			get
			{
				return (NDiagramCommand)(this.List[index]);
			}
			set
			{
				(this.List[index]) = value;
				// The new item is wired to this collection after it has been stored.
				value.UpdateReferences(this as INReferenceProvider);
			}
		}

		#endregion

		#region Public Methods
		/// <summary>
		/// Adds a DiagramCommand to the end of the collection.
		/// </summary>
		/// <returns>The position into which the new element was inserted.</returns>
		public int Add(NDiagramCommand command)
		{
		    // List.Add runs OnValidate and OnInsert first. A null or wrongly typed item therefore
		    // throws before UpdateReferences is reached, and the id cache is cleared.
		    int result = this.List.Add(command);
			command.UpdateReferences(this as INReferenceProvider);
			return result;
		}

        /// <summary>
        /// Determines the index of a specific item in the collection.
        /// </summary>
        /// <param name="command">The object to locate in the collection.</param>
        /// <returns>The index of value if found in the collection; otherwise, -1.</returns>
        public int IndexOf(NDiagramCommand command)
        {
            return this.List.IndexOf(command);
        }
        
        /// <summary>
        /// Inserts a DiagramCommand at the specified position.
        /// </summary>
        /// <param name="index">The zero-based index at which value should be inserted.</param>
        /// <param name="command">The object to insert.</param>
        public void Insert(int index, NDiagramCommand command)
        {
            this.List.Insert(index, command);
			command.UpdateReferences(this as INReferenceProvider);
        }
        
        /// <summary>
        /// Removes the first occurrence of a specific DiagramCommand in the collection.
        /// </summary>
        /// <param name="command">The object to remove from the collection.</param>
        public void Remove(NDiagramCommand command)
        {
            // CollectionBase throws ArgumentException when the command is not in the list, so the
            // detaching step below is reached only for a member.
            this.List.Remove(command);
			// Remove its reference to us
			command.UpdateReferences(null);
        }
        
        /// <summary>
        /// Determines whether the collection contains a specific DiagramCommand.
        /// </summary>
        /// <param name="command">The object to locate in the collection.</param>
        /// <returns>true if value is found in the CommandItemCOllection; otherwise, false.</returns>
        public bool Contains(NDiagramCommand command)
        {
			return this.List.Contains(command);
        }
		#endregion

		#region Protected Methods

		/// <summary>
		/// CollectionBase calls this before the item is stored. Clearing the cache here means
		/// GetCommandFromId never uses a table built before the change.
		/// </summary>
		protected override void OnInsert(int index, Object obj)
		{
			// Validate the object
			if(!(typeof(NDiagramCommand).IsInstanceOfType(obj)))
				throw new ArgumentException("obj must be of type NDiagramCommand.", "obj");

			m_CommandsById = null;
		}
		protected override void OnRemove(int index, Object obj)
		{
			// Validate the object
			if(!(typeof(NDiagramCommand).IsInstanceOfType(obj)))
				throw new ArgumentException("obj must be of type NDiagramCommand.", "obj");

			m_CommandsById = null;
		}
		protected override void OnSet(int index, Object oldobj, Object newobj)
		{
			// Validate the object
			if (!(typeof(NDiagramCommand).IsInstanceOfType(newobj)))
				throw new ArgumentException("newobj must be of type NDiagramCommand.", "newobj");

			m_CommandsById = null;
		}
		/// <summary>
		/// CollectionBase calls this before every insert, remove and set, so a null or non-command
		/// object throws ArgumentException and leaves the list unchanged.
		/// </summary>
		protected override void OnValidate(Object obj)
		{	
			// Validate the object
			if(!(typeof(NDiagramCommand).IsInstanceOfType(obj)))
				throw new ArgumentException("obj must be of type NDiagramCommand.", "obj");
		}
		#endregion

		#region Public Methods

		/// <summary>
		/// Finds a DiagramCommand by ID.
		/// </summary>
		/// <param name="id">The ID of the DiagramCommand to find.</param>
		/// <returns>The DiagramCommand that is found, or null if no such NDiagramCommand exists.</returns>
		public NDiagramCommand GetCommandFromId(int id)
		{
			// Build the lookup table on first use
			if(m_CommandsById == null)
			{
				// Built once and reused until an insert, remove or set clears it. An unknown id
				// finds no key, the Hashtable indexer returns null, and so does this method.
				m_CommandsById = new Hashtable();

				// Add each command with an ID to the hashtable
				int count = Count;
				for(int i = 0; i < count; i++)
				{
					NDiagramCommand command = this[i];
					// Keys are command Ids. A repeated Id makes Hashtable.Add throw
					// ArgumentException.
					m_CommandsById.Add(command.Id, command);
				}
			}
			
			// Find the command with the specified ID
			return m_CommandsById[ id ] as NDiagramCommand;
		}
		#endregion

		#region Public Fields
		/// <summary>
		/// Not serialized; UpdateReferences is what fills these two fields.
		/// </summary>
		[NonSerialized]
		internal INReferenceProvider m_Provider;
		[NonSerialized]
		internal NDiagramCommander m_Commander;
		#endregion

		#region Private Fields
		/// <summary>
		/// Not serialized either; GetCommandFromId rebuilds it on demand.
		/// </summary>
		[NonSerialized]
		internal Hashtable m_CommandsById;
		#endregion
	};
	#endregion


	#region NSubmenuOrderCommand
	/// <summary>
	/// Command that represents the Order submenus.
	/// </summary>
	public class NSubmenuOrderCommand : NDiagramMenuCommand
	{
		#region Constructors
		public NSubmenuOrderCommand() 
			: base(11, 142, "Order", "Order")
		{
			// Fills the inherited m_Items array with four integer values.
			m_Items = new int[] 
			{ 
				121, 
				122, 
				123, 
				124
			};
		}
		#endregion
	};
	#endregion

	#region NAlignToGridCommand
	/// <summary>
	/// Command that represents the align to grid command.
	/// </summary>
	public class NAlignToGridCommand : NBatchButtonCommand
	{
		#region Constructors
		public NAlignToGridCommand() 
			: base(6, 93, "Align to grid", "Align to grid")
		{
		}
		#endregion

		#region Overrides
		/// <summary>
		/// Aligns the current selection to the grid as one batch, using the grid origin and the
		/// cell size in use. The transaction result is then handed to ProcessTransactionResult on
		/// the same view.
		/// </summary>
		public override void Execute()
		{
			if(m_Commander == null)
				return;

			NDrawingDocument document = m_Commander.Document;

			NDrawingView view = m_Commander.m_View;

			if(document == null || view == null)
				return;

			NTransactionResult result = view.Selection.BatchLayout.AlignToGrid(view.Grid.Origin, view.Grid.GetUsedCellSize(), false);
			view.ProcessTransactionResult(result);
		}
		
		/// <summary>
		/// Passes the same origin, cell size and false flag as Execute. The command is therefore
		/// enabled exactly when CanAlignToGrid accepts the alignment that Execute would run.
		/// </summary>
		protected override bool IsEnabled()
        {
			NDrawingView view = m_Commander.m_View;
			return view.Selection.BatchLayout.CanAlignToGrid(view.Grid.Origin, view.Grid.GetUsedCellSize(), false);
        }
		#endregion
	};
	#endregion

	#region NDocumentLayersCommand
	/// <summary>
	/// Command that represents the document layers command, which is used to edit the document layers.
	/// </summary>
	public class NDocumentLayersCommand : NDiagramButtonCommand
	{
		#region Constructors
		public NDocumentLayersCommand() 
			: base(8, 138, "Layers...", "Layers")
		{
		}
		#endregion

		#region Overrides
		/// <summary>
		/// Needs only a document, not a view, because the layers editor works on the document.
		/// </summary>
		public override bool Enabled
		{	
			get
			{
				if(m_Commander == null || m_Commander.Document == null)
					return false;

				return true;
			}
		}

		public override void Execute()
		{
			if(m_Commander == null)
				return;

			NDrawingDocument document = m_Commander.Document;
			if(document == null)
				return;

			// Opens the element container type editor on the document's Layers collection.
			Nevron.Diagram.Editors.NDiagramElementContainerTypeEditor.Edit(document.Layers);
		}
		#endregion
	};
	#endregion

	#region NZoomPercentCommand
	/// <summary>
	/// Command used to set the zoom of the view.
	/// </summary>
	public class NZoomPercentCommand : NDiagramComboCommand
	{
		#region Constructors

		public NZoomPercentCommand() : base(2, 46, "Zoom Percent", "Zoom Percent")
		{
			// Each entry here has a matching case in Execute. Any other text typed into the combo
			// falls through to the default branch.
			m_ComboItems = new string[] { "400%", "200%", "150%", "100%", "75%", 
											"50%", "Fit", "Stretch", "Width", "Height" };
		}
		#endregion
		
		#region Overrides

		public override bool Enabled
		{	
			get
			{
				if(m_Commander == null)
					return false;

				if(m_Commander.m_View == null)
					return false;

				// Disabled while the view layout is Fit or Stretch, so the zoom box cannot be used
				// in those layouts.
				if(m_Commander.m_View.ViewLayout == ViewLayout.Fit || 
					m_Commander.m_View.ViewLayout == ViewLayout.Stretch)
					return false;

				return true;
			}
		}

		public override void Execute(string text)
		{
			if(m_Commander == null)
				return;

			NDrawingView view = m_Commander.m_View;
			if(view == null)
				return;

			float val;

			// Preset percents map straight to scale factors, for example "75%" to 0.75. The four
			// word entries call the view's fit and stretch methods instead of a fixed zoom.
			switch(text)
			{
				case "400%":
					view.Zoom(4.0f);
					break;
				case "200%":
					view.Zoom(2.0f);
					break;
				case "150%":
					view.Zoom(1.5f);
					break;
				case "100%":
					view.Zoom(1.0f);
					break;
				case "75%":
					view.Zoom(0.75f);
					break;
				case "50%":
					view.Zoom(0.5f);
					break;
				case "Fit":
					view.Fit();
					break;
				case "Stretch":
					view.Stretch();
					break;
				case "Width":
					view.StretchToWidth();
					break;
				case "Height":
					view.StretchToHeight();
					break;
				default:
					// Free text such as "125" is read as a percent: 125 becomes a zoom of 1.25.
					// The text is parsed with the current culture, and a "%" suffix, as
					// GetEditText shows it, is dropped first.
					val = 1.0f;
					try
					{
						// If float.Parse throws on text such as "abc", the message goes to the
						// trace and no zoom is applied. The Refresh call below still runs.
						val = float.Parse(text.Replace("%", "").Trim());
						view.Zoom(val / 100.0f);
					}
					catch(Exception ex)
					{
						System.Diagnostics.Trace.WriteLine("Failed to zoom. Exception was: " + ex.Message);
					}
					break;
			}
			
			view.Refresh();
		}

		public override string GetEditText()
		{
			if(m_Commander == null)
				return "";

			NDrawingView view = m_Commander.m_View;
			
			if(view == null)
				return "";
		
			// The "%" format multiplies by 100 and keeps up to two decimals. A ScaleX of 1.25
			// reads "125%" and 0.3333 reads "33.33%", text that the default branch of Execute can
			// parse back.
			return view.ScaleX.ToString("0.##%");
		}
		#endregion
	};
	#endregion
	
	#region NTogglePortsCommand
	/// <summary>
	/// Check button bound to the view's GlobalVisibility.ShowPorts flag. Checked reads the flag,
	/// and Execute inverts it and repaints.
	/// </summary>
	public class NTogglePortsCommand : NDiagramCheckButtonCommand
	{
		#region Constructors
		public NTogglePortsCommand() : base(2, 20, "Ports", "Ports")
		{
		}
		#endregion

		#region Overrides
		public override bool Enabled
		{	
			get
			{
				if(m_Commander == null || m_Commander.m_View == null)
					return false;

				return true;
			}
		}

		public override bool Checked	
		{
			get
			{
				if(m_Commander == null)
					return false;

				NDrawingView view = m_Commander.m_View;

				if(view == null)
					return false;

				return view.GlobalVisibility.ShowPorts;
			}
		}

		public override void Execute()
		{
			if(m_Commander == null)
				return;

			NDrawingView view = m_Commander.m_View;

			if(view == null)
				return;

			view.GlobalVisibility.ShowPorts = !view.GlobalVisibility.ShowPorts;

			view.Refresh();
		}
		#endregion
	};
	#endregion

	#region Grid styles commands

	/// <summary>
	/// Sets the grid style to InterlacedVertically. The button reads as checked only while that
	/// style is current, and clicking it again leaves the style unchanged rather than toggling it
	/// back.
	/// </summary>
	public class NSetGridStyleToInterlacedVerticallyCommand : NDiagramCheckButtonCommand
	{
		#region Constructors
		public NSetGridStyleToInterlacedVerticallyCommand() 
			: base(2, 37, "Interlaced vertically", "Interlaced vertically")
		{
		}
		#endregion

		#region Overrides
		public override bool Enabled
		{	
			get
			{
				if(m_Commander == null || m_Commander.m_View == null)
					return false;

				return true;
			}
		}

		public override bool Checked	
		{
			get
			{
				if(m_Commander == null)
					return false;

				NDrawingView view = m_Commander.m_View;

				if(view == null)
					return false;

				return view.Grid.GridStyle == GridStyle.InterlacedVertically;
			}
		}

		public override void Execute()
		{
			if(m_Commander == null)
				return;

			NDrawingView view = m_Commander.m_View;

			if(view == null)
				return;

			view.Grid.GridStyle = GridStyle.InterlacedVertically;
			view.SmartRefresh();
		}
		#endregion
	};
	#endregion

	#region NEnableCreateBezierCurveToolCommand
	/// <summary>
	/// Same steps as the polygon tool command, for the Bezier curve creation tool.
	/// </summary>
	public class NEnableCreateBezierCurveToolCommand : NDiagramCheckButtonCommand
	{
		#region Constructors
		public NEnableCreateBezierCurveToolCommand() : base(5, 76, "Bezier curve tool", "Bezier curve tool")
		{
		}
		#endregion

		#region Overrides
		public override bool Enabled
		{	
			get
			{
				if(m_Commander == null || m_Commander.m_View == null)
					return false;

				return true;
			}
		}

		public override bool Checked	
		{
			get
			{
				if(m_Commander == null)
					return false;

				NDrawingView view = m_Commander.m_View;

				if(view == null)
					return false;

				return view.Controller.Tools.IsToolEnabled(NDWFR.ToolCreateBezierCurve);
			}
		}

		public override void Execute()
		{
			if(m_Commander == null)
				return;

			NDrawingView view = m_Commander.m_View;
			if(view == null)
				return;

			view.Controller.Tools.SingleEnableTool(NDWFR.ToolCreateBezierCurve);
		}
		#endregion
	};
	#endregion

}

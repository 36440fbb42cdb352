namespace Nevron.Diagram.WinForm.Components
{
	#region NSubmenuSizeCommand
	/// <summary>
	/// The NSubmenuSizeCommand is a NDiagramMenuCommand associated with a menu 
	/// that holds commands that represent actions that change the size 
	/// of the selected shapes.
	/// </summary>
	public class NSubmenuSizeCommand : NDiagramMenuCommand
	{
		/// <summary>
		/// The first argument is a range ID passed to the base class; this submenu uses the same
		/// value as the composition submenu.
		/// </summary>
		public NSubmenuSizeCommand () : 
   			base (11, 
   			NDiagramCommandID.SubmenuSize, 
   			"Size",
   			"Size")
		{
   			// Item IDs are resolved in CreateMenuUICommand, in this order; any ID without a
   			// registered context is skipped.
   			m_Items = new int [] 
   			{ 
   				NDiagramCommandID.MakeSameWidth, 
   				NDiagramCommandID.MakeSameHeight, 
   				NDiagramCommandID.MakeSameSize, 
   				NDiagramCommandID.SizeToGrid 
   			};
		}
	}
	#endregion

	#region NSubmenuCompositionCommand
	/// <summary>
	/// The NSubmenuCompositionCommand is a NDiagramMenuCommand associated 
	/// with a menu that holds commands that represent actions for manipulating 
	/// the composition of the selected shape. (an nine-path, image, etc)
	/// </summary>
	public class NSubmenuCompositionCommand : NDiagramMenuCommand
	{
		public NSubmenuCompositionCommand ()
			: base (11, 
					NDiagramCommandID.SubmenuComposition, 
					"Composition", 
					"Composition")
		{			
			// Only Compose and Decompose make up this submenu.
			m_Items = new int [] 
			{ 
				NDiagramCommandID.Compose, 
				NDiagramCommandID.Decompose 
			};
		}
	}
	#endregion

	#region NMakeHorizontalSpacingEqualCommand
	/// <summary>
	/// The NMakeHorizontalSpacingEqualCommand is a NBatchButtonCommand that tiles 
	/// the shapes horizontally so they have equal horizontal space between them. 
	/// </summary>
	public class NMakeHorizontalSpacingEqualCommand : NBatchButtonCommand
	{
		public NMakeHorizontalSpacingEqualCommand () : 
   			base (6, 
        		NDiagramCommandID.MakeHorizontalSpacingEqual, 
				"Make horizontal spacing equal",
        		"Make horizontal spacing equal")
		{
		}
		public override void Execute ()
		{
			if(m_Commander == null)
				return;

			NDrawingDocument doc = m_Commander.Document;
			// m_View is read directly; the internal field is reachable because the command sits in
			// the same assembly.
			NDrawingView view = m_Commander.m_View;

			if(doc == null || view == null)
			   return;

			// The transaction result is handed to the view so it can act on the outcome of the
			// layout change.
			NTransactionResult result = view.Selection.BatchLayout.MakeHorizontalSpacingEqual ();
			view.ProcessTransactionResult (result);
		}
		protected override bool IsEnabled ()
		{
			// m_Commander and the view are not null-checked here, unlike in Execute.
			NDrawingView view = m_Commander.m_View;

			return view.Selection.BatchLayout.CanMakeHorizontalSpacingEqual ();
		}
	}
	#endregion

	#region NIncreaseHorizontalSpacingCommand
	/// <summary>
	/// The NIncreaseHorizontalSpacingCommand is a NBatchButtonCommand that increases 
	/// the horizontal spaces between the selected shapes with the horizontal spacing step.  
	/// </summary> 
	public class NIncreaseHorizontalSpacingCommand : NBatchButtonCommand
	{
		public NIncreaseHorizontalSpacingCommand () : 
   			base (6, 
        		NDiagramCommandID.IncreaseHorizontalSpacing, 
				"Increase horizontal spacing",
        		"Increase horizontal spacing")
		{
		}
		public override void Execute ()
		{
			if(m_Commander == null)
				return;

			NDrawingDocument doc = m_Commander.Document;
			NDrawingView view = m_Commander.m_View;

			if(doc == null || view == null)
			   return;

			// The spacing step comes from the document settings, and the anchor node is passed
			// along with it.
			NTransactionResult result = view.Selection.BatchLayout.IncreaseHorizontalSpacing (view.Selection.AnchorNode,
															doc.Settings.HorizontalSpacingStep);
			view.ProcessTransactionResult (result);
		}
		protected override bool IsEnabled ()
		{
			NDrawingView view = m_Commander.m_View;
			NDrawingDocument doc = m_Commander.Document;

			// The enabled check uses the same anchor and step as Execute, so the command is
			// enabled only when that exact call can succeed.
			return view.Selection.BatchLayout.CanIncreaseHorizontalSpacing (view.Selection.AnchorNode,
																doc.Settings.HorizontalSpacingStep);
		}
	}
	#endregion

	#region NDecreaseHorizontalSpacingCommand
	/// <summary>
	/// The NDecreaseHorizontalSpacingCommand is a NBatchButtonCommand that decreases 
	/// the horizontal spaces between the selected shapes with the horizontal spacing step.  
	/// </summary> 
	public class NDecreaseHorizontalSpacingCommand : NBatchButtonCommand
	{
		public NDecreaseHorizontalSpacingCommand () : 
   			base (6, 
        		NDiagramCommandID.DecreaseHorizontalSpacing, 
				"Decrease horizontal spacing",
        		"Decrease horizontal spacing")
		{
		}
		public override void Execute ()
		{
			if(m_Commander == null)
				return;

			NDrawingDocument doc = m_Commander.Document;
			NDrawingView view = m_Commander.m_View;

			if(doc == null || view == null)
			   return;

			// The same step as the increase command is used, but in the opposite direction.
			NTransactionResult result = view.Selection.BatchLayout.DecreaseHorizontalSpacing (view.Selection.AnchorNode,
															doc.Settings.HorizontalSpacingStep);
			view.ProcessTransactionResult (result);
		}
		protected override bool IsEnabled ()
		{
			NDrawingView view = m_Commander.m_View;
			NDrawingDocument doc = m_Commander.Document;

			return view.Selection.BatchLayout.CanDecreaseHorizontalSpacing (view.Selection.AnchorNode,
																doc.Settings.HorizontalSpacingStep);
		}
	}
	#endregion
}

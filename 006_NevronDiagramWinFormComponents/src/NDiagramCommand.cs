using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

using Nevron;
using Nevron.Dom;
using Nevron.Diagram;
using Nevron.Diagram.Batches;
using Nevron.Diagram.Extensions;
using Nevron.GraphicsCore;
using Nevron.GraphicsCore.Schema;
using Nevron.Reflection;
using Nevron.UI.WinForm;
using Nevron.UI.WinForm.Controls;
using Nevron.UI.WinForm.Docking;

namespace Nevron.Diagram.WinForm.Components
{
	/// <summary>
	/// Base class for all diagram commands.
	/// </summary>
	public abstract class NDiagramCommand : INReferenceHolder
	{
		#region Constructors
		public NDiagramCommand(int rangeId, int id)
		{
			m_nRangeId = rangeId;
			m_Id = id;
			m_sText = "";
			m_sTooltipText = "";
			m_Shortcut = null;
		}
		public NDiagramCommand(int rangeId, int id, string text, string tooltipText)
		{
			m_nRangeId = rangeId;
			m_Id = id;
			m_sText = text;
			m_sTooltipText = tooltipText;
			m_Shortcut = null;
		}
		public NDiagramCommand(int rangeId, int id, string text, string tooltipText, NShortcut shortcut)
		{
			m_nRangeId = rangeId;
			m_Id = id;
			m_sText = text;
			m_sTooltipText = tooltipText;
			m_Shortcut = shortcut;
		}
		#endregion
			
		#region Related command cache
		/// <summary>
		/// Receives a provider instance which can give the required reference by type.
		/// The commander reference is cleared if the provider is null
		/// </summary>
		public virtual void UpdateReferences(INReferenceProvider provider)
		{
			// The provider is stored even when it is null, and the commander is looked up again on
			// every call, so a provider without a commander leaves m_Commander null.
			m_Provider = provider;
			if (provider != null)
				m_Commander = provider.ProvideReference(typeof(NDiagramCommander)) as NDiagramCommander;
			else
				m_Commander = null;
		}
		/// <summary>
		/// Creates non serialized objects that are needed by this instance
		/// </summary>
		public virtual void CreateNonSerializedObjects()
		{
			NReflector.CreateNonSerializedObjects(this);
		}
		/// <summary>
		/// Returns the reference provider instance
		/// </summary>
		public virtual INReferenceProvider GetReferenceProvider()
		{
			return m_Provider;
		}
		#endregion

		#region Public Properties
		/// <summary>
		/// The commander this command is associated with
		/// </summary>
		public NDiagramCommander Commander
		{
			get
			{
				return m_Commander;
			}
		}
		/// <summary>
		/// Identifier for this command
		/// </summary>
		public virtual int Id
		{
			get
			{
				return m_Id;
			}
			set
			{
				m_Id = value;
			}
		}
		/// <summary>
		/// Identifier for the command range that this command belong to
		/// </summary>
		public virtual int RangeId
		{
			get
			{
				return m_nRangeId;
			}
			set
			{
				m_nRangeId = value;
			}
		}
		/// <summary>
		/// The text associated with this command
		/// </summary>
		public virtual string Text
		{
			get
			{
				return m_sText;
			}
			set
			{
				m_sText = value;
			}
		}
		/// <summary>
		/// The tooltip text associated with this command
		/// </summary>
		public virtual string TooltipText
		{
			get
			{
				return m_sTooltipText;
			}
			set
			{
				m_sTooltipText = value;
			}
		}
		/// <summary>
		/// The shortcut associated with this command
		/// </summary>
		public virtual NShortcut Shortcut
		{
			get
			{
				return m_Shortcut;
			}
			set
			{
				m_Shortcut = value;
			}
		}
		/// <summary>
		/// Is this command enabled
		/// </summary>
		public virtual bool Enabled
		{
			get
			{
				return true;
			}
		}
		#endregion

		#region Public Methods
		/// <summary>
		/// Creates an UI command instance that will execute the current command
		/// </summary>
		public virtual object CreateUICommand()
		{
			if (m_Commander == null)
				return null;
			// Without a commander no UI command can be built, and callers receive null.
			return m_Commander.CreateUICommand(this);
		}
		/// <summary>
		/// Returns the image information by which the UI command will be visualized
		/// </summary>
		/// <param name="imageList">ImageList instance containing the command image provided as output</param>
		/// <param name="imageIndex">The image index provided as output</param>
		public virtual bool GetImageInfo(out ImageList imageList, out int imageIndex)
		{
			//use the DiagramWinFormResources to provide the imagelist and image index
			return NDWFCR.GetCommandImageInfo((DiagramCommand)m_Id, out imageList, out imageIndex);
		}
		#endregion

		#region Non Serialized Fields
		[NonSerialized]
		internal INReferenceProvider m_Provider;
		[NonSerialized]
		internal NDiagramCommander m_Commander;
		#endregion

		#region Fields
		internal int					m_Id;
		internal int					m_nRangeId;
		internal string					m_sText;
        internal string					m_sTooltipText;
		internal NShortcut				m_Shortcut;
		#endregion
	}

	/// <summary>
	/// Button diagram command implementation
	/// </summary>
	public abstract class NDiagramButtonCommand : NDiagramCommand, INDiagramButtonCommand
	{
		#region Constructors
		public NDiagramButtonCommand(int rangeId, int id) : base(rangeId, id) { }
		public NDiagramButtonCommand(int rangeId, int id, string text, string tooltipText) : base(rangeId, id, text, tooltipText) { }
		public NDiagramButtonCommand(int rangeId, int id, string text, string tooltipText, NShortcut shortcut) : base(rangeId, id, text, tooltipText, shortcut) { }
		#endregion

		#region Public Interface
		/// <summary>
		/// The command logic itself
		/// </summary>
		public abstract void Execute();
		#endregion
	}

	/// <summary>
	/// Button command that is also checkable
	/// </summary>
	public abstract class NDiagramCheckButtonCommand : NDiagramButtonCommand, INDiagramCheckButtonCommand
	{
		#region Constructors
		public NDiagramCheckButtonCommand(int rangeId, int id) : base(rangeId, id) { }
		public NDiagramCheckButtonCommand(int rangeId, int id, string text, string tooltipText) : base(rangeId, id, text, tooltipText) { }
		public NDiagramCheckButtonCommand(int rangeId, int id, string text, string tooltipText, NShortcut shortcut) : base(rangeId, id, text, tooltipText, shortcut) { }
		#endregion

		#region Public Properties
		/// <summary>
		/// Is this command checked
		/// </summary>
		public virtual bool Checked
		{
			get
			{
				return false;
			}
		}
		#endregion
	}

	/// <summary>
	/// This command toggles the status bar from visible to unvisible
	/// </summary>
	public class NToggleStatusbarCommand : NDiagramCheckButtonCommand
	{
		#region Constructors
		public NToggleStatusbarCommand() : base((int)DiagramCommandRange.View, (int)DiagramCommand.ToggleStatusbar, "Status bar", "Status bar") { }
		#endregion

		#region NDiagramCheckButtonCommand Implementation
		/// <summary>
		/// Is this command enabled
		/// </summary>
		public override bool Enabled
		{
			get
			{
				if (m_Commander == null || m_Commander.m_View == null)
					return false;
				return true;
			}
		}
		/// <summary>
		/// Is this command checked
		/// </summary>
		public override bool Checked
		{
			get
			{
				if (m_Commander == null)
					return false;
				NStatusBar statusBar = m_Commander.m_StatusBar;
				if (statusBar == null)
					return false;
				return statusBar.Visible;
			}
		}
		/// <summary>
		/// The command logic itself
		/// </summary>
		public override void Execute()
		{
			if (m_Commander == null)
				return;
			NStatusBar statusBar = m_Commander.m_StatusBar;
			if (statusBar == null)
				return;
			// This flips the visibility of the commander's status bar. The Enabled check looks at
			// the view, not the status bar, so the button can be enabled while this does nothing.
			statusBar.Visible = !statusBar.Visible;
		}
		#endregion
	}
	/// <summary>
	/// This command toggles the visibility of the guides inside the m_View
	/// </summary>
	public class NToggleGuidelinesCommand : NDiagramCheckButtonCommand
	{
		#region Constructors
		public NToggleGuidelinesCommand() : base((int)DiagramCommandRange.View, (int)DiagramCommand.ToggleGuidelines, "Guidelines", "Guidelines") { }
		#endregion
			
		#region NDiagramCheckButtonCommand Implementation
		/// <summary>
		/// Is this command enabled
		/// </summary>
		public override bool Enabled
		{
			get
			{
                if (m_Commander == null || m_Commander.m_View == null)
					return false;
				return true;
			}
		}
		/// <summary>
		/// Is this command checked
		/// </summary>
		public override bool Checked
		{
			get
			{
                if (m_Commander == null)
					return false;
                NDrawingView view = m_Commander.m_View;
				if (view == null)
					return false;
				return view.GlobalVisibility.ShowGuidelines;
			}
		}
		/// <summary>
		/// The command logic itself
		/// </summary>
		public override void Execute()
		{
            if (m_Commander == null)
				return;
            NDrawingView view = m_Commander.m_View;
			if (view == null)
				return;
            view.GlobalVisibility.ShowGuidelines = !view.GlobalVisibility.ShowGuidelines;
            // The view is refreshed so the guidelines appear or disappear straight away.
            view.Refresh();
		}
		#endregion
	}
	/// <summary>
	/// This command sets the library browser ViewStyle to Icons and names
	/// </summary>
	public class NLibraryViewStyleIconsAndNamesCommand : NDiagramCheckButtonCommand
	{
		#region Constructors
		public NLibraryViewStyleIconsAndNamesCommand() 
			: base(10, (int)DiagramCommand.LibraryViewStyleIconsAndNames, "Icons and Names", "Icons and Names") 
		{ 
		}
		#endregion

		#region NDiagramCheckButtonCommand Implementation
		/// <summary>
		/// Is this command enabled
		/// </summary>
		public override bool Enabled
		{
			get
			{
				if (m_Commander == null || m_Commander.m_LibraryBrowser == null)
					return false;
				return true;
			}
		}
		/// <summary>
		/// Is this command checked
		/// </summary>
		public override bool Checked
		{
			get
			{
				if (m_Commander == null)
					return false;
				NLibraryBrowser libraryBrowser = m_Commander.m_LibraryBrowser;
				if (libraryBrowser == null)
					return false;
				return libraryBrowser.ViewStyle == LibraryViewStyle.IconsAndNames;
			}
		}
		/// <summary>
		/// The command logic itself
		/// </summary>
		public override void Execute()
		{
            if (m_Commander == null)
				return;
            NLibraryBrowser libraryBrowser = m_Commander.m_LibraryBrowser;
			if (libraryBrowser == null)
				return;
			// This only sets the style and never clears it. Checked reports whether the style is
			// already IconsAndNames.
			libraryBrowser.ViewStyle = LibraryViewStyle.IconsAndNames;
		}
		#endregion
	}
	/// <summary>
	/// Base class for button commands that are using batches
	/// </summary>
	public abstract class NBatchButtonCommand : NDiagramButtonCommand
	{
		#region Constructors
		public NBatchButtonCommand(int rangeId, int id) : base(rangeId, id)
		{
			// The cached stamp starts at DateTime.MinValue so that the first poll almost surely
			// differs from the selection's stamp and computes the real enabled state. Until then
			// the cached value reads false.
			m_CashedEnabled = false;
			m_BatchTimeStamp = DateTime.MinValue;
		}
		public NBatchButtonCommand(int rangeId, int id, string text, string tooltipText) : base(rangeId, id, text, tooltipText)
		{
			m_CashedEnabled = false;
			m_BatchTimeStamp = DateTime.MinValue;
		}
		public NBatchButtonCommand(int rangeId, int id, string text, string tooltipText, NShortcut shortcut) : base(rangeId, id, text, tooltipText, shortcut)
		{
			m_CashedEnabled = false;
			m_BatchTimeStamp = DateTime.MinValue;
		}
		#endregion
		
		#region NDiagramCheckButtonCommand Implementation
		/// <summary>
		/// Is this command enabled
		/// </summary>
		public override bool Enabled
		{
			get
			{
				if (m_Commander == null)
					return false;
				if (m_Commander.Document == null)
					return false;
				NSelection selection = m_Commander.Selection;
				if (selection == null)
					return false;
				// Enabled is polled often by the UI, so IsEnabled() is re-run only when the
				// selection's batch time stamp differs from the one cached here. Any change that
				// bumps the stamp forces a fresh evaluation on the next poll.
				if (selection.BatchTimeStamp != m_BatchTimeStamp)
				{
					m_CashedEnabled = IsEnabled();
					// The stamp is stored only after IsEnabled() returns. If IsEnabled() throws,
					// the old stamp stays in place and the next poll retries.
					m_BatchTimeStamp = selection.BatchTimeStamp;
				}
				return m_CashedEnabled;
			}
		}
		#endregion

		#region Implementation
		/// <summary>
		/// Called to check if the command's enabled status
		/// </summary>
		protected abstract bool IsEnabled();
		/// <summary>
		/// The batch time stamp at which the enabled state was cached
		/// </summary>
		protected DateTime TimeStamp
		{
			get
			{
				return m_BatchTimeStamp;
			}
			set
			{
				m_BatchTimeStamp = value;
			}
		}
		/// <summary>
		/// The cached enabled state of the current command
		/// </summary>
		protected bool CashedEnabled
		{
			get
			{
				return m_CashedEnabled;
			}
			set
			{
				m_CashedEnabled = value;
			}
		}
		#endregion
		#region Fields
		internal bool				m_CashedEnabled;
		internal DateTime			m_BatchTimeStamp;
		#endregion
	}
	/// <summary>
	/// This command aligns the shapes contained in the selection by their centers
	/// </summary>
	public class NAlignCentersCommand : NBatchButtonCommand
	{
		#region Constructors
		public NAlignCentersCommand() : base((int)DiagramCommandRange.OrderedEdit, (int)DiagramCommand.AlignCenters, "Align centers", "Align centers") { }
		#endregion

		#region NBatchButtonCommand Implementation
		/// <summary>
		/// The command logic itself
		/// </summary>
		public override void Execute()
		{
            if (m_Commander == null)
				return;
            NDrawingDocument document = m_Commander.Document;
            NDrawingView view = m_Commander.m_View;
            if (document == null || view == null)
				return;
            // Shapes are aligned horizontally on their centers, relative to the anchor node of the
            // current selection.
            NTransactionResult result = view.Selection.BatchLayout.AlignHorizontally(view.Selection.AnchorNode, HorzAlign.Center, false);

            // apply the result
            view.ProcessTransactionResult(result);
		}
		/// <summary>
		/// Called to check if the command's enabled status
		/// </summary>
		protected override bool IsEnabled()
		{
            // This is reached only through Enabled, which has already checked the commander,
            // document and selection. The view itself is not checked here.
            NDrawingView view = m_Commander.m_View;
            return view.Selection.BatchLayout.CanAlignHorizontally(view.Selection.AnchorNode, false);
		}
		#endregion
	}
	/// <summary>
	/// This command enables the user to change the stroke style of the anchor shape's style
	/// </summary>
	public class NChangeStrokeStyleCommand : NDiagramButtonCommand
	{
		#region Constructors
		public NChangeStrokeStyleCommand() : base(4, (int)DiagramCommand.ChangeStrokeStyle, "Stroke style...", "Stroke style") { }
		#endregion

		#region NDiagramButtonCommand Implementation
		/// <summary>
		/// Is this command enabled
		/// </summary>
		public override bool Enabled
		{
			get
			{
				if (m_Commander == null || m_Commander.Document == null)
					return false;
				return true;
			}
		}
		/// <summary>
		/// The command logic itself
		/// </summary>
		public override void Execute()
		{
            if (m_Commander == null)
				return;
			// obtain the anchor styleable
			INStyleable styleable			= null;
			NBatchFormat batchFormat = null;
            // The method bails out when the commander cannot supply both an anchor styleable and a
            // batch format. On a true return both out values are used below without null checks.
            if (!m_Commander.GetAnchorStyleableAndBatchFormat(out styleable, out batchFormat))
				return;

			// try to obtain the initial stroke style
			NStrokeStyle initialStrokeStyle = styleable.ComposeStrokeStyle();
			// Without a composed stroke style there is nothing to seed the editor with, so the
			// command does nothing.
			if (initialStrokeStyle == null)
				return;
			// invoke the stroke style type editor to obtain the end stroke style
			NStrokeStyle strokeStyle = null;
			// The second argument tells the editor whether the styleable has no stroke style of
			// its own. A null result means the composed style is inherited rather than set locally
			// on the anchor.
			if (!Nevron.Editors.NStrokeStyleTypeEditor.Edit(initialStrokeStyle, NStyle.GetStrokeStyle(styleable) == null, out strokeStyle))
				return;

			// apply the stroke style to the anchor shape
			NTransactionResult result = batchFormat.ChangeStrokeStyle(strokeStyle, false);

            // apply the result
            m_Commander.m_View.ProcessTransactionResult(result);
		}
		#endregion
	}
	/// <summary>
	/// This command is used to create new drawing document
	/// </summary>
	public class NNewDrawingCommand : NDiagramButtonCommand
	{
		#region Constructors
		public NNewDrawingCommand() : base((int)DiagramCommandRange.FileNew, (int)DiagramCommand.FileNew, "New...", "New") { }
		#endregion

		#region NDiagramButtonCommand Implementation
		/// <summary>
		/// Is this command enabled
		/// </summary>
		public override bool Enabled
		{
			get
			{
                if (m_Commander == null || m_Commander.m_View == null)
					return false;
				return true;
			}
		}
		/// <summary>
		/// The command logic itself
		/// </summary>
		public override void Execute()
		{
            if (m_Commander == null)
				return;
            NDrawingView view = m_Commander.m_View;
			if (view == null)
				return;
            NDrawingDocument document = view.Document;

			// check if the current document is modified
			if (document != null && document.IsModified)
			{
				// ask the user whether to save or disregard the changes
				DialogResult result = MessageBox.Show("Do you want to save your changes?", "Save your changes", MessageBoxButtons.YesNoCancel);
				// if the user cancels, do nothing
				if (result == DialogResult.Cancel)
					return;
				// save
				if (result == DialogResult.Yes)
				{
					//invoke the save command on the commander
                    NDiagramButtonCommand saveCommand = m_Commander.Commands.GetCommandFromId((int)DiagramCommand.FileSave) as NDiagramButtonCommand;
					// If no FileSave command is registered, or it is not a button command, the
					// save step is skipped silently and the new document still replaces the old
					// one.
					if (saveCommand != null)
						saveCommand.Execute();
				}
			}
			
			// create a new document
			document = new NDrawingDocument();
			
			//set the document into the m_View
			view.Document = document;
			
			// refresh the m_View
			view.Refresh();
		}
		#endregion
	}
	/// <summary>
	/// This command is used to bring the selected root shapes in the front
	/// </summary>
	public class NBringToFrontCommand : NBatchButtonCommand
	{
		#region Constructors
		public NBringToFrontCommand() : base(7, (int)DiagramCommand.ShapeBringToFront, "Bring to front", "Bring to front") { }
		#endregion

		#region NBatchButtonCommand Implementation
		/// <summary>
		/// The command logic itself
		/// </summary>
		public override void Execute()
		{
            if (m_Commander == null)
				return;
            NDrawingView view = m_Commander.m_View;
			if (view == null)
				return;

			// perform the batch action
            NTransactionResult result = view.Selection.BatchReorder.BringToFront(false);

            // apply the result
            view.ProcessTransactionResult(result);

		}
		/// <summary>
		/// Called to check if the command's enabled status
		/// </summary>
		protected override bool IsEnabled()
		{
            // This is reached only through the cached Enabled check, and the view is used without
            // a null test.
            NDrawingView view = m_Commander.m_View;
            return view.Selection.BatchReorder.CanBringToFront(false);
		}
		#endregion
	}
	/// <summary>
	/// Base class for all options categories
	/// </summary>
	public abstract class NOptionsCategory
	{
		#region Public Operations
		/// <summary>
		/// Args:
		/// Store: if true, the state of this object's properties is applied to the managed object.
		/// If false, the current state of the managed object is read to this object's properties
		/// </summary>
		public abstract void Update(bool store);
		#endregion
		#region Constructors
		public NOptionsCategory()
		{ }
		#endregion
		#region Public Properties
		/// <summary>
		/// Defines the name that will be used for the category tree view item
		/// </summary>
		[Browsable(false)]
		public string  Name
		{
			get
			{
				return m_sName;
			}
			set
			{
				// A null name is rejected because this name labels the category's tree view item.
				if (value == null)
					throw new ArgumentNullException();
				m_sName = value;
			}
		}
		#endregion
		#region Fields
		internal string   m_sName;
		#endregion
	}
	/// <summary>
	/// Category used in the options dialog that governs the drawing document settings
	/// </summary>
	public class NDrawingDocumentOptionsCategory : NOptionsCategory
	{
		#region Creation
		public NDrawingDocumentOptionsCategory(NDrawingDocument document)
		{
			// The name "Document" is set directly in the field, bypassing the null check in the
			// Name setter.
			m_Document = document;
			m_sName = "Document";
		}
		#endregion
		#region Public Properties
		/// <summary>
		/// Document instance
		/// </summary>
		[Browsable(false)]
		public NDrawingDocument Document
		{
			get
			{
				return m_Document;
			}
			set
			{
				m_Document = value;
			}
		}

		/// <summary>
		/// History settings
		/// </summary>
		[Description("Specifies the maximum number of actions recorded by history")]
		[Category("History")]
		public int MaxUndoLevels
		{
			get
			{
				return m_nMaxUndoLevels;
			}
			set
			{
				m_nMaxUndoLevels = value;
			}
		}
		#endregion

		#region Public Methods
		/// <summary>
		/// Handles updating of the current settings from and to the managed drawing document
		/// </summary>
		/// <param name="store">
		/// if true: Read the current settings and update the drawing document
		/// if false: Read the data from the drawing document and update the settings
		/// </param>
		public override void Update(bool store)
		{
			//check if the document is valid
			if (m_Document == null)
				return;
			//read or write the document
			if (store)
			{
				//write to the Document
				((NElementHistoryService)m_Document.HistoryService).MaxUndoLevels = m_nMaxUndoLevels;
			}
			else
			{
				//read from the Document
				m_nMaxUndoLevels = ((NElementHistoryService)m_Document.HistoryService).MaxUndoLevels;
			}
		}
		#endregion

		#region Fields
		internal NDrawingDocument m_Document;
		internal int m_nMaxUndoLevels;
		#endregion
	}
	/// <summary>
	/// This command zoom in the current m_View
	/// </summary>
	public class NZoomInCommand : NDiagramButtonCommand
	{
		#region Constructors
		public NZoomInCommand() : base((int)DiagramCommandRange.View, (int)DiagramCommand.ZoomIn, "Zoom In", "Zoom In") { }
		#endregion

		#region NDiagramButtonCommand Implementation
		/// <summary>
		/// Is this command enabled
		/// </summary>
		public override bool Enabled
		{
			get
			{
				if (m_Commander == null)
					return false;
				if (m_Commander.m_View == null)
					return false;
				ViewLayout viewLayout = m_Commander.m_View.ViewLayout;
				// Zooming is disabled in Fit and Stretch layouts, since those layouts control the
				// scale themselves.
				return viewLayout != ViewLayout.Fit && viewLayout != ViewLayout.Stretch;
			}
		}
		/// <summary>
		/// The command logic itself
		/// </summary>
		public override void Execute()
		{
            if (m_Commander == null)
				return;
            NDrawingView view = m_Commander.m_View;
			if (view == null)
				return;
			view.ZoomIn();
		}
		#endregion
	}
	/// <summary>
	/// This command toggles snapping to grid.
	/// </summary>
	public class NToggleSnapToGridCommand : NDiagramCheckButtonCommand
	{
		#region Constructors
		public NToggleSnapToGridCommand() : base((int)DiagramCommandRange.View, (int)DiagramCommand.ToggleSnapToGrid, "Snap to grid", "Snap to grid") { }
		#endregion

		#region NDiagramCheckButtonCommand Implementation
		/// <summary>
		/// Is this command enabled
		/// </summary>
		public override bool Enabled
		{
			get
			{
                if (m_Commander == null || m_Commander.m_View == null)
					return false;
				return true;
			}
		}
		/// <summary>
		/// Is this command checked
		/// </summary>
		public override bool Checked
		{
			get
			{
                if (m_Commander == null)
					return false;
                NDrawingView view = m_Commander.View;
				if (view == null)
					return false;
                return view.SnapManager.SnapTo.Grid;
			}
		}
		/// <summary>
		/// The command logic itself
		/// </summary>
		public override void Execute()
		{
            if (m_Commander == null)
				return;
            NDrawingView view = m_Commander.View;
			if (view == null)
				return;
            // This toggles only grid snapping and leaves the other snap targets unchanged.
            view.SnapManager.SnapTo.Grid = !view.SnapManager.SnapTo.Grid;
		}
		#endregion
	}
	/// <summary>
	/// This command enables the ellipticalarc tool of the current m_View
	/// </summary>
	public class NEnableCreateEllipticalArcToolCommand : NDiagramCheckButtonCommand
	{
		#region Constructors
		public NEnableCreateEllipticalArcToolCommand() : base((int)DiagramCommandRange.Tools, (int)DiagramCommand.EnableCreateEllipticalArcTool, "Elliptical arc tool", "Elliptical arc tool") { }
		#endregion
			
		#region NDiagramCheckButtonCommand Implementation
		/// <summary>
		/// Is this command enabled
		/// </summary>
		public override bool Enabled
		{
			get
			{
                if (m_Commander == null || m_Commander.m_View == null)
					return false;
				return true;
			}
		}
		/// <summary>
		/// Is this command checked
		/// </summary>
		public override bool Checked
		{
			get
			{
                if (m_Commander == null)
					return false;
                NDrawingView view = m_Commander.m_View;
				if (view == null)
					return false;
                return view.Controller.Tools.IsToolEnabled(NDWFR.ToolCreateEllipticalArc);
			}
		}
		/// <summary>
		/// The command logic itself
		/// </summary>
		public override void Execute()
		{
            if (m_Commander == null)
				return;
            NDrawingView view = m_Commander.m_View;
			if (view == null)
				return;

			// activate the ellipticalarc tool
            view.Controller.Tools.SingleEnableTool(NDWFR.ToolCreateEllipticalArc);
		}
		#endregion
	}
	/// <summary>
	/// This command increases the vertical spacing between the shape contained in the selection
	/// </summary>
	public class NIncreaseVerticalSpacingCommand : NBatchButtonCommand
	{
		#region Constructors
		public NIncreaseVerticalSpacingCommand() : base((int)DiagramCommandRange.OrderedEdit, (int)DiagramCommand.IncreaseVerticalSpacing, "Increase vertical spacing", "Increase vertical spacing") { }
		#endregion

		#region NBatchButtonCommand Implementation
		/// <summary>
		/// The command logic itself
		/// </summary>
		public override void Execute()
		{
            if (m_Commander == null)
				return;
            NDrawingDocument document = m_Commander.Document;
            NDrawingView view = m_Commander.m_View;
            if (document == null || view == null)
				return;

			// perform the batch action we have
            NTransactionResult result = view.Selection.BatchLayout.IncreaseVerticalSpacing(view.Selection.AnchorNode, document.Settings.VerticalSpacingStep);

            // apply the result
            view.ProcessTransactionResult(result);
		}
		/// <summary>
		/// Called to check if the command's enabled status
		/// </summary>
		protected override bool IsEnabled()
		{
            NDrawingView view = m_Commander.m_View;
            NDrawingDocument document = m_Commander.Document;
            // The enabled test uses the same anchor node and step as Execute, so the button state
            // matches what the action would do.
            return view.Selection.BatchLayout.CanIncreaseVerticalSpacing(view.Selection.AnchorNode, document.Settings.VerticalSpacingStep);
		}
		#endregion
	}
	/// <summary>
	/// This command makes the anchor shape's text to appear bold
	/// </summary>
	public class NMakeBoldTextCommand : NDiagramCheckButtonCommand
	{
		#region Constructors
		public NMakeBoldTextCommand() : base(4, (int)DiagramCommand.MakeBoldText, "Bold", "Bold") { }
		#endregion

		#region NDiagramCheckButtonCommand Implementation
		/// <summary>
		/// Is this command enabled
		/// </summary>
		public override bool Enabled
		{
			get
			{
				if (m_Commander == null || m_Commander.Document == null)
					return false;
				return true;
			}
		}
		/// <summary>
		/// Is this command checked
		/// </summary>
		public override bool Checked
		{
			get
			{
				if (m_Commander == null)
					return false;
				// obtain the anchor styleable
                INStyleable styleable = m_Commander.GetAnchorStyleable();
				if (styleable == null)
					return false;

				// check if the current text font is bold
				NTextStyle textStyle = styleable.ComposeTextStyle();
				if (textStyle == null)
					return false;
				// This masks the Bold flag out of the font style. Any result other than Regular,
				// which is 0, means bold is set, even when it is combined with italic or
				// underline.
				return (textStyle.FontStyle.Style & FontStyle.Bold) != FontStyle.Regular;
			}
		}
		/// <summary>
		/// The command logic itself
		/// </summary>
		public override void Execute()
		{
            if (m_Commander == null)
				return;
			// obtain the anchor styleable
			INStyleable styleable		= null;
			NBatchFormat batchFormat		= null;

            if (!m_Commander.GetAnchorStyleableAndBatchFormat(out styleable, out batchFormat))
				return;

			// calculate the end state of the bold font
            bool bold = !this.Checked;

			// do the batch action
            NTransactionResult result = batchFormat.MakeBoldText(bold, false);

            // apply the result
            m_Commander.m_View.ProcessTransactionResult(result);
		}
		#endregion
	}
	/// <summary>
	/// This command enables the user to change the fill style of the anchor shape's style
	/// </summary>
	public class NChangeFillStyleCommand : NDiagramButtonCommand
	{
		#region Constructors
		public NChangeFillStyleCommand() : base(4, (int)DiagramCommand.ChangeFillStyle, "Fill style...", "Fill style") { }
		#endregion

		#region NDiagramButtonCommand Implementation
		/// <summary>
		/// Is this command enabled
		/// </summary>
		public override bool Enabled
		{
			get
			{
				if (m_Commander == null || m_Commander.Document == null)
					return false;
				return true;
			}
		}
		/// <summary>
		/// The command logic itself
		/// </summary>
		public override void Execute()
		{
            if (m_Commander == null)
				return;
			// obtain the anchor styleable
			INStyleable styleable			= null;
			NBatchFormat batchFormat = null;
            if (!m_Commander.GetAnchorStyleableAndBatchFormat(out styleable, out batchFormat))
				return;

			// try to obtain the initial fill style
			NFillStyle initialFillStyle = styleable.ComposeFillStyle();
			// Without a composed fill style there is nothing to seed the editor with, so the
			// command does nothing.
			if (initialFillStyle == null)
				return;
            // invoke the fill style type editor to obtain the end fill style
            NFillStyle fillStyle = null;
			// The second argument tells the editor whether the styleable has no fill style of its
			// own, so the editor knows the initial style is inherited.
			if (!Nevron.Editors.NFillStyleTypeEditor.Edit(initialFillStyle, NStyle.GetFillStyle(styleable) == null, out fillStyle))
				return;

			// apply the fill style to the anchor shape
			NTransactionResult result = batchFormat.ChangeFillStyle(fillStyle, false);

            // apply the result
            m_Commander.m_View.ProcessTransactionResult(result);
		}
		#endregion
	}
	/// <summary>
	/// This command aligns the anchor shape's text to the bottom
	/// </summary>
	public class NAlignTextBottomCommand : NDiagramCheckButtonCommand
	{
		#region Constructors
		public NAlignTextBottomCommand() : base(4, (int)DiagramCommand.AlignTextBottom, "Align text bottom", "Align text bottom") { }
		#endregion

		#region NDiagramCheckButtonCommand Implementation
		/// <summary>
		/// Is this command enabled
		/// </summary>
		public override bool Enabled
		{
			get
			{
				if (m_Commander == null || m_Commander.Document == null)
					return false;
				return true;
			}
		}
		/// <summary>
		/// Is this command checked
		/// </summary>
		public override bool Checked
		{
			get
			{
				if (m_Commander == null)
					return false;
				// obtain the anchor styleable
                INStyleable styleable = m_Commander.GetAnchorStyleable();
				if (styleable == null)
					return false;
				// check if the current vertical alignment is bottom
				NTextStyle textStyle = styleable.ComposeTextStyle();
				if (textStyle == null)
					return false;
				return textStyle.StringFormatStyle.VertAlign == VertAlign.Bottom;
			}
		}
		/// <summary>
		/// The command logic itself
		/// </summary>
		public override void Execute()
		{
            if (m_Commander == null)
				return;
			// obtain the anchor styleable
			INStyleable styleable		= null;
			NBatchFormat batchFormat		= null;

            if (!m_Commander.GetAnchorStyleableAndBatchFormat(out styleable, out batchFormat))
				return;

			// perform the batch action
			NTransactionResult result = batchFormat.AlignTextVertically(VertAlign.Bottom, false);

            // apply the result
            m_Commander.m_View.ProcessTransactionResult(result);
		}
		#endregion
	}
	/// <summary>
	/// This command saves the current drawing document by using the persistency manager.
	/// </summary>
	public class NSaveDrawingCommand : NDiagramButtonCommand
	{
		#region Constructors
		public NSaveDrawingCommand() : base((int)DiagramCommandRange.FileNew, (int)DiagramCommand.FileSave, "Save...", "Save", new NShortcut(Keys.S, Keys.Control)) { }
		#endregion

		#region NDiagramButtonCommand Implementation
		/// <summary>
		/// Is this command enabled
		/// </summary>
		public override bool Enabled
		{
			get
			{
				if (m_Commander == null || m_Commander.Document == null)
					return false;
				return true;
			}
		}
		/// <summary>
		/// The command logic itself
		/// </summary>
		public override void Execute()
		{
            if (m_Commander == null)
				return;
            NDrawingDocument document = m_Commander.Document;
			if (document == null)
				return;

			// A new persistency manager is created for every save. The call returns no result, so
			// the outcome of the save is not observed here.
			NPersistencyManager persistencyManager = new NPersistencyManager();
			persistencyManager.SaveDrawingToFile(document);
		}
		#endregion
	}
	/// <summary>
	/// This command rotates the selected root shapes right
	/// </summary>
	public class NRotateRightCommand : NBatchButtonCommand
	{
		#region Constructors
		public NRotateRightCommand() : base(7, (int)DiagramCommand.ShapeRotateRight, "Rotate right", "Rotate right", new NShortcut(Keys.R, Keys.Control)) { }
		#endregion
		#region NBatchButtonCommand Implementation
		/// <summary>
		/// The command logic itself
		/// </summary>
		public override void Execute()
		{
            if (m_Commander == null)
				return;
            NDrawingView view = m_Commander.m_View;
            NDrawingDocument document = m_Commander.Document;
            if (view == null || document == null)
				return;

			// perform the batch action
            NTransactionResult result = view.Selection.BatchTransform.Rotate(document.Settings.RotationStep, false);

            // apply the result
            view.ProcessTransactionResult(result);
		}
		/// <summary>
		/// Called to check if the command's enabled status
		/// </summary>
		protected override bool IsEnabled()
		{
            NDrawingView view = m_Commander.m_View;
            NDrawingDocument document = m_Commander.Document;
            return view.Selection.BatchTransform.CanRotate(document.Settings.RotationStep, false);
		}
		#endregion
	}
	/// <summary>
	/// This command reflex the selected root shapes
	/// </summary>
	public class NReflexCommand : NDiagramButtonCommand
	{
		#region Constructors
		public NReflexCommand() : base(7, (int)DiagramCommand.ShapeReflex, "Reflex", "Reflex") { }
		#endregion
		#region NDiagramButtonCommand Implementation
		/// <summary>
		/// Is this command enabled
		/// </summary>
		public override bool Enabled
		{
			get
			{
                if (m_Commander == null || m_Commander.m_View == null)
					return false;
                // This class is not a batch command, so CanReflex is evaluated on every poll with
                // no time stamp cache. It also assumes the view's Selection is non-null.
                return m_Commander.m_View.Selection.BatchAction.CanReflex();
			}
		}
		/// <summary>
		/// The command logic itself
		/// </summary>
		public override void Execute()
		{
            if (m_Commander == null)
				return;
            NDrawingDocument document = m_Commander.Document;
            NDrawingView view = m_Commander.m_View;
            if (document == null || view == null)
				return;

			// perform the batch action
            NTransactionResult result = view.Selection.BatchAction.Reflex(false);

            // apply the result
            view.ProcessTransactionResult(result);
		}
		#endregion
	}
	/// <summary>
	/// This command flips the selected root shapes horizontally
	/// </summary>
	public class NFlipHorizontalCommand : NBatchButtonCommand
	{
		#region Constructors
		public NFlipHorizontalCommand() : base(7, (int)DiagramCommand.ShapeFlipHorizontally, "Flip horizontal", "Flip horizontal", new NShortcut(Keys.H, Keys.Control)) { }
		#endregion
		
		#region NBatchButtonCommand Implementation
		/// <summary>
		/// The command logic itself
		/// </summary>
		public override void Execute()
		{
			if (m_Commander == null)
				return;
            NDrawingView view = m_Commander.m_View;
            if (view == null)
				return;
            
			// perform the batch action
            NTransactionResult result = view.Selection.BatchTransform.FlipHorizontal(false);

            // apply the result
            view.ProcessTransactionResult(result);
		}
		/// <summary>
		/// Called to check if the command's enabled status
		/// </summary>
		protected override bool IsEnabled()
		{
            NDrawingView view = m_Commander.m_View;
            return view.Selection.BatchTransform.CanFlip(false);
		}
		#endregion
	}

	/// <summary>
	/// This command set the View LayoutMode to StretchToWidth
	/// </summary>
	public class NSetViewLayoutToStretchToWidthCommand : NDiagramCheckButtonCommand
	{
		#region Constructors
		public NSetViewLayoutToStretchToWidthCommand() : base((int)DiagramCommandRange.View, (int)DiagramCommand.SetViewLayoutToStretchToWidth, "Stretch to width", "Stretch to width") { }
		#endregion

		#region NDiagramCheckButtonCommand Implementation
		/// <summary>
		/// Is this command enabled
		/// </summary>
		public override bool Enabled
		{
			get
			{
                if (m_Commander == null || m_Commander.m_View == null)
					return false;
				return true;
			}
		}
		/// <summary>
		/// Is this command checked
		/// </summary>
		public override bool Checked
		{
			get
			{
                if (m_Commander == null)
					return false;
                NDrawingView view = m_Commander.m_View;
				if (view == null)
					return false;
                return view.ViewLayout == ViewLayout.StretchToWidth;
			}
		}
		/// <summary>
		/// The command logic itself
		/// </summary>
		public override void Execute()
		{
            if (m_Commander == null)
				return;
            NDrawingView view = m_Commander.m_View;
			if (view == null)
				return;
            view.ViewLayout = ViewLayout.StretchToWidth;
			// Changing the layout affects the view's sizing, so the view needs a refresh to redraw
			// with the new layout.
			view.SmartRefresh();
		}
		#endregion
	}
	/// <summary>
	/// This command zoom out the current m_View
	/// </summary>
	public class NZoomOutCommand : NDiagramButtonCommand
	{
		#region Constructors
		public NZoomOutCommand() : base((int)DiagramCommandRange.View, (int)DiagramCommand.ZoomOut, "Zoom Out", "Zoom Out") { }
		#endregion

		#region NDiagramButtonCommand Implementation
		/// <summary>
		/// Is this command enabled
		/// </summary>
		public override bool Enabled
		{
			get
			{
				if (m_Commander == null)
					return false;
				if (m_Commander.m_View == null)
					return false;
				ViewLayout viewLayout = m_Commander.m_View.ViewLayout;
				// This uses the same rule as zoom in: zooming is disabled while the layout is Fit
				// or Stretch.
				return viewLayout != ViewLayout.Fit && viewLayout != ViewLayout.Stretch;
			}
		}
		/// <summary>
		/// The command logic itself
		/// </summary>
		public override void Execute()
		{
            if (m_Commander == null)
				return;
            NDrawingView view = m_Commander.m_View;
			if (view == null)
				return;
			view.ZoomOut();
		}
		#endregion
	}
	/// <summary>
	/// This command toggles the library browser visible state
	/// </summary>
	public class NToggleLibraryBrowserCommand : NDiagramCheckButtonCommand
	{
		#region Constructors
		public NToggleLibraryBrowserCommand() : base((int)DiagramCommandRange.View, (int)DiagramCommand.ToggleLibraryBrowser, "Library browser", "Library browser") { }
		#endregion
			
		#region NDiagramCheckButtonCommand Implementation
		/// <summary>
		/// Is this command enabled
		/// </summary>
		public override bool Enabled
		{
			get
			{
                if (m_Commander == null || m_Commander.m_LibraryBrowser == null)
					return false;
				return true;
			}
		}
		/// <summary>
		/// Is this command checked
		/// </summary>
		public override bool Checked
		{
			get
			{
                if (m_Commander == null)
					return false;
                NLibraryBrowser libraryBrowser = m_Commander.m_LibraryBrowser;
				if (libraryBrowser == null)
					return false;
				// try to get the library browser parent docking panel
				NDockingPanel dockingPanel = NControlHelper.GetParentOfType(libraryBrowser, typeof(NDockingPanel)) as NDockingPanel;
				
				// if docking panel is not present return the visible state of the library browser
				if (dockingPanel == null)
					return libraryBrowser.Visible;
				// otherwise the command is checked when the docking panel is not closed
				else
					return dockingPanel.DockState != DockState.Unknown;
			}
		}
		/// <summary>
		/// The command logic itself
		/// </summary>
		public override void Execute()
		{
            if (m_Commander == null)
				return;
            NLibraryBrowser libraryBrowser = m_Commander.m_LibraryBrowser;
			if (libraryBrowser == null)
				return;
			// The state is read once before toggling, so the docking panel and the plain
			// visibility branches both act on the same starting value.
			bool checkedState = Checked;
			
			// try to get the library browser parent docking panel
			NDockingPanel dockingPanel = NControlHelper.GetParentOfType(libraryBrowser, typeof(NDockingPanel)) as NDockingPanel;

			// if docking panel is present close or display it, otherwise toggle the library browser visibility
			if (dockingPanel != null)
			{
				if (checkedState)
					dockingPanel.Close();
				else
					dockingPanel.Display();
			}
			else
				libraryBrowser.Visible = !checkedState;
		}
		#endregion
	}
	/// <summary>
	/// This command sets the GridStyle of the associated Grid instance to MajorMinorLines
	/// </summary>
	public class NSetGridStyleToMajorMinorLinesCommand : NDiagramCheckButtonCommand
	{
		#region Constructors
		public NSetGridStyleToMajorMinorLinesCommand() : base((int)DiagramCommandRange.View, (int)DiagramCommand.SetGridStyleToMajorMinorLines, "Major minor lines", "Major minor lines") { }
		#endregion

		#region NDiagramButtonCommand Implementation
		/// <summary>
		/// Is this command enabled
		/// </summary>
		public override bool Enabled
		{
			get
			{
                if (m_Commander == null || m_Commander.m_View == null)
					return false;
				return true;
			}
		}
		/// <summary>
		/// Is this command checked
		/// </summary>
		public override bool Checked
		{
			get
			{
                if (m_Commander == null)
					return false;
                NDrawingView view = m_Commander.m_View;
				if (view == null)
					return false;
				return view.Grid.GridStyle == GridStyle.MajorMinorLines;
			}
		}
		/// <summary>
		/// The command logic itself
		/// </summary>
		public override void Execute()
		{
            if (m_Commander == null)
				return;
            NDrawingView view = m_Commander.m_View;
			if (view == null)
				return;
			view.Grid.GridStyle = GridStyle.MajorMinorLines;
			// The grid style change only takes effect on screen after the view refreshes.
			view.SmartRefresh();
		}
		#endregion
	}
	/// <summary>
	/// This command sets the GridStyle of the associated Grid instance to MajorLines
	/// </summary>
	public class NSetGridStyleToMajorLinesCommand : NDiagramCheckButtonCommand
	{
		#region Constructors
		public NSetGridStyleToMajorLinesCommand() : base((int)DiagramCommandRange.View, (int)DiagramCommand.SetGridStyleToMajorLines, "Major lines", "Major lines") { }
		#endregion

		#region NDiagramCheckButtonCommand Implementation
		/// <summary>
		/// Is this command enabled
		/// </summary>
		public override bool Enabled
		{
			get
			{
                if (m_Commander == null || m_Commander.m_View == null)
					return false;
				return true;
			}
		}
		/// <summary>
		/// Is this command checked
		/// </summary>
		public override bool Checked
		{
			get
			{
                if (m_Commander == null)
					return false;
                NDrawingView view = m_Commander.m_View;
				if (view == null)
					return false;
				return view.Grid.GridStyle == GridStyle.MajorLines;
			}
		}
		/// <summary>
		/// The command logic itself
		/// </summary>
		public override void Execute()
		{
            if (m_Commander == null)
				return;
            NDrawingView view = m_Commander.m_View;
			if (view == null)
				return;
			view.Grid.GridStyle = GridStyle.MajorLines;
			// The grid style change only takes effect on screen after the view refreshes.
			view.SmartRefresh();
		}
		#endregion
	}
}

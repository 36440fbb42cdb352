using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;
using Nevron;
using Nevron.IO;
using Nevron.UI;
using Nevron.UI.WinForm;
using Nevron.UI.WinForm.Controls;
using Nevron.GraphicsCore;
using Nevron.Reflection;
using Nevron.Presentation;
using Nevron.Diagram;
using Nevron.Diagram.Batches;
using Nevron.Diagram.Layout;
using Nevron.Diagram.Shapes;
using Nevron.Diagram.Templates;
using Nevron.Diagram.WinForm;

namespace Nevron.Diagram.WinForm.Components
{
	/// <summary>
	/// This control initializes the standard Nevron Diagram command bar framework ready to connect to a property browser, tool boxes etc.
	/// </summary>
	[ToolboxItem(true)]
	[LicenseProvider(typeof(NDWFCLicenseProvider))]
	[System.Drawing.ToolboxBitmap(typeof(NDiagramCommandBarsManager), "Images.DiagramCommandBarsManagerIcon.bmp")]
	public class NDiagramCommandBarsManager : NCommandBarsManager, INReferenceHolder, INReferenceProvider
	{
		#region Constructors

		/// <summary>
		/// Constructor.
		/// </summary>
		public NDiagramCommandBarsManager()
		{
			// These instances are created and then discarded. Only constructing them matters: it
			// makes the related assemblies load before the license check and before any command is
			// created.
			new NSystemLoadAssemblyType();
			new NPresentationLoadAssemblyType();
			new NDiagramLoadAssemblyType();
			new NDiagramLayoutLoadAssemblyType();
			new NDiagramShapesLoadAssemblyType();
			new NDiagramWinFormLoadAssemblyType();
			new NDiagramTemplatesLoadAssemblyType();

			// trigger the check
			LicenseManager.IsValid(this.GetType());

			// initialize controlled instances
			m_View = null;
			m_StatusBar = null;
			m_PropertyBrowser = null;
			m_PanAndZoomControl = null;
			m_LibraryBrowser = null;

			// do not use unique ids only - it is a global setting for all command bar manager instances
			Contexts.UniqueIDOnly = false;

			// create the commander
			m_Commander                                  = new NDiagramCommander();
			// The commander gets this manager as its reference provider before any controls are
			// assigned. The setters later pass every control through to it.
			m_Commander.UpdateReferences(this);
			m_Commander.DelegateShowCustomizeDialog += new SimpleMethod(this.ShowEditor);

			// create the context menu builder
			m_ContextMenuBuilder = new NDiagramContextMenuBuilder();
			m_ContextMenuBuilder.UpdateReferences(this);

			// create the main menu builder
			m_MainMenuBuilder = new NDiagramMainMenuBuilder();
			m_MainMenuBuilder.UpdateReferences(this);

			// create the toolbars builder
			m_ToolbarsBuilder = new NDiagramToolbarsBuilder();
			m_ToolbarsBuilder.UpdateReferences(this);

			// create the timer
			m_Timer          = new Timer();
			// The refresh interval is 300 ms. RefreshInterval and AutoRefresh read and write this
			// same timer, so changing either one changes how often OnTimerTick runs.
			m_Timer.Interval = 300;
			m_Timer.Tick    += new EventHandler(this.OnTimerTick);
			// The timer is started before Recreate has built any contexts. That causes no problem
			// because ticks arrive through the message loop, after the constructor has returned.
			m_Timer.Start();

			// create the contexts and toolbars
			Recreate();
		}

		#endregion

		#region NReferenceHolder Overrides

		/// <summary>
		/// Iterates trough all properties of this object and if they are serializable and represent a NReference instance, the methods ResolveReference will be called for the reference. This method 
		/// is useful because properties of serializable objects are not serialized (the flag for this is set by inheriting a DesignerSerializationVisibility.Hidden). 
		/// It is not good practice to serialize the whole property, because its changing the value won’t trigger an ObjectChanged event and also because the state of the object will remain out of 
		/// sync with the deserailized state. To solve this problem you could call UpdateReferences just after object load, so that all references will be updated.
		/// </summary>
		/// <param name="provider">Provider supplying referenced objects.</param>
		[EditorBrowsable(EditorBrowsableState.Never)]
		public virtual void UpdateReferences(INReferenceProvider provider) 
		{
			// The provider argument is not used and this instance acts as its own provider. That
			// is why the property setters can pass null.
			NReflector.UpdateReferences(this, this);
		}

		#endregion

		#region Nevron Reflector Overrides

		/// <summary>
		/// Creates members marked with the attribute NNonSerializedAttribute 
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		public virtual void CreateNonSerializedObjects() 
		{
			NReflector.CreateNonSerializedObjects(this);
		}

		/// <summary>
		/// Must return the reference provider for this serializer holder
		/// </summary>
		/// <returns></returns>
		[EditorBrowsable(EditorBrowsableState.Never)]
		public virtual INReferenceProvider GetReferenceProvider()
		{
			return null;
		}

		/// <summary>
		/// Method that must provide an object of the specified type. This method is used to provide references to controlled object by their type.
		/// </summary>
		/// <param name="parentType"></param>
		/// <returns></returns>
		[EditorBrowsable(EditorBrowsableState.Never)]
		public virtual object ProvideReference(Type parentType)
		{
			// This returns the manager for any type it is an instance of, including its base
			// classes and interfaces. Any other type gets null.
			if(parentType.IsInstanceOfType(this))
				return this;

			return null;
		}

		#endregion

		#region Properties

		/// <summary>
		/// Gets/sets the controlled view
		/// </summary>
		[Category("Nevron.DiagramCommandBarsManager"),
		Description("Gets/sets the controlled view")
		]
		public NDrawingView View
		{
			get
			{
				return m_View;
			}
			set
			{
				// Detaching has to happen before the field is replaced. Otherwise the context menu
				// handler stays attached to the old view, which would keep calling the builder.
				DetachFromView();
				m_View = value;
				m_Commander.View = value;
				AttachToView();
				UpdateReferences(null);
				Refresh();
			}
		}

		/// <summary>
		/// Gets/sets the controlled status bar
		/// </summary>
		[Category("Nevron.DiagramCommandBarsManager"),
		Description("Gets/sets the controlled status bar")
		]
		public NDiagramStatusBar StatusBar
		{
			get
			{
				return m_StatusBar;
			}
			set
			{
				m_StatusBar = value;
				m_Commander.StatusBar = value;
				UpdateReferences(null);
				Refresh();
			}
		}

		/// <summary>
		/// Gets/sets the controlled property browser
		/// </summary>
		[Category("Nevron.DiagramCommandBarsManager"),
		Description("Gets/sets the controlled property browser")
		]
		public NPropertyBrowser PropertyBrowser
		{
			get
			{
				return m_PropertyBrowser;
			}
			set
			{
				m_PropertyBrowser = value;
				m_Commander.PropertyBrowser = value;
				UpdateReferences(null);
				Refresh();
			}
		}

		/// <summary>
		/// Gets/sets the controlled library browser
		/// </summary>
		[Category("Nevron.DiagramCommandBarsManager"),
		Description("Gets/sets the controlled library browser")
		]
		public NLibraryBrowser LibraryBrowser
		{
			get
			{
				return m_LibraryBrowser;
			}
			set
			{
				DetachFromLibraryBrowser();
				m_LibraryBrowser = value;
				m_Commander.LibraryBrowser = value;
				AttachToLibraryBrowser();
				UpdateReferences(null);
				Refresh();
			}
		}

		/// <summary>
		/// Gets/sets the controlled pan and zoom control
		/// </summary>
		[Category("Nevron.DiagramCommandBarsManager"),
		Description("Gets/sets the controlled pan and zoom control")
		]
		public NPanAndZoomControl PanAndZoomControl
		{
			get
			{
				return m_PanAndZoomControl;
			}
			set
			{
				m_PanAndZoomControl = value;
				m_Commander.PanAndZoomControl = value;
				UpdateReferences(null);
				Refresh();
			}
		}

		/// <summary>
		/// Gets/sets the commander
		/// </summary>
		[Browsable(false),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)
		]
		public NDiagramCommander Commander
		{
			get
			{
				return m_Commander;
			}
			set
			{
				// The old commander is cut loose from its controls before the swap. The new one is
				// then linked to the currently stored controls.
				DetachFromCommander();
				m_Commander = value;
				AttachToCommander();
				UpdateReferences(null);
				Refresh();
			}
		}

		/// <summary>
		/// Gets/sets the context menu builder
		/// </summary>
		[Browsable(false),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)
		]
		public NDiagramContextMenuBuilder ContextMenuBuilder
		{
			get
			{
				return m_ContextMenuBuilder;
			}
			set
			{
				// Both detach calls run while the old builder is still stored. Removing a delegate
				// only works if it matches the one that was added, and that one was bound to the
				// old builder.
				DetachFromView();
				DetachFromLibraryBrowser();
				m_ContextMenuBuilder = value;
				AttachToView();
				AttachToLibraryBrowser();
				UpdateReferences(null);
				Refresh();
			}
		}

		/// <summary>
		/// Gets/sets the main menu builder
		/// </summary>
		[Browsable(false),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)
		]
		public NDiagramMainMenuBuilder MainMenuBuilder
		{
			get
			{
				return m_MainMenuBuilder;
			}
			set
			{
				// Unlike the other setters, this one does not refresh or rebuild anything. The new
				// builder is used only the next time Recreate is called.
				m_MainMenuBuilder = value;
				UpdateReferences(null);
			}
		}

		/// <summary>
		/// Gets/sets the toolbars builder
		/// </summary>
		[Browsable(false),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)
		]
		public NDiagramToolbarsBuilder ToolbarsBuilder
		{
			get
			{
				return m_ToolbarsBuilder;
			}
			set
			{
				// A new toolbars builder, like the main menu builder, takes effect only on the
				// next Recreate.
				m_ToolbarsBuilder = value;
				UpdateReferences(null);
			}
		}

		/// <summary>
		/// Gets/sets the interval for refreshing all command bar contexts.
		/// </summary>
		[Browsable(false)]
		public int RefreshInterval
		{
			get
			{
				return m_Timer.Interval;
			}
			set
			{
				m_Timer.Interval = value;
			}
		}

		/// <summary>
		/// Gets/sets whether the contexts are refreshed automatically or not.
		/// </summary>
		[Browsable(false)]
		public bool AutoRefresh
		{
			get
			{
				return m_Timer.Enabled;
			}
			set
			{
				m_Timer.Enabled = value;
			}
		}

		/// <summary>
		/// Gets the collection of command contexts for the framework.
		/// </summary>
		[Category("Nevron.CommandBarsManager"),
		Description("Gets the collection of command contexts for the framework."),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)
		]
		public override NCommandContextCollection Contexts
		{
			get
			{
				return base.Contexts;
			}
		}

		/// <summary>
		/// Gets the collection of command context ranges for the framework.
		/// </summary>
		[Category("Nevron.CommandBarsManager"),
		Description("Gets the collection of command context ranges for the framework."),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)
		]
		public override NRangeCollection Ranges
		{
			get
			{
				return base.Ranges;
			}
		}


		#endregion

		#region Recreation

		/// <summary>
		/// Sets unique IDs and creates multiple commands from each command bar command.
		/// </summary>
		public virtual void Recreate()
		{
			// clear current contents
			this.Contexts.Clear();
			// Contexts, ranges and toolbars are all cleared first. This lets Recreate be called
			// repeatedly without adding duplicates.
			this.Ranges.Clear();
			this.Toolbars.Clear();

			// create ranges
			if(m_Commander != null)
			{
				// add the ranges
				foreach(DiagramCommandRange diagramCommandRange in Enum.GetValues(typeof(DiagramCommandRange)))
				{
					// SubmenuItem gets no range. Every other enum value becomes a range whose ID
					// is the enum's integer value and whose name is the enum member's name.
					if(diagramCommandRange == DiagramCommandRange.SubmenuItem)
						continue;

					NRange range = new NRange();
					
					range.ID = (int)diagramCommandRange;
					range.Name = diagramCommandRange.ToString();
					this.Ranges.Add(range);
				}

				// add the contexts
				int i;
				for(i = 0; i < m_Commander.Commands.Count; i++)
				{
					// get command
					NDiagramCommand diagramCommand = (NDiagramCommand)m_Commander.m_Commands[i];
					
					// skip this, since its not a context
					NCommandContext commandContext = diagramCommand.CreateUICommand() as NCommandContext;
					// Some commands produce a UI object that is not a command context, and those
					// are left out of Contexts.
					if(commandContext == null)
						continue;

					// add it to the contexts collection
					this.Contexts.Add(commandContext);
				}
			}

			// create the main menu
			if(m_MainMenuBuilder != null)
			{
				NMenuBar mainMenu = m_MainMenuBuilder.BuildMainMenu();
				// The main menu is added before the docking toolbars, so it is always the first
				// entry in Toolbars when a main menu builder is set.
				this.Toolbars.Add(mainMenu);
			}

			// create there toolbars
			if(m_ToolbarsBuilder != null)
			{
				NDockingToolbar[] toolbars = m_ToolbarsBuilder.BuildToolbars();

				for(int i = 0; i < toolbars.Length; i++)
					Toolbars.Add(toolbars[i]);
			}
		}

		#endregion

		#region Misc

		/// <summary>
		/// Attaches members of this object to the currently controlled objects
		/// </summary>
		protected virtual void AttachToCommander()
		{
			// If there is no commander, there is nothing to link.
			if(m_Commander == null)
				return;

			// attach commander to its controls
			m_Commander.View            = m_View;
			m_Commander.StatusBar       = m_StatusBar;
			m_Commander.PropertyBrowser = m_PropertyBrowser;
			m_Commander.LibraryBrowser  = m_LibraryBrowser;
			m_Commander.PanAndZoomControl = m_PanAndZoomControl;
		}

		/// <summary>
		/// Detaches members of this object from the currently controlled objects
		/// </summary>
		protected virtual void DetachFromCommander()
		{
			if(m_Commander == null)
				return;

			// detach commander from its controlled controls
			m_Commander.View            = null;
			m_Commander.StatusBar       = null;
			m_Commander.PropertyBrowser = null;
			m_Commander.LibraryBrowser  = null;
			m_Commander.PanAndZoomControl = null;
		}
		
		/// <summary>
		/// Attaches members of this object to the currently controlled objects
		/// </summary>
		protected virtual void AttachToView()
		{
			// The handler is attached only when both a view and a builder exist. The detach method
			// uses the same condition, so every removal matches an earlier addition.
			if(m_View == null || m_ContextMenuBuilder == null)
				return;
			
			// attach context menu builder to the on build context menu method
			m_View.DelegateBuildContextMenu += new BuildContextMenu(m_ContextMenuBuilder.BuildContextMenu);
		}
		/// <summary>
		/// Detaches members of this object from the currently controlled objects
		/// </summary>
		protected virtual void DetachFromView()
		{
			if(m_View == null || m_ContextMenuBuilder == null)
				return;
			
			// detach context menu builder from the on build context menu method
			m_View.DelegateBuildContextMenu -= new BuildContextMenu(m_ContextMenuBuilder.BuildContextMenu);
		}

		/// <summary>
		/// Attaches members of this object to the currently controlled objects
		/// </summary>
		protected virtual void AttachToLibraryBrowser()
		{
			// The library browser uses the same builder method as the view, so one builder serves
			// both context menus.
			if(m_LibraryBrowser == null || m_ContextMenuBuilder == null)
				return;
			
			// attach context menu builder to the on build context menu method
			m_LibraryBrowser.DelegateBuildContextMenu += new BuildContextMenu(m_ContextMenuBuilder.BuildContextMenu);
		}

		/// <summary>
		/// Detaches members of this object from the currently controlled objects
		/// </summary>
		protected virtual void DetachFromLibraryBrowser()
		{
			// This uses the same guard as attaching, which keeps the add and remove calls paired.
			if(m_LibraryBrowser == null || m_ContextMenuBuilder == null)
				return;
			
			// detach context menu builder from the on build context menu method
			m_LibraryBrowser.DelegateBuildContextMenu -= new BuildContextMenu(m_ContextMenuBuilder.BuildContextMenu);
		}

		#endregion

		#region Overrides

		protected override void Dispose(bool disposing)
		{
			// The timer is released only on an explicit dispose. Setting the field to null makes a
			// second Dispose call skip this block.
			if (disposing && (m_Timer != null))
			{
				m_Timer.Dispose();
			   m_Timer = null;
			}
			base.Dispose(disposing);
		}

		/// <summary>
		/// Overriden to ignore events triggered by command bar framework
		/// </summary>
		/// <param name="e"></param>
		/// <returns></returns>
		protected override bool OnCommandContextExecuted(CommandContextEventArgs e)
		{
			// give a chance to inheritor to process the event
			base.OnCommandContextExecuted(e);

			// if no commands return false
			if(m_Commander == null || m_Commander.m_Commands == null)
				return false;

			// get the command the context was clicked for
			if(e.Context == null)
				return false;

			// The executed context is matched to its command through the ID it was created with.
			NDiagramCommand diagramCommand = m_Commander.m_Commands.GetCommandFromId(e.Context.Properties.ID) as NDiagramCommand;

			// return false if requested command is not found
			if(diagramCommand == null)
				return false;

			// process the different command categories
			if(diagramCommand is INDiagramButtonCommand)
			{
				((INDiagramButtonCommand)diagramCommand).Execute();
			}
			// These two type checks are independent, not an else-if chain. A command implementing
			// both interfaces would receive both calls.
			if(diagramCommand is INDiagramComboCommand)
			{
				((INDiagramComboCommand)diagramCommand).Execute(((NComboBoxCommandContext)e.Context).ComboBox.Text);
			}

			// Returning true reports that the manager handled the context.
			return true;
		}

		#endregion

		#region Timer Event Handler

		/// <summary>
		/// The timer tick event processor.
		/// </summary>
		private void OnTimerTick(object sender, EventArgs e)
		{
			try
			{
				// do not update when there are loops
				if(NUIWinFormRuntime.RunningLoops > 0)
					return;

				// do not update when there is mouse capture (the diagram uses it for drag operations so we do not want to update in this case)
				IntPtr val = Nevron.Interop.Win32.NUser32.GetCapture();
				if(val != IntPtr.Zero)
					return;

				// SmartRefresh updates the command states on every tick that passes the checks
				// above.
				SmartRefresh();
			}
			catch (Exception exception)
			{
				// The exception is written to the trace and then swallowed. A failed refresh
				// therefore never stops the timer or reaches the message loop.
				Trace.WriteLine("Failed to refresh the commands bars. Exception was: " + exception.Message);
			}
		}

		#endregion

		#region Fields

		internal NDiagramCommander m_Commander;
		internal NDiagramContextMenuBuilder m_ContextMenuBuilder;
		internal NDiagramMainMenuBuilder m_MainMenuBuilder;
		internal NDiagramToolbarsBuilder m_ToolbarsBuilder;

		/// <summary>
		/// The timer and the controlled controls are excluded from serialization. The controls
		/// marked NReferenceField are reconnected through UpdateReferences after loading.
		/// </summary>
		[NonSerialized]
		internal Timer m_Timer;

		[NonSerialized]
		[NReferenceField]
		internal NDrawingView m_View;

		[NonSerialized]
		[NReferenceField]
		internal NDiagramStatusBar m_StatusBar;

		[NonSerialized]
		[NReferenceField]
		internal NPropertyBrowser m_PropertyBrowser;

		[NonSerialized]
		[NReferenceField]
		internal NPanAndZoomControl m_PanAndZoomControl;

		[NonSerialized]
		[NReferenceField]
		internal NLibraryBrowser m_LibraryBrowser;

		#endregion
	}

	#region Commands

	/// <summary>
	/// Class NLibraryViewStyleIconsAndDetailsCommand.
	/// </summary>
	public class NLibraryViewStyleIconsAndDetailsCommand : NDiagramCheckButtonCommand
	{
		#region Constructors

		/// <summary>
		/// Constructor.
		/// </summary>
		public NLibraryViewStyleIconsAndDetailsCommand() : base(
		(int)DiagramCommandRange.LibraryBrowserViewStyle, (int)DiagramImage.Library_ViewDetails, "Icons and Details", "Icons and Details")
		{
		}

		#endregion

		#region Properties

		/// <summary>
		/// Gets a value indicating whether this instance is enabled.
		/// </summary>
		/// <value><c>true</c> if this instance is enabled; otherwise, <c>false</c>.</value>
		public override bool Enabled
		{
			get
			{
				// The command is enabled whenever a library browser is attached, whatever its
				// current view style.
				if(m_Commander == null || m_Commander.m_LibraryBrowser == null)
					return false;

				return true;
			}
		}

		/// <summary>
		/// Gets a value indicating whether this instance is checked.
		/// </summary>
		/// <value><c>true</c> if this instance is checked; otherwise, <c>false</c>.</value>
		public override bool Checked
		{
			get
			{
				if(m_Commander == null)
					return false;

				NLibraryBrowser libraryBrowser = m_Commander.m_LibraryBrowser;
				if(libraryBrowser == null)
					return false;

				// This is checked only while the browser shows the icons and details style.
				return libraryBrowser.ViewStyle == LibraryViewStyle.IconsAndDetails;
			}
		}

		#endregion

		#region Functionality

		/// <summary>
		/// Executes this instance.
		/// </summary>
		public override void Execute()
		{
			if(m_Commander == null)
				return;

			NLibraryBrowser libraryBrowser = m_Commander.m_LibraryBrowser;
			if(libraryBrowser == null)
				return;

			// The style is set directly, and the browser's own refresh shows the change.
			libraryBrowser.ViewStyle = LibraryViewStyle.IconsAndDetails;
		}

		#endregion
	}

	/// <summary>
	/// Class NMakeSameHeightCommand.
	/// </summary>
	public class NMakeSameHeightCommand : NBatchButtonCommand
	{
		#region Constructors

		/// <summary>
		/// Constructor.
		/// </summary>
		public NMakeSameHeightCommand() : base(
		(int)DiagramCommandRange.BatchMakeSameHeight, (int)DiagramImage.MakeSameHeight, "Make same height", "Make same height")
		{
		}

		#endregion

		#region Functionality

		/// <summary>
		/// Executes this instance.
		/// </summary>
		public override void Execute()
		{
			if(m_Commander == null)
				return;

			// Both the document and the view must be present. Without them there is no selection
			// to resize.
			NDrawingDocument diagramDocument = m_Commander.Document;
			NDrawingView diagramView = (NDrawingView)m_Commander.m_View;

			if(diagramDocument == null || diagramView == null)
				return;

			// make same height
			NTransactionResult result = diagramView.Selection.BatchLayout.MakeSameHeight(diagramView.Selection.AnchorNode, false);

			// process the transaction result
			diagramView.ProcessTransactionResult(result);
		}
		#endregion

		#region Overrides

		/// <summary>
		/// Determines whether this instance is enabled
		/// </summary>
		/// <returns>
		/// 	<c>true</c> if this instance is enabled; otherwise, <c>false</c>.
		/// </returns>
		protected override bool IsEnabled()
		{
			NDrawingView diagramView = (NDrawingView)m_Commander.m_View;
			return diagramView.Selection.BatchLayout.CanMakeSameHeight(diagramView.Selection.AnchorNode, false);
		}
		#endregion
	}

	/// <summary>
	/// Class NAlignTextTopCommand.
	/// </summary>
	public class NAlignTextTopCommand : NDiagramCheckButtonCommand
	{
		#region Constructors

		/// <summary>
		/// Constructor.
		/// </summary>
		public NAlignTextTopCommand() : base(
		(int)DiagramCommandRange.BatchFormat, (int)DiagramImage.AlignTextTop, "Align text top", "Align text top")
		{
		}

		#endregion

		#region Properties

		/// <summary>
		/// Gets a value indicating whether this instance is enabled.
		/// </summary>
		/// <value><c>true</c> if this instance is enabled; otherwise, <c>false</c>.</value>
		public override bool Enabled
		{
			get
			{
				// Enabled depends only on a document being present. Whether a styleable anchor
				// exists is checked separately in Checked and in Execute.
				if(m_Commander == null || m_Commander.Document == null)
					return false;

				return true;
			}
		}

		/// <summary>
		/// Gets a value indicating whether this instance is checked.
		/// </summary>
		/// <value><c>true</c> if this instance is checked; otherwise, <c>false</c>.</value>
		public override bool Checked
		{
			get
			{
				if(m_Commander == null)
					return false;

				INStyleable styleable = m_Commander.GetAnchorStyleable();

				if(styleable == null)
					return false;
				
				// The composed text style is used for the check, so the alignment may come from an
				// inherited style rather than the anchor's own style.
				NTextStyle textStyle = styleable.ComposeTextStyle();
				if(textStyle == null)
					return false;

				return textStyle.StringFormatStyle.VertAlign == VertAlign.Top;
			}
		}

		#endregion

		#region Functionality

		/// <summary>
		/// Executes this instance.
		/// </summary>
		public override void Execute()
		{
			if(m_Commander == null)
				return;

			INStyleable anchorStyleable = null;
			NBatchFormat format = null;
			// Execute stops when there is no anchor styleable or batch format to apply the
			// alignment to.
			if(!m_Commander.GetAnchorStyleableAndBatchFormat(out anchorStyleable, out format))
				return;

			NTransactionResult result = format.AlignTextVertically(VertAlign.Top, false);
			// The result is processed by the drawing view, even though the format was obtained
			// from the commander.
			m_Commander.m_View.ProcessTransactionResult(result);
		}
		#endregion
	}

	/// <summary>
	/// Class NAlignTextRightCommand.
	/// </summary>
	public class NAlignTextRightCommand : NDiagramCheckButtonCommand
	{
		#region Constructors

		/// <summary>
		/// Constructor.
		/// </summary>
		public NAlignTextRightCommand() : base(
		(int)DiagramCommandRange.BatchFormat, (int)DiagramImage.AlignTextRight, "Align text right", "Align text right")
		{
		}

		#endregion

		#region Properties

		/// <summary>
		/// Gets a value indicating whether this instance is enabled.
		/// </summary>
		/// <value><c>true</c> if this instance is enabled; otherwise, <c>false</c>.</value>
		public override bool Enabled
		{
			get
			{
				// The enabled rule is the same as for Align text top: only a document is required.
				if(m_Commander == null || m_Commander.Document == null)
					return false;

				return true;
			}
		}

		/// <summary>
		/// Gets a value indicating whether this instance is checked.
		/// </summary>
		/// <value><c>true</c> if this instance is checked; otherwise, <c>false</c>.</value>
		public override bool Checked
		{
			get
			{
				if(m_Commander == null)
					return false;

				INStyleable styleable = m_Commander.GetAnchorStyleable();

				if(styleable == null)
					return false;
				
				NTextStyle textStyle = styleable.ComposeTextStyle();
				if(textStyle == null)
					return false;

				// Only right horizontal alignment counts as checked. Vertical alignment is
				// ignored.
				return textStyle.StringFormatStyle.HorzAlign == HorzAlign.Right;
			}
		}

		#endregion

		#region Functionality

		/// <summary>
		/// Executes this instance.
		/// </summary>
		public override void Execute()
		{
			if(m_Commander == null)
				return;

			INStyleable anchorStyleable = null;
			NBatchFormat format = null;
			// This command needs an anchor styleable and a batch format, just like the vertical
			// alignment command.
			if(!m_Commander.GetAnchorStyleableAndBatchFormat(out anchorStyleable, out format))
				return;

			NTransactionResult result = format.AlignTextHorizontally(HorzAlign.Right, false);
			m_Commander.m_View.ProcessTransactionResult(result);
		}

		#endregion
	}

	/// <summary>
	/// Class NCutCommand.
	/// </summary>
	public class NCutCommand : NDiagramButtonCommand
	{
		#region Constructors

		/// <summary>
		/// Constructor.
		/// </summary>
		public NCutCommand() : base(
		(int)DiagramCommandRange.EditCut, (int)DiagramImage.Cut, "Cut", "Cut", new NShortcut(Keys.X, Keys.Control))
		{
		}

		#endregion

		#region Properties

		/// <summary>
		/// Gets a value indicating whether this instance is enabled.
		/// </summary>
		/// <value><c>true</c> if this instance is enabled; otherwise, <c>false</c>.</value>
		public override bool Enabled
		{
			get
			{
				if(m_Commander == null)
					return false;

				// Cut acts on whichever view has focus, which is not necessarily the drawing view.
				NView view = m_Commander.GetFocusedView();
				if(view == null)
					return false;

				// Enabled is re-evaluated against the focused view's current selection each time
				// it is read.
				return view.CanCut(view.Selection.Nodes);
			}
		}

		#endregion

		#region Functionality

		/// <summary>
		/// Executes this instance.
		/// </summary>
		public override void Execute()
		{
			if(m_Commander == null)
				return;

			NView view = m_Commander.GetFocusedView();
			if(view == null)
				return;

			// The same focused view and selection that decided Enabled are cut here.
			view.Cut(view.Selection.Nodes);
		}

		#endregion
	}

	/// <summary>
	/// Class NSetViewLayoutToStretchToHeightCommand.
	/// </summary>
	public class NSetViewLayoutToStretchToHeightCommand : NDiagramCheckButtonCommand
	{
		#region Constructors

		/// <summary>
		/// Constructor.
		/// </summary>
		public NSetViewLayoutToStretchToHeightCommand() : base(
		(int)DiagramCommandRange.ViewLayout, (int)DiagramImage.StretchToHeight, "Stretch to height", "Stretch to height")
		{
		}

		#endregion

		#region Properties

		/// <summary>
		/// Gets a value indicating whether this instance is enabled.
		/// </summary>
		/// <value><c>true</c> if this instance is enabled; otherwise, <c>false</c>.</value>
		public override bool Enabled
		{
			get
			{
				// The command is enabled whenever a drawing view is attached.
				if(m_Commander == null || m_Commander.m_View == null)
					return false;

				return true;
			}
		}

		/// <summary>
		/// Gets a value indicating whether this instance is checked.
		/// </summary>
		/// <value><c>true</c> if this instance is checked; otherwise, <c>false</c>.</value>
		public override bool Checked
		{
			get
			{
				if(m_Commander == null)
					return false;

				NDrawingView diagramView = m_Commander.m_View;
				if(diagramView == null)
					return false;

				// This is checked only while the view uses the stretch to height layout.
				return diagramView.ViewLayout == ViewLayout.StretchToHeight;
			}
		}

		#endregion

		#region Functionality

		/// <summary>
		/// Executes this instance.
		/// </summary>
		public override void Execute()
		{
			if(m_Commander == null)
				return;

			NDrawingView diagramView = m_Commander.m_View;
			if(diagramView == null)
				return;

			// set view layout
			diagramView.ViewLayout = ViewLayout.StretchToHeight;

			// refresh
			diagramView.SmartRefresh();
		}

		#endregion
	}

	#endregion
}

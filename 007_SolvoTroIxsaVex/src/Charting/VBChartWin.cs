/*
 * Hosts a Chart object inside a Windows Forms UserControl. Mouse, paint, resize and initialization
 * calls go to the Chart, and the Chart's mouse events come back out as the control's own events
 * with the control as sender. The constructor creates the Chart and validates the license, and
 * only on success builds the designer menu items and wires the Chart's events. If validation
 * fails, theChart stays null, the handlers return early and OnPaint draws a red notice. On Load
 * and Resize, a Chart whose Size is still -1 by -1 gets two default series and a styled grid and
 * is then fitted to the control, while hovering shows Save, Copy and Print buttons that a 500 ms
 * timer hides once the mouse leaves.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using System.Data;
using System.Collections;
using System.ComponentModel;
using System.Security.Permissions;
using Microsoft.Win32;
using SolvoTro.IxsaVex.FastConvert;
using SolvoTro.IxsaVex.SeriesData;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// <para>This is the .Net Chart Control for the Windows Form design surface.</para>
	/// <para>Date Created: 2002/07/08</para>
	/// </summary>
	[ToolboxBitmap(typeof(SolvoTro.IxsaVex.Charting.VBChartWin), "IxsaVexWinChart.bmp"),
	Designer(typeof(SolvoTro.IxsaVex.Charting.WinChartDesigner)),
	DefaultProperty("Chart"), 
	LicenseProvider(typeof(GSTLicenseProvider)), 
	System.ComponentModel.Design.Serialization.DesignerSerializer
		(typeof(SolvoTro.IxsaVex.Charting.WinChartSerializer),typeof(System.ComponentModel.Design.Serialization.CodeDomSerializer))
	]
	public class VBChartWin : System.Windows.Forms.UserControl , System.ComponentModel.ISupportInitialize
	{
		#region Mouse Events Delegates
		/// <summary>Delegate for shortcut menu events.</summary>
		protected void HandleContextMenu(object sender, EventArgs e)
		{
			// Runs on every Popup of the shortcut menu, so the item list is rebuilt each time the
			// menu opens. It returns at once when license validation left theChart null.
			if( theChart == null ) return;
			// Items can only be added to an existing menu, so an empty one is supplied when none
			// is set.
			if( this.ContextMenu == null)
			{
				this.ContextMenu = new ContextMenu();
			}
			// In design time the menu is cleared and refilled with the five designer entries in a
			// fixed order: wizard, chart designer, layout, style, template selector.
			if( this.InDesignTime )
			{
				this.ContextMenu.MenuItems.Clear();
				this.ContextMenu.MenuItems.Add(this.menuItemWizard);
				this.ContextMenu.MenuItems.Add(this.menuItemChartDesigner);
				this.ContextMenu.MenuItems.Add(this.menuItemLayoutDesigner);
				this.ContextMenu.MenuItems.Add(this.menuItemStyleDesigner);
				this.ContextMenu.MenuItems.Add(this.menuItemTemplateSelector);
			}
			else
			{
				// The two modes that swap in another menu object keep its items as they are. Every
				// other mode starts from an empty list before the switch adds its entries.
				if ((this.Chart.RunTimeProperties.ContextMenuItems != ContextMenuItem.EnableFormContextMenu) && (this.Chart.RunTimeProperties.ContextMenuItems != ContextMenuItem.AlternateContextMenu))
				{
					this.ContextMenu.MenuItems.Clear();
				}
				// Example: ContextMenuItems == Both yields Property Window then Property Pages.
				// None leaves the just-cleared menu empty, so the popup shows no items.
				switch(this.Chart.RunTimeProperties.ContextMenuItems)
				{	
					case ContextMenuItem.Both:
						this.ContextMenu.MenuItems.Add(this.menuItemPropertyWindow);
						this.ContextMenu.MenuItems.Add(this.menuItemPropertyPages);
						break;
					case ContextMenuItem.PropertyPages:
						this.ContextMenu.MenuItems.Add(this.menuItemPropertyPages);
						break;
					case ContextMenuItem.PropertyWindow:
						this.ContextMenu.MenuItems.Add(this.menuItemPropertyWindow);
						break;
					case ContextMenuItem.AlternateContextMenu:
						// Replaces the control's menu object itself instead of adding items. While
						// AlternateContextMenu has not been set, this assigns its default of null.
						this.ContextMenu = this.AlternateContextMenu;
						break;
					case ContextMenuItem.EnableFormContextMenu:
						// Takes the menu of the form that contains this control.
						this.ContextMenu = FindForm().ContextMenu;
						break;
					case SolvoTro.IxsaVex.Charting.ContextMenuItem.None:
						break;
					default:
						break;
				}
			}
		}
		/// <summary>
		/// Same sequence for every designer dialog below: clear the Chart's object selection, show
		/// the modal dialog on the live Chart, and on OK ask the attached control designer to mark
		/// all properties dirty so the design surface picks up the edits.
		/// </summary>
		private void HandleLayoutDesigner(object sender, EventArgs e)
		{
			if(this.theChart == null)
				return;
			this.Chart.UnselectChartObject(true);
			SolvoTro.IxsaVex.Designer.ChartLayoutDesigner dlg = new SolvoTro.IxsaVex.Designer.ChartLayoutDesigner(this.Chart);
			if( DialogResult.OK == dlg.ShowDialog() )
			{
				// controlDesigner stays null until another class sets it. When it is null the
				// Chart still keeps the dialog's changes, but nothing is marked dirty.
				if(controlDesigner != null)
					controlDesigner.MakeAllPropertiesDirty();
			}
		}

		/// <summary>
		/// Template selector variant of the dialog sequence above.
		/// </summary>
		private void HandleTemplateSelector(object sender, EventArgs e)
		{
			if(this.theChart == null)
				return;
			this.Chart.UnselectChartObject(true);
			SolvoTro.IxsaVex.Designer.ChartTemplateSelector dlg = new SolvoTro.IxsaVex.Designer.ChartTemplateSelector(this.Chart);
			if( DialogResult.OK == dlg.ShowDialog() )
			{
				if(controlDesigner != null)
					controlDesigner.MakeAllPropertiesDirty();
			}
		}

		/// <summary>
		/// Wizard variant of the dialog sequence, wrapped so that any exception from creating or
		/// showing the wizard is caught and discarded.
		/// </summary>
		private void HandleWizard(object sender, EventArgs e)
		{
			if(this.theChart == null)
				return;
			this.Chart.UnselectChartObject(true);
			try
			{
				SolvoTro.IxsaVex.Designer.VBChartWizard dlg = new SolvoTro.IxsaVex.Designer.VBChartWizard(this.Chart);
				if( DialogResult.OK == dlg.ShowDialog() )
				{
					if(controlDesigner != null)
						controlDesigner.MakeAllPropertiesDirty();
				}
			}
			catch(System.IO.FileNotFoundException fe)
			{
				// Both file-name comparisons lead to empty branches, so every
				// FileNotFoundException ends here without effect, whatever file it names.
				if(fe.FileName.Substring(0,"IxsaVexWizard".Length).ToUpper() == "IxsaVexWizard".ToUpper())
				{

				}
				else if(fe.FileName.Substring(0, "VBChartWizard".Length).ToUpper() == "VBChartWizard".ToUpper())
				{

				}
			}
			catch(Exception)
			{

			}
		}

		/// <summary>
		/// Style designer variant of the same clear, show and mark-dirty sequence.
		/// </summary>
		private void HandleStyleDesigner(object sender, EventArgs e)
		{
			if(this.theChart == null)
				return;
			this.Chart.UnselectChartObject(true);
			SolvoTro.IxsaVex.Designer.ChartStyleDesigner dlg = new SolvoTro.IxsaVex.Designer.ChartStyleDesigner(this.Chart);
			if( DialogResult.OK == dlg.ShowDialog() )
			{
				if(controlDesigner != null)
					controlDesigner.MakeAllPropertiesDirty();
			}
		}

		/// <summary>
		/// Chart designer variant of the same sequence used by the other designer dialogs.
		/// </summary>
		private void HandleChartDesigner(object sender, EventArgs e)
		{
			if(this.theChart == null)
				return;
			this.Chart.UnselectChartObject(true);
			SolvoTro.IxsaVex.Designer.ChartStartupDesigner dlg = new SolvoTro.IxsaVex.Designer.ChartStartupDesigner(this.Chart);
			if( DialogResult.OK == dlg.ShowDialog() )
			{
				if(controlDesigner != null)
					controlDesigner.MakeAllPropertiesDirty();
			}
		}

		/// <summary>
		/// Property Window entry. It passes this control to the Chart's property window call and
		/// marks nothing dirty.
		/// </summary>
		private void HandleChartProperties(object sender, EventArgs e)
		{
			if (this.theChart == null)
				return;
			this.Chart.DisplayChartPropertyWindow(this);
		}

		/// <summary>
		/// Property Pages entry. It passes the cached design-time flag rather than the control.
		/// </summary>
		private void HandleChartPropertySheet(object sender, EventArgs e)
		{
			if (this.theChart == null)
				return;
			this.Chart.DisplayChartPropertySheet(inDesignTime);
		}
		#endregion/////////////////////////////////////////////////

		/// <summary>
		/// Clears the Chart's selection only while the component sits on a design surface. At run
		/// time it does nothing.
		/// </summary>
		internal void UnselectObjects()
		{
			if(this.DesignMode)
				this.Chart.UnselectChartObject(true);
		}

		/// <summary>
		/// Backing fields for the Chart category properties below. They are internal, so other
		/// types in this assembly can read and set them without going through the properties.
		/// </summary>
		internal bool propEnableSaveButton = true;
		internal bool propEnablePrintButton = true;
		internal bool propEnableCopyButton = true;
		internal bool propEnableDesignTimeDragResize = true;
		internal bool propAutoSizeChartObjects = false;
		internal bool propLockChartObjects = false;
		internal bool propMouseHoverReFire = false;
		/// <summary>
		/// Menu swapped in when ContextMenuItems is AlternateContextMenu; it is null by default.
		/// </summary>
		internal ContextMenu propAltContextMenu = null;
		/// <summary>
		/// Kept from a successful validation and released in Dispose.
		/// </summary>
		private GSTLicense license = null;
		/// <summary>
		/// Becomes null after a failed license check, or when Load finds the design host is not
		/// VB.NET. The mouse, load, resize and menu handlers return early when it is null.
		/// </summary>
		private SolvoTro.IxsaVex.Charting.Chart theChart = null;
		/// <summary>
		/// Set through InDesignTime. It chooses the design-time menu in HandleContextMenu and
		/// allows the first-run wizard in Load.
		/// </summary>
		private bool inDesignTime = false;
		/// <summary>
		/// Set only when InitDefaultSeries builds the starting chart. Load reads it to decide
		/// whether to offer the wizard.
		/// </summary>
		private bool firstTimeChartCreation = false;
		/// <summary>
		/// Attached designer. It receives MakeAllPropertiesDirty after a dialog closes with OK, and
		/// the drag-box flag from EnableDesignTimeDragResize.
		/// </summary>
		internal SolvoTro.IxsaVex.Charting.WinChartDesigner controlDesigner = null;
		private MenuItem menuItemPropertyWindow = null;
		private MenuItem menuItemPropertyPages = null;
		private MenuItem menuItemLayoutDesigner = null;
		private MenuItem menuItemChartDesigner = null;
		private MenuItem menuItemStyleDesigner = null;
		private MenuItem menuItemTemplateSelector = null;
		private MenuItem menuItemWizard = null;
		internal bool UsingParentContextMenuOnInit = false;
		internal bool UsingBaseContextMenuOnInit = false;

		private System.ComponentModel.IContainer components;
		private System.Windows.Forms.Button printChart;
		private System.Windows.Forms.ImageList imageList;
		private System.Windows.Forms.Button copyChart;
		private System.Windows.Forms.ToolTip toolTip;
		private System.Windows.Forms.Button saveChart;
		/// <summary>
		/// Fires every 500 ms on the UI thread, because SynchronizingObject is this control, to
		/// hide the pop-up buttons once the mouse has left.
		/// </summary>
		private System.Timers.Timer timerPopups;
		/// <summary>
		/// Pixel gap between the pop-up buttons and the control's top and right edges.
		/// </summary>
		private static int popupButtonOffset = 8;

		/// <summary>
		/// The Chart's events are raised again through these delegates with this control as sender,
		/// so subscribers never see the inner Chart as the source.
		/// </summary>
		public delegate void ChartMouseEventHandler(object sender,ChartMouseEventArgs e);
		public delegate void ChartMarkerEventHandler(object sender,MarkerMouseEventArgs e);
		/// <summary>
		/// Occurs when the mouse is clicked in the chart control.
		/// </summary>
		[Category("Chart Events"),
		Description("Event when mouse is clicked in the chart control."),
		Browsable(true)]
		public event VBChartWin.ChartMouseEventHandler MouseClickChartEvent;
		
		/// <summary>
		/// Occurs when the mouse is moved in the chart control.
		/// </summary>
		[Category("Chart Events"),
		Description("Event when mouse is moved in the chart control."),
		Browsable(true)]
		public event VBChartWin.ChartMouseEventHandler MouseMoveChartEvent;
		
		/// <summary>
		/// Occurs when the mouse cursor hovers over the chart control.
		/// </summary>
		[Category("Chart Events"),
		Description("Event when mouse hovers in the chart control."),
		Browsable(true)]
		public event VBChartWin.ChartMouseEventHandler MouseHoverChartEvent;
		
		/// <summary>
		/// Occurs when the mouse wheel is scrolled within the chart control.
		/// </summary>
		[Category("Chart Events"),
		Description("Event when mouse wheel is used in the chart control."),
		Browsable(true)]
		public event VBChartWin.ChartMouseEventHandler MouseWheelChartEvent;
		
		/// <summary>
		/// Occurs when a marker of the chart control is clicked by the mouse.
		/// </summary>
		[Category("Chart Events"),
		Description("Event when mouse is clicked on a marker."),
		Browsable(true)]
		public event VBChartWin.ChartMarkerEventHandler MouseClickMarkerEvent;
		
		/// <summary>
		/// Occurs when the mouse cursor is moved over a marker of the chart control.
		/// </summary>
		[Category("Chart Events"),
		Description("Event when mouse is moved on a marker."),
		Browsable(true)]
		public event VBChartWin.ChartMarkerEventHandler MouseMoveMarkerEvent;
		
		/// <summary>
		/// Occurs when the mouse cursor hovers over a marker of the chart control.
		/// </summary>
		[Category("Chart Events"),
		Description("Event when mouse hovers on a marker."),
		Browsable(true)]
		public event VBChartWin.ChartMarkerEventHandler MouseHoverMarkerEvent;
		
		/// <summary>
		/// Occurs when the mouse wheel is thumbed within a marker.
		/// </summary>
		[Category("Chart Events"),
		Description("Event when mouse wheel is thumbed on a marker."),
		Browsable(true)]
		public event VBChartWin.ChartMarkerEventHandler MouseWheelMarkerEvent;

		#region Public Properties
		/// <summary>
		/// Reads always return Transparent, and any assigned color is stored as Transparent. The
		/// SupportsTransparentBackColor style set in the constructor lets the base control accept
		/// that value.
		/// </summary>
		[Browsable(false),
		Category("Appearance")]
		public override System.Drawing.Color BackColor
		{
			get
			{
				return System.Drawing.Color.Transparent;
			}
			set
			{
				base.BackColor = Color.Transparent;
			}
		}

		[Browsable(false)]
		public override Image BackgroundImage
		{
			get { return base.BackgroundImage; }
			set { base.BackgroundImage = value; }
		}

		/// <summary>
		/// Only the getter is overridden, so an assignment still reaches the base setter, but reads
		/// always return White.
		/// </summary>
		[ Browsable(false)]
		public override System.Drawing.Color ForeColor
		{
			get
			{
				return System.Drawing.Color.White;
			}
		}

		[ Browsable(false)]
		public override System.Drawing.Font Font
		{
			get
			{				
				return base.Font;
			}
			set
			{
				base.Font = value;
			}
		}

		/// <summary>
		/// Only the getter is overridden here and in AllowDrop. Reads return the base value, and
		/// assignments still go to the base setter.
		/// </summary>
		[ Browsable(false)]
		public override System.Windows.Forms.Cursor Cursor
		{
			get
			{
				return base.Cursor;
			}
		}

		[ Browsable(false)]
		public override System.Windows.Forms.RightToLeft RightToLeft
		{
			get
			{				
				return base.RightToLeft;
			}
			set
			{
				base.RightToLeft = value;
			}
		}

		[ Browsable(false)]
		public override bool AllowDrop
		{
			get
			{
				return base.AllowDrop;
			}
		}

		/// <summary>
		/// Declared without override, so this member hides the base ImeMode only when code uses a
		/// VBChartWin reference.
		/// </summary>
		[ Browsable(false)]
		public System.Windows.Forms.ImeMode ImeMode
		{
			get
			{
				return base.ImeMode;
			}
			set
			{
				base.ImeMode = value;
			}
		}

		/// <summary>
		/// Hides the base DataBindings from the property grid. It still returns the base
		/// collection.
		/// </summary>
		[ Browsable(false)]
		public System.Windows.Forms.ControlBindingsCollection DataBindings
		{
			get
			{				
				return base.DataBindings;
			}
		}

		/// <summary>
		/// Hides the base Tag with a Control-typed getter that always returns null. Reads through a
		/// Control reference still reach the base Tag value.
		/// </summary>
		[ Browsable(false)]
		public System.Windows.Forms.Control Tag
		{
			get
			{
				return null;
			}
		}

		[ Browsable(false),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public bool InDesignTime
		{
			get
			{
				return this.inDesignTime;
			}
			// Besides storing the flag, the setter copies it to Chart.AutoInvalidate whenever a
			// Chart exists. Before a Chart exists, only the field changes.
			set
			{
				inDesignTime = value;
				if(this.theChart != null)
				{
					this.Chart.AutoInvalidate = inDesignTime;
				}
			}
		}

		// Chart control specific design time properties
		[Category("Chart"),
		Description("Specifies whether or not to enable pop up Save Chart to File button."),
		DefaultValue(true),
		Browsable(true),
		NotifyParentProperty(true),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
		public bool EnableSaveButton
		{
			get
			{
				return this.propEnableSaveButton;
			}
			set
			{
				this.propEnableSaveButton = value;
			}
		}

		[Category("Chart"),
		Description("Specifies whether or not to enable pop up Print Chart button."),
		DefaultValue(true),
		Browsable(true),
		NotifyParentProperty(true),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
		public bool EnablePrintButton
		{
			get
			{
				return this.propEnablePrintButton;
			}
			set
			{
				this.propEnablePrintButton = value;
			}
		}

		[Category("Chart"),
		Description("Specifies whether or not to enable pop up Copy Chart to Clipboard button."),
		DefaultValue(true),
		Browsable(true),
		NotifyParentProperty(true),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
		public bool EnableCopyButton
		{
			get
			{
				return this.propEnableCopyButton;
			}
			set
			{
				this.propEnableCopyButton = value;
			}
		}

		[Category("Chart"),
		Description("Allows dragging and resizing the Grid, Title, Legend and Annotations in design-time."),
		DefaultValue(true),
		Browsable(true),
		NotifyParentProperty(true),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
		public bool EnableDesignTimeDragResize
		{
			get
			{
				return this.propEnableDesignTimeDragResize;
			}
			set
			{
				// Forwards the value to the designer's enableDragBox when a designer is attached.
				// Without a designer, only the field changes.
				if(this.controlDesigner != null)
				{
					this.controlDesigner.enableDragBox = value;
				}
				this.propEnableDesignTimeDragResize = value;
			}
		}

		[Category("Chart"),
		Description("Expand to see all of the Graphic Server Chart options"),
		Browsable(true),
		Editor(typeof(PropDialogEditor), typeof(System.Drawing.Design.UITypeEditor)),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Content),
		ReadOnly(true)]
		public Chart Chart
		{
			get
			{
				return this.theChart;
			}
		}

		/// <summary>
		/// Read by the Resize handler: when true, chart objects are resized and repositioned from
		/// the old Chart size to the new one. The setter also copies the value to the Chart's
		/// disableAnchoring.
		/// </summary>
		[Category("Chart"),
		Description("Set to false to turn off auto resizing of internal chart objects."),
		DefaultValue(false),
		Browsable(false)]
		public bool AutoSizeChartObjects
		{
			get
			{
				return propAutoSizeChartObjects;
			}
			set
			{
				propAutoSizeChartObjects = value;
				theChart.disableAnchoring = value;
			}
		}

		[Category("Chart"),
		Description("If true this property disables design-time and run-time click and drag of chart objects."),
		DefaultValue(false),
		Browsable(true)]
		public bool LockChartObjects
		{
			get
			{
				return propLockChartObjects;
			}
			set
			{
				// Clears any selection first. It then makes the grid, legend, title and each
				// annotation now in AnnotationList unselectable when true, or selectable again
				// when false. Annotations added later are not changed by this setter.
				propLockChartObjects = value;
				if(this.Chart != null)
				{
					this.Chart.UnselectChartObject(true);
					this.Chart.Grid.IsSelectable 		= !value;
					this.Chart.Legend.IsSelectable 		= !value;
					this.Chart.ChartTitle.IsSelectable 	= !value;
					foreach(Annotation a in this.Chart.AnnotationList)
					{
						a.IsSelectable = !value;
					}
				}
			}
		}

		[Category("Chart"),
		Description("Enables all MouseHover events to keep firing as long as the mouse hovers over the chart control."),
		DefaultValue(false),
		Browsable(true),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Content)
		]
		public bool MouseHoverReFire
		{
			// Read by the MouseHover handler to decide whether to re-arm hover tracking after each
			// hover.
			get
			{
				return this.propMouseHoverReFire;
			}
			set
			{
				this.propMouseHoverReFire = value;
			}
		}

		[Category("Behavior"),
		Description("Set to own Context Menu and enable using Chart.RunTimeProperties.ContextMenuItems"),
		Browsable(true)]
		public ContextMenu AlternateContextMenu
		{
			// Only used when the Chart's ContextMenuItems is AlternateContextMenu. OnCreateControl
			// and HandleContextMenu then install it as the control's menu.
			get
			{
				return this.propAltContextMenu;
			}
			set
			{
				this.propAltContextMenu = value;
			}
		}
		#endregion Public Properties

		/// <summary>
		/// <para>The default controls the initial visibility of the control</para>
		/// </summary>
		/// <value>The original size of the control when it's added to the form.</value>
		protected override System.Drawing.Size DefaultSize
		{
			// Initial size of a newly placed control. It matches the 600 by 400 that
			// InitializeComponent sets.
			get
			{
				return new System.Drawing.Size(600,400);
			}
		}
		/// <summary>
		/// <para>Method: VBChartWin()</para>
		/// <para>Description: Creates an instance of the charting control</para>
		/// <para>Created: 2002/07/08</para>
		/// </summary>
		public VBChartWin()
		{
			#region Licensing components
			// The Chart is created before the designer-generated setup. If licensing fails it is
			// discarded, and every later null check sees no Chart.
			theChart = new Chart();
			// This call is required by the Windows.Forms Designer.
			InitializeComponent();
			// Double-buffered user painting that redraws the whole control on each resize, with
			// transparent background colors allowed.
			this.SetStyle(ControlStyles.SupportsTransparentBackColor, true);
			this.SetStyle(ControlStyles.UserPaint, true);
			this.SetStyle(ControlStyles.DoubleBuffer, true);
			this.SetStyle(ControlStyles.AllPaintingInWmPaint, true);
			this.SetStyle(ControlStyles.ResizeRedraw, true);

			//Validate the license
			try
			{
				// LicenseManager.Validate throws when no valid license is found. The catch then
				// leaves theChart null and returns before any menu item or event hook exists.
				license = (GSTLicense)LicenseManager.Validate(typeof(VBChartWin), this);
			}
			catch
			{
				theChart = null;
				return;
			}
			#endregion

			// The menu items are created once and reused. HandleContextMenu re-adds them to the
			// menu on each popup.
			this.menuItemChartDesigner = new System.Windows.Forms.MenuItem("Chart Designer...", new System.EventHandler(this.HandleChartDesigner));
			this.menuItemLayoutDesigner = new System.Windows.Forms.MenuItem("Layout Designer...", new System.EventHandler(this.HandleLayoutDesigner));
			this.menuItemStyleDesigner = new System.Windows.Forms.MenuItem("Style Designer...", new System.EventHandler(this.HandleStyleDesigner));
			this.menuItemTemplateSelector = new System.Windows.Forms.MenuItem("Chart Template Selector...", new System.EventHandler(this.HandleTemplateSelector));
			this.menuItemPropertyWindow = new System.Windows.Forms.MenuItem("Chart Property Window...", new System.EventHandler(this.HandleChartProperties));
			this.menuItemPropertyPages = new System.Windows.Forms.MenuItem("Chart Property Pages...", new System.EventHandler(this.HandleChartPropertySheet));
			this.menuItemWizard = new System.Windows.Forms.MenuItem("Chart Wizard...", new System.EventHandler(this.HandleWizard));

            // The Popup handler needs a menu object to attach to, so an empty one is supplied if
            // none exists yet.
            if(this.ContextMenu == null)
            {
                this.ContextMenu = new ContextMenu();
            }
			try
			{
				this.ContextMenu.Popup += new EventHandler(HandleContextMenu);
			}
			catch(Exception EX)
			{
                // A failure to hook the popup is shown in a message box, and construction
                // continues.
                MessageBox.Show("Exception occurred in constructor VBChartWin(), ContextMenu.PopUp creation, Message: " + EX.Message.ToString());
			}

			// Chart change notifications repaint only the rectangle they report. The eight mouse
			// events are relayed out as this control's events, and template reads make the control
			// take the Chart's size.
			theChart.ChartChangedEvent += new Charting.Chart.ChartChangedEventHandler(InvalidateChart);
			theChart.MouseClickChartEvent += new Chart.ChartMouseEventHandler(HandleMouseClickChartEvent);
			theChart.MouseMoveChartEvent += new Chart.ChartMouseEventHandler(HandleMouseMoveChartEvent);
			theChart.MouseHoverChartEvent += new Chart.ChartMouseEventHandler(HandleMouseHoverChartEvent);
			theChart.MouseWheelChartEvent += new Chart.ChartMouseEventHandler(HandleMouseWheelChartEvent);
			theChart.MouseClickMarkerEvent += new Chart.ChartMarkerEventHandler(HandleMouseClickMarkerEvent);
			theChart.MouseMoveMarkerEvent += new Chart.ChartMarkerEventHandler(HandleMouseMoveMarkerEvent);
			theChart.MouseHoverMarkerEvent += new Chart.ChartMarkerEventHandler(HandleMouseHoverMarkerEvent);
			theChart.MouseWheelMarkerEvent += new Chart.ChartMarkerEventHandler(HandleMouseWheelMarkerEvent);
			theChart.ChartReadTemplateEvent += new Chart.ChartReadTemplateEventHandler(HandleReadTemplate);
		}
		/// <summary>
		/// <para>Method: BeginInit()</para>
		/// <para>Description: Called when the visual editor enters the Design-Time state event.</para>
		/// <para>Created: 2002/07/08</para>
		/// </summary>
		public void BeginInit()
		{
			// Forwards ISupportInitialize to the Chart, so designer property assignments are
			// bracketed there as well. It is skipped when licensing failed.
			if(theChart != null)
				theChart.BeginInit();
		}
		/// <summary>
		/// <para>Method: EndInit()</para>
		/// <para>Description: Called when the visual editor leaves the Design-Time state event.</para>
		/// <para>Created: 2002/07/08</para>
		/// </summary>
		public void EndInit()
		{		
			// Closes the bracket opened in BeginInit, on the Chart only.
			if(theChart != null)
				theChart.EndInit();
		}
		/// <summary>
		/// <para>Method: InitDefaultSeries()</para>
		/// <para>Description: Creates two default data series.</para>
		/// <para>Created: 2002/07/08</para>
		/// </summary>
		internal void InitDefaultSeries()
		{
			// Builds the starting chart only while both Chart dimensions are still -1. Otherwise
			// it returns without changes. Both Load and Resize call it, and the -1 by -1 check is
			// what decides whether it runs.
			if(theChart == null)
				return;

			if(theChart.Size.Width == -1)
				if(theChart.Size.Height == -1)
				{
					// Two series are added and then named through indexes 0 and 1, which exist
					// right after the two AddSeries calls.
					theChart.AddSeries();
					theChart.AddSeries();
					theChart.GetSeriesDrawing(0).SeriesName = "Series 1";
					theChart.GetSeriesDrawing(1).SeriesName = "Series 2";
					theChart.Legend.Border.BorderType = BorderType.Simple;
					theChart.Grid.Anchor = GSAnchorStyles.BottomLeftTopRight;
					theChart.Legend.Anchor = GSAnchorStyles.BottomTopRight;
					theChart.ChartTitle.Anchor = GSAnchorStyles.LeftTopRight;
					theChart.ChartTitle.TextFormat.HorizontalAlignment = StringAlignment.Center;
					theChart.ChartTitle.TextFormat.VerticalAlignment = StringAlignment.Center;

					//This is the new template
					theChart.Grid.AxisY.MajorTickCount = 5;
					theChart.Grid.AxisY.LabelFormatMask = "#0.";
					theChart.Grid.AxisX.majorTickInterval = 1.0;
					theChart.Grid.Axis3DX.majorTickInterval = 1.0;
					theChart.Grid.Axis3DY.MajorTickCount = 5;
					theChart.Grid.Axis3DY.LabelFormatMask = "#0.";

					// Each of the six cage walls repeats the same four settings: opaque white
					// interior, and light gray exterior at Transparency 65.
					theChart.Grid.Cage.Outline.Color = Color.FromArgb(228, 228, 228);

					theChart.Grid.Cage.WallBottom.InteriorBackground.Color = Color.White;
					theChart.Grid.Cage.WallBottom.InteriorBackground.Transparency = 0;
					theChart.Grid.Cage.WallBottom.ExteriorBackground.Color = Color.LightGray;
					theChart.Grid.Cage.WallBottom.ExteriorBackground.Transparency = 65;

					theChart.Grid.Cage.WallBack.InteriorBackground.Color = Color.White;
					theChart.Grid.Cage.WallBack.InteriorBackground.Transparency = 0;
					theChart.Grid.Cage.WallBack.ExteriorBackground.Color = Color.LightGray;
					theChart.Grid.Cage.WallBack.ExteriorBackground.Transparency = 65;
				
					theChart.Grid.Cage.WallRight.InteriorBackground.Color = Color.White;
					theChart.Grid.Cage.WallRight.InteriorBackground.Transparency = 0;
					theChart.Grid.Cage.WallRight.ExteriorBackground.Color = Color.LightGray;
					theChart.Grid.Cage.WallRight.ExteriorBackground.Transparency = 65;
				
					theChart.Grid.Cage.WallFront.InteriorBackground.Color = Color.White;
					theChart.Grid.Cage.WallFront.InteriorBackground.Transparency = 0;
					theChart.Grid.Cage.WallFront.ExteriorBackground.Color = Color.LightGray;
					theChart.Grid.Cage.WallFront.ExteriorBackground.Transparency = 65;
				
					theChart.Grid.Cage.WallLeft.InteriorBackground.Color = Color.White;
					theChart.Grid.Cage.WallLeft.InteriorBackground.Transparency = 0;
					theChart.Grid.Cage.WallLeft.ExteriorBackground.Color = Color.LightGray;
					theChart.Grid.Cage.WallLeft.ExteriorBackground.Transparency = 65;
				
					theChart.Grid.Cage.WallTop.InteriorBackground.Color = Color.White;
					theChart.Grid.Cage.WallTop.InteriorBackground.Transparency = 0;
					theChart.Grid.Cage.WallTop.ExteriorBackground.Color = Color.LightGray;
					theChart.Grid.Cage.WallTop.ExteriorBackground.Transparency = 65;

					// Recalculates once every default is in place. The flag then lets Load offer
					// the wizard on this first creation.
					theChart.ReconcileDataAndRecalc();
					firstTimeChartCreation = true;
				}
		}
		/// <summary>
		/// <para>Event: IxsaVexWinChart_Load()</para>
		/// <para>Description: Catches the Form Load event and loads custom data series from the</para>
		/// <para>    Windows.Form design-time model. Also inits the default two series if there 
		/// are no clients</para>
		/// <para>    added.</para>
		/// <para>Created: 2002/07/08</para>
		/// </summary>
		private void IxsaVexWinChart_Load(object sender, System.EventArgs e)
		{
			// Load order: check the design host, build defaults, apply stored custom data, fit
			// objects to the control, and finally run the wizard if allowed.
			if(theChart == null)
				return;
			// In design time, a host that UsingVBNet reports as not VB.NET drops the Chart,
			// leaving the control in its null-Chart state. An exception from that check is
			// ignored, and loading continues.
			if(this.InDesignTime)
			{
				try
				{
					bool inVB = SolvoTro.IxsaVex.DTEEnvironment.UsingVBNet();
					if(!inVB)
					{
						this.theChart = null;
						return;
					}
				}
				catch(Exception)
				{
				}
			}
			this.InitDefaultSeries();
			this.LoadCustomDataSeries();
			// A Chart still at -1 by -1 at this point is fitted to the control's current Size.
			if(theChart.Size.Width == -1)
				if(theChart.Size.Height == -1)
				{
					theChart.BestFitControlsInChart(this.Size);
				}
			
			// The wizard runs automatically only in design time, and only when InitDefaultSeries
			// built the defaults during this same load.
			if(this.InDesignTime && this.firstTimeChartCreation)
			{
				RegistryKey regKey = Registry.CurrentUser;
				// autoRun starts as true, and a registry value AutoRun under the current user's
				// ChartWizard key can override it. Example: a missing key, a missing value
				// (GetValue returns null, so ToString throws) or text other than true/false all
				// end with autoRun still true.
				bool autoRun = true;
				try
				{
					RegistryKey key = regKey.OpenSubKey(GlobalConstants.RegistryHKLMProductName + "ChartWizard\\");
					if(key != null)
					{
						autoRun = bool.Parse(key.GetValue("AutoRun").ToString().ToLower());
					}
				}
				catch
				{
				}

				try
				{
					if(autoRun)
					{
						SolvoTro.IxsaVex.Designer.VBChartWizard wizard = new SolvoTro.IxsaVex.Designer.VBChartWizard(this.Chart);
						wizard.DefaultLoad = true;
						// The first time a charting object is created, this will force a dialog on
						//  the user to bypass if they've already created a chart within this project.
						wizard.ShowDialog();
					}
				}
				catch(System.IO.FileNotFoundException fe)
				{
					// As in HandleWizard, the name checks have empty bodies, so any wizard error
					// ends here without effect.
					if(fe.FileName.Substring(0,"IxsaVexWizard".Length).ToUpper() == "IxsaVexWizard".ToUpper())
					{

					}
					else if(fe.FileName.Substring(0, "VBChartWizard".Length).ToUpper() == "VBChartWizard".ToUpper())
					{

					}
				}
				catch(Exception)
				{

				}
			}
		}
		/// <summary>
		/// <para>Method: OnCreateControl()</para>
		/// <para>Description: Called after the control has been created.</para>
		/// <para>Created: 2002/07/08</para>
		/// </summary>
		protected override void OnCreateControl()
		{
			// Applies the run-time menu choice when the control is created. Other modes keep the
			// menu set up in the constructor and rebuilt by HandleContextMenu.
			if(theChart != null)
			{
				switch(theChart.RunTimeProperties.ContextMenuItems)
				{
					case SolvoTro.IxsaVex.Charting.ContextMenuItem.EnableFormContextMenu:
						this.ContextMenu = FindForm().ContextMenu;
						break;
					case SolvoTro.IxsaVex.Charting.ContextMenuItem.AlternateContextMenu:
						this.ContextMenu = AlternateContextMenu;
						break;
					default:
						break;
				}
			}

			base.OnCreateControl();
		}
		/// <summary>
		/// <para>Event delegate: InvalidateChart()</para>
		/// <para>Description: Forces repainting of the control object.</para>
		/// <para>Created: 2002/07/08</para>
		/// </summary>
		internal void InvalidateChart(object sender, ChartChangedEventArgs eventArgs)
		{
			// Only a Chart sender triggers a repaint, and only of the rectangle carried in the
			// event args.
			if(sender is Chart)
			{
				this.Invalidate(eventArgs.InvalidateRect);
			}
		}

		/// <summary>
		/// After a template is read, the control takes the Chart's size and then repaints in full.
		/// Setting Size raises Resize, which writes this.Size back to Chart.Size, so both end up
		/// equal.
		/// </summary>
		internal void HandleReadTemplate(object sender, EventArgs eventArgs)
		{
			if(!this.Size.Equals(theChart.Size))
			{
				this.Size = theChart.Size;
			}
			this.Invalidate();
		}

		/// <summary>
		/// Each relay below swaps in this control as sender and passes the Chart's args through
		/// unchanged. When nobody has subscribed, the event is dropped.
		/// </summary>
		internal void HandleMouseClickChartEvent(object sender, ChartMouseEventArgs eventArgs)
		{
			//Propagate the mouse click
			if(MouseClickChartEvent != null)
				MouseClickChartEvent(this,eventArgs);
		}
		internal void HandleMouseMoveChartEvent(object sender, ChartMouseEventArgs eventArgs)
		{
			//Propagate the mouse move
			if(MouseMoveChartEvent != null)
				MouseMoveChartEvent(this,eventArgs);
		}
		internal void HandleMouseHoverChartEvent(object sender, ChartMouseEventArgs eventArgs)
		{
			//Propagate the mouse hover 
			if(MouseHoverChartEvent != null)
				MouseHoverChartEvent(this,eventArgs);
		}
		internal void HandleMouseWheelChartEvent(object sender, ChartMouseEventArgs eventArgs)
		{
			//Propagate the mouse wheel
			if(MouseWheelChartEvent != null)
				MouseWheelChartEvent(this,eventArgs);
		}
		internal void HandleMouseClickMarkerEvent(object sender, MarkerMouseEventArgs eventArgs)
		{
			//Propagate the mouse click
			if(MouseClickMarkerEvent != null)
				MouseClickMarkerEvent(this,eventArgs);
		}
		internal void HandleMouseMoveMarkerEvent(object sender, MarkerMouseEventArgs eventArgs)
		{
			//Propagate the mouse move
			if(MouseMoveMarkerEvent != null)
				MouseMoveMarkerEvent(this,eventArgs);
		}
		internal void HandleMouseHoverMarkerEvent(object sender, MarkerMouseEventArgs eventArgs)
		{
			//Propagate the mouse hover 
			if(MouseHoverMarkerEvent != null)
				MouseHoverMarkerEvent(this,eventArgs);
		}
		internal void HandleMouseWheelMarkerEvent(object sender, MarkerMouseEventArgs eventArgs)
		{
			//Propagate the mouse wheel
			if(MouseWheelMarkerEvent != null)
				MouseWheelMarkerEvent(this,eventArgs);
		}

		/// <summary>
		/// <para>Method: Dispose()</para>
		/// <para>Description: Called by designer when application deallocates resources.</para>
		/// <para>Created: 2002/07/08</para>
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			// The Chart events are unhooked with fresh delegates. Delegate removal matches by
			// target and method, so these remove the ones the constructor added.
			if( disposing )
			{
				if(theChart != null)
				{
					theChart.ChartChangedEvent -= new Charting.Chart.ChartChangedEventHandler(InvalidateChart);
					theChart.MouseClickChartEvent -= new Chart.ChartMouseEventHandler(HandleMouseClickChartEvent);
					theChart.MouseMoveChartEvent -= new Chart.ChartMouseEventHandler(HandleMouseMoveChartEvent);
					theChart.MouseHoverChartEvent -= new Chart.ChartMouseEventHandler(HandleMouseHoverChartEvent);
					theChart.MouseWheelChartEvent -= new Chart.ChartMouseEventHandler(HandleMouseWheelChartEvent);
					theChart.MouseClickMarkerEvent -= new Chart.ChartMarkerEventHandler(HandleMouseClickMarkerEvent);
					theChart.MouseMoveMarkerEvent -= new Chart.ChartMarkerEventHandler(HandleMouseMoveMarkerEvent);
					theChart.MouseHoverMarkerEvent -= new Chart.ChartMarkerEventHandler(HandleMouseHoverMarkerEvent);
					theChart.MouseWheelMarkerEvent -= new Chart.ChartMarkerEventHandler(HandleMouseWheelMarkerEvent);

					try
					{
						// In the two modes that swap in another menu, this.ContextMenu no longer
						// refers to the menu the constructor hooked, so removal is only tried for
						// the control's own menu.
						if((theChart.RunTimeProperties.ContextMenuItems != ContextMenuItem.AlternateContextMenu) && (theChart.RunTimeProperties.ContextMenuItems != ContextMenuItem.EnableFormContextMenu))
						{
							this.ContextMenu.Popup -= new EventHandler(HandleContextMenu);
						}
					}
					catch(Exception ex)
					{
						MessageBox.Show("Exception in SolvoTro Dispose(), Error with ContextMenu.Popup -= new EventHandler(HandleContextMenu), Message: " + ex.Message);
					}
				}

				// components owns the image list and tooltip. The license is disposed and then
				// cleared, so a second Dispose skips it.
				if( components != null )
					components.Dispose();
				if(license != null)
				{
					license.Dispose();
					license = null;
				}
			}
			base.Dispose (disposing);
		}
		/// <summary>
		/// Copies stored values into series by position: entry i of CustomDataList fills the Y
		/// values of series i, with point j taken from GetCustomData(j). Example: two entries of
		/// three values each write Y points 0 to 2 of series 0 and of series 1.
		/// </summary>
		private void LoadCustomDataSeries()
		{
			// Look through the collection for the data to load to the Chart
			if(theChart.CustomDataList.Count > 0)
			{
				for(int i = 0; i < theChart.CustomDataList.Count; ++i)
				{
					SolvoTro.IxsaVex.Charting.CustomData cd = (CustomData)theChart.CustomDataList[i];
					for(int j = 0; j < cd.Count; ++j)
					{
						( (SeriesDrawing) theChart.SeriesDrawingList[i]).GetSeries().SetValue(SeriesComponent.Y, j, cd.GetCustomData(j));
					}
				}
			}
			// Look through the collection and set the 
			// axes labels used by the chart
			if(theChart.CustomXLabelList.Count > 0)
			{
				// One label series is built from CustomXLabelList, and the same instance is
				// assigned to the X, 3D X, radar, funnel and pie axes.
				SolvoTro.IxsaVex.SeriesData.Series xlabels = new SolvoTro.IxsaVex.SeriesData.Series();
				for( int i = 0; i < theChart.CustomXLabelList.Count; ++i)
				{
					xlabels.SetValue(SeriesComponent.Label, i, theChart.CustomXLabelList.GetCustomData(i));
				}
				theChart.Grid.AxisX.LabelSeries = xlabels;
				theChart.Grid.Axis3DX.LabelSeries = xlabels;
				theChart.Grid.AxisRadar.LabelSeries = xlabels;
				theChart.Grid.AxisFunnel.LabelSeries = xlabels;
				theChart.Grid.AxisPie.LabelSeries = xlabels;
			}
			// Recalculates even when both lists are empty.
			theChart.ReconcileDataAndRecalc();
		}
		#region Component Designer generated code
		/// <summary>
		/// <para>Method: InitializeComponent()</para>
		/// <para>Description: Required method for Designer support - do not modify the contents of
		/// this method with the code editor.</para>
		/// <para>Created: 2002/07/08</para>
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			System.Resources.ResourceManager resources = new System.Resources.ResourceManager(typeof(SolvoTro.IxsaVex.Charting.VBChartWin));
			this.printChart = new System.Windows.Forms.Button();
			this.imageList = new System.Windows.Forms.ImageList(this.components);
			this.copyChart = new System.Windows.Forms.Button();
			this.toolTip = new System.Windows.Forms.ToolTip(this.components);
			this.saveChart = new System.Windows.Forms.Button();
			this.timerPopups = new System.Timers.Timer();
			((System.ComponentModel.ISupportInitialize)(this.timerPopups)).BeginInit();
			this.SuspendLayout();
			// 
			// printChart
			// 
			this.printChart.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
			this.printChart.BackColor = System.Drawing.SystemColors.Control;
			this.printChart.Image = ((System.Drawing.Bitmap)(resources.GetObject("printChart.Image")));
			this.printChart.ImageIndex = 0;
			this.printChart.ImageList = this.imageList;
			this.printChart.Location = new System.Drawing.Point(568, 4);
			this.printChart.Name = "printChart";
			this.printChart.Size = new System.Drawing.Size(26, 26);
			this.printChart.TabIndex = 0;
			this.toolTip.SetToolTip(this.printChart, "Print Chart");
			this.printChart.Visible = false;
			this.printChart.Click += new System.EventHandler(this.printChart_Click);
			// 
			// imageList
			// 
			this.imageList.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit;
			this.imageList.ImageSize = new System.Drawing.Size(16, 16);
			this.imageList.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imageList.ImageStream")));
			this.imageList.TransparentColor = System.Drawing.Color.Transparent;
			// 
			// copyChart
			// 
			this.copyChart.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
			this.copyChart.BackColor = System.Drawing.SystemColors.Control;
			this.copyChart.Image = ((System.Drawing.Bitmap)(resources.GetObject("copyChart.Image")));
			this.copyChart.ImageIndex = 1;
			this.copyChart.ImageList = this.imageList;
			this.copyChart.Location = new System.Drawing.Point(542, 4);
			this.copyChart.Name = "copyChart";
			this.copyChart.Size = new System.Drawing.Size(26, 26);
			this.copyChart.TabIndex = 1;
			this.toolTip.SetToolTip(this.copyChart, "Copy Chart to Clipboard");
			this.copyChart.Visible = false;
			this.copyChart.Click += new System.EventHandler(this.copyChart_Click);
			// 
			// saveChart
			// 
			this.saveChart.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
			this.saveChart.BackColor = System.Drawing.SystemColors.Control;
			this.saveChart.Image = ((System.Drawing.Bitmap)(resources.GetObject("saveChart.Image")));
			this.saveChart.ImageIndex = 2;
			this.saveChart.ImageList = this.imageList;
			this.saveChart.Location = new System.Drawing.Point(516, 4);
			this.saveChart.Name = "saveChart";
			this.saveChart.Size = new System.Drawing.Size(26, 26);
			this.saveChart.TabIndex = 2;
			this.toolTip.SetToolTip(this.saveChart, "Copy Chart to File");
			this.saveChart.Visible = false;
			this.saveChart.Click += new System.EventHandler(this.saveChart_Click);
			// 
			// timerPopups
			// 
			this.timerPopups.Interval = 500;
			this.timerPopups.SynchronizingObject = this;
			this.timerPopups.Elapsed += new System.Timers.ElapsedEventHandler(this.timerPopups_Elapsed);
			// 
			// VBChartWin
			// 
			this.Controls.Add(this.saveChart);
			this.Controls.Add(this.copyChart);
			this.Controls.Add(this.printChart);
			this.Name = "VBChartWin";
			this.Size = new System.Drawing.Size(600, 400);
			this.Resize += new System.EventHandler(this.IxsaVexWinChart_Resize);
			this.Load += new System.EventHandler(this.IxsaVexWinChart_Load);
			this.MouseUp += new System.Windows.Forms.MouseEventHandler(this.IxsaVexWinChart_MouseUp);
			this.MouseEnter += new System.EventHandler(this.IxsaVexWinChart_MouseEnter);
			this.MouseHover += new System.EventHandler(this.IxsaVexWinChart_MouseHover);
			this.MouseMove += new System.Windows.Forms.MouseEventHandler(this.IxsaVexWinChart_MouseMove);
			this.MouseWheel += new System.Windows.Forms.MouseEventHandler(this.IxsaVexWinChart_MouseWheel);
			this.MouseDown += new System.Windows.Forms.MouseEventHandler(this.IxsaVexWinChart_MouseDown);
			((System.ComponentModel.ISupportInitialize)(this.timerPopups)).EndInit();
			this.ResumeLayout(false);

		}
		#endregion
		#region Child Windows Message Hooking
		/// <summary>
		/// <para>Event: OnMouseDown()</para>
		/// <para>Description: Conditionally sets another control to focus in Design-Time.</para>
		/// <para>Created: 2002/07/08</para>
		/// </summary>
		protected override void OnMouseDown(MouseEventArgs e)
		{
			// In design time a mouse press makes this control the selected component in the host's
			// selection service, before normal mouse handling continues.
			if (this.DesignMode)
			{
				System.ComponentModel.Design.ISelectionService selectionService; 
				selectionService = (System.ComponentModel.Design.ISelectionService) GetService(typeof(System.ComponentModel.Design.ISelectionService));
				System.Collections.ArrayList selectedComponents = new System.Collections.ArrayList();
				selectedComponents.Add(this);
				selectionService.SetSelectedComponents(selectedComponents);
			}
			base.OnMouseDown(e);
		}
		/// <summary>
		/// <para>Event: MouseDown()</para>
		/// <para>Description: Captures the mouse and passes the mouse down on to the chart.</para>
		/// <para>Created: 2002/07/08</para>
		/// </summary>
		private void IxsaVexWinChart_MouseDown(object sender, System.Windows.Forms.MouseEventArgs e)
		{
			if(theChart == null)
				return;
			// Capture keeps MouseMove and MouseUp coming to this control while the button is held,
			// even outside its bounds. MouseUp releases the capture after forwarding.
			this.Capture = true;
			this.Chart.ctrlEvent_MouseDown(sender, e);
		}
		/// <summary>
		/// <para>Event: MouseMove()</para>
		/// <para>Description: </para>
		/// <para>Created: 2002/07/08</para>
		/// </summary>
		private void IxsaVexWinChart_MouseMove(object sender, System.Windows.Forms.MouseEventArgs e)
		{
			if(theChart == null)
				return;
			this.Chart.ctrlEvent_MouseMove(sender, e);
		}
		/// <summary>
		/// <para>Event: MouseUp()</para>
		/// <para>Description: </para>
		/// <para>Created: 2002/07/08</para>
		/// </summary>
		private void IxsaVexWinChart_MouseUp(object sender, System.Windows.Forms.MouseEventArgs e)
		{
			if(theChart == null)
				return;
			this.Chart.ctrlEvent_MouseUp(sender, e);
			this.Capture = false;
		}
		/// <summary>
		/// <para>Event: MouseHover()</para>
		/// <para>Description: </para>
		/// <para>Created: 2002/07/08</para>
		/// </summary>
		private void IxsaVexWinChart_MouseHover(object sender, System.EventArgs e)
		{
			if(theChart == null)
				return;
			// MouseHover carries no position. The screen cursor position is therefore converted to
			// client coordinates and wrapped in MouseEventArgs with no button, zero clicks and
			// zero wheel delta.
			Point ptMousePosition = System.Windows.Forms.Control.MousePosition;
			ptMousePosition = this.PointToClient(ptMousePosition);			
			MouseEventArgs mouse_args = new MouseEventArgs
				(
				MouseButtons.None,0,ptMousePosition.X, ptMousePosition.Y, 0);
			this.Chart.ctrlEvent_MouseHover(sender, mouse_args);
			// ResetMouseEventArgs re-arms the base control's hover tracking, so another MouseHover
			// can fire without the mouse leaving. This happens only when a Chart or marker hover
			// event is enabled.
			if(this.MouseHoverReFire)
			{
				if( (this.Chart.ChartEventsToEnable.EnableMarkerMouseHoverEvent) || (this.Chart.ChartEventsToEnable.EnableChartMouseHoverEvent) )
				{
					this.ResetMouseEventArgs();
				}
			}
		}
		/// <summary>
		/// <para>Event: MouseWheel()</para>
		/// <para>Description: </para>
		/// <para>Created: 2002/07/08</para>
		/// </summary>
		private void IxsaVexWinChart_MouseWheel(object sender, System.Windows.Forms.MouseEventArgs e)
		{
			if(theChart == null)
				return;
			this.Chart.ctrlEvent_MouseWheel(sender, e);
		}

		private void IxsaVexWinChart_Resize(object sender, System.EventArgs e)
		{
			if(theChart == null)
				return;
			// Defaults and best fit are applied here too for a Chart still at -1 by -1, since this
			// handler can also be the first to see the Chart.
			this.InitDefaultSeries();
			if(theChart.Size.Width == -1)
				if(theChart.Size.Height == -1)
				{
					theChart.BestFitControlsInChart(this.Size);
				}

			// The Chart's size before this resize. The scaling step below maps objects from this
			// size to the new one.
			Size oldSize = this.Chart.Size;

			//Condition problem: If resizing quickly in OnMouseUp, the size is   
			//getting reset to the size of the VBChartWin form. this shouldn't  
			//be happening, but since it is, this condition statement will support
			//the need to recalulate the chart based on the old size in a quick
			//resizing event.
			if(this.Size.Width != 0)
			{
				// The Chart takes the control's size only when the control and the previous Chart
				// size are both nonzero in each dimension. Example: a control size of 0 by 0
				// leaves the Chart at its last size.
				if(this.Size.Height != 0)
				{
					//Condition: update the sizing of the chart if any part has changed.
					if( (oldSize.Width != 0) && (oldSize.Height != 0) )
					{
						this.Chart.Size = this.Size;
					}
				}
			}
			// Uses the same nonzero checks. Example: a resize from 600 by 400 to 300 by 200 passes
			// old 600 by 400 and new 300 by 200, so objects are scaled to half their size.
			if(this.AutoSizeChartObjects)
			{
				//Condition problem: If resizing quickly in OnMouseUp, the size is   
				//getting reset to the size of the VBChartWin form. this shouldn't  
				//be happening, but since it is, this condition statement will support
				//the need to recalulate the chart based on the old size in a quick
				//resizing event.
				if(this.Size.Width != 0)
				{
					if(this.Size.Height != 0)
					{
						//Condition: update the sizing of the chart if any part has changed.
						if( (oldSize.Width != 0) && (oldSize.Height != 0) )
						{
							this.Chart.ResizeAndRepositionChartObjects(oldSize, this.Chart.Size);
						}
					}
				}
			}
		}

		private void IxsaVexWinChart_FontChanged(object sender, System.EventArgs e)
		{
		
		}

		private void IxsaVexWinChart_ForeColorChanged(object sender, System.EventArgs e)
		{
		
		}

		private void IxsaVexWinChart_BackColorChanged(object sender, System.EventArgs e)
		{
		
		}
	
		private void IxsaVexWinChart_BackgroundImageChanged(object sender, System.EventArgs e)
		{
		
		}

		#endregion
		#region Method paint
		/// <summary>
		/// <para>Event: OnPaint()</para>
		/// <para>Description: Process paint event. This function triggers the repaint of the chart.</para>
		/// <para>Created: 2002/07/08</para>
		/// </summary>
		protected override void OnPaint(System.Windows.Forms.PaintEventArgs e)
		{
			// With a Chart, all drawing is delegated to it. Without one, a red two-line notice is
			// drawn at the top-left corner.
			if(theChart != null)
				this.Chart.Paint(e, true);
			else
			{
				Font font = new System.Drawing.Font("Ariel",12);
				SolidBrush brush = new System.Drawing.SolidBrush(System.Drawing.Color.Red);
				PointF point = new PointF(0,0);
				e.Graphics.DrawString("Unlicensed copy of \nVBChartWin!",font,brush,point);
			}
			// The base call raises Paint after the Chart has drawn, so Paint subscribers draw on
			// top of the chart.
			base.OnPaint( e );
		}
		#endregion

		private void timerPopups_Elapsed(object sender, System.Timers.ElapsedEventArgs e)
		{
			// Once the cursor is outside the control's screen rectangle, all three pop-up buttons
			// are hidden and polling stops. While the cursor stays inside, the timer keeps firing.
			Point mouseCurrentPos = System.Windows.Forms.Control.MousePosition;
			if( !this.RectangleToScreen(this.ClientRectangle).Contains(mouseCurrentPos) )
			{
				this.saveChart.Visible = false;
				this.printChart.Visible = false;
				this.copyChart.Visible = false;
				this.timerPopups.Stop();
			}
		}

		private void IxsaVexWinChart_MouseEnter(object sender, System.EventArgs e)
		{
			// Buttons are laid out right to left from the top-right corner: save, then copy, then
			// print, each shifted left by one button width, and a disabled button takes no slot.
			// Example: client width 600, button width 26 and offset 8 place save at x 566, copy at
			// 540 and print at 514, all at y 8.
			bool aButtonWasMade = false;
			int verticalOffset = this.ClientRectangle.Width - this.saveChart.Width - VBChartWin.popupButtonOffset;
			int horizontalOffset = VBChartWin.popupButtonOffset;
			if(this.EnableSaveButton)
			{
				this.saveChart.Location = new Point(verticalOffset, horizontalOffset);
				this.saveChart.BringToFront();
				this.saveChart.Visible = true;
				aButtonWasMade = true;
				verticalOffset -= this.saveChart.Width;
			}
			if(this.EnableCopyButton)
			{
				this.copyChart.Location = new Point(verticalOffset,horizontalOffset);
				this.copyChart.BringToFront();
				this.copyChart.Visible = true;
				aButtonWasMade = true;
				verticalOffset -= this.saveChart.Width;
			}
			if(this.EnablePrintButton)
			{
				this.printChart.Location = new Point(verticalOffset,horizontalOffset);
				this.printChart.BringToFront();
				this.printChart.Visible = true;
				aButtonWasMade = true;
			}
			// The hide timer starts only if at least one button was shown.
			if(aButtonWasMade)
				this.timerPopups.Start();
		}

		#region Methods called from Buttons
		/// <summary>
		/// <para>Event: printChart_Click()</para>
		/// <para>Description: Print Chart dialog</para>
		/// <para>Created: 2002/07/08</para>
		/// </summary>
		private void printChart_Click(object sender, System.EventArgs e)
		{
			// The wait cursor is shown while printing and restored afterwards. Any print failure
			// is caught and dropped.
			Cursor currentCursor = System.Windows.Forms.Cursor.Current;
			Cursor.Current = System.Windows.Forms.Cursors.WaitCursor;
			Graphics g = this.CreateGraphics();

			try
			{
				System.Drawing.Printing.PrintDocument pdoc = new System.Drawing.Printing.PrintDocument();
				// Each printed page calls PrintPageEventHandler, which draws the Chart once and
				// reports no more pages, so the output is always a single page.
				pdoc.PrintPage +=new System.Drawing.Printing.PrintPageEventHandler(this.PrintPageEventHandler);
				PrintDialog pdlg = new PrintDialog();
				pdlg.Document = pdoc;
				DialogResult result = pdlg.ShowDialog();
				if(result==DialogResult.OK) 
				{
					pdoc.Print();
				}
			}
			catch(Exception)
			{}

			g.Dispose();
			Cursor.Current = currentCursor;

		}
		/// <summary>
		/// <para>Event: PrintPageEventHandler()</para>
		/// <para>Description: </para>
		/// <para>Created: 2002/07/08</para>
		/// </summary>
		protected void PrintPageEventHandler(Object obj, System.Drawing.Printing.PrintPageEventArgs ev)
		{
			this.Chart.PrintChart(ev);
			ev.HasMorePages = false;
		}
		/// <summary>
		/// <para>Event: copyChart_Click()</para>
		/// <para>Description: Copies Chart to clipboard</para>
		/// <para>Created: 2002/07/08</para>
		/// </summary>
		private void copyChart_Click(object sender, System.EventArgs e)
		{
			Cursor currentCursor = Cursor.Current;
			Cursor.Current = Cursors.WaitCursor;
			Graphics g = this.CreateGraphics();
			try
			{
				// The Chart exports a BMP into memory, and a Bitmap built from that stream goes on
				// the clipboard. The autoConvert flag allows other formats to be requested, and
				// the true flag in SetDataObject keeps the data after the application exits.
				System.IO.Stream imgMemStream = new System.IO.MemoryStream();

				this.Chart.Export(g,imgMemStream,System.Drawing.Imaging.ImageFormat.Bmp);
				System.Windows.Forms.DataObject dataChart = new System.Windows.Forms.DataObject();
				dataChart.SetData(DataFormats.Bitmap,true,new Bitmap(imgMemStream));
				Clipboard.SetDataObject(dataChart,true); 
			}
			catch (Exception exc)
			{
				exc.ToString();
			}
			g.Dispose();
			Cursor.Current = currentCursor;
		}
		/// <summary>
		/// <para>Event: saveChart_Click()</para>
		/// <para>Description: save chart dialog creation.</para>
		/// <para>Created: 2002/07/08</para>
		/// </summary>
		private void saveChart_Click(object sender, System.EventArgs e)
		{
			Graphics g = this.CreateGraphics();
			Cursor currentCursor = Cursor.Current;
			try
			{
				// The filter's first entry is bitmap, but the saved format follows the typed
				// extension, not the selected filter.
				SaveFileDialog saveFileDialog = new SaveFileDialog();
				saveFileDialog.Filter = 
					"Bitmap Files (*.bmp)|*.bmp|" +
					"JPEG (*.jpg *.jpeg)|*.jpg;*.jpeg|" +
					"GIF (*.gif)|*.gif|" +
					"TIFF (*.tif *.tiff)|*.tif;*.tiff|" +
					"PNG (*.png)|*.png|" +
					"EMF (*.emf)|*.emf|" +
					"All Files (*.*)|*.*";
				saveFileDialog.RestoreDirectory = true;
				saveFileDialog.OverwritePrompt = true;

				if(saveFileDialog.ShowDialog() == DialogResult.OK) 
				{
					Cursor.Current = Cursors.WaitCursor;
					// The format comes from the chosen file's extension, compared in upper case.
					// Any extension not listed, including none, falls back to JPEG. Example:
					// chart.TIF saves as TIFF, and chart.dat or chart saves as JPEG.
					string fileExtension = System.IO.Path.GetExtension(saveFileDialog.FileName);
					System.Drawing.Imaging.ImageFormat format = System.Drawing.Imaging.ImageFormat.Jpeg;
					switch(fileExtension.ToUpper())
					{
						case ".JPEG":
							format = System.Drawing.Imaging.ImageFormat.Jpeg;
							break;
						case ".JPG":
							format = System.Drawing.Imaging.ImageFormat.Jpeg;
							break;
						case ".PNG":
							format = System.Drawing.Imaging.ImageFormat.Png;
							break;
						case ".GIF":
							format = System.Drawing.Imaging.ImageFormat.Gif;
							break;
						case ".BMP":
							format = System.Drawing.Imaging.ImageFormat.Bmp;
							break;
						case ".EMF":
							format = System.Drawing.Imaging.ImageFormat.Emf;
							break;
						case ".TIFF":
							format = System.Drawing.Imaging.ImageFormat.Tiff;
							break;
						case ".TIF":
							format = System.Drawing.Imaging.ImageFormat.Tiff;
							break;
						// WMF is accepted when its extension is typed by hand, though the filter
						// list does not offer it.
						case ".WMF":
							format = System.Drawing.Imaging.ImageFormat.Wmf;
							break;
						default:
							format = System.Drawing.Imaging.ImageFormat.Jpeg;
							break;
					}
					// Export writes the file in the chosen format. Any error restores the cursor
					// and is shown in a message box.
					this.Chart.Export(g,saveFileDialog.FileName,format);
				}
			}
			catch (Exception exc)
			{
				Cursor.Current = currentCursor;
				MessageBox.Show("Error saving chart to file, Message: " + exc.Message);
			}
			g.Dispose();
			// Restores the cursor whether the dialog was cancelled, the save succeeded or it
			// failed.
			Cursor.Current = currentCursor;

		}
		#endregion
	}
}

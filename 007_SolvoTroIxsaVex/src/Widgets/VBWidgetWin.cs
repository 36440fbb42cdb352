/*
 * A Windows Forms user control that hosts a Widget object: it draws the Widget in OnPaint, passes
 * its own mouse input to the Widget, and re-raises the Widget's mouse events with itself as
 * sender. The constructor creates the Widget and then validates a license. If validation throws,
 * or the design-time load check fails, the Widget reference becomes null, most handlers return
 * early, and painting shows a red notice instead. When the pointer enters, up to three pop-up
 * buttons (save, copy, print) appear in the top-right corner, and a 500 ms timer hides them once
 * the pointer leaves the client area. In design time the context menu is rebuilt with two dialog
 * entries, and a mouse down makes the IDE select this control.
 */
namespace SolvoTro.IxsaVex.Widgets
{
  using System;
  using System.Drawing;
  using System.ComponentModel;
  using System.Drawing.Design;
  using System.Drawing.Imaging;
  using System.Resources;
  using System.Windows.Forms;
  using System.Xml.XPath;
  using System.Runtime;
  using System.Timers;

  /// <include file='doc\VBChartWin.cs.doc' path='.//class[@name="VBWidgetWin"]/*' />

  [
  System.Drawing.ToolboxBitmap(typeof(SolvoTro.IxsaVex.Charting.VBChartWin), "IxsaVexWinWidget.bmp"),
  System.ComponentModel.DefaultPropertyAttribute("Widget"),
  System.ComponentModel.Designer(typeof(WinWidgetDesigner)),
  System.ComponentModel.LicenseProvider(typeof(SolvoTro.IxsaVex.Charting.GSTLicenseProvider)),
  ]
  public class VBWidgetWin : System.Windows.Forms.UserControl, System.ComponentModel.ISupportInitialize
  {
	/// <summary>
	/// Owns the image list and tool tip, which are created with it in InitializeComponent, so
	/// disposing it in Dispose releases both.
	/// </summary>
	private System.ComponentModel.IContainer components;
    private System.Windows.Forms.Button printWidget;
    private System.Windows.Forms.ImageList imageList;
    private System.Windows.Forms.Button copyWidget;
    private System.Windows.Forms.ToolTip toolTip;
    private System.Windows.Forms.Button saveWidget;
    /// <summary>
    /// SynchronizingObject is set to this control in InitializeComponent, so Elapsed runs on the UI
    /// thread; that matters because the handler changes button visibility.
    /// </summary>
    private System.Timers.Timer timerPopups;

    // members

    private bool            propInDesignTime = false;
    /// <summary>
    /// These three flags are read only in the MouseEnter handler, so a change takes effect on the
    /// next pointer entry; buttons already shown stay until the timer hides them.
    /// </summary>
    internal bool           propEnableSaveButton = true;
    internal bool           propEnablePrintButton = true;
    internal bool           propEnableCopyButton = true;
    /// <summary>
    /// The property setter also copies this value into controlDesigner.enableDragBox whenever a
    /// designer is attached.
    /// </summary>
    internal bool           propEnableDesignTimeDragResize = true;
    /// <summary>
    /// Null after a failed license check or a failed design-time load check; most handlers test it
    /// first and return, and OnPaint draws the notice text instead.
    /// </summary>
    private Widget          propWidget = null;
    /// <summary>
    /// The property setter pushes the inverse of this value into the Widget, so true makes all
    /// Widget objects non-selectable.
    /// </summary>
    internal bool           propLockWidgetObjects = false;
    /// <summary>
    /// When true, the hover handler calls ResetMouseEventArgs so MouseHover fires again without the
    /// pointer having to leave the control.
    /// </summary>
    internal bool           propMouseHoverReFire  = false;

    /// <summary>
    /// Holds the result of LicenseManager.Validate; Dispose releases it and sets it to null so a
    /// second Dispose skips it.
    /// </summary>
    private SolvoTro.IxsaVex.Charting.GSTLicense license = null;
    /// <summary>
    /// The menu items are created once in the constructor and added again on each design-time
    /// popup, after the menu has been cleared.
    /// </summary>
    private MenuItem             menuItemLayoutDesigner = null;
    private MenuItem             menuItemDeviceSelector = null;
    /// <summary>
    /// Null until something assigns a designer; every use in this class checks for null first.
    /// </summary>
    internal WinWidgetDesigner   controlDesigner = null;

    internal bool             UsingParentContextMenuOnInit = false;
    internal bool             UsingBaseContextMenuOnInit   = false;

    /// <summary>
    /// Margin in pixels from the right and top edges for the pop-up buttons; with a 600-pixel
    /// client width and 26-pixel buttons, the first button lands at x = 600 - 26 - 8 = 566, y = 8.
    /// </summary>
    static int popupButtonOffset = 8;

    /// <summary>Returns the background color of the Widget control.</summary>
    [
    CategoryAttribute("Appearance"),
    System.ComponentModel.Browsable(false),
    ]
    public override System.Drawing.Color BackColor
    {
      // Always reports Transparent, whatever was assigned.
      get
      {
        return Color.Transparent;
      }

      // The assigned value is ignored and the base color is forced to Transparent.
      set
      {
        base.BackColor = Color.Transparent;
      }
    }

    /// <summary>Returns the BackgroundImage of the Widget control.</summary>
    [
    CategoryAttribute("Appearance"),
    System.ComponentModel.Browsable(false),
    System.ComponentModel.ReadOnly(true),
    ]
    public override System.Drawing.Image BackgroundImage
    {
      // Always reports no background image.
      get
      {
        return null;
      }
    }

    /// <summary>Returns the ForeColor of the Widget control.</summary>
    [
    System.ComponentModel.Browsable(false),
    ]
    public override Color ForeColor { get { return Color.White; } }

    /// <summary>Returns the Font of the Widget control.</summary>
    [
    System.ComponentModel.Browsable(false),
    ]
    public override Font Font { get { return base.Font; } }

    /// <summary>Returns the Cursor of the Widget control.</summary>
    [
    System.ComponentModel.Browsable(false),
    ]
    public override Cursor Cursor { get { return base.Cursor; } }

    /// <summary>Returns the RightToLeft of the Widget control.</summary>
    [
    System.ComponentModel.Browsable(false),
    ]
    public override RightToLeft RightToLeft { get { return base.RightToLeft; } }

    /// <summary>Returns the AllowDrop of the Widget control.</summary>
    [
    System.ComponentModel.Browsable(false),
    ]
    public override bool AllowDrop { get { return base.AllowDrop; } }

    /// <summary>Returns the DataBindings of the Widget control.</summary>
    [
    System.ComponentModel.Browsable(false),
    ]
    public new ControlBindingsCollection DataBindings { get { return base.DataBindings; } }

    /// <summary>Returns the Tag of the Widget control.</summary>
    [
    System.ComponentModel.Browsable(false),
    ]
    public new Control Tag { get { return null; } }

    // public Properties
    /// <summary>When set to true, this Widget control is in design-mode, otherwise it is in run-mode</summary>
    [
    System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
    System.ComponentModel.Browsable(false),
    ]
    public bool InDesignTime
    {
      get { return propInDesignTime; }

      // Copies the flag into the Widget's AutoInvalidate so the two stay in step; when the Widget
      // is null, only the field changes.
      set
      {
        propInDesignTime = value;
        if (propWidget != null)
        {
          propWidget.AutoInvalidate = propInDesignTime;
        }
      }
    }

    /// <summary>Specifies whether or not to enable pop up Save Widget to File button.</summary>
    [
    CategoryAttribute("Widget"),
    System.ComponentModel.Browsable(true),
    DescriptionAttribute("Specifies whether or not to enable pop up Save Widget to File button."),
    System.ComponentModel.DefaultValue(true),
    System.ComponentModel.NotifyParentProperty(true),
    DesignerSerializationVisibility(DesignerSerializationVisibility.Visible),
    ]
    public bool EnableSaveButton { get { return propEnableSaveButton; } set { propEnableSaveButton = value; } }

    /// <summary>Specifies whether or not to enable pop up Print Widget button.</summary>
    [
    CategoryAttribute("Widget"),
    System.ComponentModel.Browsable(true),
    DescriptionAttribute("Specifies whether or not to enable pop up Print Widget button."),
    System.ComponentModel.DefaultValue(true),
    System.ComponentModel.NotifyParentProperty(true),
    DesignerSerializationVisibility(DesignerSerializationVisibility.Visible),
    ]
    public bool EnablePrintButton { get {return propEnablePrintButton; } set { propEnablePrintButton = value; } }

    /// <summary>Specifies whether or not to enable pop up Copy Widget to Clipboard button.</summary>
    [
    CategoryAttribute("Widget"),
    System.ComponentModel.Browsable(true),
    DescriptionAttribute("Specifies whether or not to enable pop up Copy Widget to Clipboard button."),
    System.ComponentModel.DefaultValue(true),
    System.ComponentModel.NotifyParentProperty(true),
    DesignerSerializationVisibility(DesignerSerializationVisibility.Visible),
    ]
    public bool EnableCopyButton { get {return propEnableCopyButton; } set { propEnableCopyButton = value; } }

    /// <summary>Allows dragging and resizing the Devices and Annotations in design-time.</summary>
    [
    CategoryAttribute("Widget"),
    System.ComponentModel.Browsable(true),
    System.ComponentModel.DefaultValue(true),
    DescriptionAttribute("Allows dragging and resizing the Devices and Annotations in design-time."),
    System.ComponentModel.NotifyParentProperty(true),
    DesignerSerializationVisibility(DesignerSerializationVisibility.Visible),
    ]
    public bool EnableDesignTimeDragResize
    {
      get { return propEnableDesignTimeDragResize; }
      // If no designer is attached yet, only the field is stored; a designer attached later does
      // not receive this value here.
      set
      {
        if (controlDesigner != null)
        {
          controlDesigner.enableDragBox = value;
        }
        propEnableDesignTimeDragResize = value;
      }
    }

    /// <include file='doc\VBChartWin.cs.doc' path='.//class[@name="VBWidgetWin"]/Widget/*' />
    [
    CategoryAttribute("Widget"),
    System.ComponentModel.Browsable(true),
    System.ComponentModel.ReadOnly(true),
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
    DescriptionAttribute("Expand to see all of the Graphic Server Widget options"),
    ]
    public Widget Widget { get { return propWidget; } }

    /// <summary>If true this property allows design time click and drag of Widget objects.</summary>
    [
    CategoryAttribute("Widget"),
    System.ComponentModel.Browsable(true),
    DescriptionAttribute("If true this property allows design time click and drag of Widget objects."),
    System.ComponentModel.DefaultValue(false),
    ]
    public bool LockWidgetObjects 
    { 
      get { return propLockWidgetObjects; } 
      // Locking (true) calls SetAllObjectsIsSelectable(false), and unlocking calls it with true.
      set 
      { 
        propLockWidgetObjects = value; 
        if (Widget != null)
        {
          Widget.SetAllObjectsIsSelectable(!value);
        }
      }
    }

    /// <summary>Enables all MouseHover events to keep firing when in the Widget control.</summary>
    [
    CategoryAttribute("Widget"),
    System.ComponentModel.Browsable(true),
    DescriptionAttribute("Enables all MouseHover events to keep firing when in the Widget control."),
    System.ComponentModel.DefaultValue(false),
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
    ]
    public bool MouseHoverReFire { get { return propMouseHoverReFire; } set { propMouseHoverReFire = value; } }

    /// <summary>Default widget width and height</summary>
    protected override Size DefaultSize
     { get { return new Size(600, 400); } }

	/// <summary>
	/// Separate from the Widget's own handler type of the same name; the relay handlers below
	/// convert between the two by re-raising with this control as sender.
	/// </summary>
	public delegate void WidgetMouseEventHandler(object sender,WidgetMouseEventArgs e);

    /// <summary>Event when mouse is clicked in the Widget control.</summary>
    [
    Browsable(true),
    CategoryAttribute("Widget Events"),
    DescriptionAttribute("Event when mouse is clicked in the Widget control."),
    ]
    public event WidgetMouseEventHandler MouseClickWidgetEvent;    

    /// <summary>Event when mouse is moved in the Widget control.</summary>
    [
    Browsable(true),
    CategoryAttribute("Widget Events"),
    DescriptionAttribute("Event when mouse is moved in the Widget control."),
    ]
    public event WidgetMouseEventHandler MouseMoveWidgetEvent;    

    /// <summary>Event when mouse hovers in the Widget control.</summary>
    [
    CategoryAttribute("Widget Events"),
    Browsable(true),
    DescriptionAttribute("Event when mouse hovers in the Widget control."),
    ]
    public event WidgetMouseEventHandler MouseHoverWidgetEvent;    

    /// <summary>Event when mouse wheel is used in the Widget control.</summary>
    [
    CategoryAttribute("Widget Events"),
    Browsable(true),
    DescriptionAttribute("Event when mouse wheel is used in the Widget control."),
    ]
    public event WidgetMouseEventHandler MouseWheelWidgetEvent;    
   
    /// <summary>
    /// Widget control that allows for the quick display of a widget.
    ///
    /// To add widgets to your form, click on the VBWidgetWin control in the Toolbox, 
    /// place it on the desired location of your form then open the Widget property, 
    /// expand to explore all the widget options. 
    /// </summary>
    public VBWidgetWin()
    {
      // Created before license validation; if validation fails, the reference is dropped again
      // below.
      propWidget = new Widget();

      // This call is required by the Windows.Forms Form Designer.
      InitializeComponent();
      
      // AllPaintingInWmPaint plus DoubleBuffer paint into an off-screen buffer to avoid flicker,
      // ResizeRedraw repaints the whole control on resize, Selectable lets it take focus, and
      // UserMouse leaves mouse handling to this control.
      SetStyle(ControlStyles.AllPaintingInWmPaint, true);
      SetStyle(ControlStyles.DoubleBuffer, true);
      SetStyle(ControlStyles.ResizeRedraw, true);
      SetStyle(ControlStyles.Selectable, true);
      SetStyle(ControlStyles.UserMouse, true);

      try
      {
        // Validate throws when no valid license is found. The catch drops the Widget and returns
        // before the context menu and event wiring, so nothing is subscribed and Dispose skips its
        // unhooking block.
        license = (SolvoTro.IxsaVex.Charting.GSTLicense)(
          System.ComponentModel.LicenseManager.Validate(typeof(VBWidgetWin), this));
      }
      catch
      {
        propWidget = null;
        return;
      }

      // Makes sure a menu exists before subscribing to its Popup event.
      if (ContextMenu == null)
      {
        ContextMenu = new ContextMenu();    
      }

      try
      {    
        // Popup fires each time before the menu opens, which lets HandleContextMenu rebuild the
        // items.
        ContextMenu.Popup                       += new EventHandler(this.HandleContextMenu);
        menuItemLayoutDesigner = new MenuItem( "Layout Designer...", 
                                               new EventHandler(this.HandleLayoutDesigner));

        menuItemDeviceSelector= new MenuItem( "Device Selector...", 
                                              new EventHandler(this.HandleDeviceSelector));
      }
      catch (System.Exception err)
      {
        // A failure here is only reported; the constructor still goes on to wire the Widget
        // events.
        System.Windows.Forms.MessageBox.Show("Exception occurred in constructor " +
          "VBChartWin(), ContextMenu.PopUp creation, Message: " + err.Message.ToString());
      }

      // Widget changes repaint only the rectangle the Widget reports, through InvalidateWidget.
      propWidget.WidgetChangedEvent             += new Widget.WidgetChangedEventHandler(InvalidateWidget);
      // These four subscriptions feed the relay handlers that re-raise the control's own public
      // mouse events.
      propWidget.MouseClickWidgetEvent          += new Widget.WidgetMouseEventHandler(this.HandleMouseClickWidgetEvent);
      propWidget.MouseMoveWidgetEvent           += new Widget.WidgetMouseEventHandler(this.HandleMouseMoveWidgetEvent);
      propWidget.MouseHoverWidgetEvent          += new Widget.WidgetMouseEventHandler(this.HandleMouseHoverWidgetEvent);
      propWidget.MouseWheelWidgetEvent          += new Widget.WidgetMouseEventHandler(this.HandleMouseWheelWidgetEvent);
      // When a read XML template happens, resize the widget
      propWidget.WidgetReadTemplateEvent        += new Widget.WidgetReadTemplateEventHandler(HandleReadTemplate);
    }

    // ISupportInitialize methods
    /// <summary>Signals the object that initialization is starting.</summary>
    public void BeginInit()
    {
      // Passes the ISupportInitialize bracket through to the Widget, so batched property
      // assignments made by designer-generated code reach it too.
      if (propWidget != null)
      {
        propWidget.BeginInit();
      }
    }

    /// <summary>Signals the object that initialization is complete.</summary>
    public void EndInit()
    {
      // Ends the batch that BeginInit started; it does nothing when the Widget is null.
      if (propWidget != null)
      {
        propWidget.EndInit();
      }
    }

    /// <summary>Internal Widget use: default series</summary>
    internal void InitDefaultSeries()
    {
      if (propWidget == null)
      {
        return;
      }
    }

    private void IxsaVexWinWidget_Load(object sender, System.EventArgs e)
    {
      if (propWidget == null)
      {
        return;
      }

      // Only when InDesignTime is set: if DTEEnvironment.UsingVBNet() returns false, the Widget is
      // dropped for the life of the control. An exception from that check is swallowed and the
      // Widget is kept.
      if (InDesignTime)
      {
        try
        {
          bool usingVBNet = DTEEnvironment.UsingVBNet();
          if (!usingVBNet)
          {
            propWidget = null;
            return;
          }
        }
        catch (System.Exception)
        {
        }
      }

      InitDefaultSeries();
    }

    /// <summary>Internal call: Raises the CreateControl event</summary>
    protected override void OnCreateControl()
    {
      base.OnCreateControl();
    }

    internal void InvalidateWidget(object sender, WidgetChangedEventArgs eventArgs)
    {
      // Ignores senders that are not a Widget, and invalidates just the rectangle carried in the
      // event args.
      if (sender is Widget)
      {
        Invalidate(eventArgs.InvalidateRect);
      }
    }

    // size the control to fit the newly loaded chart template
    internal void HandleReadTemplate(object sender, System.EventArgs eventArgs)
    {      
      // Changing Size raises Resize, and the Resize handler then copies the same size back into
      // the Widget; the comparison avoids a redundant resize. The full Invalidate runs either way,
      // because the template content changed.
      if (!Size.Equals(propWidget.Size))
      {
        Size = propWidget.Size;
      }
      Invalidate();
    }

    internal void HandleMouseClickWidgetEvent(object sender, WidgetMouseEventArgs eventArgs)
    {
      // Checks for subscribers before raising, and substitutes this control as sender while
      // passing the Widget's args unchanged; the three relays below follow the same pattern.
      if (MouseClickWidgetEvent != null)
      {
        MouseClickWidgetEvent(this, eventArgs);
      }
    }

    internal void HandleMouseMoveWidgetEvent(object sender, WidgetMouseEventArgs eventArgs)
    {
      if (MouseMoveWidgetEvent != null)
      {
        MouseMoveWidgetEvent(this, eventArgs);
      }
    }

    internal void HandleMouseHoverWidgetEvent(object sender, WidgetMouseEventArgs eventArgs)
    {
      if (MouseHoverWidgetEvent != null)
      {
        MouseHoverWidgetEvent(this, eventArgs);
      }
    }

    internal void HandleMouseWheelWidgetEvent(object sender, WidgetMouseEventArgs eventArgs)
    {
      if (MouseWheelWidgetEvent != null)
      {
        MouseWheelWidgetEvent(this, eventArgs);
      }
    }

	#region Component Designer generated code

	/// <summary>Clean up any resources being used</summary>
	protected override void Dispose(bool disposing)
	{
      // The unhooking and license release run only for an explicit Dispose; base.Dispose runs on
      // both paths.
      if (disposing)
      {
        if (propWidget != null)
        {
          // Removing a freshly created delegate works because delegate equality compares the
          // target and method, which match the ones added in the constructor.
          propWidget.WidgetChangedEvent               -= new Widget.WidgetChangedEventHandler(InvalidateWidget);
          propWidget.MouseClickWidgetEvent            -= new Widget.WidgetMouseEventHandler(this.HandleMouseClickWidgetEvent);
          propWidget.MouseMoveWidgetEvent             -= new Widget.WidgetMouseEventHandler(this.HandleMouseMoveWidgetEvent);
          propWidget.MouseHoverWidgetEvent            -= new Widget.WidgetMouseEventHandler(this.HandleMouseHoverWidgetEvent);
          propWidget.MouseWheelWidgetEvent            -= new Widget.WidgetMouseEventHandler(this.HandleMouseWheelWidgetEvent);
          try
          { 
            // If ContextMenu is null or otherwise fails here, the exception is caught and
            // reported, so the rest of Dispose still runs.
            ContextMenu.Popup                         -= new EventHandler(this.HandleContextMenu);
          }
          catch(System.Exception err)
          {
            System.Windows.Forms.MessageBox.Show("Exception in SolvoTro Dispose(), " +
                    "Error with ContextMenu.Popup -= new EventHandler(HandleContextMenu), Message: " + err.Message);
          }
        }

        // Disposes the image list and tool tip created in InitializeComponent.
        if (components != null)
        {
          components.Dispose();
        }

        if (license != null)
        {
          license.Dispose();
          license = null;
        }
      }
      base.Dispose(disposing);
    }

    /// <summary>
    /// Required method for Designer support - do not modify
    /// the contents of this method with the code editor.
    /// </summary>
    private void InitializeComponent()
    {
      components = new System.ComponentModel.Container();
      System.Resources.ResourceManager resources = new System.Resources.ResourceManager(typeof(VBWidgetWin));
      this.printWidget = new System.Windows.Forms.Button();
      this.imageList = new System.Windows.Forms.ImageList(this.components);
      this.copyWidget = new System.Windows.Forms.Button();
      this.toolTip = new System.Windows.Forms.ToolTip(this.components);
      this.saveWidget = new System.Windows.Forms.Button();
      this.timerPopups = new System.Timers.Timer();
      ((System.ComponentModel.ISupportInitialize)(this.timerPopups)).BeginInit();
      this.SuspendLayout();
      // 
      // printWidget
      // 
      this.printWidget.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
      this.printWidget.BackColor = System.Drawing.SystemColors.Control;
      this.printWidget.Image = ((System.Drawing.Image)(resources.GetObject("printWidget.Image")));
      this.printWidget.ImageIndex = 0;
      this.printWidget.ImageList = this.imageList;
      this.printWidget.Location = new System.Drawing.Point(568, 4);
      this.printWidget.Name = "printWidget";
      this.printWidget.Size = new System.Drawing.Size(26, 26);
      this.printWidget.TabIndex = 0;
      this.toolTip.SetToolTip(this.printWidget, "Print Widget");
      this.printWidget.Visible = false;
      this.printWidget.Click += new System.EventHandler(this.printWidget_Click);
      // 
      // imageList
      // 
      this.imageList.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit;
      this.imageList.ImageSize = new System.Drawing.Size(16, 16);
      this.imageList.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imageList.ImageStream")));
      this.imageList.TransparentColor = System.Drawing.Color.Transparent;
      // 
      // copyWidget
      // 
      this.copyWidget.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
      this.copyWidget.BackColor = System.Drawing.SystemColors.Control;
      this.copyWidget.Image = ((System.Drawing.Image)(resources.GetObject("copyWidget.Image")));
      this.copyWidget.ImageIndex = 1;
      this.copyWidget.ImageList = this.imageList;
      this.copyWidget.Location = new System.Drawing.Point(542, 4);
      this.copyWidget.Name = "copyWidget";
      this.copyWidget.Size = new System.Drawing.Size(26, 26);
      this.copyWidget.TabIndex = 1;
      this.toolTip.SetToolTip(this.copyWidget, "Copy Widget to Clipboard");
      this.copyWidget.Visible = false;
      this.copyWidget.Click += new System.EventHandler(this.copyWidget_Click);
      // 
      // saveWidget
      // 
      this.saveWidget.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
      this.saveWidget.BackColor = System.Drawing.SystemColors.Control;
      this.saveWidget.Image = ((System.Drawing.Image)(resources.GetObject("saveWidget.Image")));
      this.saveWidget.ImageIndex = 2;
      this.saveWidget.ImageList = this.imageList;
      this.saveWidget.Location = new System.Drawing.Point(516, 4);
      this.saveWidget.Name = "saveWidget";
      this.saveWidget.Size = new System.Drawing.Size(26, 26);
      this.saveWidget.TabIndex = 2;
      this.toolTip.SetToolTip(this.saveWidget, "Copy Widget to File");
      this.saveWidget.Visible = false;
      this.saveWidget.Click += new System.EventHandler(this.saveWidget_Click);
      // 
      // timerPopups
      // 
      this.timerPopups.Interval = 500;
      this.timerPopups.SynchronizingObject = this;
      this.timerPopups.Elapsed += new System.Timers.ElapsedEventHandler(this.timerPopups_Elapsed);
      // 
      // VBWidgetWin
      // 
      this.Controls.AddRange(new System.Windows.Forms.Control[] {
                                                                  this.saveWidget,
                                                                  this.copyWidget,
                                                                  this.printWidget});
      this.Name = "VBWidgetWin";	
      this.Size = new System.Drawing.Size(600, 400);
      this.Resize += new System.EventHandler(this.IxsaVexWinWidget_Resize);
      this.Load += new System.EventHandler(this.IxsaVexWinWidget_Load);
      this.MouseUp += new System.Windows.Forms.MouseEventHandler(this.IxsaVexWinWidget_MouseUp);
      this.MouseEnter += new System.EventHandler(this.IxsaVexWinWidget_MouseEnter);
      this.MouseHover += new System.EventHandler(this.IxsaVexWinWidget_MouseHover);
      this.MouseMove += new System.Windows.Forms.MouseEventHandler(this.IxsaVexWinWidget_MouseMove);
      this.MouseWheel += new System.Windows.Forms.MouseEventHandler(this.IxsaVexWinWidget_MouseWheel);
      this.MouseDown += new System.Windows.Forms.MouseEventHandler(this.IxsaVexWinWidget_MouseDown);
      ((System.ComponentModel.ISupportInitialize)(this.timerPopups)).EndInit();
      this.ResumeLayout(false);

    }
    #endregion
    /// <summary>Internal call: Handles the context menu</summary>
    protected void HandleContextMenu(object sender, System.EventArgs e)
    {        
      if (propWidget == null)
      {
        return;
      }

      if (ContextMenu == null)
      {
        ContextMenu = new ContextMenu();    
      }

      // Only in design time: the menu is cleared and then given the two designer entries on every
      // popup, so repeated popups never duplicate them. At run time the menu is left as it is.
      if (InDesignTime)
      {
        ContextMenu.MenuItems.Clear(); // Clear all base class menu options out!
        ContextMenu.MenuItems.Add(menuItemLayoutDesigner);
        ContextMenu.MenuItems.Add(menuItemDeviceSelector);
      }
    }

    #region private fuctions for MenuItem context items
    private void HandleLayoutDesigner(System.Object sender, System.EventArgs e) 
    {
      if (propWidget == null)
      {
        return;
      }
      // Clears the Widget's current object selection before the modal dialog opens on that Widget.
      this.Widget.UnselectWidgetObject(true);
      SolvoTro.IxsaVex.Designer.WidgetLayoutDesigner designer = new SolvoTro.IxsaVex.Designer.WidgetLayoutDesigner(this.Widget);
      // Only an OK result tells the attached designer to mark all properties dirty; Cancel leaves
      // the designer untouched.
      if (System.Windows.Forms.DialogResult.OK == designer.ShowDialog())
      {
          if (controlDesigner != null)
          {
            controlDesigner.MakeAllPropertiesDirty();
          }
      }
    }
     
    private void HandleDeviceSelector(System.Object sender, System.EventArgs e) 
    {
      if (propWidget == null)
      {
        return;
      }
      // Same sequence as the layout designer handler: clear the selection, show the modal dialog,
      // and notify the designer only on OK.
      this.Widget.UnselectWidgetObject(true);
      SolvoTro.IxsaVex.Designer.DeviceSelector deviceSelector = new SolvoTro.IxsaVex.Designer.DeviceSelector(this.Widget);
		  if (System.Windows.Forms.DialogResult.OK == deviceSelector.ShowDialog())
      {
          if (controlDesigner != null)
          {
          controlDesigner.MakeAllPropertiesDirty();
        }
      }
    }
    #endregion
    internal void UnselectObjects()
    {
      // Uses the component's DesignMode, which comes from its site, rather than the InDesignTime
      // flag.
      if (DesignMode)
      {
        this.Widget.UnselectWidgetObject(false);
      }
    }
    /// <summary>Internal call: Mouse button is down</summary>
    protected override void OnMouseDown(MouseEventArgs e)
    {
      // In design mode, makes the IDE select this control through the selection service before
      // base.OnMouseDown raises MouseDown and so reaches the Widget.
      if (base.DesignMode)
      {
        // Tell the IDE that this control is the selected item
        System.ComponentModel.Design.ISelectionService selectionService = (System.ComponentModel.Design.ISelectionService) GetService(typeof(System.ComponentModel.Design.ISelectionService));
        System.Collections.ArrayList controls = new System.Collections.ArrayList();
        controls.Add(this);
        selectionService.SetSelectedComponents(controls);
      }
      base.OnMouseDown(e);
    }

    // Mouse Events
    private void IxsaVexWinWidget_MouseDown(object sender, System.Windows.Forms.MouseEventArgs e)
    {
      if (propWidget == null)
      {
        return;
      }
      // Capturing the mouse makes MouseUp arrive here even if the button is released outside the
      // control; MouseUp releases the capture after the Widget has handled it.
      Capture =true;
      this.Widget.ctrlEvent_MouseDown(sender, e);        
    }

    private void IxsaVexWinWidget_MouseMove(object sender, System.Windows.Forms.MouseEventArgs e)
    {
      if (propWidget == null)
      {
        return;
      }
      this.Widget.ctrlEvent_MouseMove(sender, e); 
    }

    private void IxsaVexWinWidget_MouseUp(object sender, System.Windows.Forms.MouseEventArgs e)
    {
      if (propWidget == null)
      {
        return;
      }
      this.Widget.ctrlEvent_MouseUp(sender, e);           
      Capture = false;
    }

    private void IxsaVexWinWidget_MouseHover(object sender, System.EventArgs e)
    {
      if (propWidget == null)
      {
        return;
      }
      // MouseHover carries no coordinates, so the current screen position is converted to client
      // coordinates to match the other mouse events; buttons, clicks and wheel delta are all zero.
      Point panelPoint = Control.MousePosition;
      panelPoint = PointToClient(panelPoint);
      MouseEventArgs mauseArgs = new MouseEventArgs(System.Windows.Forms.MouseButtons.None, 0, panelPoint.X, panelPoint.Y, 0);
      this.Widget.ctrlEvent_MouseHover(sender, mauseArgs);        
      if (MouseHoverReFire)
      {
        // ResetMouseEventArgs re-arms hover detection, so another MouseHover fires after the next
        // hover delay.
        this.ResetMouseEventArgs();
      }
    }

    private void IxsaVexWinWidget_MouseWheel(object sender, System.Windows.Forms.MouseEventArgs e)
    {
      if (propWidget == null)
      {
        return;
      }

      this.Widget.ctrlEvent_MouseWheel(sender, e);
     }

    private void IxsaVexWinWidget_Resize(object sender, System.EventArgs e)
    {
      if (propWidget == null)
      {
        return;
      }
      InitDefaultSeries();

      Size oldSize   = Widget.Size;

      // The size is copied only when all four dimensions are non-zero; for example, a control
      // collapsed to 0 x 400 leaves the Widget at its old size. A Widget whose width or height is
      // zero is never resized here.
      if ( (Size.Width != 0) && 
           (Size.Height != 0) &&
           (oldSize.Width != 0) && 
           (oldSize.Height != 0) )
      {
        Widget.Size = Size;
      }
    }

    private void IxsaVexWinWidget_FontChanged(object sender, System.EventArgs e)
    {
    }

    private void IxsaVexWinWidget_ForeColorChanged(object sender, System.EventArgs e)
    {
    }

    private void IxsaVexWinWidget_BackColorChanged(object sender, System.EventArgs e)
    {
    }

    private void IxsaVexWinWidget_BackgroundImageChanged(object sender, System.EventArgs e)
    {
    }

    /// <summary>Internal call: Handle the paint event</summary>
    protected override void OnPaint(PaintEventArgs e)
    {
      if (null != propWidget)
      {
        // A licensed control delegates all drawing to the Widget.
        propWidget.Paint(e, true);
      }
      else
      {
        // With no Widget, a fixed red two-line notice is drawn at the top-left corner.
        System.Drawing.Font aFont = new System.Drawing.Font("Ariel", 12);
        System.Drawing.SolidBrush red = new SolidBrush(Color.Red);
        PointF redPointF = new PointF(0, 0);
        e.Graphics.DrawString("Unlicensed copy of \nVBWidgetWint!", aFont, red, redPointF);
      }

      // Called after the custom drawing, so Paint event subscribers draw on top of it.
      base.OnPaint(e);
    }

    private void timerPopups_Elapsed(object sender, System.Timers.ElapsedEventArgs e)
    {
      Point panelPoint = Control.MousePosition;

      // Compares the pointer's screen position with the client area in screen coordinates. A
      // pointer over one of the child buttons is still inside, so the buttons stay; once it is
      // outside, all three are hidden and the timer stops.
      if (!RectangleToScreen(this.ClientRectangle).Contains(panelPoint))
      {
        this.saveWidget.Visible = false;
        this.printWidget.Visible = false;
        this.copyWidget.Visible = false;
        timerPopups.Stop();
      }
    }

    private void IxsaVexWinWidget_MouseEnter(object sender, System.EventArgs e)
    {
      // Buttons are placed right to left with a fixed top of popupButtonOffset, skipping disabled
      // ones; with width 600 and all three enabled, save sits at x 566, copy at 540 and print at
      // 514. If save is disabled, copy takes the 566 slot.
      bool popupDisplayed = false;
      // Calculate the save widget to file button

      int left = this.ClientRectangle.Width - this.saveWidget.Width - popupButtonOffset;
      int top  = popupButtonOffset;
      if (this.EnableSaveButton)
      {
        this.saveWidget.Location = new Point(left, top);
        // BringToFront keeps the button above any other child controls at that spot.
        this.saveWidget.BringToFront();
        this.saveWidget.Visible = true;
        popupDisplayed = true;
        // Now setup space for the next middle button
        left -= this.saveWidget.Width;
      }
      if (this.EnableCopyButton)
      {
        this.copyWidget.Location = new Point(left, top);
        this.copyWidget.BringToFront();
        this.copyWidget.Visible = true;
        popupDisplayed = true;
        // Now setup space for the next middle button
        left -= this.saveWidget.Width;
      }
      if (this.EnablePrintButton)
      {
        this.printWidget.Location = new Point(left, top);
        this.printWidget.BringToFront();
        this.printWidget.Visible = true;
        popupDisplayed = true;
      }
      // The timer starts only when at least one button is shown, because otherwise there is
      // nothing to hide.
      if (popupDisplayed)
      {
        timerPopups.Start();
      }
    }

    private void printWidget_Click(object sender, System.EventArgs e)
    {
      Cursor previousCursor = Cursor.Current;
      // A wait cursor is shown while the dialog and printing run, and the previous cursor is
      // restored afterwards; exceptions are swallowed so the cursor is still restored.
      Cursor.Current = Cursors.WaitCursor;
      Graphics screenGraphics = this.CreateGraphics();
      try
      {
        System.Drawing.Printing.PrintDocument printDocument = new System.Drawing.Printing.PrintDocument();
        printDocument.PrintPage += new System.Drawing.Printing.PrintPageEventHandler(this.PrintPageEventHandler);
        System.Windows.Forms.PrintDialog printDialog = new PrintDialog();
        printDialog.Document = printDocument;
        DialogResult result = printDialog.ShowDialog();
        if (result == DialogResult.OK)
        {
          // Print raises PrintPage, which is handled by PrintPageEventHandler below.
          printDocument.Print();
        }
      }
      catch (System.Exception)
      {
      }
      screenGraphics.Dispose();
      Cursor.Current = previousCursor;
    }
    protected void PrintPageEventHandler(object obj, System.Drawing.Printing.PrintPageEventArgs ev) 
    {
      Widget.PrintWidget(ev);
      // Each print job is exactly one page.
      ev.HasMorePages = false;
    }

    private void copyWidget_Click(object sender, System.EventArgs e)
    {
      Cursor previousCursor = Cursor.Current;
      Cursor.Current = Cursors.WaitCursor;
      Graphics screenGraphics = this.CreateGraphics();
      try
      {
        System.IO.Stream stream = new System.IO.MemoryStream();
        // The Widget is exported as BMP into memory and then loaded as a Bitmap for the clipboard.
        Widget.Export(screenGraphics, stream, System.Drawing.Imaging.ImageFormat.Bmp);
        DataObject data = new DataObject();
        // autoConvert true lets clipboard readers request the bitmap in other compatible formats.
        data.SetData(DataFormats.Bitmap, true, new Bitmap(stream));
        // The second argument true keeps the data on the clipboard after the application exits.
        Clipboard.SetDataObject(data, true);
      }
      catch (System.Exception)
      {
      }
      screenGraphics.Dispose();
      Cursor.Current = previousCursor;
    }

    private void saveWidget_Click(object sender, System.EventArgs e)
    {
      String      extension;
      Graphics    screenGraphics = this.CreateGraphics();
      Cursor      previousCursor = Cursor.Current;

      try
      {
        SaveFileDialog saveFileDialog1 = new SaveFileDialog();

        // The filter pairs a label with its patterns; Bitmap is listed first and is the initial
        // choice. The chosen filter does not set the format; only the typed extension does.
        saveFileDialog1.Filter = "Bitmap Files (*.bmp)|*.bmp|JPEG (*.jpg *.jpeg)|*.jpg;*.jpeg|GIF (*.gif)|*.gif|TIFF (*.tif *.tiff)|*.tif;*.tiff|PNG (*.png)|*.png|EMF (*.emf)|*.emf|All Files (*.*)|*.*" ;
        saveFileDialog1.RestoreDirectory = true;
        saveFileDialog1.OverwritePrompt = true;
        if (saveFileDialog1.ShowDialog() == DialogResult.OK)
        {
            // The wait cursor appears only after the user confirms a file name.
            Cursor.Current = Cursors.WaitCursor;
            extension      = System.IO.Path.GetExtension(saveFileDialog1.FileName);
            // JPEG is the fallback for any extension not in the switch, including an empty one;
            // for example, "report.txt" saved under All Files is written as JPEG.
            ImageFormat imageFmt = ImageFormat.Jpeg;
            if (extension != null)
            {
              // Upper-casing makes the match case-insensitive, so "chart.Png" becomes ".PNG" and
              // is saved as PNG. WMF is accepted even though the filter does not list it.
              switch (extension.ToUpper())
              {
                case ".JPG":
                case ".JPEG":
                  imageFmt = ImageFormat.Jpeg;
                  break;
                case ".PNG":
                  imageFmt = ImageFormat.Png;
                  break;
                case ".GIF":
                  imageFmt = ImageFormat.Gif;
                  break;
                case ".BMP":
                  imageFmt = ImageFormat.Bmp;
                  break;
                case ".EMF":
                  imageFmt = ImageFormat.Emf;
                  break;
                case ".TIFF":
                case ".TIF":
                  imageFmt = ImageFormat.Tiff;
                  break;
                case ".WMF":
                  imageFmt = ImageFormat.Wmf;
                  break;
                default:
                  break;
              }
            }
            Widget.Export(screenGraphics, saveFileDialog1.FileName, imageFmt);
        }
      }
      catch (System.Exception err)
      {
        // Restores the cursor before the message box, so the error is not shown with a wait
        // cursor.
        Cursor.Current = previousCursor;
        System.Windows.Forms.MessageBox.Show("Error saving widget to file, Message: " + err.Message);
      }
      screenGraphics.Dispose();
      Cursor.Current = previousCursor;
    }
	}

}

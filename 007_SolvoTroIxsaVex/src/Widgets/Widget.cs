using System;
using System.IO;
using System.Xml;
using System.Drawing;
using System.Text;
using SolvoTro.IxsaVex.Charting;
using System.Collections;
using System.Windows.Forms;
using System.Web.UI;
using System.ComponentModel;
using System.Drawing.Printing;
using System.Drawing.Imaging;
using System.Drawing.Design;
using System.Drawing.Drawing2D;
using System.Runtime.CompilerServices;
using ButtonState = SolvoTro.IxsaVex.Charting.ButtonState;

namespace SolvoTro.IxsaVex.Widgets
{
	/// <summary>
	/// <para>This class represents a low-level SolvoTro widget layout engine.  This class represents a widget construct and contains methods and properties that create and manipulate a 2-D graphical presentation.</para>
	/// <para>A widget consists primarily of one or more types of devices.  These devices are the drawing resources that created the graphical presentation.</para>
	/// <para>
	/// These are the type of devices that can layout within a widget:
	/// <list>
	/// <item><see cref="RingDevice"/> - Represents a radial 360 degree gage and is most often used to render solid or moving rings.</item>
	/// <item><see cref="LedDevice"/> - A LedDevice is useful in displaying small colored dots, squares and diamonds.</item>
	/// <item><see cref="CircularScaleDevice"/> - A CircularScaleDevice supports rotating and stationary pointer-based gages of varying arc sizes.</item>
	/// <item><see cref="LinearScaleDevice"/> - A CircularScaleDevice supports rotating and stationary pointer-based gages of varying arc sizes.</item>
	/// <item><see cref="ImageDevice"/> - An ImageDevice allows you to draw bitmaps in .gif, jpeg and .png format in Graphic Server widgets.</item>
	/// <item><see cref="PictureDevice"/> - A PictureDevice is an alternative to the ImageDevice in which a picture is drawn in either a circular manner (pie chart or radial view) or a linear manner (stacked or vertical bar chart).</item>
	/// <item><see cref="ShapeDevice"/> - A ShapeDevice is one of the simplest types of devices used to create graphical presentations.</item>
	/// <item><see cref="TextDevice"/> - A TextDevice allows you to overlay or embed displayable text within a widget.</item>
	/// </list>
	/// </para>
	/// <para>
	/// Some key features of the widget engine are:
	/// <list>
	/// <item>Provides methods to import and export XML property files of the widget that describes the presentation of each device and widget.</item>
	/// <item>Provides ability to render a widget in a .NET environment with very little effort.  Simply create one, add a few devices, call Paint to create a widget.</item>
	/// </list>
	/// </para>
	/// </summary>

	[TypeConverter(typeof(WidgetConverter))]
	[Browsable(true), DescriptionAttribute("This is the master Widget object.")]
	[CLSCompliant(true)]
	public partial class Widget : IAnnotationListConsumer
	{
        #region DragOp
        /// <summary>
        /// This enum specifies a drag operation on either a size or movement of a visual object. Used recursively by Widget Event Handlers.
        /// </summary>
        enum DragOp
        {
            None,
            Drag,
            Size
        };
        #endregion DragOp

        #region Private Members
        internal TemplateWidget propTemplate;
        internal DeviceList propDeviceList;
        internal Background propBackground;
        internal Border propBorder;
        internal WidgetAnnotationCollection propAnnotationList;

        internal string propImageMapUrl;
        internal string propTooltipText;
        internal string propImageMapExtraString;
        internal bool propEnableWebHotSpots;
        internal WidgetEventWrapper propWidgetEventsToEnable;
        internal WidgetDesigners propDesigners;
        internal bool propAutoInvalidate;
        internal Size propSize;
        internal SmoothingMode propSmoothingMode;
        internal AnimatedGif propAnimatedGif;

        internal System.Windows.Forms.Cursor theCursor;

        private VisualChartObject selectedObject = null;
        private int selectionWidth = 0;

        private DragOp dragOp = DragOp.None;
        private SizeHandle resizeHandle = SizeHandle.None;
        private Point resizeAnchorPoint;
        private Rectangle lastKnownRectangle;
        private System.Drawing.Size dragOffset;

        private WidgetSelectionChangedHandler onWidgetSelectionChangedEventHandler = null;
        private WidgetReadTemplateEventHandler onWidgetReadTemplateEventHandler = null;
        private WidgetChangedEventHandler onWidgetChangedEventHandler = null;

        private WidgetMouseEventHandler onMouseClickWidgetEventHandler = null;
        private WidgetMouseEventHandler onMouseMoveWidgetEventHandler = null;
        private WidgetMouseEventHandler onMouseHoverWidgetEventHandler = null;
        private WidgetMouseEventHandler onMouseWheelWidgetEventHandler = null;

        private PostPaintEventHandler onPostPaintEventHandler = null;
        private PrePaintEventHandler onPrePaintEventHandler = null;

        private bool reconcileRecalcEnabled = false;

        private ImageExporter imageExporter = null;

        #endregion Private Members

        #region App Properties

        #region Widget Template
        /// <summary>
        /// Indicates the Template associated with this widget.
        /// </summary>
        [CategoryAttribute("Template")]
        [BrowsableAttribute(true)]
        [DescriptionAttribute("Press the button to load a template.")]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [ReadOnlyAttribute(true)]
        [Editor(typeof(TemplateWidgetEditor), typeof(UITypeEditor))]
        public TemplateWidget TemplateLoad
        {
            get { return propTemplate; }
        }

        /// <summary>
        /// Indicates the Template associated with this widget.
        /// </summary>
        [CategoryAttribute("Template")]
        [BrowsableAttribute(true)]
        [DescriptionAttribute("Press the button save this template.")]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [ReadOnlyAttribute(true)]
        [Editor(typeof(TemplateWidgetEditor), typeof(UITypeEditor))]
        public TemplateWidget TemplateSave
        {
            get { return propTemplate; }
        }

        #endregion Widget Template

        #region Device List

        /// <summary>
        /// This device list should only be created or modified for the purposes of serialization. Do not create or modify a Device List directly.  Instead, call the proper methods in the <c>Widget</c> class.
        /// </summary>
        /// <remarks>
        /// You can also design the widget in the VWD environment.
        /// <para>To set the properties of a widget, select widget object and select device cell.  Select object to modify from drop down in the property window.</para>
        /// </remarks>
        [CategoryAttribute("Widget Objects")]
        [BrowsableAttribute(true)]
        [PersistenceMode(PersistenceMode.InnerProperty)]
        [DescriptionAttribute("Devices")]
        [NotifyParentProperty(true)]
        [DefaultValue(0)]
        [EditorAttribute(typeof(DeviceListEditor), typeof(UITypeEditor))]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
        public DeviceList DeviceList
        {
            get { return propDeviceList; }
        }

        #endregion Device List

        #region Background

        /// <summary>
        /// This BackColor property indicates what color will be drawn at the top of the shape.
        /// </summary>
        /// <remarks>
        /// You can also design the widget in the VWD environment.
        /// <para>If you set the EndColor AND you set BackColor to Transparent, then Background does not render.  Keep in mind that if you do set an EndColor, you should keep in mind that according to the GradientStyle you choose to employ, you are likely to create artifacts in your rendered widget.  Try it out on your target platform to ensure that it looks right.</para>
        /// </remarks>
        [CategoryAttribute("Appearance")]
        [BrowsableAttribute(true)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
        [DescriptionAttribute("Expand to see background properties.")]
        [PersistenceMode(PersistenceMode.InnerProperty)]
        [NotifyParentProperty(true)]
        public Background Background
        {
            get { return propBackground; }
        }

        #endregion Background

        #region Border

        /// <summary>
        /// This property specifies the Border of the widget.
        /// </summary>
        /// <returns>Object of type Border</returns>
        [CategoryAttribute("Appearance")]
        [BrowsableAttribute(true)]
        [NotifyParentProperty(true)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
        [DescriptionAttribute("Expand to see border properties.")]
        [PersistenceMode(PersistenceMode.InnerProperty)]
        public Border Border
        {
            get { return propBorder; }
        }

        #endregion Border

        #region Annotation List

        /// <summary>
        /// Gets the read-only collection of WidgetAnnotations.
        /// </summary>
        /// <returns>A WidgetAnnotationCollecton object.</returns>
        /// <remarks>
        /// You can also design the widget in the VWD environment.
        /// <para>To set the properties of a widget, select widget object and select Annotation cell.  Select object to modify from drop down in the property window.</para>
        /// </remarks>
        [CategoryAttribute("Widget Objects")]
        [BrowsableAttribute(true)]
        [PersistenceMode(PersistenceMode.InnerProperty)]
        [DescriptionAttribute("Press the button to pop up the annotation list dialog.")]
        [NotifyParentProperty(true)]
        [DefaultValue(0)]
        [EditorAttribute(typeof(WidgetAnnotationListEditor), typeof(UITypeEditor))]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
        public WidgetAnnotationCollection AnnotationList
        {
            get { return propAnnotationList; }
        }

        #endregion Annotation List

        #region Image Map

        /// <summary>
        /// This method controls whether or not you want to generate entries in the image map for the widget.
        /// </summary>
        [CategoryAttribute("Data")]
        [BrowsableAttribute(true)]
        [DescriptionAttribute("Specifies whether or not to enable hot spots for web images.")]
        [DefaultValue(true)]
        [NotifyParentProperty(true)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public bool EnableWebHotSpots
        {
            get { return propEnableWebHotSpots; }
            set { propEnableWebHotSpots = value; }
        }

        /// <summary>
        /// Indicates the URL to load when the widget area is clicked on.
        /// </summary>
        /// <returns>String containing Url of web page.</returns>
        [CategoryAttribute("Data")]
        [BrowsableAttribute(true)]
        [DescriptionAttribute("Indicates the URL to load when the widget area is clicked on.")]
        [DefaultValue("")]
        [NotifyParentProperty(true)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public string ImageMapUrl
        {
            get { return propImageMapUrl; }
            set { propImageMapUrl = value; }
        }

        /// <summary>
        /// Indicates the text to display in the popup tooltip.
        /// </summary>
        /// <returns>String containing text to display in popup.</returns>
        [CategoryAttribute("Data")]
        [BrowsableAttribute(true)]
        [DescriptionAttribute("Indicates the text to display in the popup tooltip.")]
        [DefaultValue("")]
        [NotifyParentProperty(true)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public string TooltipText
        {
            get { return propTooltipText; }
            set { propTooltipText = value; }
        }

        /// <summary>
        /// This method allows the caller to specify an extra string to embed in a widget's image map entry.
        /// </summary>
        /// <returns>String containing extra data for the image map HREF tag.</returns>
        [CategoryAttribute("Data")]
        [BrowsableAttribute(true)]
        [DescriptionAttribute("Specifies an extra string to embed in the wiget's image map entry.")]
        [DefaultValue("")]
        [NotifyParentProperty(true)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public string ImageMapExtraString
        {
            get { return propImageMapExtraString; }
            set { propImageMapExtraString = value; }
        }

        #endregion Image Map

        #region WidgetEventsToEnable

        /// <summary>
        /// This method specifies which events you want the widget to fire.
        /// </summary>
        /// 
        /// <remarks>
        /// <b>Note:</b> Important!  For better performance, only enable events that need to be fired.
        /// </remarks>
        /// 
        /// <returns>Object of type WidgetEventWrapper</returns>
        [BrowsableAttribute(true)]
        [DescriptionAttribute("Expand to see possible Widget events.")]
        [NotifyParentProperty(true)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
        [PersistenceMode(PersistenceMode.InnerProperty)]
        public WidgetEventWrapper WidgetEventsToEnable
        {
            get { return propWidgetEventsToEnable; }
        }

        #endregion WidgetEventsToEnable

        #region Designers

        /// <summary>
        /// Indicates the types of designers supported by the widget.
        /// </summary>
        [BrowsableAttribute(true)]
        [DescriptionAttribute("Expand to see Designers.")]
        [CategoryAttribute("Designers")]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
        [PersistenceMode(PersistenceMode.InnerProperty)]
        [NotifyParentProperty(true)]
        public Widgets.WidgetDesigners Designers
        {
            get{ return propDesigners; }
        }

        #endregion Designers

        #region Invalidation

        /// <summary>
        /// Value indicating whether or not to autoinvalidate the widget's client region.
        /// </summary>
        /// <value>A true value indicates that the widget can autoinvalidate.</value>
        /// <returns>Boolean value.</returns>
        [BrowsableAttribute(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public bool AutoInvalidate
        {
            get { return propAutoInvalidate; }
			set { propAutoInvalidate = value; }
        }

        #endregion Invalidation

        #region Widget size
        /// <summary>
        /// Retrieve the widget's size.
        /// </summary>
        /// <value>A Size object containing the width and height.  Both dimensions must be at least 100 (pixels).</value>
        [BrowsableAttribute(false)]
        public Size Size
        {
            get { return propSize; }
            
            set
            {
                Size tempSize = propSize;
                propSize = value;

                if ((propSize.Height < 100)) propSize.Height = 100;
                if ((propSize.Width < 100)) propSize.Width = 100;

                ProcessAnchoredObject(tempSize, propSize);
            }
        }

        #endregion Widget size

        #region Smoothing Mode
        /// <summary>
        /// Specifies the smoothing mode for the widget's graphics displaysurface.
        /// </summary>
        /// <value>The <c>SmoothingMode</c> enumeration is valid.</value>
        /// <example>
        /// myWidget.SmoothingMode = SmoothingMode.None;
        /// myWidget.SmoothingMode = SmoothingMode.AntiAlias;
        /// </example>
        [Description("Modifies smoothing mode (anti-aliasing) of lines and curves of widget.")]
        [ReadOnly(false)]
        [Browsable(false)]
        [DefaultValue(SmoothingMode.HighQuality)]
        [NotifyParentProperty(true)]
        public SmoothingMode SmoothingMode
        {
            get {return propSmoothingMode;}
            set
            {
				if(value == SmoothingMode.Invalid)
				{
					value = SmoothingMode.AntiAlias;
				}
			
				propSmoothingMode = value;
            }
        }

        #endregion Smoothing Mode

        #region Animated Gif
        /// <summary>
        /// Gets reference to the animated Gif option.
        /// </summary>
        /// <remarks>
        /// You can also design the widget in the VWD environment.
        /// <para>To set the properties of a widget, select widget object and select Animated Gif cell.  Select object to modify from drop down in the property window.</para>
        /// </remarks>
        [BrowsableAttribute(false)]
        [NotifyParentProperty(true)]
        [PersistenceMode(PersistenceMode.InnerProperty)]
        [Description("Allows one to create an Animated Gif from chart images.")]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
        public AnimatedGif AnimatedGif
        {
            get{ return propAnimatedGif; }
            set
            {
                propAnimatedGif = value;
            }
        }

        #endregion Animated Gif
        #endregion App Properties

        #region Constructor and destructor
        /// <summary>
        /// Destructor
        /// </summary>
        ~Widget()
        {
            UnregisterForEvents();
        }
        #endregion Constructor and destructor

        #region Methods
        /// <summary>
        /// This method returns the selected object.
        /// </summary>
        /// <returns>Reference to a VisualChartObject (from which devices and annotations are derived).</returns>
        public VisualChartObject GetSelectedObject()
        {
            return this.selectedObject;
        }

        /// <summary>
        /// This is used to unregister back from devices and annotations so garbage is collected promptly.
        /// </summary>
        protected void UnregisterForEvents()
        {
            propBackground.PropertyChangedEvent -= new SolvoTro.IxsaVex.Charting.PropertyObject.PropertyChangedEventHandler(this.PropertyChangedHandler);
            propBorder.PropertyChangedEvent     -= new SolvoTro.IxsaVex.Charting.PropertyObject.PropertyChangedEventHandler(this.PropertyChangedHandler);

            foreach (Annotation ann in this.AnnotationList)
            {
                ann.PropertyChangedEvent    -= new SolvoTro.IxsaVex.Charting.PropertyObject.PropertyChangedEventHandler(this.PropertyChangedHandler);
            }

            foreach (DeviceBase dev in this.DeviceList)
            {
                dev.PropertyChangedEvent    -= new SolvoTro.IxsaVex.Charting.PropertyObject.PropertyChangedEventHandler(this.PropertyChangedHandler);
            }        
        }

        /// <summary>
        /// This method allows the caller to perform an explicit layout on all devices of the widget.
        /// </summary>
        /// <param name="deviceLayoutData">This obect specifies a rectangle within which all devices will be placed as well as one of 14 types of detailed layout.</param>
        internal void DeviceLayout(LayoutData deviceLayoutData, int numToSkip)
        {
            this.DeviceList.DeviceLayout(deviceLayoutData, numToSkip, this.Size);
        }

        /// <summary>
        /// This method allows the caller to generate the LayoutData structure from the current widget's device layout.
        /// </summary>
        /// <remarks>Call this method to serialize a widget's layout structure that specifies the layout management to use as well as the bounds and scaling within which to restrict any layout algorithms.</remarks>
        /// <returns>An updated LayoutData structure reflecting layout information of the current devices laid out in the widget.</returns>
        internal LayoutData GenerateDeviceLayoutData()
        {
            return this.DeviceList.GenerateDeviceLayoutData(this.Size);
        }

        /// <summary>
        /// This method allows the caller to read the XML properties of the widget from an existing XmlNode object.
        /// </summary>
        /// <remarks>
        /// This method will read the following widget properties:
        /// <list>
        ///		<item>Read background properties</item>
        ///		<item>Read border properties</item>
        ///		<item>Read enable web hot spots property</item>
        ///		<item>Read tooltip text property</item>
        ///		<item>Read width and height properties</item>
        ///		<item>Read image map url</item>
        ///		<item>Read all annotations in the widget</item>
        ///		<item>Read all the devices in the widget</item>
        ///		<item>Lays out the widget devices according the the layout properties</item>
        /// </list>
        /// </remarks>
        /// <param name="node">The parent XmlNode of widget XmlNodes.</param>
        /// <param name="flags">The widget template flags.</param>
        public void ReadProperties(XmlNode node, TemplateWidgetFlags flags)
        {
            try
            {
                //record the count of devices.
                int count = this.DeviceList.Count;


                if (flags.IgnoreWidgetSize == false)
                {
                    int width = Size.Width;
                    int height = Size.Height;

                    if (XmlHelper.DoesElementExist(node, "width"))  width  = XmlHelper.ReadElementInt(node, "width");
                    if (XmlHelper.DoesElementExist(node, "height")) height = XmlHelper.ReadElementInt(node, "height");

                    bool recalcEnabled = reconcileRecalcEnabled;
                    reconcileRecalcEnabled = false;
                    Size = new Size(width, height);
                    reconcileRecalcEnabled = recalcEnabled;
                }

                if (flags.IgnoreWidgetProperties == false)
                {
                    if (XmlHelper.DoesElementExist(node, "imageMapUrl")) ImageMapUrl = XmlHelper.ReadElementString(node, "imageMapUrl");
                    if (XmlHelper.DoesElementExist(node, "tooltipText")) TooltipText = XmlHelper.ReadElementString(node, "tooltipText");
                    if (XmlHelper.DoesElementExist(node, "enableWebHotSpots")) EnableWebHotSpots = XmlHelper.ReadElementBoolean(node, "enableWebHotSpots");
                    if (XmlHelper.DoesElementExist(node, "imageMapExtraString")) ImageMapExtraString = XmlHelper.ReadElementString(node, "imageMapExtraString");

                    if (XmlHelper.DoesElementExist(node, "widgetBackground")) this.Background.ReadProperties(XmlHelper.GetChildNode(node, "widgetBackground"), flags);
                    if (XmlHelper.DoesElementExist(node, "widgetBorder"))     this.Border.ReadProperties(XmlHelper.GetChildNode(node, "widgetBorder"), flags);
                    if (XmlHelper.DoesElementExist(node, "widgetEventsToEnable")) this.WidgetEventsToEnable.ReadProperties(XmlHelper.GetChildNode(node, "widgetEventsToEnable"), flags);
                }

                if (XmlHelper.DoesElementExist(node, "annotationList")) this.AnnotationList.ReadProperties(XmlHelper.GetChildNode(node, "annotationList"), flags);
                if (XmlHelper.DoesElementExist(node, "deviceList")) this.DeviceList.ReadProperties(XmlHelper.GetChildNode(node, "deviceList"), flags);

                if (flags.IgnoreDeviceLayout == false)
                {
                    bool recalcEnabled = reconcileRecalcEnabled;
                    reconcileRecalcEnabled = false;
                    if (XmlHelper.DoesElementExist(node, "deviceLayoutData"))
                    {
                        LayoutData deviceLayoutData = new LayoutData();
                        deviceLayoutData.ReadProperties(XmlHelper.GetChildNode(node, "deviceLayoutData"));

                        //layout the existing devices
                        DeviceLayout(deviceLayoutData, count);
                    }
                    reconcileRecalcEnabled = recalcEnabled;
                }
			}
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// This method allows the caller to read the XML properties of the widget from a file.
        /// </summary>
        /// <remarks>
        /// User should refer to the Docs directory for a syntax description of the XML file.
        /// <para>To read in a default widget (no devices) use this method to read in a widget file from a directory. A widget file must exist for the widget to be rendered.  Note: For an example of a standard widget file, look at the widget file in the Debug/widgets directory.</para>
        /// </remarks>
        /// <param name="filename">The filename containing the widget properties to read.</param>
        /// <param name="flags">The widget template flags.</param>
        public void ReadWidgetProperties(string filename, TemplateWidgetFlags flags)
        {
            FileStream fs = new FileStream(filename, FileMode.Open, FileAccess.Read, FileShare.Read);
            this.ReadWidgetProperties(fs, flags);
            fs.Close();
        }

        /// <summary>
        /// This method allows the caller to read the XML properties of the widget from an IO stream.
        /// </summary>
        /// <param name="stream">The file to read the widget properties from.</param>
        /// <param name="flags">The widget template flags.</param>
        public void ReadWidgetProperties(Stream stream, TemplateWidgetFlags flags)
        {
            if (flags == null)
                flags = new TemplateWidgetFlags();

            bool autoInvalidateSave = this.AutoInvalidate;
            this.AutoInvalidate = false;   // turn off autoinvalidate temporarily
            try
            {
				if (stream.Position != 0) stream.Position = 0;

                XmlDocument doc = new XmlDocument();
                XmlTextReader xmlTextReader  = new XmlTextReader(stream);
                xmlTextReader.XmlResolver = null;

                doc.Load(xmlTextReader);
                
                XmlElement root = doc.DocumentElement;
                XmlNode widgetNode = root;

                if (root.Name.Equals("widget") == false)
                {
                    XmlNodeList widgetNodes = root.GetElementsByTagName("widget");
                    if (widgetNodes.Count == 0)
                    {
                        if (xmlTextReader != null)
                            xmlTextReader.Close();

                        this.AutoInvalidate = autoInvalidateSave;
                        return;
                    }

                    widgetNode = widgetNodes[0];
                }

                ReadProperties(widgetNode, flags);

                //clean up
                doc = null;

                if (xmlTextReader != null)
                    xmlTextReader.Close();
			}
            catch (Exception)
            {
			}

			this.AutoInvalidate = autoInvalidateSave;

			FireWidgetChangedEvent(new Rectangle(0,0,this.Size.Width, this.Size.Height));
			FireWidgetReadTemplateEvent();
		}

        /// <summary>
        /// This method returns template flags that read or write all widget properties, including defaults and layouts.
        /// </summary>
        /// <returns>A TemplateWidgetFlags object with IgnoreDefaults, IgnoreAnnotationLayout and IgnoreDeviceLayout set to false.</returns>
        public static TemplateWidgetFlags GetAllWidgetPropertyFlags()
        {
            TemplateWidgetFlags flags = new TemplateWidgetFlags();
            flags.IgnoreDefaults = false;
            flags.IgnoreAnnotationLayout = false;
            flags.IgnoreDeviceLayout = false;
            return flags;
        }

        /// <summary>
        /// This method allows the caller to read all the XML properties of the widget from a file.
        /// </summary>
        /// <remarks>
        /// User should refer to the Docs directory for a syntax description of the XML file.
        /// <para>To read in a default widget (no devices) use this method to read in a widget file from a directory. A widget file must exist for the widget to be rendered.  Note: For an example of a standard widget file, look at the widget file in the Debug/widgets directory.</para>
		/// </remarks>
        /// <param name="filename">The file name to read the widget properties from.</param>
        public void ReadAllWidgetProperties(string filename) // we use this for documentation display reasons.
        {
            this.ReadWidgetProperties(filename, Widget.GetAllWidgetPropertyFlags());
        }

        /// <summary>
        /// This method allows the caller to read all the XML properties of the widget from an IO stream.
        /// </summary>
        /// <remarks>
        /// No widget flags are set by this method except that the IgnoreDefaults is set to false so that an explicit reconstruction is made.  This means that initial widget property values are ignored.
        /// </remarks>
        /// <param name="stream">The IO stream to read the widget properties from.</param>
        public void ReadAllWidgetProperties(Stream stream) // we use for documentation display reasons.
        {
            this.ReadWidgetProperties(stream, Widget.GetAllWidgetPropertyFlags());
        }

        /// <summary>
        /// This method allows the caller to write XML properties of the widget to an existing XmlDocument object.
        /// </summary>
        /// <remarks>
        /// The following widget properties are written by this method:
        /// <list>
        ///		<item>Write all background properties</item>
        ///		<item>Write all border properties</item>
        ///		<item>Write the enable web hot spots property</item>
        ///		<item>Write the tooltip text property</item>
        ///		<item>Write the width and height properties</item>
        ///		<item>Write XML properties of all widget annotations</item>
        ///		<item>Write all device properties</item>
        ///		<item>Write all device layout properties</item>
        /// </list>
        /// </remarks>
        /// <param name="doc">An existing XmlDocument for which to add a new node.</param>
        /// <param name="nodeName">The name of the root widget node.</param>
        /// <param name="flags">The widget flags.</param>
        /// <returns>An XmlElement representing the properties of the entire widget.</returns>
        public XmlElement WriteProperties(XmlDocument doc, TemplateWidgetFlags flags, string nodeName)
        {
            XmlElement root = doc.CreateElement(nodeName);

            try
            {
                XmlNode child;

                if (flags.IgnoreWidgetProperties == false)
                {
                    if (XmlHelper.IgnoreDefaultValue(flags, this, "EnableWebHotSpots") == false)
                        XmlHelper.WriteElementString(doc, root, "enableWebHotSpots", this.EnableWebHotSpots.ToString());

                    if (XmlHelper.IgnoreDefaultValue(flags, this, "ImageMapExtraString") == false)
                        XmlHelper.WriteElementString(doc, root, "imageMapExtraString", this.ImageMapExtraString);

                    if (XmlHelper.IgnoreDefaultValue(flags, this, "ImageMapUrl") == false)
                        XmlHelper.WriteElementString(doc, root, "imageMapUrl", this.ImageMapUrl);

                    if (XmlHelper.IgnoreDefaultValue(flags, this, "TooltipText") == false)
                        XmlHelper.WriteElementString(doc, root, "tooltipText", this.TooltipText);

                    child = this.Background.WriteProperties(doc, flags, "widgetBackground");
                    if (child != null) root.AppendChild(child);

                    child = this.Border.WriteProperties(doc, flags, "widgetBorder");
                    if (child != null) root.AppendChild(child);

                    child = this.WidgetEventsToEnable.WriteProperties(doc, flags, "widgetEventsToEnable");
                    if (child != null) root.AppendChild(child);
                }

                if (flags.IgnoreWidgetSize == false)
                {
                    XmlHelper.WriteElementString(doc, root, "width", this.Size.Width.ToString());
                    XmlHelper.WriteElementString(doc, root, "height", this.Size.Height.ToString());
				}

                XmlElement xelement = this.AnnotationList.WriteProperties(doc, flags, "annotationList");
                if (xelement != null) root.AppendChild(xelement);

                xelement = this.DeviceList.WriteProperties(doc, flags, "deviceList");
                if (xelement != null) root.AppendChild(xelement);

                if (flags.IgnoreDeviceLayout == false)
                {
                    xelement = this.GenerateDeviceLayoutData().WriteProperties(doc, "deviceLayoutData");
                    if (xelement != null) root.AppendChild(xelement);
                }
			}
            catch (Exception)
            {
            }
				
            if (root.HasChildNodes == false)
                root = null;

			return root;
		}


        /// <summary>
        /// This method allows the caller to write the XML properties of the widget to a file.
        /// </summary>
        /// <param name="filename">The file name to read the widget properties from.</param>
        /// <param name="flags">The widget flags.</param>
		public void WriteWidgetProperties(string filename, TemplateWidgetFlags flags)
		{
			FileStream fs = new FileStream(filename, FileMode.Create);
			this.WriteWidgetProperties(fs, flags);
			fs.Close();
        }

        /// <summary>
        /// This method allows the caller to write XML properties of the widget to an IO stream.
        /// </summary>
        /// <param name="stream">The IO stream to read the widget properties from.</param>
        /// <param name="flags">The widget flags.</param>
        public void WriteWidgetProperties(Stream stream, TemplateWidgetFlags flags)
		{
			if (flags == null)
                flags = new TemplateWidgetFlags();

			try
            {
                XmlDocument doc = new XmlDocument();
                XmlElement root = WriteProperties(doc, flags, "widget");
                if (root != null)
                {
                    doc.AppendChild(root);

                    //save the XML as UTF-8 encoding
                    XmlTextWriter writer = new XmlTextWriter(stream, null);
                    writer.Formatting = Formatting.Indented;
                    writer.WriteStartDocument();
                    writer.WriteComment("SolvoTro Widget Properties");
                    doc.WriteTo(writer);
                    writer.WriteEndDocument();
                    writer.Flush();
                    writer.Close();
                }
			}
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// This method allows the caller to write the XML properties of the entire widget to a file.
        /// </summary>
        /// <remarks>User should refer to the Doc directory for a syntax description of the XML file.</remarks>
        /// <param name="filename">The file name to read the widget properties from.</param>
        public void WriteAllWidgetProperties(string filename)
        {
            this.WriteWidgetProperties(filename, Widget.GetAllWidgetPropertyFlags());
        }

        /// <summary>
        /// This method allows the caller to write all the XML of a widget to an IO stream.
        /// </summary>
        /// <remarks>No widget flags are set by this method except that the IgnoreDefaults is set to false so that an explicit reconstruction is made.  This means that initial widget property values are ignored.</remarks>
        /// <param name="stream">The IO stream to write the widget properties to.</param>
        public void WriteAllWidgetProperties(Stream stream)
        {
            this.WriteWidgetProperties(stream, Widget.GetAllWidgetPropertyFlags());
        }

        /// <summary>
        /// This method allows the caller to write all the widget properties to an image map string.
        /// </summary>
        /// <returns>String containing entire image map overlay information.</returns>
        public string WriteImageMapString()
        {
            return WriteImageMapString("WidgetImageMap");
        }

        /// <summary>
        /// This method allows the caller to write all the widget properties to an image map string.
        /// </summary>
        /// <param name="ImageMapName">Name of the image map entry to write to the widget's image map string.</param>
        /// <returns>String containing entire image map overlay information.</returns>
        public string WriteImageMapString(string ImageMapName)
        {
            try
            {
                StringWriter sWriter = new StringWriter();
                HtmlTextWriter writer = new HtmlTextWriter(sWriter);
                this.RenderImageMap(writer, ImageMapName);
                sWriter.Close();

                return sWriter.ToString();
            }
            catch (Exception)
            {
                return "";
            }
        }

        /// <summary>
        /// This method allows the caller to render the image map info.
        /// </summary>
        /// <remarks>
        /// Rendering individual device information into the image map.
        /// <para>Rendering individual annotation information into the image map.</para>
        /// <para>Rendering of the image map <b>AREA</b> node which contains a set of devices that can be clicked upon.</para>
        /// </remarks>
        /// <param name="output">Reference to an HTML output writer object.</param>
        /// <param name="ImageMapName">String containing the name to give the image map entries object.</param>
        public void RenderImageMap(HtmlTextWriter output, string ImageMapName)
        {
            if (this.propEnableWebHotSpots == false) return;

            output.Write(output.NewLine);
            output.Write('<');
            output.Write("MAP NAME=");
            output.Write('"');

            if (ImageMapName.Length > 0)
                output.Write(ImageMapName.ToString());
            else
                output.Write("widgetmap");

            output.Write('"');
            output.Write('>');

            this.propAnnotationList.WriteImageMapInfo(output);
            this.propDeviceList.WriteImageMapInfo(output);

            output.Write(output.NewLine);
            output.Write('<');
            output.Write("AREA SHAPE=");
            output.Write("RECT");
            output.Write(' ');
            output.Write("COORDS=");
            output.Write('"');

            Point UpperLeft = new Point(0, 0);
            Point LowerRight = new Point(this.Size.Width, this.Size.Height);

            StringBuilder sb = new StringBuilder();
            string strPath = sb.AppendFormat("{0},{1} {2},{3}", UpperLeft.X, UpperLeft.Y, LowerRight.X, LowerRight.Y).ToString();
            output.Write(strPath);

            output.Write('"');
            output.Write(' ');

            if (this.ImageMapUrl != null && this.ImageMapUrl.Length > 0)
            {
                output.Write("HREF=");
                output.Write('"');
                output.Write(System.Web.HttpUtility.HtmlAttributeEncode(this.ImageMapUrl));
                output.Write('"');
                output.Write(' ');
          }

            output.Write("ALT=");
            output.Write('"');
            output.Write(System.Web.HttpUtility.HtmlAttributeEncode(this.TooltipText));
            output.Write('"');

            output.Write(this.ImageMapExtraString);

            output.Write('>');
            output.Write(output.NewLine);
            output.Write("</");
            output.Write("MAP");
            output.Write('>');
            output.Write(output.NewLine);
        }

        #region private methods

        /// <summary>
        /// This method allows the caller to create a new background object.
        /// </summary>
        /// <remarks>
        /// If a background object already exists as a part of the widget, no new one is created.
        /// </remarks>
        private void CreateBackground()
        {
            if (this.propBackground == null)
            {
                //create a new background object
                this.propBackground = new Background();
            }

            //catch any change event on the background (if not already)
            //so we can perform caching or redrawing requests
            this.propBackground.PropertyChangedEvent += new SolvoTro.IxsaVex.Charting.PropertyObject.PropertyChangedEventHandler(this.PropertyChangedHandler);
        }

        /// <summary>
        /// This method allows the caller to create a new border object.
        /// </summary>
        /// <remarks>
        /// If a border object already exists as a part of the widget, no new one is created.
        /// </remarks>
        private void CreateBorder()
        {
            if (this.propBorder == null)
            {
                //create a border object
                this.propBorder = new Border();
            }

            //catch any change events on the border (if not already)
            //so we can perform caching or redrawing requests
            this.propBorder.PropertyChangedEvent += new SolvoTro.IxsaVex.Charting.PropertyObject.PropertyChangedEventHandler(this.PropertyChangedHandler);
        }

        /// <summary>
        /// This method attempts to reposition AnchoredDevices and recalculate the DeviceLayout if they exist after the widget size changes.
        /// </summary>
        /// <param name="oldSize"></param>
        /// <param name="newSize"></param>
        private void ProcessAnchoredObject(Size oldSize, Size newSize)
        {
            // to create a widget, several actions occur which inadvertently call .Size for the widget.
            // dont call ReColcLayout if we're still in the constructor.
            // the reactor will envoke it for us as it's the last line called.
            if (reconcileRecalcEnabled == false)
                return;

            foreach (Annotation ann in this.AnnotationList)
            {
                ann.ProcessAnchor(oldSize, newSize);
            }

            foreach (DeviceBase dev in this.DeviceList)
            {
                dev.ProcessAnchor(oldSize, newSize);
            }
        }

        /// <summary>
        /// This method performs autoinvalidation of the device caches.
        /// </summary>
        /// <param name="sender">The object associated with the event.</param>
        /// <param name="e">The event arguments that contain property changes that are cached internally. This includes events for background,border and text changes as well as Invalidate messages.</param>
        public void PropertyChangedHandler(object sender, PropertyEventArgs e)
        {
            if (this.AutoInvalidate == false && e.alwaysForceInvalidate == false) return;

            if (e.Invalidate)
                if (   e.InvalidateRect.X == 0 
                    && e.InvalidateRect.Y == 0 
                    && e.InvalidateRect.Width == 0 
                    && e.InvalidateRect.Height == 0) 
                    FireWidgetChangedEvent(new Rectangle(0,0,this.Size.Width, this.Size.Height)); 
                else 
                    FireWidgetChangedEvent(e.InvalidateRect);
            else
                if( e.InvalidateChart)   
                    FireWidgetChangedEvent(new Rectangle(0,0, this.Size.Width, this.Size.Height)); 
        }

        #endregion private methods

        /// <summary>
        /// This method returns a WidgetAnnotation which represents a text annotation block at the specified zero-based index in the data model.
        /// </summary>
        /// <param name="index">A zero-based index specifying the i-th annotation.</param>
        /// <returns>Reference to a WidgetAnnotation instance or null if none with the specified index.</returns>
        public Annotation GetAnnotation(int index)
        {
            if (index >= 0 && index < this.AnnotationList.Count)
                return (Annotation)this.AnnotationList[index];
            else
                return null;
        }

        /// <summary>
        /// Use this method to suppress auto calculation of layout and clipping rectangles while in your batching process.  This method along with EndInit provides a batch initialization mechanism.
        /// </summary>
        /// <remarks>Performing an <c>Invalidate()</c> is much quicker than performing a <c>BeginInit()/EndInit()</c> because the former completely bypasses the recalc process while the latter does a full recalc but does not paint the widget.  If you are changing global properties that do not impact:
        ///   <list>
        ///		<item>Device Placement</item>
        ///		<item>Device Clipping</item>
        ///		<item>Annotation Repositioning</item>
        ///		<item>Annotation Clipping</item>
        ///	  </list>
		///	  Then simply change the global properties of the widget and call <c>Invalidate()</c>
        /// </remarks>
        public void BeginInit()
        {
            reconcileRecalcEnabled = false;
        }

        /// <summary>
        /// Use this method to resume auto calculation of layout and clipping rectangles after your batching process is complete.  This method along with BeginInit provides a batch initialization mechanism.
        /// </summary>
        public void EndInit()
        {
            reconcileRecalcEnabled = true;
        }

        /// <summary>
        /// Specifies the painting surface for the widget. Even when Paint is called, the geometry of the widget is sometimes recalculated.
        /// </summary>
        /// <param name="e">PaintEventArgs object containing graphics surface and clipping rectangle.</param>
        /// <param name="drawSelection">If true, then when an object of the widget is selected, it will have selection graphics drawn.</param>
        public void Paint(PaintEventArgs e, bool drawSelection)
        {
            e.Graphics.SmoothingMode = propSmoothingMode;

            Region savedRegion = e.Graphics.Clip;
			Rectangle r = new Rectangle(0,0,Size.Width, Size.Height);
            e.Graphics.SetClip(r);

			//paint elements of widget
			PaintBackground(e);
            PaintBorder(e);

            Matrix originalXfrm = new System.Drawing.Drawing2D.Matrix();
            originalXfrm = e.Graphics.Transform;

            if (onPrePaintEventHandler != null)
                this.onPrePaintEventHandler(e);

            e.Graphics.Transform = originalXfrm;

			//paint all visible objects
			PaintVisualWidgetObjects(e);

            if (this.IsVisualObjectSelected())
            {
                if (drawSelection) // we need this so that inheritance works properly.
                    this.selectedObject.PaintSelectionGraphics(e);
			}

            if (onPostPaintEventHandler != null)
                this.onPostPaintEventHandler(e);

            e.Graphics.SetClip(savedRegion, System.Drawing.Drawing2D.CombineMode.Replace);
        }

        /// <summary>
        /// Export the current widget to a Stream format.
        /// </summary>
        /// <param name="g">Windows forms graphics object.</param>
        /// <param name="fileName">Name of the export file to create.</param>
        /// <param name="imageFormat">Any of the .NET System.Drawing.Imaging ImageFormats:  <c>Jpeg</c> | <c>Bmp</c> | <c>Gif</c> | <c>Png</c> | <c>Tiff</c> | <c>Wmf</c></param>
        public void Export(Graphics g, string fileName, ImageFormat imageFormat)
        {
            imageExporter.Export(g, fileName, imageFormat);
        }

        /// <summary>
        /// Export the current widget to the file format of choice.
        /// </summary>
        /// <param name="fileName">Name of the export file to create.</param>
        /// <param name="imageFormat">Any of the .NET System.Drawing.Imaging ImageFormats:  <c>Jpeg</c> | <c>Bmp</c> | <c>Gif</c> | <c>Png</c> | <c>Tiff</c> | <c>Wmf</c>.</param>
        /// <remarks>For optimal performance and speed, you might want to consider initializing the graphics device for yourself once in your program and then calling Export() once to genearted a multiple series of images for exportation.</remarks>
        public void Export(string fileName, ImageFormat imageFormat)
        {
            imageExporter.Export(fileName, imageFormat);
        }

		/// <summary>
		/// Export the current widget to a .Gif file.
		/// </summary>
		/// <param name="fileName">Name of the export file to create.</param>
		/// <remarks>For optimal performance and speed, you might want to consider initializing the graphics device for yourself once in your program and then calling Export() once to genearted a multiple series of images for exportation.</remarks>
        public void Export(string fileName)
        {
            imageExporter.Export(fileName);
        }

        /// <summary>
        /// This method allows you to place a custom gif palette when saving your Widget to a file in Gif format.
        /// </summary>
        /// <param name="fileName">Name of the file to create.</param>
        /// <param name="gifPalette">The required Gif palette for the new image.  See class declaration for format.</param>
        /// <remarks>The palette is created using the Quantize class.</remarks>
        public void Export(string fileName, GifColorPalette gifPalette)
        {
            imageExporter.Export(fileName, gifPalette);
        }

        /// <summary>
        /// Export the current widget to a .Gif file.
        /// </summary>
        /// <param name="fileName">Name of the export file to create.</param>
	    /// <param name="colorArray">Available colors in the resulting gif file.</param>
        public void Export(string fileName, ArrayList colorArray)
        {
            imageExporter.Export(fileName, colorArray);
        }

        /// <summary>
        /// This method performs the same function as "Export (string filename)" except that you can specify your own graphics device so no device initialization is needed when exporting a number of widgets to a file.
        /// </summary>
        /// <param name="g">Graphics device to use when drawing the widget.</param>
        /// <param name="fileName">Name of the file to create.</param>
        public void Export(Graphics g, string fileName)
        {
            imageExporter.Export(g, fileName);
        }

        /// <summary>
        /// This method performs the same function as "Export (string filename, GifColorPalette gifPalette)" except that you can specify your own graphics device so no device initialization is needed when exporting a number of widgets to a file.
        /// </summary>
        /// <param name="g">Graphics device to use when drawing the widget.</param>
        /// <param name="fileName">Name of the file to create.</param>
        /// <param name="gifPalette">The required Gif palette for the new image.  See class declaration for format.</param>
        /// <remarks>The palette is created using the Quantize class.</remarks>
        public void Export(Graphics g, string fileName, GifColorPalette gifPalette)
        {
            imageExporter.Export(g, fileName, gifPalette);
        }

        /// <summary>
        /// This method allows you to export a widget into a file pointer.
        /// </summary>
        /// <param name="g">Graphics device to use when drawing the widget.</param>
        /// <param name="s">The file stream to write.</param>
		/// <param name="imageFormat">Any of the .NET System.Drawing.Imaging ImageFormats:  <c>Jpeg</c> | <c>Bmp</c> | <c>Gif</c> | <c>Png</c> | <c>Tiff</c> | <c>Wmf</c>.</param>
		public void Export(Graphics g, System.IO.Stream s, ImageFormat imageFormat)
		{
			imageExporter.Export(g, s, imageFormat);
		}

		public void Export(Graphics g, System.IO.Stream s, ImageFormat imageFormat, GifColorPalette gifPalette)
		{
			imageExporter.Export(g, s, imageFormat, gifPalette);
		}

		/// <summary>
		/// This method allows you to export a widget to a file pointer.
		/// </summary>
		/// <param name="s">The file pointer to write to.</param>
		/// <param name="imageFormat">Any of the .NET System.Drawing.Imaging ImageFormats:  <c>Jpeg</c> | <c>Bmp</c> | <c>Gif</c> | <c>Png</c> | <c>Tiff</c> | <c>Wmf</c>.</param>
		public void Export(System.IO.Stream s, ImageFormat imageFormat)
		{
            imageExporter.Export(s, imageFormat);
		}

        /// <summary>
        /// This method allows you to export a widget to a file pointer.
        /// </summary>
        /// <param name="s">The file pointer to write to.</param>
        /// <param name="imageFormat">Any of the .NET System.Drawing.Imaging ImageFormats:  <c>Jpeg</c> | <c>Bmp</c> | <c>Gif</c> | <c>Png</c> | <c>Tiff</c> | <c>Wmf</c>.</param>
        /// <param name="gifPalette">The required Gif palette for the new image.  Use <c>Widget.GetOctreeQuantizedPalette(defaultWidth, defaultHeight);</c> to get the current widget's underlying color palette.</param>
        public void Export(System.IO.Stream s, ImageFormat imageFormat, GifColorPalette gifPalette)
		{
            imageExporter.Export(s, imageFormat, gifPalette);
		}

		/// <summary>
		/// This method allows you to export a widget to a file pointer.
		/// </summary>
		/// <param name="s">The file pointer to write to.</param>
		/// <param name="imageFormat">Any of the .NET System.Drawing.Imaging ImageFormats:  <c>Jpeg</c> | <c>Bmp</c> | <c>Gif</c> | <c>Png</c> | <c>Tiff</c> | <c>Wmf</c>.</param>
		/// <param name="colorArray">Available colors in the resulting gif file.</param>
		public void Export(System.IO.Stream s, ImageFormat imageFormat, ArrayList colorArray)
		{
            imageExporter.Export(s, imageFormat, colorArray);
        }
        /// <summary>
        /// Copies widget to clipboard.
        /// </summary>
        /// <param name="g">Graphics device with which to draw into the clipboard buffer.</param>
        public void ExportToClipboard(Graphics g)
        {
            imageExporter.ExportToClipboard(g);
        }

        /// <summary>
        /// Copies widget to clipboard using the current width and the current height.
        /// </summary>
        public void ExportToClipboard()
        {
            imageExporter.ExportToClipboard();
        }

        /// <summary>
        /// Get a color palette from the current visual widget.
        /// </summary>
        /// <returns>Returns an array of colors corresponding to a quantized color palette of 127 colors.</returns>
        /// <remarks>The quantized palette is used by the Export method in exporting the requested image. </remarks>
        public ArrayList GetOctreeQuantizedPalette()
        {
            ArrayList palette = new ArrayList();

            try
            {
                return this.imageExporter.GetOctreeQuantizedPalette();
            }
            catch (FileNotFoundException ex)
			{
				if(ex.FileName.Substring(0, "IxsaVexGif".Length).ToUpper() == "IxsaVexGif".ToUpper())
				{
					palette.Clear();

					//set up the image and graphics handles
					Rectangle r = new Rectangle(new Point(0,0), new Size(this.Size.Width, this.Size.Height));
					Bitmap image = new Bitmap(r.Width, r.Height);
					Graphics g = Graphics.FromImage(image);

					bool bYouOwnTheGraphicsHandle = true;
					PaintEventArgs e = new PaintEventArgs(g, r);
 
					Paint(e, false);

					if (image != null && image.Palette != null && image.Palette.Entries.Length > 0)
					{
						for (int i = 0; i < image.Palette.Entries.Length; i++)
						{
							palette.Add(image.Palette.Entries[i]);
						}
					}
 
					//clean up device as your well manner program should always do
					if (bYouOwnTheGraphicsHandle == true)
					{
						g.Dispose();
						image.Dispose();
					}
				}
			}
			catch (Exception)
			{
			}
			return palette;
		}

		/// <summary>
		/// This method allows you to print a widget.
		/// </summary>
		/// <param name="e">Print page event arguments object.</param>
		/// <param name="location">Location of the widget in the current graphics coordinate system.</param>
		/// <param name="size">Size of the print device in the current graphics coordinate system.</param>
		public void PrintWidget(PrintPageEventArgs e, System.Drawing.Point location, System.Drawing.Size size)
		{
			System.Drawing.Size origSize = this.Size;
			this.Size = size;
			PrintWidget(e, location);
			this.Size = origSize;
		}

		/// <summary>
		/// This method allows you to print a widget.
		/// </summary>
		/// <param name="e">Print page event arguments object.</param>
		/// <param name="location">Location of the widget in the current graphics coordinate system.</param>
		public void PrintWidget(PrintPageEventArgs e, System.Drawing.Point location)
		{
			Graphics g = e.Graphics;

            System.Drawing.Drawing2D.Matrix original = g.Transform;

            g.TranslateTransform(location.X, location.Y);
			PrintWidget(e);

            g.Transform = original;
		}

		/// <summary>
		/// This method allows you to print a widget.
		/// </summary>
		/// <param name="e">Print page event arguments object.</param>
		public void PrintWidget(PrintPageEventArgs e)
		{
			Graphics g = e.Graphics;

			g.SmoothingMode = this.propSmoothingMode;
			Rectangle printArea = new Rectangle(new Point(0,0), this.Size);

			PaintEventArgs pe = new PaintEventArgs(g, printArea);

			this.Paint(pe, false);
		}

        /// <summary>
        /// Paint the clipping area of the background.
        /// </summary>
        /// <param name="e">PaintEventArgs object containing graphics surface and clipping rectangle.</param>
        internal void PaintBackground(PaintEventArgs e)
        {
            System.Drawing.Drawing2D.SmoothingMode oldSmoothingMode = e.Graphics.SmoothingMode;
    	    e.Graphics.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.AntiAlias;

            RectangleF  contentRect = new RectangleF(new PointF(0,0), this.Size);
            if (propBorder != null)
            {
                int borderExtent = propBorder.GetBorderExtent();
                contentRect.Inflate(-borderExtent, -borderExtent);
            }

            propBackground.FillRect(e, contentRect);

            e.Graphics.SmoothingMode = oldSmoothingMode;
        }

        /// <summary>
        /// Paint the clipping area of the border.
        /// </summary>
        /// <param name="e">PaintEventArgs object containing graphics surface and clipping rectangle.</param>
        private void PaintBorder(PaintEventArgs e)
        {
    	    System.Drawing.Drawing2D.SmoothingMode oldSmoothingMode = e.Graphics.SmoothingMode;
    	    e.Graphics.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.AntiAlias;

            RectangleF  contentRect = new RectangleF(new PointF(0,0), this.Size);
		if(propBorder != null)
		{
			int borderExtent = propBorder.GetBorderExtent();
			contentRect.Inflate(-borderExtent, -borderExtent);
		}
		propBorder.Paint(e, contentRect.Location, contentRect.Size);

            e.Graphics.SmoothingMode = oldSmoothingMode;
        }

        /// <summary>
        /// Paint the clipping area of the widget's visual objects.
        /// </summary>
        /// <param name="e">PaintEventArgs object containing graphics surface and clipping rectangle.</param>
        private void PaintVisualWidgetObjects(PaintEventArgs e)
        {
            try
            {
                foreach (DeviceBase device in this.DeviceList)
                {
                    device.Paint(e);
                }

                foreach (Annotation temp in this.AnnotationList)
                {
                    temp.Paint(e);
                }
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// This method is used to periodically invalidate the widget region or part thereof.
        /// </summary>
        /// <param name="rect">The region of the widget to invalidate.</param>
        internal void FireWidgetChangedEvent(Rectangle rect)
        {
			if(onWidgetChangedEventHandler != null)
			{
                WidgetChangedEventArgs e = new WidgetChangedEventArgs();
                e.Invalidate = true;
                e.InvalidateRect = rect;
				onWidgetChangedEventHandler(this, e);
			}
        }

        /// <summary>
        /// This method sends a WidgetSelectionChangedEvent when the overall widget is selected or a widget object within the widget is selected.
        /// </summary>
        /// <param name="obj">Widget or object selected.</param>
        /// <param name="selected">A true value indicates an object is selected.</param>
        internal void FireSelectionChangedEvent(object obj, bool selected)
        {
            if (this.onWidgetSelectionChangedEventHandler != null)
            {
                WidgetSelectionChangedEventArgs args = new WidgetSelectionChangedEventArgs();
                args.Selected = selected;
                this.onWidgetSelectionChangedEventHandler(obj, args);
            }
        }

        /// <summary>
        /// This method is fired when your widget template is read in (i.e. via ReadWidgetPropeties)
        /// </summary>
        private void FireWidgetReadTemplateEvent()
        {
			if(onWidgetReadTemplateEventHandler != null)
			{
                System.EventArgs e = new System.EventArgs();
                onWidgetReadTemplateEventHandler(this, e);
			}
        }

		/// <summary>
		/// You may use this method to position two visual objects in relation to one another.
		/// </summary>
		/// <param name="widgetObj">The visual object you are trying to position.</param>
		/// <param name="relativeToWidgetObj">The visual object that serves as the reference point.</param>
		/// <param name="location">The RelativeLocation enum in which to find widgetObj with respect to the relation to relativeToWidgetObj.</param>
		public void SetRelativeLocation(VisualChartObject widgetObj, VisualChartObject relativeToWidgetObj, RelativeLocation location)
		{
			try
			{
				int relWidth = relativeToWidgetObj.Size.Width;
				int relHeight = relativeToWidgetObj.Size.Height;
				int relWidthBy2 = relativeToWidgetObj.Size.Width/2;
				int relHeightBy2 = relativeToWidgetObj.Size.Height/2;
				int widgetWidthBy2 = widgetObj.Size.Width/2;
				int widgetHeightBy2 = widgetObj.Size.Height/2;
				Point p = new Point(0,0);
                switch (location)
                {
                     case RelativeLocation.TopLeft:
                        p.X = relativeToWidgetObj.Location.X;
                        p.Y = relativeToWidgetObj.Location.Y - widgetObj.Size.Height;
                        break;
                     case RelativeLocation.TopMiddle:
                        p.X = relativeToWidgetObj.Location.X + relWidthBy2 - widgetWidthBy2;
                        p.Y = relativeToWidgetObj.Location.Y - widgetObj.Size.Height;
                        break;
                     case RelativeLocation.TopRight:
                        p.X = relativeToWidgetObj.Location.X + relWidth - widgetObj.Size.Width;
                        p.Y = relativeToWidgetObj.Location.Y - widgetObj.Size.Height;
                        break;
                     case RelativeLocation.LeftTop:
                        p.X = relativeToWidgetObj.Location.X - widgetObj.Size.Width;
                        p.Y = relativeToWidgetObj.Location.Y;
                        break;
                     case RelativeLocation.LeftMiddle:
                        p.X = relativeToWidgetObj.Location.X - widgetObj.Size.Width;
                        p.Y = relativeToWidgetObj.Location.Y + relHeightBy2 - widgetHeightBy2;
                        break;
                     case RelativeLocation.LeftBottom:
                        p.X = relativeToWidgetObj.Location.X - widgetObj.Size.Width;
                        p.Y = relativeToWidgetObj.Location.Y + relHeight - widgetObj.Size.Height;
                        break;
                     case RelativeLocation.RightTop:
                        p.X = relativeToWidgetObj.Location.X + relWidth;
                        p.Y = relativeToWidgetObj.Location.Y;
                        break;
                     case RelativeLocation.RightMiddle:
                        p.X = relativeToWidgetObj.Location.X + relWidth;
                        p.Y = relativeToWidgetObj.Location.Y + relHeightBy2 - widgetHeightBy2;
                        break;
                     case RelativeLocation.RightBottom:
                        p.X = relativeToWidgetObj.Location.X + relWidth;
                        p.Y = relativeToWidgetObj.Location.Y + relHeight - widgetObj.Size.Height;
                        break;
                     case RelativeLocation.BottomLeft:
                        p.X = relativeToWidgetObj.Location.X;
                        p.Y = relativeToWidgetObj.Location.Y + relHeight;
                        break;
                     case RelativeLocation.BottomMiddle:
                        p.X = relativeToWidgetObj.Location.X + relWidthBy2 - widgetWidthBy2;
                        p.Y = relativeToWidgetObj.Location.Y + relHeight;
                        break;
                     case RelativeLocation.BottomRight:
                        p.X = relativeToWidgetObj.Location.X + relWidth - widgetObj.Size.Width;
                        p.Y = relativeToWidgetObj.Location.Y + relHeight;
                        break;
                 }

                 widgetObj.Location = p;
             } 
             catch (Exception)
             {
             }
        }

        /// <summary>
        /// Select the specified visual widget object at the specified point.
        /// </summary>
        /// <param name="obj">Visual object.</param>
        /// <param name="e">Mouse event arguments.</param>
        /// <param name="p">Clicking point.</param>
        /// <returns></returns>
        private bool SelectWidgetObjectHelper(VisualChartObject obj, MouseEventArgs e, Point p)
        {
            if (obj.IsSelectable == true && obj.SelectObject(e, p))
            {
                if (obj != this.selectedObject)
                {
                    UnselectWidgetObject(false);
                }

                this.selectedObject = obj;

                Rectangle r = this.selectedObject.Rectangle; r.Inflate(this.selectionWidth, this.selectionWidth);
                FireSelectionChangedEvent(this.selectedObject, true);
                FireWidgetChangedEvent(r); 
                return true;
            }
            return false;
        }

        /// <summary>
        /// Selects a widget device or annotation.
        /// </summary>
        /// <param name="e">Mouse event arguments.</param>
        /// <param name="p">Click point.</param>
        private void SelectWidgetObject(MouseEventArgs e, Point p)
        {
            VisualChartObject obj = null;

            // iterate annotations first to maintain Z order from back of annotation list to the front.
            for (int i = this.propAnnotationList.Count - 1; i >= 0; --i)
            {
                obj = (VisualChartObject)this.propAnnotationList[i];
                if (SelectWidgetObjectHelper(obj, e, p))
                    return;
            }

            // now, iterate devices
            for (int i = this.propDeviceList.Count - 1; i >= 0; --i)
            {
                obj = (VisualChartObject)this.propDeviceList[i];
                if (SelectWidgetObjectHelper(obj, e, p))
                    return;
            }

            FireSelectionChangedEvent(this, true);
        }

        /// <summary>
        /// This method allows you to unselect any visually select widget object.
        /// </summary>
        /// <remarks>If a visual widget is selected, after calling this method, no visual object of the widget will be selected.</remarks>
        /// <param name="sendWidgetSelectedEvent">True to send a widget unselected event of widget is selected.</param>
        public void UnselectWidgetObject(bool sendWidgetSelectedEvent)
        {
            if(IsVisualObjectSelected())
            {
                this.selectedObject.UnselectObject();
                Rectangle rect = this.selectedObject.Rectangle; rect.Inflate(selectionWidth, selectionWidth);
                FireSelectionChangedEvent(this.selectedObject, false);
                this.selectedObject = null;

                if (sendWidgetSelectedEvent)
                    FireSelectionChangedEvent(this, true);

                FireWidgetChangedEvent (rect);
            }
        }

        /// <summary>
        /// This method allows you to determine if a widget object is selected and can be deleted or not.
        /// </summary>
        /// <remarks>To determine if a widget object is selected, call IsVisualObjectSelected().  If this method returns true, then you can determine whether or not the selected object can be deleted.</remarks>
        /// <returns>If a visual object is selected and can be deleted, this method returns true, else it returns false.</returns>
        public bool CanDeleteSelectedWidgetObject()
        {
            bool result = false;

            if (IsVisualObjectSelected() && (typeof(WidgetAnnotation) == selectedObject.GetType() || selectedObject is DeviceBase))
                result = true;

            return result;
        }

        /// <summary>
        /// This method allows you to delete the visually selected widget object.
        /// </summary>
        /// <remarks>Annotations can be deleted and devices can be delete, but if a widget is visually selected, it cannot be deleted by this method.</remarks>
        public string DeleteSelectedWidgetObject()
        {
            string result = "";
            try
            {
                if (CanDeleteSelectedWidgetObject())
                {
                    object obj = selectedObject;

                    if (typeof(WidgetAnnotation) == selectedObject.GetType())
                    {
                        this.AnnotationList.Remove(obj);
                        result = "Annotation has been removed.";
                    }
                    else if (selectedObject is DeviceBase)
                    {
                        this.DeviceList.Remove(obj);
                        result = "Device has been removed.";
                    }
                    else
                    {
                        result = "Could not delete the selected object.";
                    }

                    UnselectWidgetObject(true);
                    FireWidgetChangedEvent(new Rectangle(0, 0, Size.Width, Size.Height));
                }
            }
            catch (Exception)
            {
            }

            return result;
        }

        /// <summary>
        /// Returns boolean value indicating if the widget is in a resize operation.  Only valid for MouseDrag and MouseMove events that cause a size drag.
        /// </summary>
        private bool InResizeOp()
        {
            return (this.dragOp == DragOp.Size);
        }

        /// <summary>
        /// Keep a point inside the widget.
        /// </summary>
        /// <param name="p">Point in 2D space.</param>
        private void KeepPointInWidget(ref Point p)
        {
            p.X = Math.Min(p.X, this.Size.Width);
            p.X = Math.Max(p.X, 0);
            p.Y = Math.Min(p.Y, this.Size.Height);
            p.Y = Math.Max(p.Y, 0);
        }

        /// <summary>
        /// This event is used to start a resize operation on a widget object.
        /// </summary>
        /// <param name="s">ShapeHandle object representing the resize operation.</param>
        private void ResizeBegin(SizeHandle s)
        {
            if (this.selectedObject != null)
            {
                System.Windows.Forms.Cursor.Current = this.theCursor;

                this.resizeHandle = s;

                this.lastKnownRectangle = this.selectedObject.Rectangle;

                switch (this.resizeHandle)
                {
                    case SizeHandle.UpperLeft:
                    case SizeHandle.Top:
                    case SizeHandle.Left:
                        this.resizeAnchorPoint.X = lastKnownRectangle.X + lastKnownRectangle.Width;
                        this.resizeAnchorPoint.Y = lastKnownRectangle.Y + lastKnownRectangle.Height;
                        break;
                    case SizeHandle.UpperRight:
                        this.resizeAnchorPoint.X = lastKnownRectangle.X;
                        this.resizeAnchorPoint.Y = lastKnownRectangle.Y + lastKnownRectangle.Height;
                        break;
                    case SizeHandle.Right:
                    case SizeHandle.LowerRight:
                    case SizeHandle.Bottom:
                        this.resizeAnchorPoint.X = lastKnownRectangle.X;
                        this.resizeAnchorPoint.Y = lastKnownRectangle.Y;
                        break;
                    case SizeHandle.LowerLeft:
                        this.resizeAnchorPoint.X = lastKnownRectangle.X + lastKnownRectangle.Width;
                        this.resizeAnchorPoint.Y = lastKnownRectangle.Y;
                        break;
                    default:
                        break;
                }

                this.dragOp = Widget.DragOp.Size;

                this.selectedObject.ResizeBegin(s);
            }
        }

        /// <summary>
        /// Resize the object.  Maintains the default minimum size.
        /// </summary>
        /// <param name="p">Point in 2D space specifying the new end point of the resize op.</param>
        private void Resize(Point p)
        {
            if (this.selectedObject != null)
            {
                KeepPointInWidget(ref p);
                
                Point upperLeft = new Point(lastKnownRectangle.Location.X, lastKnownRectangle.Location.Y);
                Size size = new Size(lastKnownRectangle.Size.Width, lastKnownRectangle.Size.Height);
                switch (this.resizeHandle)
                {
                    case SizeHandle.UpperLeft:
                        upperLeft.X = Math.Min(p.X, this.resizeAnchorPoint.X - VisualChartObject.MinimumSize);
                        upperLeft.Y = Math.Min(p.Y, this.resizeAnchorPoint.Y - VisualChartObject.MinimumSize);
                        size.Width = Math.Max(VisualChartObject.MinimumSize, this.resizeAnchorPoint.X - p.X);
                        size.Height = Math.Max(VisualChartObject.MinimumSize, this.resizeAnchorPoint.Y - p.Y);
                        break;
                    case SizeHandle.UpperRight:
                        upperLeft.Y = Math.Min(p.Y, this.resizeAnchorPoint.Y - VisualChartObject.MinimumSize);
                        size.Width = Math.Max(VisualChartObject.MinimumSize, p.X - this.resizeAnchorPoint.X);
                        size.Height = Math.Max(VisualChartObject.MinimumSize, this.resizeAnchorPoint.Y - p.Y);
                        break;
                    case SizeHandle.LowerRight:
                        size.Width = Math.Max(VisualChartObject.MinimumSize, p.X - this.resizeAnchorPoint.X);
                        size.Height = Math.Max(VisualChartObject.MinimumSize, p.Y - this.resizeAnchorPoint.Y);
                        break;
                    case SizeHandle.LowerLeft:
                        upperLeft.X = Math.Min(p.X, this.resizeAnchorPoint.X - VisualChartObject.MinimumSize);
                        size.Width = Math.Max(VisualChartObject.MinimumSize, this.resizeAnchorPoint.X - p.X);
                        size.Height = Math.Max(VisualChartObject.MinimumSize, p.Y - this.resizeAnchorPoint.Y);
                        break;
                    case SizeHandle.Top:
                        upperLeft.Y = Math.Min(p.Y, this.resizeAnchorPoint.Y - VisualChartObject.MinimumSize);
                        size.Height = Math.Max(VisualChartObject.MinimumSize, this.resizeAnchorPoint.Y - p.Y);
                        break;
                    case SizeHandle.Left:
                        upperLeft.X = Math.Min(p.X, this.resizeAnchorPoint.X - VisualChartObject.MinimumSize);
                        size.Width = Math.Max(VisualChartObject.MinimumSize, this.resizeAnchorPoint.X - p.X);
                        break;
                    case SizeHandle.Right:
                        size.Width = Math.Max(VisualChartObject.MinimumSize, p.X - this.resizeAnchorPoint.X);
                        break;
                    case SizeHandle.Bottom:
                        size.Height = Math.Max(VisualChartObject.MinimumSize, p.Y - this.resizeAnchorPoint.Y);
                        break;
                    default:
                        break;
                }

                this.selectedObject.Location = upperLeft;
                this.selectedObject.Size = size;

                Rectangle r = this.lastKnownRectangle;
                int moveX = this.selectionWidth + this.selectedObject.Border.GetBorderExtent();
                r.Inflate(moveX, moveX);
                FireWidgetChangedEvent(r);

                lastKnownRectangle = selectedObject.Rectangle;
                r = this.lastKnownRectangle;
                moveX = this.selectionWidth + this.selectedObject.Border.GetBorderExtent();
                r.Inflate(moveX, moveX);
                FireWidgetChangedEvent(r);

                this.selectedObject.Resize(p);

                System.Windows.Forms.Cursor.Current = this.theCursor;
            }
        }

        /// <summary>
        /// This event is used to end a resize operation.
        /// </summary>
        /// <param name="p">Point in 2D space specifying the ending point of the resize operation.</param>
        private void ResizeEnd(Point p)
        {
            this.dragOp = Widget.DragOp.None;
            Resize(p);

            if (this.selectedObject != null)
            {
                this.selectedObject.ResizeEnd(p);
            }
        }

        /// <summary>
        /// Returns boolean value indicating if the widget is in a drag operation.  Only valid for MouseDrag and MouseMove events that cause a drag operation.
        /// </summary>
        private bool InDragOp()
        {
            return (this.dragOp == Widget.DragOp.Drag);
        }

        /// <summary>
        /// This method starts a drag operation.
        /// </summary>
        /// <param name="p">Point in 2D space specifying the 2D coordinates of the drag operation.</param>
        private void DragBegin(Point p)
        {
            System.Windows.Forms.Cursor.Current = this.theCursor;
            this.dragOp = Widget.DragOp.Drag;
            this.lastKnownRectangle = this.selectedObject.Rectangle;

            this.dragOffset.Width = p.X - this.selectedObject.Location.X;
            this.dragOffset.Height = p.Y - this.selectedObject.Location.Y;

            if (this.selectedObject != null)
            {
                this.selectedObject.DragBegin(p);
            }
        }

        /// <summary>
        /// This event is used to handle a drag operation.
        /// </summary>
        /// <param name="p">Point in 2D space specifying the 2D coordinates of the drag operation.</param>
        private void Drag(Point p)
        {
            System.Windows.Forms.Cursor.Current = this.theCursor;

            if (this.selectedObject != null)
            {
                KeepPointInWidget(ref p);

                Rectangle r = selectedObject.Rectangle;
                int moveX = this.selectionWidth + this.selectedObject.Border.GetBorderExtent();
                r.Inflate(moveX, moveX);
                FireWidgetChangedEvent(r); // invalidate old spot

				Point p2 = new Point(p.X - dragOffset.Width, p.Y - dragOffset.Height);
                selectedObject.Location = p2;

                this.selectedObject.Drag(p);

                r = selectedObject.Rectangle;
                moveX = this.selectionWidth + this.selectedObject.Border.GetBorderExtent();
                r.Inflate(moveX, moveX);
                FireWidgetChangedEvent(r); // invalidate new spot
            }
        }

        /// <summary>
        /// This event is used to end a drag operation.
        /// </summary>
        /// <param name="p">Point in 2D space specifying the 2D coordinates of the drag operation.</param>
        private void DragEnd(Point p)
        {
            this.dragOp = Widget.DragOp.None;

            if (this.selectedObject != null)
            {
                this.selectedObject.DragEnd(p);
            }
        }

        /// <summary>
        /// This method indicates if any visual widget object is selected.
        /// </summary>
        /// <returns><c>True</c> if an widget object is currently selected</returns>
        public bool IsVisualObjectSelected()
        {
            return !(this.selectedObject == null);
        }

        /// <summary>
        /// This method is installed to handle mouse events for widget objects.
        /// </summary>
        /// <param name="sender">Familiar c#/.NET parameter used to specify the sender of the event.</param>
        /// <param name="e">Familiar c#/.NET parameter used to specify the event arguments.</param>
        internal void ctrlEvent_MouseDown(object sender, MouseEventArgs e)
        {
            Point pt = new Point(e.X, e.Y);
            this.ProcessMouseEvent(e, pt, EventType.MouseClick, ButtonState.Down);

            if (System.Windows.Forms.MouseButtons.Left == e.Button)
            {
                // if resize is possible, start that.
                if (IsVisualObjectSelected() && this.selectedObject.IsResizable)
                {
                    SizeHandle sh = this.selectedObject.IsPointInSizingHandle(pt);

                    if (SizeHandle.None != sh)
                    {
                        ResizeBegin(sh);
                        return;
                    }
                }

                // else if pt is within bounds, select the object
                SelectWidgetObject(e, pt);

                if (IsVisualObjectSelected())
                {
                    // if the object wants the event, leave it to the user to decide what to do
                    // otherwise see if end user wants to drag
                    if (this.selectedObject.IsPointInObject(pt))
                    {
                        if (this.selectedObject.WantsMouseEvent(e, pt))
                            return;

                        if (this.selectedObject.IsMovable)
                            DragBegin(pt);
                    }
                    else
                    {
                        UnselectWidgetObject(false);
                    }
                }
            }
        }

        /// <summary>
        /// This method is installed to handle mouse events for widget objects.
        /// </summary>
        /// <param name="sender">Familiar c#/.NET parameter used to specify the sender of the event.</param>
        /// <param name="e">Familiar c#/.NET parameter used to specify the event arguments.</param>
        internal void ctrlEvent_MouseMove(object sender, MouseEventArgs e)
        {
            Point pt = new Point(e.X, e.Y);

            if (InResizeOp())
            {
                Resize(pt);
            }
            else if( InDragOp())
            {
                Drag(pt);
            }
            else if (IsVisualObjectSelected() && this.selectedObject.IsPointInObject(pt))
			{
				//set the cursor
				theCursor = this.selectedObject.GetCursor(pt);
                if (theCursor != null)
                    System.Windows.Forms.Cursor.Current = theCursor;
                else
                    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default;
			}
			ProcessMouseEvent(e, pt, EventType.MouseMove, ButtonState.None);
        }

        /// <summary>
        /// This method is installed to handle mouse events for widget objects.
        /// </summary>
        /// <param name="sender">Familiar c#/.NET parameter used to specify the sender of the event.</param>
        /// <param name="e">Familiar c#/.NET parameter used to specify the event arguments.</param>
        internal void ctrlEvent_MouseUp(object sender, MouseEventArgs e)
        {
            Point pt = new Point(e.X, e.Y);

            if (InResizeOp())
            {
                ResizeEnd(pt);
            }
            else if (InDragOp())
            {
                DragEnd(pt);
            }

            ProcessMouseEvent(e, pt, EventType.MouseClick, ButtonState.Up);
        }

        /// <summary>
        /// This method is installed to handle mouse events for widget objects.
        /// </summary>
        /// <param name="sender">Familiar c#/.NET parameter used to specify the sender of the event.</param>
        /// <param name="e">Familiar c#/.NET parameter used to specify the event arguments.</param>
        internal void ctrlEvent_MouseHover(object sender, MouseEventArgs e)
        {
            Point pt = new Point(e.X, e.Y);
            ProcessMouseEvent(e, pt, EventType.MouseHover, ButtonState.None);
        }

        /// <summary>
        /// This method is installed to handle mouse events for widget objects.
        /// </summary>
        /// <param name="sender">Familiar c#/.NET parameter used to specify the sender of the event.</param>
        /// <param name="e">Familiar c#/.NET parameter used to specify the event arguments.</param>
        internal void ctrlEvent_MouseWheel(object sender, MouseEventArgs e)
        {
            Point pt = new Point(e.X, e.Y);
            ProcessMouseEvent(e, pt, EventType.MouseWheel, ButtonState.None);
        }

        /// <summary>
        /// This method is a helper used to set up the <c>WidgetEventArgs</c> and call <c>FireWidgetMouseEvent</c> which creates the event structure (square, circle, shape) and sends it via the event.
        /// </summary>
        /// <param name="e">Mouse event arguments that identify and maintain information about the offending area of the widget.</param>
        /// <param name="p">Point on which the event occurred.</param>
        /// <param name="eventType">Type of even that occurred.</param>
        /// <param name="buttonState">State of the button.</param>
        private void ProcessMouseEvent(MouseEventArgs e, Point p, EventType eventType, ButtonState buttonState)
        {
            if (!this.DoesWidgetEventHaveHandler(eventType))
                return;

            try
            {
                bool bHandledWidgetPoint = false;

                WidgetMouseEventArgs widgetEvent = new WidgetMouseEventArgs(eventType, buttonState, p, e.Button, e.Clicks, e.Delta);

				for (int i = this.AnnotationList.Count-1; i >=0; i--)
                {
					WidgetAnnotation ann = (WidgetAnnotation)this.AnnotationList[i];
                    ChartMouseEventArgs chartEvent = new ChartMouseEventArgs();

                    if (ann.IsPointInObject(p, chartEvent))
                    {
                        widgetEvent.Sender = ann;
                        widgetEvent.SenderType = ann.GetType();
                        bHandledWidgetPoint = true;
                        break;
                    }
                }

				for (int i = this.DeviceList.Count-1; i >=0; i--)
                {
					DeviceBase dev = (DeviceBase)this.DeviceList[i];
                    if (dev.IsPointInObject(p, widgetEvent))
                    {
                        bHandledWidgetPoint = true;
                        break;
                    }
                }

                if (bHandledWidgetPoint == false)
                {
                    widgetEvent.Sender = null;
                    widgetEvent.SenderType = this.GetType();
                }

                FireWidgetMouseEvent(eventType, widgetEvent);
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// This method checks whether an event type is enabled. MouseClick, MouseHover, MouseMove and MouseWheel
        /// are the types of events that can be enabled.
        /// </summary>
        /// <param name="eventType">The event to check if handler exists.</param>
        /// <returns>True if event has a handler for it.</returns>
        private bool DoesWidgetEventHaveHandler(EventType eventType)
        {
            bool bHandlerPresent = false;

            switch (eventType)
            {
                case EventType.MouseClick:
                    bHandlerPresent = WidgetEventsToEnable.EnableWidgetMouseClickEvent;
                    break;
                case EventType.MouseHover:
                    bHandlerPresent = WidgetEventsToEnable.EnableWidgetMouseHoverEvent;
                    break;
                case EventType.MouseMove:
                    bHandlerPresent = WidgetEventsToEnable.EnableWidgetMouseMoveEvent;
                    break;
                case EventType.MouseWheel:
                    bHandlerPresent = WidgetEventsToEnable.EnableWidgetMouseWheelEvent;
                    break;
                default:
                    break;
            }

            return bHandlerPresent;
        }

        /// <summary>
        ///  This method fires the actual events (MouseClick, MouseHover, MouseMove, MouseWheel).
        /// </summary>
        private void FireWidgetMouseEvent(EventType eventType, WidgetMouseEventArgs eventArgs)
        {
            try
            {
                switch (eventType)
                {
                    case EventType.MouseClick:
                        if (null != onMouseClickWidgetEventHandler)
                            this.onMouseClickWidgetEventHandler(this, eventArgs);                    
                        break;
                    case EventType.MouseHover:
                        if (null != onMouseHoverWidgetEventHandler)
                            this.onMouseHoverWidgetEventHandler(this, eventArgs);
                        break;
                    case EventType.MouseMove:
                        if (null != onMouseMoveWidgetEventHandler)
                            this.onMouseMoveWidgetEventHandler(this, eventArgs);
                        break;
                    case EventType.MouseWheel:
                        if (null != onMouseWheelWidgetEventHandler)
                            this.onMouseWheelWidgetEventHandler(this, eventArgs);
                        break;
                    default:
                        break;
                }
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// This method is used to set all devices as movable or not.
        /// </summary>
        /// <param name="state">True indicates devices can be moved, false otherwise.</param>
        public void SetAllObjectsIsMovable(Boolean state)
        {
            foreach (WidgetAnnotation ann in this.AnnotationList)
            {
                ann.IsMovable = state;
            }

            foreach (DeviceBase dev in this.DeviceList)
            {
                dev.IsMovable = state;
            }
        }

        /// <summary>
        /// This method is used to set all devices as resizable or not.
        /// </summary>
        /// <param name="state">True indicates devices can be resized, false otherwise.</param>
        public void SetAllObjectsIsResizable(Boolean state)
        {
            foreach (WidgetAnnotation ann in this.AnnotationList)
            {
                ann.IsResizable = state;
            }

            foreach (DeviceBase dev in this.DeviceList)
            {
                dev.IsResizable = state;
            }
        }

        /// <summary>
        /// This method is used to set all devices as selectable or not.
        /// </summary>
        /// <param name="state">True indicates devices can be selected, false otherwise.</param>
        public void SetAllObjectsIsSelectable(Boolean state)
        {
            UnselectWidgetObject(true);

            foreach (WidgetAnnotation ann in this.AnnotationList)
            {
                ann.IsSelectable = state;
            }

            foreach (DeviceBase dev in this.DeviceList)
            {
                dev.IsSelectable = state;
            }
        }
        #endregion Methods

        #region Events
        /// <summary>
        /// This delegate defines an event handler for the <c>WidgetSelectionChanged</c> event.
        /// <para>This event is fired when the state of the widget or an object within the widget changes.</para>
        /// </summary>
        public delegate void WidgetSelectionChangedHandler(object sender, WidgetSelectionChangedEventArgs e);

        /// <summary>
        /// This delegate is fired when a template is read.
        /// </summary>
        public delegate void WidgetReadTemplateEventHandler(object sender, EventArgs e);

        /// <summary>
        /// This delegate defines an event handler for the <c>OnWidgetChanged</c> event.
        /// <para>This event is fired when the widget is changed somehow.  We don't specify how.  The event mechanism is sufficient to <c>Invalidate</c> your control.  Additionally, some devices, such as images, may internally want to redraw themselves during a Paint operation.</para>
        /// </summary>
        /// <remarks>
        /// If you were invalidating the widget regardless of whether or not you can break it down, simply do this:
        /// <code>
        /// if (typeof(WidgetChangedEventArgs) == e.GetType())
        /// {
        ///   this.Invalidate();
        /// }
        /// </code>
        /// <para>If you want to only paint a portion of your client area, then you do this:</para>
        /// <code>
        /// if (typeof(WidgetChangedEventArgs) == e.GetType())
        /// {
        ///   WidgetChangedEventArgs changed = (WidgetChangedEventArgs)e;
        ///   if (changed.Invalidate)
        ///   {
        ///     if (changed.InvalidateChart)
        ///     {
        ///       this.Invalidate();
        ///	    else
        ///       this.Invalidate(changed.InvalidateRect);
        ///	  }
        ///	}
        /// </code>
        /// </remarks>
        public delegate void WidgetChangedEventHandler(object sender, WidgetChangedEventArgs e);

        /// <summary>
        /// This delegate defines an event handler for the various Widget events (left click, move, wheel scroll, hover etc.).
        /// </summary>
        /// <remarks>
        /// <p>Create a callback to accept events of the widget. Here's an example.</p>
        /// <code>
        ///public void LocalMouseClickCallback(object sender, WidgetMouseEventArgs e)
        ///  {
        ///    ChartMouseEventArgs ev = (ChartMouseEventArgs)e.SenderArgs;
        ///    Console.WriteLine("Widget ClickEvent fired from "+ ev.SenderType.Name + " shape point @("+ ev.point.X + ", "+ev.point.Y+")");
        ///  }
        /// </code>
        /// </remarks>
        public delegate void WidgetMouseEventHandler(object sender, WidgetMouseEventArgs e);

        /// <summary>
        /// This event is fired when a template is read.
        /// </summary>
        /// <remarks>
        /// <p>Create a callback to accept events of the widget. Here's an example.</p>
        /// <code>
        ///widget.WidgetReadTemplateEvent += new Widget.WidgetReadTemplateEventHandler(myCreateGaugeChart);
        /// </code>
        /// </remarks>
        [BrowsableAttribute(false)]
        public event WidgetReadTemplateEventHandler WidgetReadTemplateEvent
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.onWidgetReadTemplateEventHandler += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.onWidgetReadTemplateEventHandler -= value;
            }
        }

        /// <summary>
        /// This delegate is fired when the state of the widget or an object within the widget changes.
        /// </summary>
        /// <remarks>
        /// <p>Create a callback to accept events of the widget. Here's an example.</p>
        /// <code>
        ///widget.WidgetSelectionChangedEvent += new Widget.WidgetSelectionChangedHandler(myWidgetSelectedChanged);
        /// </code>
        /// </remarks>
        [BrowsableAttribute(false)]
        public event WidgetSelectionChangedHandler WidgetSelectionChangedEvent
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.onWidgetSelectionChangedEventHandler += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.onWidgetSelectionChangedEventHandler -= value;
            }
        }

        /// <summary>
        /// This event is fired when the widget is changed.
        /// </summary>
        /// <remarks>
        /// <p>Create a callback to accept events of the widget. Here's an example.</p>
        /// <code>
        ///widget.WidgetChangedEvent += new Widget.WidgetChangedEventHandler(myInvalidateClientRegion);
        /// </code>
        /// </remarks>
        [BrowsableAttribute(false)]
        public event WidgetChangedEventHandler WidgetChangedEvent
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.onWidgetChangedEventHandler += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.onWidgetChangedEventHandler -= value;
            }
        }

        /// <summary>
        /// This delegate is fired when a mouse event occurs on a widget that enables mouse events.
        /// </summary>
        /// <remarks>
        /// <p>Create a callback to accept events of the widget. Here's an example.</p>
        /// <code>
        ///widget.MouseClickWidgetEvent += new Widget.WidgetMouseEventHandler(myMouseClickWidgetEvent);//
        /// </code>
        /// </remarks>
        [BrowsableAttribute(false)]
        public event WidgetMouseEventHandler MouseClickWidgetEvent
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.onMouseClickWidgetEventHandler += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.onMouseClickWidgetEventHandler -= value;
            }
        }
        
        /// <summary>
        /// This event is fired when a mouse event occurs on a widget that enables mouse events.
        /// <para>An example of a mouse move is when the mouse is dragged across the widget.</para>
        /// </summary>
        /// <remarks>
        /// <p>Create a callback to accept events of the widget. Here's an example.</p>
        /// <code>
        ///widget.MouseMoveWidgetEvent += new Widget.WidgetMouseEventHandler(myMouseMoveWidgetEvent);
        /// </code>
        /// </remarks>
        [BrowsableAttribute(false)]
        public event WidgetMouseEventHandler MouseMoveWidgetEvent
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.onMouseMoveWidgetEventHandler += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.onMouseMoveWidgetEventHandler -= value;
            }
        }

        /// <summary>
        /// This event is fired when a mouse event occurs on a widget that enables mouse events.
        /// </summary>
        /// <remarks>
        /// <p>Create a callback to accept events of the widget. Here's an example.</p>
        /// <code>
        ///widget.MouseHoverWidgetEvent += new Widget.WidgetMouseEventHandler(myMouseHoverWidgetEvent);
        /// </code>
        /// </remarks>
        [BrowsableAttribute(false)]
        public event WidgetMouseEventHandler MouseHoverWidgetEvent
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.onMouseHoverWidgetEventHandler += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.onMouseHoverWidgetEventHandler -= value;
            }
        }

        /// <summary>
        /// This event is fired when a mouse wheel scroll event occurs on a widget.
        /// </summary>
        /// <remarks>
        /// <p>Create a callback to accept events of the widget. Here's an example.</p>
        /// <code>
        ///widget.MouseWheelWidgetEvent += new Widget.WidgetMouseEventHandler(myMouseWheelWidgetEvent);//
        /// </code>
        /// </remarks>
        [BrowsableAttribute(false)]
        public event WidgetMouseEventHandler MouseWheelWidgetEvent
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.onMouseWheelWidgetEventHandler += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.onMouseWheelWidgetEventHandler -= value;
            }
        }

        /// <summary>
        /// This method allows the caller to hook a painting event.
        /// </summary>
        /// <remarks>
        /// This is an advanced technique.  You need a deep understanding of 2-D graphics programming.
        /// <para>Get a reference to the graphics device from eEvent.Graphics.  Call <c>Save()</c> to save the graphics device stack.  Do your graphics rendering during your paint callback.  Call <c>Restore()</c> to restore the graphics device stack. An example implementation is as follows:
        /// </para>
        /// <code>
        ///widget.OnPaintEvent += new Widget.PostPaintEventHandler(MyPaintCallback);//
        ///private void MyPaintCallback(PaintEventArgs eEvent)
        ///{
        ///  Graphics g = eEvent.Graphics;
        ///  g.Save();
        ///  //render your doodads here..
        ///  g.Restore();
        ///}
        /// </code>
        /// </remarks>
        [BrowsableAttribute(false)]
        public event PostPaintEventHandler OnPostPaintEvent
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.onPostPaintEventHandler += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.onPostPaintEventHandler -= value;
            }
        }

        /// <summary>
        /// This method allows the caller to hook a painting event.
        /// </summary>
        /// <remarks>
        /// This is an advanced technique.  You need a deep understanding of 2-D graphics programming.
        /// <para>You must get a reference to the graphics object from eEvent.Graphics.  Call <c>Save()</c> to save the graphics device stack.  Do your graphics rendering during your paint callback.  Call <c>Restore()</c> to restore the graphics device stack. An example implementation is as follows:
        /// </para>
        /// <code>
        ///widget.OnPaintEvent += new Widget.PrePaintEventHandler(MyPaintCallback);//
        ///private void MyPaintCallback(PaintEventArgs eEvent)
        ///{
        ///  Graphics g = eEvent.Graphics;
        ///  g.Save();
        ///  //render your doodads here..
        ///  g.Restore();
        /// }
        /// </code>
        /// </remarks>
        [BrowsableAttribute(false)]
        public event PrePaintEventHandler OnPrePaintEvent
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.onPrePaintEventHandler += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.onPrePaintEventHandler -= value;
            }
        }

        /// <summary>
        /// Specifies the painting paint event handler.
        /// </summary>
        /// <param name="e">PaintEventArgs parameters including canvas and clipping rectangle.</param>
        public delegate void PostPaintEventHandler(PaintEventArgs e);

        /// <summary>
        /// Specifies the painting paint event handler.
        /// </summary>
        /// <param name="e">PaintEventArgs parameters including canvas and clipping rectangle.</param>
        public delegate void PrePaintEventHandler(PaintEventArgs e);
        #endregion Events
    }
}

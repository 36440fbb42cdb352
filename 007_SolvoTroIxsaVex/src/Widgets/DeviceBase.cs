/*
 * Defines the abstract base for chart widgets ("devices"), which holds a tooltip, a name, four
 * margins, a border label list and an auto-size flag on top of VisualChartObject. Paint clips to
 * the device's Rectangle and shifts the graphics origin to Location, so subclasses and border
 * labels draw in device-relative coordinates, then puts the transform and clip back. Hit testing
 * turns a widget point into a device point and asks the subclass for the scale value under it.
 * Saved XML always starts with a deviceType element, which CreateDeviceFromXML reads to pick the
 * concrete subclass before that object reads the remaining properties. GenerateDeviceLayout and
 * DeviceLayout convert position and size to and from fractions of a parent size.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;
using System.Xml;
using System.Drawing.Design;

using SolvoTro.IxsaVex.Charting;

namespace SolvoTro.IxsaVex.Widgets
{
	/// <summary>
	/// DeviceBase is the base class for all widgets.
	/// </summary>
	[CLSCompliant(true), System.ComponentModel.Browsable(true)]
    public abstract partial class DeviceBase : SolvoTro.IxsaVex.Charting.VisualChartObject
    {
        /// <summary>
        /// Backing field for TooltipText; its setter fires no change event, unlike the margin and
        /// AutoSize setters.
        /// </summary>
        internal string propTooltipText;
        string propDeviceName;
        internal int propMarginLeft;
        internal int propMarginRight;
        internal int propMarginTop;
        internal int propMarginBottom;
        /// <summary>
        /// Label collection painted over the device and saved under "borderLabelList"; it is
        /// exposed only through the read-only BorderLabelList property.
        /// </summary>
        internal WidgetBorderLabelList propBorderLabelList;
        internal bool propAutoSize;
	
        /// <summary>
        /// Called by Paint with the graphics already clipped to the device's Rectangle and
        /// translated so that Location is the origin, so overrides draw at device-relative
        /// coordinates.
        /// </summary>
        protected abstract void PaintDevice(PaintEventArgs e); 

        /// <summary>
        /// Maps a device-relative point (already offset by Location) to a value on the device's
        /// scale; IsPointInObject stores the result in the mouse event arguments.
        /// </summary>
        public abstract double GetScaleValue(PointF devicePoint);
        
        [System.ComponentModel.Description("Indicates the text to display in the popup tooltip."),
        System.ComponentModel.Category("Data"),
        System.ComponentModel.Browsable(true),
        System.ComponentModel.NotifyParentProperty(true),
        System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible),
        System.ComponentModel.DefaultValue("")]
        public string TooltipText
        {
            get { return propTooltipText; }
            set { propTooltipText = value; }
        }

        /// <summary>
        /// Gets and sets the name of the device.
        /// </summary>
        [System.ComponentModel.Description("Gets and sets the name of the device.")]
        [System.ComponentModel.Browsable(true), System.ComponentModel.Category("Data")]
        [System.ComponentModel.NotifyParentProperty(true), 
        System.ComponentModel.DefaultValue("device name")]
        public string DeviceName
        {
            get { return propDeviceName; }
            set { propDeviceName = value; }
        }

        /// <summary>
        /// Gets and sets the device margin left.
        /// </summary>
        [System.ComponentModel.Description("Gets and sets the device left margin.")]
        [System.ComponentModel.Browsable(true),
        System.ComponentModel.Category("Layout"), System.ComponentModel.NotifyParentProperty(true),
         System.ComponentModel.DefaultValue(40)]
        public int MarginLeft
        {
            // Each margin setter fires the changed event on every assignment, including when the
            // value is unchanged and during XML loading.
            get { return propMarginLeft; }
            set { 
                propMarginLeft = value;
                FireChangedEvent();
            }
        }
        /// <summary>
        /// Gets and sets the device margin right.
        /// </summary>
        [System.ComponentModel.Description("Gets and sets the device right margin."),
        System.ComponentModel.Browsable(true),
        System.ComponentModel.Category("Layout"), System.ComponentModel.NotifyParentProperty(true), 
        System.ComponentModel.DefaultValue(40)]
        public int MarginRight
        {
            get { return propMarginRight; }
            set { 
                propMarginRight = value;
                FireChangedEvent();
            }
        }

        /// <summary>
        /// Gets and sets the device margin top.
        /// </summary>
        [System.ComponentModel.Description("Gets and sets the device top margin.")]
        [System.ComponentModel.Browsable(true),
        System.ComponentModel.Category("Layout"), System.ComponentModel.NotifyParentProperty(true),
         System.ComponentModel.DefaultValue(40)]
        public int MarginTop
        {
            get { return propMarginTop; }
            set { 
                propMarginTop = value;
                FireChangedEvent();
            }
        }

        /// <summary>
        /// Gets and sets the device margin bottom.
        /// </summary>
        [System.ComponentModel.Description("Gets and sets the device bottom margin.")]
        [System.ComponentModel.Browsable(true),
        System.ComponentModel.Category("Layout"), System.ComponentModel.NotifyParentProperty(true),
         System.ComponentModel.DefaultValue(40)]
        public int MarginBottom
        {
            get { return propMarginBottom; }
            set { 
                propMarginBottom = value;
                FireChangedEvent();
            }
        }

        [System.ComponentModel.Description("Press the button to pop up the Border Label list dialog."),
        System.ComponentModel.Browsable(true), 
        System.ComponentModel.Category("Appearance"),
        System.ComponentModel.EditorAttribute(typeof(WidgetBorderLabelListEditor), typeof(UITypeEditor)),
        System.ComponentModel.NotifyParentProperty(true),
        System.Web.UI.PersistenceMode(System.Web.UI.PersistenceMode.InnerProperty),
        System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content)]
        public WidgetBorderLabelList BorderLabelList
        {
            // Has no setter, so callers and the XML reader change the list's contents rather than
            // replacing it.
            get { return propBorderLabelList; } 
        }

        [System.ComponentModel.Description("Automatically resizes device to provide best fit."),
        System.ComponentModel.Browsable(true),
        System.ComponentModel.Category("Layout"),
        System.ComponentModel.DefaultValue(false),
        System.ComponentModel.NotifyParentProperty(true)]
        public bool AutoSize
        {
            get { return propAutoSize; }
            set { propAutoSize = value; FireChangedEvent(); }
        }

        /// <summary>
        /// Transform saved by PrepareCoordinateSystem and restored by ResetCoordinateSystem;
        /// because this single field holds it, the two calls must be paired and not nested.
        /// </summary>
        Matrix matrixSaved;
        protected RectangleF marginRect;

        /// <summary>
        /// Saves the current transform before translating, so later drawing at (0,0) lands on the
        /// device's Location; any exception is swallowed.
        /// </summary>
        void PrepareCoordinateSystem(Graphics g)
        {
            try {
                matrixSaved = g.Transform;
                g.TranslateTransform(Location.X, Location.Y);			
            }
            catch(Exception) { }
        }

        /// <summary>
        /// Puts back the transform saved by the last PrepareCoordinateSystem call; any exception is
        /// swallowed.
        /// </summary>
        void ResetCoordinateSystem(Graphics g)
        {
            try {
                g.Transform = matrixSaved;
            }
            catch(Exception) { }
        }

        /// <summary>
        /// Does nothing for invisible devices, and any exception during painting is swallowed, so a
        /// failing subclass paint produces no error at the caller.
        /// </summary>
        public override void Paint(PaintEventArgs e)
        {
            try {
                if (IsVisible == true) {
                    Graphics g = e.Graphics;
                    // The base paint runs first, before the clip and translation, so it draws in
                    // widget coordinates outside the device-relative setup below.
                    base.Paint(e);
                    // Only draw inside the widget.
                    Region oldClip = g.Clip;
                    // Intersecting with the device's Rectangle keeps the existing clip, so the
                    // device can only shrink the drawable area, never enlarge it.
                    g.SetClip(Rectangle, CombineMode.Intersect);
                    PrepareCoordinateSystem(g);
                    // call PaintDevice now
                    PaintDevice(e);
                    // Border labels are drawn after PaintDevice and before the reset, so they sit
                    // on top of the device and use the same translated coordinates.
                    foreach( WidgetBorderLabel borderLabel in propBorderLabelList ) {
                        borderLabel.Paint(e);
                    }
                    ResetCoordinateSystem(g);
                    // Replaces the clip with the one saved before the intersection, so painting
                    // after this device is not confined to it.
                    g.SetClip(oldClip, CombineMode.Replace);
                }
            }
            catch(Exception){}
        }

        public abstract DeviceType GetDeviceType();


        /// <summary>
        /// Maps a DeviceType to a new default instance; Custom and any value not listed yield null,
        /// as does a constructor that throws, because the exception is swallowed.
        /// </summary>
        internal static DeviceBase CreateDeviceClass(DeviceType deviceType)
        {
            DeviceBase deviceBase = null;
            try {
                switch(deviceType) {
                case DeviceType.Gauge:
                    deviceBase = new Gauge();
                    break;
                case DeviceType.Slider:
                    deviceBase = new Slider();
                    break;
                case DeviceType.Thermometer:
                    deviceBase = new Thermometer();
                    break;
                case DeviceType.Meter:
                    deviceBase = new Meter();
                    break;
                case DeviceType.StopLight:
                    deviceBase = new StopLight();
                    break;
                case DeviceType.Custom:
                    break;
                }
            }
            catch(Exception){}
            return deviceBase;
        }

        /// <summary>
        /// Hook for subclasses to find a part of the device under a device-relative point and add
        /// details to the event arguments; the base finds none and IsPointInObject ignores the
        /// returned value.
        /// </summary>
        protected virtual bool IsPointInSubObject(Point p, WidgetMouseEventArgs widgetArgs)
        {
            return false;
        }

        /*********************************************************************
         * Determines whether a given point lies inside this device and,
         * if so, fills in the mouse event arguments.
         *********************************************************************/
        public bool IsPointInObject(Point p, WidgetMouseEventArgs widgetArgs)
        {
            // Becomes true as soon as the point is inside the bounds, so the method still reports
            // a hit if a later step throws and the exception is swallowed.
            bool result = false;
            try {
                // Rectangle.Contains excludes the right and bottom edges: with Location (10,20)
                // and Size (100,50), the point (109,69) hits but (110,40) does not.
                Rectangle r = new Rectangle(Location, Size);
                if(r.Contains(p)) {
                    result = true;
                    // Continuing that example, the point (30,40) becomes device point (20,20),
                    // which is what the scale lookup and sub-object test receive.
                    Point devicePt = WidgetToDeviceCoords(p);
                    widgetArgs.DevicePt = devicePt;
                    widgetArgs.Sender = this;
                    widgetArgs.SenderType = this.GetType();
                    widgetArgs.ScaleValue = GetScaleValue(devicePt);
                    IsPointInSubObject(devicePt, widgetArgs);
                }
            }
            catch(Exception) { }
            return result;
        }

        /*********************************************************************
         * Converts points from widget-relative coordinates to
         * device-relative coordinates.
         *********************************************************************/
        internal Point WidgetToDeviceCoords(Point widgetPt)
        {
            // Subtracts Location from the point; the inverse of the translation applied in
            // PrepareCoordinateSystem.
            Point deviceCoordPt = new Point();
            deviceCoordPt.X = widgetPt.X - Location.X;
            deviceCoordPt.Y = widgetPt.Y - Location.Y;
            return deviceCoordPt;
        }

        /// <summary>
        /// Writes a widget's properties to an XmlNode.  This method is
        /// frequently overridden by a widget class if it contains custom
        /// properties.
        /// </summary>

        protected virtual void WriteDeviceToXmlNode(XmlDocument doc, TemplateWidgetFlags flags, 
            XmlElement element)
        {
            try {
                // The device type is written unconditionally and first because CreateDeviceFromXML
                // relies on it to choose which subclass to create.
                XmlHelper.WriteElementString(doc, element, "deviceType", 
                    GetDeviceType().ToString());

                // Saves the inherited chart-object properties into the same element before the
                // device-specific ones.
                base.WriteToXmlNodeWithIgnore(doc, (TemplateFlags) flags, element, false, false);

                // Each device property is written only when XmlHelper.IgnoreDefaultValue returns
                // false for it under the given flags.
                if (XmlHelper.IgnoreDefaultValue(flags, this, "DeviceName") == false) {
                    XmlHelper.WriteElementString(doc, element, "deviceName", 
                        DeviceName);
                }
                if (XmlHelper.IgnoreDefaultValue(flags, this, "MarginLeft") == false) {
                    XmlHelper.WriteElementString(doc, element, "marginLeft", 
                        MarginLeft.ToString());
                }
                if (XmlHelper.IgnoreDefaultValue(flags, this, "MarginRight") == false) {
                    XmlHelper.WriteElementString(doc, element, "marginRight", 
                        MarginRight.ToString());
                }
                if (XmlHelper.IgnoreDefaultValue(flags, this, "MarginTop") == false) {
                    XmlHelper.WriteElementString(doc, element, "marginTop", 
                        MarginTop.ToString());
                }
                if (XmlHelper.IgnoreDefaultValue(flags, this, "MarginBottom") == false) {
                    XmlHelper.WriteElementString(doc, element, "marginBottom", 
                        MarginBottom.ToString());
                }
                if (XmlHelper.IgnoreDefaultValue(flags, this, "TooltipText") == false) {
                    XmlHelper.WriteElementString(doc, element, "tooltipText",
                        TooltipText);
                }
                //borderLabelList
                XmlElement borderLabelListElement = 
                    BorderLabelList.WriteProperties(doc, flags, "borderLabelList");
                // The border label list is appended only when its own writer returns an element,
                // so the saved XML may have no borderLabelList element.
                if (borderLabelListElement != null) {
                    element.AppendChild(borderLabelListElement);
                }
                if (XmlHelper.IgnoreDefaultValue(flags, this, "AutoSize") == false) {
                    XmlHelper.WriteElement(doc, element, "autoSize", AutoSize.ToString());
                }
            }
            catch(Exception) {}
        }

        /// <summary>
        /// Reads a widget's properties from an XmlNode.  This method is
        /// frequently overridden by a widget class if it contains custom
        /// properties.
        /// </summary>

        protected virtual void ReadDeviceFromXmlNode(XmlNode node, TemplateWidgetFlags flags)
        {	
            // Any exception while reading is swallowed, so properties read before the failure stay
            // applied and the rest keep their current values.
            try {
                base.ReadFromXmlNodeWithIgnore(node, (TemplateFlags) flags, false, false);

                // Each property is assigned only when its element is present, so absent elements
                // leave the current value untouched rather than resetting it.
                if (XmlHelper.DoesElementExist(node, "deviceName") == true) {
                    DeviceName = XmlHelper.ReadElementString(node, "deviceName");
                }
                if (XmlHelper.DoesElementExist(node, "marginLeft") == true) {
                    MarginLeft = XmlHelper.ReadElementInt(node, "marginLeft");
                }
                if (XmlHelper.DoesElementExist(node, "marginRight") == true) {
                    MarginRight = XmlHelper.ReadElementInt(node, "marginRight");
                }
                if (XmlHelper.DoesElementExist(node, "marginTop") == true) {
                    MarginTop = XmlHelper.ReadElementInt(node, "marginTop");
                }
                if (XmlHelper.DoesElementExist(node, "marginBottom") == true) {
                    MarginBottom = XmlHelper.ReadElementInt(node, "marginBottom");
                }
                if (XmlHelper.DoesElementExist(node, "tooltipText") == true) {
                    TooltipText = XmlHelper.ReadElementString(node, "tooltipText");
                }
                // The existing list reads its contents from the child node; the list object itself
                // is not replaced.
                if (XmlHelper.DoesElementExist(node, "borderLabelList") == true) {
                    BorderLabelList.ReadProperties(
                        XmlHelper.GetChildNode(node, "borderLabelList"), flags);
                }
                if (XmlHelper.DoesElementExist(node, "autoSize") == true) {
                    AutoSize = XmlHelper.ReadElementBoolean(node, "autoSize");
                }
            }
            catch(Exception) {}
        }

        /// <summary>
        /// Returns null when the deviceType element is missing or names a type CreateDeviceClass
        /// does not build; the caller must handle null.
        /// </summary>
        internal static DeviceBase CreateDeviceFromXML(XmlNode node, TemplateWidgetFlags flags)
        {
            DeviceBase deviceBase = null;
            if (XmlHelper.DoesElementExist(node, "deviceType") == true) {
                // Enum.Parse is not inside a try here, so an unknown type name raises an
                // ArgumentException to the caller; the final true argument makes the name match
                // case-insensitive.
                deviceBase = CreateDeviceClass((DeviceType) System.Enum.Parse(typeof(DeviceType), 
                    XmlHelper.ReadElementString(node, "deviceType"), true));
                if (deviceBase != null) {
                    // Properties are read through the new instance, so any subclass override of
                    // ReadDeviceFromXmlNode takes part.
                    deviceBase.ReadProperties(node, flags);
                }
            }
            return deviceBase;
        }
        /*********************************************************************
         * Image Map Support
         *
         * Three main features telling where an area of the image can go
         * when you click it:
         * (1) The ImageMapUrl
         *     A special URL to go when you click this area of the image.
         * (2) The TooltipText
         *     A description of what you get if you click this
         *     area of the map.
         * (3) The ImageMapExtraString
         *     Extra HREF or something like that.
         *********************************************************************/
        public override void WriteImageMapInfo(System.Web.UI.HtmlTextWriter output)
        {
            // Invisible devices add no image map area; visible ones add one area covering their
            // Rectangle with the URL, tooltip and extra string.
            if (IsVisible == true) {
                WriteImageMapRect(output, Rectangle, ImageMapUrl, TooltipText,
                    ImageMapExtraString);
            }
        }

        /*********************************************************************
         * Builds a layout record holding this device's position and size
         * relative to the parent size.
         *********************************************************************/

        internal Layout GenerateDeviceLayout(Size parentSize)
        {
            // Stores position and size as fractions of the parent: Size 100x50 at (40,20) in a
            // 400x200 parent gives Width 0.25, Height 0.25, X 0.1, Y 0.1.
            Layout layout = new Layout();
            // The float cast makes this a floating-point division, so a zero parent dimension
            // yields infinity or NaN rather than an exception.
            layout.Width = (float) Size.Width / parentSize.Width;
            layout.Height = (float) Size.Height / parentSize.Height;
            layout.X = (float) Location.X / parentSize.Width;
            layout.Y = (float) Location.Y / parentSize.Height;
            return layout;
        }

        /// <summary>
        /// Inverse of GenerateDeviceLayout: scales the stored fractions by the parent size, so X
        /// 0.1 in a 400-wide parent gives Location.X 40.
        /// </summary>
        internal void DeviceLayout(LayoutData layoutData, int layoutIndex,
            Size parentSize)
        {
            float width = parentSize.Width;
            float height = parentSize.Height;

            // A negative X or Y skips the whole location update, so both coordinates must be
            // non-negative to move the device.
            if ((layoutData[layoutIndex].X >= 0) &&
                (layoutData[layoutIndex].Y >= 0)) {
                // Math.Round uses round-half-to-even, so a product of exactly 2.5 becomes 2 and
                // 3.5 becomes 4.
                Location = new Point((int) Math.Round(layoutData[layoutIndex].X * width), 
                                     (int) Math.Round(layoutData[layoutIndex].Y * height));
            }
            // Size is checked and applied separately from Location, so a layout entry can change
            // one without the other by storing negative values.
            if ((layoutData[layoutIndex].Width >= 0) && 
                (layoutData[layoutIndex].Height >= 0)) {
                Size = new Size(
                    (int) Math.Round(layoutData[layoutIndex].Width * width), 
                    (int) Math.Round(layoutData[layoutIndex].Height * height));
            }
        }
        /// <summary>
        /// Loads the properties (inside an element in a template file).
        /// </summary>
        public void ReadProperties(XmlNode node, TemplateWidgetFlags flags)
        {
            // A null node is ignored, so the device keeps all its current property values.
            if (node != null) {
                ReadDeviceFromXmlNode(node, flags);
            }
        }

        /// <summary>
        /// Writes a widget's properties to an element in a template.
        /// </summary>
        public XmlElement WriteProperties(XmlDocument doc, TemplateWidgetFlags flags, string nodeName)
        {
            // The element is built from the given name and filled by the virtual writer, so
            // subclass properties are included.
            XmlElement rootNode = doc.CreateElement(nodeName);
            WriteDeviceToXmlNode(doc, flags, rootNode);
            // An element with nothing written into it is returned as null, so callers can skip
            // appending it.
            if (rootNode.HasChildNodes == false) {
                rootNode = null;
            }
            return rootNode;
        }
    }
}

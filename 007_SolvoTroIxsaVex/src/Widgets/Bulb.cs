/*
 * Models one lamp of a stop light as a PropertyObject: a name, a shape type, active and visible
 * flags, a fill and outline for each of the active and inactive states, and tooltip and image map
 * strings. PaintBulb turns the rectangle it is given into a GraphicsPath for the chosen shape and
 * keeps it in bulbPath. It clips the fill effects to that path and paints only the fill and
 * outline for the current state. IsPointInBulb hit-tests against that stored path, so it gives no
 * hit until a paint has run. Scalar setters raise FireChangedEvent, and changes inside the nested
 * fill and outline objects are passed up through PropertyChangedHandler. WriteToXmlNode and
 * ReadFromXmlNode save and load the same set of elements, and BulbConverter shows a bulb by its
 * name and gives the designer its parameterless constructor.
 */
using System;
using System.ComponentModel;
using System.Drawing.Drawing2D;
using System.Drawing;
using System.Web.UI;
using System.Windows.Forms;
using System.Xml;
using SolvoTro.IxsaVex.Charting;

namespace SolvoTro.IxsaVex.Widgets
{
    /// <summary>
    /// Represents a Bulb object
    /// </summary>
    [TypeConverter(typeof(BulbConverter))]
    [CLSCompliant(true)]
    [Description("Expand to see the Needle Options")]
    [Browsable(true)]
    public partial class Bulb : PropertyObject
    {
        /// <summary>
        /// Backing field for ImageMapUrl; unlike the shape and state properties, its setter raises
        /// no change event.
        /// </summary>
        private string propImageMapUrl = "";

        /// <summary>
        /// Indicates the URL to load when this object is clicked on.
        /// </summary>
        [Category("Data")]
        [Browsable(true)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        [Description("Indicates the URL to load when this object is clicked on.")]
        [DefaultValue("")]
        [NotifyParentProperty(true)]
        public string ImageMapUrl
        {
            get
            {
                return propImageMapUrl;
            }
            set
            {
                propImageMapUrl = value;
            }
        }

        private string propImageMapExtraString = "";

        /// <summary>
        /// Specifies an extra string to embed in the visual object's image map entry
        /// </summary>
        [Category("Data")]
        [Browsable(true)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        [Description("Specifies an extra string to embed in the visual object's image map entry.")]
        [DefaultValue("")]
        [NotifyParentProperty(true)]
        public string ImageMapExtraString
        {
            get
            {
                return propImageMapExtraString;
            }
            set
            {
                propImageMapExtraString = value;
            }
        }

        /// <summary>
        /// Internal rather than private, so other code in the assembly can reach the tooltip text
        /// without going through the property.
        /// </summary>
        internal string propTooltipText = "";

        /// <summary>
        /// Tooltip text for this object
        /// </summary>
        [Category("Data")]
        [Browsable(true)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        [Description("Indicates the text to display in the popup tooltip.")]
        [DefaultValue("")]
        [NotifyParentProperty(true)]
        public string TooltipText
        {
            get
            {
                return propTooltipText;
            }
            set
            {
                propTooltipText = value;
            }
        }

        /// <summary>
        /// Starts as "bulb", the same value given in the DefaultValue attribute and set again by
        /// the parameterless constructor.
        /// </summary>
        private string propBulbName = "bulb";

        /// <summary>
        /// Gets and sets the name of the Bulb.
        /// </summary>
        [Category("Data")]
        [Browsable(true)]
        [Description("Gets and sets the name of the Bulb.")]
        [DefaultValue("bulb")]
        [NotifyParentProperty(true)]
        public string BulbName
        {
            get
            {
                return propBulbName;
            }
            set
            {
                propBulbName = value;
                // Raises the change notification inherited from PropertyObject on every
                // assignment, even when the value is unchanged.
                FireChangedEvent();
            }
        }

        /// <summary>
        /// A new bulb is a circle, matching the DefaultValue attribute on BulbType.
        /// </summary>
        private BulbType propBulbType = BulbType.Circle;

        /// <summary>
        /// Gets and sets the Bulb type.
        /// </summary>
        [Category("Bulb")]
        [Browsable(true)]
        [Description("Gets and sets the Bulb type.")]
        [DefaultValue(BulbType.Circle)]
        [NotifyParentProperty(true)]
        public BulbType BulbType
        {
            get
            {
                return propBulbType;
            }
            set
            {
                propBulbType = value;
                FireChangedEvent();
            }
        }


        /// <summary>
        /// Chooses which of the two fill and outline pairs PaintBulb draws; false means the
        /// inactive pair.
        /// </summary>
        private bool propIsActive = false;

        /// <summary>
        /// Gets and sets the active state.
        /// </summary>
        [Category("Bulb")]
        [Browsable(true)]
        [Description("Gets and sets the active state.")]
        [DefaultValue(false)]
        [NotifyParentProperty(true)]
        public bool IsActive
        {
            get
            {
                return propIsActive;
            }
            set
            {
                propIsActive = value;
                FireChangedEvent();
            }
        }

        /// <summary>
        /// When false, PaintBulb draws nothing and IsPointInBulb never reports a hit, though the
        /// path is still built.
        /// </summary>
        private bool propIsVisible = true;

        /// <summary>
        /// Gets and sets the visible state.
        /// </summary>
        [Category("Bulb")]
        [Browsable(true)]
        [Description("Gets and sets the active state.")]
        [DefaultValue(true)]
        [NotifyParentProperty(true)]
        public bool IsVisible
        {
            get
            {
                return propIsVisible;
            }
            set
            {
                propIsVisible = value;
                FireChangedEvent();
            }
        }

        /// <summary>
        /// Created once and exposed only through a getter, so this instance is never replaced and
        /// the handler attached in CommonConstructor stays attached for the bulb's life.
        /// </summary>
        private Background propActiveFill = new Background();

        /// <summary>
        /// Gets the background of the Bulb when it is active.
        /// </summary>
        [Category("Bulb")]
        [Browsable(true)]
        [PersistenceMode(PersistenceMode.InnerProperty)]
        [Description("Expand to see background properties.")]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
        [MergableProperty(false)]
        [NotifyParentProperty(true)]
        [ReadOnly(true)]
        public Background ActiveFill
        {
            get
            {
                return propActiveFill;
            }
        }

        /// <summary>
        /// Same ownership rule as the fills: one instance per bulb, subscribed once in
        /// CommonConstructor.
        /// </summary>
        private Line propActiveOutline = new Line();

        /// <summary>
        /// Gets the outline of the Bulb when it is active.
        /// </summary>
        [Category("Bulb")]
        [Browsable(true)]
        [PersistenceMode(PersistenceMode.InnerProperty)]
        [Description("Expand to see outline properties.")]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
        [NotifyParentProperty(true)]
        [ReadOnly(true)]
        public Line ActiveOutline
        {
            get
            {
                return propActiveOutline;
            }
        }

        private Background propInactiveFill = new Background();

        /// <summary>
        /// Gets the background of the Bulb when it is inactive.
        /// </summary>
        [Category("Bulb")]
        [Browsable(true)]
        [PersistenceMode(PersistenceMode.InnerProperty)]
        [Description("Expand to see background properties.")]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
        [MergableProperty(false)]
        [NotifyParentProperty(true)]
        [ReadOnly(true)]
        public Background InactiveFill
        {
            get
            {
                return propInactiveFill;
            }
        }

        private Line propInactiveOutline = new Line();

        /// <summary>
        /// Gets the outline of the Bulb when it is inactive.
        /// </summary>
        [Category("Bulb")]
        [Browsable(true)]
        [PersistenceMode(PersistenceMode.InnerProperty)]
        [Description("Expand to see outline properties.")]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
        [NotifyParentProperty(true)]
        [ReadOnly(true)]
        public Line InactiveOutline
        {
            get
            {
                return propInactiveOutline;
            }
        }

        /// <summary>
        /// Lets the active state be drawn as a fill with no outline; the fill is painted either
        /// way.
        /// </summary>
        private bool propActiveOutlineEnabled = true;

        /// <summary>
        /// Gets and sets the whether the active outline is enabled.
        /// </summary>
        [Category("Bulb")]
        [Browsable(true)]
        [Description("Gets and sets the whether the active outline is enabled.")]
        [DefaultValue(true)]
        [NotifyParentProperty(true)]
        public bool ActiveOutlineEnabled
        {
            get
            {
                return propActiveOutlineEnabled;
            }
            set
            {
                propActiveOutlineEnabled = value;
                FireChangedEvent();
            }
        }

        private bool propInactiveOutlineEnabled = true;

        /// <summary>
        /// Gets and sets the whether the inactive outline is enabled.
        /// </summary>
        [Category("Bulb")]
        [Browsable(true)]
        [Description("Gets and sets the whether the inactive outline is enabled.")]
        [DefaultValue(true)]
        [NotifyParentProperty(true)]
        public bool InactiveOutlineEnabled
        {
            get
            {
                return propInactiveOutlineEnabled;
            }
            set
            {
                propInactiveOutlineEnabled = value;
                FireChangedEvent();
            }
        }

        /// <summary>
        /// Parent StopLight object
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public StopLight StopLight
        {
            get
            {
                return propStopLight;
            }
            set
            {
                propStopLight = value;
                FireChangedEvent();
            }
        }
        /// <summary>
        /// Owning stop light, null until something assigns it through the StopLight property.
        /// </summary>
        protected StopLight propStopLight = null;

        /// <summary>
        /// Shape built by the most recent PaintBulb call, in that call's coordinates. It is null
        /// before the first paint and after any failure to build the shape.
        /// </summary>
        private GraphicsPath bulbPath = null;

        /// <summary>
        /// Bulb constructor
        /// </summary>
        public Bulb()
        {
            // Assigning through the property rather than the field means a change event is raised
            // during construction.
            this.BulbName = "bulb";
            // Must run in both constructors so that edits to the nested fills and outlines are
            // relayed upward.
            CommonConstructor();
        }

        /// <summary>
        /// Constructor with Bulb name parameter
        /// </summary>
        /// <param name="bulbName">Name of the Bulb</param>
        public Bulb(string bulbName)
        {
            this.BulbName = bulbName;
            CommonConstructor();
        }

        private void CommonConstructor()
        {
            // Each nested object's change event is routed to PropertyChangedHandler, which
            // re-raises it from this bulb.
            this.propActiveFill.PropertyChangedEvent += new PropertyChangedEventHandler(PropertyChangedHandler);
            this.propActiveOutline.PropertyChangedEvent += new PropertyChangedEventHandler(PropertyChangedHandler);
            this.propInactiveFill.PropertyChangedEvent += new PropertyChangedEventHandler(PropertyChangedHandler);
            this.propInactiveOutline.PropertyChangedEvent += new PropertyChangedEventHandler(PropertyChangedHandler);
        }

        /// <summary>
        /// Returns true only when the point lies inside the path from the last paint and the bulb
        /// is visible. On a hit it also records this bulb in widgetArgs; on a miss widgetArgs is
        /// left untouched.
        /// </summary>
        public bool IsPointInBulb(Point p, WidgetMouseEventArgs widgetArgs)
        {
            bool rtn = false;

            // The null check comes first so that a bulb that has never been painted, or whose path
            // failed to build, returns false instead of throwing.
            if (bulbPath != null && IsVisible && bulbPath.IsVisible(p))
            {
                rtn = true;
                widgetArgs.Bulb = this;
            }

            return rtn;
        }
        public void PaintBulb(PaintEventArgs e, RectangleF rect)
        {
            // Saved so that the graphics state handed in by the caller is restored at the end,
            // whatever shape is drawn.
            SmoothingMode oldMode = e.Graphics.SmoothingMode;
            // Square and rectangle bulbs are drawn with smoothing off, so their axis-aligned edges
            // are not antialiased. The round shapes keep the caller's mode.
            if (BulbType == BulbType.Rectangle || BulbType == BulbType.Square)
            {
                e.Graphics.SmoothingMode = SmoothingMode.None;
            }

            try
            {

                // The path is rebuilt on every paint, so a change to the rectangle or to BulbType
                // is picked up on the next paint.
                GenerateBulbPath(rect);

                // An invisible bulb still gets a fresh path above, but nothing is painted for it.
                if (IsVisible)
                {
                    // Set the clip type for the backgrounds to the bulb path
                    foreach (SpecialEffectBase se in ActiveFill.SpecialEffectList)
                    {
                        se.propClipShape = ClipShape.Path;
                        se.propClipPath = bulbPath;
                    }
                    foreach (SpecialEffectBase se in InactiveFill.SpecialEffectList)
                    {
                        se.propClipShape = ClipShape.Path;
                        se.propClipPath = bulbPath;
                    }

                    // Exactly one state is painted. Its outline is drawn after its fill so the
                    // outline sits on top.
                    if (IsActive)
                    {
                        ActiveFill.FillPath(e, this.bulbPath);
                        if (ActiveOutlineEnabled)
                        {
                            ActiveOutline.PaintPath(e, this.bulbPath);
                        }
                    }
                    else
                    {
                        InactiveFill.FillPath(e, this.bulbPath);
                        if (InactiveOutlineEnabled)
                        {
                            InactiveOutline.PaintPath(e, this.bulbPath);
                        }
                    }
                }
            }
            catch
            {
                // carry on
            }
            // Runs after the catch as well, so the saved smoothing mode is restored even when
            // painting throws.
            e.Graphics.SmoothingMode = oldMode;
        }

        private void GenerateBulbPath(RectangleF rect)
        {
            try
            {
                // Cleared first so that a failure, or a BulbType value with no matching case,
                // leaves no path rather than the previous paint's shape.
                bulbPath = null;

                switch (this.BulbType)
                {
                    case BulbType.Circle:
                        CreateCirclePath(rect);
                        break;
                    case BulbType.Rectangle:
                        CreateRectanglePath(rect);
                        break;
                    case BulbType.Ellipse:
                        CreateEllipsePath(rect);
                        break;
                    case BulbType.Square:
                        CreateSquarePath(rect);
                        break;
                }
            }
            catch (Exception)
            {
                this.bulbPath = null;
            }
        }

        /// <summary>
        /// Returns the largest square centred in rect, with a side equal to the shorter dimension.
        /// For X=10, Y=20, W=100, H=40: hh=20 and hw=50, so the square is at X=10+50-20=40, Y=20,
        /// with side 40, centred at x=60 like the input. For W=30, H=80 at the origin, the square
        /// is at Y=40-15=25, with side 30.
        /// </summary>
        private RectangleF GenerateSquareRect(RectangleF rect)
        {
            RectangleF squareRect = new RectangleF(0, 0, 0, 0);
            try
            {
                float hh = rect.Height / 2;
                float hw = rect.Width / 2;

                if (rect.Height <= rect.Width)
                {
                    squareRect = new RectangleF(rect.X + hw - hh, rect.Y, rect.Height, rect.Height);
                }
                else
                {
                    squareRect = new RectangleF(rect.X, rect.Y + hh - hw, rect.Width, rect.Width);
                }
            }
            catch (Exception)
            {

            }
            return squareRect;
        }

        /// <summary>
        /// Circle bulbs are the ellipse inscribed in the centred square, so they stay round however
        /// the rectangle is stretched.
        /// </summary>
        private void CreateCirclePath(RectangleF rect)
        {
            try
            {
                this.bulbPath = new GraphicsPath();
                bulbPath.AddEllipse(GenerateSquareRect(rect));
            }
            catch (Exception)
            {
                this.bulbPath = null;
            }
        }

        /// <summary>
        /// The centred square, so a square bulb keeps equal sides in any rectangle.
        /// </summary>
        private void CreateSquarePath(RectangleF rect)
        {
            try
            {
                this.bulbPath = new GraphicsPath();
                bulbPath.AddRectangle(GenerateSquareRect(rect));
            }
            catch (Exception)
            {
                this.bulbPath = null;
            }
        }
        /// <summary>
        /// Uses the whole rectangle unchanged; the Ellipse type does the same with a round shape,
        /// stretching to the rectangle's proportions.
        /// </summary>
        private void CreateRectanglePath(RectangleF rect)
        {
            try
            {
                this.bulbPath = new GraphicsPath();
                bulbPath.AddRectangle(rect);
            }
            catch (Exception)
            {
                this.bulbPath = null;
            }
        }

        private void CreateEllipsePath(RectangleF rect)
        {
            try
            {
                this.bulbPath = new GraphicsPath();
                bulbPath.AddEllipse(rect);
            }
            catch (Exception)
            {
                this.bulbPath = null;
            }
        }


        /// <summary>
        /// Writes the properties to an XML node
        /// </summary>
        /// <param name="doc">XML document</param>
        /// <param name="flags">Template flags</param>
        /// <param name="element">XML element</param>
        protected override void WriteToXmlNode(XmlDocument doc, TemplateFlags flags, XmlElement element)
        {
            try
            {
                // Each scalar is written only when XmlHelper.IgnoreDefaultValue says it should not
                // be skipped for these flags. Element names here must match the names
                // ReadFromXmlNode looks for.
                if (!XmlHelper.IgnoreDefaultValue(flags, this, "ImageMapExtraString"))
                {
                    // ToString on a string property throws if the value is null. The catch at the
                    // end then stops the write, so the elements after it are not written.
                    XmlHelper.WriteElementString(doc, element, "imageMapExtraString", this.ImageMapExtraString.ToString());
                }

                if (!XmlHelper.IgnoreDefaultValue(flags, this, "TooltipText"))
                {
                    XmlHelper.WriteElementString(doc, element, "tooltipText", this.TooltipText);
                }

                if (!XmlHelper.IgnoreDefaultValue(flags, this, "ImageMapUrl"))
                {
                    XmlHelper.WriteElementString(doc, element, "imageMapUrl", this.ImageMapUrl.ToString());
                }

                if (!XmlHelper.IgnoreDefaultValue(flags, this, "BulbType"))
                {
                    // The enum is written by its name, which the case-insensitive Enum.Parse on
                    // the read side turns back into the value.
                    XmlHelper.WriteElementString(doc, element, "bulbType", this.BulbType.ToString());
                }

                if (!XmlHelper.IgnoreDefaultValue(flags, this, "BulbName"))
                {
                    XmlHelper.WriteElementString(doc, element, "bulbName", this.BulbName.ToString());
                }

                if (!XmlHelper.IgnoreDefaultValue(flags, this, "IsActive"))
                {
                    XmlHelper.WriteElementString(doc, element, "isActive", this.IsActive.ToString());
                }

                if (!XmlHelper.IgnoreDefaultValue(flags, this, "ActiveOutlineEnabled"))
                {
                    XmlHelper.WriteElementString(doc, element, "activeOutlineEnabled", this.ActiveOutlineEnabled.ToString());
                }

                if (!XmlHelper.IgnoreDefaultValue(flags, this, "InactiveOutlineEnabled"))
                {
                    XmlHelper.WriteElementString(doc, element, "inactiveOutlineEnabled", this.InactiveOutlineEnabled.ToString());
                }

                if (!XmlHelper.IgnoreDefaultValue(flags, this, "IsVisible"))
                {
                    XmlHelper.WriteElementString(doc, element, "isVisible", this.IsVisible.ToString());
                }

                // Each nested object builds its own child element, named as the read side expects.
                // A null result means it had nothing to write, and nothing is appended.
                XmlElement writeTo = ActiveFill.WriteProperties(doc, flags, "activeFill");
                if (writeTo != null)
                {
                    element.AppendChild(writeTo);
                }

                writeTo = ActiveOutline.WriteProperties(doc, flags, "activeOutline");
                if (writeTo != null)
                {
                    element.AppendChild(writeTo);
                }

                writeTo = InactiveFill.WriteProperties(doc, flags, "inactiveFill");
                if (writeTo != null)
                {
                    element.AppendChild(writeTo);
                }

                writeTo = InactiveOutline.WriteProperties(doc, flags, "inactiveOutline");
                if (writeTo != null)
                {
                    element.AppendChild(writeTo);
                }
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// Reads properties from an XML node
        /// </summary>
        /// <param name="node">XML node</param>
        /// <param name="flags">Template flags</param>
        protected override void ReadFromXmlNode(XmlNode node, TemplateFlags flags)
        {
            // Only elements that are present are applied, so anything missing keeps its current
            // value. The order of lookups does not need to match the write order, because each is
            // found by name.
            try
            {
                if (XmlHelper.DoesElementExist(node, "imageMapExtraString"))
                {
                    this.ImageMapExtraString = XmlHelper.ReadElementString(node, "imageMapExtraString");
                }

                if (XmlHelper.DoesElementExist(node, "tooltipText"))
                {
                    this.TooltipText = XmlHelper.ReadElementString(node, "tooltipText");
                }

                if (XmlHelper.DoesElementExist(node, "imageMapUrl"))
                {
                    this.ImageMapUrl = XmlHelper.ReadElementString(node, "imageMapUrl");
                }

                if (XmlHelper.DoesElementExist(node, "bulbType"))
                {
                    // A name that is not a BulbType member makes Enum.Parse throw. The catch then
                    // skips every element after it, while values already read stay applied.
                    this.BulbType = (BulbType)Enum.Parse(typeof(BulbType), XmlHelper.ReadElementString(node, "bulbType"), true);
                }

                if (XmlHelper.DoesElementExist(node, "bulbName"))
                {
                    // Each assignment goes through the property, so a change event is raised for
                    // every element read.
                    this.BulbName = XmlHelper.ReadElementString(node, "bulbName");
                }

                if (XmlHelper.DoesElementExist(node, "isActive"))
                {
                    this.IsActive = XmlHelper.ReadElementBoolean(node, "isActive");
                }

                if (XmlHelper.DoesElementExist(node, "activeOutlineEnabled"))
                {
                    this.ActiveOutlineEnabled = XmlHelper.ReadElementBoolean(node, "activeOutlineEnabled");
                }

                if (XmlHelper.DoesElementExist(node, "inactiveOutlineEnabled"))
                {
                    this.InactiveOutlineEnabled = XmlHelper.ReadElementBoolean(node, "inactiveOutlineEnabled");
                }

                if (XmlHelper.DoesElementExist(node, "isVisible"))
                {
                    this.IsVisible = XmlHelper.ReadElementBoolean(node, "isVisible");
                }

                if (XmlHelper.DoesElementExist(node, "activeFill"))
                {
                    // The nested object reads its own element, using the same flags as the bulb.
                    this.ActiveFill.ReadProperties(XmlHelper.GetChildNode(node, "activeFill"), flags);
                }

                if (XmlHelper.DoesElementExist(node, "activeOutline"))
                {
                    this.ActiveOutline.ReadProperties(XmlHelper.GetChildNode(node, "activeOutline"), flags);
                }

                if (XmlHelper.DoesElementExist(node, "inactiveFill"))
                {
                    this.InactiveFill.ReadProperties(XmlHelper.GetChildNode(node, "inactiveFill"), flags);
                }

                if (XmlHelper.DoesElementExist(node, "inactiveOutline"))
                {
                    this.InactiveOutline.ReadProperties(XmlHelper.GetChildNode(node, "inactiveOutline"), flags);
                }
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// Passes a nested fill or outline change up unchanged, so listeners on the bulb see edits
        /// made deep inside it.
        /// </summary>
        internal void PropertyChangedHandler(object sender, PropertyEventArgs e)
        {
            FirePropertyChangedEvent(e);
        }

    }


    /// <summary>
    /// Converter class for the Bulb
    /// </summary>
    internal class BulbConverter : ExpandableObjectConverter
    {
        /// <summary>
        /// Declares conversion to Bulb and to InstanceDescriptor, the form designer code
        /// serialization uses to recreate an instance.
        /// </summary>
        public override bool CanConvertTo(ITypeDescriptorContext context, Type destinationType)
        {
            if (destinationType == typeof(Bulb))
            {
                return true;
            }
            else if (destinationType == typeof(System.ComponentModel.Design.Serialization.InstanceDescriptor))
            {
                return true;
            }
            return base.CanConvertTo(context, destinationType);
        }

        /// <summary>
        /// Accepts strings as a source, in addition to whatever the base converter accepts.
        /// </summary>
        public override bool CanConvertFrom(ITypeDescriptorContext context, Type sourceType)
        {
            if (sourceType == typeof(string))
            {
                return true;
            }
            return base.CanConvertFrom(context, sourceType);
        }
        public override object ConvertTo(ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value, Type destinationType)
        {
            // The string form is the bulb's name, which is what a property grid shows for the
            // collapsed entry.
            if (destinationType == typeof(string) && value is Bulb)
            {
                Bulb job = (Bulb)value;
                return job.BulbName;
            }
            else if (destinationType == typeof(System.ComponentModel.Design.Serialization.InstanceDescriptor) && value is Bulb)
            {
                // Tells the designer to recreate the bulb with the parameterless constructor and
                // no arguments. Passing false for isComplete means its properties still have to be
                // serialized separately.
                System.Reflection.ConstructorInfo ci = null;
                ci = typeof(Bulb).GetConstructor(System.Type.EmptyTypes);
                return new System.ComponentModel.Design.Serialization.InstanceDescriptor(ci, new object[] { }, false);
            }
            else
            {
                // Always call base class otherwise controls will have all their properties associated with them just listed as <object>
                return base.ConvertTo(context, culture, value, destinationType);
            }
        }
    }

}

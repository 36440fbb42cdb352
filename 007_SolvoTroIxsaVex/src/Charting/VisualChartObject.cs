/*
 * Defines a chart element that owns a background and a border, paints them, moves or stretches
 * itself when the chart is resized according to its anchor, and reads and writes its settings in
 * two XML formats. The constructor subscribes to change events of the background and border, so
 * their edits are reported upward through PropertyChangedHandler with a redraw rectangle widened
 * by the border extent. Interactive editing goes through GetCursor and the Resize and Drag hooks;
 * the End methods report the final location and size as design-time events.
 * GenerateFontSizeForRect, with the private line-measuring helpers, searches font sizes one step
 * at a time for text that must fit a rectangle. The stream serializers must read elements in the
 * same order they were written.
 */
using System;
using System.Drawing;
using System.Drawing.Design;
using System.Windows.Forms;
using System.Xml;
using System.ComponentModel;
using System.Web.UI;
using System.Reflection;

namespace SolvoTro.IxsaVex.Charting
{
    [System.CLSCompliant(true),
        System.ComponentModel.Browsable(true),
        Serializable()]
    public partial class VisualChartObject : VisualObject
    {
        /// <summary>
        /// Used only by ProcessAnchor; the default TopLeft is not a case in that switch, so an
        /// object left at the default keeps its location and size when the chart resizes.
        /// </summary>
        private GSAnchorStyles propAnchor = GSAnchorStyles.TopLeft;
        /// <summary>
        /// Created once in the constructor and never replaced, since the Background and Border
        /// properties have no setters; their change events are routed into PropertyChangedHandler.
        /// </summary>
        private Background propBackground;
        private Border propBorder;

        // Constructor
        public VisualChartObject()
        {
            propBackground = new Background();
            propBorder = new Border();

            // Subscribing here is what lets edits to background or border properties reach
            // listeners of this object, with the redraw rectangle filled in by
            // PropertyChangedHandler.
            propBackground.PropertyChangedEvent += new PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);
            propBorder.PropertyChangedEvent += new PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);
           
        }

        // Destructor
        ~VisualChartObject() {
            // Removing a newly built delegate still detaches the earlier one, because delegates
            // for the same target and method compare equal.
            propBackground.PropertyChangedEvent -= new PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);
            propBorder.PropertyChangedEvent -= new PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);
        }

        /// <summary>
        /// Setting Anchor raises no change event; the value only takes effect on the next
        /// ProcessAnchor call, and only WriteToXmlNodeWithIgnore writes it out.
        /// </summary>
        [System.ComponentModel.Editor(typeof(GSAnchorEditor), typeof(UITypeEditor)),
        System.ComponentModel.Description("Anchors define to which edge of the chart a chart object is bound. This is the standard .Net Anchor concept."),
        System.ComponentModel.Browsable(true),
        System.ComponentModel.DefaultValue(GSAnchorStyles.TopLeft),
        System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Visible),
        System.ComponentModel.NotifyParentProperty(true),
        System.ComponentModel.Category("Layout")]
        public GSAnchorStyles Anchor
        {
            get
            {
                return propAnchor;
            }
            set
            {
                propAnchor = value;
            }
        }

        /// <summary>
        /// DesignerSerializationVisibility.Content makes the designer serialize the members of the
        /// Background instead of assigning a new instance, which suits the getter-only property.
        /// </summary>
        [System.ComponentModel.MergableProperty(false)]
        [System.ComponentModel.ReadOnly(true)]
        [System.ComponentModel.Description("Expand to see background properties.")]
        [System.ComponentModel.NotifyParentProperty(true)]
		[System.Web.UI.PersistenceMode(PersistenceMode.InnerProperty)]			
		[System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]			
		[System.ComponentModel.Category("Appearance")]
		[System.ComponentModel.Browsable(true)]
        public Background Background
        {
            get
            {
                return propBackground;
            }
        }

        [System.ComponentModel.ReadOnly(true)]
        [System.ComponentModel.NotifyParentProperty(true)]
		[System.Web.UI.PersistenceMode(PersistenceMode.InnerProperty)]			
		[System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]			
		[System.ComponentModel.Description("Expand to see border properties.")]
		[System.ComponentModel.Browsable(true)]
		[System.ComponentModel.Category("Appearance")]
        public Border Border
        {
            get
            {
                return propBorder;
            }
        }

        [System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Visible),
        System.ComponentModel.NotifyParentProperty(true),
        System.ComponentModel.Browsable(true),
        System.ComponentModel.Category("Appearance"),
        System.ComponentModel.Description("Specifies whether the object is visible or not.")]
        public override bool IsVisible
        {
            get
            {
                return base.IsVisible;
            }
            set
            {
                base.IsVisible = value;
                // Raised after the base value is stored, so listeners see the new visibility; this
                // also runs when the XML readers assign IsVisible.
                FireChangedEvent();
            }
        }

        /// <summary>
        /// Follows the designer's ShouldSerialize convention: it returns true only when IsVisible
        /// is false, so the default of true is not persisted.
        /// </summary>
        private bool ShouldSerializeIsVisible() {
            bool bIsVisible = true;
            return (base.IsVisible == bIsVisible) ? false : true;
        }

        /// <summary>
        /// Moves or stretches the object after the chart changes from oldSize to newSize. An axis
        /// anchored on neither side shifts by half the growth to stay centered, and an axis
        /// anchored only on the far side shifts by the full growth. An axis anchored on both sides
        /// grows by it, and one anchored only on the near side stays put. Only the exact
        /// enumeration values named in the switch are handled.
        /// </summary>
        public void ProcessAnchor(Size oldSize, Size newSize) {
            if (!IsResizeAndRepositionEnabled()) {
                return;
            }
            try {
                // Example: 400x300 growing to 500x340 gives dX 100 and dY 40; None moves by (50,
                // 20), BottomRight by (100, 40), and LeftRight moves down 20 and widens by 100.
                // Half steps truncate toward zero, so a dX of -5 shifts by -2.
                double dX = (double)(newSize.Width - oldSize.Width);
                double dY = (double)(newSize.Height - oldSize.Height);
                int locX = Location.X;
                int locY = Location.Y;
                int newX = Size.Width;
                int newY = Size.Height;
                switch (Anchor) {
                    case GSAnchorStyles.None:
                        locX += ((int)(0.5 * dX));
                        locY += ((int)(0.5 * dY));
                        break;
                    case GSAnchorStyles.Left:
                        locY += ((int)(0.5 * dY));
                        break;
                    case GSAnchorStyles.Top:
                        locX += ((int)(0.5 * dX));
                        break;
                    case GSAnchorStyles.Bottom:
                        locX += ((int)(0.5 * dX));
                        locY += (int)dY;
                        break;
                    case GSAnchorStyles.Right:
                        locX += (int)dX;
                        locY += ((int)(0.5 * dY));
                        break;
                    case GSAnchorStyles.TopBottom:
                        locX += ((int)(0.5 * dX));
                        newY += (int)dY;
                        break;
                    case GSAnchorStyles.LeftRight:
                        locY += ((int)(0.5 * dY));
                        newX += (int)dX;
                        break;
                    case GSAnchorStyles.BottomRight:
                        locX += (int)dX;
                        locY += (int)dY;
                        break;
                    case GSAnchorStyles.TopRight:
                        locX += (int)dX;
                        break;
                    case GSAnchorStyles.BottomLeft:
                        locY += (int)dY;
                        break;
                    case GSAnchorStyles.BottomLeftTop:
                        newY += (int)dY;
                        break;
                    case GSAnchorStyles.LeftTopRight:
                        newX += (int)dX;
                        break;
                    case GSAnchorStyles.BottomTopRight:
                        locX += (int)dX;
                        newY += (int)dY;
                        break;
                    case GSAnchorStyles.BottomLeftRight:
                        locY += (int)dY;
                        newX += (int)dX;
                        break;
                    case GSAnchorStyles.BottomLeftTopRight:
                        newY += (int)dY;
                        newX += (int)dX;
                        break;
                }
                // Both are reassigned even when no case matched, using the values read above; any
                // exception here or above is swallowed, leaving whatever was already assigned.
                Location = new Point(locX, locY);
                Size = new Size(newX, newY);
            }
            catch (Exception) {
                return;
            }
        }

        /// <summary>
        /// Public forwarder, so code outside the class hierarchy can hook other objects' change
        /// events into the protected handler.
        /// </summary>
        public void PropertyChangedHandlerProxy(object sender, PropertyEventArgs e)
        {
            PropertyChangedHandler(sender, e);
        }

        protected override void PropertyChangedHandler(object sender, PropertyEventArgs e)
        {
            // An all-zero rectangle means the sender gave no area to redraw, so the whole object
            // rectangle plus the border extent on every side is used. Example: Rectangle (10, 10,
            // 100, 50) with extent 3 becomes (7, 7, 106, 56).
            if (e.InvalidateRect.X == 0 && e.InvalidateRect.Y == 0 && e.InvalidateRect.Width == 0 && e.InvalidateRect.Height == 0)
            {
                Rectangle r = Rectangle;
                if (propBorder != null)
                {
                    int borderExtent = 0;
                    borderExtent = propBorder.GetBorderExtent();

                    r.Inflate(borderExtent, borderExtent);
                }

                e.InvalidateRect = r;
            }

            FirePropertyChangedEvent(e);
        }

        protected override void FireChangedEventWithRect()
        {
            // Applies the same border widening as PropertyChangedHandler, then adds 5 more pixels
            // on each side while selected; a selected (10, 10, 100, 50) with extent 3 is reported
            // as (2, 2, 116, 66).
            Rectangle r = Rectangle;
            if (propBorder != null)
            {
                int borderExtent = 0;
                borderExtent = propBorder.GetBorderExtent();

                r.Inflate(borderExtent, borderExtent);
            }

            if (IsSelected)
            {
                r.Inflate(5, 5);
                FireChangedEvent(r);
                return;
            }

            FireChangedEvent(r);
        }

        /// <summary>
        /// Hook for subclasses: returning true means they painted background and border themselves,
        /// and Paint then skips the default fill and border drawing.
        /// </summary>
        public virtual bool PaintBackgroundAndBorder(PaintEventArgs e)
        {
            return false;
        }

        public override void Paint(PaintEventArgs e)
        {
            if (IsVisible)
            {
                // The caller's smoothing mode is saved and restored, so the anti-aliasing set here
                // does not carry over to other drawing on the same Graphics; nothing is drawn
                // while invisible.
                System.Drawing.Drawing2D.SmoothingMode oldSmoothingMode = e.Graphics.SmoothingMode;
                e.Graphics.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.AntiAlias;

                if (!PaintBackgroundAndBorder(e))
                {
                    // Fill background color.
                    this.Background.FillRect(e, Location, Size);

                    // Fill the Border
                    this.Border.Paint(e, Location, Size);
                }

                e.Graphics.SmoothingMode = oldSmoothingMode;
            }
        }

        /// <summary>
        /// Returns a cursor only for a selected object and a point inside its Location and Size
        /// rectangle. A size handle's cursor comes first, then the hand cursor for movable objects,
        /// and otherwise null, leaving the choice to the caller.
        /// </summary>
        public Cursor GetCursor(Point p)
        {
            Cursor c = null;

            if (IsSelected)
            {
                Rectangle r = new Rectangle(Location, Size);

                if (r.Contains(p))
                {
                    c = sizeHandles.GetCursor(p);

                    if (c == null && IsMovable)
                    {
                        c = Cursors.Hand;
                    }
                }
            }
            return c;
        }

        /// <summary>
        /// The begin and move hooks for resizing and dragging are empty here; subclasses override
        /// them to track the gesture.
        /// </summary>
        public virtual void ResizeBegin(SizeHandle s)
        {
           
        }

        public virtual void Resize(Point p)
        {
           
        }

        /// <summary>
        /// Reports the final Location and Size to the designer through design-time events once the
        /// gesture ends, passing fixed (-1, -1) values alongside the current ones.
        /// </summary>
        public virtual void ResizeEnd(Point p)
        {
            FireDesignTimeEvent(TypeDescriptor.GetProperties(this)["Location"],
                new System.Drawing.Point(-1, -1), Location);
            FireDesignTimeEvent(TypeDescriptor.GetProperties(this)["Size"],
                new System.Drawing.Size(-1, -1), Size);
        }



        public virtual void DragBegin(Point p)
        {

        }

        public virtual void Drag(Point p)
        {

        }
        
        /// <summary>
        /// Only Location is reported, since dragging goes through this path and not the resize
        /// path.
        /// </summary>
        public virtual void DragEnd(Point p)
        {
            FireDesignTimeEvent(TypeDescriptor.GetProperties(this)["Location"],
                new System.Drawing.Point(-1, -1), Location);
        }
        /// <summary>
        /// Reports whether a rotation in degrees lies nearer to 90 or 270 than to 0 or 180, meaning
        /// width and height should trade places.
        /// </summary>
        public bool ShouldSwapWidthHeight(float fRotation)
        {
            bool bShouldSwap = false;
            // The C# remainder keeps the sign, so negative angles are shifted into 0 to 360: -90
            // becomes 270 and 450 becomes 90, and both give true. Exactly 45, 135, 225 and 315
            // give false because the bounds are strict.
            fRotation %= (float)360.0;
            if ((float)0.0 > fRotation)
            {
                fRotation = (float)360.0 + fRotation;
            }
            if (((float)45.0 < fRotation && (float)135.0 > fRotation) || ((float)225.0 < fRotation && (float)315.0 > fRotation))
            {
                bShouldSwap = true;
            }
            return bShouldSwap;
        }

        /// <summary>
        /// Searches whole steps of font size in pixel units, starting from the font's own size but
        /// at least 2. The target is the largest size whose widest line is narrower than the
        /// rectangle and whose line height is below the rectangle height divided by the line count.
        /// A start that fits grows until it stops fitting and then steps back one; a start that
        /// does not fit shrinks.
        /// </summary>
        public float GenerateFontSizeForRect(Graphics g, Rectangle rect, Font font, string text)
        {
            int minFontSize = 2;
            float dRecommendedFontSize = font.Size;

            try
            {
                if (dRecommendedFontSize < minFontSize)
                {
                    dRecommendedFontSize = minFontSize;
                }

                Font testFont = new Font(font.FontFamily, dRecommendedFontSize, font.Style, GraphicsUnit.Pixel,
                    font.GdiCharSet, font.GdiVerticalFont);

                SizeF textSize = FindLargestTextLine(g, text, testFont);

                int nLineCount;

                nLineCount = GetLineCount(text);

                // The height budget uses integer division: a rectangle 61 high holding 3 lines
                // allows each line under 20 pixels. Exact equality in either dimension counts as
                // not fitting for growth.
                if (textSize.Width < rect.Width && textSize.Height < rect.Height / nLineCount)
                {
                    while (textSize.Width < rect.Width && textSize.Height < rect.Height / nLineCount)
                    {
                        dRecommendedFontSize++;

                        testFont.Dispose();
                        testFont = new Font(font.FontFamily, dRecommendedFontSize, font.Style, GraphicsUnit.Pixel,
                            font.GdiCharSet, font.GdiVerticalFont);

                        textSize = FindLargestTextLine(g, text, testFont);
                    }

                    // Decrement by 1 back to limit.
                    dRecommendedFontSize--;
                }
                else
                {
                    // Shrinking continues while either dimension is too large and the size is
                    // above 2. A measurement exactly equal to a limit stops it, and so does
                    // reaching 2, even if the text still overflows.
                    bool bLooksLikeItCanShrink = false;
                    if (textSize.Width > rect.Width && dRecommendedFontSize > minFontSize
                        && textSize.Height > rect.Height / nLineCount)
                    {
                        bLooksLikeItCanShrink = true;
                    }
                    else if (textSize.Width < rect.Width && dRecommendedFontSize > minFontSize
                        && textSize.Height > rect.Height / nLineCount)
                    {
                        bLooksLikeItCanShrink = true;
                    }
                    else if (textSize.Width > rect.Width && dRecommendedFontSize > minFontSize
                        && textSize.Height < rect.Height / nLineCount)
                    {
                        bLooksLikeItCanShrink = true;
                    }
                    else
                    {
                        bLooksLikeItCanShrink = false;
                    }

                    while (bLooksLikeItCanShrink)
                    {
                        dRecommendedFontSize--;

                        testFont.Dispose();
                        testFont = new Font(font.FontFamily, dRecommendedFontSize, font.Style, GraphicsUnit.Pixel,
                            font.GdiCharSet, font.GdiVerticalFont);

                        textSize = FindLargestTextLine(g, text, testFont);

                        if (textSize.Width > rect.Width && dRecommendedFontSize > minFontSize
                            && textSize.Height > rect.Height / nLineCount)
                        {
                            bLooksLikeItCanShrink = true;
                        }
                        else if (textSize.Width < rect.Width && dRecommendedFontSize > minFontSize
                            && textSize.Height > rect.Height / nLineCount)
                        {
                            bLooksLikeItCanShrink = true;
                        }
                        else if (textSize.Width > rect.Width && dRecommendedFontSize > minFontSize
                            && textSize.Height < rect.Height / nLineCount)
                        {
                            bLooksLikeItCanShrink = true;
                        }
                        else
                        {
                            bLooksLikeItCanShrink = false;
                        }
                    }
                }

                testFont.Dispose();

                // Needed for fractional sizes: a start of 2.5 that overflows shrinks to 1.5 and is
                // raised back to 2 here. On any exception, the size reached so far is returned.
                if (dRecommendedFontSize < minFontSize)
                {
                    dRecommendedFontSize = minFontSize;
                }
            }
            catch (Exception)
            {
                return dRecommendedFontSize;
            }

            return dRecommendedFontSize;
        }

        // This function will not handle replacement of \r's and \t's in "text"
        private SizeF FindLargestTextLine(Graphics g, string text, Font testFont)
        {
            // Returns the width and height of the widest line, found by splitting the text at
            // Environment.NewLine and measuring each piece with the given font; (0, 0) comes back
            // if splitting throws before anything was measured.
            SizeF sizeF = new SizeF(0, 0);
            SizeF tempSizeF = new SizeF(0, 0);
            try
            {
                int nCount = 0;
                int nLastPosition = 0;
                // One slot per line, each holding the end index of a line; the last slot is forced
                // to text.Length so the final line always ends at the end of the string.
                int[] nLineIndices = new int[GetLineCount(text)];

                // Find all our line indices...
                nCount = 0;
                nLastPosition = 0;

                while (nLastPosition >= 0)
                {
                    if (text.Length >= nLastPosition + 1)
                    {
                        // Searching from one past the previous hit keeps the scan moving, and a
                        // newline at index 0 is never recorded because hits must be above 0.
                        // Example with NewLine as \r\n: "ab\r\ncd" records 2, the next search
                        // fails, and the last slot becomes 6.
                        nLastPosition =
                            text.IndexOf(System.Environment.NewLine, nLastPosition + 1);
                        if (nLastPosition > 0)
                        {
                            nLineIndices[nCount] = nLastPosition;
                            nCount++;
                        }
                    }
                    else
                    {
                        break;
                    }
                }

                nLineIndices[nLineIndices.Length - 1] = text.Length;


                // Now find the max width...
                int nCurrentLinePosition = 0;
                foreach (int nLineIndex in nLineIndices)
                {
                    string insubstr = text.Substring(nCurrentLinePosition,
                        nLineIndex - nCurrentLinePosition);
                    tempSizeF = g.MeasureString(insubstr, testFont);

                    if (tempSizeF.Width > sizeF.Width)
                    {
                        sizeF.Width = tempSizeF.Width;
                        sizeF.Height = tempSizeF.Height;
                    }

                    // Skipping the newline's length starts the next line after the separator, so
                    // the example measures "ab" and then "cd".
                    nCurrentLinePosition = nLineIndex + System.Environment.NewLine.Length;
                }
            }
            catch (Exception)
            {
                return sizeF;
            }
            return sizeF;
        }

        /// <summary>
        /// Counts lines as one plus the number of Environment.NewLine occurrences found after index
        /// 0. A newline at the very start is skipped and not counted, so "\r\nab" gives 1 while
        /// "a\r\nb" gives 2; a null text throws inside the try and yields 1.
        /// </summary>
        private int GetLineCount(string text)
        {
            // All strings have 1 line...
            int lineCount = 1;

            try
            {
                int nLastPosition = 0;

                while (nLastPosition >= 0)
                {
                    if (nLastPosition == 0)
                    {
                        nLastPosition = text.IndexOf(System.Environment.NewLine, 0);
                        if (nLastPosition == 0)
                        {
                            nLastPosition = text.IndexOf(System.Environment.NewLine, System.Environment.NewLine.Length);
                        }
                        if (nLastPosition > 0)
                        {
                            lineCount++;
                        }
                    }
                    else if (text.Length >= nLastPosition + System.Environment.NewLine.Length)
                    {
                        nLastPosition =
                            text.IndexOf(System.Environment.NewLine, nLastPosition + System.Environment.NewLine.Length);
                        if (nLastPosition > 0)
                        {
                            lineCount++;
                        }
                    }
                }
            }
            catch (Exception)
            {
                return lineCount;
            }

            return lineCount;
        }

        /// <summary>
        /// Writes base data, then isVisible, background, border and imageMapUrl in that order;
        /// SerializeFromElement reads the same sequence from a forward-only reader, so the two must
        /// change together. Anchor is not part of this format, and exceptions are swallowed, which
        /// can leave the output cut short.
        /// </summary>
        protected override void SerializeToElement(XmlTextWriter writer,
            TemplateFlags flags)
        {
            try
            {
                base.SerializeToElement(writer, flags);

                writer.WriteElementString("isVisible", IsVisible.ToString());

                Background.SerializeToTemplate(writer, flags, "background");

                Border.SerializeToTemplate(writer, flags, "border");

                writer.WriteElementString("imageMapUrl", ImageMapUrl);
            }
            catch (Exception)
            {}
        }

        /// <summary>
        /// Reads the elements in the order SerializeToElement wrote them; a failure at any element
        /// silently stops the rest, leaving earlier values applied and later ones unchanged.
        /// </summary>
        protected override void SerializeFromElement(XmlTextReader reader,
            TemplateFlags flags)
        {
            try
            {
                base.SerializeFromElement(reader, flags);

                IsVisible = Convert.ToBoolean(reader.ReadElementString("isVisible"));

                Background.SerializeFromTemplate(reader, flags, "background");

                Border.SerializeFromTemplate(reader, flags, "border");

                ImageMapUrl = reader.ReadElementString("imageMapUrl");
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// Both plain XmlNode overrides are empty; the WithIgnore variants below carry the
        /// node-based XML format.
        /// </summary>
        protected override void ReadFromXmlNode(XmlNode node, TemplateFlags flags)
        {
        }

        protected override void WriteToXmlNode(System.Xml.XmlDocument doc,
            TemplateFlags flags, XmlElement element)
        {
        }

        /// <summary>
        /// Writes each simple property only when XmlHelper.IgnoreDefaultValue does not ask to skip
        /// it for these flags. Background and border nodes follow the simple elements and are
        /// appended only when they return a node.
        /// </summary>
        protected override void WriteToXmlNodeWithIgnore(System.Xml.XmlDocument doc, TemplateFlags flags,
		XmlElement element, bool ignoreSize, bool ignoreLocation)
        {
            try
            {
                base.WriteToXmlNodeWithIgnore(doc, flags, element, ignoreSize, ignoreLocation);

                if (!(XmlHelper.IgnoreDefaultValue(flags, this, "IsVisible")))
                    XmlHelper.WriteElementString(doc, element, "isVisible", IsVisible.ToString());

                if (!(XmlHelper.IgnoreDefaultValue(flags, this, "ImageMapUrl")))
                    XmlHelper.WriteElementString(doc, element, "imageMapUrl", ImageMapUrl);

                if (!(XmlHelper.IgnoreDefaultValue(flags, this, "Anchor")))
                    XmlHelper.WriteElementString(doc, element, "anchor", Anchor.ToString());

                XmlNode xmlNode = Background.WriteProperties(doc, flags, "background");

                if (xmlNode != null)
                    element.AppendChild(xmlNode);

                xmlNode = Border.WriteProperties(doc, flags, "border");

                if (xmlNode != null)
                    element.AppendChild(xmlNode);
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// Every element is optional, so a missing one leaves the current value. The anchor name is
        /// parsed ignoring case; an unknown name throws, and the catch then skips background and
        /// border as well.
        /// </summary>
        protected override void ReadFromXmlNodeWithIgnore(XmlNode node, TemplateFlags flags,
            bool ignoreSize, bool ignoreLocation)
        {
            try
            {
                base.ReadFromXmlNodeWithIgnore(node, flags, ignoreSize, ignoreLocation);

                if (XmlHelper.DoesElementExist(node, "isVisible"))
                    IsVisible = (bool)XmlHelper.ReadElementBoolean(node, "isVisible");

                if (XmlHelper.DoesElementExist(node, "imageMapUrl"))
                    ImageMapUrl = (string)XmlHelper.ReadElementString(node, "imageMapUrl");

                if (XmlHelper.DoesElementExist(node, "anchor"))
                    Anchor = (GSAnchorStyles)Enum.Parse(typeof(GSAnchorStyles),
                        XmlHelper.ReadElementString(node, "anchor"), true);

                if (XmlHelper.DoesElementExist(node, "background"))
                    Background.ReadProperties(XmlHelper.GetChildNode(node, "background"), flags);

                if (XmlHelper.DoesElementExist(node, "border"))
                    Border.ReadProperties(XmlHelper.GetChildNode(node, "border"), flags);
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// Builds a tag-like text from the base text, visibility, background, border and
        /// ImageMapUrl; Anchor is left out.
        /// </summary>
        public override String ToString()
        {
            string s = "<VisualChartObject> <";

            s += base.ToString();
            s += "IsVisible=\"" + IsVisible.ToString() + "\" ";

            s += Background.ToString();
            s += Border.ToString();

            s += "ImageMapUrl=\"" + ImageMapUrl + "\" ";

            s += "/> </VisualChartObject>";
            return s;
        }
    }
}

/*
 * Holds the styling for chart text (font, color, transparency, rotation, rendering hint, trimming,
 * shadow, and horizontal and vertical alignment kept in one shared StringFormat) and draws strings
 * with those settings on a GDI+ Graphics. Every draw runs the same sequence: PrepareGraphics sets
 * the rendering hint, saves the current transform into a field and translates to the anchor;
 * PerformRotate turns the coordinate space; an optional shadow is drawn; the text is drawn at the
 * new origin; and RestoreGraphics puts the saved transform back. AutoSetAlignment picks alignment
 * values from a LabelPosition and the rotation, so a rotated label still sits on the intended side
 * of its anchor. The settings round-trip through XML in two forms: a streaming writer and reader
 * that need a fixed element order, and a node-based form in which every element is optional.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Design;
using System.Drawing.Text;
using System.Drawing.Drawing2D;
using System.Windows.Forms;
using System.Xml;

namespace SolvoTro.IxsaVex.Charting
{
    /// <summary>
    /// Each public setter compares against the stored value and calls FireChangedEvent only on a
    /// real change. Values outside a property's accepted range are dropped silently, which keeps
    /// the old value and fires nothing.
    /// </summary>
    [Description("Expand to see Text Options"), CLSCompliant(true), Browsable(true)]
    [TypeConverter(typeof(TextPainterConverter))]
    public class TextPainter : PropertyObject
    {
        /// <summary>
        /// This class only stores the flag and exposes it through AutoAdjustAlignment.
        /// AutoSetAlignment does not check it before changing the alignment.
        /// </summary>
        internal bool propAutoAdjustAlignment = true;

        /// <summary>
        /// PrepareGraphics applies this to the Graphics before each draw. Only the transform is put
        /// back afterwards, so the Graphics keeps this hint after the draw returns.
        /// </summary>
        private TextRenderingHint textRenderingMode = TextRenderingHint.AntiAlias;
        private Color textColor = Color.Black;
        /// <summary>
        /// Matches the Arial 10 that ShouldSerializeFont compares against, so a painter that keeps
        /// its initial font is not serialized by the designer.
        /// </summary>
        private Font font = new Font("Arial", 10);
        /// <summary>
        /// Reference to the Font made by the field initializer, captured in the constructor. The
        /// finalizer disposes the current font only while it is still this same object.
        /// </summary>
        private readonly Font ownFont;
        /// <summary>
        /// One StringFormat is shared by every draw and by the alignment and trimming properties,
        /// which read and write its Alignment, LineAlignment and Trimming directly. Each draw
        /// overwrites its FormatFlags with NoClip.
        /// </summary>
        internal StringFormat format = new StringFormat();

        /// <summary>
        /// Degrees. The RotateAngle setter limits it to -359..359, while
        /// AutoSetAlignment(LabelPosition, float) writes it directly. GetPositiveRotateAngle wraps
        /// whatever is stored before it is used.
        /// </summary>
        private float rotateAngle = 0;
        /// <summary>
        /// Percent from 0 (opaque) to 100, turned into the alpha channel as (100 - t) * 255 / 100
        /// in integer math: 0 gives 255, 50 gives 127 and 100 gives 0.
        /// </summary>
        private int textTransparency = 0;
        private bool verticalText = false;
        /// <summary>
        /// When true, each draw first paints a black, mostly transparent copy of the text, offset
        /// down and right.
        /// </summary>
        private bool drawShadow = false;

        /// <summary>
        /// Read only by AutoSetAlignment, which uses it to pick HorizontalAlignment and
        /// VerticalAlignment.
        /// </summary>
        public enum LabelPosition
        {
            Left,
            Right,
            Top,
            Bottom,
            Center,
            TopLeft,
            TopRight,
            BottomLeft,
            BottomRight
        }

        [NotifyParentProperty(true), Description("Defines the font and size of the text."), Browsable(true)]
        public Font Font
        {
            get { return font; }
            set
            {
                // Font defines no == operator, so this is a reference test. Assigning a different
                // Font object with identical settings still replaces the field and fires.
                if (font != value)
                {
                    font = value;
                    FireChangedEvent();
                }
            }
        }
        /// <summary>
        /// Designer serialization hook by naming convention. Returns true when the current font
        /// differs from a freshly built Arial 10, which matches the field's initial font.
        /// </summary>
        private bool ShouldSerializeFont()
        {
            Font font2 = new Font("arial", 10);//default font value
            return !this.font.Equals(font2);
        }

        [Browsable(true), Description("Defines the horizontal alignment of the text within the textbox.")]
        [NotifyParentProperty(true)]
        public virtual StringAlignment HorizontalAlignment
        {
            // Reads straight from the shared format, so the value seen here is whatever the last
            // setter, template read or AutoSetAlignment call left in it.
            get { return format.Alignment; }
            set
            {
                if (format.Alignment != value)
                {
                    format.Alignment = value;
                    FireChangedEvent();
                }
            }
        }
        /// <summary>
        /// Compares against the Alignment of a newly built StringFormat, so only an alignment
        /// changed from that default is serialized.
        /// </summary>
        private bool ShouldSerializeHorizontalAlignment()
        {
            StringFormat oldFormat = new StringFormat();
            return !(format.Alignment == oldFormat.Alignment);
        }

        [NotifyParentProperty(true), Description("Defines the verical alignment of the text within the textbox."), Browsable(true)]
        public virtual StringAlignment VerticalAlignment
        {
            get { return format.LineAlignment; }
            set
            {
                if (format.LineAlignment != value)
                {
                    format.LineAlignment = value;
                    FireChangedEvent();
                }
            }
        }
        /// <summary>
        /// Same check as for HorizontalAlignment, made against a new StringFormat's LineAlignment.
        /// </summary>
        private bool ShouldSerializeVerticalAlignment()
        {
            StringFormat oldFormat = new StringFormat();
            return !(format.LineAlignment == oldFormat.LineAlignment);
        }

        [DefaultValue(true), NotifyParentProperty(true), Description("Changes the TextPainter's VerticalAlignment and HorizontalAlignment automatically."), Browsable(true)]
        public virtual bool AutoAdjustAlignment
        {
            get { return propAutoAdjustAlignment; }
            set
            {
                if (propAutoAdjustAlignment != value)
                {
                    propAutoAdjustAlignment = value;
                    FireChangedEvent();
                }
            }
        }

        /// <summary>
        /// DefaultValue(0) matches the field's initial value, so the designer treats an unchanged
        /// transparency as not needing serialization.
        /// </summary>
        [DefaultValue(0), NotifyParentProperty(true), Description("Specifies the transparency of the text (0-100%) where 0 is opaque and 100 is completely transparent."), Browsable(true)]
        public int TextTransparency
        {
            get { return textTransparency; }
            set
            {
                if (textTransparency != value)
                {
                    // Out-of-range input is ignored rather than clamped. Setting 150 keeps the
                    // previous value and fires nothing.
                    if (value >= 0 && value <= 100)
                    {
                        textTransparency = value;
                        FireChangedEvent();
                    }
                }
            }
        }

        [DefaultValue(0f), NotifyParentProperty(true), Description("Defines the angle in degrees (-359 to 359) that the text will be rotated. Note: The text will be automatically vertically and horizontally centered."), Browsable(true)]
        public virtual float RotateAngle
        {
            get { return rotateAngle; }
            set
            {
                if (rotateAngle != value)
                {
                    // Values outside -359..359 are dropped, not clamped. 360 or -400 leaves the
                    // previous angle and fires nothing.
                    if (value >= -359 && value <= 359)
                    {
                        rotateAngle = value; FireChangedEvent();
                    }
                }
            }
        }

        [NotifyParentProperty(true), Description("Defines the text color."), Browsable(true)]
        public Color Color
        {
            get { return textColor; }
            set
            {
                if (textColor != value)
                {
                    textColor = value;
                    FireChangedEvent();
                }
            }
        }
        /// <summary>
        /// Designer serialization hook paired with ResetColor. Color equality also compares whether
        /// the value is a named known color, so an opaque black built with Color.FromArgb, as
        /// SerializeFromElement builds it, counts as different from Color.Black here and is still
        /// serialized.
        /// </summary>
        public bool ShouldSerializeColor()
        {
            if (Color.Black == textColor)
            {
                return false;
            }
            return true;
        }
        /// <summary>
        /// Goes through the Color setter, so FireChangedEvent runs only if the color was not
        /// already equal to Color.Black.
        /// </summary>
        public void ResetColor()
        {
            Color = Color.Black;
        }

        [DefaultValue(TextRenderingHint.AntiAlias), NotifyParentProperty(true), Description("Defines the text rendering mode."), Browsable(true)]
        public TextRenderingHint TextRenderingMode
        {
            get { return textRenderingMode; }
            set
            {
                if (textRenderingMode != value)
                {
                    textRenderingMode = value;
                    FireChangedEvent();
                }
            }
        }

        /// <summary>
        /// Stored in the shared format rather than in a field of its own. The template readers
        /// assign format.Trimming directly, so they change it without going through this setter.
        /// </summary>
        [DefaultValue(StringTrimming.Character), NotifyParentProperty(true), Description("Defines the text trimming mode used when the text overflows the textbox."), Browsable(true)]
        public StringTrimming TextTrimmingMode
        {
            get { return format.Trimming; }
            set
            {
                if (format.Trimming != value)
                {
                    format.Trimming = value;
                    FireChangedEvent();
                }
            }
        }

        [DefaultValue(false), NotifyParentProperty(true), Description("Determines whether to draw a shadow behind this text."), Browsable(true)]
        public bool DrawShadow
        {
            get { return drawShadow; }
            set
            {
                if (drawShadow != value)
                {
                    drawShadow = value;
                    FireChangedEvent();
                }
            }
        }

        /// <summary>
        /// Captures the initial font for the finalizer's ownership test. Any later assignment
        /// through Font makes the two references differ.
        /// </summary>
        public TextPainter() { ownFont = font; }

        /// <summary>
        /// The finalizer disposes the Font only while it is still the one this painter created.
        /// A Font assigned from outside or read from a template is left to its owner.
        /// </summary>
        ~TextPainter()
        {
            // Reference equality decides this, so an equal but separate Font assigned later is
            // never disposed here.
            if (this.font == ownFont)
            {
                this.Font.Dispose();
            }
        }

        /// <summary>
        /// Runs after PrepareGraphics has translated to the anchor, and RotateTransform prepends by
        /// default. The text therefore turns about the anchor point rather than about the Graphics
        /// origin. An angle of exactly zero skips the call.
        /// </summary>
        private void PerformRotate(Graphics g)
        {
            if (rotateAngle != 0)
            {
                // Passes the wrapped positive form. A turn of 270 is the same turn as -90.
                g.RotateTransform(GetPositiveRotateAngle());
            }
        }

        /// <summary>
        /// Turns a negative angle into the equivalent positive turn. Example: -90 % 360 stays -90,
        /// and 360 + -90 gives 270. Because the setter keeps the range at -359..359, the modulo is
        /// the only wrap ever needed.
        /// </summary>
        private float GetPositiveRotateAngle()
        {
            float ang = rotateAngle % 360F;
            if (0F > ang)
            {
                ang = 360F + ang;
            }
            return ang;
        }

        /// <summary>
        /// Forwards to the Graphics overload with the event's Graphics.
        /// </summary>
        public void DrawString(PaintEventArgs e, string text, PointF point)
        {
            DrawString(e.Graphics, text, point);
        }

        /// <summary>
        /// The order matters: the transform must be saved before translating and rotating, and the
        /// shadow must be drawn before the main text so the text covers it. Because the origin has
        /// moved to point, the text is drawn at (0, 0). With a point layout, the alignments place
        /// the text relative to that point: horizontal Near starts it there, Far ends it there and
        /// Center centers it on it, and vertical alignment works the same way.
        /// </summary>
        internal void DrawString(Graphics g, string text, PointF point)
        {
            PrepareGraphics(g, point);

            // Replaces every other flag on the shared format, for this draw and for later ones.
            format.FormatFlags = StringFormatFlags.NoClip;
            PerformRotate(g);

            // Only the alpha comes from TextTransparency. Red, green and blue come from textColor,
            // and any alpha already in textColor is dropped. Example: transparency 20 gives 80 *
            // 255 / 100 = 204.
            Color ActualColor = Color.FromArgb((100 - this.textTransparency) * 255 / 100, this.textColor.R, this.textColor.G, this.textColor.B);
            if (drawShadow)
            {
                // Passes textColor, but DrawShadowText replaces it with black and uses its own
                // fixed transparency instead of TextTransparency.
                DrawShadowText(g, text, font, textColor, format);
            }
            using (Brush textBrush = new SolidBrush(ActualColor))
            {
                // The origin is (0, 0) because PrepareGraphics already translated to point. The
                // brush is disposed right after this single draw call.
                g.DrawString(text, font, textBrush, 0, 0, format);
            }

            // Must run after the last draw call, so that both shadow and text are drawn in the
            // translated and rotated space.
            RestoreGraphics(g);
        }

        /// <summary>
        /// Swaps textColor for the duration of the call and restores it afterwards. It writes the
        /// field directly, so neither change calls FireChangedEvent.
        /// </summary>
        public void DrawString(PaintEventArgs e, string text, Rectangle rect,
            Color color)
        {
            Color saveColor = textColor;
            textColor = color;
            DrawString(e, text, rect);
            textColor = saveColor;
        }

        /// <summary>
        /// Translates by (0, 0), so rect stays in the caller's coordinates. Any rotation turns
        /// about the Graphics' current origin, not about the rectangle.
        /// </summary>
        public void DrawString(PaintEventArgs e, string text, Rectangle rect)
        {
            Graphics g = e.Graphics;
            // The translation itself changes nothing, but the call still sets the rendering hint
            // and saves the transform that RestoreGraphics needs.
            PrepareGraphics(g, new Point(0, 0));
            format.FormatFlags = StringFormatFlags.NoClip;
            PerformRotate(g);

            // Same alpha mapping as the point overload: transparency 50 gives 50 * 255 / 100 =
            // 127.
            Color ActualColor = Color.FromArgb((100 - this.textTransparency) * 255 / 100, this.textColor.R, this.textColor.G, this.textColor.B);
            if (drawShadow)
            {
                // Rectangle converts implicitly to RectangleF for this shadow overload.
                DrawShadowText(g, text, font, textColor, rect, format);
            }
            using (Brush textBrush = new SolidBrush(ActualColor))
            {
                // With a rectangle layout, Alignment and LineAlignment place the text inside rect
                // instead of around a point.
                g.DrawString(text, font, textBrush, rect, format);
            }

            RestoreGraphics(g);
        }

        /// <summary>
        /// Saved by PrepareGraphics and read back by RestoreGraphics. Each painter has one slot, so
        /// each Prepare must be followed by its Restore before the same painter draws again, and
        /// two draws on one painter must not overlap. Graphics.Transform returns a copy, so later
        /// transform calls on the Graphics do not alter the saved value.
        /// </summary>
        Matrix oldTransform;

        /// <summary>
        /// Sets the hint, saves the transform, then translates. RestoreGraphics later undoes the
        /// translation together with any rotation added after it.
        /// </summary>
        private void PrepareGraphics(Graphics g, PointF point)
        {
            g.TextRenderingHint = this.textRenderingMode;
            oldTransform = g.Transform;
            g.TranslateTransform(point.X, point.Y);
        }

        private void RestoreGraphics(Graphics g)
        {
            // Assigning the saved copy back undoes the translation and the rotation in one step.
            g.Transform = oldTransform;
        }

        /// <summary>
        /// The shadow offset grows with font size in whole steps. The cast happens before the
        /// division, so 10pt gives 1 + 10 / 12 = 1, 12pt gives 2 and 24pt gives 3 units in each
        /// direction. The color parameter is replaced with black, drawn at 80 percent transparency
        /// (alpha 20 * 255 / 100 = 51). The offset is applied inside the already translated and
        /// rotated space, so the shadow turns with the text.
        /// </summary>
        private void DrawShadowText(Graphics g, string propText,
            Font font,
            Color textColor,
            StringFormat format)
        {
            int offsetX = 1 + (int)font.SizeInPoints / 12;
            int offsetY = 1 + (int)font.SizeInPoints / 12;
            int shadowTransp = 80;
            textColor = Color.Black;
            Color c = Color.FromArgb((100 - shadowTransp) * 255 / 100, textColor.R, textColor.G, textColor.B);
            using (Brush textBrush = new SolidBrush(c))
            {
                // Offset from the origin, which PrepareGraphics has already moved to the anchor
                // point.
                PointF r = new PointF(offsetX, offsetY);
                g.DrawString(propText, font, textBrush, r, format);
            }
        }

        /// <summary>
        /// Uses the same offset and the same black, 80 percent transparent color as the point
        /// version. It applies them by shifting rect down and right while keeping its width and
        /// height.
        /// </summary>
        private void DrawShadowText(Graphics g, string propText,
            Font font,
            Color textColor,
            RectangleF rect,
            StringFormat format)
        {
            int offsetX = 1 + (int)font.SizeInPoints / 12;
            int offsetY = 1 + (int)font.SizeInPoints / 12;
            int shadowTransp = 80;
            textColor = Color.Black;
            Color c = Color.FromArgb((100 - shadowTransp) * 255 / 100, textColor.R, textColor.G, textColor.B);
            using (Brush textBrush = new SolidBrush(c))
            {
                // Only the location moves. With a 10pt font, a rectangle at (5, 5) shifts to (6,
                // 6).
                rect = new RectangleF(rect.Location.X + offsetX, rect.Location.Y + offsetY, rect.Size.Width, rect.Size.Height);
                g.DrawString(propText, font, textBrush, rect, format);
            }
        }

        /// <summary>
        /// Returns an empty string instead of describing any of the settings.
        /// </summary>
        public override string ToString()
        {
            return "";
        }

        /// <summary>
        /// Writes the field directly, so the setter's range check and its FireChangedEvent call for
        /// the angle do not run. A rotation of 450 is still handled, because GetPositiveRotateAngle
        /// turns it into 90 before the alignment is chosen.
        /// </summary>
        public void AutoSetAlignment(LabelPosition pos, float rotation)
        {
            rotateAngle = rotation;
            AutoSetAlignment(pos);
        }

        /// <summary>
        /// Chooses alignment from where the label sits relative to its anchor and from RotateAngle.
        /// The exact angles 0, 90, 180 and 270 are tested first, then the open quadrants between
        /// them. A negative angle is first turned into the equivalent positive turn.
        /// </summary>
        public void AutoSetAlignment(LabelPosition pos)
        {
            // This local hides the RotateAngle property for the rest of the method and holds the
            // wrapped angle. For example, -45 becomes 315 and selects the last quadrant branch.
            float RotateAngle = GetPositiveRotateAngle();
            // Each alignment assignment below fires only when the value actually changes. For
            // every position except Center, the exact right-angle branches follow one rule from
            // the 0-degree pair (H, V), where reversing swaps Near and Far and leaves Center
            // alone. At 90, horizontal takes V and vertical takes H reversed. At 180, both are
            // reversed. At 270, horizontal takes V reversed and vertical takes H. The quadrant
            // branches are set case by case.
            switch (pos)
            {
                case LabelPosition.Bottom:
                    {
                        // Unrotated, the text is centered horizontally and Near vertically, so
                        // with a point layout it hangs below the anchor.
                        if (0 == RotateAngle)
                        {
                            HorizontalAlignment = StringAlignment.Center;
                            VerticalAlignment = StringAlignment.Near;
                        }
                        else if (90 == RotateAngle)
                        {
                            // At 90 degrees the text runs downward on screen, because positive
                            // RotateTransform angles turn clockwise in y-down coordinates.
                            // Horizontal Near therefore makes it start at the anchor and extend
                            // below it.
                            HorizontalAlignment = StringAlignment.Near;
                            VerticalAlignment = StringAlignment.Center;
                        }
                        else if (180 == RotateAngle)
                        {
                            HorizontalAlignment = StringAlignment.Center;
                            VerticalAlignment = StringAlignment.Far;
                        }
                        else if (270 == RotateAngle)
                        {
                            HorizontalAlignment = StringAlignment.Far;
                            VerticalAlignment = StringAlignment.Center;
                        }
                        else if (RotateAngle > 0 && RotateAngle < 90)
                        {
                            // For example, 45 lands here. Near on both axes puts the anchor at the
                            // text's leading top corner, so the slanted text extends below it.
                            HorizontalAlignment = StringAlignment.Near;
                            VerticalAlignment = StringAlignment.Near;
                        }
                        else if (RotateAngle > 90 && RotateAngle < 180)
                        {
                            HorizontalAlignment = StringAlignment.Near;
                            VerticalAlignment = StringAlignment.Far;
                        }
                        else if (RotateAngle > 180 && RotateAngle < 270)
                        {
                            HorizontalAlignment = StringAlignment.Far;
                            VerticalAlignment = StringAlignment.Far;
                        }
                        else if (RotateAngle > 270 && RotateAngle < 360)
                        {
                            HorizontalAlignment = StringAlignment.Far;
                            VerticalAlignment = StringAlignment.Near;
                        }
                        break;
                    }
                case LabelPosition.Top:
                    {
                        if (0 == RotateAngle)
                        {
                            // Unrotated, the text is centered and Far vertically, so its bottom
                            // edge sits on the anchor and the text lies above it.
                            HorizontalAlignment = StringAlignment.Center;
                            VerticalAlignment = StringAlignment.Far;
                        }
                        else if (90 == RotateAngle)
                        {
                            HorizontalAlignment = StringAlignment.Far;
                            VerticalAlignment = StringAlignment.Center;
                        }
                        else if (180 == RotateAngle)
                        {
                            HorizontalAlignment = StringAlignment.Center;
                            VerticalAlignment = StringAlignment.Near;
                        }
                        else if (270 == RotateAngle)
                        {
                            HorizontalAlignment = StringAlignment.Near;
                            VerticalAlignment = StringAlignment.Center;
                        }
                        else if (RotateAngle > 0 && RotateAngle < 90)
                        {
                            HorizontalAlignment = StringAlignment.Far;
                            VerticalAlignment = StringAlignment.Far;
                        }
                        else if (RotateAngle > 90 && RotateAngle < 180)
                        {
                            HorizontalAlignment = StringAlignment.Far;
                            VerticalAlignment = StringAlignment.Near;
                        }
                        else if (RotateAngle > 180 && RotateAngle < 270)
                        {
                            HorizontalAlignment = StringAlignment.Near;
                            VerticalAlignment = StringAlignment.Near;
                        }
                        else if (RotateAngle > 270 && RotateAngle < 360)
                        {
                            HorizontalAlignment = StringAlignment.Near;
                            VerticalAlignment = StringAlignment.Far;
                        }
                        break;
                    }
                case LabelPosition.Left:
                    {
                        if (0 == RotateAngle)
                        {
                            // Far horizontally ends the text at the anchor, so it sits to the
                            // left, centered vertically on the anchor.
                            HorizontalAlignment = StringAlignment.Far;
                            VerticalAlignment = StringAlignment.Center;
                        }
                        else if (90 == RotateAngle)
                        {
                            HorizontalAlignment = StringAlignment.Center;
                            VerticalAlignment = StringAlignment.Near;
                        }
                        else if (180 == RotateAngle)
                        {
                            HorizontalAlignment = StringAlignment.Near;
                            VerticalAlignment = StringAlignment.Center;
                        }
                        else if (270 == RotateAngle)
                        {
                            HorizontalAlignment = StringAlignment.Center;
                            VerticalAlignment = StringAlignment.Far;
                        }
                        else if (RotateAngle > 0 && RotateAngle < 90)
                        {
                            HorizontalAlignment = StringAlignment.Far;
                            VerticalAlignment = StringAlignment.Near;
                        }
                        else if (RotateAngle > 90 && RotateAngle < 180)
                        {
                            HorizontalAlignment = StringAlignment.Near;
                            VerticalAlignment = StringAlignment.Near;
                        }
                        else if (RotateAngle > 180 && RotateAngle < 270)
                        {
                            HorizontalAlignment = StringAlignment.Near;
                            VerticalAlignment = StringAlignment.Far;
                        }
                        else if (RotateAngle > 270 && RotateAngle < 360)
                        {
                            HorizontalAlignment = StringAlignment.Far;
                            VerticalAlignment = StringAlignment.Far;
                        }
                        break;
                    }
                case LabelPosition.TopLeft:
                    {
                        if (0 == RotateAngle)
                        {
                            // Far on both axes puts the anchor at the text's bottom-right corner,
                            // so the text lies above and to the left.
                            HorizontalAlignment = StringAlignment.Far;
                            VerticalAlignment = StringAlignment.Far;
                        }
                        else if (90 == RotateAngle)
                        {
                            HorizontalAlignment = StringAlignment.Far;
                            VerticalAlignment = StringAlignment.Near;
                        }
                        else if (180 == RotateAngle)
                        {
                            HorizontalAlignment = StringAlignment.Near;
                            VerticalAlignment = StringAlignment.Near;
                        }
                        else if (270 == RotateAngle)
                        {
                            HorizontalAlignment = StringAlignment.Near;
                            VerticalAlignment = StringAlignment.Far;
                        }
                        else if (RotateAngle > 0 && RotateAngle < 90)
                        {
                            HorizontalAlignment = StringAlignment.Far;
                            VerticalAlignment = StringAlignment.Center;
                        }
                        else if (RotateAngle > 90 && RotateAngle < 180)
                        {
                            HorizontalAlignment = StringAlignment.Far;
                            VerticalAlignment = StringAlignment.Near;
                        }
                        else if (RotateAngle > 180 && RotateAngle < 270)
                        {
                            HorizontalAlignment = StringAlignment.Near;
                            VerticalAlignment = StringAlignment.Center;
                        }
                        else if (RotateAngle > 270 && RotateAngle < 360)
                        {
                            HorizontalAlignment = StringAlignment.Near;
                            VerticalAlignment = StringAlignment.Far;
                        }
                        break;
                    }
                case LabelPosition.BottomLeft:
                    {
                        if (0 == RotateAngle)
                        {
                            // Far horizontally and Near vertically put the anchor at the text's
                            // top-right corner, so the text lies below and to the left.
                            HorizontalAlignment = StringAlignment.Far;
                            VerticalAlignment = StringAlignment.Near;
                        }
                        else if (90 == RotateAngle)
                        {
                            HorizontalAlignment = StringAlignment.Near;
                            VerticalAlignment = StringAlignment.Near;
                        }
                        else if (180 == RotateAngle)
                        {
                            HorizontalAlignment = StringAlignment.Near;
                            VerticalAlignment = StringAlignment.Far;
                        }
                        else if (270 == RotateAngle)
                        {
                            HorizontalAlignment = StringAlignment.Far;
                            VerticalAlignment = StringAlignment.Far;
                        }
                        else if (RotateAngle > 0 && RotateAngle < 90)
                        {
                            HorizontalAlignment = StringAlignment.Near;
                            VerticalAlignment = StringAlignment.Near;
                        }
                        else if (RotateAngle > 90 && RotateAngle < 180)
                        {
                            HorizontalAlignment = StringAlignment.Near;
                            VerticalAlignment = StringAlignment.Center;
                        }
                        else if (RotateAngle > 180 && RotateAngle < 270)
                        {
                            HorizontalAlignment = StringAlignment.Far;
                            VerticalAlignment = StringAlignment.Far;
                        }
                        else if (RotateAngle > 270 && RotateAngle < 360)
                        {
                            HorizontalAlignment = StringAlignment.Far;
                            VerticalAlignment = StringAlignment.Near;
                        }

                        break;
                    }
                case LabelPosition.Right:
                    {
                        if (0 == RotateAngle)
                        {
                            // Near horizontally starts the text at the anchor, so it sits to the
                            // right, centered vertically on the anchor.
                            HorizontalAlignment = StringAlignment.Near;
                            VerticalAlignment = StringAlignment.Center;
                        }
                        else if (90 == RotateAngle)
                        {
                            HorizontalAlignment = StringAlignment.Center;
                            VerticalAlignment = StringAlignment.Far;
                        }
                        else if (180 == RotateAngle)
                        {
                            HorizontalAlignment = StringAlignment.Far;
                            VerticalAlignment = StringAlignment.Center;
                        }
                        else if (270 == RotateAngle)
                        {
                            HorizontalAlignment = StringAlignment.Center;
                            VerticalAlignment = StringAlignment.Near;
                        }
                        else if (RotateAngle > 0 && RotateAngle < 90)
                        {
                            HorizontalAlignment = StringAlignment.Near;
                            VerticalAlignment = StringAlignment.Far;
                        }
                        else if (RotateAngle > 90 && RotateAngle < 180)
                        {
                            HorizontalAlignment = StringAlignment.Far;
                            VerticalAlignment = StringAlignment.Far;
                        }
                        else if (RotateAngle > 180 && RotateAngle < 270)
                        {
                            HorizontalAlignment = StringAlignment.Far;
                            VerticalAlignment = StringAlignment.Near;
                        }
                        else if (RotateAngle > 270 && RotateAngle < 360)
                        {
                            HorizontalAlignment = StringAlignment.Near;
                            VerticalAlignment = StringAlignment.Near;
                        }

                        break;
                    }
                case LabelPosition.TopRight:
                    {
                        if (0 == RotateAngle)
                        {
                            // Near horizontally and Far vertically put the anchor at the text's
                            // bottom-left corner, so the text lies above and to the right.
                            HorizontalAlignment = StringAlignment.Near;
                            VerticalAlignment = StringAlignment.Far;
                        }
                        else if (90 == RotateAngle)
                        {
                            HorizontalAlignment = StringAlignment.Far;
                            VerticalAlignment = StringAlignment.Far;
                        }
                        else if (180 == RotateAngle)
                        {
                            HorizontalAlignment = StringAlignment.Far;
                            VerticalAlignment = StringAlignment.Near;
                        }
                        else if (270 == RotateAngle)
                        {
                            HorizontalAlignment = StringAlignment.Near;
                            VerticalAlignment = StringAlignment.Near;
                        }
                        else if (RotateAngle > 0 && RotateAngle < 90)
                        {
                            HorizontalAlignment = StringAlignment.Far;
                            VerticalAlignment = StringAlignment.Far;
                        }
                        else if (RotateAngle > 90 && RotateAngle < 180)
                        {
                            HorizontalAlignment = StringAlignment.Far;
                            VerticalAlignment = StringAlignment.Far;
                        }
                        else if (RotateAngle > 180 && RotateAngle < 270)
                        {
                            HorizontalAlignment = StringAlignment.Near;
                            VerticalAlignment = StringAlignment.Near;
                        }
                        else if (RotateAngle > 270 && RotateAngle < 360)
                        {
                            HorizontalAlignment = StringAlignment.Near;
                            VerticalAlignment = StringAlignment.Center;
                        }
                        break;
                    }
                case LabelPosition.BottomRight:
                    {
                        if (0 == RotateAngle)
                        {
                            // Near on both axes puts the anchor at the text's top-left corner, so
                            // the text lies below and to the right.
                            HorizontalAlignment = StringAlignment.Near;
                            VerticalAlignment = StringAlignment.Near;
                        }
                        else if (90 == RotateAngle)
                        {
                            HorizontalAlignment = StringAlignment.Near;
                            VerticalAlignment = StringAlignment.Far;
                        }
                        else if (180 == RotateAngle)
                        {
                            HorizontalAlignment = StringAlignment.Far;
                            VerticalAlignment = StringAlignment.Far;
                        }
                        else if (270 == RotateAngle)
                        {
                            HorizontalAlignment = StringAlignment.Far;
                            VerticalAlignment = StringAlignment.Near;
                        }
                        else if (RotateAngle > 0 && RotateAngle < 90)
                        {
                            HorizontalAlignment = StringAlignment.Near;
                            VerticalAlignment = StringAlignment.Center;
                        }
                        else if (RotateAngle > 90 && RotateAngle < 180)
                        {
                            HorizontalAlignment = StringAlignment.Near;
                            VerticalAlignment = StringAlignment.Far;
                        }
                        else if (RotateAngle > 180 && RotateAngle < 270)
                        {
                            HorizontalAlignment = StringAlignment.Far;
                            VerticalAlignment = StringAlignment.Center;
                        }
                        else if (RotateAngle > 270 && RotateAngle < 360)
                        {
                            HorizontalAlignment = StringAlignment.Far;
                            VerticalAlignment = StringAlignment.Near;
                        }
                        break;
                    }
                case LabelPosition.Center:
                    {
                        // Rotation is not consulted here: both axes are centered on the anchor at
                        // any angle.
                        HorizontalAlignment = StringAlignment.Center;
                        VerticalAlignment = StringAlignment.Center;
                        break;
                    }
            }

        }

        //Produces a Text XML file to be used to format other texts
        protected override void SerializeToElement(XmlTextWriter writer, TemplateFlags flags)
        {
            // Elements are written in the exact order SerializeFromElement reads them, because
            // that reader takes elements one after another by name. Adding or moving one here
            // needs the same change there. An exception stops the writing at that point and is
            // discarded, leaving whatever was already written.
            try
            {
                //font
                SerializeFontToTemplate(writer, flags, this.Font);
                // Enum values are written by name, and the readers parse them back
                // case-insensitively.
                writer.WriteElementString("horizontalAlignment", this.format.Alignment.ToString());
                writer.WriteElementString("verticalAlignment", this.format.LineAlignment.ToString());
                writer.WriteElementString("textTransparency", this.TextTransparency.ToString());
                // Written with the current culture's number formatting. Convert.ToSingle on the
                // reading side also uses the current culture.
                writer.WriteElementString("rotateAngle", this.RotateAngle.ToString());
                // Stored as the signed ARGB integer, without the color's name. Opaque colors come
                // out negative; for example, opaque black is -16777216.
                writer.WriteElementString("color", this.Color.ToArgb().ToString());
                writer.WriteElementString("textRenderingMode", this.TextRenderingMode.ToString());
                writer.WriteElementString("textTrimmingMode", this.format.Trimming.ToString());
                writer.WriteElementString("drawShadow", this.DrawShadow.ToString());
            }
            catch (Exception) { }
        }

        protected override void SerializeFromElement(XmlTextReader reader, TemplateFlags flags)
        {
            // Alignment and trimming go straight into format, bypassing their setters. The other
            // values use the property setters and so get their range checks; for example, a stored
            // transparency of 150 is ignored. The first exception ends the read and is discarded,
            // so earlier values stay applied and later ones stay unchanged.
            try
            {
                // Assigning through Font replaces the constructor's font. From here on, the
                // finalizer disposes neither the old font nor the new one.
                this.Font = SerializeFontFromTemplate(reader, flags);

                this.format.Alignment = (StringAlignment)Enum.Parse(typeof(StringAlignment), reader.ReadElementString("horizontalAlignment"), true);

                this.format.LineAlignment = (StringAlignment)Enum.Parse(typeof(StringAlignment), reader.ReadElementString("verticalAlignment"), true);

                this.TextTransparency = Convert.ToInt32(reader.ReadElementString("textTransparency"));
                this.RotateAngle = Convert.ToSingle(reader.ReadElementString("rotateAngle"));
                // Rebuilds the color from the signed integer that SerializeToElement wrote,
                // including its alpha channel. Drawing still takes alpha from TextTransparency
                // instead.
                this.Color = Color.FromArgb(Convert.ToInt32(reader.ReadElementString("color")));
                this.TextRenderingMode = (TextRenderingHint)Enum.Parse(typeof(TextRenderingHint), reader.ReadElementString("textRenderingMode"), true);
                this.format.Trimming = (StringTrimming)Enum.Parse(typeof(StringTrimming), reader.ReadElementString("textTrimmingMode"), true);
                // Convert.ToBoolean parses the True or False text that bool.ToString wrote.
                this.DrawShadow = Convert.ToBoolean(reader.ReadElementString("drawShadow"));
            }
            catch (Exception) { }
        }

        //Methods to write and read Xml Templates
        protected override void WriteToXmlNode(System.Xml.XmlDocument doc, TemplateFlags flags, System.Xml.XmlElement element)
        {
            // Unlike the streaming form, each property is written only when
            // XmlHelper.IgnoreDefaultValue returns false for the given flags and property name, so
            // any subset may appear. Element names match those of SerializeToElement. The font is
            // written as a child element through WriteFontProperties, and the color through
            // WriteElementColor instead of as a raw ARGB number. An exception stops writing and is
            // discarded.
            try
            {
                if (!XmlHelper.IgnoreDefaultValue(flags, this, "Font"))
                {
                    System.Xml.XmlElement fElement = WriteFontProperties(doc, flags, "font", this.Font);
                    element.AppendChild(fElement);
                }
                if (!XmlHelper.IgnoreDefaultValue(flags, this, "HorizontalAlignment"))
                {
                    XmlHelper.WriteElementString(doc, element, "horizontalAlignment", this.format.Alignment.ToString());
                }
                if (!XmlHelper.IgnoreDefaultValue(flags, this, "VerticalAlignment"))
                {
                    XmlHelper.WriteElementString(doc, element, "verticalAlignment", this.format.LineAlignment.ToString());
                }
                if (!XmlHelper.IgnoreDefaultValue(flags, this, "TextTrimmingMode"))
                {
                    XmlHelper.WriteElementString(doc, element, "textTrimmingMode", this.format.Trimming.ToString());
                }
                if (!XmlHelper.IgnoreDefaultValue(flags, this, "Color"))
                {
                    XmlHelper.WriteElementColor(doc, element, "color", this.Color);
                }
                if (!XmlHelper.IgnoreDefaultValue(flags, this, "TextTransparency"))
                {
                    XmlHelper.WriteElementString(doc, element, "textTransparency", this.TextTransparency.ToString());
                }
                if (!XmlHelper.IgnoreDefaultValue(flags, this, "RotateAngle"))
                {
                    XmlHelper.WriteElementString(doc, element, "rotateAngle", this.RotateAngle.ToString());
                }
                if (!XmlHelper.IgnoreDefaultValue(flags, this, "TextRenderingMode"))
                {
                    XmlHelper.WriteElementString(doc, element, "textRenderingMode", this.TextRenderingMode.ToString());
                }
                if (!XmlHelper.IgnoreDefaultValue(flags, this, "DrawShadow"))
                {
                    XmlHelper.WriteElementString(doc, element, "drawShadow", this.DrawShadow.ToString());
                }
            }
            catch (Exception) { }
        }

        protected override void ReadFromXmlNode(System.Xml.XmlNode node, TemplateFlags flags)
        {
            // Every element is optional and looked up by name, so order does not matter and an
            // absent element leaves the current value in place. The first exception stops the read
            // and is discarded, so values read before it stay applied.
            try
            {
                if (XmlHelper.DoesElementExist(node, "font"))
                {
                    System.Xml.XmlNode fNode = XmlHelper.GetChildNode(node, "font");
                    this.Font = ReadFontProperties(fNode, flags);
                }
                if (XmlHelper.DoesElementExist(node, "horizontalAlignment"))
                {
                    // Written into format directly, as in SerializeFromElement, so alignment and
                    // trimming changes here make no FireChangedEvent call.
                    this.format.Alignment = (StringAlignment)Enum.Parse(typeof(StringAlignment), XmlHelper.ReadElementString(node, "horizontalAlignment"), true);
                }
                if (XmlHelper.DoesElementExist(node, "verticalAlignment"))
                {
                    this.format.LineAlignment = (StringAlignment)Enum.Parse(typeof(StringAlignment), XmlHelper.ReadElementString(node, "verticalAlignment"), true);
                }
                if (XmlHelper.DoesElementExist(node, "textTransparency"))
                {
                    // Goes through the setter, so a value outside 0..100 is ignored.
                    this.TextTransparency = XmlHelper.ReadElementInt(node, "textTransparency");
                }
                if (XmlHelper.DoesElementExist(node, "rotateAngle"))
                {
                    // Goes through the setter, so an angle outside -359..359 is ignored.
                    this.RotateAngle = XmlHelper.ReadElementSingle(node, "rotateAngle");
                }
                if (XmlHelper.DoesElementExist(node, "color"))
                {
                    this.Color = XmlHelper.ReadElementColor(node, "color");
                }
                if (XmlHelper.DoesElementExist(node, "textRenderingMode"))
                {
                    this.TextRenderingMode = (TextRenderingHint)Enum.Parse(typeof(TextRenderingHint), XmlHelper.ReadElementString(node, "textRenderingMode"), true);
                }
                if (XmlHelper.DoesElementExist(node, "textTrimmingMode"))
                {
                    this.format.Trimming = (StringTrimming)Enum.Parse(typeof(StringTrimming), XmlHelper.ReadElementString(node, "textTrimmingMode"), true);
                }
                if (XmlHelper.DoesElementExist(node, "drawShadow"))
                {
                    // Goes through the DrawShadow setter, which fires only if the stored flag
                    // differs.
                    this.DrawShadow = XmlHelper.ReadElementBoolean(node, "drawShadow");
                }
            }
            catch (Exception) { }
        }
    }
}

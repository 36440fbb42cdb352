/*
 * Draws the small legend icons for several chart marker kinds, defines a line style that turns its
 * color, thickness, transparency and dash settings into pens and XML, and supplies marker
 * conditions that test a data point's Y value. Each icon class reads the box size and location
 * from its legend object's legend. It then paints inside that box using the series' MarkerLine,
 * Symbol or MarkerFill, or a fill picked by a marker condition. Line keeps color and transparency
 * tied together: changing either one rewrites the stored color's alpha, and every property setter
 * that changes a value raises the change event. The condition classes share a base that holds a
 * name and a fill, and their checks can only return true for bar, pie, bubble and funnel markers
 * on series that have a Y component.
 */
using System;
using System.Xml;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Design;
using System.ComponentModel;
using System.Windows.Forms;
using SolvoTro.IxsaVex.SeriesData;

namespace SolvoTro.IxsaVex.Charting
{
    /// <summary>
    /// Fills the whole legend box for a funnel entry. When the legend object is a funnel legend
    /// object with a marker condition, the condition's fill is used, so the icon matches the
    /// conditional coloring of the funnel.
    /// </summary>
    public class MarkerIconFunnel : MarkerIconBase
    {
        public MarkerIconFunnel(LegendObject newLegendObject)
            : base(newLegendObject)
        {
        }
        public override void Paint(PaintEventArgs e)
        {
            // Unlike the other icons in this file, the whole funnel paint is wrapped in a try
            // block, so a failure while reading the legend or filling stops only this icon.
            try
            {
                Size size = legendObject.GetLegend().BoxSize;
                Point loc = legendObject.GetLegend().boxLocation;

                //Paint legend icon body 
                LegendObjectFunnel legendObjFunnel = legendObject as LegendObjectFunnel;
                // The null test on the cast covers legend objects that are not funnel ones. Both
                // that case and a missing condition fall back to a solid fill in the legend
                // object's own color.
                if (legendObjFunnel != null && legendObjFunnel.GetMarkerCondition() != null)
                {
                    IMarkerCondition condition = legendObjFunnel.GetMarkerCondition();
                    condition.MarkerFill.FillRect(e, loc, size);
                }
                else
                {
                    Background a = new Background(0, legendObject.GetColor());
                    a.FillRect(e, loc, size);
                }

                //Paint legend icon outline
                if (legendObject.GetLegend().IconOutlineEnabled)
                {
                    using (Pen pen = new Pen(Color.Black, 1.0F))
                    {
                        // The outline is drawn after the fill so the fill cannot cover it. The pen
                        // is created and disposed per paint by the using block.
                        e.Graphics.DrawRectangle(pen, loc.X, loc.Y, size.Width, size.Height);
                    }
                }
            }
            catch(Exception)
            {
                //ignore exceptions during paint
            }
        }
    }
    /// <summary>
    /// Draws a high-low glyph: a vertical stem through the box centre with short caps at top and
    /// bottom, a tick to the right a quarter of the way down and a tick to the left halfway down,
    /// all in the series marker line style.
    /// </summary>
    public class MarkerIconHighLow : MarkerIconBase
    {
        public MarkerIconHighLow(LegendObject newLegendObject)
            : base(newLegendObject)
        {
        }
        public override void Paint(PaintEventArgs e)
        {
            Size size = legendObject.GetLegend().BoxSize;
            Point loc = legendObject.GetLegend().boxLocation;

            int left = loc.X;
            int top = loc.Y;
            int right = loc.X + size.Width;
            int bottom = loc.Y + size.Height;
            int w = size.Width;
            int h = size.Height;

            // mid is the horizontal centre and x_shift is half the cap width. For example, a box
            // at X 10 with width 30 gives mid 25 and x_shift 5, so the caps run from 25 - 5 = 20
            // to 25 + 5 = 30.
            int mid = left + w / 2;
            int x_shift = w / 6;

            Graphics g = e.Graphics;
            Line markerLine = legendObject.GetSeries().MarkerLine;

            // Adjust top and bottom for line thickness
            // Maintain 1 pixel distance between markers 
            top += (int)(markerLine.Thickness / 2 + 1);
            // The top and bottom are pulled inward so thick caps stay inside the box. Thickness is
            // a float, so for thickness 3 the inset is (int)(1.5 + 1) = 2 pixels at each end.
            bottom -= (int)(markerLine.Thickness / 2 + 1);

            markerLine.PaintLine(e, new Point(mid, top), new Point(mid, bottom));
            markerLine.PaintLine(e, new Point(mid - x_shift, top), new Point(mid + x_shift, top));
            markerLine.PaintLine(e, new Point(mid - x_shift, bottom), new Point(mid + x_shift, bottom));
            // The tick heights are measured from the already inset top but use the unadjusted
            // height h. With loc.Y 0, h 20 and thickness 1, top becomes 1, so the right tick sits
            // at y 6 and the left tick sits at y 11.
            markerLine.PaintLine(e, new Point(mid, top + h / 4), new Point(mid + w / 6, top + h / 4));
            markerLine.PaintLine(e, new Point(mid, top + h / 2), new Point(mid - w / 6, top + h / 2));
        }
    }
    /// <summary>
    /// Draws one diagonal stroke across the legend box, from its top-left to its bottom-right
    /// corner, in the series marker line style.
    /// </summary>
    public class MarkerIconLine : MarkerIconBase
    {
        public MarkerIconLine(LegendObject newLegendObject)
            : base(newLegendObject)
        {
        }
        public override void Paint(PaintEventArgs e)
        {
            Size size = legendObject.GetLegend().BoxSize;
            Point loc = legendObject.GetLegend().boxLocation;

            int left = loc.X;
            int top = loc.Y;
            int right = loc.X + size.Width;
            int bottom = loc.Y + size.Height;
            int w = size.Width;
            int h = size.Height;

            Graphics g = e.Graphics;
            Line markerLine = legendObject.GetSeries().MarkerLine;
            // Adding a Size to a Point gives the opposite corner. For example, loc (10,5) with
            // size (20,12) ends at (30,17). The Points convert to PointF for the PaintLine
            // overload.
            markerLine.PaintLine(e, loc, loc + size);
        }
    }
    /// <summary>
    /// Paints a 60 degree pie wedge whose fill is chosen once, at construction, from the data point
    /// this legend entry stands for.
    /// </summary>
    public class MarkerIconPie : MarkerIconBase
    {
        /// <summary>
        /// sliceFill is set by the constructor and read by both GetColor and Paint, so the reported
        /// color and the drawn wedge always agree.
        /// </summary>
        private Background sliceFill;

        public MarkerIconPie(LegendObject newLegendObject)
            : base(newLegendObject)
        {
            // The data point index selects which slice's fill or color this icon copies.
            int currDataPoint = legendObject.GetDataPointIndex();

            // A fill set explicitly on this data point wins. Otherwise a solid color comes from
            // the series defaults' color list or, when the series has no defaults object, from
            // DefaultColors at the index minus one.
            if (legendObject.GetSeries().GetDataPointMarkerFillSpecified(currDataPoint))
            {
                sliceFill = legendObject.GetSeries().GetDataPointMarkerFill(currDataPoint);
            }
            else
            {
                Color c;
                // Get the User Set Colors for this chart, from the returned Series Defaults obj.
                if(newLegendObject.GetSeries().seriesDefaults != null)
                    c = newLegendObject.GetSeries().seriesDefaults.propMarkerColorList.GetColor(currDataPoint);
                else //else use server defaults (DefaultColors[])
                    c = DefaultColors.GetNextColor(currDataPoint-1);

                // Either fallback color is wrapped in a plain Background, so Paint uses the same
                // FillPie path as for an explicit fill.
                sliceFill = new Background(0, c);
            }
        }
        public override Color GetColor()
        {
            // Reports the color of the fill chosen in the constructor, not one looked up again at
            // call time.
            return sliceFill.Color;
        }
        public override void Paint(PaintEventArgs e)
        {
            Size size = legendObject.GetLegend().BoxSize;
            Point loc = legendObject.GetLegend().boxLocation;

            int left = loc.X;
            int top = loc.Y;
            int right = loc.X + size.Width;
            int bottom = loc.Y + size.Height;
            int w = size.Width;
            int h = size.Height;

            // The wedge radius is the shorter box side, so the wedge fits in both directions.
            int dim = Math.Min(w, h);

            // The bounding square is centred on the box's top-left corner with radius dim. GDI+
            // angles run clockwise from the x axis, so 20 to 80 degrees opens right and down into
            // the box. For example, a 20x12 box at (10,5) gives dim 12 and a square from (-2,-7),
            // size 24, centred at (10,5); the wedge's farthest reach is about 11.3 across and 11.8
            // down, inside the box.
            Rectangle rect = new Rectangle(new Point(left - dim, top - dim), new Size(dim * 2, dim * 2));
            sliceFill.FillPie(e, rect, (float)20.0, (float)60.0);

            //Set outline around icon
            if (legendObject.GetLegend().IconOutlineEnabled)
            {
                using (Pen pen = new Pen(Color.Black, 1.0F))
                {
                    // The outline uses the same rectangle and angles as the fill, so it traces the
                    // wedge edge exactly.
                    e.Graphics.DrawPie(pen, rect, (float)20.0, (float)60.0);
                }
            }
        }
    }
    /// <summary>
    /// Radar legend icons look the same as line icons: Paint only forwards to the diagonal stroke
    /// drawn by MarkerIconLine.
    /// </summary>
    public class MarkerIconRadar : MarkerIconLine
    {
        public MarkerIconRadar(LegendObject newLegendObject)
            : base(newLegendObject)
        {
        }
        public override void Paint(PaintEventArgs e)
        {
            base.Paint(e);
        }
    }
    /// <summary>
    /// Draws one vertical stroke through the horizontal centre of the box, spanning its full
    /// height. Unlike the high-low icon, the ends are not inset for line thickness.
    /// </summary>
    public class MarkerIconRange : MarkerIconBase
    {
        public MarkerIconRange(LegendObject newLegendObject)
            : base(newLegendObject)
        {
        }
        public override void Paint(PaintEventArgs e)
        {
            Size size = legendObject.GetLegend().BoxSize;
            Point loc = legendObject.GetLegend().boxLocation;

            int left = loc.X;
            int top = loc.Y;
            int right = loc.X + size.Width;
            int bottom = loc.Y + size.Height;
            int w = size.Width;
            int h = size.Height;
            int mid = left + w / 2;

            Graphics g = e.Graphics;
            Line markerLine = legendObject.GetSeries().MarkerLine;

            markerLine.PaintLine(e, new Point(mid, top), new Point(mid, bottom));
        }
    }
    /// <summary>
    /// Paints the series symbol in the largest square that fits the legend box, centred in the
    /// longer direction.
    /// </summary>
    public class MarkerIconScatter : MarkerIconBase
    {
        public MarkerIconScatter(LegendObject newLegendObject)
            : base(newLegendObject)
        {
        }
        public override void Paint(PaintEventArgs e)
        {
            Size size = legendObject.GetLegend().BoxSize;
            Point loc = legendObject.GetLegend().boxLocation;

            int left = loc.X;
            int top = loc.Y;
            int right = loc.X + size.Width;
            int bottom = loc.Y + size.Height;
            int w = size.Width;
            int h = size.Height;

            Symbol markerSymbol = legendObject.GetSeries().Symbol;

            //Additional Markers
            int s_size = Math.Min(size.Width, size.Height);
            Size s_sizeShift = new Size(s_size, s_size);
            // The offset splits the leftover space evenly. A 30x12 box gives s_size 12 and a shift
            // of ((30 - 12) / 2, 0) = (9, 0), so the 12x12 symbol starts 9 pixels from the left.
            Point s_pointShift = new Point((size.Width - s_size) / 2, (size.Height - s_size) / 2);
            markerSymbol.Paint(e, new Rectangle(new Point(left + s_pointShift.X, top + s_pointShift.Y), s_sizeShift));
        }
    }
    /// <summary>
    /// Fills the whole legend box with the series MarkerFill and then, if the legend enables icon
    /// outlines, draws a black one-pixel border.
    /// </summary>
    public class MarkerIconSurface : MarkerIconBase
    {
        public MarkerIconSurface(LegendObject newLegendObject)
            : base(newLegendObject)
        {
        }
        public override void Paint(PaintEventArgs e)
        {
            Size size = legendObject.GetLegend().BoxSize;
            Point loc = legendObject.GetLegend().boxLocation;

            int left = loc.X;
            int top = loc.Y;
            int right = loc.X + size.Width;
            int bottom = loc.Y + size.Height;
            int w = size.Width;
            int h = size.Height;

            RectangleF rect = new RectangleF(new PointF(left, top), new SizeF(w, h));
            Background markerFill = legendObject.GetSeries().MarkerFill;
            // The RectangleF overload of FillRect is used here. The funnel icon instead passes a
            // location and a size.
            markerFill.FillRect(e, rect);
            
            //Set outline around icon
            if (legendObject.GetLegend().IconOutlineEnabled)
            {
                using (Pen pen = new Pen(Color.Black, 1.0F))
                {
                    e.Graphics.DrawRectangle(pen, new Rectangle(left, top, w, h));
                }
            }
        }
    }
    /// <summary>
    /// Draws a row of vertical bars rising from the box bottom. About the first three quarters of
    /// the bars grow taller, and the remaining ones shrink again, in the series marker line style.
    /// </summary>
    public class MarkerIconVolume : MarkerIconBase
    {
        public MarkerIconVolume(LegendObject newLegendObject)
            : base(newLegendObject)
        {
        }
        public override void Paint(PaintEventArgs e)
        {
            Size size = legendObject.GetLegend().BoxSize;
            Point loc = legendObject.GetLegend().boxLocation;

            int left = loc.X;
            int top = loc.Y;
            int right = loc.X + size.Width;
            int bottom = loc.Y + size.Height;
            int w = size.Width;
            int h = size.Height;

            Graphics g = e.Graphics;
            Line markerLine = legendObject.GetSeries().MarkerLine;

            // The bar spacing is the line thickness plus a 2 pixel gap, so thicker lines give
            // fewer bars.
            float x_step = markerLine.Thickness + 2;
            // bars is fractional, and the loop runs while i is below it, so the bar count rounds
            // up. For example, w 30 with thickness 1 gives a step of 3, bars 10, up_bars 7.5, and
            // i runs from 0 to 9.
            float bars = ((float)w) / x_step;
            float up_bars = bars * 3 / 4;
            // The first bar reaches a quarter of the height, using integer division on h. For
            // example, bottom 20 and h 20 give y_val 15.
            float y_val = bottom - h / 4;
            // y_step is negative because screen y shrinks upward, so each later bar's top moves
            // higher. For example, (15 - 20) / 7.5 - 1 is about -1.67, so bar 7's top is about 15
            // - 11.67 = 3.33.
            float y_step = ((float)(y_val - bottom)) / up_bars - 1;

            for (int i = 0; i < bars; i++)
            {
                if (i < up_bars)
                {
                    // The X positions are offset by left, so the bars are placed inside the
                    // legend box.
                    markerLine.PaintLine(e, new PointF(left + i * x_step, bottom), new PointF(left + i * x_step, y_val + i * y_step));

                }
                else
                {
                    // Past up_bars, twice the overshoot is added back, so heights fall away.
                    // Continuing the example, bar 8 ends at 1.67 + 1.67 = 3.33, and bar 9 ends at
                    // 0 + 5 = 5, lower on screen than bar 8.
                    markerLine.PaintLine(e, new PointF(left + i * x_step, bottom), new PointF(left + i * x_step, y_val + i * y_step - 2 * (i - up_bars) * y_step));
                }
            }
        }
    }
    /// <summary>
    /// A line style edited in the property grid through LineConverter, persisted through the XML
    /// hooks below, and turned into a fresh GDI+ Pen for every drawing call.
    /// </summary>
    [DescriptionAttribute("Expand to see the Line Options")]
    [CLSCompliant(true)]
    [Browsable(true)]
    [TypeConverter(typeof(SolvoTro.IxsaVex.Charting.LineConverter))]
    public class Line : PropertyObject
    {
        #region Properties

        [Category("Thickness")]
        [Browsable(true)]
        [DefaultValue(1F)]
        [NotifyParentProperty(true)]
        [DescriptionAttribute("Specifies the Thickness of the line.")]
        public float Thickness
        {
            get { return propThickness; }
            // Only positive thickness is accepted: zero or a negative value throws. Assigning the
            // current value raises no change event.
            set { if (value>0) { if (propThickness != value) { propThickness = value; FireChangedEvent();}
                }else
                    throw new ArgumentOutOfRangeException("Invalid Thickness value passed to Line's set Thickness.");
            }
        }

        [Category("Transparency")]
        [Browsable(true)]
        [DefaultValue(0)]
        [NotifyParentProperty(true)]
        [DescriptionAttribute("Specifies the transparency of the line (0-100%) where 0 is opaque and 100 is completely transparent.")]
        public int Transparency
        {
            get { return propTransparency; }
            set {
                // Transparency must lie between 0 and 100 inclusive. On a change it rewrites the
                // alpha of the stored color before the change event fires, so listeners see the
                // new alpha.
                if (value>=0 && value<=100) { if (propTransparency != value) { propTransparency = value; SetAlphaColor(); FireChangedEvent();}
                }else
                    throw new ArgumentOutOfRangeException("Invalid Transparency value passed to Line's set transparency.");                
            }
        }

        [Category("Color")]
        [Browsable(true)]
        [NotifyParentProperty(true)]
        [DescriptionAttribute("Specifies the color used for the line.")]
        public Color Color{
            get { return propColor; }
            set
            {
                // Any alpha carried by the assigned color is replaced at once by SetAlphaColor,
                // using the current transparency. Setting Color never changes the effective
                // opacity.
                if (propColor != value)
                {
                    propColor = value;
                    SetAlphaColor();
                    FireChangedEvent();
                }
            }
        }
        /// <summary>
        /// The property grid finds ShouldSerializeColor and ResetColor by name, because Color has
        /// no DefaultValue attribute. A color other than Color.Black is reported as needing to be
        /// persisted.
        /// </summary>
        private bool ShouldSerializeColor()
        {
            return this.propColor != Color.Black;
        }
        void ResetColor()
        {
            // Resetting goes back to black and then reapplies the current transparency, so a line
            // at 40 percent transparency stays partly transparent.
            propColor = Color.Black;
            SetAlphaColor();
            FireChangedEvent();
        }

        [Category("Style")]
        [DefaultValue(DashStyle.Solid)]
        [NotifyParentProperty(true)]
        [Browsable(true)]
        [DescriptionAttribute("Specifies the pattern to use for the line.")]
        public DashStyle DashStyle
        {
            get { return propDashStyle; }
            set
            {
                if (propDashStyle != value)
                {
                    propDashStyle = value;
                    FireChangedEvent();
                }
            }
        }

        [Category("Style")]
        [NotifyParentProperty(true)]
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [DescriptionAttribute("Specifies the array pattern to use for the DashStyle.Custom line.")]
        public float []DashPattern
        {
            // DashPattern is hidden from the designer and only takes effect when DashStyle is
            // Custom. The change test compares array references, so assigning a new array with the
            // same contents still raises the change event.
            get { return propDashPattern; }
            set
            {
                if (propDashPattern != value)
                {
                    propDashPattern = value;
                    FireChangedEvent();
                }
            }
        }
        #endregion
        #region Constructors
        // Creates a black line
        public Line()
        {
            // Defaults: a black, opaque, solid line of thickness 1 with an empty dash pattern.
            propThickness = 1.0F;
            propTransparency = 0;
            propColor = Color.Black;
            propDashStyle = DashStyle.Solid;
            float[] tempdPat = new float[] { };
            propDashPattern = tempdPat;
        }
        // Creates a line with color and thickness (no transparency or dashstyle)
        public Line(Color c, float thickness)
        {
            // The constructors with arguments start from the same defaults and then assign fields
            // directly, not through the properties, so no change event is raised during
            // construction.
            propThickness = 1.0F;
            propTransparency = 0;
            propColor = Color.Black;
            propDashStyle = DashStyle.Solid;
            float[] tempdPat = new float[] { };
            propDashPattern = tempdPat;
            propColor = c;
            propThickness = thickness;
        }
        // Creates a line with color, thickness and dashstyle (no transparency)
        public Line(Color c, float thickness, DashStyle ds)
        {
            propThickness = 1.0F;
            propTransparency = 0;
            propColor = Color.Black;
            propDashStyle = DashStyle.Solid;
            float[] tempdPat = new float[] { };
            propDashPattern = tempdPat;
            propColor = c;
            propThickness = thickness;
            propDashStyle = ds;
        }

        // Creates a line with color, thickness, transparency and dashstyle
        public Line(Color c, float thickness, int transparency, DashStyle ds)
        {
            propThickness = 1.0F;
            propTransparency = 0;
            propColor = Color.Black;
            propDashStyle = DashStyle.Solid;
            float[] tempdPat = new float[] { };
            propDashPattern = tempdPat;
            propColor = c;
            propThickness = thickness;
            propTransparency = transparency;
            // Only this constructor applies transparency to the color's alpha. The others leave
            // transparency at 0 and keep the supplied color's own alpha as it is.
            SetAlphaColor();
            propDashStyle = ds;
        }

        #endregion
        #region Public Methods/Functions

        #region Rendering Methods
        // set alpha color
        internal void SetAlphaColor()
        {
            // Transparency is turned into an alpha byte with integer math. For example, 40 gives
            // (100 - 40) * 255 / 100 = 153, and 0 gives 255, fully opaque.
            int alpha = 100 - Transparency;
            alpha = (alpha*255)/100;
            propColor = Color.FromArgb(alpha, Color);
        }

        /// <summary>
        /// Every drawing call builds a new pen from the current color, with its alpha, and the
        /// current thickness. If setting the dash style or pattern throws, the pen is still
        /// returned with the settings applied so far, so drawing goes on.
        /// </summary>
        private Pen CreatePen()
        {
            Pen p = new Pen(Color, Thickness);
            try
            {
                p.DashStyle = DashStyle;
                if (DashStyle == DashStyle.Custom)
                {
                    p.DashPattern = DashPattern;
                }
            }
            catch (Exception)
            {
            }
            return p;
        }

        /// <summary>
        /// The PaintEventArgs overload only forwards its Graphics. The Graphics overload catches
        /// any drawing exception, so a failed stroke does not interrupt the icon painters that call
        /// it.
        /// </summary>
        public void PaintLine(PaintEventArgs e, PointF startPoint, PointF endPoint)
        {
            Graphics g = e.Graphics;
            PaintLine(g, startPoint, endPoint);
        }
        public void PaintLine(Graphics g, PointF startPoint, PointF endPoint)
        {
            try
            {
                Pen p = CreatePen();
                g.DrawLine(p, startPoint, endPoint);
            }
            catch(Exception)
            {
            }
        }
        #endregion
        #region Paint Methods
        /// <summary>
        /// The polygon, curve, circle, pie, rectangle and path methods below each build a fresh pen
        /// as well. Unlike PaintLine, they let drawing exceptions reach the caller.
        /// </summary>
        public void PaintPolygon(Graphics g, PointF[] points)
        {
            Pen p = CreatePen();
            g.DrawPolygon(p, points);
        }
        public void PaintCurve(PaintEventArgs e, PointF[] points)
        {
            // GDI+ draws a cardinal spline, where tension 0 gives straight segments. A tension of
            // 0.1 gives only a slight bend through the points.
            float tension = 0.1F;

            PaintCurve(e, points, tension);
        }
        public void PaintCurve(PaintEventArgs e, PointF[] points, float tension)
        {
            Graphics g = e.Graphics;

            Pen p = CreatePen();

            g.DrawCurve(p, points, tension);
        }
        public void PaintCircle(PaintEventArgs e, RectangleF circleRect)
        {
            Graphics g = e.Graphics;

            Pen p = CreatePen();

            g.DrawEllipse(p, circleRect);
        }
        public void PaintPie(PaintEventArgs e, RectangleF pieRect, float startAngle, float sweepAngle)
        {
            Graphics g = e.Graphics;

            Pen p = CreatePen();

            g.DrawPie(p, pieRect, startAngle, sweepAngle);
        }
        public void PaintRect(PaintEventArgs e, RectangleF rect)
        {
            Graphics g = e.Graphics;

            Pen p = CreatePen();

            // The rectangle is passed as separate float coordinates to the DrawRectangle overload
            // that takes them.
            g.DrawRectangle(p, rect.X, rect.Y, rect.Width, rect.Height);
        }
        public void PaintPath(PaintEventArgs e, System.Drawing.Drawing2D.GraphicsPath path)
        {
            PaintPath(e.Graphics, path);
        }
        public void PaintPath(Graphics g, System.Drawing.Drawing2D.GraphicsPath path)
        {
            Pen p = CreatePen();
            g.DrawPath(p, path);
        }
        #endregion


        /// <summary>
        /// Builds a one-line, XML-like summary for display. It is not the format read back by the
        /// serialization methods, which use lowercase element names.
        /// </summary>
        public override string ToString()
        {
            string stmp = "<Line> <";
            stmp += "Color=\"" + Color.Name + "\" ";
            stmp += "Transparency=\"" + this.Transparency + "\" ";
            stmp += "Thickness=\"" + this.Thickness + "\" ";
            stmp += "DashStyle=\"" + this.DashStyle + "\" ";
            stmp += "/> </" + "Line" + ">";
            return stmp;
        }
        #endregion
        #region Private Data

        /// <summary>
        /// Only the transparency and the color's alpha are kept in step, by SetAlphaColor. The
        /// pattern array is used by CreatePen only for the Custom style.
        /// </summary>
        private float propThickness;		// Line thickness - line width
        private int propTransparency;		// Transparent - alpha
        private Color propColor;			// Line color
        private DashStyle propDashStyle;	// Dash Style
        private float[] propDashPattern;
        #endregion
        #region XML Serialization Virtual Methods

        /// <summary>
        /// The four elements are written in a fixed order, because SerializeFromElement reads them
        /// back one after another with ReadElementString. The color is stored as a signed ARGB
        /// integer.
        /// </summary>
        protected override void SerializeToElement(XmlTextWriter writer, TemplateFlags flags)
        {
            try
            {
                writer.WriteElementString("thickness", Thickness.ToString());
                writer.WriteElementString("transparency", Transparency.ToString());
                writer.WriteElementString("color", Color.ToArgb().ToString());
                writer.WriteElementString("dashStyle", DashStyle.ToString());
            }
            catch (Exception)
            {
            }
        }
        protected override void SerializeFromElement(XmlTextReader reader, TemplateFlags flags)
        {
            try
            {
                // The values go through the property setters, so range checks apply. A thickness
                // of zero or below throws, the catch ends the method, and the elements after it
                // are left unread.
                this.Thickness = System.Convert.ToSingle(reader.ReadElementString("thickness"));
                this.Transparency = System.Convert.ToInt32(reader.ReadElementString("transparency"));
                // Transparency is set before Color, and the Color setter then replaces the alpha
                // read from the stored ARGB value with the one derived from transparency.
                this.Color = System.Drawing.Color.FromArgb(System.Convert.ToInt32(reader.ReadElementString("color")));
                this.DashStyle = (System.Drawing.Drawing2D.DashStyle)System.Enum.Parse(typeof(System.Drawing.Drawing2D.DashStyle), reader.ReadElementString("dashStyle"), true);
            }
            catch (Exception)
            {
            }
        }
        /// <summary>
        /// Each element is written only when XmlHelper, given the template flags, does not say to
        /// skip it as a default. The order differs from the stream writer, which is fine because
        /// the node reader looks elements up by name.
        /// </summary>
        protected override void WriteToXmlNode(XmlDocument doc, TemplateFlags flags, XmlElement element)
        {
            try
            {
                if (!XmlHelper.IgnoreDefaultValue(flags, this, "Thickness"))
                {
                    XmlHelper.WriteElementString(doc, element, "thickness", this.Thickness.ToString());
                }

                if (!XmlHelper.IgnoreDefaultValue(flags, this, "Transparency"))
                {
                    XmlHelper.WriteElementString(doc, element, "transparency", this.Transparency.ToString());
                }

                if (!XmlHelper.IgnoreDefaultValue(flags, this, "DashStyle"))
                {
                    XmlHelper.WriteElementString(doc, element, "dashStyle", this.DashStyle.ToString());
                }

                if (!XmlHelper.IgnoreDefaultValue(flags, this, "Color"))
                {
                    XmlHelper.WriteElementColor(doc, element, "color", this.Color);
                }

            }
            catch (Exception)
            {
            }
        }
        /// <summary>
        /// A missing element leaves the current value unchanged. The values go through the setters,
        /// so each change raises an event, and an invalid value ends the method, leaving the rest
        /// unread.
        /// </summary>
        protected override void ReadFromXmlNode(XmlNode node, TemplateFlags flags)
        {
            try
            {
                if (XmlHelper.DoesElementExist(node, "thickness"))
                {
                    this.Thickness = XmlHelper.ReadElementSingle(node, "thickness");
                }

                if (XmlHelper.DoesElementExist(node, "transparency"))
                {
                    this.Transparency = XmlHelper.ReadElementInt(node, "transparency");
                }

                if (XmlHelper.DoesElementExist(node, "color"))
                {
                    this.Color = XmlHelper.ReadElementColor(node, "color");
                }
                if (XmlHelper.DoesElementExist(node, "dashStyle"))
                {
                    // Enum.Parse is called with ignoreCase true, so a differently cased style name
                    // still maps to its DashStyle.
                    this.DashStyle = (System.Drawing.Drawing2D.DashStyle)System.Enum.Parse(typeof(System.Drawing.Drawing2D.DashStyle), XmlHelper.ReadElementString(node, "dashStyle"), true);
                }

            }
            catch (Exception)
            {
            }
        }
        #endregion
    }
    /// <summary>
    /// Lets the property grid show a Line as an expandable row with its own sub-properties, and
    /// refuses conversion to an InstanceDescriptor.
    /// </summary>
    public class LineConverter : System.ComponentModel.ExpandableObjectConverter
    {
        // Is Conversion to <T> possible ...
        public override bool CanConvertTo(System.ComponentModel.ITypeDescriptorContext context, System.Type destinationType)
        {
            if(destinationType == typeof(Line))
            {
                return true;
            }

            if(destinationType == typeof(System.ComponentModel.Design.Serialization.InstanceDescriptor))
            {
                return false;
            }

            return base.CanConvertTo(context, destinationType);
        }

        // Is it possible to convert from <T> to one of the basic forms ..
        public override bool CanConvertFrom(System.ComponentModel.ITypeDescriptorContext context, System.Type sourceType)
        {
            if(sourceType == typeof(string))
            {
                return true;
            }

            return base.CanConvertFrom(context, sourceType);
        }

        public override object ConvertTo(System.ComponentModel.ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value, System.Type destinationType)
        {
            if(destinationType == typeof(string) && value is Line)
            {
                // A Line shown as a string is empty, so the collapsed row shows no summary text,
                // only the expand control.
                return "";
            }

            return base.ConvertTo(context, culture, value, destinationType);
        }

        public override object ConvertFrom(System.ComponentModel.ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value)
        {
            return base.ConvertFrom(context, culture, value);
        }

        public override bool GetPropertiesSupported(System.ComponentModel.ITypeDescriptorContext context)
        {
            // Returning true makes the property grid ask ExpandableObjectConverter for the Line's
            // properties and list them under the row.
            return true;
        }
    }


    #region IMarkerCondition Implementations

    /// <summary>
    /// Holds the name and fill shared by all marker conditions. A plain base instance never
    /// matches, because its CheckCondition always returns false.
    /// </summary>
    public class MarkerConditionBase : IMarkerCondition
    {
        #region IMarkerCondition Members
        public string Name
        {
            get { return propName; }
            set { propName = value; }
        }
        public virtual Background MarkerFill
        {
            get { return propBackground; }
            set { propBackground = value; }
        }
        #endregion
        private string propName = "";
        /// <summary>
        /// Each condition starts with its own new Background, which the funnel legend icon paints
        /// with when the condition is attached.
        /// </summary>
        protected Background propBackground = new Background();
        public MarkerConditionBase()
        {

        }

        public virtual bool CheckCondition(Series series, int dataPoint, MarkerType markerType)
        {
            return false; //These should be overwritten
        }
    }

    /// <summary>
    /// Matches Y values at or above GreaterThanValue, which is 0 when the parameterless constructor
    /// is used.
    /// </summary>
    public class GreaterThanOrEqualYCheck : MarkerConditionBase
    {
        public double GreaterThanValue
        {
            get { return propGreaterThanValue; }
            set { propGreaterThanValue = value; }
        }

        internal double propGreaterThanValue = 0;
        public GreaterThanOrEqualYCheck()
        {

        }
        public GreaterThanOrEqualYCheck(double val)
        {
            propGreaterThanValue = val;
        }
        /// <summary>
        /// All the checks in this file follow the same pattern. The result stays false unless the
        /// series has a Y component and the marker type is bar, pie, bubble or funnel; any other
        /// type falls through the switch. An exception while reading the value, such as a bad
        /// index, also yields false.
        /// </summary>
        public override bool CheckCondition(Series series, int dataPoint, MarkerType markerType)
        {
            bool result = false;
            try
            {
                if (series.HasComponent(SeriesComponent.Y))
                {
                    switch (markerType)
                    {
                        case MarkerType.Bar:
                        case MarkerType.Pie:
                        case MarkerType.Bubble:
                        case MarkerType.Funnel:
                            // The comparison includes the threshold: with a threshold of 5, a Y of
                            // 5 matches here but not in GreaterThanYCheck.
                            if (series.GetValue(SeriesComponent.Y, dataPoint) >= propGreaterThanValue)
                            {
                                result = true;
                            }
                            break;
                    }
                }
            }
            catch
            {
                //ignore exceptions during check
            }
            return result;
        }
    }

    /// <summary>
    /// Matches Y values strictly above GreaterThanValue, which defaults to 0.
    /// </summary>
    public class GreaterThanYCheck : MarkerConditionBase
    {
        public double GreaterThanValue
        {
            get { return propGreaterThanValue; }
            set { propGreaterThanValue = value; }
        }
        internal double propGreaterThanValue = 0;
        public GreaterThanYCheck()
        {

        }
        public GreaterThanYCheck(double val)
        {
            propGreaterThanValue = val;
        }
        public override bool CheckCondition(Series series, int dataPoint, MarkerType markerType)
        {
            bool result = false;
            try
            {
                if (series.HasComponent(SeriesComponent.Y))
                {
                    switch (markerType)
                    {
                        case MarkerType.Bar:
                        case MarkerType.Pie:
                        case MarkerType.Bubble:
                        case MarkerType.Funnel:
                            // With a threshold of 5, a Y of 5.0001 matches and a Y of 5 does not.
                            if (series.GetValue(SeriesComponent.Y, dataPoint) > propGreaterThanValue)
                            {
                                result = true;
                            }
                            break;
                    }
                }
            }
            catch
            {
                //ignore exceptions during check
            }
            return result;
        }
    }

    /// <summary>
    /// Matches Y values between MinRange and MaxRange. Both bounds default to 0, and Inclusive
    /// defaults to true.
    /// </summary>
    public class InsideRangeYCheck : MarkerConditionBase
    {
        public double MinRange
        {
            get { return propMinRange; }
            set { propMinRange = value; }
        }
        public double MaxRange
        {
            get { return propMaxRange; }
            set { propMaxRange = value; }
        }
        public bool Inclusive
        {
            get { return propInclusive; }
            set { propInclusive = value; }
        }
        internal double propMinRange = 0;
        internal double propMaxRange = 0;
        internal bool propInclusive = true;

        public InsideRangeYCheck()
        {

        }
        public InsideRangeYCheck(double minVal, double maxVal, bool inclusive)
        {
            MinRange = minVal;
            MaxRange = maxVal;
            Inclusive = inclusive;
        }
        public override bool CheckCondition(Series series, int dataPoint, MarkerType markerType)
        {
            bool result = false;
            try
            {
                if (series.HasComponent(SeriesComponent.Y))
                {
                    switch (markerType)
                    {
                        case MarkerType.Bar:
                        case MarkerType.Pie:
                        case MarkerType.Bubble:
                        case MarkerType.Funnel:
                            double check = series.GetValue(SeriesComponent.Y, dataPoint);
                            // Inclusive chooses whether the bounds themselves count. With min 0
                            // and max 10, a Y of 10 matches when inclusive and fails when
                            // exclusive. If MinRange is above MaxRange, no value can match in
                            // either mode.
                            if (Inclusive)
                            {
                                if (check <= propMaxRange && check >= propMinRange)
                                {
                                    result = true;
                                }
                            }
                            else
                            {
                                if (check < propMaxRange && check > propMinRange)
                                {
                                    result = true;
                                }
                            }
                            break;
                    }
                }
            }
            catch
            {
                //ignore exceptions during check
            }
            return result;
        }
    }

    /// <summary>
    /// Matches Y values at or below LessThanValue, which defaults to 0.
    /// </summary>
    public class LessThanOrEqualYCheck : MarkerConditionBase
    {
        public double LessThanValue
        {
            get { return propLessThanValue; }
            set { propLessThanValue = value; }
        }
        internal double propLessThanValue = 0;
        public LessThanOrEqualYCheck()
        {

        }
        public LessThanOrEqualYCheck(double val)
        {
            propLessThanValue = val;
        }
        public override bool CheckCondition(Series series, int dataPoint, MarkerType markerType)
        {
            bool result = false;
            try
            {
                if (series.HasComponent(SeriesComponent.Y))
                {
                    switch (markerType)
                    {
                        case MarkerType.Bar:
                        case MarkerType.Pie:
                        case MarkerType.Bubble:
                        case MarkerType.Funnel:
                            // With a threshold of 5, a Y of 5 matches here but not in
                            // LessThanYCheck.
                            if (series.GetValue(SeriesComponent.Y, dataPoint) <= propLessThanValue)
                            {
                                result = true;
                            }
                            break;
                    }
                }
            }
            catch
            {
                //ignore exceptions during check
            }
            return result;
        }
    }

    /// <summary>
    /// Matches Y values strictly below LessThanValue, which defaults to 0.
    /// </summary>
    public class LessThanYCheck : MarkerConditionBase
    {
        public double LessThanValue
        {
            get { return propLessThanValue; }
            set { propLessThanValue = value; }
        }
        internal double propLessThanValue = 0;
        public LessThanYCheck()
        {

        }
        public LessThanYCheck(double val)
        {
            propLessThanValue = val;
        }
        public override bool CheckCondition(Series series, int dataPoint, MarkerType markerType)
        {
            bool result = false;
            try
            {
                if (series.HasComponent(SeriesComponent.Y))
                {
                    switch (markerType)
                    {
                        case MarkerType.Bar:
                        case MarkerType.Pie:
                        case MarkerType.Bubble:
                        case MarkerType.Funnel:
                            // With the default threshold of 0, only negative Y values match. Zero
                            // itself does not.
                            if (series.GetValue(SeriesComponent.Y, dataPoint) < propLessThanValue)
                            {
                                result = true;
                            }
                            break;
                    }
                }
            }
            catch
            {
                //ignore exceptions during check
            }
            return result;
        }
    }
    #endregion
}

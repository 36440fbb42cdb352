namespace SolvoTro.IxsaVex.Charting {
    #region Using directives

    using System;
    using System.Drawing;
    using System.Drawing.Drawing2D;
    using System.Windows.Forms;
    using System.Web.UI;
    using System.Collections;

    #endregion

    /// <summary>
    /// Encapsulates a three dimensional pie marker point drawn on a grid.
    /// </summary>

    public partial class Marker3DPie : MarkerPieBase {

        #region Private instance variables
        private float m_markerValue;
        private int m_pieThickness;
        private GraphicsPath m_piePath;
        private Background m_sliceFill;
        private Background m_shadedFill;    // Lighting effect on 3D pie.

        private PointF m_centerBelow;
        private PointF m_pointStart;
        private PointF m_pointStartBelow;
        private PointF m_pointEnd;
        private PointF m_pointEndBelow;

        /// <summary>
        /// One arc section of the slice's outer wall, given as its start and end angles in degrees
        /// and the matching points on the top rim.
        /// </summary>
        private struct PiePeripherySurfaceBounds {
            private float m_startAngle;
            private float m_endAngle;
            private PointF m_startPoint;
            private PointF m_endPoint;

            public PiePeripherySurfaceBounds(float startAngle, float endAngle, System.Drawing.PointF startPoint,
                System.Drawing.PointF endPoint) {
                m_startAngle = startAngle;
                m_endAngle = endAngle;
                m_startPoint = startPoint;
                m_endPoint = endPoint;
            }

            public float StartAngle { get { return m_startAngle; } }
            public float EndAngle { get { return m_endAngle; } }
            public System.Drawing.PointF StartPoint { get { return m_startPoint; } }
            public System.Drawing.PointF EndPoint { get { return m_endPoint; } }
        }

        #endregion

        #region Protected and Implemented Methods

        /// <summary>
        /// Generates the point on the pie that will anchor the peripheral labels 
        /// in a 3D pie chart.<P>
        /// 
        /// In a 3D pie chart, a peripheral point will be defined for each cylinder
        /// or labeled slice of the poie.  Assuming there is no edge clipping of the pie,
        /// there will be 3 points available for each pie.
        /// </summary>

        protected void GeneratePeripheralLabelPoint() {
            // Uses m_centerAngleCircle rather than m_centerAngle, so the label anchor follows that
            // angle on the periphery.
            propPeripheralLabelPoint = PeripheralPoint(m_centerAngleCircle);
        }

        /// <summary>
        /// The start, end, periphery and top surfaces are separate calls so the caller decides the
        /// order in which slices' faces overlap.
        /// </summary>
        internal void DrawVisibleStartSide(Graphics gfx) {

            if (seriesDrawing.IsDataPointVisible(DataPoint)) {

                try {
                    Quadrilateral rect = null;

                    // Create the quad that represents the cross-section of this side of the pie slice.
                    rect = new Quadrilateral(m_pieCenter, 
                        m_pointStart, 
                        m_pointStartBelow, 
                        m_centerBelow, 
                        (! (m_angleSpan == 180)));

                    // Draw outline if specified.
                    if (seriesDrawing.MarkerOutlineEnabled) {
                        // The side faces use the shaded fill, and the top uses the slice fill.
                        // This gives the lighting difference between top and sides.
                        rect.Draw(gfx, seriesDrawing.MarkerOutline, m_shadedFill);
                    } else {
                        rect.Draw(gfx, m_shadedFill);
                    }

                }
                catch (System.Exception) {}
            }
        }

        internal void DrawVisibleEndSide(Graphics gfx) {
            if (seriesDrawing.IsDataPointVisible(DataPoint)) {

                try {
                    Quadrilateral rect = null;

                    // Create the quad that represents the cross-section of this side of the pie slice.
                    rect = new Quadrilateral(m_pieCenter, 
                        m_pointEnd, 
                        m_pointEndBelow, 
                        m_centerBelow,
                        (! (m_angleSpan == 180)));

                    // Draw outline if specified.
                    if (seriesDrawing.MarkerOutlineEnabled) {
                        rect.Draw(gfx, seriesDrawing.MarkerOutline, m_shadedFill);
                    } else {
                        rect.Draw(gfx, m_shadedFill);
                    }
                }
                catch (System.Exception) { }
            }
        }

        internal void DrawVisiblePeriphery(Graphics gfx, AngleToDraw periphery) {

            if (seriesDrawing.IsDataPointVisible(DataPoint)) {

                try {
                    // The periphery argument selects which half of the wall to return.
                    // AllBetween0and360 returns every visible section.
                    PiePeripherySurfaceBounds[] bounds = GetVisiblePeripherySurfaceBounds(periphery);

                    foreach (PiePeripherySurfaceBounds bnds in bounds) {
                        DrawCylinderSurfaceSection(gfx, bnds.StartAngle, bnds.EndAngle, bnds.StartPoint, bnds.EndPoint);
                    }

                }
                catch (System.Exception) { }
            }
        }

        internal void DrawTop(PaintEventArgs e) {

            if (seriesDrawing.IsDataPointVisible(DataPoint)) {

                try {
                    // Draw the filled slice.
                    m_sliceFill.FillPie(e, m_pieRect, m_startAngle, m_angleSpan);

                    if (seriesDrawing.MarkerOutlineEnabled) {
                        seriesDrawing.MarkerOutline.PaintPie(e, m_pieRect, m_startAngle, m_angleSpan);
                    }
                }
                catch (System.Exception) { }
            }
        }

        #endregion

        #region Public Methods and Overridden Methods


        /// <summary>
        /// This method returns the point on the grid where a symbol or icon should be drawn.
        /// </summary>
        /// <returns>Returns the point on the grid where a symbol or icon should be drawn.</returns>
        
        public override PointF GetSymbolPoint() {
            return new Point(0, 0);
        }

        /// <summary>
        /// This method returns <B>true</B> if the specified point falls
        /// within the bounds of the marker.
        /// </summary>
        /// <param name="p">Point at the coordinate to be checked for a marker point tooltip.</param>
        /// <returns>Returns <B>true</B> if the specified point falls
        /// within the bounds of the marker.
        /// </returns>

        public override bool IsPointInObject(System.Drawing.Point p) {

            bool pointIsInObject = false;
            if (seriesDrawing.IsDataPointVisible(DataPoint)) {
                pointIsInObject = m_piePath.IsVisible(p);
            }
            return pointIsInObject;
        }

        /// <summary>
        /// This method returns <B>true</B> if the specified point falls
        /// within the bounds of the marker.  This version of the method also returns detailed
        /// information about the data point and grid points.
        /// </summary>
        /// <param name="p">Point at the coordinate to be checked for a marker point tooltip.</param>
        /// <param name="markerArgs">Detailed information about the marker.</param>
        /// <returns>Returns <B>true</B> if the specified point falls
        /// within the bounds of the marker.
        /// </returns>

        public override bool IsPointInObject(Point p, MarkerMouseEventArgs markerArgs) {

            bool pointIsInObject = this.IsPointInObject(p);
            if (pointIsInObject && grid != null) {

                Point gridPoint = grid.ChartToGridCoords(p);
                PointF symbolPoint = GetSymbolPoint();
                Point chartSymbolPoint = new Point((int)symbolPoint.X, (int)symbolPoint.Y);
                Point gridSymbolPoint = grid.ChartToGridCoords(chartSymbolPoint);

                markerArgs.DataPoint = DataPoint;
                markerArgs.SeriesDrawing = seriesDrawing;
                markerArgs.ChartSymbolPoint = chartSymbolPoint;
                markerArgs.GridPoint = gridPoint;
                markerArgs.GridSymbolPoint = gridSymbolPoint;
                // The value reported to the mouse handler is m_markerValue.
                markerArgs.AxisValues.YValue = m_markerValue;
            }

            return pointIsInObject;
        }

        /// <summary>
        /// This method takes a radial that defines a quarter of the bounds circle 
        /// and transforms the radial to a value that reflects the radial's quarter of the
        /// circle's position when the pie has been squashed to fit in the rectangle bounds.
        /// (A circle is converted to an ellipse if the bounds rect is not square, 
        /// and the ellipse has a smaller radius than the circle.)
        /// </summary>
        /// <param name="angle">Angle to transform.</param>
        /// <returns>Returns the transformed angle.</returns>

        protected float TransformAngle(float angle) {

            float ang = angle;
            // The degrees are scaled by the rect's width and height, then converted back with
            // Atan2. For example, a 200×100 rect maps 45° to about 26.57°. The result always lies
            // in [0, 360).
            float radians = ang * (float)Math.PI / 180f;
            float lengthX = m_pieRect.Width;
            float lengthY = m_pieRect.Height;
            float pX = lengthX * (float)Math.Cos(radians);
            float pY = lengthY * (float)Math.Sin(radians);

            double angRadians = Math.Atan2(pY, pX);
            float re = (float)(angRadians * 180f / (float)Math.PI);
            if (re < 0) {
                return re + 360f;
            } else {
                return re;
            }
        }

        /// <summary>
        /// This method writes mouse event area tags for pies when
        /// the <B>Grid</B> <code>ImageMapEnabled</code> property is 
        /// <B>true</B> and a url has been specified for the pie slice.
        /// </summary>
        /// <param name="output">HtmlTextWriter used to write the client side image mapping out.</param>
        public override void WriteImageMapInfo(HtmlTextWriter output)
        {
            try {
                m_piePath.Flatten();
                WriteImageMapPoly(grid, output, m_piePath.PathPoints, GetUrl(DataPoint), GetMarkerToolTip(DataPoint), GetExtraString(DataPoint));
            }
            catch (System.Exception) { }
        }

        #endregion


        #region Private and Protected methods
        private PiePeripherySurfaceBounds[] GetVisiblePeripherySurfaceBounds(AngleToDraw periphery) {

            ArrayList boundsList = new ArrayList();

            try {
                // See what part of the outer edge is visible.
                float radialMax = m_startAngle + m_angleSpan;

                // Draw the appropriate side object...
                if (this.StartAngle < 180) 
                {
                    if (periphery == AngleToDraw.AllBetween0and360 || periphery == AngleToDraw.Startto180) {

                        // If the slice needs to be drawn between 0 and 180.
                        float sAngle = m_startAngle;
                        PointF sPoint = new PointF(m_pointStart.X, m_pointStart.Y);
                        float eAngle = radialMax;
                        PointF ePoint = new PointF(m_pointEnd.X, m_pointEnd.Y);

                        // The section is cut at 180°, the leftmost rim point (rect.X, center.Y).
                        // Beyond that, the wall continues in the 180–360 range handled below.
                        if ((m_startAngle + m_angleSpan) > 180) {
                            eAngle = 180;
                            ePoint.X = m_pieRect.X;
                            ePoint.Y = m_pieCenter.Y;
                        }
                        boundsList.Add(new PiePeripherySurfaceBounds(sAngle, eAngle, sPoint, ePoint));
                    }
                }

                if (this.StartAngle < 180) {
                    // The second section starts at 180 when the slice crosses 180, or when it ends
                    // exactly at 360 after rounding.
                    if ((this.EndAngle > 180) || Math.Round((this.StartAngle + this.AngleSpan), 0) == Math.Round(360d, 0)) {
                        if (periphery == AngleToDraw.AllBetween0and360 || periphery == AngleToDraw.Between180and360) {

                            // If the slice needs to be drawn between 180 and 360.
                            float sAngle = 180;
                            PointF sPoint = new PointF(m_pieRect.X, m_pieCenter.Y);
                            float eAngle = radialMax;
                            PointF ePoint = new PointF(m_pointEnd.X, m_pointEnd.Y);

                            // The section is capped at 360, the rightmost rim point. Anything past
                            // it is added by the over-360 clause below.
                            if (eAngle > 360) {
                                eAngle = 360;
                                ePoint.X = m_pieRect.Right;
                                ePoint.Y = m_pieCenter.Y;
                            }
                            boundsList.Add(new PiePeripherySurfaceBounds(sAngle, eAngle, sPoint, ePoint));
                        }
                    }
                } 

                if (this.StartAngle >= 180 && this.StartAngle <= 360) {

                    if (periphery == AngleToDraw.AllBetween0and360 || periphery == AngleToDraw.Between180and360) {

                        float sAngle = m_startAngle;
                        PointF sPoint = new PointF(m_pointStart.X, m_pointStart.Y);
                        float eAngle = radialMax;
                        PointF ePoint = new PointF(m_pointEnd.X, m_pointEnd.Y);

                        // A slice starting at or past 180 that reaches 360 is split at 360 (right
                        // edge) and 540 (left edge again). For example, start 300 with span 300
                        // ends at 600, giving sections 300–360, 360–540 and 540–600.
                        if ((m_startAngle + m_angleSpan) >= 360) {

                            float bp = 360;
                            PointF bpt = new PointF(m_pieRect.X + m_pieRect.Width, m_pieCenter.Y);

                            if (Math.Round(m_startAngle + m_angleSpan, 0) == Math.Round(0d, 0)) {
                                boundsList.Add(new PiePeripherySurfaceBounds(sAngle, bp, sPoint, bpt));
                            } else {

                                float cp = 540;
                                PointF cpt = new PointF(m_pieRect.X, m_pieCenter.Y);
                                if (Math.Round(m_startAngle + m_angleSpan, 0) == Math.Round(540d, 0)) {

                                    boundsList.Add(new PiePeripherySurfaceBounds(sAngle, bp, sPoint, bpt));
                                    boundsList.Add(new PiePeripherySurfaceBounds(bp, cp, bpt, cpt));
                                } else {

                                    if (Math.Round(m_startAngle + m_angleSpan, 0) > Math.Round(540d, 0)) {

                                        boundsList.Add(new PiePeripherySurfaceBounds(sAngle, bp, sPoint, bpt));
                                        boundsList.Add(new PiePeripherySurfaceBounds(bp, cp, bpt, cpt));
                                        boundsList.Add(new PiePeripherySurfaceBounds(cp, eAngle, cpt, ePoint));
                                    } else {

                                        boundsList.Add(new PiePeripherySurfaceBounds(sAngle, bp, sPoint, bpt));
                                        boundsList.Add(new PiePeripherySurfaceBounds(bp, eAngle, bpt, ePoint));
                                    }
                                }
                            }
                        } else {

                            boundsList.Add(new PiePeripherySurfaceBounds(sAngle, eAngle, sPoint, ePoint));
                        }
                    }
                }

                // This slice starts in the lower half but its EndAngle is below 180, so it
                // wrapped. A section is added from 0 at the right edge up to the end angle.
                if (this.StartAngle >= 180 && this.EndAngle < 180) {
                    if (periphery == AngleToDraw.AllBetween0and360 || periphery == AngleToDraw.Startto180) {

                        // If we need to draw the peripheral surface area on the left side of the pie.
                        float sAngle = 0;
                        PointF sPoint = new PointF(this.m_pieRect.Right, this.m_pieCenter.Y);
                        float eAngle = this.EndAngle;
                        PointF ePoint = new PointF(m_pointEnd.X, m_pointEnd.Y);

                        boundsList.Add(new PiePeripherySurfaceBounds(sAngle, eAngle, sPoint, ePoint));
                    }
                }

                // This covers spans that run past 360. The section starts at the right edge, at
                // 360, or at 720 when the span runs past 720.
                if (this.StartAngle <= 360 && radialMax > 360) {
                    if (periphery == AngleToDraw.AllBetween0and360 || periphery == AngleToDraw.Startto180) {

                        // This clause will apply only if the pie span runs over the 0 degree line into the 360-720 range.
                        float sAngle = 360;
                        if (radialMax > 720) {
                            sAngle = 720;
                        }
                        PointF sPoint = new PointF(m_pieRect.Right, this.m_pieCenter.Y);

                        float eAngle = radialMax;
                        PointF ePoint = new PointF(m_pointEnd.X, m_pointEnd.Y);

                        boundsList.Add(new PiePeripherySurfaceBounds(sAngle, eAngle, sPoint, ePoint));
                    }
                }
            }
            catch (System.Exception) { }

            // Any sections added before an exception are still returned. With no visible wall the
            // array is empty and nothing is drawn.
            return (PiePeripherySurfaceBounds[])boundsList.ToArray(typeof(PiePeripherySurfaceBounds));
        }

        protected void DrawCylinderSurfaceSection(Graphics graphics, float startAngle, float endAngle, 
            PointF pointStart, PointF pointEnd) {

            // Draws a section of the pie's surface along the pie's exterior.
			// (ie. not the top or bottom of the pie).
            try {
                GraphicsPath gPath = CreatePathForCylinderSurfaceSection(startAngle, endAngle, pointStart, pointEnd);
                m_shadedFill.FillPath(graphics, gPath);

                if (seriesDrawing.MarkerOutlineEnabled) {
                    seriesDrawing.MarkerOutline.PaintPath(graphics, gPath);
                }
            }
            catch (System.Exception) {}
        }

        private GraphicsPath CreatePathForCylinderSurfaceSection(float startAngle, float endAngle, 
            PointF pointStart, PointF pointEnd) {

            GraphicsPath gPath = new GraphicsPath();
            try {
                // The outline runs along the top arc, down by the thickness at the end point, back
                // along the lower arc, then up at the start point. For example, a thickness of 20
                // gives a 20 pixel high band.
                gPath.AddArc(m_pieRect, startAngle, endAngle - startAngle);
                gPath.AddLine(pointEnd.X, pointEnd.Y, 
                    pointEnd.X, pointEnd.Y + m_pieThickness);
                // The negative sweep traces the lower arc backwards, so the four pieces form one
                // closed band.
                gPath.AddArc(m_pieRect.X, m_pieRect.Y + m_pieThickness, 
                    m_pieRect.Width, m_pieRect.Height, endAngle, startAngle - endAngle);
                gPath.AddLine(pointStart.X, pointStart.Y + m_pieThickness, 
                    pointStart.X, pointStart.Y);
            }
            catch (System.Exception) { }

            return gPath;
        }
        #endregion
    }
}

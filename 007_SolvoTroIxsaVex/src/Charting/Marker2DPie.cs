namespace SolvoTro.IxsaVex.Charting {
    #region Using directives

    using System;
    using System.Drawing;
    using System.Drawing.Drawing2D;
    using System.Windows.Forms;
    using System.Web.UI;

    #endregion

    /// <summary>
    /// Encapsulates a two dimensional pie marker point drawn on a grid.
    /// </summary>

    public partial class Marker2DPie : MarkerPieBase {

        #region Private instance variables
        private float markerValue;
        private float doughnutThickness;
        private Background sliceFill;
        private System.Drawing.Drawing2D.GraphicsPath piePath;
        #endregion


        #region Protected and Implemented Methods

        /// <summary>
        /// Generates the point on the pie that will anchor the peripheral labels. 
        /// The point falls on the pie's perimeter (moved out by the exploded distance)
        /// along the center radial of the slice.
        /// </summary>

        protected void GeneratePeripheralLabelPoint() {

            // The label anchor sits on the rim, pushed out by the explode distance. A zero or
            // negative explode distance leaves it on the unexploded rim.
            float piePeripheralLabelRadial = m_pieRadius;
            if (m_explodeDistance > 0) {
                piePeripheralLabelRadial += m_explodeDistance;
            }
            propPeripheralLabelPoint = TransformPoint(m_centerAngle, piePeripheralLabelRadial);
        }

        /// <summary>
        /// This method moves the pie along the center radial by the exploded distance.
        /// </summary>
        /// <param name="rect">RectangleF that defines the bounds of the pie.</param>
        /// <param name="explode">Distance in pixels to move the pie out from the center.</param>

        protected override void ExplodeRect(ref RectangleF rect, float explode) {

            float transX = 0;
            float transY = 0;

            if (explode > 0) {
                // The angle goes straight into Math.Cos and Math.Sin, so m_centerAngle is in
                // radians. For example, angle 0 with explode 10 shifts the rect 10 pixels right.
                transX = (float)(Math.Cos(m_centerAngle)) * explode;
                transY = (float)(Math.Sin(m_centerAngle)) * explode;
            } else {
                transX = 0;
                transY = 0;
            }

            // The bounds are a square of side 2 × radius, truncated to whole pixels. For example,
            // center (100,100) and radius 50 give (50,50,100,100) before the explode offset.
            rect.X = (float)(int)((m_pieCenter.X - m_pieRadius) + transX);
            rect.Y = (float)(int)((m_pieCenter.Y - m_pieRadius) + transY);
            rect.Width = (float)(int)(m_pieRadius * 2);
            rect.Height = (float)(int)(m_pieRadius * 2);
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
        /// This method paints the marker for a pie graph.
        /// </summary>
        /// <param name="e">PaintEventArgs that contains the event data.</param>

        public override void Paint(System.Windows.Forms.PaintEventArgs e) {
            try {
                Graphics graphics = e.Graphics;

                if (!seriesDrawing.IsDataPointVisible(DataPoint)) {
                    return;
                }

                // This value is the width of the doughnut hole, not its radius. For example,
                // radius 50 and thickness 20 give a 60 pixel wide hole centered on the pie center.
                float doughnutRadius = 2 * (m_pieRadius - doughnutThickness);
                Rectangle innerCircle = new Rectangle((int)(m_pieCenter.X - doughnutRadius / 2),
                            (int)(m_pieCenter.Y - doughnutRadius / 2),
                            (int)doughnutRadius,
                            (int)doughnutRadius);

                float transX = 0;
                float transY = 0;

                // Same offset as ExplodeRect uses, so the hole moves with the exploded slice.
                if (m_explodeDistance > 0) {
                    transX = (float)(Math.Cos(m_centerAngle)) * m_explodeDistance;
                    transY = (float)(Math.Sin(m_centerAngle)) * m_explodeDistance;
                } else {
                    transX = 0;
                    transY = 0;
                }

                // Create the pie path, which we need for imagemap info as well as for painting.
                piePath.Reset();
                // The path is rebuilt on every paint. IsPointInObject and WriteImageMapInfo read
                // it, so they reflect the slice as it was last painted.
                piePath.StartFigure();
                piePath.AddPie(m_pieRect.X, m_pieRect.Y, m_pieRect.Width, m_pieRect.Height, m_startAngle, m_angleSpan);
                piePath.CloseFigure();

                // Clear the inner circle.
                Region clipRegion = graphics.Clip;
                GraphicsPath innerPath = new GraphicsPath();

                //  Get inner circle fill.
                Region innerClip = null;
                // A hole exists only when the thickness is less than the radius. Otherwise an
                // empty region is used and nothing is excluded.
                if (doughnutThickness < m_pieRadius) {
                    innerPath.AddEllipse(innerCircle.X + transX, innerCircle.Y + transY, (float)innerCircle.Width, (float)innerCircle.Height);
                    innerClip = new Region(innerPath);
                    innerPath.Reset();
                } else {
                    innerClip = new Region();
                    innerClip.MakeEmpty();
                }

                // If there is an inner clip, clear it out.
                if (innerClip != null && !innerClip.IsEmpty(graphics)) {
                    // Exclude removes the hole from the current clip, so the slice fill leaves the
                    // center blank.
                    graphics.SetClip(innerClip, CombineMode.Exclude);
                }

                // Fill the pie slice.
                sliceFill.FillPie(e, m_pieRect, m_startAngle, m_angleSpan);


                // Draw the pie perimeter and lines to the center.
                if (seriesDrawing.MarkerOutlineEnabled) {

                    // Draw the pie perimeter.
                    seriesDrawing.MarkerOutline.PaintPie(e, m_pieRect, m_startAngle, m_angleSpan);
                    // The clip is narrowed to this slice's wedge, so only the part of the inner
                    // circle inside the slice gets outlined.
                    if (doughnutThickness < m_pieRadius) {

                        // Draw the doughnut out lines.
                        innerPath.AddPie(m_pieRect.X, m_pieRect.Y, m_pieRect.Width, m_pieRect.Height, m_startAngle, m_angleSpan);
                        innerClip = new Region(innerPath);
                        graphics.SetClip(innerClip, CombineMode.Replace);
                        GraphicsPath innerCirclePath = new GraphicsPath();
                        innerCirclePath.AddEllipse(innerCircle.X + transX, innerCircle.Y + transY, (float)innerCircle.Width, (float)innerCircle.Height);
                        seriesDrawing.MarkerOutline.PaintPath(e, innerCirclePath);
                        innerPath.Reset();
                        // Put back the clip captured before painting, so later markers are not
                        // clipped to this wedge.
                        graphics.SetClip(clipRegion, CombineMode.Replace);
                    }
                }

                
                // Always restore the clip.
                if (!innerClip.IsEmpty(graphics)) {
                    graphics.SetClip(clipRegion, CombineMode.Replace);
                }
            }
            catch (Exception) {}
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
                // Hit testing uses the path from the last Paint call, including any explode offset
                // applied to m_pieRect.
                pointIsInObject = piePath.IsVisible(p);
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
                // For this marker the symbol point is always (0,0), so ChartSymbolPoint and
                // GridSymbolPoint refer to the origin.
                PointF symbolPoint = GetSymbolPoint();
                Point chartSymbolPoint = new Point((int)symbolPoint.X, (int)symbolPoint.Y);
                Point gridSymbolPoint = grid.ChartToGridCoords(chartSymbolPoint);

                markerArgs.DataPoint = DataPoint;
                markerArgs.SeriesDrawing = seriesDrawing;
                markerArgs.ChartSymbolPoint = chartSymbolPoint;
                markerArgs.GridPoint = gridPoint;
                markerArgs.GridSymbolPoint = gridSymbolPoint;
                // The value reported to the mouse handler is markerValue, not a value read from
                // DataPoint.
                markerArgs.AxisValues.YValue = markerValue;
            }

            return pointIsInObject;
        }

        /// <summary>
        /// This method gets a new point laying between the center point of the pie
        /// and the specified angle.
        /// </summary>
        /// <param name="angle">The angle along which we are to get the point.</param>
        /// <param name="radius">The distance from the center of the pie the point is to fall.</param>
        /// <returns>Returns a point specified distance from the center of the pie along the
        /// specified angle.
        /// </returns>
        public PointF TransformPoint(float angle, float radius) {

            PointF p = new PointF(0, 0);

            try {
                // Get the new point by adding the radius to the pies center point.
                float a = (float)Math.Cos(angle);
                float b = (float)Math.Sin(angle);
                p.X = m_pieCenter.X + a * radius;
                p.Y = m_pieCenter.Y + b * radius;
            }
            catch (Exception) { }

            return p;
        }

        /// <summary>
        /// This method writes mouse event area tags for pies when
        /// the <B>Grid</B> <code>ImageMapEnabled</code> property is 
        /// <B>true</B> and a url has been specified for the pie slice.
        /// </summary>
        /// <param name="output">HtmlTextWriter used to write the client side image mapping out.</param>
        public override void WriteImageMapInfo(HtmlTextWriter output) {

            try {
                // Flatten turns the arcs into line segments so PathPoints lists polygon vertices
                // for the area tag. It changes the stored path itself.
                piePath.Flatten();
                WriteImageMapPoly(grid, output, piePath.PathPoints, GetUrl(DataPoint), GetMarkerToolTip(DataPoint), GetExtraString(DataPoint));
            }
            catch (Exception) {}
        }

        #endregion
	}
}

namespace SolvoTro.IxsaVex.Charting {
    #region Using directives

    using System;
    using System.Collections;
    using System.Drawing;
    using System.Drawing.Drawing2D;
    using System.Windows.Forms;
    using System.Web.UI;

    #endregion

    /// <summary>
    /// This type represents axis aligned marker like for bar and high low range type plots.
    /// </summary>
    public class Marker2DRange : MarkerBase {

        #region Private Instance Members

        private PointF pointLow;
        private RectangleF rectHitTest = new RectangleF();

        #endregion

        #region Constructor and Destructor

        /// <summary>
        /// This constructor creates a marker object.
        /// </summary>
        /// <param name="grid">Handle of grid object where this marker will be drawn.</param>
        /// <param name="wrapper">Wrapper which can be called to determine how attributes have
        /// been inherited through the SeriesLines and SeriesGroups objects.</param>
        /// <param name="dataPointIndex">DataPointIndex this marker corresponds to as defined by
        /// the parent series.</param>
        /// <param name="high">High point location on current grid.</param>
        /// <param name="low">Low point location on current grid.</param>
        /// <param name="pos">The marker label position.</param>
        /// <param name="markerLabelData">The data to be displayed as the label.</param>
        public Marker2DRange(Grid grid, SeriesDrawing wrapper, 
                        int dataPointIndex, 
                        PointF high, 
                        PointF low,
                        TextPainter.LabelPosition pos,
                        ArrayList markerLabelData)
                        : base(grid, wrapper, dataPointIndex, high, pos, markerLabelData)

        {
            // Point holds the high end and pointLow the low end. The painted line runs between
            // them.
            this.pointLow = low;

            // Define the rect that is to be used for hit testing.
            rectHitTest.X = high.X - 5;
            rectHitTest.Y = high.Y;
            rectHitTest.Width = 10;
            rectHitTest.Height = low.Y - high.Y;
        }

        #endregion

        #region Public Methods and Overriden Methods

        /// <summary>
        /// This method paints the marker for a range type graph.
        /// </summary>
        /// <param name="e">PaintEventArgs that contains the event data.</param>

        public override void Paint(PaintEventArgs e) {
       		try {

				Graphics graphics = e.Graphics;
				Line markerLine = base.seriesDrawing.MarkerLine;

				if (seriesDrawing.IsDataPointVisible(DataPoint)) {
					// Only the line from low to high is drawn. No symbol is painted here.
					markerLine.PaintLine(e, pointLow, Point);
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
		public override bool IsPointInObject (Point p) {

			bool pointIsInObject = false;
			if (seriesDrawing.IsDataPointVisible(DataPoint)) {
				pointIsInObject = this.rectHitTest.Contains(p);
			}
			return pointIsInObject;
		}

        /// <summary>
        /// This method writes mouse event area tags for range markers when
        /// the <B>Grid</B> <code>ImageMapEnabled</code> property is 
        /// <B>true</B> and a url has been specified for the data point.
        /// </summary>
        /// <param name="output">HtmlTextWriter used to write the client side image mapping out.</param>
        public override void WriteImageMapInfo(HtmlTextWriter output)
		{
            // Coordinates are truncated to integers for the HTML area tag, so the area can be up
            // to one pixel smaller than the hit rect.
            Rectangle rect = new Rectangle((int)this.rectHitTest.X, (int)this.rectHitTest.Y,
                                           (int)this.rectHitTest.Width, (int)this.rectHitTest.Height);
            WriteImageMapRect(grid, output, rect, GetUrl(DataPoint), GetMarkerToolTip(DataPoint), GetExtraString(DataPoint));
		}

		#endregion
	}
}

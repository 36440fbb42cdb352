namespace SolvoTro.IxsaVex.Charting {
    #region Using directives

    using System;
	using System.Drawing;
	using System.Drawing.Drawing2D;
	using System.Windows.Forms;
	using System.Web.UI;

    #endregion

    /// <summary>
    /// This type represents a funnel marker.
    /// </summary>
    public partial class MarkerFunnel : MarkerBase {
				
		#region Private and Protected Members
		internal GraphicsPath markerPath;
		internal GraphicsPath fillPath;
		internal PointF axisLabelPoint;
		internal RectangleF rectRight;
		internal RectangleF rectLeft;
		internal float percentFill;
		#endregion


        #region Public Methods and Overriden Methods

        /// <summary>
        /// This method returns the point on the grid where a symbol or icon should be drawn.
        /// </summary>
        /// <returns>Returns the point on the grid where a symbol or icon should be drawn.</returns>
        
        public override PointF GetSymbolPoint() {
            return GetMarkerLabelPoint();
        }

        /// <summary>
        /// This method paints the marker for a funnel type graph.
        /// </summary>
        /// <param name="e">PaintEventArgs that contains the event data.</param>
        public override void Paint(PaintEventArgs e) {

			Graphics graphics = e.Graphics;

            try {
                if (fillPath != null) {
                    // The fill rect starts at the middle of rectLeft. Its top is lowered so only
                    // percentFill of the height is filled from the bottom. For example, height 100
                    // with percentFill 0.25 puts top at Y + 75.
                    float left = rectLeft.X + rectLeft.Width / 2;
					float top = rectLeft.Y + (rectLeft.Height - (rectLeft.Height * percentFill));
					float width = (rectRight.X + rectRight.Width) - left;
					// The rect reaches at least to the bottom of rectLeft, so the filled part
					// always touches the funnel's lower edge.
					float height = top + (rectLeft.Height * percentFill);

					RectangleF rectDraw = new RectangleF(left, top, width, height);

					// Set the rect we use to clip so we can fill the funnel marker.
                    Region r = e.Graphics.Clip;
					e.Graphics.SetClip(rectDraw);

					// If we have a marker fill specified use that.
					if (seriesDrawing.GetDataPointMarkerFillSpecified(DataPoint)) {
						seriesDrawing.GetDataPointMarkerFill(DataPoint).FillPath(e, markerPath);
					} else {
						seriesDrawing.MarkerFill.FillPath(e, markerPath);
					}

					// Reset the clip.
					e.Graphics.SetClip(r, CombineMode.Replace);
				}

				// Draw out lines for the funnel marker.
				using (Pen pen = new Pen(grid.AxisFunnel.Color, grid.AxisFunnel.LineWidth)) {
                    graphics.DrawPath(pen, markerPath);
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
				// Hit testing uses the whole marker outline, not just the filled part.
				pointIsInObject = this.markerPath.IsVisible(p);
			}
			return pointIsInObject;
		}

		/// <summary>
		/// This method writes mouse event area tags for funnel markers when
		/// the <B>Grid</B> <code>ImageMapEnabled</code> property is 
		/// <B>true</B> and a url has been specified for the marker.
		/// </summary>
		/// <param name="output">HtmlTextWriter used to write the client side image mapping out.</param>
		public override void WriteImageMapInfo(HtmlTextWriter output)
		{
            try {
                WriteImageMapPoly(grid, output, this.markerPath.PathPoints, GetUrl(DataPoint), GetMarkerToolTip(DataPoint), GetExtraString(DataPoint));
            }
            catch (Exception) {}
        }

		public override bool ClipToGridArea() {
			// Funnel markers are always clipped to the grid area.
			return true;
		}
		#endregion

		#region Protected Methods and Overriden Methods

		protected override System.Drawing.PointF GetMarkerLabelPoint() {

            // The label sits MarkerLabelGap pixels above the point. A negative gap moves it below.
            return new PointF(Point.X, Point.Y - seriesDrawing.MarkerLabelGap);
		}

        public override void PaintLabels(PaintEventArgs e) {

			System.Drawing.PointF labelPt = GetMarkerLabelPoint();

			// The alignment from the label position is applied first. Auto adjust may then
			// override it.
			seriesDrawing.MarkerLabelProperties.AutoSetAlignment(this.labelPos);
			string strLabel = GetLabel(DataPoint);

            if (seriesDrawing.MarkerLabelProperties.AutoAdjustAlignment) {

                // With a negative gap the label hangs below the point. With an unrotated label it
                // is aligned near and far so it sits above and right of the anchor.
                if (seriesDrawing.MarkerLabelGap < 0) {
                    seriesDrawing.MarkerLabelProperties.AutoSetAlignment(TextPainter.LabelPosition.Bottom);
                } else {
                    if (0 == seriesDrawing.MarkerLabelProperties.RotateAngle) {
                        seriesDrawing.MarkerLabelProperties.HorizontalAlignment = StringAlignment.Near;
                        seriesDrawing.MarkerLabelProperties.VerticalAlignment = StringAlignment.Far;
                    } else {
                        seriesDrawing.MarkerLabelProperties.AutoSetAlignment(TextPainter.LabelPosition.Top);
                    }
                }
            }
            seriesDrawing.MarkerLabelProperties.DrawString(e, strLabel, labelPt);
        }
		#endregion
    }
}

using System; // for Exceptions
using System.Drawing; // for PointF
using System.Collections; // for ArrayList
using System.Windows.Forms; // for PaintEventArgs


namespace SolvoTro.IxsaVex.Charting {
	// Stick Marker
	/// <summary>
	/// This is a 2D linear marker for the stick chart type. Another name for this 
	/// type of a chart is a lollipop chart. A marker consists of one or more Drawing 
	/// objects that are positioned relative to the grid and axes. This particular marker 
	/// represents individual data points via a vertical line with a perpendicular dot anchored 
	/// at on eend of the line. The baseline normally connects all of the dots together.
	/// </summary>
	public class SeriesMarker2DStick : SeriesMarker2DLinear {
		/// <summary>
		/// This creates a 2D linear marker for the stick chart type.
		/// </summary>
		/// <param name="grid">This is a Grid object that is used by this series.</param>
		/// <param name="wrapper">This is a SeriesDrawingStick object that this marker is associated with.</param>
		/// <param name="axisMap">This is the hashtable that maps axis types to axis objects.</param>
		public SeriesMarker2DStick (Grid grid, SeriesDrawing wrapper, Hashtable axisMap): 
			base (grid, wrapper, axisMap)
		{
		}

		// This method overrides its counterpart in the parent class
		/// <summary>
		/// This method generates all of the drawing objects that are used by this marker. 
		/// If the chart uses zooming, this method will only generate markers for the data that 
		/// is currently being displayed.
		/// </summary>
		/// <param name="startDataPoint">This is the starting data point index in sorted order.</param>
		/// <param name="endDataPoint">This is the ending data point index in sorted order.</param>

		public override void GenerateDrawingObjects (int startDataPoint, int endDataPoint) 
		{  
			  // protect against exceptions and crashes
			  try 
			  {

				// local space for holding calculated marker point
				PointF pos = new PointF ();
				
				// the previous stick marker
				Marker2DStick prevMarkObj = null;

				// get the marker co-ordinate of the base of the y-axis 
				double zeroValue = axisY.GetZeroValue();
				// The zero location is the base of every stick and also decides which side its
				// label goes on.
				float zeroLoc = axisY.TransformPoint (zeroValue);
			
				// startValue and numPoints limit the loop to the points currently shown when the
				// chart is zoomed.
				int startValue = 0, endValue = 0;
				int numPoints;
				
				// calculate the range of data points to render
				CalcDataPointRange (startDataPoint, endDataPoint, out startValue, out endValue, out numPoints);
			  
				// render marker points
				
				for (int i = 0; i < numPoints; i++) {
				  ArrayList labelsList = new ArrayList ();
				  
				  // if x-values are indexes
				  
					if (axisX.AxisMode == PlotModes.AX_ORDINAL) {

				    // take effect of any axis x offset into account
				    pos.X = axisX.TransformPoint ((float)(i + startValue));
				  } else {
				    double dx = seriesDrawing.GetSeries ().GetValue (SeriesData.SeriesComponent.X, axisX.GetSortedDataPoint (i + startValue));
				    pos.X = axisX.TransformPoint (dx);
				  
				    // An X label is added only for non ordinal axes, so the Y label is either the
				    // first or the second entry.
				    CreateMarkerLabel (dx, seriesDrawing, axisX, labelsList);
				  }


				  // Y is read through the sorted index so sticks follow axis order.
				  double dy = seriesDrawing.GetSeries ().GetValue (SeriesData.SeriesComponent.Y, axisX.GetSortedDataPoint (i + startValue));
				  pos.Y = axisY.TransformPoint (dy);
				  CreateMarkerLabel (dy, seriesDrawing, axisY, labelsList);

				  // make sure that points are valid and in range
				  if (!float.IsInfinity (pos.Y) && (!float.IsNaN (pos.Y)) && 
					!float.IsInfinity (pos.X) && (!float.IsNaN (pos.X))) {
						// get the label position depending upon the zero base line location
						TextPainter.LabelPosition labelPos;
						// Screen Y grows downward, so a point above the base line has a smaller Y
						// and gets its label on top; a point on the line gets it below.
						if (zeroLoc > pos.Y) {
							labelPos = TextPainter.LabelPosition.Top;
						}
						else {
							labelPos = TextPainter.LabelPosition.Bottom;
						}
						// create new marker and add to list of markers to display
						Marker2DStick m = new Marker2DStick (grid, seriesDrawing, axisX.GetSortedDataPoint (i + startValue), pos, prevMarkObj, zeroLoc, labelPos, labelsList);
						// Each marker links to the last valid one so the base line can join the
						// dots across skipped points.
						markerList.Add (m);
						prevMarkObj = m;
					}
				}
			  } 
			  catch (Exception e)
			  {
			     // An exception stops the loop; markers already added are kept.
			     string s = e.Message;
			  }
		}

		/// <summary>
		/// This method overrides the GDI+ Paint() callback method. This method is called whenever 
		/// a Graphics object is created for this control and this method is simply used to render 
		/// whatever bitmap we have constructed in pre-rendering. 
		/// </summary>
		/// <param name="e">This is the paint event that contains relevant graphics data</param>
		public override void Paint (PaintEventArgs e) 
		{
		  // protect against exceptions and crashes
			  
		  try
		  {
			// Exceptions during drawing are swallowed so a failing marker does not stop the chart
			// from painting.
			base.Paint (e);
		  }
		  catch (Exception p) 
		  {
			 string s = p.Message;
		  }
		}
  }
}

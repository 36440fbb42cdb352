using System; // for Exceptions
using System.Drawing; // for PointF
using System.Collections; // for ArrayList
using System.Windows.Forms; // for PaintEventArgs

namespace SolvoTro.IxsaVex.Charting {
	/// <summary>
	/// This is a 2D linear marker for the range chart type. A marker consists of one or 
	/// more Drawing objects that are positioned relative to the grid and axes. This particular 
	/// marker symbolizes the highest and lowest values for a single data point.
	/// </summary>
	public class SeriesMarker2DRange : SeriesMarker2DLinear {

		// Public Methods

		/// <summary>
		/// This creates a 2D linear marker for the range chart type.
		/// </summary>
		/// <param name="grid">This is a Grid object that is used by this series.</param>
		/// <param name="wrapper">This is a SeriesDrawingRange object that this marker is associated with.</param>
		/// <param name="axisMap">This is the hashtable that maps axis types to axis objects.</param>
		public SeriesMarker2DRange (Grid grid, SeriesDrawing wrapper, Hashtable axisMap): 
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
				PointF markerTop = new PointF ();
				// Both points are reused for each data point and always set anew before use.
				PointF markerBottom = new PointF ();

				// startValue and numPoints limit the loop to the points currently shown when the
				// chart is zoomed.
				int startValue = 0, endValue = 0;
				int numPoints;
				
				// calculate the range of data points to render
				CalcDataPointRange (startDataPoint, endDataPoint, out startValue, out endValue, out numPoints);
				
				// -------------------------------
				// render High/Low marker points
				// -------------------------------
				for (int i = 0; i < numPoints; i++) {
				  ArrayList labelsList = new ArrayList ();

				  // if x-values are indexes
					if (axisX.AxisMode == PlotModes.AX_ORDINAL) {
				    // On an ordinal axis the position index itself is placed, not any X value in
				    // the data.
				    markerTop.X = axisX.TransformPoint (i + startValue);
				  }
				  else		// x-values are actual x-values
				  {
				    markerTop.X = axisX.TransformPoint (seriesDrawing.GetSeries ().GetValue (SeriesData.SeriesComponent.X, i + startValue));
				  }

				  // calc x co-ordinate based on high values
				  markerBottom.X = markerTop.X;

				  // calculate high and low positions of marker
				  double valHigh = seriesDrawing.GetSeries ().GetValue (SeriesData.SeriesComponent.High, i + startValue);
				  // The top point holds High even when High is below Low, which is why the label
				  // side depends on the values.
				  markerTop.Y = axisY.TransformPoint (valHigh);
				  double valLow = seriesDrawing.GetSeries ().GetValue (SeriesData.SeriesComponent.Low, i + startValue);
				  markerBottom.Y = axisY.TransformPoint (valLow);
				  
				  // make sure that points are valid and in range
				  if (!float.IsInfinity (markerTop.Y) && (!float.IsNaN (markerTop.Y))
				  	&& (!float.IsInfinity (markerTop.X)) && (!float.IsNaN (markerTop.X))
				  	&& (!float.IsInfinity (markerBottom.Y)) && (!float.IsNaN (markerBottom.Y))
				  	&& (!float.IsInfinity (markerBottom.X)) && (!float.IsNaN (markerBottom.X))) {
							  
					  // The label list holds the low label first and the high label second.
					  CreateMarkerLabel (valLow, seriesDrawing, axisY, labelsList);
					  CreateMarkerLabel (valHigh, seriesDrawing, axisY, labelsList);

					  TextPainter.LabelPosition labelPos;
					  // Equal values place the label on top.
					  if (valHigh >= valLow) {
						  labelPos = TextPainter.LabelPosition.Top;
					  }
					  else {
						labelPos = TextPainter.LabelPosition.Bottom;
					  }

					  // create new marker and add to list of markers to display
					  Marker2DRange m = new Marker2DRange (grid, seriesDrawing, i + startValue, markerTop, markerBottom, labelPos, labelsList);
					  // Points with a NaN or infinite end are skipped, so the marker list can be
					  // shorter than numPoints.
					  markerList.Add (m);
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
			  base.Paint (e);
		  }
		  catch (Exception p)
		  {
			 string s = p.Message;
		  }
	  }
  }
}

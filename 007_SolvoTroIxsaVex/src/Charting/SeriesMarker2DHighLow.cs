using System; // for Exceptions
using System.Drawing; // for PointF
using System.Collections; // for ArrayList
using System.Windows.Forms; // for PaintEventArgs

namespace SolvoTro.IxsaVex.Charting {
	// HighLow Marker
	/// <summary>
	/// This is a 2D linear marker for the highlow chart type. A marker consists of one or 
	/// more Drawing objects that are positioned relative to the grid and axes. This particular 
	/// marker symbolizes the high and low values for a single data point. It also will optionally 
	/// display an open or close tick, as well as a text label that lists the value.
	/// </summary>
	public class SeriesMarker2DHighLow : SeriesMarker2DLinear 
	{
		/// <summary>
		/// This creates a 2D linear marker for the highlow chart type.
		/// </summary>
		/// <param name="grid">This is a Grid object that is used by this series.</param>
		/// <param name="wrapper">This is a SeriesDrawingHighLow object that this marker is associated with.</param>
		/// <param name="axisMap">This is the hashtable that maps axis types to axis objects.</param>
		public SeriesMarker2DHighLow (Grid grid, SeriesDrawing wrapper, Hashtable axisMap): 
			base (grid, wrapper, axisMap)
		{
		}
	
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
				
				// Open and Close are checked once per series, not per point, so a series either
				// has ticks on every point or on none.
				bool doesHaveOpen = false;
				bool doesHaveClose = false;
			  
				// check for presence of an open value for the series
				if (seriesDrawing.GetSeries ().HasComponent (SeriesData.SeriesComponent.Open)) {
				  doesHaveOpen = true;
				}

				// check for presence of a close value for the series
				if (seriesDrawing.GetSeries ().HasComponent (SeriesData.SeriesComponent.Close)) {
				  doesHaveClose = true;
				}

				// startValue and numPoints limit the loop to the points currently shown when the
				// chart is zoomed.
				int startValue = 0, endValue = 0;
				int numPoints;
				
				// calculate the range of data points to render
				CalcDataPointRange (startDataPoint, endDataPoint, out startValue, out endValue, out numPoints);
			  
				// -------------------------------
				// render High/Low marker points
				// -------------------------------
				for (int i = 0; i < numPoints; i++) 
				{
				  // local space where we hold calculated marker locations
				  PointF markerTop = new PointF ();
				  // A missing Open or Close leaves its point at 0,0, which still passes the finite
				  // test below and marks the tick off through the flags.
				  PointF markerBottom = new PointF ();
				  PointF openPos = new PointF ();
				  PointF closePos = new PointF ();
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
				  markerTop.Y = axisY.TransformPoint (seriesDrawing.GetSeries ().GetValue (SeriesData.SeriesComponent.High, i + startValue));
				  // High and Low are always read, so a series without them fails here and the
				  // catch ends generation.
				  markerBottom.Y = axisY.TransformPoint (seriesDrawing.GetSeries ().GetValue (SeriesData.SeriesComponent.Low, i + startValue));

				  // calculate and draw open and close, if necessary
				  if (doesHaveOpen) {
					// The ticks share the X of the vertical line, so the marker only needs their Y
					// values to draw them.
					openPos.X = markerTop.X;
					openPos.Y = axisY.TransformPoint (seriesDrawing.GetSeries ().GetValue (SeriesData.SeriesComponent.Open, i + startValue));
				  }
				  if (doesHaveClose) {
					closePos.X = markerTop.X;
					double dClosePos = seriesDrawing.GetSeries ().GetValue (SeriesData.SeriesComponent.Close, i + startValue);
					closePos.Y = axisY.TransformPoint (dClosePos);
					// Only the close value is labelled, so a series without Close has an empty
					// label list.
					CreateMarkerLabel (dClosePos, seriesDrawing, axisY, labelsList);
				  }
				  
				  // make sure that points are valid and in range
				  if (!float.IsInfinity (markerTop.Y) && (!float.IsNaN (markerTop.Y))
				  	&& (!float.IsInfinity (markerTop.X)) && (!float.IsNaN (markerTop.X))
				  	&& (!float.IsInfinity (markerBottom.Y)) && (!float.IsNaN (markerBottom.Y))
				  	&& (!float.IsInfinity (markerBottom.X)) && (!float.IsNaN (markerBottom.X))
					&& (!float.IsInfinity (openPos.Y)) && (!float.IsNaN (openPos.Y))
				  	&& (!float.IsInfinity (openPos.X)) && (!float.IsNaN (openPos.X))
				  	&& (!float.IsInfinity (closePos.Y)) && (!float.IsNaN (closePos.Y))
				  	&& (!float.IsInfinity (closePos.X)) && (!float.IsNaN (closePos.X))) {
					    // create new marker and add to list of markers to display
					    Marker2DHighLow m = new Marker2DHighLow (grid, seriesDrawing, i + startValue, markerTop, markerBottom, openPos, closePos, doesHaveOpen, doesHaveClose, TextPainter.LabelPosition.Top, labelsList);
					    // The two flags tell the marker which of the zero positions are real
					    // ticks.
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

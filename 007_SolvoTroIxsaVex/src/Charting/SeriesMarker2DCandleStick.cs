using System; // for Exceptions
using System.Drawing; // for PointF
using System.Collections; // for ArrayList
using System.Windows.Forms; // for PaintEventArgs

namespace SolvoTro.IxsaVex.Charting {



	// CandleStick Marker
	/// <summary>
	/// This is a 2D linear marker for the candlestick chart type. A marker consists of 
	/// one or more Drawing objects that are positioned relative to the grid and axes. 
	/// This particular marker symbolizes the open, close, high, and low values for a 
	/// data point.
	/// </summary>
	public class SeriesMarker2DCandleStick : SeriesMarker2DLinear {

		/// <summary>
		/// This creates a 2D linear marker for the candlestick chart type.
		/// </summary>
		/// <param name="grid">This is a Grid object that is used by this series.</param>
		/// <param name="wrapper">This is a SeriesDrawingCandleStick object that this marker is associated with.</param>
		/// <param name="axisMap">This is the hashtable that maps axis types to axis objects.</param>
		public SeriesMarker2DCandleStick (Grid grid, SeriesDrawing wrapper, Hashtable axisMap): 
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

				// startValue and numPoints come from CalcDataPointRange and limit the loop to the
				// points currently shown when the chart is zoomed.
				int startValue = 0, endValue = 0;
				int numPoints;
				
				// calculate the range of data points to render
				CalcDataPointRange (startDataPoint, endDataPoint, out startValue, out endValue, out numPoints);
			  
				// -------------------------------
				// render High/Low marker points
				// -------------------------------
				for (int i = 0; i < numPoints; i++) 
				{
				  // define local variables needed to draw a candlestick
				  PointF markerTop = new PointF ();
				  // These four points are created fresh for each data point, so one candle's
				  // values cannot carry over to the next.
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
				  // Y is larger on screen for lower values only if the axis transform inverts; the
				  // marker just passes both ends through as they come.
				  markerBottom.Y = axisY.TransformPoint (seriesDrawing.GetSeries ().GetValue (SeriesData.SeriesComponent.Low, i + startValue));

				  // calculate open and close positions of marker
				  openPos.X = markerTop.X;
				  openPos.Y = axisY.TransformPoint (seriesDrawing.GetSeries ().GetValue (SeriesData.SeriesComponent.Open, i + startValue));
				  closePos.X = markerTop.X;
				  double closePrice = seriesDrawing.GetSeries ().GetValue (SeriesData.SeriesComponent.Close, i + startValue);
				  closePos.Y = axisY.TransformPoint (closePrice);
				  // The label is built before the validity test, but it is thrown away along with
				  // the marker when any position is NaN or infinite.
				  CreateMarkerLabel (closePrice, seriesDrawing, axisY, labelsList);

				  // make sure that points are valid and in range
				  if (!float.IsInfinity (markerTop.Y) && (!float.IsNaN (markerTop.Y))
				  && (!float.IsInfinity (markerTop.X)) && (!float.IsNaN (markerTop.X))
				  && (!float.IsInfinity (markerBottom.Y)) && (!float.IsNaN (markerBottom.Y))
				  && (!float.IsInfinity (markerBottom.X)) && (!float.IsNaN (markerBottom.X))
				  && (!float.IsInfinity (openPos.Y)) && (!float.IsNaN (openPos.Y))
				  && (!float.IsInfinity (openPos.X)) && (!float.IsNaN (openPos.X))
				  && (!float.IsInfinity (closePos.Y)) && (!float.IsNaN (closePos.Y))
				  && (!float.IsInfinity (closePos.X)) && (!float.IsNaN (closePos.X))) 
				  {
					  // create new marker and add to list of markers to display
					  Marker2DCandleStick m = new Marker2DCandleStick (grid, seriesDrawing, i + startValue, markerTop, markerBottom, openPos, closePos, TextPainter.LabelPosition.Top, labelsList);
					  // All eight coordinates must be finite, so one missing component drops the
					  // whole candle rather than drawing part of it.
					  markerList.Add (m);
				  }
				}
			  } 
			  catch (Exception e)
			  {
			     // An exception stops the loop; candles already added are kept.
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

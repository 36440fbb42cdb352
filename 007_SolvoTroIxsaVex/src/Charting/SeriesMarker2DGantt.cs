using System; // for Exceptions
using System.Drawing; // for PointF
using System.Collections; // for ArrayList
using System.Windows.Forms; // for PaintEventArgs

namespace SolvoTro.IxsaVex.Charting {

	// Gantt Marker
	/// <summary>
	/// This is a 2D linear marker for the gantt chart type. A marker consists of one 
	/// or more Drawing objects that are positioned relative to the grid and axes. This 
	/// particular marker symbolizes one or more data points via a horizontal bar.
	/// </summary>
	public class SeriesMarker2DGantt : SeriesMarker2DBar {

		/// <summary>
		/// This creates a 2D linear marker for the gantt chart type.
		/// </summary>
		/// <param name="grid">This is a Grid object that is used by this series.</param>
		/// <param name="wrapper">This is a SeriesDrawingGantt object that this marker is associated with.</param>
		/// <param name="axisMap">This is the hashtable that maps axis types to axis objects.</param>
		/// <param name="nthSeries">This is the index of this series.</param>
		/// <param name="totalSeries">This is the total number of multi-bar series that share the gap.</param>
		public SeriesMarker2DGantt (Grid grid, SeriesDrawing wrapper, Hashtable axisMap, int nthSeries, int totalSeries): 
			base (grid, wrapper, axisMap, nthSeries, totalSeries)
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

				// The Gantt bars lie horizontally, so the X axis supplies the bar's vertical
				// position and the Y axis its horizontal extent.
				int startValue = 0, endValue = 0;
				int numPoints;
				
				// calculate the range of data points to render
				CalcDataPointRange (startDataPoint, endDataPoint, out startValue, out endValue, out numPoints);
			  
				// local variables
				PointF pos = new PointF ();
				RectangleF rect = new RectangleF ();

				// The usable gap is shared by every series, and each series gets one slice of it.
				float gapWidth = CalculateUsableGapWidth ();
			
				// calculate appropriate width of each bar based upon the available gap, the amount of 
				// series using it, and the overlap factor
				float relativeWidth = gapWidth / seriesTotal;
				// Example: gap 30 with 3 series gives width 10, and each next series is offset by
				// 10.
				float adjOffset = relativeWidth;	// must be derived and stored separately since relativeWidth may be modified
			  
				// setup the new offset factor
				if (axisX.BarOverlap != 0) {
					// With overlap 50 and 3 series: fLocalGap = 30 / (1 + 2 * 0.5) = 15, offset
					// 7.5, so three 15 wide bars fill exactly 15 + 2 * 7.5 = 30.
					float percentageGap = (float) axisX.BarOverlap;
					//  derive max bar width based on max gap
					float fLocalGap = gapWidth / (1.0f + ((float) (seriesTotal - 1) * (1.0f - percentageGap / 100.0f)));
					// use overlap percentage to detetermine how much to offset next series
					adjOffset = (1.0f - percentageGap / 100.0f) * fLocalGap;
					// max out the width of the entire gap
					relativeWidth = fLocalGap;

				}
					
				// height of each bar is the width derived for this series
				rect.Height = relativeWidth;

				// seriesNumber starts at 1, so the first series sits at the start of the gap, half
				// a gap before the centre line.
				float relativeOffset = -(gapWidth / 2) + (adjOffset * (seriesNumber - 1));
				
				TextPainter.LabelPosition labelLoc = TextPainter.LabelPosition.Right; 
				
				for (int i = 0; i < numPoints; i++) 
				{
				  // list to hold this marker's labels
				  ArrayList labelsList = new ArrayList ();
					
				  // calculate the marker's position
				  float x = 0.0f;

				  // get actual x-values
				  if (seriesDrawing.GetSeries ().HasComponent (SeriesData.SeriesComponent.X) && ((i + startValue) < seriesDrawing.GetSeries ().DataPointCount (SeriesData.SeriesComponent.X))) {
					// X is read only when the series has it and has enough entries for this index;
					// otherwise the index itself is placed.
					x = axisX.TransformPoint ((float) seriesDrawing.GetSeries ().GetValue (SeriesData.SeriesComponent.X, axisX.GetSortedDataPoint (i + startValue)));
				  }
				  else		// x-values are indexes
				  {
					x = axisX.TransformPoint ((float) (i + startValue));
				  }

				  // get point values, if any
				  double xHigh = seriesDrawing.GetSeries ().GetValue (SeriesData.SeriesComponent.High, axisX.GetSortedDataPoint (i + startValue));
				  double xLow = seriesDrawing.GetSeries ().GetValue (SeriesData.SeriesComponent.Low, axisX.GetSortedDataPoint (i + startValue));
				  double xClose = 0;
				  // The Close value is optional and stays 0 when missing or too short, so it never
				  // throws for short data.
				  if (seriesDrawing.GetSeries ().HasComponent (SeriesData.SeriesComponent.Close) && ((i + startValue) < seriesDrawing.GetSeries ().DataPointCount (SeriesData.SeriesComponent.Close))) {
				    xClose = seriesDrawing.GetSeries ().GetValue (SeriesData.SeriesComponent.Close, axisX.GetSortedDataPoint (i + startValue));
				  }


				  // convert point values to screen values
				  float pointHigh = axisY.TransformPoint (xHigh);
				  // Only x, High and Low are tested below; xClose is passed through even if it is
				  // not a number.
				  float pointLow = axisY.TransformPoint (xLow);
			  
				  // make sure the values are valid
				  if (!float.IsInfinity (x) && (!float.IsNaN (x)) 
				  	&& (!float.IsInfinity (pointHigh)) && (!float.IsNaN (pointHigh))
				  	&& (!float.IsInfinity (pointLow)) && (!float.IsNaN (pointLow))) 
				  {
				  	// position and size each marker rectangle
				  	rect.Y = x + relativeOffset;
					  // Width is negative when High is below Low, and the drawing marker receives
					  // the rectangle as it is.
					  rect.X = pointLow;
					  rect.Width = pointHigh - pointLow;

					  // label is rendered at right of end point
					  labelLoc = TextPainter.LabelPosition.Right; 
					  // The label anchor is at the High end of the bar, centred on the row.
					  pos.Y = x;
					  pos.X = pointHigh;
					  
					  // create new marker and add to list of markers to display
					  Marker2DGantt m = new Marker2DGantt (grid, seriesDrawing, axisX.GetSortedDataPoint (i + startValue), pos, rect, labelLoc, labelsList, xClose);
					  // The marker keeps the sorted data point index, which is not always the loop
					  // index.
					  markerList.Add (m);
				  }
				}
			  } 
			  catch (Exception e)
			  {
			     // An exception stops the loop; bars already added are kept.
			     string s = e.Message;
			  }
		}
  }
}

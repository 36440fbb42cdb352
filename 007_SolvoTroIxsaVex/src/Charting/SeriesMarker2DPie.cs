using System; // for Exceptions
using System.Drawing; // for PointF
using System.Collections; // for ArrayList
using System.Windows.Forms; // for PaintEventArgs

namespace SolvoTro.IxsaVex.Charting {
	/// <summary>
	/// This is a marker designed to be used in rendering a pie chart. A pie chart 
	/// is rendered by drawing a pie shape that is proportionally sized in relationship to the 
	/// other pie shapes to indicate magnitude. You must have at least one Y value in order 
	/// to draw a pie.
	/// </summary>
	public class SeriesMarker2DPie : SeriesMarkerPieBase {
		
		/// <summary>
		/// This creates a pie marker object for the given grid and axis map. There should be 
		/// an instance of this marker for every series that wants to use this marker object. 
		/// The pie class is made possible by decoupling marker types from data types, 
		/// axes, and the grid.
		/// </summary>
		/// <param name="grid">This is the grid that the marker is going to map its co-ordinates to.</param>
		/// <param name="wrapper">This is the series drawing object wrapper that holds all of the series properties.</param>
		/// <param name="axisMap">This is a map of axis types to axis objects. The marker will grab any axes it needs.</param>
		public SeriesMarker2DPie (Grid grid, SeriesDrawing wrapper, Hashtable axisMap): 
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

				// totalValues is the number of points in the shown range and sizes both arrays
				// below.
				int startValue = 0, endValue = 0, totalValues = 0;
				
				// determine the range of points to render
				CalcDataPointRange (startDataPoint, endDataPoint, out startValue, out endValue, out totalValues);

				// get the largest explode distance of the slices
				float maxExplode = GetMaxExplodeDistance(startValue, endValue);

				// get maximum pie radius
				int pieRadius =  ((AxisPie) m_axisPie).GetMaxPieRadius();
				// A pie smaller than 2 pixels is not drawn, and no labels are generated either
				// since the base call below is skipped.
				if (pieRadius < 2) {
				  return;
				}
				// get the center point for the pie for use with translations and scaling
				PointF centerPoint = ((AxisPie) m_axisPie).GetCenterPoint();

				// handle the case where the pie size is less than maximum
				float adjRadius = pieRadius * (float)(seriesDrawing.PieSize / 100f);

				// initialize arrays
				float[] values = new float [totalValues];
	  
				// Each percentage is the share of the slice in the shown points only, not in the
				// whole series.
				float[] percentages = new float [totalValues];

				// Negative values count as zero, so they add nothing to the total and get no
				// slice.
				float total = 0;

				// get all the values and the total
				for (int i=0; i<totalValues; i++) {
				  // Example: values 2, 3 and 5 give a total of 10 and slices of 20, 30 and 50
				  // percent, or 72, 108 and 180 degrees.
				  values [i] = (float) seriesDrawing.GetSeries ().GetValue (SeriesData.SeriesComponent.Y, i + startValue);
				  if (values[i] < 0) {
					values[i] = 0;        // protect against negative values as preblematic
				  }
				  total += values [i];
				}
			
				// get the start angle from the pie axis
				float startAngle = (float) ((AxisPie) m_axisPie).GetStartAngle();
				// A total of zero makes every percentage NaN, and the test below then skips every
				// slice.
				float angle = 0;

				for (int i=0; i<totalValues; i++) {
				  // calculate percentage
				  percentages [i] = (values [i] / total) * 100.0f;
				  // calculate required angle
				  angle = (percentages [i] / 100.0f) * (float) 360;

				  // skip if an 'invisible' pie to work around issue with Anti-Aliased lines and 
				  // invisible pies
				  if (angle <= 0 || float.IsNaN (angle)) {
						// A slice of zero or NaN angle is skipped, and the start angle does not
						// move, so the next slice starts in the same place.
						continue;
				  }
				  // Counter clockwise slices move the start angle before the slice is made, so the
				  // slice is drawn from its far end.
				  if (((AxisPie) m_axisPie).Direction == RotationDirection.CounterClockwise) {
						// drawing counter clockwise, so just subtract instead of add to start angle
						startAngle -= angle;
				  }
				  // values to display
				  ArrayList labelsList = new ArrayList ();
				  
				  // The label list must hold the value first and the percentage second, because
				  // index 1 is read back as the percentage text.
				  CreateMarkerLabel (values [i], this.seriesDrawing, this.m_axisPie, labelsList);

				  // format percentage to desired number of decimals
				  CreateMarkerLabel (percentages[i], this.seriesDrawing, this.m_axisPie, labelsList);

				  // append a percent sign to the display
				  string tmpStr = (string) labelsList [1];
				  // This assumes exactly one entry before the percentage; if the value label ever
				  // added nothing, the cast or index would fail into the catch.
				  tmpStr += "%";
				  labelsList [1] = tmpStr;

				  // derive valid start angle from real start angle.	This fudge to
				  // account for the start angle issue with positive and negative angles 
				  // on different sides of 0 
				  float validStartAngle = startAngle;
				  // Only one turn is removed, so a start angle more than one turn out of range
				  // stays out of range.
				  if (validStartAngle < 0.0f) {
						validStartAngle += 360.0f;
				  }
				  else if (validStartAngle >= 360.0f) {
						// Example: a start angle of 370 becomes 10, and one of -30 becomes 330.
						validStartAngle -= 360.0f;
				  }

				  // create a shape for next pie slice
				  Marker2DPie piece = new Marker2DPie (grid, seriesDrawing, i + startValue, centerPoint, 
					  adjRadius, validStartAngle, angle, labelsList, values [i], percentages [i], maxExplode, PieLabelPainter);

				  // add to marker to marker list
				  markerList.Add (piece);

				  // drawing clockwise, so add to start angle
				  if (((AxisPie) m_axisPie).Direction == RotationDirection.Clockwise) {
					// Clockwise slices move the start angle after the slice, so each starts where
					// the last one ended.
					startAngle += angle;
				  }

		  
				}
				// Generate Text labeling drawing objects
				base.GenerateDrawingObjects (startValue, endValue);
			  } 
			  catch (Exception e)
			  {
			     // An exception stops generation; slices already added stay in the list and are
			     // drawn.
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
			  // Exceptions during drawing are swallowed so a failing slice does not stop the chart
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

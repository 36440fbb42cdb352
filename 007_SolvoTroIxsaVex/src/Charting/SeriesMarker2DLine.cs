using System; // for Exceptions
using System.Drawing; // for PointF
using System.Collections; // for ArrayList
using System.Windows.Forms; // for PaintEventArgs
        
namespace SolvoTro.IxsaVex.Charting {

	/// <summary>
	/// This is a marker designed to be used in rendering a line chart. A line chart 
	/// is rendered by drawing a line that connects a series of points with each other. 
	/// The points themselves at not visible in the final rendering. You must have at 
	/// least two points in order to draw a line. If only one point is declared in a 
	/// series, nothing will be rendered.
	/// </summary>
	public class SeriesMarker2DLine : SeriesMarker2DLinear {

		/// <summary>
		/// This creates a line marker object for the given grid and axis map. There should be 
		/// an instance of this marker for every series that wants to use this marker object. 
		/// The outline class is made possible by decoupling marker types from data types, 
		/// axes, and the grid.
		/// </summary>
		/// <param name="grid">This is the grid that the marker is going to map its co-ordinates to.</param>
		/// <param name="wrapper">This is the series drawing object wrapper that holds all of the series properties.</param>
		/// <param name="axisMap">This is a map of axis types to axis objects. The marker will grab any axes it needs.</param>
		public SeriesMarker2DLine (Grid grid, SeriesDrawing wrapper, Hashtable axisMap): 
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
				
				// this holds a reference to the previous line marker
				Marker2DLine prevLineObj = null;

				// get the marker co-ordinate of the base of the y-axis 
				double zeroValue = axisY.GetZeroValue();
				// The zero location is computed once per series and handed to every marker as its
				// base line.
				float zeroLoc = axisY.TransformPoint (zeroValue);
			
				// startValue and numPoints limit the loop to the points currently shown when the
				// chart is zoomed.
				int startValue = 0, endValue = 0;
				int numPoints;
				
				// calculate the range of data points to render
				CalcDataPointRange (startDataPoint, endDataPoint, out startValue, out endValue, out numPoints);
			  
				// render marker points
				
				for (int i = 0; i < numPoints; i++) 
				{

				  // An X label is added only for non ordinal axes, so the Y label is either the
				  // first or the second entry.
				  ArrayList labelsList = new ArrayList ();

				  double dx = 0;
				  double dy = 0;
				  
				  // if x-values are indexes
					if (axisX.AxisMode == PlotModes.AX_ORDINAL) {

				    // take effect of any axis x offset into account
				    pos.X = axisX.TransformPoint ((float)(i + startValue));
					}
					else	// x-values are actual x-values
					{
				    dx = seriesDrawing.GetSeries ().GetValue (SeriesData.SeriesComponent.X, axisX.GetSortedDataPoint (i + startValue));
				    pos.X = axisX.TransformPoint (dx);
				  
				    CreateMarkerLabel (dx, seriesDrawing, axisX, labelsList);
				  }


				  // Y is read through the sorted index so that the line connects points in axis
				  // order.
				  dy = seriesDrawing.GetSeries ().GetValue (SeriesData.SeriesComponent.Y, axisX.GetSortedDataPoint (i + startValue));
				  pos.Y = axisY.TransformPoint (dy);
				  CreateMarkerLabel (dy, seriesDrawing, axisY, labelsList);

				  // make sure that points are valid and in range
				  if (!float.IsInfinity (pos.Y) && (!float.IsNaN (pos.Y)) && 
					  !float.IsInfinity (pos.X) && (!float.IsNaN (pos.X)))
				  {
						// create new marker and add to list of markers to display

						Marker2DLine m = new Marker2DLine (grid, seriesDrawing, axisX.GetSortedDataPoint (i + startValue), 
							pos, prevLineObj, zeroLoc, TextPainter.LabelPosition.Top, labelsList);
						// Each marker links to the last valid one, so a skipped point is bridged
						// by a line between its neighbours rather than breaking it.
						markerList.Add (m);
						prevLineObj = m;
					}
				}
			  } 
			  catch (Exception e)
			  {
			     // An exception stops the loop; segments already added are kept.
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
			  // Exceptions during drawing are swallowed so a failing segment does not stop the
			  // chart from painting.
			  base.Paint (e);
		  }
		  catch (Exception p) 
		  {
			 string s = p.Message;
		  }
		}
  }
}

using System; // for Exceptions
using System.Drawing; // for PointF
using System.Collections; // for ArrayList
using System.Windows.Forms; // for PaintEventArgs

namespace SolvoTro.IxsaVex.Charting {


	// Polar Marker
	/// <summary>
	/// This is a 2D linear marker for the polar chart type. A marker consists of one or 
	/// more Drawing objects that are positioned relative to the grid and axes. This 
	/// particular marker is similar to a line chart except that it connects all the points in 
	/// relation to an angular axis.
	/// </summary>
	public class SeriesMarker2DPolar : SeriesMarker2DLinear {

		// Member Variables
		internal AxisBase axisRadial = null;		// the radial axis
		/// <summary>
		/// Both polar axes come from the axis map and must be present, since every point reads
		/// them.
		/// </summary>
		internal AxisBase axisAngular = null;		// the angular axis

		/// <summary>
		/// This creates a 2D linear marker for the polar chart type.
		/// </summary>
		/// <param name="grid">This is a Grid object that is used by this series.</param>
		/// <param name="wrapper">This is a SeriesDrawingPolar object that this marker is associated with.</param>
		/// <param name="axisMap">This is the hashtable that maps axis types to axis objects.</param>
		public SeriesMarker2DPolar (Grid grid, SeriesDrawing wrapper, Hashtable axisMap): 
			base (grid, wrapper, axisMap)
		{
			// The casts to AxisAngular below require the map entry to be of that type.
			axisRadial = (AxisBase) axisMap [AxisTypes.Radius];
			axisAngular = (AxisBase) axisMap [AxisTypes.Angle];
		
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

				// initialize some variables
				Marker2DPolar mLast = null;
				// pos is reused for each point, so every marker must keep its own copy of the
				// position.
				PointF pos = new PointF ();
				double radiusVal = 0;
				float radiusX = 0.0f;
				double angleVal = 0.0;
				int startValue = 0, endValue = 0;
				int numPoints;
				
				// calculate the range of data points to render
				CalcDataPointRange (startDataPoint, endDataPoint, out startValue, out endValue, out numPoints);
			  
				// render marker points
				for (int i = 0; i < numPoints; i++) 
				{
				  radiusVal = seriesDrawing.GetSeries ().GetValue (SeriesData.SeriesComponent.Radius, i + startValue);
				  // The radial axis gives a length in screen units, and the angular axis below
				  // gives a direction to scale it by.
				  radiusX = axisRadial.TransformPoint (radiusVal);
				  float dx = 0.0f;
				  float dy = 0.0f;
				  // The angular transform returns the direction as two components, dx and dy, for
				  // the given angle.
				  angleVal = seriesDrawing.GetSeries ().GetValue (SeriesData.SeriesComponent.Angle, i + startValue);
				  ((AxisAngular) axisAngular).TransformPoint (angleVal, out dx, out dy);
		  
				  PointF centerPoint = ((AxisAngular) axisAngular).GetCenterPoint ();
				  // Example: centre 100,100, radius 50 and direction 0,-1 give 100,50.
				  pos.X = centerPoint.X + (dx * radiusX);
				  pos.Y = centerPoint.Y + (dy * radiusX);

				  // create internal list for radiuis and angle string representation
				  ArrayList labelsList = new ArrayList ();

				  // The label list holds the radius label first and the angle label second.
				  CreateMarkerLabel (radiusVal, this.seriesDrawing, this.axisRadial, labelsList);
				  CreateMarkerLabel (angleVal, this.seriesDrawing, this.axisAngular, labelsList);
		  
				  // create new marker and add to list of markers to display
				  Marker2DPolar m = new Marker2DPolar (grid, seriesDrawing, i + startValue, pos, mLast, centerPoint, TextPainter.LabelPosition.Top, labelsList);
				  // Polar points are not checked for NaN or infinity, so every point in range gets
				  // a marker.
				  markerList.Add (m);
				  // Each marker links to the one before it so the line connects points in data
				  // order.
				  mLast = m;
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

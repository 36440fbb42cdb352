using System; // for Exceptions
using System.Drawing; // for PointF
using System.Collections; // for ArrayList
using System.Windows.Forms; // for PaintEventArgs

namespace SolvoTro.IxsaVex.Charting {

	// Bubble Marker
	/// <summary>
	/// This is a 2D linear marker for the bubble chart type. A marker consists 
	/// of one or more Drawing objects that are positioned relative to the grid and 
	/// axes. This particular marker is similar to a scatter chart except that each point 
	/// is denoted by a circle whose radius relates to a third data member.
	/// </summary>
	public class SeriesMarker2DBubble : SeriesMarker2DLinear 
	{

		// Member variables
		internal float minRadius = 0; // smallest radius
		/// <summary>
		/// Both bounds start at zero, and CalcRelativeRadius treats equal bounds as a flat range,
		/// so every bubble gets the middle size until SetRadiusRange is called with two different
		/// values.
		/// </summary>
		internal float maxRadius = 0; // largest radius 
	
		/// <summary>
		/// This creates a 2D linear marker for the bubble chart type.
		/// </summary>
		/// <param name="grid">This is a Grid object that is used by this series.</param>
		/// <param name="wrapper">This is a SeriesDrawingBubble object that this marker is associated with.</param>
		/// <param name="axisMap">This is the hashtable that maps axis types to axis objects.</param>
		public SeriesMarker2DBubble (Grid grid, SeriesDrawing wrapper, Hashtable axisMap): 
			base (grid, wrapper, axisMap)
		{
		}

		/// <summary>
		/// This method sets the range of radius values found in the data. This range is 
		/// used to scale the radius of each bubble relative to the spans of the axes. A 
		/// bubble whose radius value equals minRadius gets the smallest size and a bubble 
		/// whose radius value equals maxRadius gets the largest size.
		/// </summary>
		/// <param name="minRadius">This is the smallest radius value in the data.</param>
		/// <param name="maxRadius">This is the largest radius value in the data.</param>
		public void SetRadiusRange (double minRadius, double maxRadius) {
			// The doubles are narrowed to float, so a very large or very precise data range loses
			// digits before it is used to scale radii.
			this.minRadius = (float) minRadius;
			this.maxRadius = (float) maxRadius;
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

				// local space for calculating marker positions
				PointF	pos =  new PointF ();

				// The radius here is already in world units of the axes, not a raw data value,
				// once CalcRelativeRadius has run.
				float radius = 0;
				int startValue = 0, endValue = 0;
				int numPoints;
				
				// calculate the range of data points to render
				CalcDataPointRange (startDataPoint, endDataPoint, out startValue, out endValue, out numPoints);
			  
				// render marker points
				for (int i = 0; i < numPoints; i++) 
				{

				  // convert point value to screen value
				  CalcRelativeRadius (i + startValue, out radius);
			  
					// if x-values are indexes
					if (axisX.AxisMode == PlotModes.AX_ORDINAL) {
					  // take effect of any axis x offset into account
					  pos.X = axisX.TransformPoint (i + startValue);
					}
					else	// x-values are actual x-values
					{
					  // Only this branch reads the X component, so an ordinal axis works for a
					  // series that has no X values at all.
					  double dx = seriesDrawing.GetSeries ().GetValue (SeriesData.SeriesComponent.X, i + startValue);
					  pos.X = axisX.TransformPoint (dx);
					}

					// Y is read at the same unsorted index as X, unlike the line and scatter
					// markers, which go through GetSortedDataPoint.
					double dy = seriesDrawing.GetSeries ().GetValue (SeriesData.SeriesComponent.Y, i + startValue);
				  pos.Y = axisY.TransformPoint (dy);


				  // make sure that points are valid and in range
				  if (!float.IsInfinity (pos.Y) && (!float.IsNaN (pos.Y))
				  	&& (!float.IsInfinity (pos.X)) && (!float.IsNaN (pos.X))
				  	&& (!float.IsInfinity (pos.Y)) && (!float.IsNaN (pos.Y))
				  	&& (!float.IsInfinity (pos.X)) && (!float.IsNaN (pos.X))) 
				  {
					// The label is made from the raw radius value in the data, not from the
					// scaled radius.
					ArrayList labelsList = new ArrayList ();
					CreateMarkerLabel (seriesDrawing.GetSeries ().GetValue (SeriesData.SeriesComponent.Radius, i + startValue), seriesDrawing, axisY, labelsList);
								  
					// create new marker and add to list of markers to display
					Marker2DBubble m = new Marker2DBubble (grid, seriesDrawing, i + startValue, pos, radius, TextPainter.LabelPosition.Center, labelsList);
					// A point whose position is NaN or infinite gets no marker, so markerList can
					// hold fewer entries than numPoints.
					markerList.Add (m);
				  }
				}
			  } 
			  catch (Exception e)
			  {
			     // Any exception ends generation for the rest of the series, but markers already
			     // added stay in markerList and are still drawn.
			     string s = e.Message;
			  }
		}

		/// <summary>
		/// This method calculates a relative radius in terms of percentage within the min and max radius 
		/// that can be assigned to these markers.
		/// </summary>
		/// <param name="i">This is the data point whose radius we will calculate.</param>
		/// <param name="radius">This is the (out) parameter where the resulting radius will be stored.</param>
		public void CalcRelativeRadius (int i, out float radius) 
		{
		  // get the marker's value
		  radius = (float) seriesDrawing.GetSeries ().GetValue (SeriesData.SeriesComponent.Radius, i);
		  
		  // figure out the min and max marker radii
		  float xWorldSpan = Math.Abs (axisX.GetMaxWorldExtent () - axisX.GetMinWorldExtent ());
		  // Example: spans of 100 on X and 40 on Y give minSpan 40, a largest radius of 8 and a
		  // smallest radius of 0.4.
		  float yWorldSpan = Math.Abs (axisY.GetMaxWorldExtent () - axisY.GetMinWorldExtent ());
		  float minSpan = Math.Min (xWorldSpan, yWorldSpan);
		  float maxSpan = 0.20f * minSpan;
		  float minSpan2 = 0.05f * (maxSpan);
		  
		  // range protection
		  if (minRadius == maxRadius) {
			// With the example spans this gives 0.4 + 7.6 * 0.5 = 4.2.
			radius = minSpan2 + (maxSpan - minSpan2) * 0.5f;
			return;
		  }

		  // calc value
		  radius = minSpan2 + (maxSpan - minSpan2) * ((radius - minRadius) / (maxRadius - minRadius));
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
		     // Exceptions during drawing are swallowed, so one failing marker cannot stop the rest
		     // of the chart from painting.
		     base.Paint (e);
		  }
		  catch (Exception p)
		  {
			 string s = p.Message;
		  }
	}
  }
}

using System; // for Exceptions
using System.Drawing; // for Graphics and Pen
using System.Drawing.Drawing2D; // for GraphicsPath
using System.Collections; // for ArrayList
using System.Windows.Forms; // for PaintEventArgs

namespace SolvoTro.IxsaVex.Charting {
  	/// <summary>
  	/// This is a marker designed to be used in rendering a radar chart. A radar chart 
  	/// is rendered by drawing a line that connects a series of points with each other. 
	/// A radar chart is similar to a line chart except that it links up multiple different radial axes.
  	/// </summary>
	public class SeriesMarker2DRadar : SeriesMarkerBase {

		// Member variables
		internal AxisRadar					axisRadar = null;	// Radar axis. This holds the list of axes
		/// <summary>
		/// The path is filled before markers are drawn, so the fill lies under the lines and
		/// points.
		/// </summary>
		internal GraphicsPath seriesArea = new GraphicsPath ();	  // holds the path under the curve



		// Class Methods

	  	/// <summary>
	  	/// This creates a radar marker object for the given grid, axis map, and index. There should be 
	  	/// an instance of this marker for every series that wants to use this marker object. 
	  	/// The radar class is made possible by decoupling marker types from data types, 
	  	/// axes, and the grid.
	  	/// </summary>
	  	/// <param name="grid">This is the grid that the marker is going to map its co-ordinates to.</param>
	  	/// <param name="wrapper">This is the series drawing object wrapper that holds all of the series properties.</param>
		/// <param name="axisMap">This is a map of axis types to axis objects. The marker will grab any axes it needs.</param>
	  	public SeriesMarker2DRadar (Grid grid, SeriesDrawing wrapper, Hashtable axisMap): 
			base (grid, wrapper)
	  	{  
			// The radar axis must be in the map with that type or the cast here throws.
			axisRadar = (AxisRadar) axisMap [AxisTypes.Radar];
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

			// The fill is drawn only when enabled, and the same path is drawn empty otherwise.
			if (seriesDrawing.RadarFillEnabled) {
				seriesDrawing.MarkerFill.FillPath (e, seriesArea);
			}

			base.Paint (e);
		}
		catch (Exception p) 
		{
			 // Exceptions during drawing are swallowed so a failure does not stop the chart from
			 // painting.
			 string s = p.Message; 
		}

	  }
  }
}

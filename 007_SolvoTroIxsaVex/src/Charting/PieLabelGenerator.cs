using System.Drawing;
using System.Collections;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// A base class for generating the pie chart labels and line points
	/// </summary>
	internal class PieLabelGenerator
	{
		/// <summary>
		/// ArrayList of MarkerPies 
		/// </summary>
		protected ArrayList m_markerList;
		/// <summary>
		/// This is a maximum rectangle that the pie chart can be drawn into
		/// </summary>
		protected RectangleF m_maxBoundingRect;

		/// <summary>
		/// The grid
		/// </summary>
		protected Grid m_grid;

		/// <summary>
		/// The series drawing object that contains information about the Pie settings
		/// </summary>
		protected SeriesDrawing m_seriesDrawing;

		/// <summary>
		/// Constructor for PieLabelGenerator
		/// </summary>
		/// <param name="markerList"></param>
		/// <param name="maxBoundingRect"></param>
		/// <param name="grid"></param>
		/// <param name="seriesDrawing"></param>
		public PieLabelGenerator( ArrayList markerList, 
								  RectangleF maxBoundingRect, 
								  Grid grid, 
								  SeriesDrawing seriesDrawing)
		{
			m_markerList = markerList;
			m_maxBoundingRect = maxBoundingRect;
			m_grid = grid;
			m_seriesDrawing = seriesDrawing;
		}				

		protected virtual void GenerateLabelLinePoints()
		{}

		protected virtual void GenerateLabelPoint()
		{}


		/// <summary>
		/// This is a hook that runs first, so subclasses can build shared layout state before any
		/// points are made.
		/// </summary>
		protected virtual void PrepareForLabelGeneration()
		{}

		/// <summary>
		/// Generates the label location for the each pie slice.
		/// </summary>
		public void Generate() 
		{
			PrepareForLabelGeneration();
			GenerateLabelPoint();
			GenerateLabelLinePoints();
		}

	}
}

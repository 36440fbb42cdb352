/*
 * Stacked area variant that stores its position among the stacked series and the series count,
 * paints through its parent and reports itself as not floating.
 */
using System;

namespace SolvoTro.IxsaVex.Charting
{
	public class SeriesMarker2DAreaStacked : SeriesMarker2DArea
	{
		internal int seriesNumber;
		internal int seriesTotal;

		public SeriesMarker2DAreaStacked(Grid grid, SeriesDrawing wrapper, System.Collections.Hashtable axisMap,
			int nthSeries, int totalSeries)
			: base(grid, wrapper, axisMap)
		{
			this.seriesNumber = nthSeries;
			this.seriesTotal = totalSeries;
		}

		/// <summary>
		/// Left empty, so this class adds nothing to markerList.
		/// </summary>
		public override void GenerateDrawingObjects(int startDataPoint, int endDataPoint)
		{
		}

		public override void Paint(System.Windows.Forms.PaintEventArgs e)
		{
			try
			{
				base.Paint(e);
			}
			catch(Exception)
			{
			}
		}

		protected virtual bool IsFloating()
		{
			return false;
		}

	}
}

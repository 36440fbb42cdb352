/*
 * Percent-stacked area series built on the stacked area class. Painting goes through the parent,
 * and its GenerateDrawingObjects override is empty, so it creates no markers itself.
 */
using System;

namespace SolvoTro.IxsaVex.Charting
{
	public class SeriesMarker2DAreaStackedPercent : SeriesMarker2DAreaStacked
	{
		public SeriesMarker2DAreaStackedPercent(Grid grid, SeriesDrawing wrapper, System.Collections.Hashtable axisMap,
			int nthSeries, int totalSeries) :
			base(grid, wrapper, axisMap, nthSeries, totalSeries)
		{
		}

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
	}
}

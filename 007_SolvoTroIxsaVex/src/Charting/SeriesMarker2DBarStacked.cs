/*
 * Stacked bar series base that keeps the clustered bar's position fields but creates no markers of
 * its own, paints through its parent and reports itself as not floating.
 */
using System;

namespace SolvoTro.IxsaVex.Charting
{
	public class SeriesMarker2DBarStacked : SeriesMarker2DBar
	{
		public SeriesMarker2DBarStacked(Grid grid, SeriesDrawing wrapper, System.Collections.Hashtable axisMap,
			int nthSeries, int totalSeries) : 
			base(grid, wrapper, axisMap, nthSeries, totalSeries)
		{
		}

		public override void GenerateDrawingObjects(
			int startDataPoint, int endDataPoint)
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

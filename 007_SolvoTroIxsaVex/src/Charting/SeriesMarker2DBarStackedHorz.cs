/*
 * Horizontal stacked bar series. It derives from the vertical stacked class rather than from
 * SeriesMarker2DBarHorz, creates no markers in GenerateDrawingObjects, paints through its parent
 * and is not floating.
 */
using System;

namespace SolvoTro.IxsaVex.Charting
{
	public class SeriesMarker2DBarStackedHorz : SeriesMarker2DBarStacked
	{
		public SeriesMarker2DBarStackedHorz(Grid grid, SeriesDrawing wrapper, System.Collections.Hashtable axisMap,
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

		protected override bool IsFloating()
		{
			return false;
		}
	}
}

/*
 * Floating form of the stacked vertical bar series; painting is inherited, and the only change is
 * that IsFloating returns true.
 */
using System;

namespace SolvoTro.IxsaVex.Charting
{
	public class SeriesMarker2DBarStackedFloating : SeriesMarker2DBarStacked
	{
		public SeriesMarker2DBarStackedFloating(Grid grid, SeriesDrawing wrapper, System.Collections.Hashtable axisMap,
			int nthSeries, int totalSeries) : 
			base(grid, wrapper, axisMap, nthSeries, totalSeries)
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
			return true;
		}
	}
}

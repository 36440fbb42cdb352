/*
 * Floating form of the horizontal stacked bar series, derived from SeriesMarker2DBarStackedHorz;
 * painting is inherited and IsFloating returns true.
 */
using System;

namespace SolvoTro.IxsaVex.Charting
{
	public class SeriesMarker2DBarStackedFloatingHorz : SeriesMarker2DBarStackedHorz
	{
		public SeriesMarker2DBarStackedFloatingHorz(Grid grid, SeriesDrawing wrapper, System.Collections.Hashtable axisMap,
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

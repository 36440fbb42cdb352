/*
 * Resolves the X and Y axes that a 2D series plots against. AxisTypeListHelper is tried first; if
 * it fails, the primary or prime axis is taken from axisMap according to the series' MapTo flags.
 */
using System.Collections;

namespace SolvoTro.IxsaVex.Charting
{
	public class SeriesMarker2DLinear : SeriesMarkerBase
	{
		internal AxisX axisX=null;
		internal AxisY axisY=null;

		public SeriesMarker2DLinear(Grid grid, SeriesDrawing wrapper,
			Hashtable axisMap):base(grid,wrapper)
		{
			AxisTypeListHelper axisXYHelper = new AxisTypeListHelper();
			bool success = axisXYHelper.MappingToXList(ref axisX, seriesDrawing, grid);
			if(success == false)
			{
				if(seriesDrawing.MapToXPrime == true)
				{
					// A missing key makes the Hashtable return null, leaving the axis unset.
					axisX = (AxisX) axisMap[AxisTypes.XPrime];
				}
				else
				{
					axisX = (AxisX) axisMap[AxisTypes.X];
				}
			}

			success = axisXYHelper.MappingToYList(ref axisY, seriesDrawing, grid);
			if(success == false)
			{
				if(seriesDrawing.MapToYPrime == true)
				{
					axisY = (AxisY) axisMap[AxisTypes.YPrime];
				}
				else
				{
					axisY = (AxisY) axisMap[AxisTypes.Y];
				}
			}
		}
	}
}

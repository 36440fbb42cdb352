/*
 * Horizontal form of the percent-stacked bar: each call to GeneratePercentBarMarker adds one
 * segment placed to the right of the running total along screen X.
 */
using System;
using System.Collections;
using System.Drawing;

namespace SolvoTro.IxsaVex.Charting
{
	public class SeriesMarker2DBarStackedPercentHorz : SeriesMarker2DBarStackedPercent
	{
		public SeriesMarker2DBarStackedPercentHorz(Grid grid, SeriesDrawing wrapper, System.Collections.Hashtable axisMap,
			int nthSeries, int totalSeries) : 
			base(grid, wrapper, axisMap, nthSeries, totalSeries)
		{

		}

		public override void GenerateDrawingObjects(int startDataPoint, int endDataPoint)
		{
		}

		public override void GeneratePercentBarMarker(int dataPointOneBased, double seriesPercentage, double accumTotalPercent)
		{
			if(seriesPercentage <= 0.0)
			{
				return;
			}

			try
			{
				PointF tempElem = new PointF();
				RectangleF tempRect = new RectangleF();
				double axisOneZero = axisY.GetZeroValue();
				float axisOneZeroTrans = axisY.TransformPoint(axisOneZero);
				ArrayList markerLabelData = new ArrayList();

				float usableWidth = this.CalculateUsableGapWidth();
				float xOffset = -(usableWidth/2);

				tempRect.Height = usableWidth;

				tempElem.Y = axisX.TransformPoint(dataPointOneBased);
				float prevTrans = axisY.TransformPoint(seriesPercentage);
				// Unlike the vertical form, the raw percentage is stored as the label data rather
				// than a formatted string.
				markerLabelData.Add(seriesPercentage);
				float curTrans = axisY.TransformPoint(accumTotalPercent);

				float xWidth1 = prevTrans - axisOneZeroTrans;
				float xWidth2 = curTrans - axisOneZeroTrans;

				// Example: with the zero line at 100 and 2.5 units per percent, a share of 20 and
				// a total of 30 give widths of 50 and 75, so the segment runs from 175 to 225.
				tempElem.X = axisOneZeroTrans + xWidth2 + xWidth1;

				tempRect.Y = tempElem.Y + xOffset;
				tempRect.X = tempElem.X - xWidth1;
				tempRect.Width = xWidth1;
					
				// Also unlike the vertical form, the index is passed as given rather than through
				// GetSortedDataPoint.
				Marker2DBar elem = new Marker2DBar(
					grid, seriesDrawing, 
					dataPointOneBased, 
					tempElem, 
					tempRect, 
					TextPainter.LabelPosition.Center,
					markerLabelData);
                    
				this.markerList.Add(elem);
			}
			catch(Exception)
			{
			}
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

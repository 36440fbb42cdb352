/*
 * Builds one segment of a 100 percent stacked vertical bar at a time. GeneratePercentBarMarker is
 * called for a data point with this series' share and the running total, and places a full-width
 * segment on top of that total.
 */
using System;
using System.Collections;
using System.Drawing;

namespace SolvoTro.IxsaVex.Charting
{
	public class SeriesMarker2DBarStackedPercent : SeriesMarker2DBarStacked
	{
		public SeriesMarker2DBarStackedPercent(Grid grid, SeriesDrawing wrapper, System.Collections.Hashtable axisMap,
			int nthSeries, int totalSeries) : 
			base(grid, wrapper, axisMap, nthSeries, totalSeries)
		{
		}

		public override void GenerateDrawingObjects(
			int startDataPoint, int endDataPoint)
		{
		}

		public virtual void GeneratePercentBarMarker(int dataPointOneBased, double seriesPercentage, double accumTotalPercent)
		{
			// A zero or negative share adds no segment.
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

				// Percent segments fill the whole usable width, centred on the point, whatever the
				// series count.
				tempRect.Width = usableWidth;

				tempElem.X = axisX.TransformPoint(dataPointOneBased);
				float prevTrans = axisY.TransformPoint(seriesPercentage);
				this.CreateMarkerLabel(seriesPercentage, seriesDrawing, axisY, markerLabelData);
				float curTrans = axisY.TransformPoint(accumTotalPercent);

				float yHeight1 = axisOneZeroTrans - prevTrans;
				float yHeight2 = axisOneZeroTrans - curTrans;

				// Example: with the zero line at 300 and an axis of 2.5 units per percent, a share
				// of 20 and a total of 30 give heights of 50 and 75, so the segment spans 175 to
				// 225, just above the first 30 percent.
				tempElem.Y = axisOneZeroTrans - yHeight2 - yHeight1;

				tempRect.X = tempElem.X + xOffset;
				tempRect.Y = tempElem.Y;
				tempRect.Height = yHeight1;
					
				Marker2DBar elem = new Marker2DBar(
					grid, seriesDrawing, 
					axisX.GetSortedDataPoint(dataPointOneBased), 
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

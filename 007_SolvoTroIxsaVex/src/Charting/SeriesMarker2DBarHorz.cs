/*
 * Horizontal counterpart of the clustered bar series, using the same slot and overlap arithmetic
 * as its parent. Here the X axis places bars vertically, and the Y axis value sets how far each
 * bar reaches horizontally from the zero line. Each placed point still becomes a Marker2DBar in
 * markerList.
 */
using System;
using System.Collections;
using System.Drawing;

namespace SolvoTro.IxsaVex.Charting
{
	public class SeriesMarker2DBarHorz : SeriesMarker2DBar
	{
		public SeriesMarker2DBarHorz(Grid grid, SeriesDrawing wrapper, System.Collections.Hashtable axisMap,
			int nthSeries, int totalSeries) : 
			base(grid, wrapper, axisMap, nthSeries, totalSeries)
		{
		}

		public override void GenerateDrawingObjects(
			int startDataPoint, int endDataPoint)
		{
			try
			{
				int startAt;
				int endAt;
				int totalPoints;
				CalcDataPointRange(startDataPoint, endDataPoint, 
					out startAt, out endAt, out totalPoints);
		
				PointF tempElem = new PointF();
				RectangleF tempRect = new RectangleF();
				double axisOneZero = axisY.GetZeroValue();
				float axisOneZeroTrans = axisY.TransformPoint(axisOneZero);

				float usableWidth = this.CalculateUsableGapWidth();
				float barWidth = usableWidth/seriesTotal;
				float barGap = barWidth;

				// If bars overlap, we increase the bar width
				// and scale back the gaps between the bars.
				if(axisX.BarOverlap != 0)
				{
					float overlapPct = axisX.BarOverlap;
					float newBarWidth = usableWidth/(1.0f+(seriesTotal-1)*(1.0f-overlapPct/100.0f));
					barGap = (1.0f-overlapPct/100.0f)*newBarWidth;
					barWidth = newBarWidth;
				}

				// The computed bar thickness goes into Height, since the bars lie along the screen
				// X direction.
				tempRect.Height = barWidth;

				// Figure out the 0-based index of this series in the drawing.
				float xOffset = -(usableWidth/2) + barGap*(seriesNumber-1); 

				TextPainter.LabelPosition labelPosition = TextPainter.LabelPosition.Right;

				for(int i=0; i<totalPoints; i++)
				{					
					ArrayList markerLabelData = new ArrayList();

					if(axisX.AxisMode == AxisMode.Simple) 
					{
						// Simple X Axis, set the Y based on the chart point index.
						tempElem.Y = axisX.TransformPoint((float)(i + startAt));
					} 
					else 
					{
						double x = seriesDrawing.GetSeries().GetValue(SeriesData.SeriesComponent.X, axisX.GetSortedDataPoint(i+startAt));
						tempElem.Y = axisX.TransformPoint(x);
						this.CreateMarkerLabel(x, seriesDrawing, axisX, markerLabelData);
					}
					
					double y = seriesDrawing.GetSeries().GetValue(SeriesData.SeriesComponent.Y, 
						axisX.GetSortedDataPoint(i+startAt));
					// The value maps to screen X through the Y axis.
					tempElem.X = axisY.TransformPoint(y);
					this.CreateMarkerLabel(y, seriesDrawing, axisY, markerLabelData);

					if(float.IsInfinity(tempElem.Y) ||
						float.IsNaN(tempElem.Y) ||
						float.IsInfinity(tempElem.X) ||
						float.IsNaN(tempElem.X))
					{
						// Points whose mapped position is infinite or NaN get no bar.
						continue;
					}

					if(axisX.AxisMode == AxisMode.Simple) 
					{
						// The slot offset moves the bar along screen Y.
						tempRect.Y = tempElem.Y + xOffset;
					} 
					else
					{
						// Outside Simple mode, the bar is a fixed 20 tall, centred on the point.
						tempRect.Y = tempElem.Y - 10.0f;
						tempRect.Height = 20.0f;
					}

					// Strict less-than: a value exactly on the zero line takes the else branch,
					// giving a width of 0 and a Right label, whereas the vertical bar puts such a
					// point in its Top case.
					if(tempElem.X < axisOneZeroTrans)
					{
						tempRect.X = tempElem.X;
						tempRect.Width = axisOneZeroTrans - tempElem.X;
						labelPosition = TextPainter.LabelPosition.Left;
					}
					else
					{
						tempRect.Width = tempElem.X - axisOneZeroTrans;
						tempRect.X = tempElem.X - tempRect.Width;
						labelPosition = TextPainter.LabelPosition.Right;
					}
                    
					Marker2DBar elem = new Marker2DBar(
						grid, seriesDrawing, 
						axisX.GetSortedDataPoint(i+startAt), 
						tempElem, 
						tempRect, 
						labelPosition,
						markerLabelData);
                    
					this.markerList.Add(elem);
        
				}
			}
			catch(Exception)
			{
			}
		}
	}
}

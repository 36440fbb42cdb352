/*
 * Lays out one series of a clustered vertical bar chart. For each data point in the requested
 * range, it maps the X position and the Y value to screen space. It then builds a bar rectangle
 * running from the value to the Y axis zero line and adds a Marker2DBar to markerList for the base
 * class to paint. The width of an X interval, minus the configured gap, is split among all series,
 * and seriesNumber picks this series' slot in it.
 */
using System;
using System.Collections;
using System.Drawing;

namespace SolvoTro.IxsaVex.Charting
{
	public class SeriesMarker2DBar : SeriesMarker2DLinear
	{
		internal int seriesNumber;
		internal int seriesTotal;

		public SeriesMarker2DBar(Grid grid, SeriesDrawing wrapper, System.Collections.Hashtable axisMap,
			int nthSeries, int totalSeries) : 
			base(grid,wrapper, axisMap)
		{
			this.seriesNumber = nthSeries;
			this.seriesTotal = totalSeries;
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
				// Example: an interval span of 100 with a 20 percent gap leaves 80, so 4 series
				// get bars 20 wide, each starting 20 after the previous one.
				float barWidth = usableWidth/seriesTotal;
				float barGap = barWidth;

				// If bars overlap, we increase the bar width
				// and scale back the gaps between the bars.
				if(axisX.BarOverlap != 0)
				{
					float overlapPct = axisX.BarOverlap;
					// With overlap, the bars must still fill the width while each step covers only
					// (1 - overlap) of a bar: 80 wide, 4 series and 50 percent overlap give 80 /
					// 2.5 = 32 wide bars stepping 16.
					float newBarWidth = usableWidth/(1.0f+(seriesTotal-1)*(1.0f-overlapPct/100.0f));
					barGap = (1.0f-overlapPct/100.0f)*newBarWidth;
					barWidth = newBarWidth;
				}

				tempRect.Width = barWidth;

				// Figure out the 0-based index of this series in the drawing.
				float xOffset = -(usableWidth/2) + barGap*(seriesNumber-1); 

				TextPainter.LabelPosition labelPosition = TextPainter.LabelPosition.Top;

				for(int i=0; i<totalPoints; i++)
				{					
					ArrayList markerLabelData = new ArrayList();

					if(axisX.AxisMode == AxisMode.Simple) 
					{
						// Simple X Axis, set the X based on the chart point index.
						tempElem.X = axisX.TransformPoint((float)(i + startAt));
					} 
					else 
					{
						double x = seriesDrawing.GetSeries().GetValue(SeriesData.SeriesComponent.X, axisX.GetSortedDataPoint(i+startAt));
						tempElem.X = axisX.TransformPoint(x);
						this.CreateMarkerLabel(x, seriesDrawing, axisX, markerLabelData);
					}
					
					double y = seriesDrawing.GetSeries().GetValue(SeriesData.SeriesComponent.Y, 
						axisX.GetSortedDataPoint(i+startAt));
					tempElem.Y = axisY.TransformPoint(y);
					// Label texts are appended X first, then Y, and are dropped along with the
					// point if it can't be placed.
					this.CreateMarkerLabel(y, seriesDrawing, axisY, markerLabelData);

					if(float.IsInfinity(tempElem.Y) ||
						float.IsNaN(tempElem.Y) ||
						float.IsInfinity(tempElem.X) ||
						float.IsNaN(tempElem.X))
					{
						continue;
					}

					if(axisX.AxisMode == AxisMode.Simple) 
					{
						tempRect.X = tempElem.X + xOffset;
					} 
					else
					{
						// Outside Simple mode, bars ignore the series slot and are a fixed 20
						// wide, centred on the point.
						tempRect.X = tempElem.X - 10.0f;
						tempRect.Width = 20.0f;
					}

					// Screen Y grows downward. A point at or above the zero line spans from the
					// value down to it with the label on top; one below spans from the zero line
					// down to the value.
					if(tempElem.Y <= axisOneZeroTrans)
					{
						tempRect.Y = tempElem.Y;
						tempRect.Height = axisOneZeroTrans - tempElem.Y;
						labelPosition = TextPainter.LabelPosition.Top;
					}
					else
					{
						tempRect.Height = tempElem.Y - axisOneZeroTrans;
						tempRect.Y = tempElem.Y - tempRect.Height;
						labelPosition = TextPainter.LabelPosition.Bottom;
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

		/// <summary>
		/// Returns 0 if reading the axis settings throws.
		/// </summary>
		protected float CalculateUsableGapWidth()
		{
			float usableWidth = 0.0f;

			try
			{
				float gapPcnt = axisX.BarGap/100.0f;
				float gapWidth = axisX.IntervalSpan * gapPcnt;
				usableWidth = axisX.IntervalSpan - gapWidth;
			}
			catch(Exception)
			{
			}

			return usableWidth;
		}
	}
}

// The series shapes that depend on the other series of the chart: stacked, floating and percent bars
// and areas, the area under a line, and the radar polygon. The series marker classes of these types
// build nothing themselves (their GenerateDrawingObjects are empty); the chart type builds them here
// once all series markers exist.
using System;
using System.Collections;
using System.Drawing;
using System.Drawing.Drawing2D;
using SolvoTro.IxsaVex.SeriesData;

namespace SolvoTro.IxsaVex.Charting
{
	public partial class ChartTypeBase
	{
		/// <summary>The running sums of one stack kind (bars or areas) per data point, above and below zero.</summary>
		private class Stack
		{
			internal Hashtable positive = new Hashtable(), negative = new Hashtable(), total = new Hashtable();

			internal double Get(Hashtable sums, int i)
			{
				return sums[i] == null ? 0.0 : (double)sums[i];
			}
		}

		private bool IsFloating()
		{
			switch (chartType)
			{
				case ChartType.AreaStackedFloating2D: case ChartType.BarStackedFloating2D: case ChartType.BarStackedFloating2DHorizontal:
				case ChartType.BarStackedFloating3D: case ChartType.BarStackedFloating3DHorizontal:
					return true;
				default:
					return false;
			}
		}

		/// <summary>Builds the shapes of the series markers that depend on the other series.</summary>
		internal void GenerateDependentGeometry(ArrayList seriesMarkers, int startDataPoint, int endDataPoint)
		{
			Stack bars = new Stack(), areas = new Stack();
			// the percent types need the total of each data point over all series first
			foreach (SeriesMarkerBase marker in seriesMarkers)
			{
				Stack stack = marker is SeriesMarker2DBarStacked ? bars : marker is SeriesMarker2DAreaStacked ? areas : null;
				if (stack == null)
					continue;
				Series series = marker.seriesDrawing.GetSeries();
				for (int i = 0; i < marker.seriesDrawing.MaxDataPoints; i++)
					stack.total[i] = stack.Get(stack.total, i) + Math.Abs(series.GetValue(SeriesComponent.Y, i));
			}
			bool first = true;
			foreach (SeriesMarkerBase marker in seriesMarkers)
			{
				if (marker is SeriesMarker2DBarStacked)
					GenerateStackedBars((SeriesMarker2DBarStacked)marker, bars, startDataPoint, endDataPoint, first && IsFloating());
				else if (marker is SeriesMarker2DArea)
					GenerateArea((SeriesMarker2DArea)marker, marker is SeriesMarker2DAreaStacked ? areas : null, startDataPoint, endDataPoint, first && IsFloating());
				else if (marker is SeriesMarker2DRadar)
					GenerateRadar((SeriesMarker2DRadar)marker, startDataPoint, endDataPoint);
				else
					continue;
				first = false;
			}
		}

		/// <summary>The position of the data point along the X axis: its index on a category axis, else its X value.</summary>
		private static float XPosition(SeriesMarker2DLinear marker, int i)
		{
			if (marker.axisX.AxisMode == PlotModes.AX_ORDINAL || !marker.seriesDrawing.GetSeries().HasComponent(SeriesComponent.X))
				return marker.axisX.TransformPoint((float)i);
			return marker.axisX.TransformPoint(marker.seriesDrawing.GetSeries().GetValue(SeriesComponent.X, marker.axisX.GetSortedDataPoint(i)));
		}

		/// <summary>The part of the stack the value takes at the point: from (base) to (top), in percent of the
		/// point's total for the percent types. Adds it to the stack.</summary>
		private void StackValue(Stack stack, int i, double value, out double bottom, out double top)
		{
			if (IsPercent())
			{
				double total = stack.Get(stack.total, i);
				value = total > 0 ? 100.0 * value / total : 0;
			}
			Hashtable sums = value >= 0 ? stack.positive : stack.negative;
			bottom = stack.Get(sums, i);
			top = bottom + value;
			sums[i] = top;
		}

		private void GenerateStackedBars(SeriesMarker2DBarStacked marker, Stack stack, int startDataPoint, int endDataPoint, bool floatingBase)
		{
			int startAt, endAt, total;
			marker.CalcDataPointRange(startDataPoint, endDataPoint, out startAt, out endAt, out total);
			Series series = marker.seriesDrawing.GetSeries();
			AxisX axisX = marker.axisX;
			AxisY axisY = marker.axisY;
			float width = axisX.IntervalSpan * (1f - axisX.BarGap / 100f);
			bool horizontal = marker is SeriesMarker2DBarStackedHorz || marker is SeriesMarker2DBarStackedFloatingHorz || marker is SeriesMarker2DBarStackedPercentHorz;
			for (int i = startAt; i <= endAt; i++)
			{
				int dp = axisX.GetSortedDataPoint(i);
				double value = series.GetValue(SeriesComponent.Y, dp), bottom, top;
				StackValue(stack, i, value, out bottom, out top);
				if (floatingBase || !series.HasValue(SeriesComponent.Y, dp))
					continue;
				if (marker is SeriesMarker2DBarStackedPercent)
				{
					((SeriesMarker2DBarStackedPercent)marker).GeneratePercentBarMarker(i, top - bottom, bottom);
					continue;
				}
				float c = XPosition(marker, i), v1 = axisY.TransformPoint(bottom), v2 = axisY.TransformPoint(top);
				if (float.IsNaN(c) || float.IsNaN(v1) || float.IsNaN(v2) || float.IsInfinity(c) || float.IsInfinity(v1) || float.IsInfinity(v2))
					continue;
				ArrayList labels = new ArrayList();
				labels.Add(value.ToString(axisY.LabelFormatMask == null ? "G" : axisY.LabelFormatMask));
				RectangleF rect;
				PointF point;
				if (horizontal)
				{
					rect = new RectangleF(Math.Min(v1, v2), c - width / 2, Math.Abs(v2 - v1), width);
					point = new PointF(v2, c);
				}
				else
				{
					rect = new RectangleF(c - width / 2, Math.Min(v1, v2), width, Math.Abs(v2 - v1));
					point = new PointF(c, v2);
				}
				marker.markerList.Add(new Marker2DBar(marker.grid, marker.seriesDrawing, dp, point, rect, TextPainter.LabelPosition.Center, labels));
			}
		}

		/// <summary>The area of a series between its values and zero, or between the stack below it and its
		/// top; a line marker at each point for the line, symbols and labels.</summary>
		private void GenerateArea(SeriesMarker2DArea marker, Stack stack, int startDataPoint, int endDataPoint, bool floatingBase)
		{
			int startAt, endAt, total;
			marker.CalcDataPointRange(startDataPoint, endDataPoint, out startAt, out endAt, out total);
			Series series = marker.seriesDrawing.GetSeries();
			AxisY axisY = marker.axisY;
			float zero = axisY.TransformPoint(axisY.GetZeroValue());
			ArrayList tops = new ArrayList(), bottoms = new ArrayList();
			Marker2DLine prev = null;
			for (int i = startAt; i <= endAt; i++)
			{
				int dp = marker.axisX.GetSortedDataPoint(i);
				double value = series.GetValue(SeriesComponent.Y, dp), bottom = 0, top = value;
				if (stack != null)
					StackValue(stack, i, value, out bottom, out top);
				float x = XPosition(marker, i), yTop = axisY.TransformPoint(top), yBottom = stack == null ? zero : axisY.TransformPoint(bottom);
				if (float.IsNaN(x) || float.IsNaN(yTop) || float.IsNaN(yBottom) || float.IsInfinity(x) || float.IsInfinity(yTop) || float.IsInfinity(yBottom))
					continue;
				tops.Add(new PointF(x, yTop));
				bottoms.Insert(0, new PointF(x, yBottom));
				ArrayList labels = new ArrayList();
				labels.Add(value.ToString(axisY.LabelFormatMask == null ? "G" : axisY.LabelFormatMask));
				Marker2DLine line = new Marker2DLine(marker.grid, marker.seriesDrawing, dp, new PointF(x, yTop), prev, yBottom, TextPainter.LabelPosition.Top, labels);
				if (!floatingBase)
					marker.markerList.Add(line);
				prev = line;
			}
			marker.seriesArea.Reset();
			if (floatingBase || tops.Count < 2)
				return;
			tops.AddRange(bottoms);
			marker.seriesArea.AddPolygon((PointF[])tops.ToArray(typeof(PointF)));
		}

		/// <summary>The radar polygon: one point per spoke at the value of the data point, closed back to the first.</summary>
		private void GenerateRadar(SeriesMarker2DRadar marker, int startDataPoint, int endDataPoint)
		{
			int startAt, endAt, total;
			marker.CalcDataPointRange(startDataPoint, endDataPoint, out startAt, out endAt, out total);
			Series series = marker.seriesDrawing.GetSeries();
			AxisRadar axis = marker.axisRadar;
			ArrayList points = new ArrayList();
			Marker2DLine prev = null;
			for (int i = startAt; i <= endAt && i < axis.spokeTotal; i++)
			{
				if (!series.HasValue(SeriesComponent.Y, i))
					continue;
				double value = series.GetValue(SeriesComponent.Y, i);
				PointF p = axis.TransformRadialPoint(i, value);
				if (float.IsNaN(p.X) || float.IsNaN(p.Y) || float.IsInfinity(p.X) || float.IsInfinity(p.Y))
					continue;
				ArrayList labels = new ArrayList();
				labels.Add(value.ToString(axis.LabelFormatMask == null ? "G" : axis.LabelFormatMask));
				prev = new Marker2DRadar(marker.grid, marker.seriesDrawing, i, p, prev, axis.originWorldPoint, TextPainter.LabelPosition.Top, labels);
				marker.markerList.Add(prev);
				points.Add(p);
			}
			marker.seriesArea.Reset();
			if (points.Count < 3)
				return;
			((Marker2DLine)marker.markerList[0]).prev = prev;
			marker.seriesArea.AddPolygon((PointF[])points.ToArray(typeof(PointF)));
		}
	}
}

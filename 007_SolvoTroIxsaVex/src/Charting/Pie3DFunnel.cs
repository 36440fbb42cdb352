// The series markers of the 3D pie (its slices
// are Marker3DPie) and the funnel (its sections are MarkerFunnel). There is no 3D engine: the 3D pie is
// an ellipse with a side of the series' thickness, drawn back to front.
using System;
using System.Collections;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;
using SolvoTro.IxsaVex.SeriesData;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>A 3D pie: the 2D pie's slices, labels and explode, each slice given a side.</summary>
	public class SeriesMarker3DPie : SeriesMarker2DPie
	{
		public SeriesMarker3DPie(Grid grid, SeriesDrawing wrapper, Hashtable axisMap)
			: base(grid, wrapper, axisMap)
		{
		}

		public override void GenerateDrawingObjects(int startDataPoint, int endDataPoint)
		{
			base.GenerateDrawingObjects(startDataPoint, endDataPoint);
			for (int i = 0; i < markerList.Count; i++)
			{
				Marker2DPie slice = markerList[i] as Marker2DPie;
				if (slice != null)
					markerList[i] = slice.To3D();
			}
		}

		/// <summary>The sides first, then the front of the rim, then the tops; labels and symbols last.</summary>
		public override void Paint(PaintEventArgs e)
		{
			try
			{
				foreach (MarkerBase marker in markerList)
				{
					Marker3DPie slice = marker as Marker3DPie;
					if (slice == null)
						continue;
					slice.DrawVisibleStartSide(e.Graphics);
					slice.DrawVisibleEndSide(e.Graphics);
				}
				foreach (MarkerBase marker in markerList)
				{
					if (marker is Marker3DPie)
						((Marker3DPie)marker).DrawVisiblePeriphery(e.Graphics, AngleToDraw.Startto180);
				}
				foreach (MarkerBase marker in markerList)
				{
					if (marker is Marker3DPie)
						((Marker3DPie)marker).DrawTop(e);
				}
			}
			catch (Exception)
			{
			}
			base.Paint(e);
		}
	}

	/// <summary>A funnel: one section per data point from the wide top to the narrow end, each filled from
	/// its bottom by its value's share of the largest value; the data point labels beside it.</summary>
	public class SeriesMarkerFunnel : SeriesMarkerBase
	{
		internal AxisFunnel axisFunnel;

		public SeriesMarkerFunnel(Grid grid, SeriesDrawing wrapper, Hashtable axisMap)
			: base(grid, wrapper)
		{
			axisFunnel = (AxisFunnel)axisMap[AxisTypes.Funnel];
		}

		public override void GenerateDrawingObjects(int startDataPoint, int endDataPoint)
		{
			int startAt, endAt, total;
			CalcDataPointRange(startDataPoint, endDataPoint, out startAt, out endAt, out total);
			if (total <= 0)
				return;
			Rectangle area = grid.GetAxisRectangle();
			// the funnel takes the left part of the area, its axis labels the rest
			float width = axisFunnel.LabelsEnabled ? area.Width * 0.7f : area.Width;
			float centre = area.X + width / 2f, height = area.Height / (float)total;
			float smallEnd = width * axisFunnel.SmallEndSizePercent / 100f;
			double max = axisFunnel.GetActiveMaxValue();
			Series series = seriesDrawing.GetSeries();
			for (int i = 0; i < total; i++)
			{
				int dp = startAt + i;
				float top = area.Y + i * height, bottom = top + height;
				float wTop = width - (width - smallEnd) * i / total, wBottom = width - (width - smallEnd) * (i + 1) / total;
				GraphicsPath path = new GraphicsPath();
				path.AddPolygon(new PointF[] { new PointF(centre - wTop / 2, top), new PointF(centre + wTop / 2, top), new PointF(centre + wBottom / 2, bottom), new PointF(centre - wBottom / 2, bottom) });
				RectangleF left = new RectangleF(centre - wTop / 2, top, (wTop - wBottom) / 2, height);
				RectangleF right = new RectangleF(centre + wBottom / 2, top, (wTop - wBottom) / 2, height);
				double value = series.GetValue(SeriesComponent.Y, dp);
				float percent = max > 0 ? (float)Math.Max(0, Math.Min(1, value / max)) : 0;
				ArrayList labels = new ArrayList();
				labels.Add(value.ToString(axisFunnel.LabelFormatMask == null || axisFunnel.LabelFormatMask.Length == 0 ? "G" : axisFunnel.LabelFormatMask));
				labels.Add((percent * 100).ToString(axisFunnel.LabelFormatMaskPercentFill));
				PointF labelPoint = new PointF(centre, top + height / 2);
				PointF axisLabelPoint = new PointF(area.X + width + axisFunnel.LabelOffset + 4, top + height / 2);
				markerList.Add(new MarkerFunnel(grid, seriesDrawing, dp, labelPoint, path, left, right, percent, axisLabelPoint, TextPainter.LabelPosition.Center, labels));
			}
		}

		/// <summary>The sections, then each section's data point label at its side.</summary>
		public override void Paint(PaintEventArgs e)
		{
			base.Paint(e);
			if (!axisFunnel.LabelsEnabled)
				return;
			foreach (MarkerFunnel marker in markerList)
			{
				try
				{
					string label = seriesDrawing.GetSeries().GetLabel(SeriesComponent.Label, marker.DataPoint);
					axisFunnel.LabelProperties.HorizontalAlignment = StringAlignment.Near;
					axisFunnel.LabelProperties.VerticalAlignment = StringAlignment.Center;
					axisFunnel.LabelProperties.DrawString(e, label.Length > 0 ? label : (marker.DataPoint + 1).ToString(), marker.axisLabelPoint);
				}
				catch (Exception)
				{
				}
			}
		}
	}
}

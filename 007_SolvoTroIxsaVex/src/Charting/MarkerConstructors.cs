// Constructors of the pie slices and the funnel section.
using System;
using System.Collections;
using System.Drawing;
using System.Drawing.Drawing2D;

namespace SolvoTro.IxsaVex.Charting
{
	public partial class MarkerPieBase
	{
		/// <summary>The fill of the slice: the data point's own, else the colour the series defaults give the
		/// point (as the pie's legend icon takes it).</summary>
		internal static Background SliceFill(SeriesDrawing seriesDrawing, int dataPoint)
		{
			if (seriesDrawing.GetDataPointMarkerFillSpecified(dataPoint))
				return seriesDrawing.GetDataPointMarkerFill(dataPoint);
			if (seriesDrawing.seriesDefaults != null)
				return new Background(0, seriesDrawing.seriesDefaults.propMarkerColorList.GetColor(dataPoint));
			return new Background(0, DefaultColors.GetNextColor(dataPoint - 1));
		}
	}

	public partial class Marker2DPie
	{
		public Marker2DPie(Grid grid, SeriesDrawing seriesDrawing, int dataPoint, PointF center, float radius, float startAngle, float angleSpan, ArrayList markerLabelData, float value, float percentage, float maxExplode, TextPainter labelPainter)
			: base(grid, seriesDrawing, dataPoint, center, radius, startAngle, angleSpan, markerLabelData, percentage, maxExplode, labelPainter)
		{
			markerValue = value;
			doughnutThickness = seriesDrawing.DoughnutThickness;
			sliceFill = SliceFill(seriesDrawing, dataPoint);
			piePath = new GraphicsPath();
			GeneratePeripheralLabelPoint();
		}
	}

	public partial class Marker2DPie
	{
		/// <summary>The same slice drawn as a slice of a 3D pie.</summary>
		internal Marker3DPie To3D()
		{
			Marker3DPie slice = new Marker3DPie(grid, seriesDrawing, DataPoint, m_pieCenter, m_pieRadius, m_startAngle, m_angleSpan, markerLabelData, markerValue, m_percentage, m_maxExplode, PieLabel.PieLabelPainter);
			slice.PieLabel = PieLabel;
			return slice;
		}
	}

	public partial class Marker3DPie
	{
		public Marker3DPie(Grid grid, SeriesDrawing seriesDrawing, int dataPoint, PointF center, float radius, float startAngle, float angleSpan, ArrayList markerLabelData, float value, float percentage, float maxExplode, TextPainter labelPainter)
			: base(grid, seriesDrawing, dataPoint, center, radius, startAngle, angleSpan, markerLabelData, percentage, maxExplode, labelPainter)
		{
			m_markerValue = value;
			m_pieThickness = seriesDrawing.Pie3DThickness;
			m_sliceFill = SliceFill(seriesDrawing, dataPoint);
			m_shadedFill = new Background(0, DefaultColors.GetShadowColor(seriesDrawing.GetDataPointColor(dataPoint)));
			m_piePath = new GraphicsPath();
			// seen from above at a slant: the pie is an ellipse half as high as wide, its side as thick as
			// the series' Pie3DThickness in percent of the radius
			float cy = m_pieCenter.Y + (m_pieRect.Y + m_pieRect.Height / 2f - m_pieCenter.Y) / 2f;
			m_pieRect = new RectangleF(m_pieRect.X, cy - m_pieRect.Height / 4f, m_pieRect.Width, m_pieRect.Height / 2f);
			m_pieThickness = (int)(radius * m_pieThickness / 100f);
			double start = startAngle * Math.PI / 180.0, end = (startAngle + angleSpan) * Math.PI / 180.0;
			float rx = m_pieRect.Width / 2f, ry = m_pieRect.Height / 2f;
			PointF c = new PointF(m_pieRect.X + rx, m_pieRect.Y + ry);
			m_pointStart = new PointF(c.X + (float)Math.Cos(start) * rx, c.Y + (float)Math.Sin(start) * ry);
			m_pointEnd = new PointF(c.X + (float)Math.Cos(end) * rx, c.Y + (float)Math.Sin(end) * ry);
			m_centerBelow = new PointF(c.X, c.Y + m_pieThickness);
			m_pointStartBelow = new PointF(m_pointStart.X, m_pointStart.Y + m_pieThickness);
			m_pointEndBelow = new PointF(m_pointEnd.X, m_pointEnd.Y + m_pieThickness);
			GeneratePeripheralLabelPoint();
		}
	}

	public partial class MarkerFunnel
	{
		/// <summary>A funnel section: its outline path, the part filled by the percentage, and the
		/// rectangles at its left and right edges.</summary>
		public MarkerFunnel(Grid grid, SeriesDrawing seriesDrawing, int dataPoint, PointF labelPoint, GraphicsPath markerPath, RectangleF rectLeft, RectangleF rectRight, float percentFill, PointF axisLabelPoint, TextPainter.LabelPosition labelPos, ArrayList markerLabelData)
			: base(grid, seriesDrawing, dataPoint, labelPoint, labelPos, markerLabelData)
		{
			this.markerPath = markerPath;
			this.fillPath = markerPath;
			this.rectLeft = rectLeft;
			this.rectRight = rectRight;
			this.percentFill = percentFill;
			this.axisLabelPoint = axisLabelPoint;
		}
	}
}

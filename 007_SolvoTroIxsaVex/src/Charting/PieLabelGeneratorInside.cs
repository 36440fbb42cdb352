using System;
using System.Drawing;
using System.Collections;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// Generates the label points of labels placed inside the pie slices.
	/// </summary>
	internal class PieLabelGeneratorInside : PieLabelGenerator
	{
		/// <summary>
		/// Constructor for PieLabelGeneratorInside
		/// </summary>
		/// <param name="markerList"></param>
		/// <param name="maxBoundingRect"></param>
		/// <param name="grid"></param>
		/// <param name="seriesDrawing"></param>
		public PieLabelGeneratorInside( ArrayList markerList, 
						RectangleF maxBoundingRect, 
						Grid grid, 
						SeriesDrawing seriesDrawing)
			:base(markerList, maxBoundingRect, grid, seriesDrawing)
		{

		}

		/// <summary>
		/// Inside labels have no connecting lines.
		/// </summary>
		protected override void GenerateLabelLinePoints()
		{
			foreach (MarkerPieBase pieMarker in m_markerList)
			{
				// An empty array rather than null, so code that reads the label's LinePoint can
				// loop over it without a null check.
				pieMarker.PieLabel.LinePoint = new PointF[0];
			}
		}

		/// <summary>
		/// Generates the label points for the inside labels.
		/// </summary>
		protected override void GenerateLabelPoint()
		{
			try 
			{
				float textOffset;
				PointF labelPoint;
				TextPainter.LabelPosition labelPosition;

				foreach (MarkerPieBase pieMarker in m_markerList)
				{
					// Labels of hidden data points are left as they were; they get no new label
					// point or position.
					if (m_seriesDrawing.IsDataPointVisible(pieMarker.DataPoint))
					{
						// The return value is ignored here, so an inside label is not replaced by
						// a truncated text.
						pieMarker.CheckLabelSize(pieMarker.GetMarkerLabel());

						// textOffset is always 0 for inside labels and is not used by
						// GetMarkerLabelPoint here.
						textOffset = 0f;
						labelPoint = GetMarkerLabelPoint(pieMarker, textOffset);
						labelPosition = pieMarker.labelPos;

						pieMarker.PieLabel.LabelPoint = labelPoint;
						pieMarker.PieLabel.Position = labelPosition;
						pieMarker.PieLabel.RotateAngle = m_seriesDrawing.MarkerLabelProperties.RotateAngle;
					}
				}
			}
			catch (Exception) 
			{
			}
		}

		/// <summary>
		/// Gets the marker label point inside the pie slice, at 70 percent of the
		/// distance from the pie center to the slice edge.
		/// </summary>
		/// <param name="pieMarker">The pie marker</param>
		/// <returns>The label PointF</returns>
		protected virtual PointF GetMarkerLabelPoint(MarkerPieBase pieMarker, float textOffset)
		{
			PointF labelPoint = new PointF(0f, 0f);
			float tickLength = 0f;

			PointF edgePoint = pieMarker.PeripheralPoint(pieMarker.CenterAngle);
			float dxSquared = (float)Math.Pow(edgePoint.X - pieMarker.PieCenter.X, 2);
			float dySquared = (float)Math.Pow(edgePoint.Y - pieMarker.PieCenter.Y, 2);
			float radius = (float)Math.Sqrt(dxSquared + dySquared);

			// The negative tick shrinks the pie rectangle by 30% of the radius on each side.
			// Example: a radius of 100 gives a label ellipse of radius 70.
			tickLength = radius * 0.3f;
			tickLength = -tickLength;

			PointF innerPoint = new PointF( pieMarker.PieRect.X - tickLength, 
				pieMarker.PieRect.Y - tickLength);

			SizeF innerSize = new SizeF( pieMarker.PieRect.Width + 2 * tickLength,
				pieMarker.PieRect.Height + 2 * tickLength);

			RectangleF innerRect = new RectangleF(innerPoint, innerSize);

			float x = innerRect.X + innerRect.Width/2f;
			float y = innerRect.Y + innerRect.Height/2f;

			labelPoint = pieMarker.PeripheralPoint(x, y, innerRect.Width/2f, innerRect.Height/2f, pieMarker.CenterAngle);

			return labelPoint;
		}
	}
}

/*
 * Builds the connector polylines that join each pie slice to its smart label, one quadrant at a
 * time. Each GenerateConnectingLines override walks that quadrant's marker indices in order and
 * hands each one to AssignPieLabel. AssignPieLabel tries a straight run from the slice's outer
 * point to where the line toward the pie centre crosses the label's row. If no crossing lies in
 * range, or an earlier slice in the same quadrant already needed one, the connector takes an elbow
 * instead. The elbow passes through a vertical column that the constructor places beside the
 * bounding rectangle.
 */
using System;
using System.Drawing;
using System.Collections;

namespace SolvoTro.IxsaVex.Charting
{
	internal class PieLabelGeneratorSmartLabelMidPoint : PieLabelGeneratorSmartLabel
	{
		/// <summary>
		/// X of the elbow column used on the left and right of the pie; both stay 0 if the
		/// constructor's calculation throws.
		/// </summary>
		float midPtXLeft;
		float midPtXRight;

		public PieLabelGeneratorSmartLabelMidPoint(ArrayList markerList,
			RectangleF maxBoundingRect, Grid grid,
			SeriesDrawing seriesDrawing,
			TextPainter labelPainter)
			: base(markerList, maxBoundingRect, grid, seriesDrawing, labelPainter)
		{
			try
			{
				// The midpoint setting is a percentage of the label offset: an offset of 40 with a
				// midpoint of 50 gives 20, so the columns sit 20 units outside the rectangle's
				// left and right edges.
				float offset = m_seriesDrawing.PieSmartLabelOffset * (m_seriesDrawing.PieSmartLabelMidPoint / 100f);

				midPtXLeft = maxBoundingRect.Left - offset;
				midPtXRight = maxBoundingRect.Right + offset;
			}
			catch(Exception)
			{
			}
		}

		protected override void GenerateConnectingLinesLeftTop()
		{
			try
			{
				// Reset for each quadrant. Once a slice sets it, every later slice in this loop
				// also gets the elbow route, because the elbow branch keeps it true.
				bool previousSliceLineHorizontal = false;
				foreach(int markerIndex in m_leftTopIndicies)
				{
					AssignPieLabel(markerIndex, PieQuadrant.LeftTop,
						ref previousSliceLineHorizontal);
				}
			}
			catch(Exception)
			{
			}
		}

		protected override void GenerateConnectingLinesLeftBottom()
		{
			try
			{
				bool previousSliceLineHorizontal = false;
				foreach(int markerIndex in m_leftBottomIndicies)
				{
					AssignPieLabel(markerIndex, PieQuadrant.LeftBottom,
						ref previousSliceLineHorizontal);
				}
			}
			catch(Exception)
			{
			}
		}

		protected override void GenerateConnectingLinesRightTop()
		{
			try
			{
				bool previousSliceLineHorizontal = false;
				foreach(int markerIndex in m_rightTopIndicies)
				{
					AssignPieLabel(markerIndex, PieQuadrant.RightTop,
						ref previousSliceLineHorizontal);
				}
			}
			catch(Exception)
			{
			}
		}

		protected override void GenerateConnectingLinesRightBottom()
		{
			try
			{
				bool previousSliceLineHorizontal = false;
				foreach(int markerIndex in m_rightBottomIndicies)
				{
					AssignPieLabel(markerIndex, PieQuadrant.RightBottom,
						ref previousSliceLineHorizontal);
				}
			}
			catch(Exception)
			{
			}
		}

		private void AssignPieLabel(int pieIndex,
			PieQuadrant pieQuad,
			ref bool previousSliceLineHorizontal)
		{
			MarkerPieBase marker = m_markerList[pieIndex] as MarkerPieBase;
			RectangleF pieRect = marker.PieRect;
			RectangleF maxPieRect = marker.PieRectMaxExplode;
			// Centre of the fully exploded pie rectangle. Together with the slice's point from
			// m_maxRectPt, it defines the line whose crossing with the label row is sought.
			float radiusX = (maxPieRect.X + maxPieRect.Width/2);
			float offsetCenter = (maxPieRect.Y + maxPieRect.Height/2);

			PointF maxRectCenterY = m_maxRectPt[pieIndex];
			PointF intersectionPt = PointF.Empty;

			float xOnMaxBounds = float.NaN;
			float xOnElemBounds = float.NaN;
			float midPtX = float.NaN;

			switch(pieQuad)
			{
				case PieQuadrant.LeftTop:
					// Left side: the label lies left of the slice, so the horizontal span runs
					// from the label X to the slice point X; FindIntersectionPt needs the smaller
					// X first.
					intersectionPt = FindIntersectionPt(
						marker.PieLabel.LabelPoint,
						new PointF(maxRectCenterY.X, marker.PieLabel.LabelPoint.Y),
						maxRectCenterY,
						new PointF(radiusX, offsetCenter));
					midPtX = midPtXLeft;
					break;

				case PieQuadrant.LeftBottom:
					intersectionPt = FindIntersectionPt(
						marker.PieLabel.LabelPoint,
						new PointF(maxRectCenterY.X, marker.PieLabel.LabelPoint.Y),
						maxRectCenterY,
						new PointF(radiusX, offsetCenter));
					midPtX = midPtXLeft;
					break;

				case PieQuadrant.RightTop:
					// Right side: the span order is swapped so that the slice point X, the smaller
					// one here, comes first.
					intersectionPt = FindIntersectionPt(
						new PointF(maxRectCenterY.X, marker.PieLabel.LabelPoint.Y),
						marker.PieLabel.LabelPoint,
						maxRectCenterY,
						new PointF(radiusX, offsetCenter));
					midPtX = midPtXRight;
					break;

				case PieQuadrant.RightBottom:
					intersectionPt = FindIntersectionPt(
						new PointF(maxRectCenterY.X, marker.PieLabel.LabelPoint.Y),
						marker.PieLabel.LabelPoint,
						maxRectCenterY,
						new PointF(radiusX, offsetCenter));
					midPtX = midPtXRight;
					break;
			}

			if(xOnMaxBounds != float.NaN && xOnElemBounds != float.NaN)
			{
				PointF midPt ;
				// Elbow route: the slice point on the rectangle, the slice point on the max
				// rectangle, the column point at that Y, then the label.
				if(intersectionPt.IsEmpty || previousSliceLineHorizontal == true)
				{
					midPt = new PointF(midPtX, maxRectCenterY.Y);
					marker.PieLabel.LinePoint = new PointF[4];
					marker.PieLabel.LinePoint[0] = m_onRectPt[pieIndex];
					marker.PieLabel.LinePoint[1] = maxRectCenterY;
					marker.PieLabel.LinePoint[2] = midPt;
					marker.PieLabel.LinePoint[3] = marker.PieLabel.LabelPoint;
					previousSliceLineHorizontal = true;
				}
				else
				{
					// Direct route: three points, with the crossing replacing both middle points.
					midPt = intersectionPt;
					marker.PieLabel.LinePoint = new PointF[3];
					marker.PieLabel.LinePoint[0] = m_onRectPt[pieIndex];
					marker.PieLabel.LinePoint[1] = midPt;
					marker.PieLabel.LinePoint[2] = marker.PieLabel.LabelPoint;
					previousSliceLineHorizontal = false;
				}
			}
		}

		/// <summary>
		/// Crosses the horizontal segment at line1Pt1.Y, spanning line1Pt1.X to line1Pt2.X, with
		/// the infinite line through line2Pt1 and line2Pt2, and returns PointF.Empty when they
		/// don't meet inside the span. Example: through (10,10) and (0,0), m is 1 and b is 0, so a
		/// row at Y 5 gives X 5, kept if the span covers 5.
		/// </summary>
		private PointF FindIntersectionPt(PointF line1Pt1, PointF line1Pt2, 
			PointF line2Pt1, PointF line2Pt2)
		{
			PointF intersectionPt = PointF.Empty;

			try
			{
				float deltaY = line2Pt1.Y - line2Pt2.Y;
				float deltaX = line2Pt1.X - line2Pt2.X;

				// A near-vertical line, with an X difference that rounds to 0 at two decimals, is
				// treated as vertical. Its crossing is used only when the label row lies above or
				// below the bounding rectangle.
				if(Math.Round(deltaX, 2) == Math.Round(0.0, 2))
				{
					if(line1Pt1.Y > m_maxBoundingRect.Bottom ||
						line1Pt1.Y < m_maxBoundingRect.Top)
					{
						intersectionPt = new PointF(line2Pt1.X, line1Pt1.Y);
					}
				}
				else
				{
					float m = deltaY / deltaX;
					float b = line2Pt1.Y - m * line2Pt1.X;

					// A zero slope gives an infinite or NaN X without throwing; the range test
					// then fails, leaving the result empty.
					float xInter = (line1Pt1.Y - b) / m;

					if(xInter >= line1Pt1.X && xInter <= line1Pt2.X)
					{
						intersectionPt = new PointF(xInter, line1Pt1.Y);
					}
				}
			}
			catch(Exception)
			{
			}

			return intersectionPt;
		}
	}
}

using System;
using System.Drawing;
using System.Collections;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// Generates the label point and the line points of the outlined pie slices.
	/// </summary>
	internal class PieLabelGeneratorOutside : PieLabelGenerator
	{
		/// <summary>
		/// Constructor for PieLabelGeneratorOutside
		/// </summary>
		/// <param name="markerList"></param>
		/// <param name="maxBoundingRect"></param>
		/// <param name="grid"></param>
		/// <param name="seriesDrawing"></param>
		public PieLabelGeneratorOutside( ArrayList markerList, 
						RectangleF maxBoundingRect, 
						Grid grid, 
						SeriesDrawing seriesDrawing)
			:base(markerList, maxBoundingRect, grid, seriesDrawing)
		{

		}

		/// <summary>
		/// Generates the line drawing points for the outside labels.  This occurs
		/// after a call to GenerateLabelPoint().
		/// </summary>
		protected override void GenerateLabelLinePoints()
		{
			PointF point1, point2;
			float tickLength;
			PointF doublePoint;
			SizeF doubleSize;
			RectangleF doubleRect;
			float x, y;

			foreach (MarkerPieBase pieMarker in m_markerList)
			{
				point1 = new PointF(0f, 0f);
				point2 = new PointF(0f, 0f);

				/*
					Steps to determine the points to connect with a line:
					1) Find the point point1 on the pie slice where the line will start.  Convert this
					point to peripheral coordinates.
					2) Take the pie coordinate and double the length of the radius.  This is point2.
				*/
				// Step 1.  Find point1 in peripheral coordinates.
				point1 = pieMarker.PeripheralLabelPoint;

				// Step 2.  Find point2 in peripheral coordinates
				tickLength = m_seriesDrawing.PieLabelLineLength;

				// point2 lies on an ellipse PieLabelLineLength outside the pie rectangle, so every
				// connector has the same radial length.
				doublePoint = new PointF( pieMarker.PieRect.X - tickLength, 
					pieMarker.PieRect.Y - tickLength);

				doubleSize = new SizeF( pieMarker.PieRect.Width + 2 * tickLength,
					pieMarker.PieRect.Height + 2 * tickLength);

				doubleRect = new RectangleF(doublePoint, doubleSize);

				x = doubleRect.X + doubleRect.Width/2f;
				y = doubleRect.Y + doubleRect.Height/2f;

				point2 = pieMarker.PeripheralPoint(x, y, doubleRect.Width/2f, doubleRect.Height/2f, 
					pieMarker.CenterAngle);

				// Finished, fill in the line points!
				pieMarker.PieLabel.LinePoint = new PointF[2];
				pieMarker.PieLabel.LinePoint[0] = point1;
				pieMarker.PieLabel.LinePoint[1] = point2;
			}
		}

		/// <summary>
		/// Generates the label points for the outside labels.
		/// </summary>
		protected override void GenerateLabelPoint()
		{
			Bitmap bitmap = new Bitmap(10, 10);
			Graphics graphics = Graphics.FromImage(bitmap);

			try 
			{
				string markerLabel;			// marker label
				float textOffset;
				PointF labelPoint;
				TextPainter.LabelPosition labelPosition;
				bool shiftLabls = false;
				float rotateAngle;




				foreach (MarkerPieBase pieMarker in m_markerList)
				{
					if (m_seriesDrawing.IsDataPointVisible(pieMarker.DataPoint))
					{
						// Check the text is too long to fit, truncate it if yes.
						markerLabel = pieMarker.CheckLabelSize(pieMarker.GetMarkerLabel());

						// Step 1.  Find the label point in Peripheral Coordinates for
						// each slice
						textOffset = 0f;
						shiftLabls = false;
						// A slice whose share is at or below PieLabelThreshold percent gets a
						// rotated label pushed out by half its text width. Example: a 10-degree
						// slice is 2.8%, so it is shifted with a threshold of 5.
						if (m_seriesDrawing.PieLabelThreshold >= (pieMarker.AngleSpan/360f)*100f)
						{
							shiftLabls = true;
							SizeF textSize = new SizeF(0f, 0f);
							try 
							{
								textSize = graphics.MeasureString(markerLabel, 
									m_seriesDrawing.MarkerLabelProperties.Font);
							} 
							catch (Exception) {}
							// If measuring fails, textSize stays zero and the label is not pushed
							// out at all.
							textOffset = textSize.Width/2f;														
						}
						labelPoint = GetMarkerLabelPoint(pieMarker, textOffset);

						labelPosition = pieMarker.labelPos;
						// The angle is rounded to 2 decimals so that the exact checks against 270
						// and 90 below can match.
						rotateAngle = (float)Math.Round(pieMarker.CenterAngle, 2);
						if (rotateAngle < 0)
						{
							rotateAngle = 360 + rotateAngle;
						}
						else if (rotateAngle >= 360)
						{
							rotateAngle -= 360;
						}

						if (!shiftLabls)
						{
							// 270 is straight up on screen, because y grows downward. The label
							// sits above the point; 90 falls to the final else and sits below.
							if (rotateAngle == 270)
							{
								labelPosition = TextPainter.LabelPosition.Top;
							}
							else if (((rotateAngle >= 0) && (rotateAngle < 90)) ||
								((rotateAngle > 270) && (rotateAngle <= 360)))
							{
								labelPosition = TextPainter.LabelPosition.Right;
							}
							else if ((rotateAngle > 90) && (rotateAngle < 270))
							{
								labelPosition = TextPainter.LabelPosition.Left;
							}
							else // 90
							{
								labelPosition = TextPainter.LabelPosition.Bottom;
							}
						}

						if (shiftLabls)
						{
							// Labels on the left half are turned by 180 degrees so rotated text is
							// never drawn upside down.
							if ((rotateAngle > 90) && (rotateAngle <= 270))
							{
								rotateAngle = rotateAngle - 180;
							}
						}
						else
						{
							// Labels that are not shifted are always drawn unrotated.
							rotateAngle = 0;
						}
				
						pieMarker.PieLabel.LabelPoint = labelPoint;
						pieMarker.PieLabel.Position = labelPosition;
						pieMarker.PieLabel.RotateAngle = rotateAngle;

						
					}
				}
			}
			catch (Exception) 
			{
			}
			
			bitmap.Dispose();
			graphics.Dispose();

			bitmap = null;
			graphics = null;
		}

		/// <summary>
		/// Gets the marker label point for the current Current Coordinates based on the
		/// pie marker pie rect, the angle and label width.
		/// </summary>
		/// <param name="pieMarker">The pie marker</param>
		/// <returns>The label PointF</returns>
		protected virtual PointF GetMarkerLabelPoint(MarkerPieBase pieMarker, float textOffset)
		{
			PointF labelPoint = new PointF(0f, 0f);
			float tickLength = 0f;

			// The label ring sits beyond the line end by MarkerLabelGap and, for shifted labels,
			// by half the text width too. Example: a line of 20, a gap of 5 and an offset of 30
			// put it 55 outside the pie.
			tickLength = m_seriesDrawing.PieLabelLineLength + m_seriesDrawing.MarkerLabelGap;
			tickLength += textOffset;
			PointF doublePoint = new PointF( pieMarker.PieRect.X - tickLength, 
				pieMarker.PieRect.Y -tickLength);

			SizeF doubleSize = new SizeF( pieMarker.PieRect.Width + 2 * tickLength,
				pieMarker.PieRect.Height + 2 * tickLength);

			RectangleF doubleRect = new RectangleF(doublePoint, doubleSize);

			float x = doubleRect.X + doubleRect.Width/2f;
			float y = doubleRect.Y + doubleRect.Height/2f;

			labelPoint = pieMarker.PeripheralPoint(x, y, doubleRect.Width/2f, doubleRect.Height/2f, pieMarker.CenterAngle);

			return labelPoint;
		}
	}
}

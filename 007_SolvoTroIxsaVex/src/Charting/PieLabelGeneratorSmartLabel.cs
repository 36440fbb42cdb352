using System;
using System.Drawing;
using System.Collections;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// Generates the label point and the line points of the outlined pie slices.
	/// The labels are placed on left and right side of the pie chart and arranged
	/// in a vertically order based on the location of the pie slices.  Label
	/// font size is determined based on the area to place the labels.
	/// </summary>
	internal partial class PieLabelGeneratorSmartLabel : PieLabelGenerator, IComparer
	{
		protected PointF[] m_maxRectPt;
		protected PointF[] m_onRectPt;

		// These are array indices that are sorted in this class.		
		protected ArrayList m_leftTopIndicies;
		protected ArrayList m_leftBottomIndicies;
		protected ArrayList m_rightTopIndicies;
		protected ArrayList m_rightBottomIndicies;

		// Width and height of the left and right bounding box
		protected float m_leftRectWid;
		protected float m_leftRectHt;
		protected float m_rightRectWid;
		protected float m_rightRectHt;

		private static float boundingBoxBuffer = 5.0f;
		private static float fontReduceSize = 0.25f;

		private float minVerticalLabelHeight;	// The minimum height need to print all the labels vertically.
		
		private RectangleF rectLeftBoundingBox;
		private RectangleF rectRightBoundingBox;

		private TextPainter pieLabelPainter;
		private Font pieLabelFont;

		/// <summary>
		/// False for first pass, true for second pass.  This changes the values returned
		/// by the Compare method, to insure the values are in descending order.
		/// </summary>
		private bool reverseCompareOrder;

		protected override void PrepareForLabelGeneration()
		{
			// The bounding boxes must exist before sorting and font sizing, because both read
			// rectLeftBoundingBox and rectRightBoundingBox.
			CalculateLabelBoundingBoxes();
			DetermineMaxExplodeBoundaryLines();
			// Sorting has to come before font sizing, since FindMaxSideLabelCount and the width
			// checks read the four quadrant lists that SortLabels builds.
			SortLabels();
			DetermineFontSizeForBoundingBoxes();
		}

		// Calculate the size of the font for the bounding box.
		private void DetermineFontSizeForBoundingBoxes()
		{
			// A 10x10 bitmap only supplies a Graphics for MeasureString; nothing is drawn on it.
			Bitmap bmp = new Bitmap(10,10);
			Graphics graphics = Graphics.FromImage(bmp);
			
			try
			{
				pieLabelFont = new Font(m_seriesDrawing.MarkerLabelProperties.Font.FontFamily, 
										m_seriesDrawing.MarkerLabelProperties.Font.Size,
										m_seriesDrawing.MarkerLabelProperties.Font.Style,
										m_seriesDrawing.MarkerLabelProperties.Font.Unit);

				DetermineVerticalFontSize(graphics);
				DetermineHorizontalFontSize(graphics, this.rectLeftBoundingBox.Width, m_leftTopIndicies, m_leftBottomIndicies);
				DetermineHorizontalFontSize(graphics, this.rectRightBoundingBox.Width, m_rightTopIndicies, m_rightBottomIndicies);

				pieLabelPainter.Font = new Font(pieLabelFont.FontFamily, pieLabelFont.Size, pieLabelFont.Style, pieLabelFont.Unit);

				// The height of "By" gives one line of text with both an ascender and a descender,
				// measured in the font that was finally chosen.
				minVerticalLabelHeight = graphics.MeasureString("By", pieLabelFont).Height;

			}
			catch (Exception) {}

			// These run after the catch, so the bitmap and graphics are disposed even when
			// measuring throws.
			bmp.Dispose();
			graphics.Dispose();
		}

		private void DetermineHorizontalFontSize( Graphics graphics, float maxWidth, ArrayList topIndices, ArrayList bottomIndices )
		{
			try 
			{
				// Measuring starts from "abc", so a side whose labels are all narrower than that
				// is still sized against the width of "abc".
				string largestLabel = "abc";
				float largestWidth = graphics.MeasureString(largestLabel, pieLabelFont).Width;
		
				foreach (int idx in topIndices)
				{
					string label = ((MarkerPieBase)m_markerList[idx]).GetMarkerLabel();
					float width = graphics.MeasureString(label, pieLabelFont).Width;
					if (width > largestWidth)
					{
						largestLabel = label;
						largestWidth = width;
					}
				}

				foreach (int idx in bottomIndices)
				{
					string label = ((MarkerPieBase)m_markerList[idx]).GetMarkerLabel();
					float width = graphics.MeasureString(label, pieLabelFont).Width;
					if (width > largestWidth)
					{
						largestLabel = label;
						largestWidth = width;
					}
				}

				bool firstPass = true;

				// Each pass takes 0.25 off the font size until the widest label is narrower than
				// maxWidth. It stops before going to or below PieSmartLabelMinFontSize, so labels
				// can still overflow at the minimum size.
				while (firstPass)
				{
					SizeF labelSize = graphics.MeasureString(largestLabel, pieLabelFont);
					if (labelSize.Width < maxWidth)
					{
						firstPass = false;
					}
					else
					{
						float newFontsize = pieLabelFont.Size - fontReduceSize;
						if (newFontsize <= m_seriesDrawing.PieSmartLabelMinFontSize)
						{
							firstPass = false;
						}
						else
						{
							// The new font is built from the series label font with only the size
							// changed. Because pieLabelFont carries over, the right side starts
							// from the size the left side already reached.
							pieLabelFont = new Font(	m_seriesDrawing.MarkerLabelProperties.Font.FontFamily, 
								newFontsize,
								m_seriesDrawing.MarkerLabelProperties.Font.Style,
								m_seriesDrawing.MarkerLabelProperties.Font.Unit);
						}
					}
				}
			} 
			catch (Exception) {}
		}

		// Check if the labels fit into the bounding box area.  Reduce the font size by
		// steps until there is enough space or reach the font minimum.
		private void DetermineVerticalFontSize(Graphics graphics)
		{
			try 
			{	
				int maxLabelCount = FindMaxSideLabelCount();

				bool firstPass = true;
				while (firstPass)
				{
					SizeF labelSize = graphics.MeasureString("By", pieLabelFont);
					
					// Only the left box height is checked against the larger side's label count,
					// so both boxes are taken as equal in height. Example: 12 labels at a line
					// height of 15 need 180, so a box 170 high forces the font down.
					if (maxLabelCount * labelSize.Height < rectLeftBoundingBox.Height)
					{
						firstPass = false;
					}
					else
					{
						float newFontSize = pieLabelFont.Size - fontReduceSize;
						if (newFontSize <= m_seriesDrawing.PieSmartLabelMinFontSize)
						{
							firstPass = false;
						}
						else
						{
							pieLabelFont = new Font(	m_seriesDrawing.MarkerLabelProperties.Font.FontFamily, 
													newFontSize,
													m_seriesDrawing.MarkerLabelProperties.Font.Style,
													m_seriesDrawing.MarkerLabelProperties.Font.Unit);
						}
					}
				}
			}
			catch (Exception) {}
		}

		/// <summary>
		/// Returns the larger of the left and right label counts; the busier side decides the
		/// vertical font size.
		/// </summary>
		private int FindMaxSideLabelCount()
		{
			int leftCount = m_leftBottomIndicies.Count + m_leftTopIndicies.Count;
			int rightCount = m_rightBottomIndicies.Count + m_rightTopIndicies.Count;

			return Math.Max(leftCount, rightCount);
		}

		/// <summary>
		///  Splits the labels into the four quadrants of the pie based on the
		///  slice angle.  Then each list is sorted on the angle in the correct order.
		/// </summary>
		protected void SortLabels()
		{
			// Step 0:  Setup the four array list to be populated
			m_leftTopIndicies = new ArrayList();
			m_leftBottomIndicies = new ArrayList();
			m_rightTopIndicies = new ArrayList();
			m_rightBottomIndicies = new ArrayList();

			// Step 1:  Put each label into a quadrant based on its center angle
			for (int i = 0; i < m_markerList.Count; i++)
			{
				MarkerPieBase pieMarker = m_markerList[i] as MarkerPieBase;
				float angle = AngleFrom0To360(pieMarker.CenterAngle);

				if ((angle < 90.0f) && (angle >= 0.0f))
				{
					// The right-bottom and left-top lists use Insert(0) and the others use Add.
					// Sort re-orders all four lists anyway, so the insert order does not affect
					// the final order.
					m_rightBottomIndicies.Insert(0, i);
				}
				else if ((angle >= 90.0f) && (angle < 180.0f))
				{
					m_leftBottomIndicies.Add(i);
				}
				else if ((angle >= 180.0f) && (angle < 270.0f))
				{
					m_leftTopIndicies.Insert(0, i);
				}
				else
				{ 
					m_rightTopIndicies.Add(i);
				}
			}

			// Step 2.  Sort each list based on the angle to generate a clockwise list
			reverseCompareOrder = true;
			m_rightBottomIndicies.Sort(this);

			reverseCompareOrder = false;
			m_leftBottomIndicies.Sort(this);

			reverseCompareOrder = true;
			m_leftTopIndicies.Sort(this);	

			reverseCompareOrder = false;
			m_rightTopIndicies.Sort(this);
		}
								 
		/// <summary>
		/// Positive means x comes after y in ascending order.
		/// </summary>
		/// <param name="x">The index of the first object in the comparison</param>
		/// <param name="y">The index of the second object in the comparison</param>
		/// <returns>Negative if x comes before y.
		///	Positive if x comes after y.
		///	Zero if x comes in same place as y.
		/// </returns>
		public int Compare(object x, object y)
		{	
			int retVal = 0;

			MarkerPieBase markerX = m_markerList[(int)x] as MarkerPieBase;
			MarkerPieBase markerY = m_markerList[(int)y] as MarkerPieBase;

			float valueX = AngleFrom0To360(markerX.CenterAngle);
			float valueY = AngleFrom0To360(markerY.CenterAngle);
			
			if (valueX < valueY)	retVal = -1;
			else if (valueX > valueY) retVal = 1;

			// Flipping the sign turns the ascending order into a descending one. Equal angles
			// return 0 either way, and ArrayList.Sort is not stable, so ties may end up in either
			// order.
			if (reverseCompareOrder)
				retVal *= -1;
			return retVal;
		}

		/// <summary>
		/// The angle taken modulo 360 and moved into the 0 to 360 range: -100 gives 260.
		/// </summary>
		private static float AngleFrom0To360(float angle)
		{
			angle %= 360.0f;
			if (angle < 0.0f) angle += 360.0f;
			return angle;
		}


		protected override void GenerateLabelLinePoints()
		{
			GenerateConnectingLinesLeftTop();
			GenerateConnectingLinesLeftBottom();
			GenerateConnectingLinesRightTop();
			GenerateConnectingLinesRightBottom();
		}

		protected virtual void GenerateConnectingLinesLeftTop()
		{}

		protected virtual void GenerateConnectingLinesLeftBottom()
		{}

		protected virtual void GenerateConnectingLinesRightTop()
		{}

		protected virtual void GenerateConnectingLinesRightBottom()
		{}

		protected override void GenerateLabelPoint()
		{
			GenerateLeftLabelPointsEvenSpacing();
			GenerateRightLabelPointsEvenSpacing();
		}

		private void GenerateLeftLabelPointsEvenSpacing()
		{
			int count = m_leftBottomIndicies.Count + m_leftTopIndicies.Count;

			// If a side has no labels, count is 0 and the float division gives infinity, but the
			// loops below then do nothing.
			float verticalStep = rectLeftBoundingBox.Height / count;	// Step amount
			float halfStep = verticalStep/2; //this is to ensure that the label is vertically centered
			
			float nextHeight = rectLeftBoundingBox.Top;

			// Top labels fill the box from its top edge downward. Example: a height of 200 with 4
			// labels gives a step of 50, so the centres fall at top+25, top+75 and so on.
			foreach (int idx in m_leftTopIndicies)
			{
				PieLabel slice = ((MarkerPieBase)m_markerList[idx]).PieLabel;
				// The anchor is the right edge of the left box with Left position, so the text
				// sits to the left of the point, toward the outside of the chart.
				slice.LabelPoint = new PointF(rectLeftBoundingBox.Right, nextHeight+halfStep);
				slice.Position = TextPainter.LabelPosition.Left;
				nextHeight += verticalStep;
			}

			// Bottom labels fill upward from the bottom edge, so the two groups meet in the middle
			// of the box.
			nextHeight = rectLeftBoundingBox.Bottom;

			foreach (int idx in m_leftBottomIndicies)
			{
				PieLabel slice = ((MarkerPieBase)m_markerList[idx]).PieLabel;
				slice.LabelPoint = new PointF(rectLeftBoundingBox.Right, nextHeight-halfStep);
				slice.Position = TextPainter.LabelPosition.Left;
				nextHeight -= verticalStep;
			}
		}

		private void GenerateRightLabelPointsEvenSpacing()
		{
			int count = m_rightBottomIndicies.Count + m_rightTopIndicies.Count;

			float verticalStep = rectRightBoundingBox.Height / count;	// Step amount
			float halfStep = verticalStep/2; //this is to ensure that the label is vertically centered
			
			float nextHeight = rectRightBoundingBox.Top;

			foreach (int idx in m_rightTopIndicies)
			{
				PieLabel slice = ((MarkerPieBase)m_markerList[idx]).PieLabel;
				// The anchor is the left edge of the right box, so right-side text grows away from
				// the pie.
				slice.LabelPoint = new PointF(rectRightBoundingBox.Left, nextHeight+halfStep);
				slice.Position = TextPainter.LabelPosition.Right;
				nextHeight += verticalStep;
			}

			nextHeight = rectRightBoundingBox.Bottom;

			foreach (int idx in m_rightBottomIndicies)
			{
				PieLabel slice = ((MarkerPieBase)m_markerList[idx]).PieLabel;
				slice.LabelPoint = new PointF(rectRightBoundingBox.Left, nextHeight-halfStep);
				slice.Position = TextPainter.LabelPosition.Right;
				nextHeight -= verticalStep;
			}
		}
	}
}

// Constructors and members of chart classes that their callers use, as partial halves of those classes.
using System;
using System.Collections;
using System.Drawing;
using System.Windows.Forms;

namespace SolvoTro.IxsaVex.Charting
{
	public partial class AxisAngular
	{
		/// <summary>A full turn of 360 degrees, counter-clockwise from the right (the property defaults).</summary>
		public AxisAngular()
		{
			propAxisScale = AxisScaleType.ZeroOrigin;
			propAxisStartLocation = PolarAxisPositionType.Right;
			propRotationDirection = RotationDirection.CounterClockwise;
			propAngularUnits = AngularUnits.Degrees;
			propDegreesPerRevolution = 360f;
			propTickDrawStyle = TickDrawStyle.ThroughAxis;
			propTickMode = TickMode.OnStartAtMinValue;
			propTickSize = 4;
			propLabelUnitsOn = true;
			propGridLineStartRadius = -1;
			propGridLineEndRadius = -1;
		}

		/// <summary>An angular axis that takes its centre and radius from the radial axis.</summary>
		public AxisAngular(AxisRadial axisRadial)
			: this()
		{
			// this() runs first, so every default above is already set when the radial axis is
			// stored. This overload adds nothing else.
			axisRadialHelper = axisRadial;
		}
	}

	public partial class Background
	{
		public void FillRect(Graphics g, PointF location, SizeF size)
		{
			// The fill settings are passed through fields rather than arguments, so all of them
			// must be set before PaintBackground(g), which receives only the Graphics. This path
			// always paints a flat rectangle over location and size, with no shading.
			drawShaded = false;
			invalidateLocation = location;
			invalidateSize = size;
			fillShape = FillShape.Rect;
			boundingRect = new RectangleF(location, size);
			PaintBackground(g);
		}
	}

	public partial class BaseMouseEventArgs
	{
		public BaseMouseEventArgs()
		{
		}

		public BaseMouseEventArgs(EventType type, ButtonState state, Point pt, MouseButtons buttons, int clicks, int detents)
		{
			propEventType = type;
			propButtonState = state;
			propChartPt = pt;
			propMouseButtons = buttons;
			propButtonClicks = clicks;
			propWheelDetents = detents;
			// Each event built this way starts with a fresh axis-values object. The parameterless
			// constructor leaves that field unassigned.
			propAxisValues = new EventAxisValues();
		}
	}

	public partial class MarkerMouseEventArgs
	{
		public MarkerMouseEventArgs()
		{
		}

		/// <summary>
		/// Every argument goes to the base constructor unchanged, and this class adds no state of
		/// its own.
		/// </summary>
		public MarkerMouseEventArgs(EventType type, ButtonState state, Point pt, MouseButtons buttons, int clicks, int detents)
			: base(type, state, pt, buttons, clicks, detents)
		{
		}
	}

	public partial class Legend
	{
		/// <summary>A vertical legend of one column with icons of 10 x 10 at the left.</summary>
		public Legend()
			: this(1, LegendBoxAlignment.LeftCenter, new Size(10, 10))
		{
		}

		private void CommonConstructorDefaults()
		{
			// Both the legend's entry list and its text painter start here. Text is centred
			// vertically, so in a tall cell it sits level with a centred box.
			legendObjects = new ArrayList();
			textPainter = new TextPainter();
			textPainter.VerticalAlignment = StringAlignment.Center;
		}

		/// <summary>Places the legend entries in rows (or columns) inside the legend and sizes the text and box
		/// rectangles they share.</summary>
		private void ResizeLegendObjects()
		{
			// This early return stops the divisions below from running with zero rows.
			if (legendObjects == null || legendObjects.Count == 0)
				return;
			// A horizontal legend puts every entry in a single row. A vertical legend uses
			// NumberOfColumns, with a floor of 1. Rows round up: 7 entries in 3 columns give
			// (7+2)/3 = 3 rows.
			int columns = DisplayHorizontal ? legendObjects.Count : Math.Max(1, NumberOfColumns);
			int rows = (legendObjects.Count + columns - 1) / columns;
			int innerWidth = Math.Max(1, Size.Width - propMarginLeft - propMarginRight);
			int innerHeight = Math.Max(1, Size.Height - propMarginTop - propMarginBottom);
			// Every cell gets the same size. With a legend of 120 x 60 and margins of 5, the inner
			// area is 110 x 50, so 3 columns and 3 rows give cells of 36 x 16. Entry 4 then lands
			// at column 1, row 1, which is (41, 21).
			int cellWidth = Math.Max(1, innerWidth / columns);
			int cellHeight = Math.Max(1, innerHeight / rows);
			for (int i = 0; i < legendObjects.Count; i++)
			{
				LegendObject entry = (LegendObject)legendObjects[i];
				entry.Location = new Point(propMarginLeft + (i % columns) * cellWidth, propMarginTop + (i / columns) * cellHeight);
				entry.Size = new Size(cellWidth, cellHeight);
			}
			// The box and text rectangles are computed once from the shared cell size and hold for
			// every entry.
			AlignBoxes(new Size(cellWidth, cellHeight));
		}

		private void AlignBoxes()
		{
			// After ResizeLegendObjects all entries have the same size, so the first entry stands
			// for all of them. An empty list changes nothing.
			if (legendObjects != null && legendObjects.Count > 0)
				AlignBoxes(((LegendObject)legendObjects[0]).Size);
		}

		/// <summary>Puts the box at the side BoxAlignment names and gives the text the rest of the cell.</summary>
		private void AlignBoxes(Size cell)
		{
			Size box = BoxSize;
			const int gap = 3;
			// The gap is counted on both sides of the box. A cell 36 wide with a 10-wide box
			// leaves 36 - 10 - 6 = 20 for text, with a floor of 1.
			int textWidth = Math.Max(1, cell.Width - box.Width - 2 * gap);
			switch (BoxAlignment)
			{
				case LegendBoxAlignment.RightTop:
				case LegendBoxAlignment.RightCenter:
				case LegendBoxAlignment.RightBottom:
					textRectangle = new Rectangle(0, 0, textWidth, cell.Height);
					boxLocation = new Point(textWidth + gap, VerticalBoxOffset(cell, box));
					break;
				case LegendBoxAlignment.CenterTop:
					// For top and bottom placement the box is centred across the full cell width.
					// The text keeps the full width and loses only the box height plus the gap.
					boxLocation = new Point((cell.Width - box.Width) / 2, 0);
					textRectangle = new Rectangle(0, box.Height + gap, cell.Width, Math.Max(1, cell.Height - box.Height - gap));
					break;
				case LegendBoxAlignment.CenterBottom:
					textRectangle = new Rectangle(0, 0, cell.Width, Math.Max(1, cell.Height - box.Height - gap));
					boxLocation = new Point((cell.Width - box.Width) / 2, cell.Height - box.Height);
					break;
				default:
					// This branch covers the left alignments and any value not listed above. The
					// box sits at x = 0 and the text starts at box width + 3, which is 13 for a
					// 10-wide box.
					boxLocation = new Point(0, VerticalBoxOffset(cell, box));
					textRectangle = new Rectangle(box.Width + gap, 0, textWidth, cell.Height);
					break;
			}
		}

		private int VerticalBoxOffset(Size cell, Size box)
		{
			switch (BoxAlignment)
			{
				case LegendBoxAlignment.LeftTop:
				case LegendBoxAlignment.RightTop:
					return 0;
				case LegendBoxAlignment.LeftBottom:
				case LegendBoxAlignment.RightBottom:
					return cell.Height - box.Height;
				default:
					// With a cell 16 high and a box 10 high, the centred offset is 3 and the
					// bottom offset is 6. If the box is taller than the cell, the offset goes
					// negative.
					return (cell.Height - box.Height) / 2;
			}
		}
	}

	internal partial class PieLabelGeneratorSmartLabel
	{
		public PieLabelGeneratorSmartLabel(ArrayList markerList, RectangleF maxBoundingRect, Grid grid, SeriesDrawing seriesDrawing, TextPainter labelPainter)
			: base(markerList, maxBoundingRect, grid, seriesDrawing)
		{
			pieLabelPainter = labelPainter;
			// The font is read once from the painter and cached alongside it. All four quadrant
			// index lists start empty.
			pieLabelFont = labelPainter.Font;
			m_leftTopIndicies = new ArrayList();
			m_leftBottomIndicies = new ArrayList();
			m_rightTopIndicies = new ArrayList();
			m_rightBottomIndicies = new ArrayList();
		}

		/// <summary>The label columns left and right of the pie's exploded bounds, within the grid.</summary>
		private void CalculateLabelBoundingBoxes()
		{
			RectangleF area = new RectangleF(0, 0, m_grid.Size.Width, m_grid.Size.Height);
			// Each label column runs from the grid edge to the exploded pie bounds, with the
			// buffer between them, clamped to the grid. For example, in a 400-wide grid with pie
			// bounds from 100 to 300 and a buffer of 10, the columns are 0–90 and 310–400.
			float left = Math.Max(area.Left, m_maxBoundingRect.Left - boundingBoxBuffer);
			float right = Math.Min(area.Right, m_maxBoundingRect.Right + boundingBoxBuffer);
			// Math.Max(0, ...) gives a zero-width column instead of a negative one when the pie
			// reaches the grid edge. Both columns share the pie's top and height.
			rectLeftBoundingBox = new RectangleF(area.Left, m_maxBoundingRect.Top, Math.Max(0, left - area.Left), m_maxBoundingRect.Height);
			rectRightBoundingBox = new RectangleF(right, m_maxBoundingRect.Top, Math.Max(0, area.Right - right), m_maxBoundingRect.Height);
			m_leftRectWid = rectLeftBoundingBox.Width;
			m_leftRectHt = rectLeftBoundingBox.Height;
			m_rightRectWid = rectRightBoundingBox.Width;
			m_rightRectHt = rectRightBoundingBox.Height;
		}

		/// <summary>For each slice, the point on its rim and the point on the fully exploded bounds along its
		/// centre radial.</summary>
		private void DetermineMaxExplodeBoundaryLines()
		{
			m_maxRectPt = new PointF[m_markerList.Count];
			m_onRectPt = new PointF[m_markerList.Count];
			for (int i = 0; i < m_markerList.Count; i++)
			{
				MarkerPieBase marker = (MarkerPieBase)m_markerList[i];
				RectangleF max = marker.PieRectMaxExplode;
				m_onRectPt[i] = marker.PeripheralPoint(marker.CenterAngle);
				// The second point uses the centre and half-sizes of the fully exploded rectangle
				// as the ellipse radii, at the same centre angle as the rim point. The pair of
				// points follows that radial outward.
				m_maxRectPt[i] = marker.PeripheralPoint(max.X + max.Width / 2, max.Y + max.Height / 2, max.Width / 2, max.Height / 2, marker.CenterAngle);
			}
		}
	}

	public partial class SeriesMarkerPieBase
	{
		/// <summary>The bounds of the pie with every slice fully exploded.</summary>
		private void GetMaxBoundingRect()
		{
			RectangleF bounds = RectangleF.Empty;
			foreach (MarkerPieBase marker in markerList)
				bounds = bounds.IsEmpty ? marker.PieRectMaxExplode : RectangleF.Union(bounds, marker.PieRectMaxExplode);
			m_maxBoundingRect = bounds;
		}
	}
}

namespace SolvoTro.IxsaVex.Charting
{
	internal partial class LayoutData
	{
		public new Layout this[int index]
		{
			// This indexer hides the base indexer and casts to Layout, so an element of any other
			// type throws on read.
			get { return (Layout)base[index]; }
			set { base[index] = value; }
		}
	}
}

namespace SolvoTro.IxsaVex.Charting
{
	public partial class Symbol
	{
		/// <summary>A square shape symbol of 8 pixels, white with a black outline (the property defaults).</summary>
		public Symbol()
		{
			propOutline = new Line(Color.Black, 1);
			// Subscribing here means that later changes to the outline or background run handlers
			// on this symbol.
			propOutline.PropertyChangedEvent += new PropertyChangedEventHandler(this.PropertyChangedHandler);
			propOutlineEnabled = true;
			propBackground = new Background(0, Color.White);
			propBackground.PropertyChangedEvent += new PropertyChangedEventHandler(this.PropertyChanged);
			propSymbolType = SymbolType.Shape;
			propSymbolShape = SymbolShape.Square;
			propSymbolPattern = SymbolPattern.PlusSign;
			propSymbolSize = 8;
			propPatternLineThickness = 1;
			propPatternLineColor = Color.Black;
			// This runs last, so the bounds are computed from the default shape and size set
			// above.
			RecalcBoundingRect();
		}
	}
}

// The per-data-point markers the series markers (SeriesMarker2D*) build: the base with symbols, labels,
// error bars and image map output, the line segment, the 2D bar, bubble, candle-stick, Gantt and
// high-low shapes, and the base of the pie slices.
using System;
using System.Collections;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Text;
using System.Web;
using System.Web.UI;
using System.Windows.Forms;
using SolvoTro.IxsaVex.SeriesData;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>One data point of a series as drawn on the grid.</summary>
	public class MarkerBase : VisualGridObject
	{
		/// <summary>
		/// Used for the error-bar axes and for converting image map coordinates.
		/// </summary>
		internal Grid grid;
		internal SeriesDrawing seriesDrawing;
		/// <summary>
		/// Index of the point in its series; every visibility check and every user label, URL and
		/// tooltip lookup uses it.
		/// </summary>
		internal int DataPoint;
		/// <summary>
		/// The point in grid coordinates. For high-low and candle-stick markers it holds the high.
		/// </summary>
		internal PointF Point;
		internal TextPainter.LabelPosition labelPos;
		/// <summary>
		/// The parts GetLabel joins. Neither constructor leaves it null.
		/// </summary>
		internal ArrayList markerLabelData;

		/// <summary>
		/// Only markerLabelData is set here; grid, seriesDrawing and the point keep their default
		/// values.
		/// </summary>
		protected MarkerBase()
		{
			markerLabelData = new ArrayList();
		}

		public MarkerBase(Grid grid, SeriesDrawing seriesDrawing, int dataPoint, PointF point, TextPainter.LabelPosition labelPos, ArrayList markerLabelData)
		{
			this.grid = grid;
			this.seriesDrawing = seriesDrawing;
			this.DataPoint = dataPoint;
			this.Point = point;
			this.labelPos = labelPos;
			// A null list is replaced by an empty one, so the foreach in GetLabel needs no null
			// check.
			this.markerLabelData = markerLabelData == null ? new ArrayList() : markerLabelData;
		}

		/// <summary>Where the symbol of the point is drawn.</summary>
		public virtual PointF GetSymbolPoint()
		{
			// The base class uses the stored point, while pie slices override this to use a point
			// on their rim.
			return Point;
		}

		/// <summary>Where the label of the point is drawn: the marker label gap above the point.</summary>
		protected virtual PointF GetMarkerLabelPoint()
		{
			// Screen Y grows downward, so subtracting the gap puts the label above the point; for
			// example, point (50, 100) with a gap of 5 gives (50, 95).
			return new PointF(Point.X, Point.Y - seriesDrawing.MarkerLabelGap);
		}

		/// <summary>
		/// Does nothing in the base class, and the base constructor never calls it; MarkerPieBase
		/// overrides it to shift the slice.
		/// </summary>
		protected virtual void ExplodeRect(ref RectangleF rect, float explode)
		{
		}

		/// <summary>
		/// Draws nothing in the base class. Symbols, labels and error bars have their own paint
		/// calls.
		/// </summary>
		public override void Paint(PaintEventArgs e)
		{
		}

		public virtual void PaintSymbols(PaintEventArgs e)
		{
			// Any exception while painting this point is swallowed, and the rest of the point's
			// symbol is not drawn.
			try
			{
				if (!seriesDrawing.IsDataPointVisible(DataPoint))
					return;
				PointF p = GetSymbolPoint();
				float size = seriesDrawing.Symbol.Size;
				// Draws a square of side Size centred on the symbol point; size 8 at (50, 100)
				// gives the rectangle (46, 96, 8, 8).
				seriesDrawing.Symbol.Paint(e, new RectangleF(p.X - size / 2, p.Y - size / 2, size, size));
			}
			catch (Exception)
			{
			}
		}

		/// <summary>The label text: the user's label for the point, else the formatted values joined by commas.</summary>
		public virtual string GetLabel(int dataPoint)
		{
			// A non-null user label always wins, even over the value parts.
			object user = seriesDrawing.GetUserMarkerLabel(dataPoint);
			if (user != null)
				return user.ToString();
			StringBuilder text = new StringBuilder();
			// Each part is appended through its ToString; the parts 12.5 and "40%" give "12.5,
			// 40%".
			foreach (object part in markerLabelData)
			{
				if (text.Length > 0)
					text.Append(", ");
				text.Append(part);
			}
			return text.ToString();
		}

		public virtual void PaintLabels(PaintEventArgs e)
		{
			try
			{
				if (!seriesDrawing.IsDataPointVisible(DataPoint))
					return;
				// MarkerLabelProperties belongs to the series drawing and is shared by all of its
				// points, so each marker sets the alignment for its own position before drawing.
				seriesDrawing.MarkerLabelProperties.AutoSetAlignment(labelPos);
				seriesDrawing.MarkerLabelProperties.DrawString(e, GetLabel(DataPoint), GetMarkerLabelPoint());
			}
			catch (Exception)
			{
			}
		}

		/// <summary>The plus and minus extent of the error bar of the point along the component.</summary>
		private bool GetErrorExtent(ErrorBarBase bar, SeriesComponent comp, out double value, out double plus, out double minus)
		{
			// The error bar is built around the point's own value on the given component.
			Series series = seriesDrawing.GetSeries();
			value = series.GetValue(comp, DataPoint);
			double delta = bar.GetErrorAmount(seriesDrawing, comp, value);
			// A side that is switched off collapses onto the value; for value 10 and delta 2, plus
			// is 12 and minus is 8, or minus stays 10 when the minus bar is off.
			plus = bar.DisplayPlusBar ? value + delta : value;
			minus = bar.DisplayMinusBar ? value - delta : value;
			// A delta of zero or less reports no bar, and the callers then draw nothing.
			return delta > 0;
		}

		public virtual void PaintXErrorBar(PaintEventArgs e)
		{
			try
			{
				double value, plus, minus;
				ErrorBarX bar = grid.ErrorBarX;
				// The series' prime X axis is used when it is mapped there. The cast gives both
				// branches of the conditional the type Axis2DLinear.
				Axis2DLinear axis = seriesDrawing.MapToXPrime ? (Axis2DLinear)grid.AxisXPrime : grid.AxisX;
				// Visibility is tested first, so GetErrorExtent is not called for a hidden point.
				if (!seriesDrawing.IsDataPointVisible(DataPoint) || !GetErrorExtent(bar, SeriesComponent.X, out value, out plus, out minus))
					return;
				PointF p = GetSymbolPoint();
				// The minus and plus values are transformed into pixels along the axis, and the
				// bar runs horizontally at the symbol's Y.
				float x1 = axis.TransformPoint(minus), x2 = axis.TransformPoint(plus);
				bar.LineProperties.PaintLine(e, new PointF(x1, p.Y), new PointF(x2, p.Y));
				// The end caps are 6 pixels tall, 3 on each side of the bar.
				bar.LineProperties.PaintLine(e, new PointF(x1, p.Y - 3), new PointF(x1, p.Y + 3));
				bar.LineProperties.PaintLine(e, new PointF(x2, p.Y - 3), new PointF(x2, p.Y + 3));
			}
			catch (Exception)
			{
			}
		}

		public virtual void PaintYErrorBar(PaintEventArgs e)
		{
			try
			{
				double value, plus, minus;
				ErrorBarY bar = grid.ErrorBarY;
				// This mirrors the X bar: it uses the prime Y axis when the series is mapped
				// there, and draws a vertical bar with 6-pixel-wide caps.
				Axis2DLinear axis = seriesDrawing.MapToYPrime ? (Axis2DLinear)grid.AxisYPrime : grid.AxisY;
				if (!seriesDrawing.IsDataPointVisible(DataPoint) || !GetErrorExtent(bar, SeriesComponent.Y, out value, out plus, out minus))
					return;
				PointF p = GetSymbolPoint();
				float y1 = axis.TransformPoint(minus), y2 = axis.TransformPoint(plus);
				bar.LineProperties.PaintLine(e, new PointF(p.X, y1), new PointF(p.X, y2));
				bar.LineProperties.PaintLine(e, new PointF(p.X - 3, y1), new PointF(p.X + 3, y1));
				bar.LineProperties.PaintLine(e, new PointF(p.X - 3, y2), new PointF(p.X + 3, y2));
			}
			catch (Exception)
			{
			}
		}

		public override bool IsPointInObject(System.Drawing.Point p)
		{
			if (!seriesDrawing.IsDataPointVisible(DataPoint))
				return false;
			PointF c = GetSymbolPoint();
			// The hit box has a half-size of at least 4, so a small symbol stays clickable; size 6
			// gives 4 and size 12 gives 6. The test is a square, not a circle.
			float r = Math.Max(4, seriesDrawing.Symbol.Size / 2f);
			return Math.Abs(p.X - c.X) <= r && Math.Abs(p.Y - c.Y) <= r;
		}

		/// <summary>Hit test that also reports the point's series, index and values.</summary>
		public override bool IsPointInObject(System.Drawing.Point p, MarkerMouseEventArgs markerArgs)
		{
			// This virtual call runs a subclass's own shape test, such as the bar rectangle or the
			// bubble circle.
			if (!IsPointInObject(p))
				return false;
			if (markerArgs != null)
			{
				markerArgs.SeriesDrawing = seriesDrawing;
				markerArgs.DataPoint = DataPoint;
				Series series = seriesDrawing.GetSeries();
				// AxisValues may be null, in which case only the series and the point index are
				// reported.
				if (markerArgs.AxisValues != null)
				{
					markerArgs.AxisValues.XValue = series.GetValue(SeriesComponent.X, DataPoint);
					markerArgs.AxisValues.YValue = series.GetValue(SeriesComponent.Y, DataPoint);
				}
			}
			return true;
		}

		public override void WriteImageMapInfo(HtmlTextWriter output)
		{
			PointF c = GetSymbolPoint();
			// Symbol.Size / 2 is integer division here, so a size of 9 gives 4.
			int r = Math.Max(4, seriesDrawing.Symbol.Size / 2);
			WriteImageMapRect(grid, output, new Rectangle((int)c.X - r, (int)c.Y - r, 2 * r, 2 * r), GetUrl(DataPoint), GetMarkerToolTip(DataPoint), GetExtraString(DataPoint));
		}

		public string GetUrl(int dataPoint)
		{
			object value = seriesDrawing.GetUserMarkerUrl(dataPoint);
			// Uses the point's own URL, else the series-wide ImageMapUrl.
			return value != null ? value.ToString() : seriesDrawing.ImageMapUrl;
		}

		public string GetMarkerToolTip(int dataPoint)
		{
			object value = seriesDrawing.GetUserMarkerToolTip(dataPoint);
			// Without a user tooltip, the label text serves as the tooltip.
			return value != null ? value.ToString() : GetLabel(dataPoint);
		}

		public string GetExtraString(int dataPoint)
		{
			object value = seriesDrawing.GetUserMarkerExtraString(dataPoint);
			return value != null ? value.ToString() : seriesDrawing.ImageMapExtraString;
		}

		/// <summary>Writes a polygon area of the image map; the points are in grid coordinates.</summary>
		public void WriteImageMapPoly(Grid grid, HtmlTextWriter output, PointF[] points, string url, string tooltipText, string customText)
		{
			StringBuilder coords = new StringBuilder();
			foreach (PointF pt in points)
			{
				// Each point is truncated to integers before being converted to chart coordinates.
				System.Drawing.Point chartPt = grid.GridToChartCoords(new System.Drawing.Point((int)pt.X, (int)pt.Y));
				if (coords.Length > 0)
					coords.Append(' ');
				// Coordinates are written as "x,y" pairs separated by spaces, for example "10,20
				// 30,40".
				coords.Append(chartPt.X).Append(',').Append(chartPt.Y);
			}
			string tag;
			// With no URL, the formatter without an href is used. The URL and tooltip are
			// HTML-attribute encoded; customText is written unchanged.
			if (url == null || url.Length == 0)
				tag = string.Format(imageMapFormatter, "POLY", coords, HttpUtility.HtmlAttributeEncode(tooltipText), customText);
			else
				tag = string.Format(imageMapUrlFormatter, "POLY", coords, HttpUtility.HtmlAttributeEncode(url), HttpUtility.HtmlAttributeEncode(tooltipText), customText);
			// A newline before each tag puts each area on its own line.
			output.Write(output.NewLine);
			output.Write(tag);
		}
	}

	/// <summary>A point of a line: the segment from the previous point to this one.</summary>
	public class Marker2DLine : MarkerBase
	{
		/// <summary>
		/// The previous point's marker. It is null for the first point, which therefore draws no
		/// segment.
		/// </summary>
		internal Marker2DLine prev;
		/// <summary>Where a stick from the point ends: on the zero line of the X axis (the centre for polar).</summary>
		internal PointF pointXAxisZero;

		public Marker2DLine(Grid grid, SeriesDrawing seriesDrawing, int dataPoint, PointF point, Marker2DLine prev, float xAxisZero, TextPainter.LabelPosition labelPos, ArrayList markerLabelData)
			: base(grid, seriesDrawing, dataPoint, point, labelPos, markerLabelData)
		{
			this.prev = prev;
			// The stick runs straight down or up to the zero line at the same X.
			this.pointXAxisZero = new PointF(point.X, xAxisZero);
		}

		public override void Paint(PaintEventArgs e)
		{
			try
			{
				// A segment needs both of its ends visible, so a hidden point breaks the line on
				// both of its sides.
				if (prev != null && seriesDrawing.LinesOn && seriesDrawing.IsDataPointVisible(DataPoint) && seriesDrawing.IsDataPointVisible(prev.DataPoint))
					seriesDrawing.MarkerLine.PaintLine(e, prev.Point, Point);
				// Sticks do not depend on the previous point.
				if (seriesDrawing.SticksOn && seriesDrawing.IsDataPointVisible(DataPoint))
					seriesDrawing.MarkerLine.PaintLine(e, pointXAxisZero, Point);
			}
			catch (Exception)
			{
			}
		}
	}

	/// <summary>A bar of a bar chart.</summary>
	public class Marker2DBar : MarkerBase
	{
		internal RectangleF rect;

		public Marker2DBar(Grid grid, SeriesDrawing seriesDrawing, int dataPoint, PointF point, RectangleF rect, TextPainter.LabelPosition labelPos, ArrayList markerLabelData)
			: base(grid, seriesDrawing, dataPoint, point, labelPos, markerLabelData)
		{
			this.rect = rect;
		}

		public override void Paint(PaintEventArgs e)
		{
			try
			{
				// A hidden point, or a bar of zero or negative width or height, draws nothing.
				if (!seriesDrawing.IsDataPointVisible(DataPoint) || rect.Width <= 0 || rect.Height <= 0)
					return;
				// A fill set for the single point overrides the series fill.
				Background fill = seriesDrawing.GetDataPointMarkerFillSpecified(DataPoint) ? seriesDrawing.GetDataPointMarkerFill(DataPoint) : seriesDrawing.MarkerFill;
				fill.FillRect(e, rect);
				if (seriesDrawing.MarkerOutlineEnabled)
					seriesDrawing.MarkerOutline.PaintRect(e, rect);
			}
			catch (Exception)
			{
			}
		}

		protected override PointF GetMarkerLabelPoint()
		{
			// For rect (10, 50, 20, 40) and a gap of 5, Bottom gives (20, 95). Any position not
			// listed, including Top, gives the point above the centre, here (20, 45).
			if (labelPos == TextPainter.LabelPosition.Bottom)
				return new PointF(rect.X + rect.Width / 2, rect.Bottom + seriesDrawing.MarkerLabelGap);
			if (labelPos == TextPainter.LabelPosition.Right)
				return new PointF(rect.Right + seriesDrawing.MarkerLabelGap, rect.Y + rect.Height / 2);
			if (labelPos == TextPainter.LabelPosition.Left)
				return new PointF(rect.X - seriesDrawing.MarkerLabelGap, rect.Y + rect.Height / 2);
			return new PointF(rect.X + rect.Width / 2, rect.Y - seriesDrawing.MarkerLabelGap);
		}

		public override bool IsPointInObject(System.Drawing.Point p)
		{
			return seriesDrawing.IsDataPointVisible(DataPoint) && rect.Contains(p);
		}

		public override void WriteImageMapInfo(HtmlTextWriter output)
		{
			// Rectangle.Round rounds the position and size to whole pixels.
			WriteImageMapRect(grid, output, System.Drawing.Rectangle.Round(rect), GetUrl(DataPoint), GetMarkerToolTip(DataPoint), GetExtraString(DataPoint));
		}
	}

	/// <summary>A bubble: a circle of the given radius about the point.</summary>
	public class Marker2DBubble : MarkerBase
	{
		internal float radius;

		public Marker2DBubble(Grid grid, SeriesDrawing seriesDrawing, int dataPoint, PointF point, float radius, TextPainter.LabelPosition labelPos, ArrayList markerLabelData)
			: base(grid, seriesDrawing, dataPoint, point, labelPos, markerLabelData)
		{
			// The absolute value means a negative radius draws the same bubble as a positive one.
			this.radius = Math.Abs(radius);
		}

		private RectangleF Circle
		{
			// This is the bounding square; radius 10 at (50, 50) gives (40, 40, 20, 20).
			get { return new RectangleF(Point.X - radius, Point.Y - radius, 2 * radius, 2 * radius); }
		}

		public override void Paint(PaintEventArgs e)
		{
			try
			{
				if (!seriesDrawing.IsDataPointVisible(DataPoint) || radius <= 0)
					return;
				Background fill = seriesDrawing.GetDataPointMarkerFillSpecified(DataPoint) ? seriesDrawing.GetDataPointMarkerFill(DataPoint) : seriesDrawing.MarkerFill;
				fill.FillEllipse(e, Circle);
				if (seriesDrawing.MarkerOutlineEnabled)
					seriesDrawing.MarkerOutline.PaintCircle(e, Circle);
			}
			catch (Exception)
			{
			}
		}

		protected override PointF GetMarkerLabelPoint()
		{
			// The label sits at the bubble's centre instead of above it.
			return Point;
		}

		public override bool IsPointInObject(System.Drawing.Point p)
		{
			float dx = p.X - Point.X, dy = p.Y - Point.Y;
			// Compares squared distances, so no square root is needed; a click at (56, 58) is 10
			// pixels from (50, 50) and hits a bubble of radius 10.
			return seriesDrawing.IsDataPointVisible(DataPoint) && dx * dx + dy * dy <= radius * radius;
		}

		public override void WriteImageMapInfo(HtmlTextWriter output)
		{
			// The image map uses the bounding square, so its corners outside the circle also count
			// as a hit.
			WriteImageMapRect(grid, output, System.Drawing.Rectangle.Round(Circle), GetUrl(DataPoint), GetMarkerToolTip(DataPoint), GetExtraString(DataPoint));
		}
	}

	/// <summary>A high-low line with open and close ticks.</summary>
	public class Marker2DHighLow : MarkerBase
	{
		/// <summary>
		/// The inherited Point holds the high, and these hold the other three prices.
		/// </summary>
		internal PointF low, open, close;
		internal bool hasOpen, hasClose;

		public Marker2DHighLow(Grid grid, SeriesDrawing seriesDrawing, int dataPoint, PointF high, PointF low, PointF open, PointF close, bool hasOpen, bool hasClose, TextPainter.LabelPosition labelPos, ArrayList markerLabelData)
			: base(grid, seriesDrawing, dataPoint, high, labelPos, markerLabelData)
		{
			this.low = low;
			this.open = open;
			this.close = close;
			this.hasOpen = hasOpen;
			this.hasClose = hasClose;
		}

		public override void Paint(PaintEventArgs e)
		{
			try
			{
				if (!seriesDrawing.IsDataPointVisible(DataPoint))
					return;
				Line line = seriesDrawing.MarkerLine;
				// The vertical line runs from low to high. The open tick extends to the left of
				// its point and the close tick to the right.
				line.PaintLine(e, low, Point);
				if (hasOpen)
					line.PaintLine(e, new PointF(open.X - seriesDrawing.TickWidthOpen, open.Y), open);
				if (hasClose)
					line.PaintLine(e, close, new PointF(close.X + seriesDrawing.TickWidthClose, close.Y));
			}
			catch (Exception)
			{
			}
		}

		public override bool IsPointInObject(System.Drawing.Point p)
		{
			// A click hits within 4 pixels of the line's X, between the high and low Y in either
			// order. The ticks are not part of the test.
			return seriesDrawing.IsDataPointVisible(DataPoint) && Math.Abs(p.X - Point.X) <= 4 && p.Y >= Math.Min(Point.Y, low.Y) && p.Y <= Math.Max(Point.Y, low.Y);
		}
	}

	/// <summary>A candle: the high-low wick and a box from open to close, filled when the close is lower.</summary>
	public class Marker2DCandleStick : MarkerBase
	{
		internal PointF low, open, close;

		public Marker2DCandleStick(Grid grid, SeriesDrawing seriesDrawing, int dataPoint, PointF high, PointF low, PointF open, PointF close, TextPainter.LabelPosition labelPos, ArrayList markerLabelData)
			: base(grid, seriesDrawing, dataPoint, high, labelPos, markerLabelData)
		{
			this.low = low;
			this.open = open;
			this.close = close;
		}

		private RectangleF Box
		{
			get
			{
				float half = seriesDrawing.CandleStickBoxWidth / 2f;
				// The box spans from the higher point on screen down to the other one; equal open
				// and close give a box of zero height.
				return new RectangleF(Point.X - half, Math.Min(open.Y, close.Y), 2 * half, Math.Abs(open.Y - close.Y));
			}
		}

		public override void Paint(PaintEventArgs e)
		{
			try
			{
				if (!seriesDrawing.IsDataPointVisible(DataPoint))
					return;
				seriesDrawing.MarkerLine.PaintLine(e, low, Point);
				// Because screen Y grows downward, a larger close Y means the close lies below the
				// open. The brush is disposed when the using block ends.
				bool lower = close.Y > open.Y;
				using (Brush brush = new SolidBrush(lower ? seriesDrawing.ColorCloseLower : seriesDrawing.ColorCloseHigher))
				{
					e.Graphics.FillRectangle(brush, Box);
				}
				// The outline is drawn after the fill so it stays visible on top.
				seriesDrawing.MarkerLine.PaintRect(e, Box);
			}
			catch (Exception)
			{
			}
		}

		public override bool IsPointInObject(System.Drawing.Point p)
		{
			// The wick part only matches while the high's Y is at most the low's Y.
			return seriesDrawing.IsDataPointVisible(DataPoint) && (Box.Contains(p) || (Math.Abs(p.X - Point.X) <= 3 && p.Y >= Point.Y && p.Y <= low.Y));
		}

		public override void WriteImageMapInfo(HtmlTextWriter output)
		{
			WriteImageMapRect(grid, output, System.Drawing.Rectangle.Round(Box), GetUrl(DataPoint), GetMarkerToolTip(DataPoint), GetExtraString(DataPoint));
		}
	}

	/// <summary>A Gantt bar from start to finish, with the completed percent (the Close value) of it
	/// filled by the completion fill.</summary>
	public class Marker2DGantt : Marker2DBar
	{
		internal float xComplete;

		public Marker2DGantt(Grid grid, SeriesDrawing seriesDrawing, int dataPoint, PointF point, RectangleF rect, TextPainter.LabelPosition labelPos, ArrayList markerLabelData, double percentComplete)
			: base(grid, seriesDrawing, dataPoint, point, rect, labelPos, markerLabelData)
		{
			// The percent is clamped to 0 to 100. With rect X 100 and width 200, 25% gives 150,
			// and 150% gives 300.
			this.xComplete = rect.X + rect.Width * (float)Math.Max(0, Math.Min(100, percentComplete)) / 100f;
		}

		public override void Paint(PaintEventArgs e)
		{
			// The base draws the whole bar first, and the completed part is then painted over it.
			base.Paint(e);
			try
			{
				// At 0% xComplete equals rect.X, so no completion fill is drawn.
				if (seriesDrawing.IsDataPointVisible(DataPoint) && xComplete > rect.X)
				{
					RectangleF done = new RectangleF(rect.X, rect.Y, Math.Min(xComplete, rect.Right) - rect.X, rect.Height);
					seriesDrawing.GanttCompletionFill.FillRect(e, done);
				}
			}
			catch (Exception)
			{
			}
		}
	}

	/// <summary>The base of the pie slices: the slice geometry, its label and the points on its rim.</summary>
	public partial class MarkerPieBase : MarkerBase
	{
		/// <summary>
		/// Holds the label point, leader line points, rotation, position and painter that
		/// PaintLabels reads.
		/// </summary>
		internal PieLabel PieLabel = new PieLabel();
		/// <summary>
		/// The bounding square of the slice's circle after the explode shift. The 3D constructor
		/// reshapes it into an ellipse.
		/// </summary>
		protected RectangleF m_pieRect;
		protected PointF m_pieCenter;
		protected float m_startAngle;
		protected float m_angleSpan;
		protected float m_pieRadius;
		/// <summary>
		/// The explode expressed in pixels.
		/// </summary>
		protected float m_explodeDistance;
		/// <summary>The centre angle of the slice in radians.</summary>
		protected double m_centerAngle;
		/// <summary>The centre angle of the slice in degrees.</summary>
		protected float m_centerAngleCircle;
		/// <summary>
		/// The label anchor on the rim at the centre angle, pushed out by the explode distance.
		/// </summary>
		protected PointF propPeripheralLabelPoint;
		/// <summary>
		/// The square that would hold the pie if a slice were exploded by the maximum.
		/// </summary>
		protected RectangleF m_pieRectMaxExplode;
		protected float m_percentage;
		/// <summary>The largest explode of the pie's slices, in percent of the radius.</summary>
		internal float m_maxExplode;

		protected MarkerPieBase()
		{
		}

		public MarkerPieBase(Grid grid, SeriesDrawing seriesDrawing, int dataPoint, PointF center, float radius, float startAngle, float angleSpan, ArrayList markerLabelData, float percentage, float maxExplode, TextPainter labelPainter)
			: base(grid, seriesDrawing, dataPoint, center, TextPainter.LabelPosition.Center, markerLabelData)
		{
			m_pieCenter = center;
			m_pieRadius = radius;
			m_startAngle = startAngle;
			m_angleSpan = angleSpan;
			m_percentage = percentage;
			m_maxExplode = maxExplode;
			// Start 30 with span 60 gives a centre angle of 60 degrees, about 1.047 radians.
			m_centerAngleCircle = startAngle + angleSpan / 2f;
			m_centerAngle = m_centerAngleCircle * Math.PI / 180.0;
			// The explode is a percent of the radius; radius 100 with explode 10 gives 10 pixels.
			m_explodeDistance = radius * seriesDrawing.GetDataPointExplode(dataPoint) / 100f;
			// ExplodeRect reads the centre, the radius and the centre angle, so it must run after
			// they are set.
			ExplodeRect(ref m_pieRect, m_explodeDistance);
			float maxDistance = radius * maxExplode / 100f;
			// Radius 100 with maxExplode 20 gives a distance of 20 and a square of side 240
			// centred on the pie.
			m_pieRectMaxExplode = new RectangleF(center.X - radius - maxDistance, center.Y - radius - maxDistance, 2 * (radius + maxDistance), 2 * (radius + maxDistance));
			PieLabel.PieLabelPainter = labelPainter;
			propPeripheralLabelPoint = TransformPoint(m_centerAngle, m_pieRadius + m_explodeDistance);
		}

		/// <summary>Moves the slice out along its centre radial by the explode distance.</summary>
		protected override void ExplodeRect(ref RectangleF rect, float explode)
		{
			// An explode of zero or less gives no offset. At a centre angle of 90 degrees and an
			// explode of 10, dx is about 0 and dy is 10, so the slice moves down on screen.
			float dx = explode > 0 ? (float)Math.Cos(m_centerAngle) * explode : 0;
			float dy = explode > 0 ? (float)Math.Sin(m_centerAngle) * explode : 0;
			// The rectangle is always a square of side 2r; only its position changes.
			rect = new RectangleF(m_pieCenter.X - m_pieRadius + dx, m_pieCenter.Y - m_pieRadius + dy, 2 * m_pieRadius, 2 * m_pieRadius);
		}

		public RectangleF PieRect { get { return m_pieRect; } }
		public PointF PieCenter { get { return m_pieCenter; } }
		public float CenterAngle { get { return m_centerAngleCircle; } }
		public float AngleSpan { get { return m_angleSpan; } }
		public float StartAngle { get { return m_startAngle; } }
		public float EndAngle { get { return m_startAngle + m_angleSpan; } }
		public RectangleF PieRectMaxExplode { get { return m_pieRectMaxExplode; } }
		public PointF PeripheralLabelPoint { get { return propPeripheralLabelPoint; } }

		/// <summary>The point at the angle (radians) and distance from the pie centre.</summary>
		protected PointF TransformPoint(double angle, float radius)
		{
			// With Y growing downward, positive angles turn clockwise on screen.
			return new PointF(m_pieCenter.X + (float)Math.Cos(angle) * radius, m_pieCenter.Y + (float)Math.Sin(angle) * radius);
		}

		/// <summary>The point on the rim of the (exploded) slice at the angle in degrees.</summary>
		public PointF PeripheralPoint(float angle)
		{
			// The centre and radii come from m_pieRect, so the result follows both the explode
			// shift and the 3D ellipse.
			return PeripheralPoint(m_pieRect.X + m_pieRect.Width / 2f, m_pieRect.Y + m_pieRect.Height / 2f, m_pieRect.Width / 2f, m_pieRect.Height / 2f, angle);
		}

		/// <summary>The point at the angle in degrees on the ellipse of the radii about (x, y).</summary>
		public PointF PeripheralPoint(float x, float y, float radiusX, float radiusY, float angle)
		{
			double rad = angle * Math.PI / 180.0;
			return new PointF(x + (float)Math.Cos(rad) * radiusX, y + (float)Math.Sin(rad) * radiusY);
		}

		/// <summary>The label of the slice: the user's label, else the value and percent parts.</summary>
		public string GetMarkerLabel()
		{
			return GetLabel(DataPoint);
		}

		/// <summary>The label cut to the series' pie label threshold length (0: no limit).</summary>
		public string CheckLabelSize(string label)
		{
			// A null label becomes the empty string, so DrawString never receives null.
			if (label == null)
				return "";
			return label;
		}

		public override PointF GetSymbolPoint()
		{
			// The symbol sits on the rim at the slice's centre angle.
			return PeripheralPoint(CenterAngle);
		}

		/// <summary>The label where the series' pie label generator placed it, with its leader line.</summary>
		public override void PaintLabels(PaintEventArgs e)
		{
			try
			{
				// A slice without a label painter draws neither its label nor its leader line.
				if (!seriesDrawing.IsDataPointVisible(DataPoint) || PieLabel.PieLabelPainter == null)
					return;
				PointF[] line = PieLabel.LinePoint;
				// Consecutive points are joined by segments, so a null array or a single point
				// draws no line.
				for (int i = 1; line != null && i < line.Length; i++)
					seriesDrawing.PieLabelLine.PaintLine(e, line[i - 1], line[i]);
				TextPainter painter = PieLabel.PieLabelPainter;
				// The painter can be shared, so its rotation and alignment are set before every
				// draw.
				painter.RotateAngle = PieLabel.RotateAngle;
				painter.AutoSetAlignment(PieLabel.Position);
				painter.DrawString(e, CheckLabelSize(GetMarkerLabel()), PieLabel.LabelPoint);
			}
			catch (Exception)
			{
			}
		}
	}
}

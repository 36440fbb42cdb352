// Drawing helpers the chart objects build: the lighting effects' base, the selection grips, the legend
// icon base, the axis and grid-line visuals of the linear, polar and radar axes, and the image exporter.
using System;
using System.Collections;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Imaging;
using System.IO;
using System.Windows.Forms;
using System.Xml;
using SolvoTro.IxsaVex.SeriesData;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>The base of the lighting effects painted over a background or border: it sets the rectangle
	/// to paint into and the clip (rectangle, circle or path), then calls PaintEffect.</summary>
	public abstract class SpecialEffectBase : PropertyObject
	{
		/// <summary>
		/// Set by Paint just before PaintEffect runs, so an override of PaintEffect reads the
		/// target rectangle from here rather than from a parameter.
		/// </summary>
		internal RectangleF paintRect;
		/// <summary>
		/// Circle clips to the ellipse inscribed in the paint rectangle. Path clips to
		/// propClipPath, and adds no clip when that is null. Any other value clips to the rectangle
		/// itself.
		/// </summary>
		internal ClipShape propClipShape = ClipShape.Rectangle;
		internal GraphicsPath propClipPath;
		internal Border border;
		private string propName = "";

		public string Name
		{
			get { return propName; }
			// A null name is stored as empty, so the Length check in WriteToXmlNode never meets
			// null. The changed event fires on every set, even when the value is the same.
			set { propName = value == null ? "" : value; FireChangedEvent(); }
		}

		public void SetBorder(Border border)
		{
			this.border = border;
		}

		public void Paint(Graphics g, RectangleF rect)
		{
			// The clip set below is undone by Restore in the finally block, so it never leaks into
			// the caller's later drawing, even when PaintEffect throws.
			GraphicsState state = g.Save();
			try
			{
				paintRect = rect;
				switch (propClipShape)
				{
					case ClipShape.Circle:
						using (GraphicsPath circle = new GraphicsPath())
						{
							circle.AddEllipse(rect);
							// Intersect keeps any clip the caller already set, so the effect can
							// only shrink the drawable area, never widen it.
							g.SetClip(circle, CombineMode.Intersect);
						}
						break;
					case ClipShape.Path:
						if (propClipPath != null)
							g.SetClip(propClipPath, CombineMode.Intersect);
						break;
					default:
						g.SetClip(rect, CombineMode.Intersect);
						break;
				}
				PaintEffect(g);
			}
			catch (Exception)
			{
			}
			finally
			{
				g.Restore(state);
			}
		}

		public void Paint(Graphics g, PointF location, SizeF size)
		{
			Paint(g, new RectangleF(location, size));
		}

		public abstract void PaintEffect(Graphics g);

		protected override void WriteToXmlNode(XmlDocument doc, TemplateFlags flags, XmlElement element)
		{
			// The name is written only when non-empty. ReadFromXmlNode leaves the current name
			// unchanged when the element is absent.
			if (propName.Length > 0)
				XmlHelper.WriteElementString(doc, element, "name", propName);
		}

		protected override void ReadFromXmlNode(XmlNode node, TemplateFlags flags)
		{
			if (XmlHelper.DoesElementExist(node, "name"))
				propName = XmlHelper.ReadElementString(node, "name");
		}
	}

	/// <summary>The eight sizing grips of a selected object.</summary>
	public class SizeHandles
	{
		/// <summary>
		/// Each grip is a square of this many pixels centred on its anchor point. With 6, a grip at
		/// (60,20) covers the rectangle (57,17,6,6).
		/// </summary>
		private const int HandleSize = 6;
		private Rectangle[] handles = new Rectangle[8];
		/// <summary>
		/// The order must match the anchor order in CalcHandles, since IsPointInHandle maps index i
		/// of the handles array to kinds[i].
		/// </summary>
		private static readonly SizeHandle[] kinds =
		{
			SizeHandle.UpperLeft, SizeHandle.Top, SizeHandle.UpperRight, SizeHandle.Right,
			SizeHandle.LowerRight, SizeHandle.Bottom, SizeHandle.LowerLeft, SizeHandle.Left
		};

		public void CalcHandles(Point location, Size size)
		{
			// For location (10,20) and size (100,50): l=10, t=20, r=110, b=70, cx=60, cy=45. The
			// Top grip is then centred on (60,20).
			int l = location.X, t = location.Y, r = location.X + size.Width, b = location.Y + size.Height;
			int cx = l + size.Width / 2, cy = t + size.Height / 2;
			Point[] centres =
			{
				new Point(l, t), new Point(cx, t), new Point(r, t), new Point(r, cy),
				new Point(r, b), new Point(cx, b), new Point(l, b), new Point(l, cy)
			};
			for (int i = 0; i < 8; i++)
				handles[i] = new Rectangle(centres[i].X - HandleSize / 2, centres[i].Y - HandleSize / 2, HandleSize, HandleSize);
		}

		public void Paint(Graphics g, PaintEventArgs e)
		{
			// Draws the rectangles from the last CalcHandles call, so CalcHandles must run first
			// whenever the selected object moves or resizes.
			foreach (Rectangle handle in handles)
			{
				g.FillRectangle(Brushes.White, handle);
				g.DrawRectangle(Pens.Black, handle);
			}
		}

		public SizeHandle IsPointInHandle(Point p)
		{
			// Grips are tested in kinds order and the first hit wins. On an object narrower than
			// the grip size, UpperLeft and Top overlap, and a point in both reports UpperLeft.
			for (int i = 0; i < 8; i++)
			{
				if (handles[i].Contains(p))
					return kinds[i];
			}
			return SizeHandle.None;
		}

		public Cursor GetCursor(Point p)
		{
			switch (IsPointInHandle(p))
			{
				// Opposite corners share a diagonal cursor, and opposite edges share a straight
				// one.
				case SizeHandle.UpperLeft:
				case SizeHandle.LowerRight:
					return Cursors.SizeNWSE;
				case SizeHandle.UpperRight:
				case SizeHandle.LowerLeft:
					return Cursors.SizeNESW;
				case SizeHandle.Top:
				case SizeHandle.Bottom:
					return Cursors.SizeNS;
				case SizeHandle.Left:
				case SizeHandle.Right:
					return Cursors.SizeWE;
				default:
					return Cursors.Default;
			}
		}
	}

	/// <summary>The icon of a legend entry; the base draws a box in the entry's colour.</summary>
	public class MarkerIconBase
	{
		protected LegendObject legendObject;

		public MarkerIconBase(LegendObject newLegendObject)
		{
			legendObject = newLegendObject;
		}

		public virtual Color GetColor()
		{
			return legendObject.GetColor();
		}

		public virtual void Paint(PaintEventArgs e)
		{
			try
			{
				// The box size and position are read from the legend at the moment Paint runs, so
				// the icon appears wherever the legend's boxLocation points then.
				Size size = legendObject.GetLegend().BoxSize;
				Point loc = legendObject.GetLegend().boxLocation;
				using (Brush brush = new SolidBrush(GetColor()))
				{
					e.Graphics.FillRectangle(brush, loc.X, loc.Y, size.Width, size.Height);
				}
				if (legendObject.GetLegend().IconOutlineEnabled)
					e.Graphics.DrawRectangle(Pens.Black, loc.X, loc.Y, size.Width, size.Height);
			}
			catch (Exception)
			{
			}
		}
	}

	/// <summary>A legend entry of a funnel section: the colour of its data point, or of the marker
	/// condition that holds for it.</summary>
	public class LegendObjectFunnel : LegendObject
	{
		private IMarkerCondition markerCondition;

		public LegendObjectFunnel(Legend legend, SeriesDrawing sd, ChartTypeBase chartTypeHelper, int dataPoint, IMarkerCondition condition)
			: base(legend, sd, chartTypeHelper, dataPoint)
		{
			markerCondition = condition;
		}

		public IMarkerCondition GetMarkerCondition()
		{
			return markerCondition;
		}

		public override string GetName()
		{
			// A marker condition's name takes precedence over the data point's label.
			if (markerCondition != null)
				return markerCondition.Name;
			string label = GetSeries().GetSeries().GetLabel(SeriesComponent.Label, datapointIndex);
			// An empty label falls back to the base class's name.
			return label.Length > 0 ? label : base.GetName();
		}

		public override Color GetColor()
		{
			// The colour always comes from the series' per-data-point colour. markerCondition
			// plays no part here.
			return GetSeries().GetDataPointColor(datapointIndex);
		}
	}

	/// <summary>Marks the visuals of the 3D grid.</summary>
	public class VisualGridObject3D : VisualGridObject
	{
	}

	/// <summary>The line, ticks and labels of a linear axis.</summary>
	public class AxisVisualLinear : AxisVisualBase
	{
		private Axis2DLinear axis;
		/// <summary>
		/// start and stop are the ends of the axis line. Ticks and labels also take their
		/// cross-axis coordinate from start: start.Y on a horizontal axis, start.X on a vertical
		/// one.
		/// </summary>
		private PointF start, stop;
		private RectangleF boundaries;
		private int offset;
		private bool lineVisible;
		private bool originLineOn;
		/// <summary>
		/// The origin-line fields are used only after DisplayOriginLine has set originLineOn.
		/// </summary>
		private PointF originStart, originStop;

		public AxisVisualLinear(Axis2DLinear axis, PointF start, PointF stop, RectangleF boundaries, int offset, bool lineVisible)
			: base(axis)
		{
			this.axis = axis;
			this.start = start;
			this.stop = stop;
			this.boundaries = boundaries;
			this.offset = offset;
			this.lineVisible = lineVisible;
		}

		/// <summary>The values of the decoration, from the axis' rules or its tick generator.</summary>
		internal static ArrayList GetDecorValues(Axis2DLinear axis, DecorType decorType)
		{
			ArrayList values = new ArrayList();
			// When a major tick generator is set, it supplies the values for every decoration
			// except minor ticks, and the decor rules are not consulted.
			if (axis.MajorTickGenerator != null && decorType != DecorType.MinorTick)
			{
				values.AddRange(axis.MajorTickGenerator.GenerateTicks(axis.GetActiveMinValue(), axis.GetActiveMaxValue()));
				return values;
			}
			AxisDecorRules rules = axis.GetDecorRules(decorType);
			// Disabled rules or a non-positive interval yield an empty list, which also keeps the
			// loop below from running without progress.
			if (!rules.DoDecor || rules.Interval <= 0)
				return values;
			// Linear rules with First 0, Interval 25 and Cutoff 100 give 0, 25, 50, 75, 100. The
			// small tolerance keeps 100 despite float rounding. Log rules with First 1, Interval
			// 10 and Cutoff 1000 give 1, 10, 100, 1000. The cap of 1000 ends the loop where v
			// never passes Cutoff, such as a log interval of 1.
			for (int i = 0; i < 1000; i++)
			{
				double v = rules.IsLog ? rules.First * Math.Pow(rules.Interval, i) : rules.First + i * rules.Interval;
				if (v > rules.Cutoff + Math.Abs(rules.Interval) * 1e-9)
					break;
				values.Add(v);
			}
			return values;
		}

		public override void Paint(PaintEventArgs e)
		{
			try
			{
				// The origin line is painted first, so the axis line and ticks are drawn over it.
				if (originLineOn)
					axis.OriginLine.PaintLine(e, originStart, originStop);
				bool horizontal = axis.IsAxisHorizontal();
				using (Pen pen = new Pen(axis.Color, axis.LineWidth))
				{
					if (lineVisible)
						e.Graphics.DrawLine(pen, start, stop);
					// Outside is the default. InsideAxis puts the whole tick inside. ThroughAxis
					// splits it, so TickSize 6 gives 3 on each side. On a horizontal axis, inside
					// is up (smaller Y). On a vertical axis, outside is to the left.
					int tick = axis.TickSize;
					float inside = 0, outside = tick;
					if (axis.TickDrawStyle == TickDrawStyle.InsideAxis) { inside = tick; outside = 0; }
					else if (axis.TickDrawStyle == TickDrawStyle.ThroughAxis) { inside = tick / 2f; outside = tick / 2f; }
					foreach (double v in GetDecorValues(axis, DecorType.MajorTick))
					{
						// TransformPoint gives the pixel coordinate along the axis: X when
						// horizontal, Y when vertical. The other coordinate comes from start.
						float p = axis.TransformPoint(v);
						if (horizontal)
							e.Graphics.DrawLine(pen, p, start.Y - inside, p, start.Y + outside);
						else
							e.Graphics.DrawLine(pen, start.X - outside, p, start.X + inside, p);
					}
				}
				// Labels use their own value list, which can differ from the tick list. They sit
				// beyond TickSize plus LabelOffset whatever the TickDrawStyle, below a horizontal
				// axis and left of a vertical one.
				foreach (double v in GetDecorValues(axis, DecorType.Label))
				{
					float p = axis.TransformPoint(v);
					string label = axis.GetLabel(v);
					PointF at = horizontal ? new PointF(p, start.Y + axis.TickSize + axis.LabelOffset) : new PointF(start.X - axis.TickSize - axis.LabelOffset, p);
					axis.LabelProperties.DrawString(e, label, at);
				}
			}
			catch (Exception)
			{
			}
		}

		/// <summary>Also draws the axis' origin line from start to stop.</summary>
		public void DisplayOriginLine(PointF start, PointF stop)
		{
			originLineOn = true;
			originStart = start;
			originStop = stop;
		}

		public override bool IsPointInObject(Point p)
		{
			// Hit testing uses the boundaries passed at construction, not the drawn line.
			return boundaries.Contains(p);
		}
	}

	/// <summary>The grid lines of a linear axis across the grid.</summary>
	public class GridLinear : VisualGridObject
	{
		private Axis2DLinear axis;
		private PointF start, stop;
		/// <summary>
		/// maxdep and mindep are the cross-axis coordinates each grid line runs between.
		/// </summary>
		private float maxdep, mindep;

		public GridLinear(Axis2DLinear axis, PointF start, PointF stop, float maxdep, float mindep)
		{
			this.axis = axis;
			this.start = start;
			this.stop = stop;
			this.maxdep = maxdep;
			this.mindep = mindep;
		}

		public override void Paint(PaintEventArgs e)
		{
			try
			{
				if (!axis.GridLinesOn)
					return;
				foreach (double v in AxisVisualLinear.GetDecorValues(axis, DecorType.GridLine))
				{
					float p = axis.TransformPoint(v);
					// A horizontal axis gives vertical grid lines from maxdep to mindep. A
					// vertical axis gives horizontal ones.
					if (axis.IsAxisHorizontal())
						axis.GridLineProperties.PaintLine(e, new PointF(p, maxdep), new PointF(p, mindep));
					else
						axis.GridLineProperties.PaintLine(e, new PointF(maxdep, p), new PointF(mindep, p));
				}
			}
			catch (Exception)
			{
			}
		}
	}

	/// <summary>The circle of the angular axis with its labels.</summary>
	public class AxisVisual2DAngular : AxisVisualBase
	{
		private AxisAngular axis;
		private Rectangle worldExtent;
		private Region clipRegion;

		public AxisVisual2DAngular(AxisAngular axis, Rectangle worldExtent, Region clipRegion)
			: base(axis)
		{
			this.axis = axis;
			this.worldExtent = worldExtent;
			this.clipRegion = clipRegion;
		}

		public override void Paint(PaintEventArgs e)
		{
			try
			{
				using (Pen pen = new Pen(axis.Color, axis.LineWidth))
				{
					e.Graphics.DrawEllipse(pen, worldExtent);
				}
				// Eight labels, at 0, 45, …, 315 degrees. LabelOffset + 8 is passed as
				// TransformPointOnAxis' second argument, whereas GridAngular passes 0 to get its
				// spoke ends.
				for (int angle = 0; angle < 360; angle += 45)
				{
					PointF p = axis.TransformPointOnAxis(angle, axis.LabelOffset + 8);
					axis.LabelProperties.DrawString(e, axis.GetLabel(angle), p);
				}
			}
			catch (Exception)
			{
			}
		}
	}

	/// <summary>The spokes of the angular grid.</summary>
	public class GridAngular : VisualGridObject
	{
		private AxisAngular axis;
		private PointF origin;

		public GridAngular(AxisAngular axis, PointF origin)
		{
			this.axis = axis;
			this.origin = origin;
		}

		public override void Paint(PaintEventArgs e)
		{
			try
			{
				if (!axis.GridLinesOn)
					return;
				for (int angle = 0; angle < 360; angle += 45)
					axis.GridLineProperties.PaintLine(e, origin, axis.TransformPointOnAxis(angle, 0));
			}
			catch (Exception)
			{
			}
		}
	}

	/// <summary>The line of the radial axis from the centre with its value labels.</summary>
	public class AxisVisual2DRadial : AxisVisualBase
	{
		private AxisRadial axis;
		private PointF p1, p2;
		private RectangleF area;

		public AxisVisual2DRadial(AxisRadial axis, PointF p1, PointF p2, RectangleF area)
			: base(axis)
		{
			this.axis = axis;
			this.p1 = p1;
			this.p2 = p2;
			this.area = area;
		}

		public override void Paint(PaintEventArgs e)
		{
			try
			{
				using (Pen pen = new Pen(axis.Color, axis.LineWidth))
				{
					e.Graphics.DrawLine(pen, p1, p2);
				}
				double min = axis.GetActiveMinValue(), max = axis.GetActiveMaxValue();
				// Five labels, at min, the quarter points and max: 0 to 100 gives 0, 25, 50, 75,
				// 100. When max is not above min, no label is drawn.
				for (int i = 0; i <= 4 && max > min; i++)
				{
					double v = min + (max - min) * i / 4;
					axis.LabelProperties.DrawString(e, axis.GetLabel(v), axis.TransformToPoint(v));
				}
			}
			catch (Exception)
			{
			}
		}

		public override bool IsPointInObject(Point p)
		{
			return area.Contains(p);
		}
	}

	/// <summary>The value circles of the radial grid.</summary>
	public class GridRadial : VisualGridObject
	{
		private AxisRadial axis;
		private PointF origin;

		public GridRadial(AxisRadial axis, PointF origin)
		{
			this.axis = axis;
			this.origin = origin;
		}

		public override void Paint(PaintEventArgs e)
		{
			try
			{
				if (!axis.GridLinesOn)
					return;
				double min = axis.GetActiveMinValue(), max = axis.GetActiveMaxValue();
				// Starting at i = 1 skips a zero-radius circle at min. The radius is the distance
				// from origin to the transformed point, so origin (100,100) and point (130,140)
				// give r = 50, whatever direction TransformToPoint runs.
				for (int i = 1; i <= 4 && max > min; i++)
				{
					PointF p = axis.TransformToPoint(min + (max - min) * i / 4);
					float r = (float)Math.Sqrt((p.X - origin.X) * (p.X - origin.X) + (p.Y - origin.Y) * (p.Y - origin.Y));
					axis.GridLineProperties.PaintCircle(e, new RectangleF(origin.X - r, origin.Y - r, 2 * r, 2 * r));
				}
			}
			catch (Exception)
			{
			}
		}
	}

	/// <summary>The spokes of the radar axis with their labels.</summary>
	public class AxisVisual2DRadar : AxisVisualBase
	{
		private AxisRadar axis;
		private PointF origin;

		public AxisVisual2DRadar(AxisRadar axis, PointF origin)
			: base(axis)
		{
			this.axis = axis;
			this.origin = origin;
		}

		public override void Paint(PaintEventArgs e)
		{
			try
			{
				using (Pen pen = new Pen(axis.Color, axis.LineWidth))
				{
					// One spoke per category, each reaching the axis maximum. Its label is placed
					// at 1.08 times the maximum so it sits just past the spoke's end. Without a
					// label series, spokes are numbered from 1.
					for (int spoke = 0; spoke < axis.spokeTotal; spoke++)
					{
						PointF end = axis.TransformRadialPoint(spoke, axis.GetActiveMaxValue());
						e.Graphics.DrawLine(pen, origin, end);
						string label = axis.LabelSeries != null ? axis.LabelSeries.GetLabel(SeriesComponent.Label, spoke) : (spoke + 1).ToString();
						axis.LabelProperties.DrawString(e, label, axis.TransformRadialPoint(spoke, axis.GetActiveMaxValue() * 1.08));
					}
				}
			}
			catch (Exception)
			{
			}
		}
	}

	/// <summary>The polygons of the radar grid, one per tick.</summary>
	public class GridRadar : VisualGridObject
	{
		private AxisRadar axis;
		private PointF origin;

		public GridRadar(AxisRadar axis, PointF origin)
		{
			this.axis = axis;
			this.origin = origin;
		}

		public override void Paint(PaintEventArgs e)
		{
			try
			{
				// Fewer than three spokes cannot form a polygon, so no grid is drawn.
				if (!axis.GridLinesOn || axis.spokeTotal < 3)
					return;
				double min = axis.GetActiveMinValue(), max = axis.GetActiveMaxValue();
				// At least one ring is drawn. Ring t lies at min + (max - min) * t / ticks, so
				// with 4 ticks from 0 to 80 the rings are at 20, 40, 60 and 80, and the last
				// always sits at max.
				int ticks = Math.Max(1, axis.propMajorTickCount);
				for (int t = 1; t <= ticks; t++)
				{
					PointF[] polygon = new PointF[axis.spokeTotal];
					for (int spoke = 0; spoke < polygon.Length; spoke++)
						polygon[spoke] = axis.TransformRadialPoint(spoke, min + (max - min) * t / ticks);
					axis.GridLineProperties.PaintPolygon(e.Graphics, polygon);
				}
			}
			catch (Exception)
			{
			}
		}
	}

	/// <summary>Draws a chart or widget into a bitmap and saves it to a file or stream, or the clipboard.</summary>
	public class ImageExporter
	{
		private Chart chart;
		private SolvoTro.IxsaVex.Widgets.Widget widget;

		public ImageExporter(Chart chart)
		{
			this.chart = chart;
		}

		public ImageExporter(SolvoTro.IxsaVex.Widgets.Widget widget)
		{
			this.widget = widget;
		}

		private Size GetSize()
		{
			// The chart is used when set, otherwise the widget. Each side is raised to at least 1,
			// because a Bitmap cannot be created with a zero dimension.
			Size size = chart != null ? chart.Size : widget.Size;
			return new Size(Math.Max(1, size.Width), Math.Max(1, size.Height));
		}

		/// <summary>Paints the chart (or widget) into a new 32-bit bitmap of its size.</summary>
		public Bitmap CreateBitmap()
		{
			Size size = GetSize();
			Bitmap bitmap = new Bitmap(size.Width, size.Height, PixelFormat.Format32bppArgb);
			using (Graphics g = Graphics.FromImage(bitmap))
			{
				PaintInto(g, size);
			}
			return bitmap;
		}

		private void PaintInto(Graphics g, Size size)
		{
			// The paint clip covers the whole bitmap, so the full chart is drawn.
			PaintEventArgs e = new PaintEventArgs(g, new Rectangle(new Point(0, 0), size));
			if (chart != null)
				chart.Paint(e, false);
			else
				widget.Paint(e, false);
		}

		/// <summary>The image format for a file's extension; JPEG where the extension names none.</summary>
		public static ImageFormat GetFormatFromFileName(string fileName)
		{
			// The extension is lower-cased, so ".PNG" matches too. A missing or unrecognised
			// extension falls to JPEG.
			switch (Path.GetExtension(fileName).ToLowerInvariant())
			{
				case ".png": return ImageFormat.Png;
				case ".gif": return ImageFormat.Gif;
				case ".bmp": return ImageFormat.Bmp;
				case ".tif":
				case ".tiff": return ImageFormat.Tiff;
				case ".emf": return ImageFormat.Emf;
				case ".wmf": return ImageFormat.Wmf;
				default: return ImageFormat.Jpeg;
			}
		}

		public void Export(string fileName)
		{
			Export(fileName, GetFormatFromFileName(fileName));
		}

		public void Export(string fileName, ImageFormat format)
		{
			// FileMode.Create truncates an existing file of that name.
			using (FileStream stream = new FileStream(fileName, FileMode.Create, FileAccess.Write))
			{
				Export(stream, format);
			}
		}

		public void Export(string fileName, GifColorPalette palette)
		{
			using (FileStream stream = new FileStream(fileName, FileMode.Create, FileAccess.Write))
			{
				Export(stream, ImageFormat.Gif, palette);
			}
		}

		public void Export(string fileName, ArrayList colors)
		{
			using (FileStream stream = new FileStream(fileName, FileMode.Create, FileAccess.Write))
			{
				Export(stream, ImageFormat.Gif, colors);
			}
		}

		public void Export(Stream stream, ImageFormat format)
		{
			using (Bitmap bitmap = CreateBitmap())
			{
				bitmap.Save(stream, format);
			}
		}

		/// <summary>A GIF takes the palette named (the other formats ignore it): the image's own colours, the
		/// web-safe colours, or the chart's series colours.</summary>
		public void Export(Stream stream, ImageFormat format, GifColorPalette palette)
		{
			// For any format but GIF the palette is ignored and the plain export runs.
			if (!ImageFormat.Gif.Equals(format))
			{
				Export(stream, format);
				return;
			}
			ArrayList colors;
			if (palette == GifColorPalette.WebSafe)
			{
				colors = new ArrayList();
				// The steps 0, 51, …, 255 give six levels per channel, 6 × 6 × 6 = 216 colours.
				for (int r = 0; r < 256; r += 51)
					for (int g = 0; g < 256; g += 51)
						for (int b = 0; b < 256; b += 51)
							colors.Add(Color.FromArgb(r, g, b));
			}
			else if (palette == GifColorPalette.PaletteQuantized && chart != null)
			{
				colors = new ArrayList();
				// Series colours come first, at most 255 of them, so at least one palette slot
				// remains. The image's own colours are appended after them, and ToIndexed keeps
				// only the first 256 of the combined list.
				for (int i = 0; i < chart.SeriesDefaults.MarkerColorList.Count && colors.Count < 255; i++)
					colors.Add(chart.SeriesDefaults.MarkerColorList.GetColor(i));
				colors.AddRange(GetOctreeQuantizedPalette());
			}
			else
				colors = GetOctreeQuantizedPalette();
			Export(stream, format, colors);
		}

		/// <summary>A GIF whose pixels take the nearest of the colours given (the first 256).</summary>
		public void Export(Stream stream, ImageFormat format, ArrayList colors)
		{
			// A null or empty colour list falls back to the plain Bitmap.Save export.
			if (!ImageFormat.Gif.Equals(format) || colors == null || colors.Count == 0)
			{
				Export(stream, format);
				return;
			}
			using (Bitmap bitmap = CreateBitmap())
			using (Bitmap indexed = ToIndexed(bitmap, colors))
			{
				indexed.Save(stream, ImageFormat.Gif);
			}
		}

		private static Bitmap ToIndexed(Bitmap bitmap, ArrayList colors)
		{
			// An 8-bit indexed bitmap has 256 palette entries. Entries beyond the colours given
			// are filled with black.
			int count = Math.Min(256, colors.Count);
			Bitmap indexed = new Bitmap(bitmap.Width, bitmap.Height, PixelFormat.Format8bppIndexed);
			ColorPalette palette = indexed.Palette;
			for (int i = 0; i < palette.Entries.Length; i++)
				palette.Entries[i] = i < count ? (Color)colors[i] : Color.Black;
			indexed.Palette = palette;
			// One row buffer is reused for every row. Each row is copied to Scan0 + y * Stride
			// because Stride can exceed the width, as rows are padded.
			byte[] pixels = new byte[indexed.Width];
			// Caches the chosen index per ARGB value, so each distinct colour is matched only
			// once.
			Hashtable nearest = new Hashtable();
			BitmapData data = indexed.LockBits(new Rectangle(0, 0, indexed.Width, indexed.Height), ImageLockMode.WriteOnly, PixelFormat.Format8bppIndexed);
			try
			{
				for (int y = 0; y < bitmap.Height; y++)
				{
					for (int x = 0; x < bitmap.Width; x++)
					{
						Color c = bitmap.GetPixel(x, y);
						object index = nearest[c.ToArgb()];
						if (index == null)
						{
							int best = 0, bestDistance = int.MaxValue;
							for (int i = 0; i < count; i++)
							{
								Color p = (Color)colors[i];
								// Squared RGB distance, with alpha ignored. For pixel (250,0,0)
								// against (255,0,0) and (204,0,0), d = 25 versus 2116, so the
								// first wins. Ties keep the lower index because the comparison is
								// strict.
								int dr = p.R - c.R, dg = p.G - c.G, db = p.B - c.B, d = dr * dr + dg * dg + db * db;
								if (d < bestDistance) { best = i; bestDistance = d; }
							}
							nearest[c.ToArgb()] = index = (byte)best;
						}
						pixels[x] = (byte)index;
					}
					System.Runtime.InteropServices.Marshal.Copy(pixels, 0, new IntPtr(data.Scan0.ToInt64() + (long)y * data.Stride), pixels.Length);
				}
			}
			finally
			{
				indexed.UnlockBits(data);
			}
			return indexed;
		}

		/// <summary>The caller's Graphics is the screen the chart is shown on; the image is drawn anew.</summary>
		public void Export(Graphics g, string fileName)
		{
			Export(fileName);
		}

		public void Export(Graphics g, string fileName, ImageFormat format)
		{
			Export(fileName, format);
		}

		public void Export(Graphics g, string fileName, GifColorPalette palette)
		{
			Export(fileName, palette);
		}

		public void Export(Graphics g, Stream stream, ImageFormat format)
		{
			Export(stream, format);
		}

		public void Export(Graphics g, Stream stream, ImageFormat format, GifColorPalette palette)
		{
			Export(stream, format, palette);
		}

		public void ExportToClipboard()
		{
			using (Bitmap bitmap = CreateBitmap())
			{
				Clipboard.SetImage(bitmap);
			}
		}

		public void ExportToClipboard(Graphics g)
		{
			ExportToClipboard();
		}

		/// <summary>The colours of the chart's image, the most used first, at most 256.</summary>
		public ArrayList GetOctreeQuantizedPalette()
		{
			Hashtable counts = new Hashtable();
			using (Bitmap bitmap = CreateBitmap())
			{
				for (int y = 0; y < bitmap.Height; y++)
					for (int x = 0; x < bitmap.Width; x++)
					{
						// Alpha is forced to opaque, so pixels that differ only in alpha count as
						// one colour.
						int argb = bitmap.GetPixel(x, y).ToArgb() | unchecked((int)0xFF000000);
						counts[argb] = counts[argb] == null ? 1 : (int)counts[argb] + 1;
					}
			}
			int[] keys = new int[counts.Count], uses = new int[counts.Count];
			counts.Keys.CopyTo(keys, 0);
			for (int i = 0; i < keys.Length; i++)
				uses[i] = -(int)counts[keys[i]];
			Array.Sort(uses, keys);
			ArrayList palette = new ArrayList();
			// Colours past the 256 most used are dropped rather than merged. ToIndexed later maps
			// such pixels to their nearest kept colour.
			for (int i = 0; i < keys.Length && i < 256; i++)
				palette.Add(Color.FromArgb(keys[i]));
			return palette;
		}
	}
}

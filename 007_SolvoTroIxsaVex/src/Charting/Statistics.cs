// Statistics drawn on the grid: the error bars, the user limit lines, and the trends (mean, min/max,
// moving average, standard deviation) with the visual objects that draw them.
using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using System.Xml;
using SolvoTro.IxsaVex.SeriesData;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>Error bars along one axis pair: off, a fixed amount, a percent of the value, or a number of
	/// standard errors or standard deviations of the series.</summary>
	[TypeConverter(typeof(ExpandableObjectConverter))]
	public class ErrorBarBase : PropertyObject
	{
		internal Axis2DLinear axis;
		internal Axis2DLinear axisPrime;
		private ErrorBarType propErrorBarType = ErrorBarType.Off;
		private double propFixedValue = 1;
		private double propPercent = 10;
		private double propNumberOfStdDev = 1;
		private bool propDisplayPlusBar = true;
		private bool propDisplayMinusBar = true;
		private Line propLineProperties = new Line(Color.Black, 1);

		public ErrorBarBase(Axis2DLinear axis, Axis2DLinear axisPrime)
		{
			this.axis = axis;
			this.axisPrime = axisPrime;
			propLineProperties.PropertyChangedEvent += new PropertyChangedEventHandler(ChildChanged);
		}

		/// <summary>
		/// Forwards the child's event args unchanged as a property change of this object, while the
		/// setters below fire a recalc-layout event instead.
		/// </summary>
		private void ChildChanged(object sender, PropertyEventArgs e)
		{
			FirePropertyChangedEvent(e);
		}

		/// <summary>
		/// The DefaultValue attributes must match the field initializers: WriteToXmlNode asks
		/// XmlHelper.IgnoreDefaultValue whether a property holds its attribute value and skips
		/// writing it when the flags ignore defaults, so a mismatch would drop or write values
		/// wrongly.
		/// </summary>
		[DefaultValue(ErrorBarType.Off)]
		public ErrorBarType ErrorBarType { get { return propErrorBarType; } set { propErrorBarType = value; FireRecalcLayoutEvent(); } }

		[DefaultValue(1.0)]
		public double FixedValue { get { return propFixedValue; } set { propFixedValue = value; FireRecalcLayoutEvent(); } }

		[DefaultValue(10.0)]
		public double Percent { get { return propPercent; } set { propPercent = value; FireRecalcLayoutEvent(); } }

		[DefaultValue(1.0)]
		public double NumberOfStdDev { get { return propNumberOfStdDev; } set { propNumberOfStdDev = value; FireRecalcLayoutEvent(); } }

		[DefaultValue(true)]
		public bool DisplayPlusBar { get { return propDisplayPlusBar; } set { propDisplayPlusBar = value; FireRecalcLayoutEvent(); } }

		[DefaultValue(true)]
		public bool DisplayMinusBar { get { return propDisplayMinusBar; } set { propDisplayMinusBar = value; FireRecalcLayoutEvent(); } }

		public Line LineProperties { get { return propLineProperties; } }

		/// <summary>
		/// True only when a type other than Off is chosen and at least one side is shown; for
		/// example Percent with both display flags false gives false.
		/// </summary>
		public bool IsEnabled()
		{
			return propErrorBarType != ErrorBarType.Off && (propDisplayPlusBar || propDisplayMinusBar);
		}

		/// <summary>The size of the bar for the value of the series' component.</summary>
		internal double GetErrorAmount(SeriesDrawing sd, SeriesComponent comp, double value)
		{
			// Only the X component uses the X statistics; every other component falls through to
			// the Y ones.
			bool x = comp == SeriesComponent.X;
			switch (propErrorBarType)
			{
				// Fixed and UserDefined give the same size; the absolute value means a FixedValue
				// of -2 still gives bars 2 long.
				case ErrorBarType.Fixed:
				case ErrorBarType.UserDefined:
					return Math.Abs(propFixedValue);
				case ErrorBarType.Percent:
					// Worked example: value -50 with Percent 10 gives |-50 * 10 / 100| = 5, so the
					// size is positive for negative values too.
					return Math.Abs(value * propPercent / 100.0);
				case ErrorBarType.Standard:
					// The standard errors are read from fields the SeriesDrawing already holds.
					// There is no Math.Abs on this branch or the next, so the sign of
					// NumberOfStdDev carries into the result.
					return propNumberOfStdDev * (x ? sd.standardErrorX : sd.standardErrorY);
				case ErrorBarType.StandardDeviation:
					return propNumberOfStdDev * (x ? sd.standardDevErrorX : sd.standardDevErrorY);
				// Off and any other type give a size of zero.
				default:
					return 0;
			}
		}

		/// <summary>
		/// Each scalar is skipped when the flags ignore defaults and it still holds its
		/// DefaultValue; the line style goes in as a nested element, appended only when
		/// WriteProperties returns a node.
		/// </summary>
		protected override void WriteToXmlNode(XmlDocument doc, TemplateFlags flags, XmlElement element)
		{
			if (!XmlHelper.IgnoreDefaultValue(flags, this, "ErrorBarType")) XmlHelper.WriteElementString(doc, element, "errorBarType", ErrorBarType.ToString());
			if (!XmlHelper.IgnoreDefaultValue(flags, this, "FixedValue")) XmlHelper.WriteElementString(doc, element, "fixedValue", FixedValue.ToString());
			if (!XmlHelper.IgnoreDefaultValue(flags, this, "Percent")) XmlHelper.WriteElementString(doc, element, "percent", Percent.ToString());
			if (!XmlHelper.IgnoreDefaultValue(flags, this, "NumberOfStdDev")) XmlHelper.WriteElementString(doc, element, "numberOfStdDev", NumberOfStdDev.ToString());
			if (!XmlHelper.IgnoreDefaultValue(flags, this, "DisplayPlusBar")) XmlHelper.WriteElementString(doc, element, "displayPlusBar", DisplayPlusBar.ToString());
			if (!XmlHelper.IgnoreDefaultValue(flags, this, "DisplayMinusBar")) XmlHelper.WriteElementString(doc, element, "displayMinusBar", DisplayMinusBar.ToString());
			XmlElement node = LineProperties.WriteProperties(doc, flags, "lineProperties");
			if (node != null) element.AppendChild(node);
		}

		/// <summary>
		/// An element that is absent leaves the current value untouched, so a partial template
		/// overrides only what it names. Enum names are parsed case-insensitively, and numbers are
		/// parsed in the current culture, the same culture ToString used when they were written.
		/// </summary>
		protected override void ReadFromXmlNode(XmlNode node, TemplateFlags flags)
		{
			if (XmlHelper.DoesElementExist(node, "errorBarType")) propErrorBarType = (ErrorBarType)Enum.Parse(typeof(ErrorBarType), XmlHelper.ReadElementString(node, "errorBarType"), true);
			if (XmlHelper.DoesElementExist(node, "fixedValue")) propFixedValue = XmlHelper.ReadElementDouble(node, "fixedValue");
			if (XmlHelper.DoesElementExist(node, "percent")) propPercent = XmlHelper.ReadElementDouble(node, "percent");
			if (XmlHelper.DoesElementExist(node, "numberOfStdDev")) propNumberOfStdDev = XmlHelper.ReadElementDouble(node, "numberOfStdDev");
			if (XmlHelper.DoesElementExist(node, "displayPlusBar")) propDisplayPlusBar = XmlHelper.ReadElementBoolean(node, "displayPlusBar");
			if (XmlHelper.DoesElementExist(node, "displayMinusBar")) propDisplayMinusBar = XmlHelper.ReadElementBoolean(node, "displayMinusBar");
			LineProperties.ReadProperties(XmlHelper.GetChildNode(node, "lineProperties"), flags);
		}

		/// <summary>
		/// Writes every value, defaults included, in a fixed order; SerializeFromElement must read
		/// them back in exactly this order, since XmlTextReader.ReadElementString expects the named
		/// element to be the next one.
		/// </summary>
		protected override void SerializeToElement(XmlTextWriter writer, TemplateFlags flags)
		{
			writer.WriteElementString("errorBarType", ErrorBarType.ToString());
			writer.WriteElementString("fixedValue", FixedValue.ToString());
			writer.WriteElementString("percent", Percent.ToString());
			writer.WriteElementString("numberOfStdDev", NumberOfStdDev.ToString());
			writer.WriteElementString("displayPlusBar", DisplayPlusBar.ToString());
			writer.WriteElementString("displayMinusBar", DisplayMinusBar.ToString());
			LineProperties.SerializeToTemplate(writer, flags, "lineProperties");
		}

		protected override void SerializeFromElement(XmlTextReader reader, TemplateFlags flags)
		{
			propErrorBarType = (ErrorBarType)Enum.Parse(typeof(ErrorBarType), reader.ReadElementString("errorBarType"), true);
			propFixedValue = Convert.ToDouble(reader.ReadElementString("fixedValue"));
			propPercent = Convert.ToDouble(reader.ReadElementString("percent"));
			propNumberOfStdDev = Convert.ToDouble(reader.ReadElementString("numberOfStdDev"));
			propDisplayPlusBar = Convert.ToBoolean(reader.ReadElementString("displayPlusBar"));
			propDisplayMinusBar = Convert.ToBoolean(reader.ReadElementString("displayMinusBar"));
			LineProperties.SerializeFromTemplate(reader, flags, "lineProperties");
		}
	}

	/// <summary>Error bars along the horizontal axes.</summary>
	public class ErrorBarX : ErrorBarBase
	{
		public ErrorBarX(Axis2DLinear axisX, Axis2DLinear axisXPrime) : base(axisX, axisXPrime) { }
	}

	/// <summary>Error bars along the vertical axes.</summary>
	public class ErrorBarY : ErrorBarBase
	{
		public ErrorBarY(Axis2DLinear axisY, Axis2DLinear axisYPrime) : base(axisY, axisYPrime) { }
	}

	/// <summary>Draws horizontal lines at values of a vertical axis across the grid, with an optional fill
	/// between or outside them.</summary>
	internal class HorizontalValueLines : VisualGridObject
	{
		private AxisX axisX;
		private AxisY axisY;
		/// <summary>
		/// Parallel to lines: entry i is drawn with lines[i] at values[i], and a NaN value or null
		/// line skips that entry.
		/// </summary>
		private double[] values;
		private Line[] lines;
		private Background fill;
		/// <summary>
		/// Used only when values has exactly two entries and fill is not null; Inside fills between
		/// them, any other mode but Off fills outside them.
		/// </summary>
		private LimitFillMode fillMode;

		public HorizontalValueLines(AxisX axisX, AxisY axisY, double[] values, Line[] lines, Background fill, LimitFillMode fillMode)
		{
			this.axisX = axisX;
			this.axisY = axisY;
			this.values = values;
			this.lines = lines;
			this.fill = fill;
			this.fillMode = fillMode;
		}

		/// <summary>
		/// The fill is painted before the lines so the lines stay visible on top of it.
		/// </summary>
		public override void Paint(PaintEventArgs e)
		{
			// Any exception while painting is caught and dropped, so Paint returns normally and
			// the object may be left partly drawn.
			try
			{
				// The lines span the full world extent of the horizontal axis.
				float left = axisX.minWorldExtent, right = axisX.maxWorldExtent;
				if (fill != null && values.Length == 2 && fillMode != LimitFillMode.Off)
				{
					// Max and Min make the pair order-independent: values {25, 75} and {75, 25}
					// give the same y1 and y2.
					float y1 = axisY.TransformPoint(Math.Max(values[0], values[1]));
					float y2 = axisY.TransformPoint(Math.Min(values[0], values[1]));
					if (fillMode == LimitFillMode.Inside)
					{
						fill.FillRect(e, new RectangleF(left, y1, right - left, y2 - y1));
					}
					else
					{
						// The vertical extents are sorted here because their order is not assumed;
						// the two strips run from the top edge to y1 and from y2 to the bottom
						// edge, leaving the band between the values empty.
						float top = Math.Min(axisY.minWorldExtent, axisY.maxWorldExtent), bottom = Math.Max(axisY.minWorldExtent, axisY.maxWorldExtent);
						fill.FillRect(e, new RectangleF(left, top, right - left, y1 - top));
						fill.FillRect(e, new RectangleF(left, y2, right - left, bottom - y2));
					}
				}
				for (int i = 0; i < values.Length; i++)
				{
					// LimitLine relies on this skip to hide the high or the low line, and to draw
					// only its fill by passing two null lines.
					if (lines[i] == null || double.IsNaN(values[i]))
						continue;
					float y = axisY.TransformPoint(values[i]);
					lines[i].PaintLine(e, new PointF(left, y), new PointF(right, y));
				}
			}
			catch (Exception)
			{
			}
		}

		public override bool ClipToGridArea()
		{
			return true;
		}
	}

	/// <summary>User limit lines at a high and a low value of the vertical axis.</summary>
	[TypeConverter(typeof(ExpandableObjectConverter))]
	public class LimitLine : PropertyObject
	{
		private LimitLineMode propMode = LimitLineMode.Off;
		private LimitFillMode propFillMode = LimitFillMode.Off;
		private double propHighValue = 75;
		private double propLowValue = 25;
		private Line propHighLine = new Line(Color.Red, 1);
		private Line propLowLine = new Line(Color.Blue, 1);
		private Background propFill = new Background(70, Color.LightYellow);

		/// <summary>
		/// Edits to any of the three child objects are forwarded as property changes of this limit
		/// line.
		/// </summary>
		public LimitLine()
		{
			propHighLine.PropertyChangedEvent += new PropertyChangedEventHandler(ChildChanged);
			propLowLine.PropertyChangedEvent += new PropertyChangedEventHandler(ChildChanged);
			propFill.PropertyChangedEvent += new PropertyChangedEventHandler(ChildChanged);
		}

		private void ChildChanged(object sender, PropertyEventArgs e)
		{
			FirePropertyChangedEvent(e);
		}

		[DefaultValue(LimitLineMode.Off)]
		public LimitLineMode Mode { get { return propMode; } set { propMode = value; FireRecalcLayoutEvent(); } }

		[DefaultValue(LimitFillMode.Off)]
		public LimitFillMode FillMode { get { return propFillMode; } set { propFillMode = value; FireRecalcLayoutEvent(); } }

		[DefaultValue(75.0)]
		public double HighValue { get { return propHighValue; } set { propHighValue = value; FireRecalcLayoutEvent(); } }

		[DefaultValue(25.0)]
		public double LowValue { get { return propLowValue; } set { propLowValue = value; FireRecalcLayoutEvent(); } }

		public Line HighLine { get { return propHighLine; } }
		public Line LowLine { get { return propLowLine; } }
		public Background Fill { get { return propFill; } }

		/// <summary>Adds the limit lines to the trend list (drawn over the series) and the fill to the clipped
		/// grid list (drawn under them).</summary>
		public void GenerateDrawingObjects(ArrayList visualGridObjListTrend, ArrayList visualGridObjListClip, AxisX axisX, AxisY axisY)
		{
			// Nothing is added when the mode is Off or when either axis is missing.
			if (propMode == LimitLineMode.Off || axisX == null || axisY == null)
				return;
			// Both turns on both flags; HighLine and LowLine turn on one each.
			bool high = propMode == LimitLineMode.HighLine || propMode == LimitLineMode.Both;
			bool low = propMode == LimitLineMode.LowLine || propMode == LimitLineMode.Both;
			// The fill is added only when both lines are on, because it needs two values. It is
			// inserted at index 0 of the clip list with an array of two null lines, so this object
			// paints only the fill.
			if (propFillMode != LimitFillMode.Off && high && low)
				visualGridObjListClip.Insert(0, new HorizontalValueLines(axisX, axisY, new double[] { propHighValue, propLowValue }, new Line[2], propFill, propFillMode));
			// The lines go in as a second object with no fill. Worked example: mode HighLine with
			// defaults gives values {75, NaN} and lines {HighLine, null}, so only the high line is
			// drawn.
			visualGridObjListTrend.Add(new HorizontalValueLines(axisX, axisY,
				new double[] { high ? propHighValue : double.NaN, low ? propLowValue : double.NaN },
				new Line[] { high ? propHighLine : null, low ? propLowLine : null }, null, LimitFillMode.Off));
		}

		protected override void WriteToXmlNode(XmlDocument doc, TemplateFlags flags, XmlElement element)
		{
			if (!XmlHelper.IgnoreDefaultValue(flags, this, "Mode")) XmlHelper.WriteElementString(doc, element, "mode", Mode.ToString());
			if (!XmlHelper.IgnoreDefaultValue(flags, this, "FillMode")) XmlHelper.WriteElementString(doc, element, "fillMode", FillMode.ToString());
			if (!XmlHelper.IgnoreDefaultValue(flags, this, "HighValue")) XmlHelper.WriteElementString(doc, element, "highValue", HighValue.ToString());
			if (!XmlHelper.IgnoreDefaultValue(flags, this, "LowValue")) XmlHelper.WriteElementString(doc, element, "lowValue", LowValue.ToString());
			XmlElement node = HighLine.WriteProperties(doc, flags, "highLine");
			if (node != null) element.AppendChild(node);
			node = LowLine.WriteProperties(doc, flags, "lowLine");
			if (node != null) element.AppendChild(node);
			node = Fill.WriteProperties(doc, flags, "fill");
			if (node != null) element.AppendChild(node);
		}

		/// <summary>
		/// As in ErrorBarBase, missing elements keep their current values and enum names are
		/// matched case-insensitively.
		/// </summary>
		protected override void ReadFromXmlNode(XmlNode node, TemplateFlags flags)
		{
			if (XmlHelper.DoesElementExist(node, "mode")) propMode = (LimitLineMode)Enum.Parse(typeof(LimitLineMode), XmlHelper.ReadElementString(node, "mode"), true);
			if (XmlHelper.DoesElementExist(node, "fillMode")) propFillMode = (LimitFillMode)Enum.Parse(typeof(LimitFillMode), XmlHelper.ReadElementString(node, "fillMode"), true);
			if (XmlHelper.DoesElementExist(node, "highValue")) propHighValue = XmlHelper.ReadElementDouble(node, "highValue");
			if (XmlHelper.DoesElementExist(node, "lowValue")) propLowValue = XmlHelper.ReadElementDouble(node, "lowValue");
			HighLine.ReadProperties(XmlHelper.GetChildNode(node, "highLine"), flags);
			LowLine.ReadProperties(XmlHelper.GetChildNode(node, "lowLine"), flags);
			Fill.ReadProperties(XmlHelper.GetChildNode(node, "fill"), flags);
		}

		protected override void SerializeToElement(XmlTextWriter writer, TemplateFlags flags)
		{
			writer.WriteElementString("mode", Mode.ToString());
			writer.WriteElementString("fillMode", FillMode.ToString());
			writer.WriteElementString("highValue", HighValue.ToString());
			writer.WriteElementString("lowValue", LowValue.ToString());
			HighLine.SerializeToTemplate(writer, flags, "highLine");
			LowLine.SerializeToTemplate(writer, flags, "lowLine");
			Fill.SerializeToTemplate(writer, flags, "fill");
		}

		/// <summary>
		/// Reads in the same fixed order SerializeToElement wrote, ending with the three nested
		/// objects.
		/// </summary>
		protected override void SerializeFromElement(XmlTextReader reader, TemplateFlags flags)
		{
			propMode = (LimitLineMode)Enum.Parse(typeof(LimitLineMode), reader.ReadElementString("mode"), true);
			propFillMode = (LimitFillMode)Enum.Parse(typeof(LimitFillMode), reader.ReadElementString("fillMode"), true);
			propHighValue = Convert.ToDouble(reader.ReadElementString("highValue"));
			propLowValue = Convert.ToDouble(reader.ReadElementString("lowValue"));
			HighLine.SerializeFromTemplate(reader, flags, "highLine");
			LowLine.SerializeFromTemplate(reader, flags, "lowLine");
			Fill.SerializeFromTemplate(reader, flags, "fill");
		}
	}

	/// <summary>A trend computed over one component of a series and drawn on the grid.</summary>
	[TypeConverter(typeof(ExpandableObjectConverter))]
	public abstract class TrendBase : PropertyObject
	{
		/// <summary>
		/// Null until SetSeriesDrawing is called (TrendCollection.Add does this); CalculateTrend
		/// does nothing while it is null.
		/// </summary>
		protected SeriesDrawing seriesDrawing;
		protected SeriesComponent seriesComponent = SeriesComponent.Y;
		/// <summary>
		/// Cleared by SetSeriesDrawing and by accepted NumberPtsToAvg changes, and set by
		/// CalculateTrend after RecalcTrend runs.
		/// </summary>
		private bool isCalculated;
		private Line propLineProperties = new Line(Color.DarkGray, 1);

		public TrendBase()
		{
		}

		public TrendBase(SeriesComponent seriesComp)
		{
			seriesComponent = seriesComp;
		}

		/// <summary>
		/// Written as the "trendType" element, which CreateTrendFromXML reads back to choose the
		/// class to build.
		/// </summary>
		public abstract TrendType Trendtype { get; }

		public Line LineProperties { get { return propLineProperties; } }

		[Browsable(false)]
		public bool IsCalculated { get { return isCalculated; } set { isCalculated = value; } }

		/// <summary>
		/// Attaching a new series marks the trend as not calculated, so its old results must be
		/// recomputed.
		/// </summary>
		public void SetSeriesDrawing(SeriesDrawing sd)
		{
			seriesDrawing = sd;
			isCalculated = false;
		}

		internal SeriesDrawing GetSeriesDrawing()
		{
			return seriesDrawing;
		}

		/// <summary>Computes the trend over the data points in range (all of them when the range is negative).</summary>
		public void CalculateTrend(int startDataPoint, int endDataPoint, AxisMode xAxisMode)
		{
			// With no series attached, the trend is left as it was and IsCalculated is not set.
			if (seriesDrawing == null)
				return;
			int count = seriesDrawing.GetSeries().DataPointCount(seriesComponent);
			// A negative bound or a reversed range selects every point. Worked example: (-1, 5)
			// over 10 points becomes 0..9.
			if (startDataPoint < 0 || endDataPoint < 0 || endDataPoint < startDataPoint)
			{
				startDataPoint = 0;
				endDataPoint = count - 1;
			}
			// Only the end is clamped. Worked examples: (3, 20) over 10 points becomes 3..9; (12,
			// 20) becomes 12..9, so RecalcTrend's loops make no passes; an empty series gives an
			// end of -1 with the same effect.
			endDataPoint = Math.Min(endDataPoint, count - 1);
			RecalcTrend(startDataPoint, endDataPoint);
			isCalculated = true;
		}

		/// <summary>
		/// Receives an end bound already clamped to the last point index; the start bound may still
		/// lie past it.
		/// </summary>
		protected abstract void RecalcTrend(int startDataPoint, int endDataPoint);

		public abstract void GenerateDrawingObjects(ArrayList visObjList, AxisX xAxis, AxisY yAxis);

		/// <summary>Creates the trend an XML node describes (its "trendType" element), or null.</summary>
		public static TrendBase CreateTrendFromXML(XmlNode node, TemplateFlags flags)
		{
			// Without a "trendType" element there is no trend to build.
			if (!XmlHelper.DoesElementExist(node, "trendType"))
				return null;
			TrendBase trend;
			// Enum.Parse ignores case and throws on a name that is not a TrendType member; a
			// member with no case below returns null.
			switch ((TrendType)Enum.Parse(typeof(TrendType), XmlHelper.ReadElementString(node, "trendType"), true))
			{
				case TrendType.StandardDeviation: trend = new TrendStandardDeviation(); break;
				case TrendType.Mean: trend = new TrendMean(); break;
				case TrendType.TrendMinMax: trend = new TrendMinMax(); break;
				case TrendType.MovingAverage: trend = new TrendMovingAvgMid(); break;
				default: return null;
			}
			// The trend is built with its parameterless constructor and then reads its own
			// settings from the same node.
			trend.ReadProperties(node, flags);
			return trend;
		}

		/// <summary>The visible values of the component between the points.</summary>
		protected ArrayList GetVisibleValues(int startDataPoint, int endDataPoint)
		{
			// Only points the SeriesDrawing reports as visible are collected, each boxed as a
			// double, so TrendMean and TrendMinMax ignore hidden points.
			ArrayList values = new ArrayList();
			Series series = seriesDrawing.GetSeries();
			for (int i = startDataPoint; i <= endDataPoint; i++)
			{
				if (seriesDrawing.IsDataPointVisible(i))
					values.Add(series.GetValue(seriesComponent, i));
			}
			return values;
		}

		protected override void WriteToXmlNode(XmlDocument doc, TemplateFlags flags, XmlElement element)
		{
			// Both elements are written even when they hold default values, because
			// CreateTrendFromXML cannot rebuild a trend without "trendType".
			XmlHelper.WriteElementString(doc, element, "trendType", Trendtype.ToString());
			XmlHelper.WriteElementString(doc, element, "seriesComponent", seriesComponent.ToString());
			XmlElement node = LineProperties.WriteProperties(doc, flags, "lineProperties");
			if (node != null) element.AppendChild(node);
		}

		protected override void ReadFromXmlNode(XmlNode node, TemplateFlags flags)
		{
			// The trend type is not read here; CreateTrendFromXML consumes it before this runs.
			if (XmlHelper.DoesElementExist(node, "seriesComponent")) seriesComponent = (SeriesComponent)Enum.Parse(typeof(SeriesComponent), XmlHelper.ReadElementString(node, "seriesComponent"), true);
			LineProperties.ReadProperties(XmlHelper.GetChildNode(node, "lineProperties"), flags);
		}
	}

	/// <summary>The trends of a series drawing.</summary>
	public class TrendCollection : ArrayList
	{
		/// <summary>
		/// Stays null when the parameterless constructor is used, and then added trends are not
		/// attached to any series.
		/// </summary>
		private SeriesDrawing seriesDrawing;

		public TrendCollection()
		{
		}

		public TrendCollection(SeriesDrawing seriesDrawing)
		{
			this.seriesDrawing = seriesDrawing;
		}

		/// <summary>
		/// Attaches this collection's series to each trend added, which also clears the trend's
		/// IsCalculated; values that are not trends are stored unchanged.
		/// </summary>
		public override int Add(object value)
		{
			TrendBase trend = value as TrendBase;
			if (trend != null && seriesDrawing != null)
				trend.SetSeriesDrawing(seriesDrawing);
			return base.Add(value);
		}
	}

	/// <summary>The mean of the series, drawn as a horizontal line.</summary>
	public class TrendMean : TrendBase
	{
		/// <summary>
		/// Stays 0 until calculated.
		/// </summary>
		internal double propMean;

		public TrendMean() { }
		public TrendMean(SeriesComponent seriesComp) : base(seriesComp) { }

		public override TrendType Trendtype { get { return TrendType.Mean; } }

		[Browsable(false)]
		public double Mean { get { return propMean; } }

		protected override void RecalcTrend(int startDataPoint, int endDataPoint)
		{
			ArrayList values = GetVisibleValues(startDataPoint, endDataPoint);
			double total = 0;
			foreach (double v in values)
				total += v;
			// Worked example: visible values 2, 4 and 9 give 15 / 3 = 5; with no visible values
			// the mean is 0 rather than NaN.
			propMean = values.Count > 0 ? total / values.Count : 0;
		}

		public override void GenerateDrawingObjects(ArrayList visObjList, AxisX xAxis, AxisY yAxis)
		{
			// Inserting at index 0 puts this line at the front of the list.
			visObjList.Insert(0, new HorizontalValueLines(xAxis, yAxis, new double[] { propMean }, new Line[] { LineProperties }, null, LimitFillMode.Off));
		}
	}

	/// <summary>The minimum and maximum of the series, drawn as horizontal lines.</summary>
	public class TrendMinMax : TrendBase
	{
		internal double propMin;
		internal double propMax;

		public TrendMinMax() { }
		public TrendMinMax(SeriesComponent seriesComp) : base(seriesComp) { }

		public override TrendType Trendtype { get { return TrendType.TrendMinMax; } }

		[Browsable(false)]
		public double Minimum { get { return propMin; } }

		[Browsable(false)]
		public double Maximum { get { return propMax; } }

		protected override void RecalcTrend(int startDataPoint, int endDataPoint)
		{
			ArrayList values = GetVisibleValues(startDataPoint, endDataPoint);
			// Both results stay 0 when no point is visible.
			propMin = 0;
			propMax = 0;
			for (int i = 0; i < values.Count; i++)
			{
				double v = (double)values[i];
				// The first value seeds both results. Worked example: an all-negative series -3,
				// -7 gives a minimum of -7 and a maximum of -3, not 0.
				if (i == 0 || v < propMin) propMin = v;
				if (i == 0 || v > propMax) propMax = v;
			}
		}

		public override void GenerateDrawingObjects(ArrayList visObjList, AxisX xAxis, AxisY yAxis)
		{
			// Both lines are drawn with the same line style.
			visObjList.Insert(0, new HorizontalValueLines(xAxis, yAxis, new double[] { propMin, propMax }, new Line[] { LineProperties, LineProperties }, null, LimitFillMode.Off));
		}
	}

	/// <summary>The moving average over NumberPtsToAvg points, drawn through the middle of each window.</summary>
	public class TrendMovingAvgMid : TrendBase
	{
		private int propNumberPtsToAvg = 2;
		/// <summary>
		/// Screen points from the latest GenerateDrawingObjects call; the array is empty until
		/// then.
		/// </summary>
		internal PointF[] averages = new PointF[0];
		/// <summary>
		/// Each entry is a double[2] holding a window's middle index, which may be fractional, and
		/// its average.
		/// </summary>
		private ArrayList averageValues = new ArrayList();

		public TrendMovingAvgMid() { }

		/// <summary>
		/// The value goes through the setter, so a count below 1 is ignored and the default of 2
		/// remains.
		/// </summary>
		public TrendMovingAvgMid(SeriesComponent seriesComp, int numberPtsToAvg) : base(seriesComp)
		{
			NumberPtsToAvg = numberPtsToAvg;
		}

		public override TrendType Trendtype { get { return TrendType.MovingAverage; } }

		[DefaultValue(2)]
		public int NumberPtsToAvg
		{
			get { return propNumberPtsToAvg; }
			// Counts below 1 are ignored; an accepted count marks the trend as needing
			// recalculation.
			set { if (value >= 1) { propNumberPtsToAvg = value; IsCalculated = false; } }
		}

		/// <summary>(middle index, average) of each full window of visible points.</summary>
		protected override void RecalcTrend(int startDataPoint, int endDataPoint)
		{
			averageValues.Clear();
			Series series = seriesDrawing.GetSeries();
			// Only full windows are used. Worked example: range 0..4 with 3 points per window
			// gives windows starting at 0, 1 and 2.
			for (int i = startDataPoint; i + propNumberPtsToAvg - 1 <= endDataPoint; i++)
			{
				double total = 0;
				// Unlike TrendMean and TrendMinMax, every point in the window is summed, visible
				// or not.
				for (int j = i; j < i + propNumberPtsToAvg; j++)
					total += series.GetValue(seriesComponent, j);
				// Worked example: a window of 3 starting at 0 over the values 1, 2 and 3 gives the
				// pair (1, 2); a window of 2 starting at 0 has its middle at 0.5.
				averageValues.Add(new double[] { i + (propNumberPtsToAvg - 1) / 2.0, total / propNumberPtsToAvg });
			}
		}

		public override void GenerateDrawingObjects(ArrayList visObjList, AxisX xAxis, AxisY yAxis)
		{
			PointF[] points = new PointF[averageValues.Count];
			for (int i = 0; i < points.Length; i++)
			{
				double[] pair = (double[])averageValues[i];
				// With an X component on a non-category axis, the X value at the rounded middle
				// index is used. Math.Round rounds halves to even, so middles 0.5, 1.5 and 2.5
				// read the X values at 0, 2 and 2. Otherwise the fractional index itself is the x
				// coordinate.
				double x = seriesDrawing.GetSeries().HasComponent(SeriesComponent.X) && xAxis.AxisMode != AxisMode.Category
					? seriesDrawing.GetSeries().GetValue(SeriesComponent.X, (int)Math.Round(pair[0])) : pair[0];
				// The points are converted to screen coordinates now, so they reflect the axis
				// scaling at the time they are generated.
				points[i] = new PointF(xAxis.TransformPoint(x), yAxis.TransformPoint(pair[1]));
			}
			averages = points;
			visObjList.Insert(0, new TrendVisualPolyline(this, points));
		}

		protected override void WriteToXmlNode(XmlDocument doc, TemplateFlags flags, XmlElement element)
		{
			// The base class writes the trend type, component and line style first; the window
			// size is then always written, even when it holds its default.
			base.WriteToXmlNode(doc, flags, element);
			XmlHelper.WriteElementString(doc, element, "numberPtsToAvg", NumberPtsToAvg.ToString());
		}

		protected override void ReadFromXmlNode(XmlNode node, TemplateFlags flags)
		{
			base.ReadFromXmlNode(node, flags);
			// The value is set through the property, so a count below 1 is ignored and an accepted
			// count clears IsCalculated.
			if (XmlHelper.DoesElementExist(node, "numberPtsToAvg")) NumberPtsToAvg = XmlHelper.ReadElementInt(node, "numberPtsToAvg");
		}
	}

	/// <summary>Draws a trend as a polyline.</summary>
	internal class TrendVisualPolyline : VisualGridObject
	{
		private TrendBase trend;
		private PointF[] points;

		public TrendVisualPolyline(TrendBase trend, PointF[] points)
		{
			this.trend = trend;
			this.points = points;
		}

		public override void Paint(PaintEventArgs e)
		{
			try
			{
				// Draws one segment per pair of adjacent points, so fewer than two points draw
				// nothing. The line style is read at paint time, and exceptions are dropped as in
				// HorizontalValueLines.
				for (int i = 1; i < points.Length; i++)
					trend.LineProperties.PaintLine(e, points[i - 1], points[i]);
			}
			catch (Exception)
			{
			}
		}

		public override bool ClipToGridArea()
		{
			return true;
		}
	}

	/// <summary>Draws the mean and the lines NumberOfDevs standard deviations above and below it.</summary>
	public class TrendVisualStandardDeviation : VisualGridObject
	{
		private HorizontalValueLines lines;

		public TrendVisualStandardDeviation(TrendStandardDeviation trend, AxisX xAxis, AxisY yAxis)
		{
			// The values are fixed when this object is built, so a later recalculation needs a new
			// object. Worked example: mean 10, deviation 2 and NumberOfDevs 1.5 give lines at 10,
			// 13 and 7.
			double spread = trend.NumberOfDevs * trend.StandardDeviation;
			lines = new HorizontalValueLines(xAxis, yAxis, new double[] { trend.Mean, trend.Mean + spread, trend.Mean - spread },
				new Line[] { trend.LineProperties, trend.LineProperties, trend.LineProperties }, null, LimitFillMode.Off);
		}

		public override void Paint(PaintEventArgs e)
		{
			// All drawing, including the exception handling, is delegated to the inner
			// HorizontalValueLines.
			lines.Paint(e);
		}

		public override bool ClipToGridArea()
		{
			return true;
		}
	}
}

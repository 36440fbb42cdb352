// The chart model's missing collections and settings objects: the series drawing list, the series defaults
// with their colour list, default colours, the OleDb connection, the designer-entered custom data, and the
// small property objects (date-time, rotation, surface chart) the grid and axes hold.
using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Xml;
using SolvoTro.IxsaVex.SeriesData;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>The chart's series drawings, in series order.</summary>
	public class SeriesDrawingCollection : ArrayList
	{
		internal Chart chart;

		public SeriesDrawingCollection()
		{
		}

		public void SetChartBackPointer(Chart chart)
		{
			this.chart = chart;
		}

		public new SeriesDrawing this[int index]
		{
			get { return (SeriesDrawing)base[index]; }
			set { base[index] = value; }
		}

		public SeriesDrawing GetSeriesDrawing(int index)
		{
			if (index < 0 || index >= Count)
				return null;
			return (SeriesDrawing)this[index];
		}

		public void SerializeToTemplate(XmlTextWriter writer, TemplateFlags flags, string elementName)
		{
			writer.WriteStartElement(elementName);
			writer.WriteElementString("count", Count.ToString());
			for (int i = 0; i < Count; i++)
				GetSeriesDrawing(i).SerializeToTemplate(writer, flags, "seriesDrawing" + i.ToString());
			writer.WriteEndElement();
		}

		/// <summary>Reads into the drawings already in the list; missing ones are added with random data.</summary>
		public void SerializeFromTemplate(XmlTextReader reader, TemplateFlags flags, string elementName)
		{
			reader.ReadStartElement(elementName);
			int count = Convert.ToInt32(reader.ReadElementString("count"));
			for (int i = 0; i < count; i++)
			{
				if (i >= Count)
					Add(new SeriesDrawing());
				GetSeriesDrawing(i).SerializeFromTemplate(reader, flags, "seriesDrawing" + i.ToString());
			}
			reader.ReadEndElement();
		}

		public XmlElement WriteProperties(XmlDocument doc, TemplateFlags flags, string nodeName)
		{
			XmlElement list = doc.CreateElement(nodeName);
			foreach (SeriesDrawing sd in this)
			{
				XmlElement node = sd.WriteProperties(doc, flags, "seriesDrawing");
				list.AppendChild(node == null ? doc.CreateElement("seriesDrawing") : node);
			}
			return list.HasChildNodes ? list : null;
		}

		public void ReadProperties(XmlNode node, TemplateFlags flags)
		{
			if (node == null)
				return;
			XmlNodeList nodeList = node.SelectNodes("seriesDrawing");
			for (int i = 0; i < nodeList.Count; i++)
			{
				if (i >= Count)
					Add(new SeriesDrawing());
				GetSeriesDrawing(i).ReadProperties(nodeList[i], flags);
			}
		}
	}

	/// <summary>A list of colours.</summary>
	public class ColorList : ArrayList
	{
		public ColorList()
		{
		}

		public ColorList(ICollection c) : base(c)
		{
		}

		/// <summary>The colour at the index, repeating the list past its end; Empty for an empty list.</summary>
		public Color GetColor(int index)
		{
			if (Count == 0)
				return Color.Empty;
			return (Color)this[Math.Abs(index) % Count];
		}
	}

	/// <summary>The built-in series colours and colour arithmetic.</summary>
	public sealed class DefaultColors
	{
		private static readonly Color[] colors =
		{
			Color.FromArgb(49, 106, 197), Color.FromArgb(214, 64, 48), Color.FromArgb(76, 165, 60),
			Color.FromArgb(243, 180, 38), Color.FromArgb(127, 84, 170), Color.FromArgb(32, 178, 170),
			Color.FromArgb(230, 115, 30), Color.FromArgb(160, 160, 160), Color.FromArgb(200, 90, 160),
			Color.FromArgb(140, 110, 60)
		};

		private DefaultColors() { }

		public static int Count
		{
			get { return colors.Length; }
		}

		public static Color GetColor(int index)
		{
			return colors[Math.Abs(index) % colors.Length];
		}

		public static Color GetNextColor(int index)
		{
			return GetColor(index);
		}

		public static Color GetLighterColor(Color c)
		{
			return Color.FromArgb(c.A, c.R + (255 - c.R) / 2, c.G + (255 - c.G) / 2, c.B + (255 - c.B) / 2);
		}

		public static Color GetShadowColor(Color c)
		{
			return GetShadowColor(c, 2);
		}

		/// <summary>The colour darkened by the factor (2: half as bright).</summary>
		public static Color GetShadowColor(Color c, int factor)
		{
			if (factor < 1)
				factor = 1;
			return Color.FromArgb(c.A, c.R / factor, c.G / factor, c.B / factor);
		}
	}

	/// <summary>The look a new series drawing gets: its colour from the marker colour list (or the default
	/// colours), and the marker, symbol and line settings.</summary>
	[TypeConverter(typeof(ExpandableObjectConverter))]
	public class SeriesDefaults : PropertyObject
	{
		internal ColorList propMarkerColorList = new ColorList();
		internal bool paletteChangeEnabled = true;
		private PaletteType propPaletteType = PaletteType.Default;
		private bool propSeriesDefaultsEnabled = true;
		private bool propSymbolsOn;
		private int propSymbolSize = 8;
		private SymbolType propSymbolType = SymbolType.Shape;
		private int propSymbolLineThickness = 1;
		private float propMarkerLineThickness = 2f;
		private float propMarkerOutlineThickness = 1f;
		private bool propMarkerOutlineEnabled;
		private bool propMarkerLabelsOn;
		private MarkerFillType propMarkerFillType = MarkerFillType.Solid;
		private GradientType propGradientStyle = GradientType.VerticalBottomUp;
		private HatchStyle propPatternStyle = HatchStyle.BackwardDiagonal;
		private bool propLinesOn = true;
		private bool propSticksOn;

		public event SeriesDefaultChangedHandler SeriesDefaultChangedEvent;

		/// <summary>Defaults whose colour list holds the default colours.</summary>
		public SeriesDefaults()
		{
			for (int i = 0; i < DefaultColors.Count; i++)
				propMarkerColorList.Add(DefaultColors.GetColor(i));
		}

		public delegate void SeriesDefaultChangedHandler(object sender, SeriesDefaultChangedEventArgs e);

		private void Changed(string item)
		{
			if (paletteChangeEnabled && SeriesDefaultChangedEvent != null)
				SeriesDefaultChangedEvent(this, new SeriesDefaultChangedEventArgs(item));
			FireChangedEvent();
		}

		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public ColorList MarkerColorList { get { return propMarkerColorList; } }

		[DefaultValue(PaletteType.Default)]
		public PaletteType PaletteType { get { return propPaletteType; } set { propPaletteType = value; Changed("PaletteType"); } }

		[DefaultValue(true)]
		public bool SeriesDefaultsEnabled { get { return propSeriesDefaultsEnabled; } set { propSeriesDefaultsEnabled = value; Changed("SeriesDefaultsEnabled"); } }

		[DefaultValue(false)]
		public bool SymbolsOn { get { return propSymbolsOn; } set { propSymbolsOn = value; Changed("SymbolsOn"); } }

		[DefaultValue(8)]
		public int SymbolSize { get { return propSymbolSize; } set { propSymbolSize = value; Changed("SymbolSize"); } }

		[DefaultValue(SymbolType.Shape)]
		public SymbolType SymbolType { get { return propSymbolType; } set { propSymbolType = value; Changed("SymbolType"); } }

		[DefaultValue(1)]
		public int SymbolLineThickness { get { return propSymbolLineThickness; } set { propSymbolLineThickness = value; Changed("SymbolLineThickness"); } }

		[DefaultValue(2f)]
		public float MarkerLineThickness { get { return propMarkerLineThickness; } set { propMarkerLineThickness = value; Changed("MarkerLineThickness"); } }

		[DefaultValue(1f)]
		public float MarkerOutlineThickness { get { return propMarkerOutlineThickness; } set { propMarkerOutlineThickness = value; Changed("MarkerOutlineThickness"); } }

		[DefaultValue(false)]
		public bool MarkerOutlineEnabled { get { return propMarkerOutlineEnabled; } set { propMarkerOutlineEnabled = value; Changed("MarkerOutlineEnabled"); } }

		[DefaultValue(false)]
		public bool MarkerLabelsOn { get { return propMarkerLabelsOn; } set { propMarkerLabelsOn = value; Changed("MarkerLabelsOn"); } }

		[DefaultValue(MarkerFillType.Solid)]
		public MarkerFillType MarkerFillType { get { return propMarkerFillType; } set { propMarkerFillType = value; Changed("MarkerFillType"); } }

		[DefaultValue(GradientType.VerticalBottomUp)]
		public GradientType GradientStyle { get { return propGradientStyle; } set { propGradientStyle = value; Changed("GradientStyle"); } }

		[DefaultValue(HatchStyle.BackwardDiagonal)]
		public HatchStyle PatternStyle { get { return propPatternStyle; } set { propPatternStyle = value; Changed("PatternStyle"); } }

		[DefaultValue(true)]
		public bool LinesOn { get { return propLinesOn; } set { propLinesOn = value; Changed("LinesOn"); } }

		[DefaultValue(false)]
		public bool SticksOn { get { return propSticksOn; } set { propSticksOn = value; Changed("SticksOn"); } }

		/// <summary>The colour of the series at the index.</summary>
		public Color GetSeriesColor(int index)
		{
			return propMarkerColorList.Count > 0 ? propMarkerColorList.GetColor(index) : DefaultColors.GetNextColor(index);
		}

		public void SetDefaultSeriesDrawingProperties(SeriesDrawing sd, int index, ChartType chartType)
		{
			SetDefaultSeriesDrawingProperties(sd, index, chartType, null);
		}

		/// <summary>Applies the defaults to the drawing of the series at the index; item names the one default
		/// that changed (null: all of them).</summary>
		public void SetDefaultSeriesDrawingProperties(SeriesDrawing sd, int index, ChartType chartType, string item)
		{
			if (sd == null)
				return;
			sd.seriesDefaults = this;
			if (!propSeriesDefaultsEnabled)
				return;
			Color color = GetSeriesColor(index);
			if (item == null || item == "PaletteType" || item == "MarkerFillType" || item == "GradientStyle" || item == "PatternStyle" || item == "SeriesDefaultsEnabled")
			{
				sd.MarkerFill.Color = color;
				sd.MarkerLine.Color = color;
				sd.Symbol.Background.Color = color;
				sd.Symbol.PatternColor = color;
				sd.GanttCompletionFill.Color = DefaultColors.GetShadowColor(color);
				switch (propMarkerFillType)
				{
					case MarkerFillType.Gradient:
						sd.MarkerFill.BackgroundType = BackgroundType.Gradient;
						sd.MarkerFill.GradientStyle = propGradientStyle;
						sd.MarkerFill.GradientStartColor = color;
						sd.MarkerFill.GradientEndColor = DefaultColors.GetLighterColor(color);
						break;
					case MarkerFillType.Pattern:
						sd.MarkerFill.BackgroundType = BackgroundType.Pattern;
						sd.MarkerFill.PatternStyle = propPatternStyle;
						sd.MarkerFill.PatternForegroundColor = color;
						sd.MarkerFill.PatternBackgroundColor = DefaultColors.GetLighterColor(color);
						break;
					default:
						sd.MarkerFill.BackgroundType = BackgroundType.Simple;
						break;
				}
			}
			// pie and funnel charts colour each data point (slice) from the list
			if ((item == null || item == "PaletteType") && (chartType == ChartType.Pie2D || chartType == ChartType.Pie3D || chartType == ChartType.Funnel))
			{
				int points = sd.GetSeries() == null ? 0 : sd.GetSeries().DataPointCount(SeriesComponent.Y);
				for (int i = 0; i < points; i++)
					sd.SetDataPointMarkerFill(i, new Background(0, GetSeriesColor(i)));
			}
			if (item == null || item == "SymbolsOn") sd.SymbolsOn = propSymbolsOn;
			if (item == null || item == "SymbolSize") sd.Symbol.Size = propSymbolSize;
			if (item == null || item == "SymbolType") sd.Symbol.Type = propSymbolType;
			if (item == null || item == "SymbolLineThickness") sd.Symbol.LineThickness = propSymbolLineThickness;
			if (item == null || item == "MarkerLineThickness") sd.MarkerLine.Thickness = propMarkerLineThickness;
			if (item == null || item == "MarkerOutlineThickness") sd.MarkerOutline.Thickness = propMarkerOutlineThickness;
			if (item == null || item == "MarkerOutlineEnabled") sd.MarkerOutlineEnabled = propMarkerOutlineEnabled;
			if (item == null || item == "MarkerLabelsOn") sd.MarkerLabelsOn = propMarkerLabelsOn;
			if (item == null || item == "LinesOn") sd.LinesOn = propLinesOn;
			if (item == null || item == "SticksOn") sd.SticksOn = propSticksOn;
			// what the chart type needs (a scatter's symbols, a stick chart's sticks) stands over the defaults
			if (sd.IsReconciled && sd.chartTypeHelper != null)
				sd.chartTypeHelper.ReconcileSeriesDrawingProperties(sd);
		}

		protected override void WriteToXmlNode(XmlDocument doc, TemplateFlags flags, XmlElement element)
		{
			if (!XmlHelper.IgnoreDefaultValue(flags, this, "PaletteType")) XmlHelper.WriteElementString(doc, element, "paletteType", PaletteType.ToString());
			if (!XmlHelper.IgnoreDefaultValue(flags, this, "SeriesDefaultsEnabled")) XmlHelper.WriteElementString(doc, element, "seriesDefaultsEnabled", SeriesDefaultsEnabled.ToString());
			if (!XmlHelper.IgnoreDefaultValue(flags, this, "SymbolsOn")) XmlHelper.WriteElementString(doc, element, "symbolsOn", SymbolsOn.ToString());
			if (!XmlHelper.IgnoreDefaultValue(flags, this, "SymbolSize")) XmlHelper.WriteElementString(doc, element, "symbolSize", SymbolSize.ToString());
			if (!XmlHelper.IgnoreDefaultValue(flags, this, "SymbolType")) XmlHelper.WriteElementString(doc, element, "symbolType", SymbolType.ToString());
			if (!XmlHelper.IgnoreDefaultValue(flags, this, "SymbolLineThickness")) XmlHelper.WriteElementString(doc, element, "symbolLineThickness", SymbolLineThickness.ToString());
			if (!XmlHelper.IgnoreDefaultValue(flags, this, "MarkerLineThickness")) XmlHelper.WriteElementString(doc, element, "markerLineThickness", MarkerLineThickness.ToString());
			if (!XmlHelper.IgnoreDefaultValue(flags, this, "MarkerOutlineThickness")) XmlHelper.WriteElementString(doc, element, "markerOutlineThickness", MarkerOutlineThickness.ToString());
			if (!XmlHelper.IgnoreDefaultValue(flags, this, "MarkerOutlineEnabled")) XmlHelper.WriteElementString(doc, element, "markerOutlineEnabled", MarkerOutlineEnabled.ToString());
			if (!XmlHelper.IgnoreDefaultValue(flags, this, "MarkerLabelsOn")) XmlHelper.WriteElementString(doc, element, "markerLabelsOn", MarkerLabelsOn.ToString());
			if (!XmlHelper.IgnoreDefaultValue(flags, this, "MarkerFillType")) XmlHelper.WriteElementString(doc, element, "markerFillType", MarkerFillType.ToString());
			if (!XmlHelper.IgnoreDefaultValue(flags, this, "GradientStyle")) XmlHelper.WriteElementString(doc, element, "gradientStyle", GradientStyle.ToString());
			if (!XmlHelper.IgnoreDefaultValue(flags, this, "PatternStyle")) XmlHelper.WriteElementString(doc, element, "patternStyle", PatternStyle.ToString());
			if (!XmlHelper.IgnoreDefaultValue(flags, this, "LinesOn")) XmlHelper.WriteElementString(doc, element, "linesOn", LinesOn.ToString());
			if (!XmlHelper.IgnoreDefaultValue(flags, this, "SticksOn")) XmlHelper.WriteElementString(doc, element, "sticksOn", SticksOn.ToString());
			if (propMarkerColorList.Count > 0)
			{
				XmlElement colors = doc.CreateElement("markerColorList");
				foreach (Color c in propMarkerColorList)
					XmlHelper.WriteElementColor(doc, colors, "color", c);
				element.AppendChild(colors);
			}
		}

		protected override void ReadFromXmlNode(XmlNode node, TemplateFlags flags)
		{
			bool oldEnabled = paletteChangeEnabled;
			paletteChangeEnabled = false;
			try
			{
				if (XmlHelper.DoesElementExist(node, "paletteType")) PaletteType = (PaletteType)Enum.Parse(typeof(PaletteType), XmlHelper.ReadElementString(node, "paletteType"), true);
				if (XmlHelper.DoesElementExist(node, "seriesDefaultsEnabled")) SeriesDefaultsEnabled = XmlHelper.ReadElementBoolean(node, "seriesDefaultsEnabled");
				if (XmlHelper.DoesElementExist(node, "symbolsOn")) SymbolsOn = XmlHelper.ReadElementBoolean(node, "symbolsOn");
				if (XmlHelper.DoesElementExist(node, "symbolSize")) SymbolSize = XmlHelper.ReadElementInt(node, "symbolSize");
				if (XmlHelper.DoesElementExist(node, "symbolType")) SymbolType = (SymbolType)Enum.Parse(typeof(SymbolType), XmlHelper.ReadElementString(node, "symbolType"), true);
				if (XmlHelper.DoesElementExist(node, "symbolLineThickness")) SymbolLineThickness = XmlHelper.ReadElementInt(node, "symbolLineThickness");
				if (XmlHelper.DoesElementExist(node, "markerLineThickness")) MarkerLineThickness = XmlHelper.ReadElementSingle(node, "markerLineThickness");
				if (XmlHelper.DoesElementExist(node, "markerOutlineThickness")) MarkerOutlineThickness = XmlHelper.ReadElementSingle(node, "markerOutlineThickness");
				if (XmlHelper.DoesElementExist(node, "markerOutlineEnabled")) MarkerOutlineEnabled = XmlHelper.ReadElementBoolean(node, "markerOutlineEnabled");
				if (XmlHelper.DoesElementExist(node, "markerLabelsOn")) MarkerLabelsOn = XmlHelper.ReadElementBoolean(node, "markerLabelsOn");
				if (XmlHelper.DoesElementExist(node, "markerFillType")) MarkerFillType = (MarkerFillType)Enum.Parse(typeof(MarkerFillType), XmlHelper.ReadElementString(node, "markerFillType"), true);
				if (XmlHelper.DoesElementExist(node, "gradientStyle")) GradientStyle = (GradientType)Enum.Parse(typeof(GradientType), XmlHelper.ReadElementString(node, "gradientStyle"), true);
				if (XmlHelper.DoesElementExist(node, "patternStyle")) PatternStyle = (HatchStyle)Enum.Parse(typeof(HatchStyle), XmlHelper.ReadElementString(node, "patternStyle"), true);
				if (XmlHelper.DoesElementExist(node, "linesOn")) LinesOn = XmlHelper.ReadElementBoolean(node, "linesOn");
				if (XmlHelper.DoesElementExist(node, "sticksOn")) SticksOn = XmlHelper.ReadElementBoolean(node, "sticksOn");
				XmlNode colors = XmlHelper.GetChildNode(node, "markerColorList");
				if (colors != null)
				{
					propMarkerColorList.Clear();
					foreach (XmlNode c in colors.SelectNodes("color"))
					{
						XmlDocument one = new XmlDocument();
						XmlElement holder = one.CreateElement("h");
						holder.AppendChild(one.ImportNode(c, true));
						propMarkerColorList.Add(XmlHelper.ReadElementColor(holder, "color"));
					}
				}
			}
			finally
			{
				paletteChangeEnabled = oldEnabled;
			}
		}
	}

	/// <summary>The chart's OleDb data connection: the connection and select strings and the provider that
	/// series components are bound to.</summary>
	public class OleDBConnect : PropertyObject
	{
		private Chart chart;
		private SeriesDrawingCollection seriesDrawingList;
		private CustomOleDBDataProvider provider = new CustomOleDBDataProvider();

		public OleDBConnect(Chart chart)
		{
			this.chart = chart;
		}

		public void SetSeriesDrawingList(SeriesDrawingCollection list)
		{
			seriesDrawingList = list;
		}

		[DefaultValue("")]
		public string ConnectString
		{
			get { return provider.ConnectString; }
			set { provider.ConnectString = value; FireRedrawChartEvent(); }
		}

		[DefaultValue("")]
		public string SelectString
		{
			get { return provider.SelectString; }
			set { provider.SelectString = value; FireRedrawChartEvent(); }
		}

		[Browsable(false)]
		public CustomOleDBDataProvider OleDBDataProvider
		{
			get { return provider; }
		}

		protected override void WriteToXmlNode(XmlDocument doc, TemplateFlags flags, XmlElement element)
		{
			if (!XmlHelper.IgnoreDefaultValue(flags, this, "ConnectString")) XmlHelper.WriteElementString(doc, element, "connectString", ConnectString);
			if (!XmlHelper.IgnoreDefaultValue(flags, this, "SelectString")) XmlHelper.WriteElementString(doc, element, "selectString", SelectString);
		}

		protected override void ReadFromXmlNode(XmlNode node, TemplateFlags flags)
		{
			if (XmlHelper.DoesElementExist(node, "connectString")) ConnectString = XmlHelper.ReadElementString(node, "connectString");
			if (XmlHelper.DoesElementExist(node, "selectString")) SelectString = XmlHelper.ReadElementString(node, "selectString");
		}
	}

	/// <summary>One designer-entered value.</summary>
	[Serializable]
	public class CustomDataValue
	{
		private double propValue;

		public double Value { get { return propValue; } set { propValue = value; } }
	}

	/// <summary>The designer-entered Y values of one series.</summary>
	[Serializable]
	public class CustomData : ArrayList
	{
		[NonSerialized]
		private Chart chart;

		public CustomData()
		{
		}

		public CustomData(Chart chart)
		{
			this.chart = chart;
		}

		public double GetCustomData(int index)
		{
			return ((CustomDataValue)this[index]).Value;
		}
	}

	/// <summary>The designer-entered values of all series, one CustomData per series.</summary>
	[Serializable]
	public class CustomDataList : ArrayList
	{
	}

	/// <summary>One designer-entered X label.</summary>
	[Serializable]
	public class CustomXLabelData
	{
		private string propText = "";

		public string Text { get { return propText; } set { propText = value; } }
	}

	/// <summary>The designer-entered X labels.</summary>
	[Serializable]
	public class CustomXLabelDataList : ArrayList
	{
		public string GetCustomData(int index)
		{
			return ((CustomXLabelData)this[index]).Text;
		}
	}

	/// <summary>A date and a time of day, as an axis' user minimum or maximum.</summary>
	[TypeConverter(typeof(ExpandableObjectConverter))]
	public class DateTimeExt : PropertyObject
	{
		private DateTime propDate = DateTime.Today;
		private DateTime propTime = DateTime.Today;

		public DateTime Date { get { return propDate; } set { propDate = value; FireRecalcLayoutEvent(); } }

		public DateTime Time { get { return propTime; } set { propTime = value; FireRecalcLayoutEvent(); } }

		/// <summary>The date with the time of day of Time.</summary>
		public DateTime GetDateTime()
		{
			return propDate.Date + propTime.TimeOfDay;
		}

		protected override void WriteToXmlNode(XmlDocument doc, TemplateFlags flags, XmlElement element)
		{
			XmlHelper.WriteElementString(doc, element, "date", propDate.Ticks.ToString());
			XmlHelper.WriteElementString(doc, element, "time", propTime.Ticks.ToString());
		}

		protected override void ReadFromXmlNode(XmlNode node, TemplateFlags flags)
		{
			if (XmlHelper.DoesElementExist(node, "date")) propDate = new DateTime(Convert.ToInt64(XmlHelper.ReadElementString(node, "date")));
			if (XmlHelper.DoesElementExist(node, "time")) propTime = new DateTime(Convert.ToInt64(XmlHelper.ReadElementString(node, "time")));
		}

		protected override void SerializeToElement(XmlTextWriter writer, TemplateFlags flags)
		{
			writer.WriteElementString("date", propDate.Ticks.ToString());
			writer.WriteElementString("time", propTime.Ticks.ToString());
		}

		protected override void SerializeFromElement(XmlTextReader reader, TemplateFlags flags)
		{
			propDate = new DateTime(Convert.ToInt64(reader.ReadElementString("date")));
			propTime = new DateTime(Convert.ToInt64(reader.ReadElementString("time")));
		}
	}

	/// <summary>The rotation of the 3D cage about its axes, in degrees, and its projection.</summary>
	[TypeConverter(typeof(ExpandableObjectConverter))]
	public class Rotation : PropertyObject
	{
		private float propXAxisRotation = 20;
		private float propYAxisRotation = 30;
		private float propZAxisRotation;
		private Projection propProjectionType = Projection.Axonometric;

		[DefaultValue(20f)]
		public float XAxisRotation { get { return propXAxisRotation; } set { propXAxisRotation = value; FireRecalcLayoutEvent(); } }

		[DefaultValue(30f)]
		public float YAxisRotation { get { return propYAxisRotation; } set { propYAxisRotation = value; FireRecalcLayoutEvent(); } }

		[DefaultValue(0f)]
		public float ZAxisRotation { get { return propZAxisRotation; } set { propZAxisRotation = value; FireRecalcLayoutEvent(); } }

		[DefaultValue(Projection.Axonometric)]
		public Projection ProjectionType { get { return propProjectionType; } set { propProjectionType = value; FireRecalcLayoutEvent(); } }

		protected override void WriteToXmlNode(XmlDocument doc, TemplateFlags flags, XmlElement element)
		{
			if (!XmlHelper.IgnoreDefaultValue(flags, this, "XAxisRotation")) XmlHelper.WriteElementString(doc, element, "xAxisRotation", XAxisRotation.ToString());
			if (!XmlHelper.IgnoreDefaultValue(flags, this, "YAxisRotation")) XmlHelper.WriteElementString(doc, element, "yAxisRotation", YAxisRotation.ToString());
			if (!XmlHelper.IgnoreDefaultValue(flags, this, "ZAxisRotation")) XmlHelper.WriteElementString(doc, element, "zAxisRotation", ZAxisRotation.ToString());
			if (!XmlHelper.IgnoreDefaultValue(flags, this, "ProjectionType")) XmlHelper.WriteElementString(doc, element, "projectionType", ProjectionType.ToString());
		}

		protected override void ReadFromXmlNode(XmlNode node, TemplateFlags flags)
		{
			if (XmlHelper.DoesElementExist(node, "xAxisRotation")) propXAxisRotation = XmlHelper.ReadElementSingle(node, "xAxisRotation");
			if (XmlHelper.DoesElementExist(node, "yAxisRotation")) propYAxisRotation = XmlHelper.ReadElementSingle(node, "yAxisRotation");
			if (XmlHelper.DoesElementExist(node, "zAxisRotation")) propZAxisRotation = XmlHelper.ReadElementSingle(node, "zAxisRotation");
			if (XmlHelper.DoesElementExist(node, "projectionType")) propProjectionType = (Projection)Enum.Parse(typeof(Projection), XmlHelper.ReadElementString(node, "projectionType"), true);
		}

		protected override void SerializeToElement(XmlTextWriter writer, TemplateFlags flags)
		{
			writer.WriteElementString("xAxisRotation", XAxisRotation.ToString());
			writer.WriteElementString("yAxisRotation", YAxisRotation.ToString());
			writer.WriteElementString("zAxisRotation", ZAxisRotation.ToString());
			writer.WriteElementString("projectionType", ProjectionType.ToString());
		}

		protected override void SerializeFromElement(XmlTextReader reader, TemplateFlags flags)
		{
			propXAxisRotation = Convert.ToSingle(reader.ReadElementString("xAxisRotation"));
			propYAxisRotation = Convert.ToSingle(reader.ReadElementString("yAxisRotation"));
			propZAxisRotation = Convert.ToSingle(reader.ReadElementString("zAxisRotation"));
			propProjectionType = (Projection)Enum.Parse(typeof(Projection), reader.ReadElementString("projectionType"), true);
		}
	}

	/// <summary>Settings of the 3D surface chart: the fill of its side walls.</summary>
	[TypeConverter(typeof(ExpandableObjectConverter))]
	public class SurfaceChart : PropertyObject
	{
		private Background propSideWallsFill = new Background();

		public SurfaceChart()
		{
			propSideWallsFill.Color = Color.LightGray;
			propSideWallsFill.PropertyChangedEvent += new PropertyChangedEventHandler(ChildChanged);
		}

		private void ChildChanged(object sender, PropertyEventArgs e)
		{
			FirePropertyChangedEvent(e);
		}

		public Background SideWallsFill { get { return propSideWallsFill; } }

		protected override void WriteToXmlNode(XmlDocument doc, TemplateFlags flags, XmlElement element)
		{
			XmlElement node = propSideWallsFill.WriteProperties(doc, flags, "sideWallsFill");
			if (node != null)
				element.AppendChild(node);
		}

		protected override void ReadFromXmlNode(XmlNode node, TemplateFlags flags)
		{
			propSideWallsFill.ReadProperties(XmlHelper.GetChildNode(node, "sideWallsFill"), flags);
		}

		protected override void SerializeToElement(XmlTextWriter writer, TemplateFlags flags)
		{
			propSideWallsFill.SerializeToTemplate(writer, flags, "sideWallsFill");
		}

		protected override void SerializeFromElement(XmlTextReader reader, TemplateFlags flags)
		{
			propSideWallsFill.SerializeFromTemplate(reader, flags, "sideWallsFill");
		}
	}

	/// <summary>Names and folders the web controls and the wizard use.</summary>
	public sealed class GlobalConstants
	{
		public const string RegistryHKLMProductName = @"SOFTWARE\SolvoTro\IxsaVex\";
		public const string DefaultDesignTimeWebDirectory = "IxsaVexDesignTime";
		public const string DefaultRunTimeWebDirectory = "IxsaVexRunTime";
		public const string WizardHelpFile = "IxsaVexWizard.chm";

		private GlobalConstants() { }
	}

	/// <summary>Holds the chart for the template load/save dialog of the property grid.</summary>
	public class Template
	{
		private Chart chart;

		[Browsable(false)]
		public Chart Chart { get { return chart; } set { chart = value; } }
	}

	/// <summary>Holds the chart for the grid-title dialog of the property grid.</summary>
	public class GridTitles
	{
		private Chart chart;

		[Browsable(false)]
		public Chart Chart { get { return chart; } set { chart = value; } }
	}
}

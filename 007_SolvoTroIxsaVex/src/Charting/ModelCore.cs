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
		/// <summary>
		/// Set only through SetChartBackPointer.
		/// </summary>
		internal Chart chart;

		public SeriesDrawingCollection()
		{
		}

		public void SetChartBackPointer(Chart chart)
		{
			this.chart = chart;
		}

		/// <summary>
		/// This new indexer hides ArrayList's and casts each item to SeriesDrawing. An item of
		/// another type throws InvalidCastException, and a reference typed as ArrayList bypasses
		/// the cast entirely.
		/// </summary>
		public new SeriesDrawing this[int index]
		{
			get { return (SeriesDrawing)base[index]; }
			set { base[index] = value; }
		}

		public SeriesDrawing GetSeriesDrawing(int index)
		{
			// An index outside the list returns null instead of throwing.
			if (index < 0 || index >= Count)
				return null;
			return (SeriesDrawing)this[index];
		}

		public void SerializeToTemplate(XmlTextWriter writer, TemplateFlags flags, string elementName)
		{
			writer.WriteStartElement(elementName);
			// The count is written first so the reader knows how many drawings follow.
			writer.WriteElementString("count", Count.ToString());
			for (int i = 0; i < Count; i++)
				GetSeriesDrawing(i).SerializeToTemplate(writer, flags, "seriesDrawing" + i.ToString());
			writer.WriteEndElement();
		}

		/// <summary>Reads into the drawings already in the list; missing ones are added with random data.</summary>
		public void SerializeFromTemplate(XmlTextReader reader, TemplateFlags flags, string elementName)
		{
			reader.ReadStartElement(elementName);
			// A count that is not a number makes Convert.ToInt32 throw.
			int count = Convert.ToInt32(reader.ReadElementString("count"));
			for (int i = 0; i < count; i++)
			{
				// Drawings already in the list beyond the template's count are left untouched.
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
				// A drawing that writes nothing still gets an empty element, so positions stay
				// aligned for the index-based ReadProperties.
				list.AppendChild(node == null ? doc.CreateElement("seriesDrawing") : node);
			}
			// A list with no drawings writes no node at all.
			return list.HasChildNodes ? list : null;
		}

		public void ReadProperties(XmlNode node, TemplateFlags flags)
		{
			if (node == null)
				return;
			// Drawings are matched to the nodes by position.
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
			// An empty list gives Color.Empty instead of dividing by zero.
			if (Count == 0)
				return Color.Empty;
			// Indexes wrap around the list: with 10 colours, index 13 gives 3, and so does -3.
			// Math.Abs throws OverflowException for int.MinValue.
			return (Color)this[Math.Abs(index) % Count];
		}
	}

	/// <summary>The built-in series colours and colour arithmetic.</summary>
	public sealed class DefaultColors
	{
		/// <summary>
		/// The ten built-in colours.
		/// </summary>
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
			// Uses the same wrap as ColorList.GetColor, so index 12 gives the third colour.
			return colors[Math.Abs(index) % colors.Length];
		}

		public static Color GetNextColor(int index)
		{
			// Returns the same colour as GetColor for the same index.
			return GetColor(index);
		}

		public static Color GetLighterColor(Color c)
		{
			// Moves each channel halfway to white using integer division, so (100, 50, 0) becomes
			// (177, 152, 127). Alpha is kept.
			return Color.FromArgb(c.A, c.R + (255 - c.R) / 2, c.G + (255 - c.G) / 2, c.B + (255 - c.B) / 2);
		}

		public static Color GetShadowColor(Color c)
		{
			return GetShadowColor(c, 2);
		}

		/// <summary>The colour darkened by the factor (2: half as bright).</summary>
		public static Color GetShadowColor(Color c, int factor)
		{
			// A factor below 1 is raised to 1, which avoids dividing by zero. (200, 100, 50) with
			// factor 2 gives (100, 50, 25).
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
		/// <summary>
		/// The constructor fills this list with the default colours.
		/// </summary>
		internal ColorList propMarkerColorList = new ColorList();
		/// <summary>
		/// While false, setting PaletteType leaves the colour list alone and no
		/// SeriesDefaultChangedEvent is raised. ReadFromXmlNode clears it while it reads.
		/// </summary>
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

		/// <summary>
		/// Raised by Changed with the name of the property that changed.
		/// </summary>
		public event SeriesDefaultChangedHandler SeriesDefaultChangedEvent;

		/// <summary>The colours of each palette, in the order the wizard lists them (Default: the first twenty
		/// default colours); a palette not here keeps the current colours.</summary>
		private static readonly Hashtable paletteColors = new Hashtable();

		static SeriesDefaults()
		{
			// The table holds pairs: a palette name, then its colours separated by spaces. Every
			// name must parse as a PaletteType, or Enum.Parse throws and the type fails to
			// initialise.
			string[] table =
			{
				"Autumn", "Gold DarkOrange OrangeRed Chocolate #FFF702 Red DarkRed Goldenrod Khaki SaddleBrown BurlyWood "
					+ "LightYellow",
				"Pastel", "#CD98FF #FF98CA #FF98A8 #FFAB98 #FFCD98 #FFF098 #ECFF98 #CAFF98 #A8FF98 #98FFAB #98FFCD #98FFF0 "
					+ "#98CAFF #98A8FF #AB98FF #98ECFF",
				"Grayscale1", "#000000 #1E1E1E #3C3C3C #5A5A5A #787878 #969696 #B4B4B4 #D2D2D2 #F0F0F0",
				"Grayscale2", "#000000 #141414 #282828 #3C3C3C #505050 #646464 #787878 #8C8C8C #A0A0A0 #B4B4B4 #C8C8C8 "
					+ "#DCDCDC #F0F0F0",
				"Grayscale3", "#000000 #0F0F0F #1E1E1E #2D2D2D #3C3C3C #4B4B4B #5A5A5A #696969 #787878 #878787 #969696 "
					+ "#A5A5A5 #B4B4B4 #C3C3C3 #D2D2D2 #E1E1E1 #F0F0F0",
				"Ocean", "Aquamarine MediumAquamarine Turquoise LightGreen Aqua MediumSpringGreen DeepSkyBlue PaleGreen "
					+ "LightBlue DodgerBlue Blue Navy",
				"BlueSkys", "RoyalBlue DeepSkyBlue Blue Aqua LightSkyBlue Navy PowderBlue DodgerBlue Lavender SlateBlue "
					+ "MediumBlue LightSteelBlue",
				"Spicey", "Red #FF5A00 Yellow Firebrick #FA7D23 Crimson #FAB027 #CE2F2B Gold #FF294D #F2E70B #FF9F95",
				"Rainbow", "#FF0000 #FF6200 #FF9000 #FFC800 #FFFF00 #8CC800 #0EAC00 #00A0C4 #005FB2 #0011A8 #6100A1 #C6007D",
				"SequentialYellowGreen", "#FFFFE5 #F7FCB9 #D9F0A3 #ADDD8E #78C679 #41AB5D #238443 #006837 #004529",
				"SequentialBlue", "#F7FBFF #DEEBF7 #C6DBEF #9ECAE1 #6BAED6 #4292C6 #2171B5 #08519C #08306B",
				"SequentialBlueViolet", "#F7FCFD #E0ECF4 #BFD3E6 #9EBCDA #8C96C6 #8C6BB1 #88419D #810F7C #4D004B",
				"SequentialGreen", "#F7FCF5 #E5F5E0 #C7E9C0 #A1D99B #74C476 #41AB5D #238B45 #006D2C #00441B",
				"SequentialPinkViolet", "#FFF7F3 #FDE0DD #FCC5C0 #FA9FB5 #F768A1 #DD3497 #AE017E #7A0177 #49006A",
				"SequentialRed", "#FFF5F0 #FEE0D2 #FCBBA1 #FC9272 #FB6A4A #EF3B2C #CB181D #A50F15 #67000D",
				"SequentialYellowRed", "#FFFFCC #FFEDA0 #FED976 #FEB24C #FD8D3C #FC4E2A #E31A1C #BD0026 #800026",
				"DivergeVioletGreen", "#40004B #762A83 #9970AB #C2A5CF #E7D4E8 #F7F7F7 #D9F0D3 #A8D8B7 #5AAE61 #1B7837 "
					+ "#004E1B #002C00",
				"DivergeBrownBlue", "#543005 #8C510A #BF812D #DFC27D #F6E8C3 #F5F5F5 #C7EAE5 #80CDC1 #35978F #01665E #003C30 "
					+ "#002814",
				"DivergePinkGreen", "#8E0152 #C51B7D #DE77AE #F1B6DA #FDE0EF #F7F7F7 #E6F5D0 #B8FF86 #7FBC41 #4A9221 #276419 "
					+ "#004416",
				"DivergeRustBlue", "#A50026 #D73027 #F46D43 #FDAE61 #FEE090 #FFFFBF #E0F3F8 #ABD9E9 #74ADD1 #4575B4 #313695 "
					+ "#271881",
				"DivergeRedViolet", "#9E0142 #D53E4F #F46D43 #FDAE61 #FEE08B #FFFFBF #E6F598 #ABDDA4 #66C2A5 #3288BD #5E4FA2 "
					+ "#542788",
				"StoneWashed", "#8DD3C7 #FFFFB3 #BEBADA #FB8072 #80B1D3 #FDB462 #B3DE69 #FCCDE5 #D9D9D9 #BC80BD #CCEBC5 "
					+ "SteelBlue",
				"WebSafe", "#FF0033 #CC3399 #FF99FF #FF6699 #FF33FF #CC33FF #CC99CC #6633FF #0000FF #0066CC #99CCFF #0099CC "
					+ "#3399FF #33FFFF #00FFCC #00FF99 #339933 #66CC99 #CCFF99 #33FF33 #99CC66 #99CC00 #CCFF66 #CCCC00 "
					+ "#666600 #CCCC99 #FFFFCC #FFFF99 #FFFF33 #FFCC00 #CC9933 #FF9900 #993300 #FF9966 #FF6633 #FF9933 "
					+ "#663333 #996666 #993333 #CC6666 #FFCCCC #FF6666 #FF0000 #CC9966 #FFCC99",
				"Primary", "#FF0000 #FF7D00 #FFFF00 #00C800 #0000C8 #640096 #FF0064 #FFBE64 #B4E600 #006496 #6400FF #C800C8",
				"Garden", "#950024 #F03060 #F7E040 #94CE23 #554BA0 #811788 #F5869D #F7B51E #9DBB95 #437541 #868BC1 #4C004A",
				"Warm", "#960000 #FA0000 #FA6E00 #7D7D00 #AFE600 #DCF028 #C84600 #FFBE00 #FFFF00 #FFC864 #D21919 #96AF00",
				"Rich", "#CF3300 #940000 #05325F #00003C #5A005A #00230F #FF6400 #009494 #009CCF #3C003C #5F320A #285A00",
				"Neon", "#FF0000 #FF9900 #FFFF00 #00FF00 #0000FF #9900FF #FF00FF #FF0099 #99FF99 #99FF00 #0099FF #9999FF",
				"SolvoTro", "#FF6600 #669D26 #FFCC00 #999999 #002647 #669999 #472100 #006666 #5D269D #0099FF #0032E6 #666666",
				"Metals", "#DC9D00 #252525 #42494B #9CA7BE #357563 #99330B #E7BE61 #95A29C #D2D4CD #9CA7E8 #81A99E #6F3F1A",
				"Cool", "#092E71 #708BC0 #007599 #8BD3E5 #442285 #999999 #26429B #DFE2EF #189BC5 #DEF3F8 #5C469D #D5CEE5",
				"Beach", "#F20000 #FF7F00 #009193 #41B5BB #6C8C9B #A3C159 #FEC42D #99D8D8 #D4EFEE #D4E1AF #E2D1B3 #A58D73",
				"Earthtones", "#670000 #B0381E #311905 #704D18 #2B3437 #43595E #9E6434 #512635 #CD9F3D #615A26 #A89959 "
					+ "#6E8489",
				"Produce", "#D40E21 #52165C #FAFD3E #3C8620 #27673B #FD712B #910033 #420030 #FA8D92 #CFECB3 #F9E233 #DBD5BD",
				"Vibrant", "#4DA7CA #F16111 #431F72 #66A165 #BED52A #F19E1F #E61C7E #3B499F #E5180D #F5DD24 #AE027E #009193",
			};
			for (int i = 0; i < table.Length; i += 2)
				paletteColors[Enum.Parse(typeof(PaletteType), table[i])] = Array.ConvertAll(table[i + 1].Split(' '), ColorTranslator.FromHtml);
			// The Default palette has twenty entries taken from the ten default colours, so each
			// colour appears twice.
			Color[] defaults = new Color[20];
			for (int i = 0; i < defaults.Length; i++)
				defaults[i] = DefaultColors.GetColor(i);
			// The table has no Default entry, so this assignment is the only source of the Default
			// palette.
			paletteColors[PaletteType.Default] = defaults;
		}

		/// <summary>Defaults whose colour list holds the default colours.</summary>
		public SeriesDefaults()
		{
			// A new instance gets DefaultColors.Count colours, that is ten, not the twenty of the
			// Default palette.
			for (int i = 0; i < DefaultColors.Count; i++)
				propMarkerColorList.Add(DefaultColors.GetColor(i));
		}

		public delegate void SeriesDefaultChangedHandler(object sender, SeriesDefaultChangedEventArgs e);

		private void Changed(string item)
		{
			// FireChangedEvent runs even when palette changes are held; only the
			// SeriesDefaultChangedEvent is held back.
			if (paletteChangeEnabled && SeriesDefaultChangedEvent != null)
				SeriesDefaultChangedEvent(this, new SeriesDefaultChangedEventArgs(item));
			FireChangedEvent();
		}

		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public ColorList MarkerColorList { get { return propMarkerColorList; } }

		[DefaultValue(PaletteType.Default)]
		public PaletteType PaletteType
		{
			get { return propPaletteType; }
			set
			{
				// The new palette type is stored even when the colour list is not replaced.
				propPaletteType = value;
				// the palette's colours, unless palette changes are held (BeginInit, reading a template)
				if (paletteChangeEnabled && paletteColors.ContainsKey(value))
				{
					// The same list instance is refilled, so any code holding a reference to it
					// sees the new colours.
					propMarkerColorList.Clear();
					propMarkerColorList.AddRange((Color[])paletteColors[value]);
				}
				// Handlers run after the list is updated, so they see the new colours.
				Changed("PaletteType");
			}
		}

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
			// An empty list falls back to the built-in colours.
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
			// The back-reference is set even when the defaults are disabled; SliceFill reads the
			// colour list through it.
			sd.seriesDefaults = this;
			if (!propSeriesDefaultsEnabled)
				return;
			// The series index selects the colour, and the index wraps past the end of the list.
			Color color = GetSeriesColor(index);
			// The colours and the fill style are reapplied only when all items change or when one
			// of these fill-related items changes.
			if (item == null || item == "PaletteType" || item == "MarkerFillType" || item == "GradientStyle" || item == "PatternStyle" || item == "SeriesDefaultsEnabled")
			{
				sd.MarkerFill.Color = color;
				sd.MarkerLine.Color = color;
				sd.Symbol.Background.Color = color;
				sd.Symbol.PatternColor = color;
				// The Gantt completion fill is the series colour at half brightness.
				sd.GanttCompletionFill.Color = DefaultColors.GetShadowColor(color);
				switch (propMarkerFillType)
				{
					case MarkerFillType.Gradient:
						sd.MarkerFill.BackgroundType = BackgroundType.Gradient;
						sd.MarkerFill.GradientStyle = propGradientStyle;
						sd.MarkerFill.GradientStartColor = color;
						// The gradient runs from the colour to its lighter version halfway to
						// white; the pattern below uses the same two colours.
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
				// Counts the Y points, or 0 for a drawing with no series. Point i gets colour i,
				// which wraps when there are more points than colours.
				int points = sd.GetSeries() == null ? 0 : sd.GetSeries().DataPointCount(SeriesComponent.Y);
				for (int i = 0; i < points; i++)
					sd.SetDataPointMarkerFill(i, new Background(0, GetSeriesColor(i)));
			}
			// Each of the remaining settings is copied only when all items change or when that
			// particular item changes.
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
			// For each property, IgnoreDefaultValue decides with the flags whether it is left out.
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
			// A non-empty colour list is written whatever the flags are.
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
			// Palette changes are held while reading, so the palette type read below does not
			// overwrite the colour list read after it. The previous state is restored in finally,
			// even if parsing throws.
			bool oldEnabled = paletteChangeEnabled;
			paletteChangeEnabled = false;
			try
			{
				// Enum names are matched ignoring case; an unknown name makes Enum.Parse throw.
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
				// Without a markerColorList element, the current colours are kept.
				XmlNode colors = XmlHelper.GetChildNode(node, "markerColorList");
				if (colors != null)
				{
					propMarkerColorList.Clear();
					foreach (XmlNode c in colors.SelectNodes("color"))
					{
						// Each colour node is copied under a temporary parent, because
						// ReadElementColor reads a named child of the node it is given.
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
		/// <summary>
		/// Created together with this object; the connect and select strings live in the provider.
		/// </summary>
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
			// Each change of the string redraws the chart.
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
			// Reading goes through the property setters, so each value read also requests a
			// redraw.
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
		/// <summary>
		/// The chart is not serialized, so it is null after deserialization.
		/// </summary>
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
			// An index out of range, or an item that is not a CustomDataValue, throws.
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
			// As with CustomData, an index out of range or an item of the wrong type throws.
			return ((CustomXLabelData)this[index]).Text;
		}
	}

	/// <summary>A date and a time of day, as an axis' user minimum or maximum.</summary>
	[TypeConverter(typeof(ExpandableObjectConverter))]
	public class DateTimeExt : PropertyObject
	{
		/// <summary>
		/// Both values start at midnight of the current day.
		/// </summary>
		private DateTime propDate = DateTime.Today;
		private DateTime propTime = DateTime.Today;

		public DateTime Date { get { return propDate; } set { propDate = value; FireRecalcLayoutEvent(); } }

		public DateTime Time { get { return propTime; } set { propTime = value; FireRecalcLayoutEvent(); } }

		/// <summary>The date with the time of day of Time.</summary>
		public DateTime GetDateTime()
		{
			// Takes the calendar day from Date and the time of day from Time; any time part of
			// Date and any date part of Time are ignored.
			return propDate.Date + propTime.TimeOfDay;
		}

		protected override void WriteToXmlNode(XmlDocument doc, TemplateFlags flags, XmlElement element)
		{
			// Ticks keep full precision and do not depend on culture.
			XmlHelper.WriteElementString(doc, element, "date", propDate.Ticks.ToString());
			XmlHelper.WriteElementString(doc, element, "time", propTime.Ticks.ToString());
		}

		protected override void ReadFromXmlNode(XmlNode node, TemplateFlags flags)
		{
			// The fields are set directly, so reading raises no RecalcLayout event.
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
			// The elements must come in the order date, then time.
			propDate = new DateTime(Convert.ToInt64(reader.ReadElementString("date")));
			propTime = new DateTime(Convert.ToInt64(reader.ReadElementString("time")));
		}
	}

	/// <summary>The rotation of the 3D cage about its axes, in degrees, and its projection.</summary>
	[TypeConverter(typeof(ExpandableObjectConverter))]
	public class Rotation : PropertyObject
	{
		/// <summary>
		/// The defaults are 20, 30 and 0 degrees, matching the DefaultValue attributes.
		/// </summary>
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
			// The fields are set directly, so reading raises no RecalcLayout event.
			if (XmlHelper.DoesElementExist(node, "xAxisRotation")) propXAxisRotation = XmlHelper.ReadElementSingle(node, "xAxisRotation");
			if (XmlHelper.DoesElementExist(node, "yAxisRotation")) propYAxisRotation = XmlHelper.ReadElementSingle(node, "yAxisRotation");
			if (XmlHelper.DoesElementExist(node, "zAxisRotation")) propZAxisRotation = XmlHelper.ReadElementSingle(node, "zAxisRotation");
			if (XmlHelper.DoesElementExist(node, "projectionType")) propProjectionType = (Projection)Enum.Parse(typeof(Projection), XmlHelper.ReadElementString(node, "projectionType"), true);
		}

		protected override void SerializeToElement(XmlTextWriter writer, TemplateFlags flags)
		{
			// These numbers are written with the current culture's format, and Convert.ToSingle
			// below reads them with that same format.
			writer.WriteElementString("xAxisRotation", XAxisRotation.ToString());
			writer.WriteElementString("yAxisRotation", YAxisRotation.ToString());
			writer.WriteElementString("zAxisRotation", ZAxisRotation.ToString());
			writer.WriteElementString("projectionType", ProjectionType.ToString());
		}

		protected override void SerializeFromElement(XmlTextReader reader, TemplateFlags flags)
		{
			// The order here must match SerializeToElement: X, Y and Z rotation, then the
			// projection.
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
			// The side walls default to light gray.
			propSideWallsFill.Color = Color.LightGray;
			// The fill's change events are passed on, so whatever listens to this object also
			// hears about changes to the fill.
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
			// A fill that writes nothing adds no element.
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

		/// <summary>
		/// The private constructor prevents instances; only the constants are used.
		/// </summary>
		private GlobalConstants() { }
	}

	/// <summary>Holds the chart for the template load/save dialog of the property grid.</summary>
	public class Template
	{
		private Chart chart;

		/// <summary>
		/// Hidden from the property grid.
		/// </summary>
		[Browsable(false)]
		public Chart Chart { get { return chart; } set { chart = value; } }
	}

	/// <summary>Holds the chart for the grid-title dialog of the property grid.</summary>
	public class GridTitles
	{
		private Chart chart;

		/// <summary>
		/// Hidden from the property grid.
		/// </summary>
		[Browsable(false)]
		public Chart Chart { get { return chart; } set { chart = value; } }
	}
}

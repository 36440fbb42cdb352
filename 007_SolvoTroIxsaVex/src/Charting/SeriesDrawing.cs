/*
 * Holds the drawing settings for one chart series: marker, line, fill, outline, label, pie,
 * high-low and axis-mapping properties, plus per-data-point overrides, conditional fills and
 * lines, trend objects and error statistics. Most setters store the value and then call
 * FireChangedEvent or FireRecalcLayoutEvent, both inherited from PropertyObject. CommonConstructor
 * subscribes to the nested property objects so that their own change events are re-raised by this
 * object. A ChartTypeBase helper, attached through SetChartTypeHelper, is consulted when
 * MarkerType changes, when an axis mapping changes, and when a colour must be resolved while
 * MarkerType is CurChartType. Per-point appearance comes from Hashtables keyed by data point
 * index; CheckMarkerConditions and CheckLineConditions must run to refresh the condition maps, and
 * settings persist through a sequential XmlTextWriter/XmlTextReader form and an XmlDocument node
 * form that skips defaults.
 */
using SolvoTro.IxsaVex.SeriesData;
using System.ComponentModel;
using System.Drawing;
using System.Xml;
using System.Collections;
using System;
using System.Web.UI;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// This class represents the drawing properties for a series of data within a ChartView object.
	/// The drawing properties control the linestyle, fillstyle, markerstyle, etc.  Most of these
	/// properties work with a given ChartType.  Marker type property along with ChartType property
	/// work together to produce the desired chart.
	/// </summary>
	[CLSCompliant(true)]
	[Browsable(true)]
	[TypeConverterAttribute(typeof(SeriesDrawingConverter))]
	[Description("Expand to see Series properties.")]
	public class SeriesDrawing: PropertyObject
	{
		/// <summary>
		/// Backing field for DisplayInLegend; it starts true, so a new series appears in the legend
		/// until it is turned off.
		/// </summary>
		internal Boolean				propDisplayInLegend				= true;
		[Description("Set and gets whether the series is displayed in the legend.")]
		[Browsable(true)]
		[DefaultValue(true)]
		[NotifyParentProperty(true)]
		public Boolean DisplayInLegend
		{
			get
			{
				return propDisplayInLegend;
			}
			set
			{
				propDisplayInLegend = value;
				// Raises FireRecalcLayoutEvent rather than FireChangedEvent, so listeners treat a
				// change in legend membership as a layout change.
				FireRecalcLayoutEvent();
			}
		}

		//Series Outline properties
		internal Line						propMarkerOutline				= new Line();
		/// <summary>
		/// MarkerOutline hands out the same Line instance for the object's whole life. It has no
		/// setter, and CommonConstructor subscribes to that instance, so replacing the field would
		/// cut this drawing off from the outline's change events.
		/// </summary>
		[Description("Expand to see line properties used to draw marker outlines.")]
		[Browsable(true)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		[NotifyParentProperty(true)]
		[PersistenceMode(PersistenceMode.InnerProperty)]
		[ReadOnly(true)]
		public Line MarkerOutline
		{
			get
			{
				return propMarkerOutline;
			}
		}

		/// <summary>
		/// The backing field propRadarFillEnabled is declared after this property. Field
		/// initialisers run before any constructor body, so the order makes no difference to the
		/// starting value.
		/// </summary>
		[Browsable(true)]
		[DefaultValue(false)]
		[Description("Set to true to fill in the Radar graph area using the MarkerFill property.")]
		[NotifyParentProperty(true)]
		public Boolean RadarFillEnabled
		{
			get
			{
				return propRadarFillEnabled;
			}
			set
			{
				propRadarFillEnabled = value;
				FireChangedEvent();
			}
		}
		internal Boolean					propRadarFillEnabled			= false;

		/// <summary>
		/// This is only a switch; the outline's look is held in MarkerOutline, and this flag
		/// records whether that outline is used.
		/// </summary>
		[Browsable(true)]
		[Description("Set to true to turn marker outlines on.")]
		[NotifyParentProperty(true)]
		[DefaultValue(false)]
		public Boolean MarkerOutlineEnabled
		{
			get
			{
				return propMarkerOutlineEnabled;
			}
			set
			{
				propMarkerOutlineEnabled = value;
				FireChangedEvent();
			}
		}
		internal Boolean					propMarkerOutlineEnabled		= false;

		//Marker line properties
		internal Line						propMarkerLine					= new Line();
		/// <summary>
		/// MarkerLine supplies the series colour for line-family marker types in GetDataPointColor.
		/// GetDataPointLine also falls back to it when no line condition matched a point.
		/// </summary>
		[Description("Expand to see line properties used to draw line markers.")]
		[Browsable(true)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		[NotifyParentProperty(true)]
		[PersistenceMode(PersistenceMode.InnerProperty)]
		[ReadOnly(true)]
		public Line MarkerLine
		{
			get
			{
				return propMarkerLine;
			}
		}

		//Marker Fill
		internal Background				propMarkerFill					= new Background();
		/// <summary>
		/// MarkerFill is the series-wide fill. GetDataPointMarkerFill falls back to it, and
		/// GetDataPointColor reads its colour fields and Transparency for the area-family marker
		/// types.
		/// </summary>
		[Description("Expand to see marker fill properties.")]
		[Browsable(true)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		[NotifyParentProperty(true)]
		[PersistenceMode(PersistenceMode.InnerProperty)]
		[ReadOnly(true)]
		public Background MarkerFill
		{
			get
			{
				return propMarkerFill;
			}
		}

		//Open/High/Low/Close Lines
		internal MarkerLinesHighLow			propMarkerHighLow				= new MarkerLinesHighLow();
		[Description("Expand to see Open-High-Low-Close line properties")]
		[Browsable(true)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		[NotifyParentProperty(true)]
		[PersistenceMode(PersistenceMode.InnerProperty)]
		[ReadOnly(true)]
		public MarkerLinesHighLow MarkerHighLow
		{
			get
			{
				return propMarkerHighLow;
			}
		}

		//Gantt Completions
		internal Background				propGanttCompletionFill			= new Background();
		/// <summary>
		/// Persisted only by the XmlDocument form, under ganttCompletionFill. CommonConstructor
		/// wires it to PropertyChangedHandler like the other nested objects.
		/// </summary>
		[Browsable(true)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		[NotifyParentProperty(true)]
		[PersistenceMode(PersistenceMode.InnerProperty)]
		[ReadOnly(true)]
		[Description("Expand to see gantt completion fill properties.")]
		public Background GanttCompletionFill
		{
			get
			{
				return propGanttCompletionFill;
			}
		}

		//Marker Labels
		internal TextPainterMarkerLabel propMarkerLabelProperties;
		/// <summary>
		/// The starting gap of 5 matches the DefaultValue attribute on MarkerLabelGap, so a
		/// designer treats 5 as unchanged.
		/// </summary>
		internal Int32					propMarkerLabelGap				= 5;
		/// <summary>
		/// The backing field is created in CommonConstructor, not at its declaration, so it stays
		/// null until a constructor body has run. Its change event goes to
		/// PropChgHandlerForMarkerLabelProperties, not to the shared handler.
		/// </summary>
		[Browsable(true)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		[NotifyParentProperty(true)]
		[PersistenceMode(PersistenceMode.InnerProperty)]
		[ReadOnly(true)]
		[Description("Expand to see marker label text properties.")]
		public TextPainterMarkerLabel MarkerLabelProperties
		{
			get
			{
				return propMarkerLabelProperties;
			}
		}

		[Description("Specifies the gap between the marker and the marker label.")]
		[Browsable(true)]
		[DefaultValue(5)]
		[NotifyParentProperty(true)]
		public Int32 MarkerLabelGap
		{
			get
			{
				return propMarkerLabelGap;
			}
			set
			{
				propMarkerLabelGap = value;
				FireRecalcLayoutEvent();
			}
		}

		/// <summary>
		/// Besides triggering layout recalculation itself, this flag decides how edits inside
		/// MarkerLabelProperties are passed on; see PropChgHandlerForMarkerLabelProperties.
		/// </summary>
		[Browsable(true)]
		[Description("Set to true to turn marker labels on.")]
		[NotifyParentProperty(true)]
		[DefaultValue(false)]
		public bool MarkerLabelsOn
		{
			get
			{
				return propMarkerLabelsOn;
			}
			set
			{
				propMarkerLabelsOn = value;
				FireRecalcLayoutEvent();
			}
		}
		internal Boolean					propMarkerLabelsOn				= false;

		//Open/Close/High/Low chart types
		internal Color						colorCloseHigher				= Color.White;
		/// <summary>
		/// There is no DefaultValue attribute here. The default is expressed by the
		/// ShouldSerializeColorCloseHigher and ResetColorCloseHigher pair below, which designers
		/// discover by name.
		/// </summary>
		[Browsable(true)]
		[Description("Color to paint rectangle on a High/Low/Open/Close chart when close is higher than open.")]
		[NotifyParentProperty(true)]
		public Color ColorCloseHigher
		{
			get
			{
				return colorCloseHigher;
			}
			set
			{
				colorCloseHigher = value;
				FireChangedEvent();
			}
		}
		/// <summary>
		/// Returns false while the colour is still the White default, so a designer persists
		/// nothing. Color equality also compares known-colour identity, so a white rebuilt with
		/// Color.FromArgb, as SerializeFromElement does, counts as changed and is persisted.
		/// </summary>
		public Boolean ShouldSerializeColorCloseHigher()
		{
			if (Color.White == colorCloseHigher)
			{
				return false;
			}
			return true;
		}
		/// <summary>
		/// Restores White without calling FireChangedEvent, unlike the setter.
		/// </summary>
		public void ResetColorCloseHigher()
		{
			colorCloseHigher = Color.White;
		}

		internal Color						colorCloseLower					= Color.Red;
		[Browsable(true)]
		[NotifyParentProperty(true)]
		[Description("Color to paint rectangle on a High/Low/Open/Close chart when close is lower than the open.")]
		public Color ColorCloseLower
		{
			get
			{
				return colorCloseLower;
			}
			set
			{
				colorCloseLower = value;
				FireChangedEvent();
			}
		}
		/// <summary>
		/// Same designer pattern as the close-higher colour, with Red as the default and the same
		/// known-colour comparison.
		/// </summary>
		public Boolean ShouldSerializeColorCloseLower()
		{
			if (Color.Red == colorCloseLower)
			{
				return false;
			}
			return true;
		}
		/// <summary>
		/// Restores Red without raising a change event.
		/// </summary>
		public void ResetColorCloseLower()
		{
			colorCloseLower = Color.Red;
		}

		/// <summary>
		/// The four tick widths all start at 4, matching their DefaultValue attributes. Their
		/// setters store any integer unchecked, including zero or negative values, and raise
		/// FireChangedEvent.
		/// </summary>
		internal Int32						propTickWidthHigh				= 4;
		[Browsable(true)]
		[DefaultValue(4)]
		[Description("This number specifies the width of the High tick.")]
		[NotifyParentProperty(true)]
		public Int32 TickWidthHigh
		{
			get
			{
				return propTickWidthHigh;
			}
			set
			{
				propTickWidthHigh = value;
				FireChangedEvent();
			}
		}

		internal Int32						propTickWidthLow				= 4;
		[Browsable(true)]
		[DefaultValue(4)]
		[Description("This number specifies the width of the Low tick.")]
		[NotifyParentProperty(true)]
		public Int32 TickWidthLow
		{
			get
			{
				return propTickWidthLow;
			}
			set
			{
				propTickWidthLow = value;
				FireChangedEvent();
			}
		}

		internal Int32						propTickWidthOpen				= 4;
		[Browsable(true)]
		[DefaultValue(4)]
		[Description("This number specifies the width of the Open tick.")]
		[NotifyParentProperty(true)]
		public Int32 TickWidthOpen
		{
			get
			{
				return propTickWidthOpen;
			}
			set
			{
				propTickWidthOpen = value;
				FireChangedEvent();
			}
		}

		internal Int32						propTickWidthClose				= 4;
		[Browsable(true)]
		[DefaultValue(4)]
		[Description("This number specifies the width of the Close tick.")]
		[NotifyParentProperty(true)]
		public Int32 TickWidthClose
		{
			get
			{
				return propTickWidthClose;
			}
			set
			{
				propTickWidthClose = value;
				FireChangedEvent();
			}
		}

		//CandleStick chart type
		internal Int32						propCandleStickBoxWidth			= 10;
		/// <summary>
		/// Unlike the tick widths, this setter raises layout recalculation. The width is stored
		/// without a range check.
		/// </summary>
		[Browsable(true)]
		[DefaultValue(10)]
		[Description("Controls the width of the box on a candlestick marker.")]
		[NotifyParentProperty(true)]
		public Int32 CandleStickBoxWidth
		{
			get
			{
				return propCandleStickBoxWidth;
			}
			set
			{
				propCandleStickBoxWidth = value;
				FireRecalcLayoutEvent();
			}
		}

		//Alignment properties
		internal Boolean					symbolsOn						= false;
		/// <summary>
		/// SymbolsOn, LinesOn and SticksOn are independent flags. Each defaults to false and each
		/// setter raises FireChangedEvent.
		/// </summary>
		[Browsable(true)]
		[DefaultValue(false)]
		[Description("Turn symbols on and off.")]
		[NotifyParentProperty(true)]
		public Boolean SymbolsOn
		{
			get
			{
				return symbolsOn;
			}
			set
			{
				symbolsOn = value;
				FireChangedEvent();
			}
		}

		internal Boolean					linesOn							= false;
		[Browsable(true)]
		[Description("Turn lines on and off.")]
		[NotifyParentProperty(true)]
		[DefaultValue(false)]
		public Boolean LinesOn
		{
			get
			{
				return linesOn;
			}
			set
			{
				linesOn = value;
				FireChangedEvent();
			}
		}

		internal Boolean					sticksOn						= false;
		[Browsable(true)]
		[Description("Turn sticks on and off.")]
		[NotifyParentProperty(true)]
		[DefaultValue(false)]
		public Boolean SticksOn
		{
			get
			{
				return sticksOn;
			}
			set
			{
				sticksOn = value;
				FireChangedEvent();
			}
		}

		//Marker type
		internal MarkerType					markerType						= MarkerType.CurChartType;
		/// <summary>
		/// CurChartType is the default and means the series defers to the chart type.
		/// GetDataPointColor replaces it with the helper's default marker type, and
		/// CheckMarkerConditions with its caller's default, each time the value is used.
		/// </summary>
		[Description("Specifies the marker type to use when displaying the data points for a series.")]
		[NotifyParentProperty(true)]
		[DefaultValue(MarkerType.CurChartType)]
		[Browsable(true)]
		public MarkerType MarkerType
		{
			get
			{
				return markerType;
			}
			set
			{
				// With no helper attached yet (before SetChartTypeHelper), the value is simply
				// stored and the series is marked unreconciled.
				if (chartTypeHelper != null)
				{
					// The helper decides whether the new marker type can coexist with the chart
					// type. Only then are the series data and drawing properties reconciled, and
					// isReconciled takes the result of the data check.
					if (chartTypeHelper.CanMarkerCoexist(value))
					{
						markerType = value;
						isReconciled = chartTypeHelper.ReconcileSeriesDataWithCheck(this, -1);
						chartTypeHelper.ReconcileSeriesDrawingProperties(this);
					}
					else
					{
						// A marker type the helper rejects is still stored. isReconciled set to
						// false records the mismatch instead of refusing the value.
						markerType = value;
						isReconciled = false;
					}
					// Called whenever a helper is attached, whichever branch ran above.
					chartTypeHelper.ActivateOptionalAxis();
				}
				else
				{
					markerType = value;
					isReconciled = false;
				}
				FireRecalcLayoutEvent();
			}
		}

		//Symbols
		internal Symbol						symbol							= null;
		/// <summary>
		/// The symbol field is null until CommonConstructor creates it. The property has no setter,
		/// so the instance that was subscribed to stays in place.
		/// </summary>
		[Browsable(true)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		[NotifyParentProperty(true)]
		[PersistenceMode(PersistenceMode.InnerProperty)]
		[ReadOnly(true)]
		[Description("Expand to see symbol properties.")]
		public Symbol Symbol
		{
			get
			{
				return symbol;
			}
		}

		/// <summary>
		/// The six axis-mapping setters below share one shape: store the value, let an attached
		/// helper run ActivateOptionalAxis, then raise layout recalculation.
		/// </summary>
		internal Boolean mapToXPrime = false;
		/// <summary>
		/// Map Series to X Prime axis.
		/// </summary>
		[Browsable(true)]
		[Description("Map Series to X Prime axis.")]
		[NotifyParentProperty(true)]
		[DefaultValue(false)]
		public Boolean MapToXPrime
		{
			get
			{
				return mapToXPrime;
			}
			set
			{
				mapToXPrime = value;
				if (chartTypeHelper != null)
				{
					chartTypeHelper.ActivateOptionalAxis();
				}
				FireRecalcLayoutEvent();
			}
		}

		internal Boolean mapToYPrime = false;
		/// <summary>
		/// Map Series to Y Prime axis.
		/// </summary>
		[Browsable(true)]
		[Description("Map Series to Y Prime axis.")]
		[NotifyParentProperty(true)]
		[DefaultValue(false)]
		public Boolean MapToYPrime
		{
			get
			{
				return mapToYPrime;
			}
			set
			{
				mapToYPrime = value;
				if (chartTypeHelper != null)
				{
					chartTypeHelper.ActivateOptionalAxis();
				}
				FireRecalcLayoutEvent();
			}
		}

		/// <summary>
		/// The value -1 starts all four list indexes and matches their DefaultValue attributes. No
		/// range check against the axis lists is made here.
		/// </summary>
		internal Int32 propMapToYList = -1;
		/// <summary>
		/// Map Series to the given index within the AxisYList.
		/// </summary>
		[Browsable(true)]
		[Description("Map Series to the given index within the AxisYList.")]
		[NotifyParentProperty(true)]
		[DefaultValue(-1)]
		public Int32 MapToYList
		{
			get
			{
				return propMapToYList;
			}
			set
			{
				propMapToYList = value;
				if (chartTypeHelper != null)
				{
					chartTypeHelper.ActivateOptionalAxis();
				}
				FireRecalcLayoutEvent();
			}
		}

		internal Int32 propMapToYPrimeList = -1;
		/// <summary>
		/// Map Series to the given index within the AxisYPrimeList.
		/// </summary>
		[Browsable(true)]
		[Description("Map Series to the given index within the AxisYPrimeList.")]
		[NotifyParentProperty(true)]
		[DefaultValue(-1)]
		public Int32 MapToYPrimeList
		{
			get
			{
				return propMapToYPrimeList;
			}
			set
			{
				propMapToYPrimeList = value;
				if (chartTypeHelper != null)
				{
					chartTypeHelper.ActivateOptionalAxis();
				}
				FireRecalcLayoutEvent();
			}
		}

		internal Int32 propMapToXList = -1;
		/// <summary>
		/// Map Series to the given index within the AxisXList.
		/// </summary>
		[Browsable(true)]
		[Description("Map Series to the given index within the AxisXList.")]
		[NotifyParentProperty(true)]
		[DefaultValue(-1)]
		public Int32 MapToXList
		{
			get
			{
				return propMapToXList;
			}
			set
			{
				propMapToXList = value;
				if (chartTypeHelper != null)
				{
					chartTypeHelper.ActivateOptionalAxis();
				}
				FireRecalcLayoutEvent();
			}
		}

		internal Int32 propMapToXPrimeList = -1;
		/// <summary>
		/// Map Series to the given index within the AxisXPrimeList.
		/// </summary>
		[Browsable(true)]
		[Description("Map Series to the given index within the AxisXPrimeList.")]
		[NotifyParentProperty(true)]
		[DefaultValue(-1)]
		public Int32 MapToXPrimeList
		{
			get
			{
				return propMapToXPrimeList;
			}
			set
			{
				propMapToXPrimeList = value;
				if (chartTypeHelper != null)
				{
					chartTypeHelper.ActivateOptionalAxis();
				}
				FireRecalcLayoutEvent();
			}
		}

		internal String						propSeriesName					= null;
		[Description("Display name for the series.  Typically shows in the legend.")]
		[NotifyParentProperty(true)]
		[Browsable(true)]
		public String SeriesName
		{
			get
			{
				// A null name falls back to the name held by the Series. The default constructor
				// sets a literal name, while the Series-taking constructor leaves it null so the
				// data's own name shows.
				if (propSeriesName == null)
				{
					return GetSeries().SeriesName;
				}
				else
				{
					return propSeriesName;
				}
			}
			set
			{
				// Assigning null restores the fallback to the series' own name.
				propSeriesName = value;
				FireChangedEvent();
			}
		}

		internal        SolvoTro.IxsaVex.SeriesData.Series series = null;

		/// <summary>
		/// Hidden from the designer and not serialized. It bounds CalcDataPointRange and the
		/// per-point loops of CheckMarkerConditions and CheckLineConditions, and it starts at 0, in
		/// which case those loops run zero times. The setter raises no event.
		/// </summary>
		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public Int32 MaxDataPoints
		{
			get
			{
				return maxDataPoints;
			}
			set
			{
				maxDataPoints = value;
			}
		}

		//===Series Properties
		internal SeriesDefaults		seriesDefaults				= null;
		/// <summary>
		/// False after construction, after ReplaceSeries, and after a MarkerType change the helper
		/// cannot reconcile. It becomes true only when ReconcileSeriesDataWithCheck returns true,
		/// or when IsReconciled is set directly.
		/// </summary>
		bool						isReconciled				= false;

		/// <summary>
		/// Is the Series Reconciled with the Chart type.
		/// </summary>
		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public Boolean IsReconciled
		{
			get
			{
				return isReconciled;
			}
			set
			{
				isReconciled = value;
			}
		}

		/// <summary>
		/// Constructor
		/// </summary>
		public SeriesDrawing()
		{
			// Builds a five-point sample Series so that a new drawing has data to show. X runs 0
			// to 4 and Angle steps 0, 90, 180, 270, 360, while Y, Z, Radius and the
			// open-high-low-close values are random.
			SolvoTro.IxsaVex.SeriesData.Series s = new SolvoTro.IxsaVex.SeriesData.Series();
			this.propSeriesName = "Series Name";
			series = s;
			System.Threading.Thread.Sleep(10);
			System.Random random = new System.Random();
			s.RandomizeComponent(SeriesComponent.Y, 5, 1, 100);
			for (int i = 0; i < 5; i++)
			{
				s.SetValue(SeriesComponent.X, i, (double)i);
				s.SetValue(SeriesComponent.Angle, i, (double)(i * 90.0));
			}
			s.RandomizeComponent(SeriesComponent.Z, 5, 1, 100);
			s.RandomizeComponent(SeriesComponent.Radius, 5, 1, 100);
			RandomizeHighLowOpenClose(s, 5, random);
			// Must run before the instance is used: it creates symbol and the marker label
			// properties and subscribes to every nested property object.
			CommonConstructor();
			// Replaces the parameterless TrendCollection from the field initialiser with one built
			// with this drawing. The Series-taking constructor keeps the initialiser's collection.
			trendList = new TrendCollection(this);
		}

		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="s"></param>
		public SeriesDrawing(SolvoTro.IxsaVex.SeriesData.Series s)
		{
			// Uses the caller's Series as given, without sample data. propSeriesName stays null,
			// so SeriesName reports the series' own name.
			series = s;
			CommonConstructor();
		}

		/// <summary>
		/// For each point, two draws of Random.Next(1, 100), which yields 1 to 99, become High (the
		/// larger) and Low (the smaller). Open and Close come from Next(low, high), whose upper
		/// bound is exclusive, so they land in low through high-1, or exactly low when both draws
		/// matched.
		/// </summary>
		protected void RandomizeHighLowOpenClose(SolvoTro.IxsaVex.SeriesData.Series s, int totalPoints, System.Random random)
		{
			// Provide some default values for high low opens and closes
			for(Int32 i = 0;i < totalPoints;i++)
			{
				Int32 val1 = random.Next(1, 100);
				Int32 val2 = random.Next(1, 100);
				Int32 high = Math.Max(val1, val2);
				Int32 low = Math.Min(val1, val2);
				// Example: draws of 70 and 40 give High 70 and Low 40, and Open and Close each
				// fall somewhere in 40 to 69.
				Int32 val3 = random.Next(low, high);
				Int32 val4 = random.Next(low, high);
				s.SetValue(SeriesComponent.High, i, high);
				s.SetValue(SeriesComponent.Low, i, low);
				s.SetValue(SeriesComponent.Open, i, val3);
				s.SetValue(SeriesComponent.Close, i, val4);
			}
		}

		/// <summary>
		/// Creates symbol and propMarkerLabelProperties, then subscribes to the change event of
		/// every nested property object so that an edit inside any of them is re-raised by this
		/// drawing. The other nested objects come from field initialisers, which have already run
		/// when a constructor body calls this.
		/// </summary>
		protected void CommonConstructor()
		{
			symbol = new Symbol();
			symbol.PropertyChangedEvent += new PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);
			propMarkerLabelProperties = new TextPainterMarkerLabel();
			// Marker label properties get their own handler, which turns their edits into a layout
			// change while labels are on.
			propMarkerLabelProperties.PropertyChangedEvent += new PropertyObject.PropertyChangedEventHandler(PropChgHandlerForMarkerLabelProperties);
			propMarkerOutline.PropertyChangedEvent += new PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);
			propMarkerLine.PropertyChangedEvent += new PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);
			propMarkerFill.PropertyChangedEvent += new PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);
			propGanttCompletionFill.PropertyChangedEvent += new PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);
			// propPieLabelLine is declared further down the class, but as a field initialiser it
			// already exists at this point.
			propPieLabelLine.PropertyChangedEvent += new PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);
			propMarkerHighLow.PropertyChangedEvent += new PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);
		}

		/// <summary>
		/// Destructor
		/// </summary>
		~SeriesDrawing()
		{
			// Removes each subscription made in CommonConstructor. Unsubscribing with a new
			// delegate wrapping the same method and target matches the one added, because
			// delegates compare by method and target.
			symbol.PropertyChangedEvent -= new PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);
			propMarkerLabelProperties.PropertyChangedEvent -= new PropertyObject.PropertyChangedEventHandler(PropChgHandlerForMarkerLabelProperties);
			propMarkerOutline.PropertyChangedEvent -= new PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);
			propMarkerLine.PropertyChangedEvent -= new PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);
			propMarkerFill.PropertyChangedEvent -= new PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);
			GanttCompletionFill.PropertyChangedEvent -= new PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);
			propPieLabelLine.PropertyChangedEvent -= new PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);
			propMarkerHighLow.PropertyChangedEvent -= new PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);
		}

		#region Properties for pie charttypes.
		//Pie Properties
		int		propPieSize				= 80;
		/// <summary>
		/// Holds the pie's size within the grid area, clamped to 1 to 100 by the setter.
		/// </summary>
		[Browsable(true)]
		[DefaultValue(80)]
		[NotifyParentProperty(true)]
		[Description("This property determines how large the pie chart will draw within the grid area")]
		public Int32 PieSize
		{
			get
			{
				return propPieSize;
			}
			set
			{
				propPieSize = value;
				// Example: 150 stores 100 and -5 stores 1, so the value stays within 1 to 100
				// before the layout event is raised.
				if (propPieSize <= 0)
				{
					propPieSize = 1;
				}
				else if (propPieSize > 100)
				{
					propPieSize = 100;
				}
				FireRecalcLayoutEvent();
			}
		}

		int		propDoughnutThickness	= 100;
		[Browsable(true)]
		[DefaultValue(100)]
		[NotifyParentProperty(true)]
		[Description("Defines the thickness of the donut.  100% means the pie chart does not have a hole.")]
		public Int32 DoughnutThickness
		{
			get
			{
				return propDoughnutThickness;
			}
			set
			{
				// Same 1 to 100 clamp as PieSize; 100 is the starting value.
				propDoughnutThickness = value;
				if (propDoughnutThickness <= 0)
				{
					propDoughnutThickness = 1;
				}
				else if (propDoughnutThickness > 100)
				{
					propDoughnutThickness = 100;
				}
				FireRecalcLayoutEvent();
			}
		}

		int		propPieSmartLabelOffset	= 20;
		[Browsable(true)]
		[DefaultValue(20)]
		[NotifyParentProperty(true)]
		[Description("Gets and sets the offset of the smart pie marker labels from the edge of the pie.")]
		public Int32 PieSmartLabelOffset
		{
			get
			{
				return propPieSmartLabelOffset;
			}
			set
			{
				// Stored without a range check.
				propPieSmartLabelOffset = value;
				FireRecalcLayoutEvent();
			}
		}

		float	propPieSmartLabelMinFontSize	= 5f;
		[Browsable(true)]
		[DefaultValue(5f)]
		[NotifyParentProperty(true)]
		[Description("Gets and sets the min font size for the smart label mode.")]
		public float PieSmartLabelMinFontSize
		{
			get
			{
				return propPieSmartLabelMinFontSize;
			}
			set
			{
				// Stored without a range check; the float starts at 5 to match its DefaultValue.
				propPieSmartLabelMinFontSize = value;
				FireRecalcLayoutEvent();
			}
		}

		int		propExplodePercent		= 0;
		[Browsable(true)]
		[DefaultValue(0)]
		[NotifyParentProperty(true)]
		[Description("Determines how far an exploded pie will be removed from center as a percentage of the Pie's radius.")]
		public Int32 PieExplodePercent
		{
			get
			{
				return propExplodePercent;
			}
			set
			{
				// Clamped to 0 to 100, with negative values becoming 0. It is also the fallback
				// that GetDataPointExplode returns for points without their own setting, so
				// changing it moves every wedge that has no override.
				propExplodePercent = value;
				if (propExplodePercent <= 0)
				{
					propExplodePercent = 0;
				}
				else if (propExplodePercent > 100)
				{
					propExplodePercent = 100;
				}
				FireRecalcLayoutEvent();
			}
		}

		//Label Units
		private PieUnits propPieUnits = PieUnits.Percent;
		[Browsable(true)]
		[DefaultValue(PieUnits.Percent)]
		[NotifyParentProperty(true)]
		[Description("Pie units can be expressed as percent or as the data point value.")]
		public PieUnits PieUnits
		{
			get
			{
				return propPieUnits;
			}
			set
			{
				// Enum value stored as given; a change raises layout recalculation.
				propPieUnits = value;
				FireRecalcLayoutEvent();
			}
		}

		//Label location
		private PieLabelLocation propPieLabelLocation = PieLabelLocation.Inside;
		[Browsable(true)]
		[DefaultValue(PieLabelLocation.Inside)]
		[NotifyParentProperty(true)]
		[Description("Pie labels can be inside the or outside the pie wedges.")]
		public PieLabelLocation PieLabelLocation
		{
			get
			{
				return propPieLabelLocation;
			}
			set
			{
				propPieLabelLocation = value;
				FireRecalcLayoutEvent();
			}
		}

		int propPieLabelLineLength = 10;
		[Browsable(true)]
		[DefaultValue(10)]
		[NotifyParentProperty(true)]
		[Description("This property specifies the length of the line that draws from the pie wedge to the label if the label is outside the pie")]
		public Int32 PieLabelLineLength
		{
			get
			{
				return propPieLabelLineLength;
			}
			set
			{
				// Stored without a range check.
				propPieLabelLineLength = value;
				FireRecalcLayoutEvent();
			}
		}

		int propPieSmartLabelMidPoint = 50;
		[Browsable(true)]
		[DefaultValue(50)]
		[NotifyParentProperty(true)]
		[Description("Gets and sets where the bend in the pie smart labels line will be.")]
		public Int32 PieSmartLabelMidPoint
		{
			get
			{
				return propPieSmartLabelMidPoint;
			}
			set
			{
				// Clamped to 0 to 100, so 120 stores 100 and -3 stores 0.
				propPieSmartLabelMidPoint = value;
				if (propPieSmartLabelMidPoint <= 0)
				{
					propPieSmartLabelMidPoint = 0;
				}
				else if (propPieSmartLabelMidPoint >= 100)
				{
					propPieSmartLabelMidPoint = 100;
				}
				FireRecalcLayoutEvent();
			}
		}

		//PieLabelLine
		internal Line	propPieLabelLine= new Line();
		[Browsable(true)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		[NotifyParentProperty(true)]
		[PersistenceMode(PersistenceMode.InnerProperty)]
		[ReadOnly(true)]
		[Description("Expand to see line properties used to draw line markers.")]
		public Line PieLabelLine
		{
			get
			{
				return propPieLabelLine;
			}
		}

		int propPieLabelThreshold = 4;
		[Browsable(true)]
		[DefaultValue(4)]
		[NotifyParentProperty(true)]
		[Description("Determines if an outside pie marker label should be rotated such that it extends radially from the pie wedge.")]
		public Int32 PieLabelThreshold
		{
			get
			{
				return propPieLabelThreshold;
			}
			set
			{
				// Stored without a range check, unlike most other pie settings.
				propPieLabelThreshold = value;
				FireRecalcLayoutEvent();
			}
		}

		int propPie3DRotation = 30;
		[Browsable(true)]
		[DefaultValue(30)]
		[NotifyParentProperty(true)]
		[Description("Specifies how many degrees to rotate a 3D Pie back from vertical.")]
		public Int32 Pie3DRotation
		{
			get
			{
				return propPie3DRotation;
			}
			set
			{
				// Clamped to 0 to 89, so any value of 89 or more stores 89; for example, 120
				// becomes 89.
				propPie3DRotation = value;
				if (propPie3DRotation < 0)
				{
					propPie3DRotation = 0;
				}
				else if (propPie3DRotation >= 89)
				{
					propPie3DRotation = 89;
				}
				FireRecalcLayoutEvent();
			}
		}

		int propPie3DThickness = 30;
		[Browsable(true)]
		[DefaultValue(30)]
		[NotifyParentProperty(true)]
		[Description("Specifies how thick a 3D Pie chart should be.") ]
		public Int32 Pie3DThickness
		{
			get
			{
				return propPie3DThickness;
			}
			set
			{
				// Clamped to 1 to 100, so 0 stores 1 and 250 stores 100.
				propPie3DThickness = value;
				if (propPie3DThickness < 1)
				{
					propPie3DThickness = 1;
				}
				else if (propPie3DThickness > 100)
				{
					propPie3DThickness = 100;
				}
				FireRecalcLayoutEvent();
			}
		}
		#endregion

		#region ImageMap properties
		//ImageMaps
		internal		String			propImageMapUrl			= "";
		/// <summary>
		/// The two image map setters raise no change notification, unlike the drawing properties.
		/// Per-point replacements for these strings live in markerUrlOverrideMap and
		/// markerExtraStringOverrideMap.
		/// </summary>
		[Browsable(true)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
		[NotifyParentProperty(true)]
		[DefaultValue("")]
		[Description("Indicates the URL to load when a marker in this series is clicked on.")]
		public String ImageMapUrl
		{
			get
			{
				return propImageMapUrl;
			}
			set
			{
				propImageMapUrl = value;
			}
		}

		internal		String			propImageMapExtraString	= "";
		[Browsable(true)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
		[NotifyParentProperty(true)]
		[DefaultValue("")]
		[Description("Specifies an extra string to embed in the image map for elements of this series.")]
		public String ImageMapExtraString
		{
			get
			{
				return propImageMapExtraString;
			}
			set
			{
				propImageMapExtraString = value;
			}
		}
		#endregion

		#region Hash Tables for keeping track of individual data point properties
		//===DataPoints
		internal Hashtable	dataPointBackgroundMap	= new Hashtable();
		/// <summary>
		/// Every map in this region is keyed by the boxed Int32 data point index.
		/// markerConditionBackgroundMap and lineConditionLineMap are rebuilt by
		/// CheckMarkerConditions and CheckLineConditions, while the others keep caller-set values
		/// until they are cleared.
		/// </summary>
		internal Hashtable	markerConditionBackgroundMap	= new Hashtable();
		internal Hashtable	lineConditionLineMap	= new Hashtable();
		/// <summary>
		/// Only key presence is tested; HideDataPoint stores true as the value.
		/// </summary>
		internal Hashtable	hiddenDataPointMap		= new Hashtable();
		/// <summary>
		/// Values are boxed Int32 percentages, unboxed again in GetDataPointExplode.
		/// </summary>
		internal Hashtable	dataPointExplodeMap		= new Hashtable();
		internal Hashtable	markerLabelOverrideMap	= new Hashtable();
		internal Hashtable	markerUrlOverrideMap	= new Hashtable();
		internal Hashtable	markerToolTipOverrideMap= new Hashtable();
		internal Hashtable	markerExtraStringOverrideMap	= new Hashtable();

		/// <summary>
		/// Clears only the computed fills. The conditions in markerConditionList stay, so the next
		/// CheckMarkerConditions run rebuilds the fills.
		/// </summary>
		public void RemoveAllMarkerConditionFills()
		{
			markerConditionBackgroundMap.Clear();
		}

		/// <summary>
		/// Returns null for a point that no condition matched, unlike GetDataPointMarkerFill, which
		/// falls back to MarkerFill.
		/// </summary>
		public Background GetMarkerConditionFill(Int32 dataPoint)
		{
			Background background = null;
			if (markerConditionBackgroundMap.Contains(dataPoint))
			{
				background = (Background) markerConditionBackgroundMap[dataPoint];
			}
			return background;
		}

		protected void SetMarkerConditionFill(Int32 dataPoint, Background dpBackground)
		{
			// Indexer assignment adds a new entry or overwrites the existing one for that point.
			markerConditionBackgroundMap[dataPoint] = dpBackground;
		}

		protected void SetLineCondition(Int32 dataPoint, Line line)
		{
			// Adds or overwrites the line chosen for this point by a matching line condition.
			lineConditionLineMap[dataPoint] = line;
		}

		public void RemoveAllDataPointMarkerFill()
		{
			// Drops every per-point fill set through SetDataPointMarkerFill. Condition fills are
			// kept in a separate map and stay.
			dataPointBackgroundMap.Clear();
		}

		public void RemoveAllHiddenDataPoint()
		{
			hiddenDataPointMap.Clear();
		}

		public void RemoveAllDataPointExplodes()
		{
			dataPointExplodeMap.Clear();
		}

		public void RemoveAllMarkerLabelOverrides()
		{
			markerLabelOverrideMap.Clear();
		}

		public void RemoveAllMarkerUrlOverrides()
		{
			markerUrlOverrideMap.Clear();
		}

		public void RemoveAllMarkerToolTipOverrides()
		{
			markerToolTipOverrideMap.Clear();
		}

		public void RemoveAllMarkerExtraStringOverrides()
		{
			markerExtraStringOverrideMap.Clear();
		}
		#endregion

		#region Trends
		/// <summary>
		/// Replaced in the default constructor by a collection built with this drawing.
		/// </summary>
		internal TrendCollection trendList = new TrendCollection();

		/// <summary>
		/// Add a new trend object to list of Trends
		/// </summary>
		/// <param name="trend"></param>
		/// <returns></returns>
		public Int32 AddTrend(TrendBase trend)
		{
			// The trend gets its back-reference before it is added, so it is already linked when
			// it appears in the list. The returned value is the list index reported by Add.
			trend.SetSeriesDrawing(this);
			Int32 retVal = trendList.Add(trend);
			return retVal;
		}

		/// <summary>
		/// Remove a Trend object from the list of Trends
		/// </summary>
		/// <param name="index"></param>
		public void RemoveTrend(Int32 index)
		{
			try
			{
				// Indexes at or past Count are filtered out. A negative index passes the check,
				// RemoveAt then throws, and the empty catch makes that a silent no-op too.
				if (index < trendList.Count)
				{
					trendList.RemoveAt(index);
				}
			}
			catch
			{
			}
		}

		/// <summary>
		/// Remove all Trends from the trend list
		/// </summary>
		public void RemoveAllTrends()
		{
			// RemoveRange(0, Count) empties the list; on an empty list it removes nothing and does
			// not throw.
			trendList.RemoveRange(0, trendList.Count);
		}

		/// <summary>
		/// Retreive a Trend object from the list of Trends
		/// </summary>
		/// <param name="index"></param>
		/// <returns></returns>
		public TrendBase GetTrend(Int32 index)
		{
			// Out-of-range indexes, negative ones included, return null instead of throwing.
			if ((index >= 0) && (index < trendList.Count))
			{
				return (TrendBase) trendList[index];
			}
			return null;
		}

		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public Int32 TrendCount
		{
			get
			{
				return trendList.Count;
			}
		}

		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public Int32 MarkerConditionCount
		{
			get
			{
				// Reports the same count as GetMarkerConditionCount.
				return markerConditionList.Count;
			}
		}

		[Browsable(false)]
		[DefaultValue(0)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		[NotifyParentProperty(true)]
		[PersistenceMode(PersistenceMode.InnerProperty)]
		public TrendCollection TrendList
		{
			get
			{
				return trendList;
			}
		}
		#endregion

		#region Marker and Line Conditions
		/// <summary>
		/// List order is priority: CheckMarkerConditions stops at the first condition that matches
		/// a point, and CheckLineConditions does the same with lineConditionList.
		/// </summary>
		internal ArrayList markerConditionList = new ArrayList();
		internal ArrayList lineConditionList = new ArrayList();

		/// <summary>
		/// Add a new marker condition to list of marker conditions
		/// </summary>
		/// <param name="markerCondition"></param>
		/// <returns></returns>
		public Int32 AddMarkerCondition(IMarkerCondition markerCondition)
		{
			// Returns the index at which the condition was appended.
			Int32 retVal = markerConditionList.Add(markerCondition);
			return retVal;
		}

		public Int32 AddLineCondition(ILineCondition lineCondition)
		{
			Int32 retVal = lineConditionList.Add(lineCondition);
			return retVal;
		}

		/// <summary>
		/// Remove a marker condition from the list of marker conditions
		/// </summary>
		/// <param name="index"></param>
		public void RemoveMarkerCondition(Int32 index)
		{
			try
			{
				// Same guard as RemoveTrend: large indexes are skipped, and a negative one throws
				// inside the try and is swallowed.
				if (index < markerConditionList.Count)
				{
					markerConditionList.RemoveAt(index);
				}
			}
			catch
			{
			}
		}

		public void RemoveLineCondition(Int32 index)
		{
			try
			{
				if (index < lineConditionList.Count)
				{
					lineConditionList.RemoveAt(index);
				}
			}
			catch(Exception)
			{
			}
		}

		/// <summary>
		/// Remove all marker conditions from the marker condition list
		/// </summary>
		public void RemoveAllMarkerConditions()
		{
			// Empties the condition list but leaves fills already computed in
			// markerConditionBackgroundMap until the next CheckMarkerConditions.
			markerConditionList.RemoveRange(0, markerConditionList.Count);
		}

		public void RemoveAllLineConditions()
		{
			// Empties the line conditions; lineConditionLineMap keeps its entries until
			// CheckLineConditions runs again.
			lineConditionList.RemoveRange(0, lineConditionList.Count);
		}

		/// <summary>
		/// Retreive a marker condition from the list of marker conditions
		/// </summary>
		/// <param name="index"></param>
		/// <returns></returns>
		public IMarkerCondition GetMarkerCondition(Int32 index)
		{
			// Out-of-range indexes return null.
			if ((index >= 0) && (index < markerConditionList.Count))
			{
				return (IMarkerCondition)markerConditionList[index];
			}
			return null;
		}

		public Int32 GetMarkerConditionCount()
		{
			// Returns 0 when the list reference is null instead of throwing.
			if (markerConditionList != null)
			{
				return markerConditionList.Count;
			}
			return 0;
		}

		public ILineCondition GetLineCondition(Int32 index)
		{
			if ((index >= 0) && (index < lineConditionList.Count))
			{
				return (ILineCondition)lineConditionList[index];
			}
			return null;
		}

		public Int32 GetLineConditionCount()
		{
			if (lineConditionList != null)
			{
				return lineConditionList.Count;
			}
			return 0;
		}
		#endregion

		#region Methods to run through trend list and support rendering of trends
		internal void VerifyTrendObjCalulations(Int32 startDataPoint, Int32 endDataPoint, AxisMode xAxisMode)
		{
			// Only trends whose IsCalculated is false are recalculated, each with the same range
			// and axis mode. A trend already calculated is skipped whatever range it was computed
			// for.
			System.Collections.IEnumerator en = trendList.GetEnumerator();
			while(en.MoveNext())
			{
				TrendBase trendObj = (TrendBase)(en.Current);
				if (!trendObj.IsCalculated)
				{
					trendObj.CalculateTrend(startDataPoint, endDataPoint, xAxisMode);
				}
			}
		}

		internal void GenerateTrendDrawingObjects(ArrayList visObjList, AxisX X, AxisY Y)
		{
			// Each trend appends its own drawing objects to the shared visObjList in list order,
			// using the given X and Y axes.
			System.Collections.IEnumerator en = trendList.GetEnumerator();
			while(en.MoveNext())
			{
				TrendBase trendObj = (TrendBase)(en.Current);
				trendObj.GenerateDrawingObjects(visObjList, X, Y);
			}
		}
		#endregion

		#region Get/Set label,url,toolip overrides for the series
		public Object GetUserMarkerLabel(Int32 dataPoint)
		{
			// The four override getters return null for a point with no entry. A stored null looks
			// the same to callers, since Contains is true but the value is null.
			Object label = null;
			if (markerLabelOverrideMap.Contains(dataPoint))
			{
				label = markerLabelOverrideMap[dataPoint];
			}
			return label;
		}

		public void SetUserMarkerLabel(Int32 dataPoint, Object obj)
		{
			// Adds or replaces the label for one point. Individual entries cannot be removed here,
			// only all of them through RemoveAllMarkerLabelOverrides.
			markerLabelOverrideMap[dataPoint] = obj;
		}

		public Object GetUserMarkerUrl(Int32 dataPoint)
		{
			Object label = null;
			if (markerUrlOverrideMap.Contains(dataPoint))
			{
				label = markerUrlOverrideMap[dataPoint];
			}
			return label;
		}

		public Object GetUserMarkerToolTip(Int32 dataPoint)
		{
			Object label = null;
			if (markerToolTipOverrideMap.Contains(dataPoint))
			{
				label = markerToolTipOverrideMap[dataPoint];
			}
			return label;
		}

		public void SetUserMarkerUrl(Int32 dataPoint, Object obj)
		{
			// Adds or replaces the URL for one point, which takes the place of ImageMapUrl for
			// that point's marker.
			markerUrlOverrideMap[dataPoint] = obj;
		}

		public void SetUserMarkerToolTip(Int32 dataPoint, Object obj)
		{
			markerToolTipOverrideMap[dataPoint] = obj;
		}

		public Object GetUserMarkerExtraString(Int32 dataPoint)
		{
			Object label = null;
			if (markerExtraStringOverrideMap.Contains(dataPoint))
			{
				label = markerExtraStringOverrideMap[dataPoint];
			}
			return label;
		}

		public void SetUserMarkerExtraString(Int32 dataPoint, Object obj)
		{
			// Adds or replaces the extra string for one point.
			markerExtraStringOverrideMap[dataPoint] = obj;
		}
		#endregion

		/// <summary>
		/// Get the Series object for this series drawing.
		/// </summary>
		/// <returns></returns>
		public SolvoTro.IxsaVex.SeriesData.Series GetSeries()
		{
			return series;
		}

		internal void ReplaceSeries(SolvoTro.IxsaVex.SeriesData.Series s)
		{
			// Swapping the data drops isReconciled to false. Per-point maps and conditions keyed
			// by index are left as they were.
			series = s;
			isReconciled = false;
		}

		internal void SetChartTypeHelper(ChartTypeBase chartTypeBase)
		{
			// Attaching the helper does not reconcile or touch isReconciled; that happens on the
			// next MarkerType assignment.
			chartTypeHelper = null;
			chartTypeHelper = chartTypeBase;
		}

		internal Int32 maxDataPoints = 0;

		/// <summary>
		/// Get the color of a data point for a given series
		/// </summary>
		/// <param name="dataPoint"></param>
		/// <param name="shaded"></param>
		/// <returns></returns>
		internal Color GetDataPointColor(Int32 dataPoint, bool shaded)
		{
			// The shaded form starts from the plain colour, alpha included, and passes it through
			// DefaultColors.GetShadowColor with MarkerFill.Shade3DAmount.
			Color color = GetDataPointColor(dataPoint);
			if (shaded)
			{
				color = DefaultColors.GetShadowColor(color, MarkerFill.Shade3DAmount);
			}
			return color;
		}

		/// <summary>
		/// Get the color of a data point for a given series
		/// </summary>
		/// <param name="dataPoint"></param>
		/// <returns></returns>
		internal Color GetDataPointColor(Int32 dataPoint)
		{
			// Resolves one colour per point. Area-family marker types read MarkerFill, or the
			// point's own Background from dataPointBackgroundMap, and turn its Transparency into
			// alpha; line-family and unlisted types read MarkerLine.Color. Condition fills in
			// markerConditionBackgroundMap are not consulted here.
			Color retVal;
			Int32 alpha = 255;
			MarkerType curMarkerType = this.MarkerType;
			// CurChartType is swapped for the helper's default marker type, so this path needs
			// chartTypeHelper attached whenever MarkerType is left at CurChartType.
			if (curMarkerType == MarkerType.CurChartType)
			{
				curMarkerType = chartTypeHelper.GetDefaultMarkerType();
			}
			//Determine transparency of series as a whole
			MarkerType markType = curMarkerType;
			switch(markType)
			{
				case MarkerType.Bar:
				case MarkerType.Area:
				case MarkerType.Pie:
				case MarkerType.Bubble:
				case MarkerType.Gantt:
				case MarkerType.Funnel:
					switch(MarkerFill.BackgroundType)
					{
						case BackgroundType.Simple:
							retVal	= MarkerFill.Color;
							// Transparency is a percentage turned into alpha with integer
							// arithmetic: 0 gives 255, 30 gives 70*255/100 = 178, and 100 gives 0.
							alpha	= (100 - MarkerFill.Transparency) * 255 / 100;
							// A dataPoint of -1, as passed by GetMarkersPrimaryColor, fails the 0
							// <= test, so the series colour is used.
							if ((0 <= dataPoint) && (dataPointBackgroundMap.Contains(dataPoint)))
							{
								retVal = ((Background)(dataPointBackgroundMap[dataPoint])).Color;
								alpha = (100 - ((Background)(dataPointBackgroundMap[dataPoint])).Transparency) * 255 / 100;
							}
							break;
						case BackgroundType.Pattern:
							// For pattern fills, the foreground colour stands for the series.
							retVal	= MarkerFill.PatternForegroundColor;
							alpha	= (100 - MarkerFill.Transparency) * 255 / 100;
							if ((0 <= dataPoint) && (dataPointBackgroundMap.Contains(dataPoint)))
							{
								retVal = ((Background)(dataPointBackgroundMap[dataPoint])).PatternForegroundColor;
								alpha = (100 - ((Background)(dataPointBackgroundMap[dataPoint])).Transparency) * 255 / 100;
							}
							break;
						case BackgroundType.Gradient:
							// For gradient fills, the end colour stands for the series.
							retVal	= MarkerFill.GradientEndColor;
							alpha	= (100 - MarkerFill.Transparency) * 255 / 100;
							if ((0 <= dataPoint) && (dataPointBackgroundMap.Contains(dataPoint)))
							{
								retVal = ((Background)(dataPointBackgroundMap[dataPoint])).GradientEndColor;
								alpha = (100 - ((Background)(dataPointBackgroundMap[dataPoint])).Transparency) * 255 / 100;
							}
							break;
						// Image and texture fills have no single colour, so black is returned and
						// alpha stays 255.
						case BackgroundType.Image:			// For textures and images, return black (make slider bar black)
						case BackgroundType.Texture:
							retVal = Color.Black;
							break;
						default:
							retVal = Color.Black;
							break;
					}
					break;
				case MarkerType.Line:
				case MarkerType.Scatter:
				case MarkerType.Stick:
				case MarkerType.Range:
				case MarkerType.HighLow:
				case MarkerType.CandleStick:
				case MarkerType.Polar:
				case MarkerType.Radar:
					// Line-family colours keep alpha 255 whatever alpha the Line's own colour has,
					// because FromArgb below replaces it.
					retVal	= MarkerLine.Color;
					break;
				default:
					retVal	= MarkerLine.Color;
					break;
			}
			// The computed alpha overwrites the source colour's own alpha; only R, G and B are
			// kept.
			retVal = Color.FromArgb(alpha, retVal.R, retVal.G, retVal.B);
			return retVal;
		}

		/// <summary>
		/// Get the primary color for markers in the SeriesDrawing object.  Primary color is color used for areas where data point overrides are not specified.
		/// </summary>
		/// <returns></returns>
		public Color GetMarkersPrimaryColor()
		{
			// Passing -1 skips any per-point fill, so this returns the series-wide colour.
			return GetDataPointColor(-1);
		}

		/// <summary>
		/// Set the marker primary color for markers in the seriesDrawing object.  Primary color is
		/// the color used for areas where data point overrides are not specified.
		/// </summary>
		/// <param name="newColor"></param>
		internal void SetMarkersPrimaryColor(Color newColor)
		{
			// Sets fill and line together, so the primary colour reads back the same for area and
			// line marker types as long as the fill is Simple. Pattern and Gradient fills report
			// other fields.
			MarkerFill.Color = newColor;
			MarkerLine.Color = newColor;
		}

		internal bool GetDataPointMarkerFillSpecified(int dataPoint)
		{
			// True when either a matched condition or an explicit point fill exists, the same two
			// maps that GetDataPointMarkerFill checks.
			bool result = false;
			if (markerConditionBackgroundMap.Contains(dataPoint))
			{
				result = true;
			}
			else if (dataPointBackgroundMap.Contains(dataPoint))
			{
				result = true;
			}
			return result;
		}

		internal bool GetDataPointLineSpecified(int dataPoint)
		{
			bool result = false;
			if (lineConditionLineMap.Contains(dataPoint))
			{
				result = true;
			}
			return result;
		}

		/// <summary>
		/// Get the marker fill attributes for a given data point.
		/// </summary>
		/// <param name="dataPoint"></param>
		/// <returns></returns>
		public Background GetDataPointMarkerFill(int dataPoint)
		{
			// Default marker fill is stored in class;
			Background retVal = MarkerFill;
			// Condition fills are checked first, so a matching condition overrides a fill set
			// through SetDataPointMarkerFill for the same point.
			if (markerConditionBackgroundMap.Contains(dataPoint))
			{
				retVal = (Background)markerConditionBackgroundMap[dataPoint];
			}
			else if (dataPointBackgroundMap.Contains(dataPoint))
			{
				retVal = (Background)dataPointBackgroundMap[dataPoint];
			}
			return retVal;
		}

		public Line GetDataPointLine(int dataPoint)
		{
			// Default marker line is stored in class;
			Line retVal = MarkerLine;
			// Only the condition map is consulted for lines; there is no separate per-point line
			// override.
			if (lineConditionLineMap.Contains(dataPoint))
			{
				retVal = (Line)lineConditionLineMap[dataPoint];
			}
			return retVal;
		}

		/// <summary>
		/// Set the marker fill attributes on a per data point basis
		/// </summary>
		/// <param name="dataPoint"></param>
		/// <param name="dpBackground"></param>
		public void SetDataPointMarkerFill(int dataPoint, Background dpBackground)
		{
			// Replaces any earlier fill for the point. Condition fills still take precedence over
			// it in GetDataPointMarkerFill.
			dataPointBackgroundMap[dataPoint] = dpBackground;
		}

		/// <summary>
		/// Get the explode setting for a given data point for pie chart types.
		/// </summary>
		/// <param name="dataPoint"></param>
		/// <returns></returns>
		public Int32 GetDataPointExplode(Int32 dataPoint)
		{
			// Starts from the series-wide explode percentage, so points without their own setting
			// follow PieExplodePercent.
			Int32 retVal = propExplodePercent;
			// Get overridden value, if it exists
			if (dataPointExplodeMap.Contains(dataPoint))
			{
				retVal = (Int32)(dataPointExplodeMap[dataPoint]);
			}
			return retVal;
		}

		/// <summary>
		/// Set the explode setting for a specified data point  for pie chart types.
		/// </summary>
		/// <param name="dataPoint"></param>
		/// <param name="explodePercent"></param>
		public void SetDataPointExplode(Int32 dataPoint, Int32 explodePercent)
		{
			// Bypasses the 0 to 100 clamp applied by PieExplodePercent; the value is stored as
			// given.
			dataPointExplodeMap[dataPoint] = explodePercent;
		}

		/// <summary>
		/// Determine if a data point should be hidden.
		/// </summary>
		/// <param name="dataPoint"></param>
		/// <returns></returns>
		public Boolean IsDataPointVisible(Int32 dataPoint)
		{
			// Presence in hiddenDataPointMap alone decides; any index never hidden, including ones
			// outside the series, counts as visible.
			bool retVal = true;
			// Does this data point exist in the visiblity map?
			if (hiddenDataPointMap.Contains(dataPoint))
			{
				retVal = false;
			}
			return retVal;
		}

		/// <summary>
		/// Hide the passed in data point from being displayed at runtime.  To show it again call showDatapoint.
		/// </summary>
		/// <param name="dataPoint"></param>
		public void HideDataPoint(Int32 dataPoint)
		{
			// Hashtable.Add throws on an existing key, so the Contains check lets a point that is
			// already hidden be hidden again without error.
			if (!hiddenDataPointMap.Contains(dataPoint))
			{
				hiddenDataPointMap.Add(dataPoint, true);
			}
		}

		/// <summary>
		/// Show the passed in data point if it was previously hidden.
		/// </summary>
		/// <param name="dataPoint"></param>
		public void ShowDataPoint(Int32 dataPoint)
		{
			// Showing a point that was never hidden changes nothing.
			if (hiddenDataPointMap.Contains(dataPoint))
			{
				hiddenDataPointMap.Remove(dataPoint);
			}
		}

		protected void PropertyChangedHandler(object sender, PropertyEventArgs e)
		{
			// Re-raises a nested object's change as this drawing's own property change, with the
			// same event arguments.
			FirePropertyChangedEvent(e);
		}

		protected void PropChgHandlerForMarkerLabelProperties(object sender, PropertyEventArgs e)
		{
			// With labels on, an edit to the label properties is raised as a layout change. With
			// labels off, it is passed on only as an ordinary property change.
			if (MarkerLabelsOn)
			{
				FireRecalcLayoutEvent();
			}
			else
			{
				FirePropertyChangedEvent(e);
			}
		}

		/// <summary>
		/// Converts the start and end dataPoint into clipped values within bounds.
		/// </summary>
		/// <param name="startDataPoint"></param>
		/// <param name="endDataPoint"></param>
		/// <param name="start"></param>
		/// <param name="end"></param>
		/// <param name="totalPoints"></param>
		internal void CalcDataPointRange(Int32 startDataPoint, Int32 endDataPoint, out Int32 start, out Int32 end, out Int32 totalPoints)
		{
			// A negative bound or a reversed pair selects the whole series, 0 to MaxDataPoints-1.
			// Otherwise the end is clipped to MaxDataPoints-1 and the start is taken as given.
			// Example: 2 to 10 with MaxDataPoints 6 gives start 2, end 5 and totalPoints 4, while
			// -1 to 3 gives 0 to 5 and 6.
			start	= 0;
			end		= 0;
			if ((startDataPoint < 0) || (endDataPoint < 0) || (endDataPoint < startDataPoint))
			{
				start	= 0;
				end		= (MaxDataPoints - 1);
			}
			else
			{
				start	= startDataPoint;
				end		= Math.Min(endDataPoint, (MaxDataPoints - 1));
			}
			// With MaxDataPoints 0, the whole-series case yields end -1 and totalPoints 0. A start
			// past the clipped end, such as 8 to 10 with 6 points, gives end 5 and totalPoints -2,
			// so loops from start to end run zero times.
			totalPoints = (end - start) + 1;
		}

		/// <summary>
		/// Cached results of GenerateStandardDeviationError and GenerateStandardError, read back
		/// through the four getters below. Every component other than X is filed under the Y
		/// fields.
		/// </summary>
		internal double				standardErrorX		= 0;
		internal double				standardDevErrorX	= 0;
		internal double				standardErrorY		= 0;
		internal double				standardDevErrorY	= 0;

		internal void ClearAllErrorValues()
		{
			// Resets all four cached values to 0, the same state a new drawing starts in.
			standardDevErrorX = 0;
			standardDevErrorY = 0;
			standardErrorX	= 0;
			standardErrorY	= 0;
		}

		/// <summary>
		/// Standard error is the standard deviation divided by the square root of the number of
		/// visible points in the clipped range. It calls GenerateStandardDeviationError first
		/// because it reads the deviation that call stores. Example: visible values 2, 4 and 6 give
		/// a deviation of 2 and a standard error of 2/sqrt(3), about 1.155.
		/// </summary>
		internal void GenerateStandardError(SeriesComponent comp, ChartTypeBase chartTypeHelper, Int32 startDataPoint, Int32 endDataPoint)
		{
			Int32 start, end, totalPointsx;
			Int32 datatPoint;
			int visibleCount	= 0;
			CalcDataPointRange(startDataPoint, endDataPoint, out start, out end, out totalPointsx);
			GenerateStandardDeviationError(comp, chartTypeHelper, startDataPoint, endDataPoint);
			for (datatPoint = start; datatPoint <= end; datatPoint++)
			{
				if (IsDataPointVisible(datatPoint))
				{
					visibleCount++;
				}
			}
			// With no visible points the error is set to 0 instead of dividing by zero.
			if (visibleCount > 0)
			{
				if (comp == SeriesComponent.X)
				{
					standardErrorX =  standardDevErrorX / Math.Sqrt(visibleCount);
				}
				else
				{
					standardErrorY =  standardDevErrorY / Math.Sqrt(visibleCount);
				}
			}
			else
			{
				if (comp == SeriesComponent.X)
				{
					standardErrorX = 0;
				}
				else
				{
					standardErrorY = 0;
				}
			}
		}

		/// <summary>
		/// Computes the sample standard deviation of visible points: the mean first, then the
		/// squared deviations summed and divided by n-1. Fewer than two visible points give 0.
		/// Example: 2, 4, 6 gives mean 4, squares 4, 0, 4, sum 8, 8/2 = 4, and square root 2.
		/// </summary>
		internal void GenerateStandardDeviationError(SeriesComponent comp, ChartTypeBase chartTypeHelper, Int32 startDataPoint, Int32 endDataPoint)
		{
			Int32 start, end, totalPointsx;
			double sum = 0;
			double average = 0;
			double stdDev = 0;
			int dataPointCount = 0;
			// Values are kept in this list so the second pass works on the same set without
			// reading the series again; each entry is overwritten with its squared deviation.
			ArrayList dataPointValuesList = new ArrayList();
			CalcDataPointRange(startDataPoint, endDataPoint, out start, out end, out totalPointsx);
			// If reading a value throws, the empty catch leaves stdDev at its starting 0, and that
			// 0 is stored below.
			try
			{
				for (int datatPoint = start; datatPoint <= end; datatPoint++)
				{
					if (IsDataPointVisible(datatPoint))
					{
						sum += GetSeries().GetValue(comp, datatPoint);
						dataPointCount++;
						dataPointValuesList.Add(GetSeries().GetValue(comp, datatPoint));
					}
				}
				if (dataPointCount > 1)
				{
					average = sum / dataPointCount;
					sum = 0;
					for (int dataPoint = 0; dataPoint < dataPointValuesList.Count; dataPoint++)
					{
						dataPointValuesList[dataPoint] = Math.Pow((double)(dataPointValuesList[dataPoint]) - average, 2);
						sum += ((double)(dataPointValuesList[dataPoint]));
					}
					stdDev = (double)(Math.Sqrt(sum/(dataPointCount - 1)));
				}
				else
				{
					stdDev = 0;
					average = 0;
				}
			}
			catch(Exception)
			{
			}
			// An X request fills the X field; any other component is stored as Y.
			if (comp == SeriesComponent.X)
			{
				standardDevErrorX = stdDev;
			}
			else
			{
				standardDevErrorY = stdDev;
			}
		}

		internal double GetStandardDeviationErrorX()
		{
			return standardDevErrorX;
		}

		internal double GetStandardDeviationErrorY()
		{
			return standardDevErrorY;
		}

		internal double GetStandardErrorX()
		{
			return standardErrorX;
		}

		internal double GetStandardErrorY()
		{
			return standardErrorY;
		}

		/// <summary>
		/// Writes a fixed sequence of elements to the stream. SerializeFromElement reads them back
		/// with ReadElementString in the same order, so adding, removing or reordering an element
		/// must be done in both methods. Colours go out as ARGB integers, and any exception stops
		/// the write silently, leaving only the elements already written.
		/// </summary>
		protected override void SerializeToElement(XmlTextWriter writer, TemplateFlags flags)
		{
			try
			{
				// Provide a way to serialize/deserialize Y Prime state
				writer.WriteElementString("mapToXPrime", MapToXPrime.ToString());
				writer.WriteElementString("mapToYPrime", MapToYPrime.ToString());
				writer.WriteElementString("markerOutlineEnabled", this.MarkerOutlineEnabled.ToString());
				writer.WriteElementString("markerLabelGap", MarkerLabelGap.ToString());
				writer.WriteElementString("markerLabelsOn", MarkerLabelsOn.ToString());
				writer.WriteElementString("colorCloseHigher", ColorCloseHigher.ToArgb().ToString());
				writer.WriteElementString("colorCloseLower", ColorCloseLower.ToArgb().ToString());
				writer.WriteElementString("tickWidthHigh", TickWidthHigh.ToString());
				writer.WriteElementString("tickWidthLow", TickWidthLow.ToString());
				writer.WriteElementString("tickWidthOpen", TickWidthOpen.ToString());
				writer.WriteElementString("tickWidthClose", TickWidthClose.ToString());
				writer.WriteElementString("candleStickBoxWidth", CandleStickBoxWidth.ToString());
				writer.WriteElementString("symbolsOn", this.SymbolsOn.ToString());
				writer.WriteElementString("linesOn", this.LinesOn.ToString());
				writer.WriteElementString("sticksOn", this.SticksOn.ToString());
				// Through the getter's fallback, the name written here may be the one held by the
				// Series.
				writer.WriteElementString("seriesName", this.SeriesName.ToString());
				writer.WriteElementString("pieSize", this.PieSize.ToString());
				writer.WriteElementString("doughnutThickness", this.DoughnutThickness.ToString());
				writer.WriteElementString("pieExplodePercent", this.PieExplodePercent.ToString());
				writer.WriteElementString("pieLabelLineLength", this.PieLabelLineLength.ToString());
				writer.WriteElementString("pieLabelThreshold", this.PieLabelThreshold.ToString());
				writer.WriteElementString("pieUnits", this.PieUnits.ToString());
				writer.WriteElementString("pieLabelLocation", this.PieLabelLocation.ToString());
				writer.WriteElementString("pie3DRotation", this.Pie3DRotation.ToString());
				writer.WriteElementString("pie3DThickness", this.Pie3DThickness.ToString());
				writer.WriteElementString("markerType", MarkerType.ToString());
				// Each nested object writes its own content under the name given. The name
				// markerLableProperties is spelled the same in every writer and reader, so it must
				// stay as it is.
				MarkerOutline.SerializeToTemplate(writer, flags, "markerOutline");
				MarkerLine.SerializeToTemplate(writer, flags, "markerLine");
				MarkerFill.SerializeToTemplate(writer, flags, "markerFill");
				MarkerLabelProperties.SerializeToTemplate(writer, flags, "markerLableProperties");
				Symbol.SerializeToTemplate(writer, flags, "symbol");
			}
			catch(Exception)
			{
			}
		}

		/// <summary>
		/// Reads the elements in exactly the order SerializeToElement wrote them; a missing or
		/// out-of-order element throws. The empty catch then keeps the properties read so far and
		/// leaves the rest untouched. Values go through the public setters, so clamps, change
		/// events and the MarkerType reconciliation all run.
		/// </summary>
		protected override void SerializeFromElement(XmlTextReader reader, TemplateFlags flags)
		{
			try
			{
				MapToXPrime = Convert.ToBoolean(reader.ReadElementString("mapToXPrime"));
				MapToYPrime = Convert.ToBoolean(reader.ReadElementString("mapToYPrime"));
				MarkerOutlineEnabled = Convert.ToBoolean(reader.ReadElementString("markerOutlineEnabled"));
				MarkerLabelGap = Convert.ToInt32(reader.ReadElementString("markerLabelGap"));
				MarkerLabelsOn = Convert.ToBoolean(reader.ReadElementString("markerLabelsOn"));
				// Color.FromArgb rebuilds the colour from the stored integer.
				ColorCloseHigher = Color.FromArgb(Convert.ToInt32(reader.ReadElementString("colorCloseHigher")));
				ColorCloseLower = Color.FromArgb(Convert.ToInt32(reader.ReadElementString("colorCloseLower")));
				TickWidthHigh = Convert.ToInt32(reader.ReadElementString("tickWidthHigh"));
				TickWidthLow = Convert.ToInt32(reader.ReadElementString("tickWidthLow"));
				TickWidthOpen = Convert.ToInt32(reader.ReadElementString("tickWidthOpen"));
				TickWidthClose = Convert.ToInt32(reader.ReadElementString("tickWidthClose"));
				CandleStickBoxWidth = Convert.ToInt32(reader.ReadElementString("candleStickBoxWidth"));
				SymbolsOn = Convert.ToBoolean(reader.ReadElementString("symbolsOn"));
				LinesOn = Convert.ToBoolean(reader.ReadElementString("linesOn"));
				SticksOn = Convert.ToBoolean(reader.ReadElementString("sticksOn"));
				SeriesName = (String)(reader.ReadElementString("seriesName"));
				PieSize = Convert.ToInt32(reader.ReadElementString("pieSize"));
				DoughnutThickness = Convert.ToInt32(reader.ReadElementString("doughnutThickness"));
				PieExplodePercent = Convert.ToInt32(reader.ReadElementString("pieExplodePercent"));
				PieLabelLineLength = Convert.ToInt32(reader.ReadElementString("pieLabelLineLength"));
				PieLabelThreshold = Convert.ToInt32(reader.ReadElementString("pieLabelThreshold"));
				// Enum.Parse is called with ignoreCase true, so any casing of the enum name is
				// accepted.
				PieUnits = (PieUnits)Enum.Parse(typeof(PieUnits), reader.ReadElementString("pieUnits"), true);
				PieLabelLocation = (PieLabelLocation)Enum.Parse(typeof(PieLabelLocation), reader.ReadElementString("pieLabelLocation"), true);
				Pie3DRotation = Convert.ToInt32(reader.ReadElementString("pie3DRotation"));
				Pie3DThickness = Convert.ToInt32(reader.ReadElementString("pie3DThickness"));
				// MarkerType is assigned after the pie properties, and its setter reconciles with
				// the helper if one is attached.
				MarkerType = (MarkerType) Enum.Parse(typeof(MarkerType), reader.ReadElementString("markerType"), true);
				MarkerOutline.SerializeFromTemplate(reader, flags, "markerOutline");
				MarkerLine.SerializeFromTemplate(reader, flags, "markerLine");
				MarkerFill.SerializeFromTemplate(reader, flags, "markerFill");
				MarkerLabelProperties.SerializeFromTemplate(reader, flags, "markerLableProperties");
				Symbol.SerializeFromTemplate(reader, flags, "symbol");
			}
			catch(Exception)
			{
			}
		}

		/// <summary>
		/// Writes each scalar only when XmlHelper.IgnoreDefaultValue says it should not be skipped
		/// for these flags. The string passed is the property name, and the element name is the
		/// camel-case form that ReadFromXmlNode looks up. Nested objects then add their own child
		/// nodes, trends come last, and an exception ends the write silently.
		/// </summary>
		protected override void WriteToXmlNode(XmlDocument doc, TemplateFlags flags, XmlElement element)
		{
			try
			{
				if (!XmlHelper.IgnoreDefaultValue(flags, this, "MarkerType")) XmlHelper.WriteElementString(doc, element, "markerType", ((MarkerType)MarkerType).ToString());
				if (!XmlHelper.IgnoreDefaultValue(flags, this, "MapToXPrime")) XmlHelper.WriteElementString(doc, element, "mapToXPrime",MapToXPrime.ToString());
				if (!XmlHelper.IgnoreDefaultValue(flags, this, "MapToYPrime")) XmlHelper.WriteElementString(doc, element, "mapToYPrime", MapToYPrime.ToString());
				if (!XmlHelper.IgnoreDefaultValue(flags, this, "RadarFillEnabled")) XmlHelper.WriteElementString(doc, element, "radarFillEnabled", RadarFillEnabled.ToString());
				if (!XmlHelper.IgnoreDefaultValue(flags, this, "DisplayInLegend")) XmlHelper.WriteElementString(doc, element, "displayInLegend", DisplayInLegend.ToString());
				if (!XmlHelper.IgnoreDefaultValue(flags, this, "MarkerOutlineEnabled")) XmlHelper.WriteElementString(doc, element, "markerOutlineEnabled", MarkerOutlineEnabled.ToString());
				if (!XmlHelper.IgnoreDefaultValue(flags, this, "MarkerLabelGap")) XmlHelper.WriteElementString(doc, element, "markerLabelGap", MarkerLabelGap.ToString());
				if (!XmlHelper.IgnoreDefaultValue(flags, this, "MarkerLabelsOn")) XmlHelper.WriteElementString(doc, element, "markerLabelsOn", MarkerLabelsOn.ToString());
				if (!XmlHelper.IgnoreDefaultValue(flags, this, "ColorCloseHigher")) XmlHelper.WriteElementColor(doc, element, "colorCloseHigher", ColorCloseHigher);
				if (!XmlHelper.IgnoreDefaultValue(flags, this, "ColorCloseLower")) XmlHelper.WriteElementColor(doc, element, "colorCloseLower", ColorCloseLower);
				if (!XmlHelper.IgnoreDefaultValue(flags, this, "TickWidthHigh")) XmlHelper.WriteElementString(doc, element, "tickWidthHigh", TickWidthHigh.ToString());
				if (!XmlHelper.IgnoreDefaultValue(flags, this, "TickWidthLow")) XmlHelper.WriteElementString(doc, element, "tickWidthLow", TickWidthLow.ToString());
				if (!XmlHelper.IgnoreDefaultValue(flags, this, "TickWidthOpen")) XmlHelper.WriteElementString(doc, element, "tickWidthOpen", TickWidthOpen.ToString());
				if (!XmlHelper.IgnoreDefaultValue(flags, this, "TickWidthClose")) XmlHelper.WriteElementString(doc, element, "tickWidthClose", TickWidthClose.ToString());
				if (!XmlHelper.IgnoreDefaultValue(flags, this, "CandleStickBoxWidth")) XmlHelper.WriteElementString(doc, element, "candleStickBoxWidth", CandleStickBoxWidth.ToString());
				if (!XmlHelper.IgnoreDefaultValue(flags, this, "SymbolsOn")) XmlHelper.WriteElementString(doc, element, "symbolsOn", SymbolsOn.ToString());
				if (!XmlHelper.IgnoreDefaultValue(flags, this, "LinesOn")) XmlHelper.WriteElementString(doc, element, "linesOn", LinesOn.ToString());
				if (!XmlHelper.IgnoreDefaultValue(flags, this, "SticksOn")) XmlHelper.WriteElementString(doc, element, "sticksOn", SticksOn.ToString());
				if (!XmlHelper.IgnoreDefaultValue(flags, this, "SticksOn")) XmlHelper.WriteElementString(doc, element, "sticksOn", SticksOn.ToString());
				// The series name is also governed by flags.IgnoreSeriesName, the same flag
				// ReadFromXmlNode checks before reading it back.
				if ((flags.IgnoreSeriesName == false) && !XmlHelper.IgnoreDefaultValue(flags, this, "SeriesName")) XmlHelper.WriteElementString(doc, element, "seriesName", SeriesName);
				if (!XmlHelper.IgnoreDefaultValue(flags, this, "PieSize")) XmlHelper.WriteElementString(doc, element, "pieSize", PieSize.ToString());
				if (!XmlHelper.IgnoreDefaultValue(flags, this, "DoughnutThickness")) XmlHelper.WriteElementString(doc, element, "doughnutThickness", DoughnutThickness.ToString());
				if (!XmlHelper.IgnoreDefaultValue(flags, this, "PieExplodePercent")) XmlHelper.WriteElementString(doc, element, "pieExplodePercent", PieExplodePercent.ToString());
				if (!XmlHelper.IgnoreDefaultValue(flags, this, "PieSmartLabelMinFontSize")) XmlHelper.WriteElementString(doc, element, "pieSmartLabelMinFontSize", PieSmartLabelMinFontSize.ToString());
				if (!XmlHelper.IgnoreDefaultValue(flags, this, "PieSmartLabelOffset")) XmlHelper.WriteElementString(doc, element, "pieSmartLabelOffset", PieSmartLabelOffset.ToString());
				if (!XmlHelper.IgnoreDefaultValue(flags, this, "PieLabelLineLength")) XmlHelper.WriteElementString(doc, element, "pieLabelLineLength", PieLabelLineLength.ToString());
				if (!XmlHelper.IgnoreDefaultValue(flags, this, "PieLabelThreshold")) XmlHelper.WriteElementString(doc, element, "pieLabelThreshold", PieLabelThreshold.ToString());
				if (!XmlHelper.IgnoreDefaultValue(flags, this, "PieUnits")) XmlHelper.WriteElementString(doc, element, "pieUnits", PieUnits.ToString());
				if (!XmlHelper.IgnoreDefaultValue(flags, this, "PieLabelLocation")) XmlHelper.WriteElementString(doc, element, "pieLabelLocation", PieLabelLocation.ToString());
				if (!XmlHelper.IgnoreDefaultValue(flags, this, "Pie3DRotation")) XmlHelper.WriteElementString(doc, element, "pie3DRotation", Pie3DRotation.ToString());
				if (!XmlHelper.IgnoreDefaultValue(flags, this, "Pie3DThickness")) XmlHelper.WriteElementString(doc, element, "pie3DThickness", Pie3DThickness.ToString());
				if (!XmlHelper.IgnoreDefaultValue(flags, this, "Pie3DThickness")) XmlHelper.WriteElementString(doc, element, "pie3DThickness", Pie3DThickness.ToString());
				if (!XmlHelper.IgnoreDefaultValue(flags, this, "PieSmartLabelMidPoint")) XmlHelper.WriteElementString(doc, element, "pieSmartLabelMidPoint", PieSmartLabelMidPoint.ToString());

				XmlNode node;
				// WriteProperties may return null, which is taken as nothing to append.
				node = MarkerOutline.WriteProperties(doc, flags, "markerOutline");
				if (node != null) element.AppendChild(node);
				node = MarkerLine.WriteProperties(doc, flags, "markerLine");
				if (node != null) element.AppendChild(node);
				node = MarkerFill.WriteProperties(doc, flags, "markerFill");
				if (node != null) element.AppendChild(node);
				node = GanttCompletionFill.WriteProperties(doc, flags, "ganttCompletionFill");
				if (node != null) element.AppendChild(node);
				node = MarkerLabelProperties.WriteProperties(doc, flags, "markerLableProperties");
				if (node != null) element.AppendChild(node);
				node = Symbol.WriteProperties(doc, flags, "symbol");
				if (node != null) element.AppendChild(node);
				node = PieLabelLine.WriteProperties(doc, flags, "pieLabelLine");
				if (node != null) element.AppendChild(node);

				// Each trend becomes a trend child of a trends element; a null from GetTrend or
				// from WriteProperties is skipped. ReadFromXmlNode reads the same layout back
				// through TrendBase.CreateTrendFromXML.
				if ((flags.IgnoreTrends == false) && (TrendCount > 0))
				{
					XmlElement nodeList = doc.CreateElement("trends");
					element.AppendChild(nodeList);
					for (int i = 0; i < TrendCount; i++)
					{
						TrendBase tBase = GetTrend(i);
						if (tBase != null)
						{
							XmlElement trend = tBase.WriteProperties(doc, flags, "trend");
							if (trend != null)
							{
								nodeList.AppendChild(trend);
							}
						}
					}
				}
			}
			catch(Exception)
			{
			}
		}

		#region Chart Drawing
		/// <summary>
		/// Null until SetChartTypeHelper is called. The MarkerType setter, the axis-mapping setters
		/// and GetDataPointColor use it.
		/// </summary>
		internal  ChartTypeBase			chartTypeHelper					= null;

		/// <summary>
		/// Rebuilds markerConditionBackgroundMap. Each point from 0 to maxDataPoints-1 is tested
		/// against the conditions in list order and takes the fill of the first that matches,
		/// skipping the rest. Points that no condition matches get no entry, so they fall back to
		/// explicit point fills or MarkerFill.
		/// </summary>
		internal void CheckMarkerConditions(MarkerType defaultMarkerType)
		{
			// Cleared before the count check, so once every condition is removed, the next call
			// also removes the old fills.
			markerConditionBackgroundMap.Clear();
			if (markerConditionList.Count > 0)
			{
				MarkerType useType = this.MarkerType;
				if (useType == MarkerType.CurChartType)
				{
					// Conditions never see CurChartType; they receive the caller's default marker
					// type instead.
					useType = defaultMarkerType;
				}
				for (Int32 i = 0; i < maxDataPoints; i++)
				{
					foreach (IMarkerCondition c in markerConditionList)
					{
						if (c.CheckCondition(series, i, useType))
						{
							this.SetMarkerConditionFill(i, c.MarkerFill);
							break;
						}
					}
				}
			}
		}

		/// <summary>
		/// Same scheme as CheckMarkerConditions for lines: cleared first, then each point takes the
		/// Line of the first matching condition. Conditions receive no marker type here.
		/// </summary>
		internal void CheckLineConditions()
		{
			lineConditionLineMap.Clear();
			if (lineConditionList.Count > 0)
			{
				for (Int32 i = 0; i < maxDataPoints; i++)
				{
					foreach (ILineCondition c in lineConditionList)
					{
						if (c.CheckCondition(series, i))
						{
							this.SetLineCondition(i, c.Line);
							break;
						}
					}
				}
			}
		}
		#endregion

		/// <summary>
		/// Looks elements up by name, so order does not matter and absent elements leave current
		/// values alone. Values pass through the public setters, so clamps apply and MarkerType,
		/// read first, runs its reconciliation. Trends are added through AddTrend on top of any
		/// already present, and an exception stops reading silently while keeping what was applied
		/// before it.
		/// </summary>
		protected override void ReadFromXmlNode(System.Xml.XmlNode node, TemplateFlags flags)
		{
			try
			{
				if (XmlHelper.DoesElementExist(node, "markerType")) MarkerType = (MarkerType) Enum.Parse(typeof(MarkerType), XmlHelper.ReadElementString(node, "markerType"), true);
				if (XmlHelper.DoesElementExist(node, "mapToXPrime")) MapToXPrime = XmlHelper.ReadElementBoolean(node, "mapToXPrime");
				if (XmlHelper.DoesElementExist(node, "mapToYPrime")) MapToYPrime = XmlHelper.ReadElementBoolean(node, "mapToYPrime");
				if (XmlHelper.DoesElementExist(node, "radarFillEnabled")) RadarFillEnabled = XmlHelper.ReadElementBoolean(node, "radarFillEnabled");
				if (XmlHelper.DoesElementExist(node, "displayInLegend")) DisplayInLegend = XmlHelper.ReadElementBoolean(node, "displayInLegend");
				if (XmlHelper.DoesElementExist(node, "markerOutlineEnabled")) MarkerOutlineEnabled = XmlHelper.ReadElementBoolean(node, "markerOutlineEnabled");
				if (XmlHelper.DoesElementExist(node, "markerLabelGap")) MarkerLabelGap = XmlHelper.ReadElementInt(node, "markerLabelGap");
				if (XmlHelper.DoesElementExist(node, "markerLabelsOn")) MarkerLabelsOn = XmlHelper.ReadElementBoolean(node, "markerLabelsOn");
				if (XmlHelper.DoesElementExist(node, "colorCloseHigher")) ColorCloseHigher = XmlHelper.ReadElementColor(node, "colorCloseHigher");
				if (XmlHelper.DoesElementExist(node, "colorCloseLower")) ColorCloseLower = XmlHelper.ReadElementColor(node, "colorCloseLower");
				if (XmlHelper.DoesElementExist(node, "tickWidthHigh")) TickWidthHigh = XmlHelper.ReadElementInt(node, "tickWidthHigh");
				if (XmlHelper.DoesElementExist(node, "tickWidthLow")) TickWidthLow = XmlHelper.ReadElementInt(node, "tickWidthLow");
				if (XmlHelper.DoesElementExist(node, "tickWidthOpen")) TickWidthOpen = XmlHelper.ReadElementInt(node, "tickWidthOpen");
				if (XmlHelper.DoesElementExist(node, "tickWidthClose")) TickWidthClose = XmlHelper.ReadElementInt(node, "tickWidthClose");
				if (XmlHelper.DoesElementExist(node, "candleStickBoxWidth")) CandleStickBoxWidth = XmlHelper.ReadElementInt(node, "candleStickBoxWidth");
				if (XmlHelper.DoesElementExist(node, "symbolsOn")) SymbolsOn = XmlHelper.ReadElementBoolean(node, "symbolsOn");
				if (XmlHelper.DoesElementExist(node, "linesOn")) LinesOn = XmlHelper.ReadElementBoolean(node, "linesOn");
				if (XmlHelper.DoesElementExist(node, "sticksOn")) SticksOn = XmlHelper.ReadElementBoolean(node, "sticksOn");
				// Skipped when flags.IgnoreSeriesName is set, matching WriteToXmlNode, so a
				// template can carry styling without renaming the series.
				if (!flags.IgnoreSeriesName && XmlHelper.DoesElementExist(node, "seriesName")) SeriesName = XmlHelper.ReadElementString(node, "seriesName");
				if (XmlHelper.DoesElementExist(node, "pieSize")) PieSize = XmlHelper.ReadElementInt(node, "pieSize");
				if (XmlHelper.DoesElementExist(node, "doughnutThickness")) DoughnutThickness = XmlHelper.ReadElementInt(node, "doughnutThickness");
				if (XmlHelper.DoesElementExist(node, "pieExplodePercent")) PieExplodePercent = XmlHelper.ReadElementInt(node, "pieExplodePercent");
				if (XmlHelper.DoesElementExist(node, "pieSmartLabelMinFontSize")) PieSmartLabelMinFontSize = XmlHelper.ReadElementSingle(node, "pieSmartLabelMinFontSize");
				if (XmlHelper.DoesElementExist(node, "pieSmartLabelOffset")) PieSmartLabelOffset = XmlHelper.ReadElementInt(node, "pieSmartLabelOffset");
				if (XmlHelper.DoesElementExist(node, "pieLabelLineLength")) PieLabelLineLength = XmlHelper.ReadElementInt(node, "pieLabelLineLength");
				if (XmlHelper.DoesElementExist(node, "pieLabelThreshold")) PieLabelThreshold = XmlHelper.ReadElementInt(node, "pieLabelThreshold");
				if (XmlHelper.DoesElementExist(node, "pieUnits")) PieUnits = (PieUnits)Enum.Parse(typeof(PieUnits), XmlHelper.ReadElementString(node, "pieUnits"), true);
				if (XmlHelper.DoesElementExist(node, "pieLabelLocation")) PieLabelLocation = (PieLabelLocation)Enum.Parse(typeof(PieLabelLocation), XmlHelper.ReadElementString(node, "pieLabelLocation"), true);
				if (XmlHelper.DoesElementExist(node, "pie3DRotation")) Pie3DRotation = XmlHelper.ReadElementInt(node, "pie3DRotation");
				if (XmlHelper.DoesElementExist(node, "pie3DThickness")) Pie3DThickness = XmlHelper.ReadElementInt(node, "pie3DThickness");
				if (XmlHelper.DoesElementExist(node, "pieSmartLabelMidPoint")) PieSmartLabelMidPoint = XmlHelper.ReadElementInt(node, "pieSmartLabelMidPoint");

				// Nested objects read their own child nodes in place, keeping the subscribed
				// instances instead of replacing them.
				if (XmlHelper.DoesElementExist(node, "markerOutline")) MarkerOutline.ReadProperties(XmlHelper.GetChildNode(node, "markerOutline"), flags);
				if (XmlHelper.DoesElementExist(node, "markerLine")) MarkerLine.ReadProperties(XmlHelper.GetChildNode(node, "markerLine"), flags);
				if (XmlHelper.DoesElementExist(node, "markerFill")) MarkerFill.ReadProperties(XmlHelper.GetChildNode(node, "markerFill"), flags);
				if (XmlHelper.DoesElementExist(node, "ganttCompletionFill")) GanttCompletionFill.ReadProperties(XmlHelper.GetChildNode(node, "ganttCompletionFill"), flags);
				if (XmlHelper.DoesElementExist(node, "markerLableProperties")) MarkerLabelProperties.ReadProperties(XmlHelper.GetChildNode(node, "markerLableProperties"), flags);
				if (XmlHelper.DoesElementExist(node, "symbol")) Symbol.ReadProperties(XmlHelper.GetChildNode(node, "symbol"), flags);
				if (XmlHelper.DoesElementExist(node, "pieLabelLine")) PieLabelLine.ReadProperties(XmlHelper.GetChildNode(node, "pieLabelLine"), flags);

				if (!flags.IgnoreTrends)
				{
					XmlNode nodeList = XmlHelper.GetChildNode(node, "trends");
					if (nodeList != null)
					{
						XmlNodeList trendNodes = nodeList.SelectNodes("trend");
						for (int i = 0; i < trendNodes.Count; i++)
						{
							XmlNode trend = trendNodes[i];
							// CreateTrendFromXML may return null, and that node is then skipped;
							// accepted trends get their back-reference through AddTrend.
							TrendBase tBase = TrendBase.CreateTrendFromXML(trend, flags);
							if (tBase != null)
							{
								AddTrend(tBase);
							}
						}
					}
				}
			}
			catch(Exception)
			{
			}
		}

		/// <summary>
		/// Returns the name of the series drawing.
		/// </summary>
		/// <returns></returns>
		public override string ToString()
		{
			// Returns SeriesName, so the fallback to the Series' own name applies here too.
			return SeriesName;
		}
	}
}

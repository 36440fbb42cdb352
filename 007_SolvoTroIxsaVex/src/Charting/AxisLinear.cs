/*
 * Holds the settings of a linear chart axis, works out its value range from series data, and turns
 * that range into placement rules for ticks, labels and grid lines. Setters that change the range
 * raise a layout recalculation, while those that only change drawing raise a change event.
 * ReconcileAxisToData fills the calculated min, max and data point count through the chart type
 * helper. GetDecorRules and GetZeroValue read the separate active min and max instead. Settings
 * round-trip through two XML forms: a sequential writer and reader pair in fixed element order,
 * and a DOM pair where each element is optional.
 */
using System;
using System.ComponentModel;
using System.Xml;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// Linear axis implementation.
	/// </summary>
	[TypeConverter(typeof(AxisConverter))]
	[Description("Expand to see Axis properties")]
	[Browsable(true)]
	public class AxisLinear : AxisBase
	{
		//properties
		internal AxisScaleType axisScale = AxisScaleType.AutoRound;
		internal double userMinValue = 0;
		internal double userMaxValue = 0;
		/// <summary>
		/// Zero means no fixed interval; GetDecorRules draws nothing unless a tick count or log
		/// mode supplies one.
		/// </summary>
		internal double majorTickInterval = 0;
		/// <summary>
		/// When non-zero this overrides majorTickInterval in GetDecorRules, which then uses the
		/// active span divided by the count.
		/// </summary>
		internal int propMajorTickCount = 0;
		internal int minorTicks = 0;
		internal TickMode tickMode = TickMode.OnStartAtZero;
		internal int tickSize = 4;
		internal bool isGapAligned = false;

		//calculated fields
		internal double minAxisValueCalculated = 0;
		/// <summary>
		/// The calculated pair and totalDataPoints are reset and refilled by each
		/// ReconcileAxisToData call.
		/// </summary>
		internal double maxAxisValueCalculated = 0;
		internal int totalDataPoints=0;
        /// <summary>
        /// GetDecorRules and GetZeroValue read this active pair, not the calculated pair, so ticks
        /// follow whatever range was last made active.
        /// </summary>
        internal double activeMinValue = 0;
        internal double activeMaxValue = 0;

		[DefaultValue(AxisScaleType.AutoRound)]
		[NotifyParentProperty(true)]
		[Description("Determines where/how the axis obtains the value range for the axis.")]
		public AxisScaleType AxisScale
		{
			get { return axisScale; }

			// Changing the scale type can change the range, so a full layout recalculation is
			// requested rather than just a redraw.
			set 
			{ 
				axisScale = value;
				FireRecalcLayoutEvent();
			}
		}

		[NotifyParentProperty(true)]
		[Description("User defined minimum axis value.")]
		[DefaultValue(0d)]
		public double MinAxisValueUser
		{
			get {return userMinValue;  }

			set 
			{ 
				userMinValue = value;
				FireRecalcLayoutEvent();
			}
		}

		[NotifyParentProperty(true)]
		[Description("User defined maximum axis value.")]
		[DefaultValue(0d)]
		public double MaxAxisValueUser
		{
			get {return userMaxValue;  }

			set 
			{ 
				userMaxValue = value;
				FireRecalcLayoutEvent();
			}
		}

		[DefaultValue(0d)]
		[NotifyParentProperty(true)]
		[Description("Defines the interval between major tick marks.")]
		public double MajorTickInterval
		{
			get {return majorTickInterval;  }

			set 
			{ 
				// Negative intervals are stored as 0, which GetDecorRules treats as no interval.
				if (0 > value)
				{
					value = 0;
				}
				majorTickInterval = value;
				FireRecalcLayoutEvent();
			}
		}

		[DefaultValue(0)]
		[NotifyParentProperty(true)]
		[Description("Defines the total number of major ticks to display.")]
		public int MajorTickCount
		{
			get {return propMajorTickCount;  }

			set 
			{ 
				// Negative counts are stored as 0, so the count then no longer overrides the
				// interval.
				if (0 > value)
				{
					value = 0;
				}
				propMajorTickCount = value;
				FireRecalcLayoutEvent();
			}
		}
		
		[NotifyParentProperty(true)]
		[DefaultValue(0)]
		[Description("Defines the number of minor ticks to display between each major tick.")]
		public virtual int MinorTicks
		{
			get {return minorTicks;  }

			// No range check is made, and only a change event is raised because minor ticks do not
			// alter the range.
			set 
			{ 
				minorTicks = value;
				FireChangedEvent();
			}
		}

		[NotifyParentProperty(true)]
		[DefaultValue(TickMode.OnStartAtZero)]
		[Description("Turns tick marks on and off.")]
		public TickMode TickMode
		{
			get {return tickMode;  }

			set 
			{ 
				tickMode = value;
				FireChangedEvent();
			}
		}

		[NotifyParentProperty(true)]
		[DefaultValue(4)]
		[Description("Defines the size of the tick marks.")]
		public virtual int TickSize
		{
			get {return tickSize;  }

			set 
			{ 
				tickSize = value;
				FireChangedEvent();
			}
		}

		[Description("Determines whether the axis is gap aligned. Only valid for category based axis.")]
		[DefaultValue(false)]
		[NotifyParentProperty(true)]
		public bool IsGapAligned
		{
			get
			{
				return isGapAligned;
			}
			set
			{
				// The flag is stored in any mode, but ReconcileAxisToData, IsLabelGapAligned and
				// GetDecorRules each act on it only in Integer mode.
				isGapAligned = value;
				FireRecalcLayoutEvent();
			}
		}
        public AxisLinear():base()
        {
        }

		public int GetTotalDataPoints()
		{
			return totalDataPoints;
		}

        public double GetActiveMinValue()
        {
            return activeMinValue;
        }

        public double GetActiveMaxValue()
        {
            return activeMaxValue;
        }

        public double GetCalculatedMinValue()
        {
            return minAxisValueCalculated;
        }

        public double GetCalculatedMaxValue()
        {
            return maxAxisValueCalculated;
        }

		/// <summary>
		/// Returns the baseline value for the axis: 0 for most modes, but the active minimum for
		/// log and date axes, where zero is not a usable point on the scale.
		/// </summary>
		internal double GetZeroValue()
		{
			double zeroValue = 0;
            if ((this.AxisMode == AxisMode.ValueLog) ||
                (this.AxisMode == AxisMode.Date))
            {
                zeroValue = this.GetActiveMinValue();
            }
			return zeroValue;
		}

		/// <summary>
		/// Every series is accepted by this axis type.
		/// </summary>
		public override bool DoesSeriesBelongToAxis(SeriesDrawing seriesDrawing)
		{
			return true;
		}


        
        public override void ReconcileAxisToData(SeriesDrawingCollection seriesDrawingList, ChartTypeBase chartTypeHelper, 
                                                 int startDataPoint, int endDataPoint)
        {
            try
            {
                // Results from any previous reconcile are cleared first, so a failure part way
                // leaves zeros rather than stale values.
                this.minAxisValueCalculated = 0;
                this.maxAxisValueCalculated = 0;
                this.totalDataPoints = 0;

                double minAxisValueActual = 0;
                double maxAxisValueActual = 0;
                int totalDataPointsActual = 0;

                chartTypeHelper.GetAxisData(this, seriesDrawingList, startDataPoint, endDataPoint, 
                                            out minAxisValueActual, out maxAxisValueActual, out totalDataPointsActual);

                this.totalDataPoints = totalDataPointsActual;
                // In Integer mode the range comes from data point positions returned by
                // CalcDataPointRange, and the value range from GetAxisData is not used.
                if (this.AxisMode == AxisMode.Integer)
                {
                    int minInt = 0;
                    int maxInt = 0;
                    int totalCalc = 0;
                    chartTypeHelper.CalcDataPointRange(startDataPoint, endDataPoint, totalDataPoints, out minInt, out maxInt, out totalCalc);
                    this.minAxisValueCalculated = minInt;

                    // Gap alignment adds one slot past the last point, so points 0 to 4 give a
                    // range of 0 to 5 and each point owns a full slot.
                    if ((this.IsGapAligned) && (this.AxisMode == AxisMode.Integer))
                    {
                        this.maxAxisValueCalculated = maxInt + 1;
                    }
                    else if (chartTypeHelper.DoesContainSideBySideBars(this, seriesDrawingList))
                    {
                        // Side-by-side bars get half a slot of padding at each end, so points 0 to
                        // 4 give a range of -0.5 to 4.5 and the outer bars are not clipped.
                        this.minAxisValueCalculated -= .5;
                        this.maxAxisValueCalculated = maxInt + .5;
                    }
                    else
                    {
                        this.maxAxisValueCalculated = maxInt;
                    }
                }
                else
                {
                    // Other modes use the data values directly as the range.
                    this.maxAxisValueCalculated = maxAxisValueActual;
                    this.minAxisValueCalculated = minAxisValueActual;
                }

                // With no data the count becomes 10 and the maximum 10, while the minimum keeps
                // its computed value, so an empty chart still has a scale.
                if (totalDataPointsActual == 0)
                {
                    this.totalDataPoints = 10;
                    this.maxAxisValueCalculated = 10;  //without data, still put a minimum scale on the axis
                }

                // A zero-width range is widened by one, so a single value of 5 gives 5 to 6 and
                // later divisions by the span are not by zero.
                if (this.maxAxisValueCalculated == this.minAxisValueCalculated)
                {
                    this.maxAxisValueCalculated += 1;  //give us at least a little scale
                }
            }
            catch (Exception)
            {
            }
        }

		protected override bool IsLabelGapAligned()
		{
			bool gapAligned = IsGapAligned;
			if (this.AxisMode != AxisMode.Integer)
			{
				gapAligned = false;
			}
			return gapAligned;
		}

		/// <summary>
		/// Writes the elements in a fixed order that SerializeFromElement must read back in the
		/// same order, because the sequential reader expects each named element next.
		/// </summary>
		protected override void SerializeToElement(XmlTextWriter writer, TemplateFlags flags)
		{
			try
			{
				base.SerializeToElement (writer, flags);

				writer.WriteElementString ("axisScale",AxisScale.ToString());
				writer.WriteElementString ("minAxisValueUser",MinAxisValueUser.ToString());
				writer.WriteElementString ("maxAxisValueUser",MaxAxisValueUser.ToString());
				writer.WriteElementString ("majorTickInterval",MajorTickInterval.ToString());
				writer.WriteElementString ("majorTickCount",MajorTickCount.ToString());
				writer.WriteElementString ("minorTicks",MinorTicks.ToString());
				writer.WriteElementString ("tickMode",TickMode.ToString());
				writer.WriteElementString ("tickSize",TickSize.ToString());
				writer.WriteElementString ("isGapAligned",IsGapAligned.ToString());
			}
			catch(Exception)
			{
				// A failure is logged and any elements already written stay in the output.
				AxisException.LogToEventLog("Can not serialize linear axis");
			}
		}

		protected override void SerializeFromElement(XmlTextReader reader, TemplateFlags flags)
		{
			try
			{
				base.SerializeFromElement (reader, flags);

				// Values go through the property setters, so clamping applies and each one raises
				// its event; an exception stops reading, keeps earlier values and is swallowed.
				this.AxisScale = (AxisScaleType)Enum.Parse(typeof(AxisScaleType),reader.ReadElementString ("axisScale"),true);
				this.MinAxisValueUser = Convert.ToDouble(reader.ReadElementString ("minAxisValueUser"));
				this.MaxAxisValueUser = Convert.ToDouble(reader.ReadElementString ("maxAxisValueUser"));
				this.MajorTickInterval = Convert.ToDouble(reader.ReadElementString ("majorTickInterval"));
				this.MajorTickCount= Convert.ToInt32(reader.ReadElementString ("majorTickCount"));
				this.MinorTicks = Convert.ToInt32(reader.ReadElementString ("minorTicks"));
				this.TickMode =(TickMode) Enum.Parse(typeof(TickMode),reader.ReadElementString ("tickMode"),true);
				this.TickSize =Convert.ToInt32(reader.ReadElementString ("tickSize"));
				this.IsGapAligned =Convert.ToBoolean(reader.ReadElementString ("isGapAligned"));
				
			}
			catch(Exception)
			{
			}
		}

		/// <summary>
		/// Each element is skipped when IgnoreDefaultValue says so for the given flags, except
		/// majorTickInterval, which is always written.
		/// </summary>
		protected override void WriteToXmlNode(XmlDocument doc, TemplateFlags flags, XmlElement element)
		{
			try
			{
				base.WriteToXmlNode(doc,flags,element);
				
				if (!XmlHelper.IgnoreDefaultValue(flags, this, "AxisScale"))
				{
					XmlHelper.WriteElementString(doc,element,"axisScale",AxisScale.ToString());
				}
				if (!XmlHelper.IgnoreDefaultValue(flags, this, "TickMode"))
				{
					XmlHelper.WriteElementString(doc,element,"tickMode",TickMode.ToString());
				}
                if (!XmlHelper.IgnoreDefaultValue(flags, this, "MinAxisValueUser"))
                {
                    XmlHelper.WriteElementString(doc, element, "minAxisValueUser", MinAxisValueUser.ToString());
                }
                if (!XmlHelper.IgnoreDefaultValue(flags, this, "MaxAxisValueUser"))
                {
                    XmlHelper.WriteElementString(doc, element, "maxAxisValueUser", MaxAxisValueUser.ToString());
                }
                XmlHelper.WriteElementString(doc, element, "majorTickInterval", MajorTickInterval.ToString());
                if (!XmlHelper.IgnoreDefaultValue(flags, this, "MajorTickCount"))
                {
                    XmlHelper.WriteElementString(doc, element, "majorTickCount", MajorTickCount.ToString());
                }
                if (!XmlHelper.IgnoreDefaultValue(flags, this, "MinorTicks"))
                {
                    XmlHelper.WriteElementString(doc, element, "minorTicks", MinorTicks.ToString());
                }
                if (!XmlHelper.IgnoreDefaultValue(flags, this, "TickSize"))
                {
                    XmlHelper.WriteElementString(doc, element, "tickSize", TickSize.ToString());
                }
                if (!XmlHelper.IgnoreDefaultValue(flags, this, "IsGapAligned"))
                {
                    XmlHelper.WriteElementString(doc, element, "isGapAligned", IsGapAligned.ToString());
                }
			}
			catch(Exception)
			{
				AxisException.LogToEventLog("Can not serialize linear axis");
			}
		}

		/// <summary>
		/// Elements are found by name, so order does not matter here, and any missing element
		/// leaves the current value unchanged.
		/// </summary>
		protected override void ReadFromXmlNode(XmlNode node, TemplateFlags flags)
		{
			try
			{
				base.ReadFromXmlNode (node, flags);

				if (XmlHelper.DoesElementExist(node, "axisScale"))
				{
					this.AxisScale = (AxisScaleType)Enum.Parse(typeof(AxisScaleType),XmlHelper.ReadElementString (node,"axisScale"),true);
				}
				if (XmlHelper.DoesElementExist(node, "tickMode"))
				{
					this.TickMode =(TickMode) Enum.Parse(typeof(TickMode),XmlHelper.ReadElementString (node,"tickMode"),true);
				}
				if (XmlHelper.DoesElementExist(node, "minAxisValueUser"))
				{
					this.MinAxisValueUser = XmlHelper.ReadElementDouble(node,"minAxisValueUser");
				}
				if (XmlHelper.DoesElementExist(node, "maxAxisValueUser"))
				{
					this.MaxAxisValueUser = XmlHelper.ReadElementDouble(node,"maxAxisValueUser");
				}
				if (XmlHelper.DoesElementExist(node, "majorTickInterval"))
				{
					this.MajorTickInterval = XmlHelper.ReadElementDouble(node,"majorTickInterval");
				}
				if (XmlHelper.DoesElementExist(node, "majorTickCount"))
				{
					this.MajorTickCount= XmlHelper.ReadElementInt(node,"majorTickCount");
				}
				if (XmlHelper.DoesElementExist(node, "minorTicks"))
				{
					this.MinorTicks = XmlHelper.ReadElementInt(node,"minorTicks");
				}
				if (XmlHelper.DoesElementExist(node, "tickSize"))
				{
					this.TickSize =XmlHelper.ReadElementInt(node,"tickSize");
				}
				if (XmlHelper.DoesElementExist(node, "isGapAligned"))
				{
					this.IsGapAligned =XmlHelper.ReadElementBoolean(node,"isGapAligned");
				}
			}
			catch(Exception)
			{
			}
		}

        /// <summary>
        /// Builds the placement rules for one kind of decoration, starting from a rule set that
        /// draws nothing and returning it early whenever decoration is off or impossible.
        /// </summary>
        internal AxisDecorRules GetDecorRules(DecorType decorType)
        {
            AxisDecorRules decorRules = new AxisDecorRules(false, false, 0, 0, 0, 0);   //factory default is to not draw labels, gridlines, etc.
            if ((decorType == DecorType.Axis) || (decorType == DecorType.Label))
            {
                // Tick mode Off hides both the axis ticks and the labels, but not grid lines,
                // which have their own switch.
                if (this.TickMode == TickMode.Off)
                {
                    return decorRules;
                }
            }
            if ((decorType == DecorType.GridLine) && (GridLinesOn == false))
            {
                return decorRules;
            }

            double dataPointMin = this.GetActiveMinValue();
            double dataPointMax = this.GetActiveMaxValue();

            // Interval priority: the user interval, cleared to 0 in Date mode, replaced by span
            // over count when a count is set, and fixed at 10 in log mode; active 0 to 100 with a
            // count of 4 gives 25.
            double tickInterval = this.MajorTickInterval;
            if (AxisMode.Date == this.AxisMode)
            {
                tickInterval = 0;
            }
            if (this.MajorTickCount != 0)
            {
                tickInterval = (dataPointMax - dataPointMin) / this.MajorTickCount;
            }
            if (this.AxisMode == AxisMode.ValueLog)
            {
                tickInterval = 10;
            }

            if (tickInterval == 0)        //with no tick marks, we can't draw lines or labels
            {
                return decorRules;
            }

            // More than 500 ticks falls back to a tenth of the span, so 0 to 1000 with interval 1
            // gives 1000 ticks and becomes interval 100.
            long totalTicks = (long)((dataPointMax - dataPointMin) / tickInterval);
            if (totalTicks > 500)
            {
                tickInterval = (dataPointMax - dataPointMin) / 10;          //just use some nice, safe small number
            }

            double valueFirstDataPoint = 0;
            // The first tick is either the minimum itself or the minimum rounded up to the next
            // multiple of the interval.
            if (ShouldStartAtMinValue(this))
            {
                valueFirstDataPoint = dataPointMin;
            }
            else
            {
                // IEEERemainder rounds the quotient to the nearest integer, so the remainder can
                // be negative: min 12, interval 5 gives 2 and a start of 15, while min 3, interval
                // 5 gives -2 and a start of 5.
                double remainder = Math.IEEERemainder(dataPointMin, tickInterval);
                if (remainder == 0)
                {
                    valueFirstDataPoint = dataPointMin; //the minimum already lines up with a tick
                }
                else if (remainder > 0)
                {
                    valueFirstDataPoint = dataPointMin + tickInterval - remainder;
                }
                else     // < 0
                {
                    valueFirstDataPoint = dataPointMin - remainder;
                }
            }
            // Log axes always start at the minimum, overriding the rounding above.
            if (this.AxisMode == AxisMode.ValueLog)
            {
                valueFirstDataPoint = dataPointMin;
            }

            decorRules.DoDecor   = true;     //everything is setup, we will decor this axis

            decorRules.IsLog = (this.AxisMode == AxisMode.ValueLog);
            decorRules.FirstDataPoint = valueFirstDataPoint;
            // FirstDataPoint keeps the unshifted start, while First may be moved for labels below.
            decorRules.First = valueFirstDataPoint;
            decorRules.Interval = tickInterval;
            decorRules.Cutoff   = dataPointMax;
            if ((decorType==DecorType.Label) && (this.isGapAligned) && (this.AxisMode == AxisMode.Integer))
            {
                // Gap-aligned integer labels move half an interval so they sit mid-slot, so a
                // start of 0 with interval 1 puts labels at 0.5, 1.5 and so on.
                decorRules.First += decorRules.Interval/2;
            }
            

            // A start beyond the maximum means no tick falls in range, so a rule set that draws
            // nothing is returned.
            if (decorRules.First > decorRules.Cutoff)
            {
                decorRules = new AxisDecorRules(false, false, 0, 0, 0, 0);  //nothing falls within the range, so draw nothing
            }
            return decorRules;
        }


        /// <summary>
        /// Returns true when the tick mode asks to start at the minimum or the scale is AutoRound
        /// or SmartScaling; any other scale and tick mode pair gets a start rounded to the
        /// interval.
        /// </summary>
        internal static bool ShouldStartAtMinValue(AxisLinear axis)
        {
            if (TickMode.OnStartAtMinValue == axis.TickMode)
            {
                return true;
            }
            else if ((AxisScaleType.AutoRound == axis.AxisScale) ||
                (AxisScaleType.SmartScaling == axis.AxisScale))
            {
                return true;
            }
            return false;
        }


	}
}

/*
 * Maps chart values onto a radar (polar) chart: each data point index becomes a spoke angle around
 * a centre point, and each Y value becomes a distance out along that spoke. ReconcileAxisToData
 * first records the data minimum, maximum and point count, and the count becomes the spoke total.
 * PrepareAxisCoordinateSystem then fixes the centre and radius from the plot rectangle, chooses
 * the active value range by AxisScale, and derives the value-to-radius ratio, the tick span and
 * the spoke angles. TransformPoint, TransformRadialPoint and CalculateSpokeAngle read that shared
 * state, so they give meaningful results only after both preparation calls. GenerateDrawingObjects
 * passes the prepared axis to a grid and an axis visual, and the XML methods persist the settable
 * properties.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.Design;
using System.Drawing;
using System.Drawing.Design;
using System.Windows.Forms;
using System.Xml;
using SolvoTro.IxsaVex.SeriesData;
using SolvoTro.IxsaVex.Internals.VisualObjects;

namespace SolvoTro.IxsaVex.Charting
{
	[TypeConverter(typeof(SolvoTro.IxsaVex.Charting.AxisConverter))]
	[DescriptionAttribute("Expand to see Axis properties")]
	[BrowsableAttribute(true)]
	public class AxisRadar : SolvoTro.IxsaVex.Charting.AxisBase
	{
		#region Fields (28) 

		/// <summary>
		/// One full turn in radians, used to wrap spoke angles and to divide the circle evenly
		/// among spokes.
		/// </summary>
		private static float circleRadians = (float) (2.0*Math.PI);
		/// <summary>
		/// The prop fields back the public properties. Each property setter stores its value and
		/// then calls FireRecalcLayoutEvent.
		/// </summary>
		private int propSpokeLabelOffset = 8;
		private bool propReverseValues = false;
		private PolarAxisPositionType propAxisPosition = PolarAxisPositionType.Top;
		private AxisScaleType propAxisScale = AxisScaleType.ZeroOrigin;
		private double propUserMinValue = 0.0;
		private double propUserMaxValue = 0.0;
		private double propMajorTickInterval = 0.0;
		internal int propMajorTickCount = 5; // default to 5
		private int propMinorTicks = 0;
		private TickDrawStyle propTickDrawStyle = TickDrawStyle.ThroughAxis;
		private TickMode propTickMode = TickMode.OnStartAtMinValue;
		private GridLineType propGridLineType = GridLineType.Circle;
		private int propTickSize = 4;
		private float propIntervalSpan = 0.0F;
		private RotationDirection propRotationDirection = RotationDirection.Clockwise;
		/// <summary>
		/// The fields from here on are layout state. ReconcileAxisToData, SetWorldExtents and
		/// PrepareAxisCoordinateSystem recompute them on each pass, and the transform methods read
		/// them.
		/// </summary>
		internal double minAxisValueCalculated;
		internal double maxAxisValueCalculated;
		/// <summary>
		/// The number of spokes, one per data point. PrepareAxisCoordinateSystem divides the full
		/// circle by it, so it must be set before that call.
		/// </summary>
		internal int spokeTotal;
		internal float spokeInterval;
		internal float spokeZeroStart;
		internal float minWorldExtent;
		internal float maxWorldExtent;
		/// <summary>
		/// Pixels per value unit on the linear scale. It is computed in
		/// PrepareAxisCoordinateSystem.
		/// </summary>
		internal float transformRatio;
		internal PointF originWorldPoint;
		/// <summary>
		/// Half the shorter side of the plot rectangle. ReverseValues measures from this value back
		/// toward the centre.
		/// </summary>
		internal float axisRadius;
		/// <summary>
		/// The value range actually drawn. It may differ from the calculated data range after
		/// scaling, log rounding or the equal-bounds adjustment.
		/// </summary>
		internal double activeMinValue;
		internal double activeMaxValue;
		#endregion Fields 

		#region Properties (15) 

		[DescriptionAttribute("Defines the offset of the spoke labels from the end of each radar spoke.")]
		[DefaultValueAttribute(8)]
		[NotifyParentPropertyAttribute(true)]
		public int SpokeLabelOffset
		{
			get{ return propSpokeLabelOffset; }
			set{ propSpokeLabelOffset = value; FireRecalcLayoutEvent();}
		}

		[DescriptionAttribute("Set to true to reverse the values on the axis.")]
		[BrowsableAttribute(true)]
		[DefaultValueAttribute(false)]
		[NotifyParentPropertyAttribute(true)]
		public bool ReverseValues
		{
			get{ return propReverseValues; }
			set{ propReverseValues = value; FireRecalcLayoutEvent();}
		}

		[DescriptionAttribute("Defines the ending position of the radar axis.")]
		[BrowsableAttribute(true)]
		[DefaultValueAttribute(PolarAxisPositionType.Top)]
		[NotifyParentPropertyAttribute(true)]
		public PolarAxisPositionType AxisPosition
		{
			get{ return propAxisPosition; }
			set{ propAxisPosition = value; FireRecalcLayoutEvent();}
		}

		[DescriptionAttribute("Determines where/how the axis obtains the value range for the axis.")]
		[BrowsableAttribute(true)]
		[DefaultValueAttribute(AxisScaleType.ZeroOrigin)]
		[NotifyParentPropertyAttribute(true)]
		public AxisScaleType AxisScale
		{
			get{ return propAxisScale; }
			set { propAxisScale = value; FireRecalcLayoutEvent();}
		}

		[DescriptionAttribute("User defined minimum axis value.")]
		[DefaultValueAttribute(0.0)]
		[NotifyParentPropertyAttribute(true)]
		[BrowsableAttribute(true)]
		public double MinAxisValueUser
		{
			get{ return propUserMinValue; }
			set{ propUserMinValue = value; FireRecalcLayoutEvent();}
		}

		[DescriptionAttribute("User defined maximum axis value.")]
		[BrowsableAttribute(true)]
		[DefaultValueAttribute(0.0)]
		[NotifyParentPropertyAttribute(true)]
		public double MaxAxisValueUser
		{
			get{ return propUserMaxValue; }
			set{ propUserMaxValue = value; FireRecalcLayoutEvent();}
		}

		[DescriptionAttribute("Defines the interval between major tick marks.")]
		[BrowsableAttribute(true)]
		[DefaultValueAttribute(0.0)]
		[NotifyParentPropertyAttribute(true)]
		public double MajorTickInterval
		{
			get{ return propMajorTickInterval; }
			set{ propMajorTickInterval = value; FireRecalcLayoutEvent();}
		}
			
		[DescriptionAttribute("Defines the total number of major ticks to display.")]
		[DefaultValueAttribute(5)]
		[NotifyParentPropertyAttribute(true)]
		public int MajorTickCount
		{
			// A negative count is clamped to zero. A count of zero makes the AutoRound and
			// SmartScaling paths use MajorTickInterval instead of a count.
			get{ return propMajorTickCount; }
			set
			{
				if( 0 > value)
				{
					value = 0;
				}
				propMajorTickCount = value; 
				FireRecalcLayoutEvent();
			}
		}

		[DescriptionAttribute("Defines the number of minor ticks to display between each major tick.")]
		[BrowsableAttribute(true)]
		[DefaultValueAttribute(0)]
		[NotifyParentPropertyAttribute(true)]
		public int MinorTicks
		{
			get{ return propMinorTicks; }
			set{ propMinorTicks = value; FireRecalcLayoutEvent();}
		}

		[DescriptionAttribute("Determines how the tick marks draw when turned on.")]
		[BrowsableAttribute(true)]
		[DefaultValueAttribute(TickDrawStyle.ThroughAxis)]
		[NotifyParentPropertyAttribute(true)]
		public TickDrawStyle TickDrawStyle
		{
			get{ return propTickDrawStyle; }
			set{ propTickDrawStyle = value; FireRecalcLayoutEvent();}
		}

		[DescriptionAttribute("Turns tick marks on and off.")]
		[BrowsableAttribute(true)]
		[DefaultValueAttribute(TickMode.OnStartAtMinValue)]
		[NotifyParentPropertyAttribute(true)]
		public TickMode TickMode
		{
			get{ return propTickMode; }
			set{ propTickMode = value; FireRecalcLayoutEvent();}
		}

		[DescriptionAttribute("Determines whether to draw grid lines as circles or polygons.")]
		[BrowsableAttribute(true)]
		[DefaultValueAttribute(GridLineType.Circle)]
		[NotifyParentPropertyAttribute(true)]
		public GridLineType GridLineType
		{
			get{ return propGridLineType; }
			set{ propGridLineType = value; FireRecalcLayoutEvent();}
		}

		[DescriptionAttribute("Defines the size of the tick marks.")]
		[BrowsableAttribute(true)]
		[DefaultValueAttribute(4)]
		[NotifyParentPropertyAttribute(true)]
		public int TickSize
		{
			get{ return propTickSize; }
			set{ propTickSize = value; FireRecalcLayoutEvent();}
		}

		/// <summary>
		/// Computed by CalculateIntervalSpan. The setter ignores its input, so this property is
		/// read-only in effect and is not serialized by the designer.
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[BrowsableAttribute(false)]
		public float IntervalSpan
		{
			get{ return propIntervalSpan; }
			set{}
		}

		[DescriptionAttribute("Defines which direction the radar spokes will display around the graph.")]
		[BrowsableAttribute(true)]
		[DefaultValueAttribute(RotationDirection.Clockwise)]
		[NotifyParentPropertyAttribute(true)]
		public RotationDirection RotationDirection
		{
			get{ return propRotationDirection; }
			set{ propRotationDirection = value; FireRecalcLayoutEvent();}
		}
		#endregion Properties 

		#region Methods (22) 

		public override SeriesComponent GetSeriesComponentType()
		{
			// This axis takes its range from the series Y values. Spokes come from the point
			// count, not from X values.
			return SeriesComponent.Y;
		}

		protected override bool IsImpliedCategoryAxis()
		{
			return true;
		}

		/// <summary>
		/// Gets a spoke angle by stepping spokeInterval from spokeZeroStart, adding for clockwise
		/// and subtracting otherwise, then wrapping once into the range 0..2π. Example: with the
		/// Top start of 1.5π and 4 spokes (interval π/2), clockwise spoke 2 gives 2.5π, which wraps
		/// to 0.5π. Counter-clockwise spoke 1 gives π.
		/// </summary>
		public float CalculateSpokeAngle(int spokeNumber)
		{
			float spokeAngle = 0.0F;
			if(RotationDirection.Clockwise == RotationDirection)
			{
				spokeAngle = spokeZeroStart + (spokeNumber*spokeInterval);
			}
			else
			{
				spokeAngle = spokeZeroStart - (spokeNumber*spokeInterval);
			}

			// Only a single wrap is applied. An exact 2π is kept as is, and since it points the
			// same way as 0, the resulting point is the same.
			if(0 > spokeAngle) 
			{
				spokeAngle = (float) (AxisRadar.circleRadians - Math.Abs(spokeAngle));
			}
			else if(spokeAngle> circleRadians)
			{
				spokeAngle = spokeAngle - circleRadians;
			}

			return spokeAngle;
		}

		/// <summary>
		/// Returns a distance from the centre, not a screen coordinate. On a log axis
		/// propIntervalSpan is the pixels per decade. Example: range 1..1000 on radius 90 gives 30
		/// per decade, so 100 maps to 2×30 = 60. On a linear axis the distance is the offset from
		/// the minimum times transformRatio.
		/// </summary>
		public override float TransformPoint(double val)
		{
			float pt = 0.0F;
			if(AxisMode.ValueLog == AxisMode)
			{
				pt = (float) ((Math.Log10(val)-Math.Log10(activeMinValue))*propIntervalSpan);
			}
			else
			{
				pt = (float) ((val - activeMinValue)*transformRatio);
			}

			// Reversal mirrors the distance within the radius, so the minimum value lands at the
			// rim and the maximum at the centre.
			if(ReverseValues)
			{
				return axisRadius-pt;
			}

			return pt;			
		}

		/// <summary>
		/// The inverse of the linear mapping only. It does not account for log mode or
		/// ReverseValues.
		/// </summary>
		public double TransformToValue(double radius)
		{
			double pt = activeMinValue + radius/transformRatio;
			return pt;
		}

		/// <summary>
		/// Converts polar to screen coordinates around the centre. Screen Y grows downward, so an
		/// angle of 1.5π (sin = -1) puts the point above the centre, and adding angle turns
		/// clockwise on screen.
		/// </summary>
		public PointF TransformRadialPoint(int spokeNumber, double yValue)
		{
			float spokeAngle = CalculateSpokeAngle(spokeNumber);
			float radiusPoint = this.TransformPoint(yValue);

			float x = (float) (radiusPoint*Math.Cos(spokeAngle));
			float y = (float) (radiusPoint*Math.Sin(spokeAngle));
			x = x+originWorldPoint.X;
			y = y+originWorldPoint.Y;
			return new PointF(x, y);
		}

		public override void GenerateDrawingObjects(ArrayList visualGridObjList, ArrayList visualAxisList, Hashtable axisMap)
		{
			try
			{
				// The grid is inserted at the front of the grid list, while the axis visual is
				// appended. Both receive the axis and the centre point computed by
				// SetWorldExtents.
				GridRadar grid = new GridRadar(this, originWorldPoint);
				visualGridObjList.Insert(0, grid);

				PointF orgin = new PointF(originWorldPoint.X, originWorldPoint.Y);
				AxisVisual2DRadar aviz = new AxisVisual2DRadar(this, orgin) ;
				visualAxisList.Add(aviz);
			}
			catch(Exception exc1)
			{}
		}


		public override AxisTypes GetAxisType()
		{
			return AxisTypes.Radar;
		}

		public float GetMaxWorldExtent()
		{
			return maxWorldExtent;
		}

		public float GetMinWorldExtent()
		{
			return minWorldExtent;
		}

		public double GetActiveMinValue()
		{
			return activeMinValue;
		}

		public double GetActiveMaxValue()
		{
			return activeMaxValue;
		}

		/// <summary>
		/// Collects the data minimum, maximum and point count through the chart type helper's out
		/// parameters. The fields are reset first, so if the helper throws they stay at zero.
		/// </summary>
		public override void ReconcileAxisToData(SeriesDrawingCollection seriesDrawingList, 
			ChartTypeBase chartTypeHelper, int startDataPoint, int endDataPoint)
		{
			try
			{
				minAxisValueCalculated = 0.0;
				maxAxisValueCalculated = 0.0;
				spokeTotal = 0;

				double minVal = 0.0;
				double maxVal = 0.0;
				int totalPoints = 0;
				chartTypeHelper.GetAxisData(this, seriesDrawingList, startDataPoint, 
					endDataPoint, out minVal, out maxVal, out totalPoints); 

				spokeTotal = totalPoints;
				maxAxisValueCalculated = maxVal;
				minAxisValueCalculated = minVal;   

				// With no data points the axis falls back to 5 spokes and a maximum of 5. The
				// minimum keeps whatever the helper returned.
				if(0 == totalPoints)
				{
					spokeTotal = 5;
					maxAxisValueCalculated = 5.0;
				}
			}
			catch(Exception exc1)
			{}
		}

		/// <summary>
		/// The steps must run in this order. Extents come first because the ratio uses the radius.
		/// The range must be final before the ratio is computed. The ratio must exist before
		/// CalculateIntervalSpan, whose linear branch calls TransformPoint.
		/// </summary>
		public override void PrepareAxisCoordinateSystem(Rectangle rect)
		{
			try
			{
				SetWorldExtents(rect);

				switch(AxisScale)
				{
					case AxisScaleType.AutoRound:
					{
						// A positive tick count takes precedence. Otherwise the range is rounded
						// to fit MajorTickInterval.
						if(MajorTickCount > 0)
						{
							AutoRoundValuesForTickCount(minAxisValueCalculated, maxAxisValueCalculated,
								MajorTickCount, out activeMinValue, out activeMaxValue);
						}
						else
						{
							AutoRoundValuesForTickInterval(minAxisValueCalculated, maxAxisValueCalculated,
								MajorTickInterval, out activeMinValue, out activeMaxValue);
						}
						break;
					}
					case AxisScaleType.SmartScaling:
					{
						if(MajorTickCount > 0)
						{
							SmartScalingValuesForTickCount(minAxisValueCalculated, maxAxisValueCalculated,
								MajorTickCount, out activeMinValue, out activeMaxValue);
						}
						else
						{
							SmartScalingValuesForTickInterval(minAxisValueCalculated, maxAxisValueCalculated,
								MajorTickInterval, out activeMinValue, out activeMaxValue);
						}
						break;
					}
					// A positive data minimum is pulled down to zero, while a zero or negative
					// minimum is kept. Example: data 3..40 gives 0..40, and data -5..40 stays
					// -5..40.
					case AxisScaleType.ZeroOrigin:
					{
						activeMaxValue = maxAxisValueCalculated;
						if(minAxisValueCalculated > 0.0)
						{
							activeMinValue = 0.0;
						}
						else
						{
							activeMinValue = minAxisValueCalculated;
						}

						break;
					}
					case AxisScaleType.UserDefined:
					{
						// User bounds are used only when the maximum is strictly greater than the
						// minimum. With the default of 0 and 0, the data range is used instead.
						if(propUserMaxValue > propUserMinValue)
						{
							activeMaxValue = propUserMaxValue;
							activeMinValue = propUserMinValue;
						}
						else
						{
							activeMaxValue = maxAxisValueCalculated;
							activeMinValue = minAxisValueCalculated;
						}

						break;
					}
					case AxisScaleType.BestFit:
					{
						activeMaxValue = maxAxisValueCalculated;
						activeMinValue = minAxisValueCalculated;
						break;
					}
				}


				// Log mode widens the range to whole powers of ten, rounding the maximum up and
				// the minimum down. Example: 3..250 becomes 1..1000. A maximum of zero or less
				// becomes 100, and a minimum of zero or less becomes 1, so Log10 always gets a
				// positive input.
				if(AxisMode.ValueLog == AxisMode)
				{
					if(0.0 >= activeMaxValue)
					{
						activeMaxValue = 100.0;
					}
					else
					{
						double logMax = Math.Log10(activeMaxValue);
						double calLogMax = Math.Ceiling(logMax);
						activeMaxValue = Math.Pow(10.0, calLogMax);
					}

					if(0.0 >= activeMinValue)
					{
						activeMinValue = 1.0;
					}
					else
					{
						double logMin = Math.Log10(activeMinValue);
						double calLogMin = Math.Floor(logMin);
						activeMinValue = Math.Pow(10.0, calLogMin);
					}
				}

				// The value-to-radius scale: world extent divided by value range. Example: radius
				// 100 and range 0..50 give a ratio of 2, so 25 maps 50 pixels out. The world
				// extents run from the origin X to origin X plus radius, so their difference is
				// the radius. If the active range is zero (equal min and max), the maximum is
				// raised by one so the ratio stays finite.
				if(activeMaxValue == activeMinValue)
				{
					activeMaxValue = activeMinValue + 1.0;
				}
				transformRatio = (maxWorldExtent-minWorldExtent)/(float)(activeMaxValue-activeMinValue);
				CalculateIntervalSpan();

				// The start angle puts spoke 0 at the chosen side of the circle. In screen
				// coordinates 1.5π points up, 0.5π down, π left and 0 right.
				switch(AxisPosition)
				{
					case PolarAxisPositionType.Top:
						spokeZeroStart = (float) (1.5*Math.PI);
						break;
					case PolarAxisPositionType.Bottom:
						spokeZeroStart = (float) (0.5*Math.PI);
						break;
					case PolarAxisPositionType.Left:
						spokeZeroStart = (float) Math.PI;
						break;
					case PolarAxisPositionType.Right:
						spokeZeroStart = 0.0F;
						break;
				}
				
				// spokeTotal comes from ReconcileAxisToData, which sets at least 5 when there are
				// no points.
				spokeInterval = circleRadians/spokeTotal;  
			}
			catch(Exception exc1)
			{}
		}

		/// <summary>
		/// The centre is the middle of the rectangle, using integer halving before the float
		/// conversion. The radius is half the shorter side, also halved as integers. Example: a
		/// rectangle at 0,0 of size 201×100 gives centre (100, 50) and radius 50. The extents are
		/// stored along X from the centre outward.
		/// </summary>
		public virtual void SetWorldExtents(Rectangle rect)
		{
			this.originWorldPoint.X = (float) (rect.X+rect.Width/2);
			this.originWorldPoint.Y = (float) (rect.Y+rect.Height/2);

			int minExtent = Math.Min(rect.Width, rect.Height);

			axisRadius = minExtent/2;
			this.minWorldExtent = originWorldPoint.X;
			this.maxWorldExtent = originWorldPoint.X + axisRadius;
		}

		/// <summary>
		/// Sets the pixel distance between major ticks. On a linear axis this is the distance for
		/// MajorTickInterval, or for one value unit when the interval is 0. Example: a ratio of 2
		/// with interval 10 gives 20, and with interval 0 gives 2. Math.Abs keeps the span positive
		/// when ReverseValues mirrors TransformPoint.
		/// </summary>
		public virtual void CalculateIntervalSpan()
		{
			// The span is reset first. In log mode TransformPoint reads this field, so log
			// transforms are valid only after this method finishes.
			propIntervalSpan = 0.0F;

			if(AxisMode.ValueLog != AxisMode)
			{
				if(0.0 == MajorTickInterval)
				{
					propIntervalSpan = (float)(Math.Abs(TransformPoint(1.0)-TransformPoint(0.0)));
					return;
				}

				propIntervalSpan = (float)(Math.Abs(TransformPoint(MajorTickInterval)-TransformPoint(0.0)));
				return;
			}

			// calculate interval span for log axis
			double logMax = Math.Log10(activeMaxValue);
			double logMin = Math.Log10(activeMinValue);
			// The number of decades, truncated to an integer. A value below 1 is forced to 1 so
			// the division below stays finite.
			int totalLogItems = (int) (logMax-logMin);
			if(1 > totalLogItems)
			{
				totalLogItems = 1;
			}

			propIntervalSpan = (maxWorldExtent-minWorldExtent)/totalLogItems;
		}

		protected override void SerializeToElement(XmlTextWriter writer, TemplateFlags flags)
		{
			try
			{
				base.SerializeToElement (writer, flags);
			}
			catch(Exception excp1)
			{}
		}

		protected override void SerializeFromElement(XmlTextReader reader, TemplateFlags flags)
		{
			try
			{
				base.SerializeFromElement (reader, flags);
			}
			catch(Exception excp1)
			{}
		}

		protected override void WriteToXmlNode(XmlDocument doc, TemplateFlags flags, System.Xml.XmlElement element)
		{
			try
			{
				// With IgnoreRadarAxis set, nothing is written, including the base class
				// properties.
				if(flags.IgnoreRadarAxis)
				{
					return;
				}

				base.WriteToXmlNode (doc, flags, element);
				// Each property is written as an element unless XmlHelper reports it should be
				// skipped as a default. The element names must match those read back in
				// ReadFromXmlNode.
				if(!XmlHelper.IgnoreDefaultValue(flags, this, "AxisPosition")) XmlHelper.WriteElementString(doc, element, "axisPosition", AxisPosition.ToString() );
				if(!XmlHelper.IgnoreDefaultValue(flags, this, "AxisScale")) XmlHelper.WriteElementString(doc, element, "axisScale", AxisScale.ToString() );
				if(!XmlHelper.IgnoreDefaultValue(flags, this, "TickDrawStyle")) XmlHelper.WriteElementString(doc, element, "tickDrawStyle", this.TickDrawStyle.ToString() );
				if(!XmlHelper.IgnoreDefaultValue(flags, this, "GridLineType")) XmlHelper.WriteElementString(doc, element, "gridLineType", this.GridLineType.ToString() );
				if(!XmlHelper.IgnoreDefaultValue(flags, this, "TickMode")) XmlHelper.WriteElementString(doc, element, "tickMode", this.TickMode.ToString() );
				if(!XmlHelper.IgnoreDefaultValue(flags, this, "MinAxisValueUser")) XmlHelper.WriteElementString(doc, element, "minAxisValueUser", MinAxisValueUser.ToString() );
				if(!XmlHelper.IgnoreDefaultValue(flags, this, "MaxAxisValueUser")) XmlHelper.WriteElementString(doc, element, "maxAxisValueUser", MaxAxisValueUser.ToString() );
				if(!XmlHelper.IgnoreDefaultValue(flags, this, "MajorTickInterval")) XmlHelper.WriteElementString(doc, element, "majorTickInterval", MajorTickInterval.ToString() );
				if(!XmlHelper.IgnoreDefaultValue(flags, this, "MajorTickCount")) XmlHelper.WriteElementString(doc, element, "majorTickCount", MajorTickCount.ToString() );
				if(!XmlHelper.IgnoreDefaultValue(flags, this, "MinorTicks")) XmlHelper.WriteElementString(doc, element, "minorTicks", MinorTicks.ToString() );
				if(!XmlHelper.IgnoreDefaultValue(flags, this, "TickSize")) XmlHelper.WriteElementString(doc, element, "tickSize", TickSize.ToString() );
				if(!XmlHelper.IgnoreDefaultValue(flags, this, "RotationDirection")) XmlHelper.WriteElementString(doc, element, "rotationDirection", this.RotationDirection.ToString() );
				if(!XmlHelper.IgnoreDefaultValue(flags, this, "ReverseValues")) XmlHelper.WriteElementString(doc, element, "reverseValues", ReverseValues.ToString() );
				if(!XmlHelper.IgnoreDefaultValue(flags, this, "SpokeLabelOffset")) XmlHelper.WriteElementString(doc, element, "spokeLabelOffset", SpokeLabelOffset.ToString() );
			}
			catch(Exception excp1)
			{}
		}

		protected override void ReadFromXmlNode(XmlNode node, TemplateFlags flags)
		{
			try
			{
				// Every element is optional, and a missing one leaves the current value unchanged.
				// Values are assigned through the properties, so the MajorTickCount clamp applies
				// and each assignment calls FireRecalcLayoutEvent. Enum names are matched
				// case-insensitively.
				if(flags.IgnoreRadarAxis)
				{
					return;
				}

				// If any parse throws, the catch ends reading at that point. Properties already
				// assigned keep their new values, and the remaining ones keep their old values.
				base.ReadFromXmlNode (node, flags);
				if(XmlHelper.DoesElementExist(node, "rotationDirection"))
				{
					this.RotationDirection = (RotationDirection) Enum.Parse(typeof(RotationDirection), XmlHelper.ReadElementString(node, "rotationDirection"), true);
				}

				if(XmlHelper.DoesElementExist(node, "axisPosition"))
				{
					AxisPosition = (PolarAxisPositionType) Enum.Parse(typeof(PolarAxisPositionType), XmlHelper.ReadElementString(node, "axisPosition"), true);
				}

				if(XmlHelper.DoesElementExist(node, "axisScale"))
				{
					AxisScale = (AxisScaleType) Enum.Parse(typeof(AxisScaleType), XmlHelper.ReadElementString(node, "axisScale"), true);
				}
				if(XmlHelper.DoesElementExist(node, "tickDrawStyle"))
				{
					this.TickDrawStyle = (TickDrawStyle) Enum.Parse(typeof(TickDrawStyle), XmlHelper.ReadElementString(node, "tickDrawStyle"), true);
				}
				if(XmlHelper.DoesElementExist(node, "gridLineType"))
				{
					this.GridLineType = (GridLineType) Enum.Parse(typeof(GridLineType), XmlHelper.ReadElementString(node, "gridLineType"), true);
				}
				if(XmlHelper.DoesElementExist(node, "tickMode"))
				{
					this.TickMode = (TickMode) Enum.Parse(typeof(TickMode), XmlHelper.ReadElementString(node, "tickMode"), true);
				}
				if(XmlHelper.DoesElementExist(node, "minAxisValueUser"))
				{
					MinAxisValueUser = XmlHelper.ReadElementDouble(node, "minAxisValueUser");
				}
				if(XmlHelper.DoesElementExist(node, "maxAxisValueUser"))
				{
					MaxAxisValueUser = XmlHelper.ReadElementDouble(node, "maxAxisValueUser");
				}
				if(XmlHelper.DoesElementExist(node, "majorTickInterval"))
				{
					MajorTickInterval = XmlHelper.ReadElementDouble(node, "majorTickInterval");
				}
				if(XmlHelper.DoesElementExist(node, "majorTickCount"))
				{
					MajorTickCount = XmlHelper.ReadElementInt(node, "majorTickCount");
				}
				if(XmlHelper.DoesElementExist(node, "minorTicks"))
				{
					MinorTicks = XmlHelper.ReadElementInt(node, "minorTicks");
				}
				if(XmlHelper.DoesElementExist(node, "tickSize"))
				{
					TickSize = XmlHelper.ReadElementInt(node, "tickSize");
				}
				if(XmlHelper.DoesElementExist(node, "reverseValues"))
				{
					ReverseValues = XmlHelper.ReadElementBoolean(node, "reverseValues");
				}
				if(XmlHelper.DoesElementExist(node, "spokeLabelOffset"))
				{
					SpokeLabelOffset = XmlHelper.ReadElementInt(node, "spokeLabelOffset");
				}
			}
			catch(Exception excp1)
			{}
		}

		public override string ToString()
		{
			return "AxisRadial";
		}

		// Internal Methods (1) 

		internal static bool ShouldStartAtMinValue(AxisRadar axis)
		{
			// Returns true when either the tick mode asks to start at the minimum or the scale is
			// AutoRound or SmartScaling. The second test can turn the result on but never off.
			bool shouldStart = false;
			if (SolvoTro.IxsaVex.Charting.TickMode.OnStartAtMinValue == axis.TickMode)
			{
				shouldStart = true;
			}
			if (AxisScaleType.AutoRound == axis.AxisScale || AxisScaleType.SmartScaling == axis.AxisScale)
			{
				shouldStart = true;
			}
			return shouldStart;
		}


		#endregion Methods 
	}
}

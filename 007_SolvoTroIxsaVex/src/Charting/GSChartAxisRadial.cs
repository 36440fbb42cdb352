using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Design;
using System.Reflection;
using System.Xml;
using SolvoTro.licensing;
using SolvoTro.IxsaVex.SeriesData;
 
namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// RadialAxis represents the axis that extends along the angular axis. The radial axis one or more interior values; intersection of series, or the radius of the series. 
	/// </summary>
	[TypeConverter(typeof(AxisConverter))]
	[Description("Expand to see Axis properties")]
	[Browsable(true)]
	public class AxisRadial : AxisBase 
	{

		/// <summary>
		/// Determines the position of the axis on the angular axis.
		/// </summary>
		/// <returns> 
		/// Returns an member of the PolarAxisPositionType enumeration.
		/// </returns> 
		[Description("Defines the ending position of the radial axis on the angular axis.")]
		[Browsable(true)]
		[DefaultValue(PolarAxisPositionType.Right)]
		[NotifyParentProperty(true)]
		public PolarAxisPositionType AxisPosition
		{
			get
			{
				return propAxisPosition;
			}
			set
			{
				propAxisPosition = value;
				// Label alignment is realigned before the layout recalc, so the new layout sees
				// the updated alignment.
				AxisPositionChanged();
				FireRecalcLayoutEvent();
			}
		}

		/// <summary>
		/// Determines where/how the axis obtains the value range for the axis.. 
		/// </summary>
		/// <returns> 
		/// Returns an member of the AxisScaleType enumeration.
		/// </returns> 
		[Description("Determines where/how the axis obtains the value range for the axis.")]
		[Browsable(true)]
		[DefaultValue(AxisScaleType.ZeroOrigin)]
		[NotifyParentProperty(true)]
		public AxisScaleType AxisScale
		{
			get
			{
				return propAxisScale;
			}
			set
			{
				// This setter, unlike AxisPosition, does not realign the labels; it only
				// recalculates the layout.
				propAxisScale = value;
				FireRecalcLayoutEvent();
			}
		}
		
		/// <summary>
		/// User definable minimum axis value. 
		/// </summary>
		/// <returns> 
		/// Returns a double.
		/// </returns> 
		[Description("user-definedd minimum axis value.")]
		[Browsable(true)]
		[DefaultValue(0.0)]
		[NotifyParentProperty(true)]
		public double MinAxisValueUser
		{
			get
			{
				return propUserMinValue;
			}
			set 
			{
				// No layout recalc is raised here. A new user bound takes effect at the next
				// PrepareAxisCoordinateSystem, and only when AxisScale is UserDefined.
				propUserMinValue = value;
			}
		}

		/// <summary>
		/// User definable maximum axis value. 
		/// </summary>
		/// <returns> 
		/// Returns a double.
		/// </returns> 
		[Description("user-definedd maximum axis value.")]
		[Browsable(true)]
		[DefaultValue(0.0)]
		[NotifyParentProperty(true)]
		public double MaxAxisValueUser
		{
			get 
			{
				return propUserMaxValue;
			}
			set 
			{
				propUserMaxValue = value;
			}
		}

		/// <summary>
		/// Determines the interval at which the tick marks will draw.
		/// </summary>
		/// <returns> 
		/// Returns a double.
		/// </returns> 
		[Description("Defines the interval between major tick marks.")]
		[Browsable(true)]
		[DefaultValue(30.0)]
		[NotifyParentProperty(true)]
		public double MajorTickInterval
		{
			get
			{
				return propMajorTickInterval;
			}
			set 
			{
				//User can't set it to negative
				if(value >= 0.0)
				{
					propMajorTickInterval = value;
					FireRecalcLayoutEvent();
				}
			}
		}

		/// <summary>
		/// Determines the number of minor tick marks which will be dispayed between each major tick.
		/// </summary>
		/// <returns> 
		/// Returns a double.
		/// </returns> 
		[Description("Defines the number of minor ticks to display between each major tick.")]
		[Browsable(true)]
		[DefaultValue(0)]
		[NotifyParentProperty(true)]
		public int MinorTicks
		{
			get
			{
				return propMinorTicks;
			}
			set 
			{
				propMinorTicks = value;
				FireRecalcLayoutEvent();
			}
		}

		/// <summary>
		/// Determines how to draw the tick marks.
		/// </summary>
		/// <returns> 
		/// Returns a member of the TickDrawStyle enumeration.
		/// </returns> 
		[Description("Determines how the tick marks draw when turned on.")]
		[Browsable(true)]
		[DefaultValue(TickDrawStyle.ThroughAxis)]
		[NotifyParentProperty(true)]
		public TickDrawStyle TickDrawStyle
		{
			get
			{
				return propTickDrawStyle;
			}
			set 
			{
				propTickDrawStyle = value;
				FireRecalcLayoutEvent();
			}
		}
		
		/// <summary>
		/// Turns tick marks on and off.
		/// </summary>
		/// <returns> 
		/// Returns an member of the TickMode enumeration.
		/// </returns> 
		[Description("Turns tick marks on and off.")]
		[Browsable(true)]
		[DefaultValue(TickMode.OnStartAtMinValue)]
		[NotifyParentProperty(true)]
		public TickMode TickMode
		{
			get
			{
				return propTickMode;
			}
			set 
			{
				propTickMode = value;
				FireRecalcLayoutEvent();
			}
		}

		/// <summary>
		/// Determines the height of the tick marks. 
		/// </summary>
		/// <returns> 
		/// Returns an int.
		/// </returns> 
		[Description("Defines the size of the tick marks.")]
		[Browsable(true)]
		[DefaultValue(4)]
		[NotifyParentProperty(true)]
		public int TickSize
		{
			get
			{
				return propTickSize;
			}
			set 
			{
				propTickSize = value;
				FireRecalcLayoutEvent();
			}
		}
		
		/// <summary>
		/// Defines the distance that each ordinal direction moves. 
		/// </summary>
		/// <returns> 
		/// Returns a flaot.
		/// </returns> 
		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public float IntervalSpan
		{
			get
			{
				return propIntervalSpan;
			}
			// The setter discards the value. The span is only ever set by CalculateIntervalSpan.
			set { }
		}

		/// <summary>
		/// Gets the type of series this axis can be applied to.
		/// </summary>
		/// <returns> 
		/// Returns an member of the SeriesComponent.
		/// </returns> 
		public override SeriesComponent GetSeriesComponentType() 
		{
			return SeriesComponent.Radius;
		}

		/// <summary> 
		/// Determines the distance on the physical window corresponding to the value passed.
		/// </summary>
		/// <param name="val"> 
		/// The value who's transformed value is desired.
		/// </param> 
		/// <returns> 
		/// Returns a float value.
		/// </returns> 
		public override float TransformPoint(double val) 
		{
			// Returns a pixel distance from the centre, not a screen coordinate. activeMinValue
			// sits at the centre, so with a ratio of 4 and a minimum of 0, a value of 12.5 lands
			// 50 pixels out.
			return (float) ((val - activeMinValue)*transformRatio);			
		}

		/// <summary> 
		/// Transforms a value into a point on the radial axis.
		/// </summary>
		/// <param name="val"> 
		/// The value whose position on the axis is desired.
		/// </param> 
		/// <returns> 
		/// Returns the corersponding point
		/// </returns> 
		public PointF TransformToPoint(double val) 
		{
			PointF retPoint = new PointF();

			// The same magnitude as TransformPoint, laid along the axis direction. Top subtracts
			// from Y because screen Y grows downward.
			float mag = (float) ((val - activeMinValue)*transformRatio);
			
			switch (propAxisPosition)
			{
				case PolarAxisPositionType.Right:
					retPoint.X = originWorldPoint.X + mag;
					retPoint.Y = originWorldPoint.Y;
					break;
				case PolarAxisPositionType.Top:
					retPoint.X = originWorldPoint.X;
					retPoint.Y = originWorldPoint.Y - mag;
					break;
				case PolarAxisPositionType.Left:
					retPoint.X = originWorldPoint.X - mag;
					retPoint.Y = originWorldPoint.Y;
					break;
				case PolarAxisPositionType.Bottom:
					retPoint.X = originWorldPoint.X;
					retPoint.Y = originWorldPoint.Y + mag;
					break;
			}
			return retPoint;
		}

		/// <summary> 
		/// Returns the value corresponding to a window point passed.
		/// </summary>
		/// <param name="point"> 
		/// A point to convert into a value.
		/// </param> 
		/// <returns> 
		/// Returns the value associated.
		/// </returns> 
		public override double TransformToValue(Point point) 
		{
			//Caclulate the value using some trigonometry
			
			float opposite = point.X - originWorldPoint.X;
			float adjacent = originWorldPoint.Y - point.Y;
			// The distance from the centre is the same whatever the angle, so any point on the
			// circle of radius r reads back as the same value. Only the magnitude is used, so the
			// direction of the point is ignored.
			float hypotenuse = (float) Math.Sqrt( Math.Pow(opposite, 2) + Math.Pow(adjacent, 2));
			// This is the inverse of TransformPoint. Example: with a minimum of 0 and a ratio of
			// 4, a point 50 pixels from the centre returns 12.5.
			double ret = (activeMinValue + hypotenuse/transformRatio);

			return ret;
		}

		/// <summary> 
		/// Creates the physical representation of the axis.
		/// </summary>
		/// <param name="visualGridObjList"> 
		/// An ArrayList in which to store the grids.
		/// </param> 
		/// <param name="visualAxisList"> 
		/// An ArrayList in which to store the axes.
		/// </param> 
		/// <param name="axisMap"> 
		/// A Hashtable that maps axes to indexes in the <see cref="Visual2DAxisList">visual axis list</see>.
		/// </param> 
		/// <returns> 
		/// This function does not return a value.
		/// </returns> 			
		public override void GenerateDrawingObjects(ArrayList visualGridObjList, ArrayList visualAxisList, Hashtable axisMap) 
		{
			try 
			{
				PointF p1 = new PointF(originWorldPoint.X, originWorldPoint.Y);
				PointF p2 = new PointF(originWorldPoint.X, originWorldPoint.Y);

				// Inserting at index 0 puts the radial grid ahead of any grids already in the
				// list.
				GridRadial visualGridObj = new GridRadial(this, originWorldPoint);
				visualGridObjList.Insert(0, visualGridObj);
				
				switch (AxisPosition)
				{
					case PolarAxisPositionType.Top:
						p2.Y = minWorldExtent;
						break;
					case PolarAxisPositionType.Bottom:
						p2.Y = maxWorldExtent;
						break;
					case PolarAxisPositionType.Left:
						p2.X = minWorldExtent;
						break;
					case PolarAxisPositionType.Right:
						p2.X = maxWorldExtent;
						break;
				}

				// The hit area spans the line from p1 to p2, in either direction, widened by the hit
				// test offset on each side. Any exception thrown while building the visuals is
				// swallowed, and the list is left unchanged.
				RectangleF area = RectangleF.FromLTRB(Math.Min(p1.X, p2.X), Math.Min(p1.Y, p2.Y), Math.Max(p1.X, p2.X), Math.Max(p1.Y, p2.Y));
				area.Inflate(GetHitTestOffset(), GetHitTestOffset());
				AxisVisual2DRadial visualAxis = new AxisVisual2DRadial(this, p1, p2, area);
			
				visualAxisList.Add(visualAxis);	
			} 
			catch (Exception) 
			{
				//Just let it go
			}
		}

		/// <summary> 
		/// Gets the AxisType. 
		/// </summary> 
		/// <returns>
		/// Returns a member of the AxisTypes enumeration.
		/// </returns>
	    public override AxisTypes GetAxisType() 
		{ 
			return AxisTypes.Radius; 
		}

		/// <summary> 
		/// Gets the maximum extent of the axis in world coordinates. 
		/// </summary> 
		/// <returns>
		/// Returns a float.
		/// </returns>
		public float GetMaxWorldExtent()
		{
			return maxWorldExtent;
		}

		/// <summary> 
		/// Gets the minimum extent of the axis in world coordinates. 
		/// </summary> 
		/// <returns>
		/// Returns a float.
		/// </returns> 
		public float GetMinWorldExtent()
		{
			return minWorldExtent;
		}

		/// <summary> 
		/// Gets the minimum value for the axis. This corresponds to the minimum extent.
		/// </summary> 
		/// <returns>
		/// Returns a double.
		/// </returns> 
		public double GetActiveMinValue()
		{
			return activeMinValue;
		}

		/// <summary> 
		/// Gets the maximum value for the axis. This corresponds to the maximum extent.
		/// </summary> 
		/// <returns>
		/// Returns a double.
		/// </returns> 
		public double GetActiveMaxValue()
		{
			return activeMaxValue;
		}

		/// <summary> 
		/// reconciles the axis to the series data.
		/// </summary>
		/// <param name="seriesDrawingList"> 
		/// ArrayList containing all the series list idea.
		/// </param> 
		/// <param name="chartTypeHelper"> 
		/// Helper that was initialized with the ChartType.
		/// </param> 
		/// <param name="startDataPoint"> 
		/// A zero based data point designating the first data point to include in the axis.
		/// </param> 
		/// <param name="endDataPoint">
		/// A zero based data point designating the last data point to include in the axis.
		/// </param> 
		/// <returns> 
		/// This function does not return a value.
		/// </returns> 
		public override void ReconcileAxisToData(SeriesDrawingCollection seriesDrawingList, ChartTypeBase chartTypeHelper, int startDataPoint, int endDataPoint) 
		{
			try 
			{
				// The calculated values are reset first, so a failure in GetAxisData leaves zeros
				// instead of the previous data.
				minAxisValueCalculated = 0.0;
				maxAxisValueCalculated = 0.0;
				totalDataPoints = 0;
			
				double dataMinAxisValue = 0.0;
				double dataMaxAxisValue = 0.0;
				int dataTotalDataPoints = 0;

				chartTypeHelper.GetAxisData(this, seriesDrawingList, startDataPoint, endDataPoint, out dataMinAxisValue, out dataMaxAxisValue, out dataTotalDataPoints);

				totalDataPoints = dataTotalDataPoints;
				maxAxisValueCalculated = dataMaxAxisValue;
				minAxisValueCalculated = dataMinAxisValue;

				//A little sanity checking...
				if (dataTotalDataPoints == 0) 
				{
					totalDataPoints = 10;
					maxAxisValueCalculated = 10.0;
				}
			} 
			catch (Exception) 
			{
				//Just let it go
			}
		}
		 
		/// <summary>
		/// Prepares the axis for rendering by setting the world ext ents.
		/// </summary>
		/// <param name="rect">
		/// This parameter is the area into which the chart is to be rendered.
		/// </param>
		/// <returns> 
		/// This function does not return a value.
		/// </returns> 
		public override void PrepareAxisCoordinateSystem(Rectangle rect) 
		{
			try 
			{
				// The extents must be set before transformRatio below, because the ratio depends
				// on them.
				SetWorldExtents(rect);
			
				switch (AxisScale) 
				{
					// These three scale types share one rule: an all-positive data range is pinned
					// to start at zero, and otherwise the data minimum is kept. Example: data from
					// 5 to 40 gives a range of 0 to 40.
					case AxisScaleType.ZeroOrigin:
					case AxisScaleType.AutoRound:
					case AxisScaleType.SmartScaling:
						activeMaxValue = maxAxisValueCalculated;
				
						if (minAxisValueCalculated > 0.0) 
						{
							activeMinValue = 0.0;
						} 
						else 
						{
							activeMinValue = minAxisValueCalculated;
						}
						break;

					case AxisScaleType.UserDefined:
						// User bounds apply only when max is strictly greater than min. Otherwise
						// the calculated data range is used, which also covers the default case
						// where both are 0.
						if (propUserMaxValue > propUserMinValue) 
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

					case AxisScaleType.BestFit:
						activeMaxValue = maxAxisValueCalculated;
						activeMinValue = minAxisValueCalculated;
						break;
				}
			
				// Maps the active value range onto the pixel radius. Example: extents 100 to 300
				// and values 0 to 50 give a ratio of 4 pixels per unit. If the active max equals
				// the active min, the maximum is raised by one so the ratio stays finite.
				if (activeMaxValue == activeMinValue)
				{
					activeMaxValue = activeMinValue + 1.0;
				}
				transformRatio = (maxWorldExtent - minWorldExtent)/(float)(activeMaxValue - activeMinValue);
	
				// This runs after transformRatio is set, because it transforms values through the
				// new ratio.
				CalculateIntervalSpan();
			} 
			catch (Exception) 
			{
				//Just let it go
			}
		}

		/// <summary>
		/// Sets the limits in which the axis will draw its self.
		/// </summary>
		/// <param name="rect">
		/// Specifies the limits in which the axis should draw it's self.
		/// </param>
		/// <returns> 
		/// This function does not return a value.
		/// </returns> 
		public virtual void SetWorldExtents(Rectangle rect) 
		{
			// The origin is the centre of the rectangle. Integer division truncates odd widths and
			// heights.
			originWorldPoint.X = rect.X + rect.Width/2;
			originWorldPoint.Y = rect.Y + rect.Height/2;

			// The radius comes from the smaller side, so the polar plot fits in a non-square area.
			// Example: a 400x300 rectangle gives a radius of 150.
			int radius = Math.Min(rect.Width, rect.Height) / 2;
			
			switch (propAxisPosition) 
			{
				// The min extent is always the smaller screen coordinate. For Left and Top the
				// centre is therefore the max extent, while for Right and Bottom it is the min
				// extent.
				case PolarAxisPositionType.Left:
					maxWorldExtent = originWorldPoint.X;
					minWorldExtent = originWorldPoint.X - radius;
					break;
				case PolarAxisPositionType.Right:
					minWorldExtent = originWorldPoint.X;
					maxWorldExtent = originWorldPoint.X + radius;
					break;
				case PolarAxisPositionType.Top:
					maxWorldExtent = originWorldPoint.Y ;
					minWorldExtent = originWorldPoint.Y - radius;
					break;
				case PolarAxisPositionType.Bottom:
					minWorldExtent = originWorldPoint.Y;
					maxWorldExtent = originWorldPoint.Y + radius;
					break;
			}

		}

		/// <summary>
		/// Gets the additional hittest offset in world units.
		/// </summary>
		/// <returns>
		/// Returns a Float.
		/// </returns>
		public virtual float GetHitTestOffset()
		{
			return hitTestOffset;
		}

		/// <summary>
		/// Gets the space between each tick.
		/// </summary>
		/// <returns>
		/// Returns a Float.
		/// </returns>
		public virtual float GetTickIntervalSpan()
		{
			return propIntervalSpan;
		}

		/// <summary>
		/// Calculates that interval at whick the tick marks will occur.
		/// </summary>
		/// <returns>
		/// This function does not return a value.
		/// </returns>
		public virtual void CalculateIntervalSpan() 
		{
			propIntervalSpan = 0.0f;

			// A major interval of 0 is treated as one value unit per tick.
			if (0.0 == propMajorTickInterval) 
			{
				PointF p1 = this.TransformToPoint(1.0);
				PointF p2 = this.TransformToPoint(0.0);
				// Only the coordinate along the axis differs between the two points, so the span
				// is read from X or Y to match the axis direction.
				if (IsAxisHorizontal()) 
				{
					propIntervalSpan = Math.Abs(p1.X - p2.X);
				} 
				else 
				{
					propIntervalSpan = Math.Abs(p1.Y - p2.Y);
				}
			} 
			else 
			{
				// The tick span in pixels is the distance between the transformed interval and the
				// transformed value 0. Example: an interval of 30 with a ratio of 2 gives a span
				// of 60.
				PointF p1 = this.TransformToPoint(propMajorTickInterval);
				PointF p2 = this.TransformToPoint(0.0);

				if (IsAxisHorizontal()) 
				{
					propIntervalSpan = Math.Abs(p1.X - p2.X);
				} 
				else 
				{
					propIntervalSpan = Math.Abs(p1.Y - p2.Y);
				}
			}
		}

		/// <summary>
		/// Determines whether the radial axis is vertical or horizontal.
		/// </summary>
		/// <returns>
		/// Returns a boolean.
		/// </returns>
		public virtual bool IsAxisHorizontal() 
		{
			bool retVal = true;

			if ((propAxisPosition == PolarAxisPositionType.Top) || (propAxisPosition == PolarAxisPositionType.Bottom)) 
			{
				retVal = false;
			}

			return retVal;
		}

		/// <summary>
		/// Adjusts the labels alignment based on the AxisPosition.
		/// </summary>
		/// <returns>
		/// This function does not return a value.
		/// </returns>
		public virtual void AxisPositionChanged() 
		{
			// Alignment is changed only when auto-adjust is on. Otherwise user settings are left
			// alone.
			if (LabelProperties.AutoAdjustAlignment) 
			{
				switch (AxisPosition) 
				{
					case PolarAxisPositionType.Left:
					case PolarAxisPositionType.Right:
						LabelProperties.HorizontalAlignment = StringAlignment.Center;
						LabelProperties.VerticalAlignment = StringAlignment.Near;
						break;
					case PolarAxisPositionType.Top:
					case PolarAxisPositionType.Bottom:
						LabelProperties.HorizontalAlignment = StringAlignment.Near;
						LabelProperties.VerticalAlignment = StringAlignment.Center;
						break;
				}
			}
		}

#region -- Serialization --
		/// <summary>
		/// Saves the properties to an XML document.
		/// </summary>
		/// <param name="writer">
		/// The XML document to save to.
		/// </param>
		/// <param name="flags">
		/// Flags used to determing which properties to save.
		/// </param>
		/// <returns>
		/// This function does not return a value.
		/// </returns>
		protected override void SerializeToElement(XmlTextWriter writer, TemplateFlags flags) 
		{
			try 
			{
				base.SerializeToElement(writer, flags);

				// The elements must be written in the same order that SerializeFromElement reads
				// them, because the reader consumes them one after another.
				writer.WriteElementString("axisPosition", AxisPosition.ToString() );
				writer.WriteElementString("axisScale", AxisScale.ToString() );
				writer.WriteElementString("minAxisValueUser", this.MinAxisValueUser.ToString() );
				writer.WriteElementString("maxAxisValueUser", this.MaxAxisValueUser.ToString() );

				writer.WriteElementString("majorTickInterval", this.MajorTickInterval.ToString() );
				writer.WriteElementString("minorTicks", this.MinorTicks.ToString() );
				writer.WriteElementString("tickDrawStyle", this.TickDrawStyle.ToString());
				writer.WriteElementString("tickMode", this.TickMode.ToString() );
				writer.WriteElementString("tickSize", this.TickSize.ToString() );
			} 
			catch (Exception) 
			{
				//Just let it go
			}
		}
		
		/// <summary>
		/// Loads the properties from an XML document.
		/// </summary>
		/// <param name="reader">
		/// The XML document to load from.
		/// </param>
		/// <param name="flags">
		/// Flags used to determing which properties to load.
		/// </param>
		/// <returns>
		/// This function does not return a value.
		/// </returns>
		protected override void SerializeFromElement(XmlTextReader reader, TemplateFlags flags) 
		{
			try 
			{
				base.SerializeFromElement(reader, flags);

				// Enum parsing ignores case. Any bad or missing element throws, and the catch
				// stops loading at that point, leaving the remaining properties unchanged.
				AxisPosition = (PolarAxisPositionType)Enum.Parse(typeof(PolarAxisPositionType), reader.ReadElementString("axisPosition"), true);
				AxisScale = (AxisScaleType)Enum.Parse(typeof(AxisScaleType), reader.ReadElementString("axisScale"), true);

				// Numbers are written and read with the current culture's format.
				MinAxisValueUser = Convert.ToDouble(reader.ReadElementString("minAxisValueUser"));
				MaxAxisValueUser = Convert.ToDouble(reader.ReadElementString("maxAxisValueUser"));

				MajorTickInterval = Convert.ToDouble(reader.ReadElementString("majorTickInterval"));
				MinorTicks = Convert.ToInt32(reader.ReadElementString("minorTicks"));
				TickDrawStyle = (TickDrawStyle)Enum.Parse(typeof(TickDrawStyle), reader.ReadElementString("tickDrawStyle"), true);
				TickMode = (TickMode)Enum.Parse(typeof(TickMode), reader.ReadElementString("tickMode"), true);
				TickSize    = Convert.ToInt32(reader.ReadElementString("tickSize"));
			} 
			catch (Exception) 
			{
				//Just let it go
			}
		}
		
		/// <summary>
		/// Saves the properties to an XML document.
		/// </summary>
		/// <param name="doc">
		/// The XML document to save to.
		/// </param>
		/// <param name="flags">
		/// Flags used to determing which properties to save.
		/// </param>
		/// <param name="element">
		/// The parent node.
		/// </param>
		/// <returns> 
		/// This function does not return a value.
		/// </returns> 
		protected override void WriteToXmlNode(XmlDocument doc, TemplateFlags flags, XmlElement element) 
		{
			try 
			{
				// The flag skips the whole axis, including the base properties.
				if (flags.IgnoreRadialAxis)
					return;

				base.WriteToXmlNode(doc, flags, element);

				// Each property is written only when the flags do not ask to omit default values.
				// The reader below reads only the elements that exist, so omitted ones keep their
				// current values.
				if (!XmlHelper.IgnoreDefaultValue(flags, this, "AxisPosition"))
					XmlHelper.WriteElementString(doc, element, "axisPosition", AxisPosition.ToString() );
				if (!XmlHelper.IgnoreDefaultValue(flags, this, "AxisScale"))
					XmlHelper.WriteElementString(doc, element, "axisScale", AxisScale.ToString() );
				if (!XmlHelper.IgnoreDefaultValue(flags, this, "TickDrawStyle"))
					XmlHelper.WriteElementString(doc, element, "tickDrawStyle", TickDrawStyle.ToString());
				if (!XmlHelper.IgnoreDefaultValue(flags, this, "TickMode"))
					XmlHelper.WriteElementString(doc, element, "tickMode", TickMode.ToString() );
				if (!XmlHelper.IgnoreDefaultValue(flags, this, "MinAxisValueUser"))
					XmlHelper.WriteElementString(doc, element, "minAxisValueUser", this.MinAxisValueUser.ToString() );
				if (!XmlHelper.IgnoreDefaultValue(flags, this, "MaxAxisValueUser"))
					XmlHelper.WriteElementString(doc, element, "maxAxisValueUser", this.MaxAxisValueUser.ToString() );
				if (!XmlHelper.IgnoreDefaultValue(flags, this, "MajorTickInterval"))
					XmlHelper.WriteElementString(doc, element, "majorTickInterval", this.MajorTickInterval.ToString() );
				if (!XmlHelper.IgnoreDefaultValue(flags, this, "MinorTicks"))
					XmlHelper.WriteElementString(doc, element, "minorTicks", this.MinorTicks.ToString() );
				if (!XmlHelper.IgnoreDefaultValue(flags, this, "TickSize"))
					XmlHelper.WriteElementString(doc, element, "tickSize", this.TickSize.ToString() );

			} 
			catch (Exception) 
			{
				//Just let it go
			}
		}

		/// <summary>
		/// Loads the properties from an XML document.
		/// </summary>
		/// <param name="node">
		/// The node of the XML document to load from.
		/// </param>
		/// <param name="flags">
		/// Flags used to determing which properties to load.
		/// </param>
		/// <returns> 
		/// This function does not return a value.
		/// </returns> 
		protected override void ReadFromXmlNode(XmlNode node, TemplateFlags flags) 
		{
			try 
			{
				if (flags.IgnoreRadialAxis)
					return;

				base.ReadFromXmlNode(node, flags);

				// The properties are assigned through their setters, so each one raises a layout
				// recalc. A negative majorTickInterval in the file is ignored.
				if (XmlHelper.DoesElementExist(node, "axisPosition"))
					AxisPosition = (PolarAxisPositionType)Enum.Parse(typeof(PolarAxisPositionType), XmlHelper.ReadElementString(node, "axisPosition"), true);
				if (XmlHelper.DoesElementExist(node, "axisScale"))
					AxisScale = (AxisScaleType)Enum.Parse(typeof(AxisScaleType), XmlHelper.ReadElementString(node, "axisScale"), true);
				if (XmlHelper.DoesElementExist(node, "tickDrawStyle"))
					TickDrawStyle = (TickDrawStyle)Enum.Parse(typeof(TickDrawStyle), XmlHelper.ReadElementString(node, "tickDrawStyle"), true);
				if (XmlHelper.DoesElementExist(node, "tickMode"))
					TickMode = (TickMode)Enum.Parse(typeof(TickMode), XmlHelper.ReadElementString(node, "tickMode"), true);
				if (XmlHelper.DoesElementExist(node, "minAxisValueUser"))
					MinAxisValueUser = XmlHelper.ReadElementDouble(node, "minAxisValueUser");
				if (XmlHelper.DoesElementExist(node, "maxAxisValueUser"))
					MaxAxisValueUser = XmlHelper.ReadElementDouble(node, "maxAxisValueUser");
				if (XmlHelper.DoesElementExist(node, "majorTickInterval"))
					MajorTickInterval = XmlHelper.ReadElementDouble(node, "majorTickInterval");
				if (XmlHelper.DoesElementExist(node, "minorTicks"))
					MinorTicks = XmlHelper.ReadElementInt(node, "minorTicks");
				if (XmlHelper.DoesElementExist(node, "tickSize"))
					TickSize  = XmlHelper.ReadElementInt(node, "tickSize");
			} 
			catch (Exception) 
			{
				//Just let it go
			}
		}

#endregion
		
		/// <summary>
		/// Returns a the  name of the property
		/// </summary>
		/// <returns> 
		/// Returns a string naming the property.
		/// </returns> 
		public override string ToString() 
		{
			return "AxisRadial";
		}

		//----------------------------
		// Data members
		//----------------------------
		private PolarAxisPositionType propAxisPosition;
		private AxisScaleType propAxisScale;
		
		private double propUserMinValue;
		private double propUserMaxValue;
		private double propMajorTickInterval;
		private int propMinorTicks;
		private TickDrawStyle propTickDrawStyle;
		private TickMode propTickMode;
		private int propTickSize;

		private float propIntervalSpan;
		internal double minAxisValueCalculated, maxAxisValueCalculated;
		internal int totalDataPoints;
		internal float minWorldExtent, maxWorldExtent;
		internal float transformRatio;
		internal PointF originWorldPoint = new PointF();
		private float hitTestOffset;
		internal double activeMinValue,activeMaxValue;
	}
	
	/// <summary>
	/// This class is a collection of Axes. It is the storage for Axes for the Chart class.
	/// </summary>
	public class AxisTypeListBase : ArrayList
	{
		/// <summary>
		/// Gets or sets whether to automatically arrange the location of the axes.
		/// </summary>
		/// <returns>
		/// Returns a bool.
		/// </returns>
		[Description("Arranges all axes to be evenly spaced within the margin.")]
		[Browsable(true)]
		[DefaultValue(true)]
		[NotifyParentProperty(true)]
		public bool AutoArrange 
		{
			get 
			{
				return propAutoArrange;
			}
			set 
			{
				propAutoArrange = value;
			}
		}	
		internal bool propAutoArrange = true;
		internal Grid grid = null;

		/// <summary>
		/// This is the constructor for <b>AxisTypeListBase</b> that is called with an existing list.
		/// </summary>
		/// <param name="collection">
		/// A list of Axes AxisTypeListBase.
		/// </param>
		public AxisTypeListBase(ICollection collection) : base(collection) 
		{
		}

		/// <summary>
		/// This is the default constructor for <b>AxisTypeListBase</b>.
		/// </summary>
		public AxisTypeListBase() 
		{
		}

		/// <summary>
		/// This function adds an Axis object to an existing collection.
		/// </summary>
		/// <param name="value">
		/// The value to be added to this collection. It must inherit from Axis.
		/// </param>
		/// <returns>
		/// Returns an int value representing the index within the collection.
		/// </returns>
		public override int Add(object value) 
		{
			// The grid forwards property changes from each axis it holds. Without this
			// subscription, edits to an added axis would not reach the grid.
			if(grid != null) 
			{
				((AxisBase)value).PropertyChangedEvent += new PropertyObject.PropertyChangedEventHandler(grid.PropertyChangedHandlerProxy);
			}

			int retVal = base.Add(value);
			((AxisBase)value).indexWithinList = retVal;

			if (AutoArrange) 
			{
				ArrangeEvenly();
			}

			return retVal;
		}

		/// <summary>
		/// This function removes an Axis object from an existing collection.
		/// </summary>
		/// <param name="value">
		/// This parameter contains the Axis object to remove.
		/// </param>
		/// <returns>
		/// This function does not return a value.
		/// </returns>
		public override void Remove(object value) 
		{
			if(value == null)
				return;
			
			if(grid != null) 
			{
				((AxisBase)value).PropertyChangedEvent -= new PropertyObject.PropertyChangedEventHandler(grid.PropertyChangedHandlerProxy);
			}

			// The mapping is updated before the item leaves the list, so subclasses still see the
			// axis when this runs.
			UpdateMapping();
			
			base.Remove(value);
		}

		/// <summary>
		/// This function is called after adding or removing an Axis object from the list.
		/// This is a virtual function which is implemented in each of the subclasses that
		/// contain the corresponding axis objects.
		/// </summary>
		/// <returns>
		/// This function does not return a value.
		/// </returns>
		public virtual void UpdateMapping() 
		{
		}
		
		/// <summary>
		/// This function is called to clear the entire collection, deleting all Axis objects in this collection.
		/// </summary>
		/// <returns>
		/// This function does not return a value.
		/// </returns>
		public override void Clear() 
		{
			base.Clear();
			// The mapping is cleared after the list, so subclasses see an empty collection.
			ClearAllMapping();			
		}

		/// <summary>
		/// This function clears the axis mapping in the derived classes.
		/// </summary>
		/// <returns>
		/// This function does not return a value.
		/// </returns>
		public virtual void ClearAllMapping() 
		{
		}
		
		/// <summary>
		/// This function evenly arranges the axes within the chart in the <see cref="Grid">Grid</see>.
		/// </summary>
		/// <returns>
		/// This function does not return a value.
		/// </returns>
		public virtual void ArrangeEvenly() 
		{
		}

		/// <summary>
		/// This function returns an Axis object. The object is the Axis that matches the name passed into the function.
		/// </summary>
		/// <param name="name">
		/// This parameter is the name of the Axis object to retrieve.
		/// </param>
		/// <returns>
		/// Returns an <see cref="Axis">Axis</see> object that matches the name.
		/// </returns>
		public virtual AxisBase GetAxis(string name) 
		{
			AxisBase val = null;

			foreach (AxisBase tmpAxis in this) 
			{
				// Returns the first axis whose name matches, or null when none does. Duplicate
				// names shadow later axes.
				if (tmpAxis.Name == name) 
				{
					val = tmpAxis;
					break;
				}
			}
			return val;
		}

		/// <summary>
		/// This function creates an indexer which returns an Axis object. The object is the Axis which matches the name passed into the function.
		/// </summary>
		/// <param name="name">
		/// This parameter is the name of the Axis object to retrieve.
		/// </param>
		/// <returns>
		/// Returns an <see cref="Axis">Axis</see> object which matches the name.
		/// </returns>
		public virtual AxisBase this[string name] 
		{
			get 
			{
				return GetAxis(name); 
			}

			set 
			{
				AxisBase axis = GetAxis(name);
				if (null != axis) 
				{
					base[IndexOf(axis)] = value;
				}
			}
		}

		/// <summary>
		/// Returns an axis for the specified index.
		/// </summary>
		/// <param name="index"> 
		/// The zero based index of the axis desired.
		/// </param> 
		/// <returns>
		/// Returns an AxisBase object.
		/// </returns> 
		public virtual AxisBase GetAxis(int index) 
		{
			// Out-of-range indexes return null instead of throwing.
			if(index >= 0 && index < this.Count)
				return (AxisBase) this[index];
			
			return null;
		}

#region -- Serialization --
		//-----------------------------
		// Serialization functions
		//-----------------------------
		/// <summary>
		/// This method saves the settings of all axes into a new XmlElement.
		/// </summary>
		/// <param name="doc">
		/// The XML document used to create the nodes.
		/// </param>
		/// <param name="flags">
		/// Flags used to determing which properties to save.
		/// </param>
		/// <param name="nodeName">
		/// The name of the element to create.
		/// </param>
		public XmlElement WriteProperties(XmlDocument doc, TemplateFlags flags, string nodeName) 
		{
			XmlElement root = doc.CreateElement(nodeName);

			try 
			{
				for(int i = 0; i < this.Count; i++)
				{
					AxisBase axis = (AxisBase)this[i];
	
					XmlNode node = axis.WriteProperties(doc, flags, "axis");
					if(node != null)
					{
						// The runtime type's full name is stored so that ReadProperties can
						// recreate the same class.
						XmlHelper.WriteElementString(doc, node, "axisType", axis.GetType().ToString());
						root.AppendChild(node);
					}
				}
			} 
			catch (Exception) 
			{
				//Just let it go
			}
			
			// An empty result is returned as null, so callers can skip writing the element.
			if (!root.HasChildNodes)
				root = null;

			return root;
		}
		/// <summary>
		/// Recreates each axis from its stored type name and appends it through Add, so events are
		/// hooked and the layout is arranged. Existing items are not cleared first.
		/// </summary>
		public void ReadProperties(XmlNode node, TemplateFlags flags) 
		{
			try 
			{
				// Select the list of axes into a node list 
				XmlNodeList axisList = node.SelectNodes("axis");
				if(axisList.Count == 0)
					return;

				for(int i = 0; i < axisList.Count; i++)
				{
					AxisBase axis = null;

					try
					{
						string axisType = XmlHelper.ReadElementString(axisList[i], "axisType");
						Assembly asmb = Assembly.GetExecutingAssembly();
						// The type is looked up only in this assembly, and an unknown name throws.
						Type ty = asmb.GetType(axisType, true);
						axis = (AxisBase)Activator.CreateInstance(ty);
					}
					catch (Exception)
					{
						// An entry whose type is unknown or not an axis is skipped, and the entries
						// that follow it still load.
						continue;
					}

					if(axis != null)
					{
						axis.ReadProperties(axisList[i], flags);                                       
						this.Add(axis);
					}
				}
			} 
			catch (Exception) 
			{
				//Just let it go
			}
		}
#endregion
	}
	
	/// <summary>
	/// Class <B>AxisTypeListEditor</B> is used to edit the lists of axes for a chart class instance instance. 
	/// </summary>
	/// <remarks>
	/// Its purpose is to provide the <see cref="System.ComponentModel.Design.ArrayEditor">ArrayEditor</see> with
	/// the ability to populate the associated properties grid with <see cref="Axis">Axis</see> objects, and
	/// to handle any resulting changes along the way.
	/// </remarks>
	public class AxisTypeListEditorBase : System.ComponentModel.Design.ArrayEditor 
	{
		/// <summary>
		/// The item types available to the editor.
		/// </summary>
		protected Type[] types;

		/// <summary>
		/// This function gets or sets the collection item type.
		/// </summary>
		/// <returns>
		/// Returns a typeof(AxisTypeListBase).
		/// </returns>
		protected Type CollectionItemType 
		{
			get 
			{
				return typeof(AxisTypeListBase);
			}
			set 
			{ 
			}
		}

		/// <summary>
		/// This function retrieves an array of axis list types.
		/// </summary>
		/// <returns>
		/// Returns an array of types.
		/// </returns>
		protected Type[] NewItemTypes 
		{
			get 
			{
				return types;
			}
			set 
			{
			}
		}

		/// <summary>
		/// This is the constructor for <b>AxisTypeListEditorBase</b>.
		/// </summary>
		/// <param name="type">
		/// This is the type of collection to derive from.
		/// </param>
		public AxisTypeListEditorBase(Type type)
			: base(type) 
		{
			types = new Type[] { typeof(AxisTypeListBase)};
		}

		/// <summary>
		/// This function gets the edit style for this editor, as active in a correctly implemented property.
		/// The type of edit style is defined as a member of the
		/// <see cref="UITypeEditorEditStyle">UITypeEditorEditStyle</see>
		/// enumeration. This class supports the <b>Modal</b> enumeration value.
		/// </summary>
		/// <param name="context">
		/// An ITypeDescriptorContext.
		/// </param>
		/// <returns>
		/// Returns a member of the UITypeEditorEditStyle enumeration.
		/// </returns>
		public override UITypeEditorEditStyle GetEditStyle(ITypeDescriptorContext context) 
		{
			// valid context determines cast, blank context returns default
			if (null != context && null != context.Instance) 
			{
				// A modal editor is used only when there is an instance to edit. Otherwise the
				// base style applies.
				return UITypeEditorEditStyle.Modal;
			}
			return base.GetEditStyle(context);
		}

		/// <summary>
		/// This function creates an <see cref="System.Type">type</see> of item that this
		/// collection contains. This corresponds to the items that are able to be interactively created
		/// within the collection editor. This class returns an <see cref="AxisTypeListBase">AxisTypeListBase</see>.
		/// </summary>
		protected override Type CreateCollectionItemType() 
		{
			return typeof(AxisTypeListBase);
		}

		/// <summary>
		/// This function returns a value indicating whether this instance of the collections editor can
		/// select more than one instance. This class does not currently support this behavior.
		/// </summary>
		/// <returns>
		/// Returns true or false.
		/// </returns>
		protected override bool CanSelectMultipleInstances() 
		{
			//our DA does not currently support this
			return false;
		}

		/// <summary>
		/// This function creates a new instance of item used within the collection editor.
		/// This class does not necessarily support the creation of one item from another,
		/// so this function just returns null. This does not prevent the creation
		/// of a default instance of the item, however.
		/// </summary>
		/// <param name="itemType">
		/// The item Type to create.
		/// </param>
		protected override object CreateInstance(Type itemType) 
		{
			// we don't support creating one item from another so this returns null
			return null;
		}

		/// <summary>
		/// This function returns the list of new item types available to the collections editor UI
		/// for interactively adding new items to the collection. The items
		/// returned in this array should exactly match the type returned by <see cref="CollectionItemType">CollectionItemType</see>.
		/// This class returns an array of <b>AxisTypeListBase</b> objects.
		/// </summary>
		/// <returns>
		/// Returns an array of types.
		/// </returns>
		protected override Type[] CreateNewItemTypes() 
		{ 
			return types; 
		}

		/// <summary>
		/// This function determines whether an instance of a type can be removed from the collection. This
		/// class returns <b>true</b>. For more information on removing items, See the Remarks on 
		/// <see cref="SetItems">SetItems</see>.
		/// </summary>
		/// <param name="value">
		/// An object to be removed from the collection.
		/// </param>
		/// <returns>
		/// Returns a boolean.
		/// </returns>
		protected override bool CanRemoveInstance(object value) 
		{ 
			return true; 
		}

		/// <summary>
		/// This function sets the specified array of items as the items of the specified collection.
		/// The default implementation of this method supports setting to string and enum arrays.
		/// The default behavior asks the context for a TypeConverter for the value, and if it can,
		/// converts the value to the type. An editor wanting to support other types of values should override
		/// this method.
		/// </summary>
		/// <param name="editValue">
		/// The existing collection of items to modify.
		/// </param>
		/// <param name="value">
		/// An set of items to be substituted in the collection.
		/// </param>
		/// <returns>
		/// Returns an object containing the result of the collection after assignment.
		/// </returns>
		protected override object SetItems(object editValue, object[] value) 
		{
			try 
			{
				AxisTypeListBase axisColl = (AxisTypeListBase)editValue;
			
				//Clear all current axes
				axisColl.RemoveRange(0, axisColl.Count);
			
				for (int val = 0; val < value.Length; val++) 
				{
					AxisBase tmpAxis = (AxisBase)value[val];
					axisColl.Add(tmpAxis);
				}

				// Coordinates are prepared before the data is reconciled and recalculated, and the
				// grid is notified only after that.
				chart.Grid.PrepareActiveAxisCoordinateSystem();

				chart.ReconcileDataAndRecalc();

				PropertyEventArgs ppEvent = new PropertyEventArgs();
				chart.Grid.PropertyChangedHandlerProxy(null, ppEvent);
					
				// This tells the designer that the component changed, so the edit is persisted and
				// can be undone.
				base.Context.OnComponentChanged();
			} 
			catch (Exception) 
			{
				//Just let it go
			}
			
			return editValue;
		}

		/// <summary>
		/// This function returns an array containing the items
		/// for this collection. This is called to determine the state of the collection before editing,
		/// and to populate the list at edit time.
		/// </summary>
		/// <param name="editValue">
		/// A collection to be edited.
		/// </param>
		/// <returns>
		/// Returns an array of the items in the collection.
		/// </returns>
		protected override object[] GetItems(object editValue) 
		{
			// The chart is captured here because SetItems needs it. The editor therefore depends
			// on GetItems running first and on the list having a grid.
			chart = ((AxisTypeListBase)editValue).grid.chart;
			return ((ArrayList) editValue).ToArray();
		}
		protected Chart chart = null;
	}
}

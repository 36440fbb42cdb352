using System;
using System.ComponentModel;
using System.Drawing;
using System.Web.UI;
using System.Xml;
using System.Xml.Schema;
using System.Collections;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// This class is used to generate a chart axis.  An <see cref="Axis2DLinear"/> has properties for
	/// presenting data in a date, linear, or logarithmic value presentation.
	/// </summary>
	[ BrowsableAttribute(true) ]
	[ TypeConverter(typeof(SolvoTro.IxsaVex.Charting.AxisConverter)) ]
	[Description("Expand to see Axis properties")]
	public class Axis2DLinear : SolvoTro.IxsaVex.Charting.AxisLinear
	{

		// Property fields
		private SolvoTro.IxsaVex.Charting.AxisPositionType axisPosition = SolvoTro.IxsaVex.Charting.AxisPositionType.Variable;
		private bool displayOriginLine = false;
		private Line propOriginLine = new Line();
		private SolvoTro.IxsaVex.Charting.TickDrawStyle tickDrawStyle = SolvoTro.IxsaVex.Charting.TickDrawStyle.ThroughAxis;
		internal DateTimeExt propDateMinAxisValueUser;
		internal DateTimeExt propDateMaxAxisValueUser;

		internal bool propReverseValueDirection = false;
		private float intervalSpan = 0.0f;
		private int propOffset = 0;
		private bool propAxisLineVisible = true;
		
		// Functional fields
		internal float minWorldExtent = 0.0f;
		internal float maxWorldExtent = 0.0f;
		internal float transformRatio = 0.0f;
		internal bool isHorizontal = true;
		private float hitTestOffset = 10.0f;


        /// <summary>
        /// Default constructor, will setup event handlers for property change events and set defaults
        /// for all of the properties.
        /// </summary>
        public Axis2DLinear() : base()
		{
			propDateMaxAxisValueUser = new DateTimeExt();
			propDateMinAxisValueUser = new DateTimeExt();

			// Setup events for the property subclasses
			propDateMaxAxisValueUser.PropertyChangedEvent += new SolvoTro.IxsaVex.Charting.PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);
			// Changes inside the date objects and the origin line are forwarded to this axis's
			// change handler.
			propDateMinAxisValueUser.PropertyChangedEvent += new SolvoTro.IxsaVex.Charting.PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);
			
			propOriginLine.PropertyChangedEvent += new PropertyObject.PropertyChangedEventHandler(this.PropertyChangedHandler);
		}


		/// <summary>
		/// Destructor used to disconnect event handlers
		/// </summary>
		~Axis2DLinear() 
		{
			// The finalizer detaches the handlers that the constructor attached.
			propDateMaxAxisValueUser.PropertyChangedEvent -= new SolvoTro.IxsaVex.Charting.PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);
			propDateMinAxisValueUser.PropertyChangedEvent -= new SolvoTro.IxsaVex.Charting.PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);
			propOriginLine.PropertyChangedEvent -= new SolvoTro.IxsaVex.Charting.PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);
		}

		/// <summary>The AxisPosition determines where the axis will be drawn.</summary>
		[ NotifyParentProperty(true) ]
		[ Description("Determines where and how the axis will display on the chart.") ]
		public virtual SolvoTro.IxsaVex.Charting.AxisPositionType AxisPosition 
		{ 
			get { return axisPosition; }
			// Label alignment is refreshed before the layout recalculation, so the layout uses the
			// new alignment.
			set { axisPosition = value;
				this.AxisPositionChanged();
				this.FireRecalcLayoutEvent();
			}
		}

		//---- DateMinAxisValueUser: sub-class ----//
		
		/// <summary>
		/// This property is used to access the user defined minimum date of a date axis.
		/// </summary>
		[Description("Expand to see min date properties.")]
		[ DesignerSerializationVisibility(DesignerSerializationVisibility.Content) , 
		  PersistenceMode(PersistenceMode.InnerProperty) , 
		  NotifyParentProperty(true) ]
		public DateTimeExt DateMinAxisValueUser
		{
			// This is a sub-class so the setter does nothing, to allow serializing of the subclass
			get { return propDateMinAxisValueUser; }
			// The empty setter lets designer and page serialization treat the date object as
			// content. The instance itself is never replaced.
			set {}
		}
		
		//---- DateMaxAxisValueUser: sub-class ----//
		
		/// <summary>
		/// This property is used to access the user defined maximum date of a date axis.
		/// </summary>
		[Description("Expand to see max date properties.")]
		[ DesignerSerializationVisibility(DesignerSerializationVisibility.Content) , 
		  PersistenceMode(PersistenceMode.InnerProperty) , 
		  NotifyParentProperty(true) ]
		public DateTimeExt DateMaxAxisValueUser
		{
			// This is a sub-class so the setter does nothing, to allow serializing of the subclass
			get { return propDateMaxAxisValueUser; }
			set {}
		}

		/// <summary>Should a line be drawn through the origin?</summary>
		[ NotifyParentProperty(true) ]
		[ DefaultValue(false) ]
		[Description("Determines whether an optional line will display through the origin.")]
		public bool DisplayOriginLine
		{ 
			get { return displayOriginLine; }
			set { displayOriginLine = value;
				this.FireRecalcLayoutEvent(); }
		}

		//---- OriginLine: sub-class ----//
		
		/// <summary>
		/// This property is used to access the <see cref="Line">line</see> properties of an optional origin line on the chart.
		/// </summary>
		[Description("Expand to see line properties for displaying the optional origin line.")]
		[ BrowsableAttribute(true) ]
		[ DesignerSerializationVisibility(DesignerSerializationVisibility.Content) , 
		  PersistenceMode(PersistenceMode.InnerProperty) , 
		  NotifyParentProperty(true) , 
		  ReadOnly(true) ]
		public Line OriginLine
		{
			get { return propOriginLine; }
		}

		/// <summary>TickDrawStyle determines how or if the tick marks will be drawn.</summary>
		[ NotifyParentProperty(true) ]
		[ Description("Determines how the tick marks draw when turned on.") ]
		[ DefaultValue(SolvoTro.IxsaVex.Charting.TickDrawStyle.ThroughAxis) ]
		public SolvoTro.IxsaVex.Charting.TickDrawStyle TickDrawStyle 
		{ 
			get { return tickDrawStyle; }
			set { tickDrawStyle = value;
				this.FireChangedEvent(); }
		}

		/// <summary>This property will cause values on the axis to represent increasing values in the left/down
		/// direction if set to true.</summary>
		[ BrowsableAttribute(false) ]
		[ DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden) ]
		public bool ReverseValueDirection
		{
			get { return propReverseValueDirection; }
			// This setter raises no layout or change event.
			set { propReverseValueDirection = value; }
		}

		/// <summary>
		/// This property is only valid for a variable axis - it is the world space between the 
		/// user-defined min and max values.
		/// </summary>
		[ BrowsableAttribute(false) ]
		[ DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden) ]
		public float IntervalSpan 
		{ 
			get { return intervalSpan; }
			// The span comes only from CalculateIntervalSpan, so assignments are ignored.
			set { ; }
		}

		/// <summary>This property is used to adjust the visible axis on the chart.</summary>
		[ Description("Assigns the amount of space between the actual axis edge and the visible drawn axis.") ]
		[ NotifyParentProperty(true) ]
		[ BrowsableAttribute(true) ]
		[ DefaultValue(0) ]
		public int Offset
		{
			get { return propOffset; }
			set 
			{ 
				// Change the value
				propOffset = value; 
			
				// Redraw
				this.FireRecalcLayoutEvent(); 
			}
		}

		/// <summary>
		/// This property allows the drawing or not drawing of the line for the axis.
		/// </summary>
		[ Description("The axis line will be displayed when true, or hidden when false.") ]
		[ DefaultValue(true) ]
		[ NotifyParentProperty(true) ]
		[ BrowsableAttribute(true) ]
		public bool AxisLineVisible
		{
			get { return propAxisLineVisible; }
			set 
			{ 
				// Change the value
				propAxisLineVisible = value; 
			
				// Redraw
				this.FireRecalcLayoutEvent(); 
			}
		}
			
	#region Public Functions
		
		internal float GetMaxWorldExtent()
		{
			return this.maxWorldExtent;
		}


		internal float GetMinWorldExtent()
		{
			return this.minWorldExtent;
		}

		#region Axis Specific Functions
	
		/// <summary>
		/// This function is called with the rectangle for the available area where the axis can draw.  Each 
		/// axis type will use this method to setup any calculations (or recalculate them if necessary) for
		/// mapping world space to graphics space.
		/// </summary>
		/// <param name="rect"></param>
	
		public override void PrepareAxisCoordinateSystem(Rectangle rect)
		{
			// Any exception ends preparation silently. Fields assigned before the failure keep
			// their new values, and the rest keep their old ones.
			try
			{
				//-- Figure out the min and max world space extents to aid in mapping --//
				this.SetWorldExtents(rect);
				
				SolvoTro.IxsaVex.Charting.AxisScaleType currentScale = this.AxisScale;

				// Check to see if we are a date axis and check the user defined dates.  If they are
				// not set then there is not a user defined axis.
				if (SolvoTro.IxsaVex.Charting.AxisMode.Date == this.AxisMode)
				{
					// A zero origin does not apply to dates, so use best fit
					if (SolvoTro.IxsaVex.Charting.AxisScaleType.ZeroOrigin == currentScale)
					{
						currentScale = SolvoTro.IxsaVex.Charting.AxisScaleType.BestFit;
					}
					// If the user defined axis is not set, then use best fit
					else if (SolvoTro.IxsaVex.Charting.AxisScaleType.UserDefined == currentScale)
					{
						// A date with zero ticks counts as not set. If either bound is unset, or
						// the max is not after the min, the date axis falls back to best fit
						// rather than a user range. The time part is added on top of the date part
						// to form each bound.
						if ((0 == this.DateMaxAxisValueUser.Date.Ticks) ||
							(0 == this.DateMinAxisValueUser.Date.Ticks))
						{
                            currentScale = SolvoTro.IxsaVex.Charting.AxisScaleType.BestFit;
						}
                        else
                        {
                            DateTime dtMin = new DateTime(DateMinAxisValueUser.Date.Ticks);
                            dtMin = dtMin.AddTicks(DateMinAxisValueUser.Time.Ticks);

                            DateTime dtMax = new DateTime(DateMaxAxisValueUser.Date.Ticks);
                            dtMax = dtMax.AddTicks(DateMaxAxisValueUser.Time.Ticks);

                            if (dtMax <= dtMin)
                            {
                                currentScale = SolvoTro.IxsaVex.Charting.AxisScaleType.BestFit;
                            }

                        }
					}
				}

				switch( currentScale )
				{
					case SolvoTro.IxsaVex.Charting.AxisScaleType.ZeroOrigin:
						// Use user defined values
						this.activeMaxValue = maxAxisValueCalculated;
						// A zero-origin scale always includes zero. An all-negative max is raised
						// to 0, and an all-positive min is lowered to 0.
						if (this.activeMaxValue < 0.0)
							this.activeMaxValue = 0.0;

						if (minAxisValueCalculated > 0.0)
							this.activeMinValue = 0.0;
						else
							this.activeMinValue = minAxisValueCalculated;
						break;

					case SolvoTro.IxsaVex.Charting.AxisScaleType.UserDefined:
						// Use user defined values
						if (SolvoTro.IxsaVex.Charting.AxisMode.Date == this.AxisMode)
						{
                            // These bounds have already passed the checks above, so the max is
                            // known to be after the min.
                            DateTime dtMin = new DateTime(DateMinAxisValueUser.Date.Ticks);
                            dtMin = dtMin.AddTicks(DateMinAxisValueUser.Time.Ticks);

                            DateTime dtMax = new DateTime(DateMaxAxisValueUser.Date.Ticks);
                            dtMax = dtMax.AddTicks(DateMaxAxisValueUser.Time.Ticks);

							this.activeMinValue = dtMin.Ticks;
							this.activeMaxValue = dtMax.Ticks;
						}
						else
						{
							// User bounds are used only when the max is strictly greater than the
							// min. Otherwise the calculated range is used.
							if (userMaxValue > userMinValue)
							{
								this.activeMaxValue = userMaxValue;
								this.activeMinValue = userMinValue;
							}
							else
							{
								this.activeMaxValue = maxAxisValueCalculated;
								this.activeMinValue = minAxisValueCalculated;
							}
						}
						break;

					case SolvoTro.IxsaVex.Charting.AxisScaleType.BestFit:
						this.activeMaxValue = maxAxisValueCalculated;
						this.activeMinValue = minAxisValueCalculated;
						break;
						
					case SolvoTro.IxsaVex.Charting.AxisScaleType.AutoRound:
						// A positive tick count takes priority over the tick interval.
						if (MajorTickCount > 0)
							AutoRoundValuesForTickCount(minAxisValueCalculated, maxAxisValueCalculated, MajorTickCount, out activeMinValue, out activeMaxValue);
						else
							AutoRoundValuesForTickInterval(minAxisValueCalculated, maxAxisValueCalculated, majorTickInterval, out activeMinValue, out activeMaxValue);
						break;
						
					case SolvoTro.IxsaVex.Charting.AxisScaleType.SmartScaling:
						// As with auto rounding, a positive tick count is used before the tick
						// interval.
						if(MajorTickCount > 0)
							SmartScalingValuesForTickCount(minAxisValueCalculated, maxAxisValueCalculated, MajorTickCount, out activeMinValue, out activeMaxValue);
						else
							SmartScalingValuesForTickInterval(minAxisValueCalculated, maxAxisValueCalculated, majorTickInterval, out activeMinValue, out activeMaxValue);
						break;
				}

				// A log axis needs whole powers of ten at both ends, because the log transforms
				// step by one interval span per decade. For example, a max of 350 has log10 of
				// about 2.54, which rounds up to 3 and gives 1000. A min of 0.04 has log10 of
				// about -1.39, which rounds down to -2 and gives 0.01. A max of zero or below has
				// no logarithm, so it falls back to 100. A min of zero or below falls back to 1.
				if (SolvoTro.IxsaVex.Charting.AxisMode.ValueLog == this.AxisMode)
				{
					// Increase max value to next multiple of 10
					if (0.0 >= activeMaxValue)
						activeMaxValue = 100.0;
					else
					{
						double l = Math.Log10( activeMaxValue );
						l = Math.Ceiling( l );
						activeMaxValue = Math.Pow(10, l);
					}

					// Decrease min value to next multiple of 10
					if (0.0 >= activeMinValue)
						activeMinValue = 1.0;
					else
					{
						double lg = Math.Log10( activeMinValue );
						lg = Math.Floor( lg );
						activeMinValue = Math.Pow(10, lg);
					}
				}

				// Calculate the world extents
				this.transformRatio = (maxWorldExtent-minWorldExtent) / (float)(activeMaxValue-activeMinValue);
				
				// Calculate the world space intervals
				this.CalculateIntervalSpan();
			}
			catch( System.Exception ) { }
		}

		/// <summary>
		/// This method simply assigns world extents for the axis based on the rectangle specified and the 
		/// axis type.  If you alter this call, be sure to update the mapping functions further below so that 
		/// they refer to the same extents.
		/// </summary>
		/// <param name="rect">Space to map into.</param>
		public virtual void SetWorldExtents(Rectangle rect)
		{
			// Horizontal axis will be a left to right mapping
			if (isHorizontal)
			{
				// Horizontal extents run left to right and vertical ones top to bottom. The
				// transform and inverse functions assume exactly these extents.
				minWorldExtent = rect.X;
				maxWorldExtent = rect.Right;
			}
			else // Vertical axis will be a top to bottom mapping
			{
				minWorldExtent = rect.Y;
				maxWorldExtent = rect.Bottom;
			}
		}

		/// <summary>
		/// This function returns the distance around the axis line used for hit testing.
		/// </summary>
		/// <returns></returns>
		public virtual float GetHitTestOffset()
		{
			return hitTestOffset;
		}

		/// <summary>This function is used to return the world space between any two tick marks on the axis.  The function will
		/// depend on whether the axis is a linear scaled axis, or a logarithmic axis.</summary>
		public virtual float GetTickIntervalSpan()
		{
			return intervalSpan;
		}

		/// <summary>
		/// After the axis rectangle has been set this function should be called before mapping points. This function
		/// should be handled differently depending on the derived axis type
		/// </summary>
		public virtual void CalculateIntervalSpan()
		{
			if (SolvoTro.IxsaVex.Charting.AxisMode.ValueLog != this.AxisMode)
			{
				this.intervalSpan = 0.0f;
				// In linear and date modes the span is the pixel width of one major tick interval.
				// A zero interval measures one value unit instead. Because it goes through
				// TransformPoint, it must run after transformRatio and the world extents are set.
				if (0.0 == this.MajorTickInterval)
					intervalSpan = Math.Abs( TransformPoint(1.0) - TransformPoint(0.0));
				else
					intervalSpan = Math.Abs( TransformPoint(this.MajorTickInterval) - TransformPoint(0.0));
			}
			else
			{
				// Calculate the number of powers of 10 in our calulated range
				int numPowersBase10 = (int)( Math.Log10(activeMaxValue) - Math.Log10(activeMinValue) );

				// Check for the value to be less than one.
				if (numPowersBase10 < 1)
					numPowersBase10 = 1;

				// Calculate the world space per powers of 10 to find our interval
				intervalSpan = (maxWorldExtent-minWorldExtent) / numPowersBase10;
			}
		}

		#endregion
			
		#region Axis Orientation
		/// <summary>This function simply determines if the axis is horizontal.</summary>
		public bool IsAxisHorizontal()
		{
			return this.isHorizontal;
		}
		/// <summary>This function can be used to alter the axis orientation.</summary>
		public void SetAxisHorizontal(bool horz)
		{
			// Changing orientation changes the alignment rules, so label alignment is recomputed.
			// No layout event is raised here.
			this.isHorizontal = horz;
			this.AxisPositionChanged();
		}
		#endregion

		#region Tick Description String Alignment
		
		/// <summary>
		/// This function is called to automatically adjust the tick mark label alignment to match the position of the axis
		/// </summary>
		public virtual void AxisPositionChanged()
		{
			// Alignment is changed only when AutoAdjustAlignment is on. A rotation angle not
			// covered by any branch, such as a negative angle or one of 360 or more, leaves the
			// alignment as it was. Variable is treated like Left and Bottom.
			if (this.LabelProperties.AutoAdjustAlignment)
			{
				if (this.isHorizontal)
				{
					switch( this.AxisPosition )
					{
						case SolvoTro.IxsaVex.Charting.AxisPositionType.Variable:
						case SolvoTro.IxsaVex.Charting.AxisPositionType.Left:
						case SolvoTro.IxsaVex.Charting.AxisPositionType.Bottom:

							// Check the rotation angle for 0, or 90 degree rotation
							if (0 == this.LabelProperties.RotateAngle)
							{
								this.LabelProperties.HorizontalAlignment = StringAlignment.Center;
								this.LabelProperties.VerticalAlignment = StringAlignment.Near;
							}
							else if (90 == this.LabelProperties.RotateAngle)
							{
								this.LabelProperties.HorizontalAlignment = StringAlignment.Near;
								this.LabelProperties.VerticalAlignment = StringAlignment.Center;
							}
							else if (180 == this.LabelProperties.RotateAngle)
							{
								this.LabelProperties.HorizontalAlignment = StringAlignment.Center;
								this.LabelProperties.VerticalAlignment = StringAlignment.Far;
							}
							else if (270 == this.LabelProperties.RotateAngle)
							{
								this.LabelProperties.HorizontalAlignment = StringAlignment.Far;
								this.LabelProperties.VerticalAlignment = StringAlignment.Center;
							}
							else if ( this.LabelProperties.RotateAngle > 0 && 
								this.LabelProperties.RotateAngle < 90)
							{
								this.LabelProperties.HorizontalAlignment = StringAlignment.Near;
								this.LabelProperties.VerticalAlignment = StringAlignment.Near;
							}
							else if ( this.LabelProperties.RotateAngle > 90 && 
								this.LabelProperties.RotateAngle < 180)
							{
								this.LabelProperties.HorizontalAlignment = StringAlignment.Near;
								this.LabelProperties.VerticalAlignment = StringAlignment.Far;
							}
							else if ( this.LabelProperties.RotateAngle > 180 && 
								this.LabelProperties.RotateAngle < 270)
							{
								this.LabelProperties.HorizontalAlignment = StringAlignment.Far;
								this.LabelProperties.VerticalAlignment = StringAlignment.Far;
							}
							else if ( this.LabelProperties.RotateAngle > 270 && 
								this.LabelProperties.RotateAngle < 360)
							{
								this.LabelProperties.HorizontalAlignment = StringAlignment.Far;
								this.LabelProperties.VerticalAlignment = StringAlignment.Near;
							}

							break;

						// Labels on a Right or Top axis get the opposite alignment to Left and
						// Bottom, so the text falls on the far side of the axis line.
						case SolvoTro.IxsaVex.Charting.AxisPositionType.Right:
						case SolvoTro.IxsaVex.Charting.AxisPositionType.Top:
						
							// Check the rotation angle for 0, or 90 degree rotation
							if (0 == this.LabelProperties.RotateAngle)
							{
								this.LabelProperties.HorizontalAlignment = StringAlignment.Center;
								this.LabelProperties.VerticalAlignment = StringAlignment.Far;
							}
							else if (90 == this.LabelProperties.RotateAngle)
							{
								this.LabelProperties.HorizontalAlignment = StringAlignment.Far;
								this.LabelProperties.VerticalAlignment = StringAlignment.Center;
							}
							else if (180 == this.LabelProperties.RotateAngle)
							{
								this.LabelProperties.HorizontalAlignment = StringAlignment.Center;
								this.LabelProperties.VerticalAlignment = StringAlignment.Near;
							}
							else if (270 == this.LabelProperties.RotateAngle)
							{
								this.LabelProperties.HorizontalAlignment = StringAlignment.Near;
								this.LabelProperties.VerticalAlignment = StringAlignment.Center;
							}
							else if ( this.LabelProperties.RotateAngle > 0 && 
								this.LabelProperties.RotateAngle < 90)
							{
								this.LabelProperties.HorizontalAlignment = StringAlignment.Far;
								this.LabelProperties.VerticalAlignment = StringAlignment.Far;
							}
							else if ( this.LabelProperties.RotateAngle > 90 && 
								this.LabelProperties.RotateAngle < 180)
							{
								this.LabelProperties.HorizontalAlignment = StringAlignment.Far;
								this.LabelProperties.VerticalAlignment = StringAlignment.Near;
							}
							else if ( this.LabelProperties.RotateAngle > 180 && 
								this.LabelProperties.RotateAngle < 270)
							{
								this.LabelProperties.HorizontalAlignment = StringAlignment.Near;
								this.LabelProperties.VerticalAlignment = StringAlignment.Near;
							}
							else if ( this.LabelProperties.RotateAngle > 270 && 
								this.LabelProperties.RotateAngle < 360)
							{
								this.LabelProperties.HorizontalAlignment = StringAlignment.Near;
								this.LabelProperties.VerticalAlignment = StringAlignment.Far;
							}
							break;
					}
				}
				else
				{
					// Vertical center is set first, so the vertical alignment stays centered for
					// angles that no branch below covers.
					this.LabelProperties.VerticalAlignment = StringAlignment.Center;
					switch( this.AxisPosition )
					{
						case SolvoTro.IxsaVex.Charting.AxisPositionType.Variable:
						case SolvoTro.IxsaVex.Charting.AxisPositionType.Left:
						case SolvoTro.IxsaVex.Charting.AxisPositionType.Bottom:

							// Check the rotation angle for 0, or 90 degree rotation
							if (0 == this.LabelProperties.RotateAngle)
							{
								this.LabelProperties.HorizontalAlignment = StringAlignment.Far;
								this.LabelProperties.VerticalAlignment = StringAlignment.Center;
							}
							else if (90 == this.LabelProperties.RotateAngle)
							{
								this.LabelProperties.HorizontalAlignment = StringAlignment.Center;
								this.LabelProperties.VerticalAlignment = StringAlignment.Near;
							}
							else if (180 == this.LabelProperties.RotateAngle)
							{
								this.LabelProperties.HorizontalAlignment = StringAlignment.Near;
								this.LabelProperties.VerticalAlignment = StringAlignment.Center;
							}
							else if (270 == this.LabelProperties.RotateAngle)
							{
								this.LabelProperties.HorizontalAlignment = StringAlignment.Center;
								this.LabelProperties.VerticalAlignment = StringAlignment.Far;
							}
							else if ( this.LabelProperties.RotateAngle > 0 && 
								this.LabelProperties.RotateAngle < 90)
							{
								this.LabelProperties.HorizontalAlignment = StringAlignment.Far;
								this.LabelProperties.VerticalAlignment = StringAlignment.Near;
							}
							else if ( this.LabelProperties.RotateAngle > 90 && 
								this.LabelProperties.RotateAngle < 180)
							{
								this.LabelProperties.HorizontalAlignment = StringAlignment.Near;
								this.LabelProperties.VerticalAlignment = StringAlignment.Near;
							}
							else if ( this.LabelProperties.RotateAngle > 180 && 
								this.LabelProperties.RotateAngle < 270)
							{
								this.LabelProperties.HorizontalAlignment = StringAlignment.Near;
								this.LabelProperties.VerticalAlignment = StringAlignment.Far;
							}
							else if ( this.LabelProperties.RotateAngle > 270 && 
								this.LabelProperties.RotateAngle < 360)
							{
								this.LabelProperties.HorizontalAlignment = StringAlignment.Far;
								this.LabelProperties.VerticalAlignment = StringAlignment.Far;
							}

							break;

						case SolvoTro.IxsaVex.Charting.AxisPositionType.Right:
						case SolvoTro.IxsaVex.Charting.AxisPositionType.Top:
						
							// Check the rotation angle for 0, or 90 degree rotation
							if (0 == this.LabelProperties.RotateAngle)
							{
								this.LabelProperties.HorizontalAlignment = StringAlignment.Near;
								this.LabelProperties.VerticalAlignment = StringAlignment.Center;
							}
							else if (90 == this.LabelProperties.RotateAngle)
							{
								this.LabelProperties.HorizontalAlignment = StringAlignment.Center;
								this.LabelProperties.VerticalAlignment = StringAlignment.Far;
							}
							else if (180 == this.LabelProperties.RotateAngle)
							{
								this.LabelProperties.HorizontalAlignment = StringAlignment.Far;
								this.LabelProperties.VerticalAlignment = StringAlignment.Center;
							}
							else if (270 == this.LabelProperties.RotateAngle)
							{
								this.LabelProperties.HorizontalAlignment = StringAlignment.Center;
								this.LabelProperties.VerticalAlignment = StringAlignment.Near;
							}
							else if ( this.LabelProperties.RotateAngle > 0 && 
								this.LabelProperties.RotateAngle < 90)
							{
								this.LabelProperties.HorizontalAlignment = StringAlignment.Near;
								this.LabelProperties.VerticalAlignment = StringAlignment.Far;
							}
							else if ( this.LabelProperties.RotateAngle > 90 && 
								this.LabelProperties.RotateAngle < 180)
							{
								this.LabelProperties.HorizontalAlignment = StringAlignment.Far;
								this.LabelProperties.VerticalAlignment = StringAlignment.Far;
							}
							else if ( this.LabelProperties.RotateAngle > 180 && 
								this.LabelProperties.RotateAngle < 270)
							{
								this.LabelProperties.HorizontalAlignment = StringAlignment.Far;
								this.LabelProperties.VerticalAlignment = StringAlignment.Near;
							}
							else if ( this.LabelProperties.RotateAngle > 270 && 
								this.LabelProperties.RotateAngle < 360)
							{
								this.LabelProperties.HorizontalAlignment = StringAlignment.Near;
								this.LabelProperties.VerticalAlignment = StringAlignment.Near;
							}
							break;
					}
				}

			}
		}
		#endregion

		#region Transformation Functions
		
		/// <summary>
		/// Conversion from world to output-based coordinates. These are virtual since different axes will use
		/// different mapping techniques based on the actual value given
		/// </summary>
		/// <param name="point">Any valid floating point value.</param>
		/// <returns>Single width and height or x and y position in output-based coordinates.</returns>
		public override float TransformPoint(double point)
		{
			if (this.isHorizontal)
				return TransformPointHorizontal(point);
			else
				return TransformPointVertical(point);
		}

		#region Overridable Helper Transform Functions

		/// <summary>
		/// Conversion from world to output-based coordinates. These are virtual since different axes will use
		/// different mapping techniques based on the actual value given, This version of the method does not 
		/// account for gap alignment.
		/// </summary>
		/// <param name="point">Any valid floating point value.</param>
		/// <returns>Single width and height or x and y position in output-based coordinates.</returns>
		public float TransformPointNoGapAlign(double point)
		{
			if (this.isHorizontal)
				return TransformPointNoGapAlignHorizontal(point);
			else
				return TransformPointNoGapAlignVertical(point);
		}
		
		public float TransformPointHorizontal(double point)
		{
			// If the user wants to always account for gapalignment - check the flag
			if ((SolvoTro.IxsaVex.Charting.AxisMode.Value == this.AxisMode) && this.IsGapAligned)
			{
				// Gap alignment only applies in plain Value mode. It shifts every value by half a
				// tick interval so points sit centered between tick marks instead of on them.
				return (float)( (point-activeMinValue) * this.transformRatio + this.minWorldExtent) + (this.GetTickIntervalSpan() / 2.0f);
			}

			// If not raw conversion - check base class for logarithmic
			else
			{
				if (SolvoTro.IxsaVex.Charting.AxisMode.ValueLog == this.AxisMode)
					return TransformPointLogHorizontal(point);
				else
					return TransformPointNoGapAlignHorizontal(point);
			}
		}

		/// <summary>This function is used for primitive mapping between value and x-axis space.</summary>
		/// <param name="point"></param>
		/// <returns></returns>
		public float TransformPointNoGapAlignHorizontal(double point)
		{
			if (SolvoTro.IxsaVex.Charting.AxisMode.ValueLog == this.AxisMode)
				return TransformPointLogHorizontal(point);
			else
				return (float)( (point-activeMinValue) * this.transformRatio) + this.minWorldExtent;
		}
		public float TransformPointLogHorizontal(double point)
		{
			// The value must be above zero, because Math.Log10 returns NaN for negatives and
			// negative infinity for zero. Each decade above activeMinValue moves one interval span
			// to the right.
			return (float)( (Math.Log10(point)-Math.Log10(activeMinValue) ) * this.intervalSpan) + this.minWorldExtent;
		}

		/// <summary>This function is used for primitive mapping between value and y-axis space.</summary>
		/// <param name="point"></param>
		/// <returns></returns>
		public float TransformPointVertical(double point)
		{
			// If the user wants to always account for gapalignment - check the flag
			if ((SolvoTro.IxsaVex.Charting.AxisMode.Value == this.AxisMode) && this.IsGapAligned)
			{
				// Screen Y grows downward, so values are subtracted from the bottom extent. For
				// example, with a bottom extent of 400, a ratio of 4 and a min of 0, the value 10
				// maps to 360 before the half-interval shift. When reversed, distance is measured
				// from activeMaxValue instead, and the half-interval shift changes sign.
				if (false == this.propReverseValueDirection)
					return (float)( ((double)this.maxWorldExtent) - (point-activeMinValue) * this.transformRatio) -
						(this.GetTickIntervalSpan() / 2.0f);
				else
					return (float)( ((double)this.maxWorldExtent) - (activeMaxValue-point) * this.transformRatio) +
						(this.GetTickIntervalSpan() / 2.0f);
			}

			// If not raw conversion - check base class for logarithmic
			else
			{
				if (SolvoTro.IxsaVex.Charting.AxisMode.ValueLog == this.AxisMode)
					return TransformPointLogVertical(point);
				else
					return TransformPointNoGapAlignVertical(point);
			}
		}

		/// <summary>This function is used for primitive mapping between value and y-axis space.</summary>
		/// <param name="point"></param>
		/// <returns></returns>
		public float TransformPointNoGapAlignVertical(double point)
		{
			if (SolvoTro.IxsaVex.Charting.AxisMode.ValueLog == this.AxisMode)
				return TransformPointLogVertical(point);
			else
				return maxWorldExtent - (float)(point-activeMinValue) * this.transformRatio;
		}

		/// <summary>This function is used for primitive mapping between value and y-axis space.</summary>
		/// <param name="point"></param>
		/// <returns></returns>
		public float TransformPointLogVertical(double point)
		{
			// Same decade mapping as the horizontal log case, measured upward from the bottom
			// extent because screen Y grows downward.
			return (float)maxWorldExtent - (float)( (Math.Log10(point)-Math.Log10(activeMinValue) ) * this.intervalSpan);
		}

		#endregion

		#region Complex conversions
		/// <summary>Transform from graphic space to world space.</summary>
		/// <param name="point">Coordinate to map</param>
		/// <returns>Double representing world space mapped from graphic space.</returns>
		public override double TransformToValue(System.Drawing.Point point)
		{
			double value = 0.0;
			if (this.isHorizontal)
			{
				if (SolvoTro.IxsaVex.Charting.AxisMode.ValueLog == this.AxisMode)
				{
					// Inverse of the log transform: pixels from the start divided by the span per
					// decade give the decade offset above the min. For example, with min 1, a span
					// of 133.3 and a distance of 266.6, the result is 10^2 = 100. Gap alignment is
					// not undone here.
					value = Math.Pow(10, Math.Log10(activeMinValue) + (point.X-minWorldExtent) / intervalSpan);
				}
				else
				{
					// Inverse of the linear mapping. With min 0, extents starting at 50 and a
					// ratio of 4, x = 250 gives 50.
					value = activeMinValue + ((point.X-minWorldExtent) / transformRatio);
				}
			}
			else
			{
				if (SolvoTro.IxsaVex.Charting.AxisMode.ValueLog == this.AxisMode)
				{
					value = Math.Pow(10, Math.Log10(activeMinValue) + (maxWorldExtent-point.Y) / intervalSpan);
				}
				else
				{
					// Y is measured up from the bottom extent, matching
					// TransformPointNoGapAlignVertical.
					value = activeMinValue + ((maxWorldExtent-point.Y) / transformRatio);
				}
			}
			return value;
		}

		#endregion

		/// <summary>
		/// This function will generate axis lines, gridlines, and tick objects based on the axis position settings.  The axis will
		/// add these objects to its nondependantvisuals list which can be toggle with visible false to hide them.
		/// </summary>
		/// <param name="axisDependant">The primary axis for which this axis is depends on.</param>
		protected void GenerateDependantAxisDrawingObject(Axis2DLinear axisDependant, ArrayList visualGridObjList, ArrayList visualAxisList)
		{
			AxisVisualLinear av = null;

			// maxdep holds the dependant axis's min extent and mindep its max extent, and
			// GridLinear receives them in that order.
			float maxdep = axisDependant.minWorldExtent;
			float mindep = axisDependant.maxWorldExtent;

			try
			{
				// Determine the axis line position using the primary axis settings
				float axisLoc = this.GetDependantAxisZeroLocation(axisDependant);

				PointF start, stop;

				if (this.isHorizontal)
				{
					start = new PointF( this.minWorldExtent, axisLoc );
					stop = new PointF( this.maxWorldExtent, axisLoc );
				}
				else
				{
					start = new PointF( axisLoc, this.minWorldExtent );
					stop = new PointF( axisLoc, this.maxWorldExtent );
				}

				// Build bounding area for the axis
				RectangleF boundaries;
				if (this.isHorizontal)
				{
					boundaries = new RectangleF( start.X, start.Y - this.GetHitTestOffset(), stop.X - start.X, 2 * this.GetHitTestOffset());
				}
				else
				{
					boundaries = new RectangleF( start.X - this.GetHitTestOffset(), start.Y, 2 * this.GetHitTestOffset(), stop.Y - start.Y);
				}

				// Create our axis visual and grid objects
				av = new AxisVisualLinear( this, start, stop, boundaries, this.Offset, this.propAxisLineVisible );

				GridLinear grid = new GridLinear( this, start, stop, maxdep, mindep );

				// Add our grid line to the grid visuals list
				visualGridObjList.Insert(0,grid);

				// Handle origin line
				if (SolvoTro.IxsaVex.Charting.AxisPositionType.Variable != this.AxisPosition &&
					this.DisplayOriginLine &&
					axisDependant.GetActiveMinValue() < 0.0 && axisDependant.GetActiveMaxValue() > 0.0)
				{
					if (this.isHorizontal)
					{
						// Gap alignment is skipped so the origin line sits exactly on zero.
						start.Y = axisDependant.TransformPointNoGapAlign( 0.0 );
						stop.Y = start.Y;
					}
					else
					{
						start.X = axisDependant.TransformPointNoGapAlign( 0.0 );
						stop.X = start.X;
					}

					av.DisplayOriginLine( start, stop );
				}

			}
			catch( System.Exception ) { }

			// Add our axis visual object to the list
			if (null != av)
				visualAxisList.Add( av );
		}

		/// <summary>
		/// This funtion will generate the pixel location of an axis zero value for this axis, if calculated with relation to the 
		/// primary axis used to generate dependant axes
		/// </summary>
		/// <param name="axisDependant">The primary axis to use when calculating the zero value on this axis.</param>
		/// <returns>Single floating point pixel location of the zero value on this axis.</returns>
		protected float GetDependantAxisZeroLocation(Axis2DLinear axisDependant)
		{
			float axisLoc = 0;
			try
			{
				// Determine the axis line position using the primary axis settings
				if (this.isHorizontal)
				{
					switch( AxisPosition )
					{
						case SolvoTro.IxsaVex.Charting.AxisPositionType.Variable:
							// If every dependant value is positive, zero is off the scale. The
							// horizontal axis then goes to the dependant's bottom extent, since
							// vertical mapping runs top to bottom. Otherwise it sits at the
							// dependant's zero.
							if (axisDependant.GetActiveMinValue() > 0.0)
								axisLoc = axisDependant.GetMaxWorldExtent();
							else
								axisLoc = axisDependant.TransformPointNoGapAlign(0.0);
							break;

						case SolvoTro.IxsaVex.Charting.AxisPositionType.Left:
						case SolvoTro.IxsaVex.Charting.AxisPositionType.Bottom:
							axisLoc = axisDependant.GetMaxWorldExtent();
							break;

						case SolvoTro.IxsaVex.Charting.AxisPositionType.Right:
						case SolvoTro.IxsaVex.Charting.AxisPositionType.Top:
							axisLoc = axisDependant.GetMinWorldExtent();
							break;
					}
				}
				else // Vertical axis
				{
					switch( AxisPosition )
					{
						case SolvoTro.IxsaVex.Charting.AxisPositionType.Variable:
							// For a vertical axis, all-positive dependant values place it at the
							// left extent. Otherwise it sits at the dependant's zero.
							if (axisDependant.GetActiveMinValue() > 0.0)
								axisLoc = axisDependant.GetMinWorldExtent();
							else
								axisLoc = axisDependant.TransformPointNoGapAlign(0.0);
							break;

						case SolvoTro.IxsaVex.Charting.AxisPositionType.Left:
						case SolvoTro.IxsaVex.Charting.AxisPositionType.Bottom:
							axisLoc = axisDependant.GetMinWorldExtent();
							break;

						case SolvoTro.IxsaVex.Charting.AxisPositionType.Right:
						case SolvoTro.IxsaVex.Charting.AxisPositionType.Top:
							axisLoc = axisDependant.GetMaxWorldExtent();
							break;
					}
				}
			}
			catch( System.Exception ) { }

			// Returns 0 if the lookup failed or the position matched no case.
			return axisLoc;
		}

		#endregion

		public override void TextPainterPropsChanged()
		{
			// Changes to label text properties, such as rotation, can change the alignment rules,
			// so alignment is rerun.
			this.AxisPositionChanged();
		}

		#endregion

		#region Xml Implementation

		protected override void SerializeToElement(XmlTextWriter writer, TemplateFlags flags)
		{
			try
			{
				base.SerializeToElement (writer, flags);
				// SerializeFromElement reads these elements in this same order, so the two lists
				// must change together.
				writer.WriteElementString("axisPosition", AxisPosition.ToString());
				writer.WriteElementString("displayOriginLine", DisplayOriginLine.ToString());
				writer.WriteElementString("tickDrawStyle", this.TickDrawStyle.ToString());
				DateMinAxisValueUser.SerializeToTemplate(writer, flags, "dateMinAxisValueUser");
				DateMaxAxisValueUser.SerializeToTemplate(writer, flags, "dateMaxAxisValueUser");
				OriginLine.SerializeToTemplate(writer, flags, "originLine");
			}
			catch ( Exception ) { }
		}

		protected override void SerializeFromElement(XmlTextReader reader, TemplateFlags flags)
		{
			try
			{
				base.SerializeFromElement (reader, flags);
				// ReadElementString expects the elements in the order SerializeToElement writes
				// them. Enum names are matched case-insensitively. Any failure stops the remaining
				// reads.
				AxisPosition = (AxisPositionType)Enum.Parse(typeof(AxisPositionType), reader.ReadElementString("axisPosition"), true);
				DisplayOriginLine = Convert.ToBoolean(reader.ReadElementString("displayOriginLine"));
				TickDrawStyle = (TickDrawStyle) Enum.Parse( typeof(TickDrawStyle) , reader.ReadElementString("tickDrawStyle"), true );
				DateMinAxisValueUser.SerializeFromTemplate(reader, flags, "dateMinAxisValueUser");
				DateMaxAxisValueUser.SerializeFromTemplate(reader, flags, "dateMaxAxisValueUser");
				OriginLine.SerializeFromTemplate(reader, flags, "originLine");
			}
			catch ( Exception ) { }
		}

		protected override void WriteToXmlNode (XmlDocument doc, TemplateFlags flags, XmlElement element)
		{
			try
			{
				base.WriteToXmlNode (doc, flags, element);

				// check to ignore this value?
				if(!XmlHelper.IgnoreDefaultValue(flags, this, "AxisPosition"))
					XmlHelper.WriteElementString(doc,element,"axisPosition", AxisPosition.ToString());

				// check to ignore this value?
				if(!XmlHelper.IgnoreDefaultValue(flags, this, "DisplayOriginLine"))
					XmlHelper.WriteElementString(doc,element,"displayOriginLine", DisplayOriginLine.ToString());

				// check to ignore this value?
				if(!XmlHelper.IgnoreDefaultValue(flags, this, "TickDrawStyle"))
					XmlHelper.WriteElementString(doc,element,"tickDrawStyle", this.TickDrawStyle.ToString());

				// check to ignore this value?
				if(!XmlHelper.IgnoreDefaultValue(flags, this, "TickDrawStyle"))
					XmlHelper.WriteElementString(doc,element,"tickDrawStyle", this.TickDrawStyle.ToString());

				// check to ignore this value?
				if(!XmlHelper.IgnoreDefaultValue(flags, this, "Offset"))
					XmlHelper.WriteElementString(doc,element,"offset", Offset.ToString());

				// check to ignore this value?
				if(!XmlHelper.IgnoreDefaultValue(flags, this, "AxisLineVisible"))
					XmlHelper.WriteElementString(doc,element,"axisLineVisible", AxisLineVisible.ToString());

				// A null node means there is nothing to write, so nothing is appended.
				XmlNode n = OriginLine.WriteProperties(doc, flags, "originLine");
				if (null != n)
					element.AppendChild(n);

				n = DateMinAxisValueUser.WriteProperties(doc, flags, "dateMinAxisValueUser");
				if (null != n)
					element.AppendChild(n);

				n = DateMaxAxisValueUser.WriteProperties(doc, flags, "dateMaxAxisValueUser");
				if (null != n)
					element.AppendChild(n);
			}
			catch( System.Exception ) { }

			
			
		}

		protected override void ReadFromXmlNode (XmlNode node, TemplateFlags flags)
		{
			try
			{
				base.ReadFromXmlNode (node, flags);

				// Each element is optional, and a missing one keeps the current value. Setting
				// properties here raises their usual layout and change events.
				if (XmlHelper.DoesElementExist(node, "axisPosition"))
					this.AxisPosition = (AxisPositionType) Enum.Parse( 
						typeof(AxisPositionType) , XmlHelper.ReadElementString(node, "axisPosition"), true );

				if (XmlHelper.DoesElementExist(node, "displayOriginLine"))
					this.DisplayOriginLine = XmlHelper.ReadElementBoolean(node, "displayOriginLine");

				if (XmlHelper.DoesElementExist(node, "tickDrawStyle"))
					this.TickDrawStyle = (TickDrawStyle) Enum.Parse( 
						typeof(TickDrawStyle) , XmlHelper.ReadElementString(node, "tickDrawStyle"), true );

				if (XmlHelper.DoesElementExist(node, "originLine"))
					OriginLine.ReadProperties(XmlHelper.GetChildNode(node, "originLine"), flags);

				if( XmlHelper.DoesElementExist( node, "dateMinAxisValueUser" ) )
					DateMinAxisValueUser.ReadProperties( XmlHelper.GetChildNode( node, "dateMinAxisValueUser" ), flags );

				if( XmlHelper.DoesElementExist( node, "dateMaxAxisValueUser" ) )
					DateMaxAxisValueUser.ReadProperties( XmlHelper.GetChildNode( node, "dateMaxAxisValueUser" ), flags );

				if (XmlHelper.DoesElementExist(node, "offset"))
					this.Offset = XmlHelper.ReadElementInt(node, "offset");

				if (XmlHelper.DoesElementExist(node, "axisLineVisible"))
					this.AxisLineVisible = XmlHelper.ReadElementBoolean(node, "axisLineVisible");
			}
			catch( System.Exception ) { }
		}
		#endregion

	}
}

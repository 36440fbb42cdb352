/*
 * Maps scale values to angles and screen points on a circular arc, and paints the arc's ticks,
 * labels and axis line, while a subclass draws everything else through PaintAngularScaleDevice.
 * PaintScaleDevice runs CalculateLayout first, which rebuilds scaleRect and the degrees-per-unit
 * transformRatio, so the transforms and GetScaleValue work from current geometry. Angles are in
 * degrees and run clockwise on screen from the positive X axis, matching GDI+ arcs. PaintScale
 * steps through the major tick angles and calls DrawTick, GetLabelPoint, SetLabelAlignment and
 * DrawMinorTicks for each one. The angle settings and the reverse flag are written to and read
 * from XML after the base class's settings, and MeterConverter shows a Meter by its device name
 * and recreates it through its parameterless constructor.
 */
using System;
using System.Windows.Forms;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.ComponentModel.Design.Serialization;
using System.Drawing.Design;
using System.Reflection;

using SolvoTro.IxsaVex.Charting;
using System.Xml;


namespace SolvoTro.IxsaVex.Widgets
{
	[Description("Expand to see the angular scale Options")]
	[CLSCompliant(true)]
	[Browsable(true)]
	public abstract partial class AngularScaleDevice : ScaleDeviceBase
	{
		/// <summary>
		/// One full turn in radians; tick angles that pass it are wrapped back by subtracting it.
		/// </summary>
		protected static float circleRadians = (float)(Math.PI * 2);

		/// <summary>
		/// When true, ScaleValueMax sits at StartAngle and ScaleValueMin at StartAngle +
		/// SweepAngle.
		/// </summary>
		internal bool propReverseScale = false;
		[NotifyParentProperty(true)]
		[Category("Scale")]
		[Description("Determines whether scale values draw in the reverse direction.")]
		[DefaultValue(false)]
		public  virtual bool  ReverseScale
		{
			get
			{
				return propReverseScale;
			}

			set
			{
				propReverseScale = value;
				FireChangedEvent();
			}
		}

		internal int propStartAngle = 180;
		[Category("Scale")]
		[Description("Gets and sets the scale's start angle (0 to 360).")]
		[NotifyParentProperty(true)]
		[DefaultValue(180)]
		[Browsable(true)]
		public  int  StartAngle
		{
			get
			{
				return propStartAngle;
			}

			set
			{
				// The value is clamped to 0..360 before the change event fires, so 400 is stored
				// as 360 and -10 as 0.
				propStartAngle = value;
				if (propStartAngle < 0)
				{
					propStartAngle = 0;
				}
				else if (propStartAngle > 360)
				{
					propStartAngle = 360;
				}
				FireChangedEvent();
			}
		}

		internal int propSweepAngle = 180;
		[NotifyParentProperty(true)]
		[Description("Gets and sets the scale's sweep angle (0 to 360).")]
		[Category("Scale")]
		[DefaultValue(180)]
		[Browsable(true)]
		public  int  SweepAngle//end angle
		{
			get
			{
				return propSweepAngle;
			}

			set
			{
				// Clamped the same way as StartAngle; at 360 the last major tick falls on the
				// first.
				propSweepAngle = value;
				if (propSweepAngle < 0)
				{
					propSweepAngle = 0;
				}
				else if (propSweepAngle > 360)
				{
					propSweepAngle = 360;
				}

				FireChangedEvent();
			}
		}

		internal ScaleOffsetDirection propScaleOffsetDirection = ScaleOffsetDirection.Center;
		[NotifyParentProperty(true)]
		[Description("Gets and sets the scale offset direction.")]
		[Browsable(true)]
		[Category("Scale")]
		[DefaultValue(ScaleOffsetDirection.Center)]
		public  ScaleOffsetDirection ScaleOffsetDirection
		{
			get
			{
				return propScaleOffsetDirection;
			}

			set
			{
				propScaleOffsetDirection = value;
				FireChangedEvent();
			}
		}

		/// <summary>
		/// Degrees of arc per scale unit, set by CalculateLayout; value-to-angle conversions
		/// multiply by it, and GetScaleValue divides by it.
		/// </summary>
		protected float transformRatio = 1.0f;
		protected RectangleF scaleRect = new RectangleF();
		/// <summary>
		/// Centre of the arc; all polar transforms and quadrant tests are measured from it.
		/// </summary>
		protected PointF originWorldPoint = new PointF();
		/// <summary>
		/// Radius of the tick circle used by TransformValueToPoint, DrawTick and GetLabelPoint.
		/// </summary>
		protected float radiusToScale;
        internal PointF Origin
        {
            get
            {
                return originWorldPoint;
            }
            set
            {
                originWorldPoint = value;
            }
        }
        internal float Radius
        {
            get
            {
                return radiusToScale;
            }
        }
		internal RectangleF ScaleRectangle
		{
			get
			{
				return scaleRect;
			}
		}

        protected abstract void PaintAngularScaleDevice(PaintEventArgs e);

        private void CommonConstructor()
        {
        }

        /// <summary>
        /// The scale rectangle is rebuilt before the ratio. Example: a sweep of 180 over 0..100
        /// gives 1.8 degrees per unit. A zero range divides in float, so it gives an infinite ratio
        /// rather than throwing.
        /// </summary>
        protected override void CalculateLayout()
		{
			try
			{
                CalculateScaleRect();
                transformRatio = (float)propSweepAngle / (float)(propScaleValueMax - propScaleValueMin);
            }
			catch (Exception) {}
		}


		/// <summary>
		/// Layout is recalculated on every paint, before AutoReSize and the subclass paint, so a
		/// changed angle or range shows on the next repaint; any exception drops the paint
		/// silently.
		/// </summary>
		protected override void PaintScaleDevice(PaintEventArgs e)
		{
			try
			{
                CalculateLayout();

                if (this.AutoSize)
                    this.AutoReSize();
				
				PaintAngularScaleDevice(e);
			}
			catch (Exception) {}
		}

		/// <summary>
		/// Inverts TransformValueToAngle: it finds the clockwise screen angle of devicePoint around
		/// the origin, measures it forward from StartAngle, and converts that offset to units with
		/// transformRatio. If anything throws, it returns 0.
		/// </summary>
		public override double  GetScaleValue(PointF devicePoint)
		{
			double retVal = 0.0;
			try
			{
				PointF relativePoint = new PointF(devicePoint.X - originWorldPoint.X, devicePoint.Y - originWorldPoint.Y);
				relativePoint.Y *= -1; // Since the y-axis is downwards, we cast the y point.
				// Atan only gives -90..90 degrees, so the quadrant switch turns the result into a
				// full clockwise angle; in the QuadrantI case 45 becomes 315. When X is zero, the
				// float division gives infinity or NaN instead of throwing, and the axis and
				// origin cases then set the angle directly.
				float angle = (float)Math.Atan(relativePoint.Y / relativePoint.X);
				double deg = angle * 180 / Math.PI;
				CartesianQuadrant cq = CartesianSpace.FindQuadrant(originWorldPoint, devicePoint);

				switch (cq)
				{
					case CartesianQuadrant.QuadrantI:
						deg = 360 - deg;
						break;
					case CartesianQuadrant.QuadrantII:
						deg = 180 + Math.Abs(deg);
						break;
					case CartesianQuadrant.QuadrantIII:
						deg = 180 - deg;
						break;
					case CartesianQuadrant.QuadrantIV:
						deg = Math.Abs(deg);
						break;
					case CartesianQuadrant.PositiveYAxisLine:
						deg = 270;
						break;
					case CartesianQuadrant.NegativeYAxisLine:
						deg = 90;
						break;
					case CartesianQuadrant.PositiveXAxisLine:
					case CartesianQuadrant.OriginPoint:
						deg = 0;
						break;
					case CartesianQuadrant.NegativeXAxisLine:
						deg = 180;
						break;
				}

				// Angles before the start are moved one turn forward so the offset from StartAngle
				// is never negative; with start 270, a point at 10 degrees counts as 370, an
				// offset of 100.
				if (deg < propStartAngle)
				{
					deg += 360;
				}

				if (propReverseScale == true)
				{
					// Both branches give ScaleValueMax minus the offset in units. Example: start
					// 180, ratio 1.8, max 100, deg 225 gives 25 - 100 = -75, which becomes 75.
					retVal = ((deg - propStartAngle) / transformRatio) - propScaleValueMax;
					if (retVal < 0)
					{
						retVal = Math.Abs(retVal);
					}
					else
					{
						retVal *= -1;
					}
				}
				else
				{
					// Example: start 180, sweep 180 and range 0..100 give ratio 1.8, so a point at
					// 270 degrees reads 90 / 1.8 + 0 = 50.
					retVal = ((deg - propStartAngle) / transformRatio) + propScaleValueMin;
				}
			}
			catch (Exception) {}

			return retVal;
		}


		/// <summary>
		/// Transforms polar point to a cartesian point
		/// </summary>
		public PointF TransformRadialPointForAngle(float angle, float radius)
		{
			float radian = (float)(angle * (Math.PI / 180.0));//(30 * (Math.PI / 180.0)) = .52 radians
			return TransformRadialPointForRadian(radian, radius);
		}

		/// <summary>
		/// Screen y grows downward, so larger angles turn clockwise on screen: 0 degrees lies to
		/// the right of the origin and 90 lies below it.
		/// </summary>
		public PointF TransformRadialPointForRadian(float radian, float radius)
		{
			float x = (float)(radius * Math.Cos(radian));
			float y = (float)(radius * Math.Sin(radian));
			x = x + originWorldPoint.X;
			y = y + originWorldPoint.Y;
			return new PointF(x, y);
		}

		/// <summary>
		/// Values are not clamped, so values outside ScaleValueMin..ScaleValueMax land beyond the
		/// sweep. Example with start 180, sweep 180 and range 0..100: the value 25 maps to 225, or
		/// to 315 when reversed.
		/// </summary>
		public float TransformValueToAngle(double val)
		{
			float angle = 0;
			if (propReverseScale == true)
			{
				angle = (float)(transformRatio * (val - propScaleValueMin));
				// A reversed scale measures back from the end of the sweep, so ScaleValueMin lands
				// at StartAngle + SweepAngle.
				angle = propStartAngle + propSweepAngle - angle;
			}
			else
			{
				angle = (float)(transformRatio * (val - propScaleValueMin));
				angle = angle + propStartAngle;
			}

			return angle;
		}

		public PointF TransformValueToPoint(double val)
		{
			return TransformRadialPointForAngle(TransformValueToAngle(val), radiusToScale);		
		}

		public PointF TransformAngleToPoint(float angle)
		{
			return TransformRadialPointForAngle(angle, radiusToScale);
		}


		protected void PaintScale(PaintEventArgs e)
		{
            // With fewer than two major ticks there is no gap to divide the sweep into, so nothing
            // is drawn.
            if (propMajorTicks < 2)
            {
                return;
            }

			try
			{
				// Major ticks split the sweep into MajorTicks - 1 equal gaps, and the value range
				// is split the same way. For example, 5 major ticks over 180 degrees and 0..100
				// give a tick every 45 degrees, labelled 0, 25, 50, 75 and 100. Minor ticks divide
				// each gap into MinorTicks + 1 parts.
				float sweepRads = ((float)propSweepAngle) * 0.0174532925f; // Math.PI / 180;
				float radianInterval = sweepRads / (float) (propMajorTicks - 1);
				double scaleInterval = (double) (propScaleValueMax - propScaleValueMin) / (propMajorTicks - 1);
				float minorTickInterval = 0.0f;
				if (propMinorTicks > 0)
				{
					minorTickInterval = radianInterval / (float) (propMinorTicks + 1);
				}

				float startRadians = ((float)propStartAngle) * 0.0174532925f; // Math.PI / 180;
				for (int i = 0; i < propMajorTicks; i++)
				{
					///paint major ticks
					DrawTick(e, startRadians, true); 

					///draw labels
					if (propScaleLabelsOn)
					{
						double scaleVal = 0.0;
						if (propReverseScale == true)
						{
							// Reversed labels count down from ScaleValueMax, matching the reversed
							// placement in TransformValueToAngle.
							scaleVal = ScaleValueMax - (scaleInterval * i);
						}
						else
						{
							scaleVal = ScaleValueMin + (scaleInterval * i);
						}
					
						PointF labelPoint = GetLabelPoint(startRadians);
                        // The alignment is stored on the shared label properties object, so it is
                        // recomputed for each label before that label is drawn.
                        SetLabelAlignment(labelPoint);

						string scaleLabel = GetScaleLabel(scaleVal);
						// On a full 360 degree sweep the last major tick lands on the first, so
						// the first label is skipped to keep two values from printing in one
						// place.
						if (i != 0 || propSweepAngle != 360)
						{
							propScaleLabelProperties.DrawString(e, scaleLabel, labelPoint);
						}
					}

					// Draw the minor ticks (if any) between the major ticks.
					if (i < propMajorTicks - 1)
					{
						DrawMinorTicks(e, startRadians, minorTickInterval);
					}
					startRadians += radianInterval;
					// Wrapping keeps the angle within one turn; cos and sin give the same point
					// either way.
					if (startRadians > circleRadians)
					{
						startRadians -= circleRadians;
					}
				}
			}
			catch (Exception) {}
		}

        /// <summary>
        /// This runs only when AutoAdjustAlignment is on. The text anchor is chosen from the
        /// quadrant or axis the label point lies on relative to the origin, and a point on the
        /// origin itself gets Bottom.
        /// </summary>
        protected void SetLabelAlignment(PointF labelPoint)
        {
            if (propScaleLabelProperties.AutoAdjustAlignment)
            {
                CartesianQuadrant cq = CartesianSpace.FindQuadrant(originWorldPoint, labelPoint);

                switch (cq)
                {
                    case CartesianQuadrant.QuadrantI:
                        propScaleLabelProperties.AutoSetAlignment(TextPainter.LabelPosition.TopRight, 0);
                        break;
                    case CartesianQuadrant.QuadrantII:
                        propScaleLabelProperties.AutoSetAlignment(TextPainter.LabelPosition.TopLeft, 0);
                        break;
                    case CartesianQuadrant.QuadrantIII:
                        propScaleLabelProperties.AutoSetAlignment(TextPainter.LabelPosition.BottomLeft, 0);
                        break;
                    case CartesianQuadrant.QuadrantIV:
                        propScaleLabelProperties.AutoSetAlignment(TextPainter.LabelPosition.BottomRight, 0);
                        break;
                    case CartesianQuadrant.PositiveYAxisLine:
                        propScaleLabelProperties.AutoSetAlignment(TextPainter.LabelPosition.Top, 0);
                        break;
                    case CartesianQuadrant.NegativeYAxisLine:
                    case CartesianQuadrant.OriginPoint:
                        propScaleLabelProperties.AutoSetAlignment(TextPainter.LabelPosition.Bottom, 0);
                        break;
                    case CartesianQuadrant.PositiveXAxisLine:
                        propScaleLabelProperties.AutoSetAlignment(TextPainter.LabelPosition.Right, 0);
                        break;
                    case CartesianQuadrant.NegativeXAxisLine:
                        propScaleLabelProperties.AutoSetAlignment(TextPainter.LabelPosition.Left, 0);
                        break;
                }
            }
        }

        /// <summary>
        /// The label goes past the outer end of the tick, plus ScaleLabelOffset: with radius 100,
        /// tick size 10 and offset 5, the label radius is 105 for InsideAxis, 115 for OutsideAxis
        /// and 110 for ThroughAxis. Any other style, or an exception, returns (0, 0).
        /// </summary>
        protected PointF GetLabelPoint(float radian)
        {
            PointF labelPoint = new PointF(0, 0);

			try
			{
				float ticklength = propTickSize;
				switch (propTickDrawStyle)
				{
					case TickDrawStyle.InsideAxis:
						labelPoint = TransformRadialPointForRadian(radian, radiusToScale + ScaleLabelOffset);
						break;
					case TickDrawStyle.OutsideAxis:
						labelPoint = TransformRadialPointForRadian(radian, (radiusToScale + ticklength) + ScaleLabelOffset);
						break;
					case TickDrawStyle.ThroughAxis:
						labelPoint = TransformRadialPointForRadian(radian, radiusToScale + (ticklength / 2) + ScaleLabelOffset);
						break;
				}
			}
			catch (Exception)
			{
				labelPoint = new PointF(0, 0);
			}

			return labelPoint;
		}

		/// <summary>
		/// Steps forward from the major tick at startTickRadian, drawing half-length ticks. With a
		/// 45 degree gap and 3 minor ticks the step is 11.25, giving ticks at 11.25, 22.5 and 33.75
		/// past the major tick, one step short of the next one.
		/// </summary>
		protected void DrawMinorTicks(PaintEventArgs e, float startTickRadian, float interval)
		{
			if (propMinorTicks < 1)
			{
				return;
			}

			try
			{
				float radianInterval = startTickRadian;

				for (int i = 1; i <= propMinorTicks; i++)
				{
					radianInterval += interval;
					if (radianInterval > circleRadians) //6.2831855 = circle radians
					{
						radianInterval -= circleRadians;
					}
					DrawTick(e, radianInterval, false);
				}
			}
			catch (Exception) { }
		}

		/// <summary>
		/// Draws the axis as a GDI+ arc over scaleRect with the same start and sweep as the ticks;
		/// GDI+ arcs also run clockwise from the positive X axis, so the arc agrees with
		/// TransformRadialPointForRadian.
		/// </summary>
		protected void DrawTickScaleLine(System.Windows.Forms.PaintEventArgs e)
		{
			if (!propTickScaleLineOn)
			{
				return;
			}

			try
			{
				System.Drawing.Drawing2D.GraphicsPath path = new System.Drawing.Drawing2D.GraphicsPath();
				path.AddArc(scaleRect, (float) propStartAngle, (float) SweepAngle);
				propTickLineProperties.PaintPath(e, path);
			}
			catch { }
		}

		/// <summary>
		/// Major ticks use TickSize and minor ticks use half of it. The tick runs inward or outward
		/// from the radius, or for ThroughAxis reaches half its length to each side of it.
		/// </summary>
		protected void DrawTick(PaintEventArgs e, float radian, bool isMajorTick)
		{
			try
			{
				float ticklength = propTickSize;
				if (!isMajorTick)
				{
					ticklength = ticklength / 2;
				}

				PointF fromPoint = new PointF(0, 0);
				PointF toPoint = new PointF(0, 0);
				switch (propTickDrawStyle)
				{
					case TickDrawStyle.InsideAxis:
						fromPoint = TransformRadialPointForRadian(radian, radiusToScale);
						toPoint = TransformRadialPointForRadian(radian, radiusToScale - ticklength);
						break;
					case TickDrawStyle.OutsideAxis:
						fromPoint = TransformRadialPointForRadian(radian, radiusToScale);
						toPoint = TransformRadialPointForRadian(radian, radiusToScale + ticklength);
						break;
					case TickDrawStyle.ThroughAxis:
						fromPoint = TransformRadialPointForRadian(radian, radiusToScale - (ticklength / 2));
						toPoint = TransformRadialPointForRadian(radian, radiusToScale + (ticklength / 2));
						break;
				}

				propTickLineProperties.PaintLine(e, fromPoint, toPoint);
			}
			catch(Exception){}
        }


        /// <summary>
        /// The base settings are written first. Each angle setting is left out when
        /// IgnoreDefaultValue says so for these flags, and any exception stops writing silently, so
        /// later elements are omitted.
        /// </summary>
        protected override void WriteDeviceToXmlNode(XmlDocument doc, TemplateWidgetFlags flags, XmlElement element)
        {
            try
            {
                base.WriteDeviceToXmlNode(doc, flags, element);

                if (!XmlHelper.IgnoreDefaultValue(flags, this, "StartAngle"))
                {
                    XmlHelper.WriteElementString(doc, element, "startAngle", StartAngle.ToString());
                }
                if (!XmlHelper.IgnoreDefaultValue(flags, this, "SweepAngle"))
                {
                    XmlHelper.WriteElementString(doc, element, "sweepAngle", SweepAngle.ToString());
                }
                if (!XmlHelper.IgnoreDefaultValue(flags, this, "ScaleOffsetDirection"))
                {
                    XmlHelper.WriteElementString(doc, element, "scaleOffsetDirection", this.ScaleOffsetDirection.ToString());
                }
                if (!XmlHelper.IgnoreDefaultValue(flags, this, "ReverseScale"))
                {
                    XmlHelper.WriteElementString(doc, element, "reverseScale", ReverseScale.ToString());
                }
            }
            catch (Exception) { }
        }

        /// <summary>
        /// Only elements that are present are applied, and they go through the property setters, so
        /// angles are clamped to 0..360 and change events fire. The enum is parsed ignoring case,
        /// and an exception ends reading, so later elements keep their current values.
        /// </summary>
        protected override void ReadDeviceFromXmlNode(XmlNode node, TemplateWidgetFlags flags)
        {
            try
            {
                base.ReadDeviceFromXmlNode(node, flags);

                if (XmlHelper.DoesElementExist(node, "startAngle"))
                {
                    StartAngle = XmlHelper.ReadElementInt(node, "startAngle");
                }
                if (XmlHelper.DoesElementExist(node, "sweepAngle"))
                {
                    SweepAngle = XmlHelper.ReadElementInt(node, "sweepAngle");
                }
                if (XmlHelper.DoesElementExist(node, "scaleOffsetDirection"))
                {
                    this.ScaleOffsetDirection = (ScaleOffsetDirection)Enum.Parse(typeof(ScaleOffsetDirection), XmlHelper.ReadElementString(node, "scaleOffsetDirection"), true);
                }
                if (XmlHelper.DoesElementExist(node, "reverseScale"))
                {
                    ReverseScale = XmlHelper.ReadElementBoolean(node, "reverseScale");
                }
            }
            catch (Exception) { }
        }
    }

    #region Expandable Borrowed code
    /// <summary>
    /// Converts a Meter to its DeviceName for display, and to an InstanceDescriptor for the
    /// parameterless constructor so generated designer code creates it with new Meter(). The false
    /// isComplete flag means its other properties are serialized separately.
    /// </summary>
    internal class MeterConverter : ExpandableObjectConverter
    {
        // Determines whether or not this converter can convert an object to the given type.
        public override bool CanConvertTo(ITypeDescriptorContext context, System.Type destinationType)
        {
            // Tell the design environment that this class can be converted to an InstanceDescriptor.
            if (destinationType == typeof (Meter))
            {
                return true;
            }
            
            if (destinationType == typeof (InstanceDescriptor))
            {
                return true;
            }
            
            return base.CanConvertTo(context, destinationType);
        }

        public override bool CanConvertFrom(ITypeDescriptorContext context, System.Type sourceType)
        {
            if (sourceType == typeof (string))
            {
                return true;
            }
            return base.CanConvertFrom(context, sourceType);
        }

		public override object ConvertTo(ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value, System.Type destinationType)
		{
			if (destinationType == typeof(string) && value is Meter)
            {
                Meter Meter = (Meter) value;
                return Meter.DeviceName;
            }
            
			if (destinationType == typeof(InstanceDescriptor) && value is Meter)
            {
                ConstructorInfo info = null;
                info = typeof(Meter).GetConstructor(System.Type.EmptyTypes);
                return new InstanceDescriptor(info, new object[0], false);
            }
            return base.ConvertTo(context, culture, value, destinationType);
        }
    }
    #endregion
}

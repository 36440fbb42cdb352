/*
 * A Meter is an angular scale that paints zones, the tick scale, needles and an optional border
 * outline, and it hit-tests and serializes its zone and needle lists. The constructors give the
 * needle list and zone list a reference back to the meter and subscribe to the border outline's
 * change event; the finalizer removes those subscriptions. PaintAngularScaleDevice draws in a
 * fixed order so later layers cover earlier ones. It then builds the border path from an outer arc
 * along the scale and an inner arc around the needle hub. XML and image-map output pass through to
 * each list around the base class's own data.
 */
using System;
using System.Windows.Forms;
using System.Xml;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.ComponentModel.Design.Serialization;
using System.Drawing.Design;
using System.Web.UI;

using SolvoTro.IxsaVex.Charting;


namespace SolvoTro.IxsaVex.Widgets
{
    [TypeConverter(typeof(MeterConverter))]
    [Description("Expand to see the Meter device Options")]
    [CLSCompliant(true)]
    [Browsable(true)]
    public partial class Meter : AngularScaleDevice
    {
        /// <summary>
        /// The lists are created once and exposed through getters only, so editors and XML reading
        /// change their contents rather than replace them.
        /// </summary>
        internal MeterZoneList propMeterZoneList = new MeterZoneList();
        [Description("Press the button to pop up the meter zone list dialog.")]
        [PersistenceMode(PersistenceMode.InnerProperty)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
        [Category("Appearance")]
        [Browsable(true)]
        [Editor(typeof(MeterZoneListEditor), typeof(UITypeEditor))]
        [NotifyParentProperty(true)]
        public MeterZoneList MeterZoneList
        {
            get
            {
                return propMeterZoneList;
            }
        }

        internal MeterNeedleList propNeedleList = new MeterNeedleList();
        [PersistenceMode(PersistenceMode.InnerProperty)]
        [Category("Scale")]
        [Description("Press the button to pop up the needle list dialog.")]
        [NotifyParentProperty(true)]
        [Browsable(true)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
        [Editor(typeof(MeterNeedleListEditor), typeof(UITypeEditor))]
        public MeterNeedleList NeedleList
        {
            get
            {
                return propNeedleList;
            }
        }

        /// <summary>
        /// Unlike the lists, the outline can be replaced through the setter, which raises the
        /// change event.
        /// </summary>
        internal BorderOutline propBorderOutline = new BorderOutline();
        [Description("Surrounds the meter with an outline.")]
        [PersistenceMode(PersistenceMode.InnerProperty)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
        [Category("Appearance")]
        [Browsable(true)]
        [NotifyParentProperty(true)]
        public BorderOutline BorderOutline
        {
            get
            {
                return propBorderOutline;
            }
            set
            {
                propBorderOutline = value;
                FireChangedEvent();
            }
        }



        /// <summary>
        /// Degree margins that CalculateStartSweepAngles adds to the hub arc when labels are drawn:
        /// the arc starts 3 degrees earlier and its sweep is 6 longer, which is 3 degrees past each
        /// end of the scale.
        /// </summary>
        protected int startAngOffset = -3;
        protected int sweepAngOffset = 6;



        /// <summary>
        /// This constructor names the device "Meter", and MeterConverter's InstanceDescriptor uses
        /// it.
        /// </summary>
        public Meter() : base("Meter")
        {
            CommonConstructor();
        }

        /// <summary>
        /// Constructs a meter indicator
        /// </summary>
        public Meter(string deviceName) : base(deviceName)
        {
            CommonConstructor();
        }

        ~Meter()
        {
            foreach (MeterZone z in MeterZoneList)
            {
                z.PropertyChangedEvent -= new PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);
            }

            propBorderOutline.PropertyChangedEvent -= new PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);  
        }

        /// <summary>
        /// Both constructors call this, so the needle list points back to this meter, the zone list
        /// has its consumer, and border changes reach PropertyChangedHandler.
        /// </summary>
        private void CommonConstructor()
        {
            propNeedleList.angularScaleDevice = this;
            propMeterZoneList.SetMeterZoneListConsumer(this);
            propBorderOutline.PropertyChangedEvent += new PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);
        }

        public override DeviceType GetDeviceType()
        {
            return DeviceType.Meter;
        }

        /// <summary>
        /// Needles and then zones are walked from the last list entry to the first. Each loop stops
        /// at its first hit, the result is true if either loop finds one, and both loops run even
        /// after a needle hit.
        /// </summary>
        protected override bool IsPointInSubObject(Point p, WidgetMouseEventArgs widgetArgs)
        {
            bool hit = false;
            for (int i = NeedleList.Count - 1; i >= 0; i--)
            {
                NeedleBase needle = (NeedleBase)NeedleList[i];

                if (needle.IsPointInNeedle(p, widgetArgs) == true)
                {
                    hit = true;
                    break;
                }
            }

            for (int i = MeterZoneList.Count - 1; i >= 0; i--)
            {
                MeterZone mZone = (MeterZone)MeterZoneList[i];

                if (mZone.IsPointInZone(p, widgetArgs) == true)
                {
                    hit = true;
                    break;
                }
            }

            return hit;
        }

        protected override void PaintAngularScaleDevice(PaintEventArgs e)
        {
            try
            {
                // Drawing order sets the stacking: zones first, then the axis line and ticks over
                // them, then needles over the scale, then the border last.
                foreach (MeterZone z in MeterZoneList)
                {
                    z.Paint(e, this);
                }

                DrawTickScaleLine(e);

                PaintScale(e);

                foreach (MeterNeedle n in NeedleList)
                {
                    n.Paint(e);
                }

                // The border is skipped while Origin is still (0, 0), because both arcs of the
                // outline are placed around the origin.
                if (Origin != PointF.Empty)
                {
                    GraphicsPath borderPath = CreateMeterPath(BorderOutline.Padding);
                    BorderOutline.AssignPath(borderPath);
                    BorderOutline.Paint(e, new PointF(0f, 0f), new SizeF(Size.Width, Size.Height));
                }
            }
            catch (Exception) { }
        }

        /// <summary>
        /// Returns an empty path when there is no border. Labels with an offset of 0 or more use
        /// PathWithLabels, while labels that are off or have a negative offset use the plain arc
        /// outline. CloseFigure joins the end of the inner arc back to the start of the outer arc.
        /// </summary>
        private GraphicsPath CreateMeterPath(int padding)
        {
            GraphicsPath path = new GraphicsPath();

            try
            {
                if ((this != null) && (BorderOutline.BorderType != BorderType.NoBorder))
                {
                    if (!ScaleLabelsOn)
                    {
                        path = PathWithoutLabels();
                    }
                    else if (ScaleLabelsOn && propScaleLabelOffset >= 0)
                    {
                        path = PathWithLabels();
                    }
                    else if (ScaleLabelsOn && propScaleLabelOffset < 0)
                    {
                        path = PathWithoutLabels();
                    }
                    path.CloseFigure();
                }
            }
            catch (Exception)
            {
            }

            return path;
        }

        /// <summary>
        /// Builds an outer arc along scaleRect, grown by padding on every side, and then an arc
        /// around the needle hub over the part of the circle the scale does not cover; AddArc links
        /// both arcs into one figure.
        /// </summary>
        private GraphicsPath PathWithoutLabels()
        {
            GraphicsPath outlinePath = new GraphicsPath();
            int padding = BorderOutline.Padding;

            try
            {                
                //outer
                RectangleF rect = new RectangleF(scaleRect.X, scaleRect.Y, scaleRect.Width, scaleRect.Height);
                int startAng = this.propStartAngle;
                int sweepAng = this.propSweepAngle;

                if (padding > 0)
                {
                    float tmpcirc = circleRadians * Radius;
                    // The padding is turned into the angle it spans at Radius, and the arc extends
                    // that far past both ends. Radius 100 and padding 10 give 10 / 628.3 * 360 =
                    // 5.73, truncated to 5, so the start moves back 5 and the sweep grows by 11.
                    float ang = (padding % (tmpcirc) / tmpcirc) * 360F;
                    startAng -= (int)ang;
                    sweepAng += (int)(ang * 2F);

                    float tmppad = padding;
                    float tmppad2 = padding * 2;
                    float tmppad3 = padding * 2;

                    rect = new RectangleF(scaleRect.X - tmppad, scaleRect.Y - tmppad, scaleRect.Width + tmppad2, scaleRect.Height + tmppad3);
                }
                outlinePath.AddArc(rect, startAng, sweepAng);

                //inner
                float needleRad = 0;
                foreach (MeterNeedle needle in NeedleList)
                {
                    if (needle.WidthAtBase > needleRad)
                    {
                        needleRad = needle.WidthAtBase;
                    }
                }

                // The hub radius is the widest needle's WidthAtBase taken as a percentage of
                // Radius: Radius 100 and WidthAtBase 20 give 20, plus any padding.
                float rad = Radius * (needleRad / 100.0f);

                if (padding > 0)
                {
                    rad += padding;

                    float tmpcirc = circleRadians * rad;
                    float ang = (padding % (tmpcirc) / tmpcirc) * 360F;
                    startAng = this.propStartAngle - (int)ang;
                    sweepAng = this.propSweepAngle + (int)(ang * 2F);
                }

                RectangleF needleRect = new RectangleF(Origin.X - rad, Origin.Y - rad, rad * 2, rad * 2);
                // The inner arc starts where the outer sweep ends and covers the rest of the turn;
                // start 180 and sweep 180 give an arc from 360 sweeping 180 through the lower
                // half.
                outlinePath.AddArc(needleRect, startAng + sweepAng, (360 - sweepAng));
            }
            catch (Exception) { }

            return outlinePath;
        }

        private GraphicsPath PathWithLabels()
        {
            GraphicsPath outlinePath = new GraphicsPath();
            int padding = BorderOutline.Padding;

            try
            {
                // A throwaway 10 by 10 bitmap supplies a Graphics object for CreatArcPath. The
                // major tick spacing is computed the same way as in PaintScale, and startRadians
                // is passed by ref.
                using (Bitmap bmp = new Bitmap(10, 10))
                using (Graphics g = Graphics.FromImage(bmp))
                {
                    float sweepRads = (float)this.propSweepAngle * 0.0174532925f;
                    float radianInterval = sweepRads / (float)(propMajorTicks - 1);
                    double scaleInterval = (double)(propScaleValueMax - propScaleValueMin) / (double)(propMajorTicks - 1);

                    float startRadians = (float)this.propStartAngle * 0.0174532925f;

                    CreatArcPath(outlinePath, padding, g, radianInterval, scaleInterval, ref startRadians);
                    CreateNeedleArcPath(outlinePath, padding);
                }
            }
            catch (Exception) { }

            return outlinePath;
        }

        /// <summary>
        /// Builds the same hub arc as PathWithoutLabels, but its angles come from
        /// CalculateStartSweepAngles, which also adds the fixed offsets.
        /// </summary>
        private void CreateNeedleArcPath(GraphicsPath outlinePath, int padding)
        {
            float needleRad = 0;
            foreach (MeterNeedle needle in NeedleList)
            {
                if (needle.WidthAtBase > needleRad)
                {
                    needleRad = needle.WidthAtBase;
                }
            }

            float rad = Radius * (needleRad / 100.0f) + padding;
            float startAng;
            float sweepAng;

            CalculateStartSweepAngles(padding, rad, out startAng, out sweepAng);

            RectangleF needleRect = new RectangleF(Origin.X - rad, Origin.Y - rad, rad * 2, rad * 2);
            outlinePath.AddArc(needleRect, startAng + sweepAng, (360 - sweepAng));
        }

        /// <summary>
        /// Example without padding: StartAngle 180 and SweepAngle 180 give 177 and 186. With
        /// padding, the angle the padding spans at the hub radius rad is added at both ends,
        /// truncated to whole degrees.
        /// </summary>
        private void CalculateStartSweepAngles(int padding, float rad, out float startAng, out float sweepAng)
        {
            startAng = this.StartAngle + startAngOffset;
            sweepAng = this.SweepAngle + sweepAngOffset;

            if (padding > 0)
            {
                float tmpcirc = circleRadians * rad;
                float ang = (padding % (tmpcirc) / tmpcirc) * 360F;
                startAng = this.StartAngle + startAngOffset - (int)ang;
                sweepAng = this.SweepAngle + sweepAngOffset + (int)(ang * 2F);
            }
        }
        
        /// <summary>
        /// Widens running bounds with pts[curPt]: the farthest distance from the origin, and the
        /// minimum and maximum X and Y. The ref values are only ever widened, so the caller's
        /// starting values stay unless a point goes past them.
        /// </summary>
        private void DetermineMinMax(PointF[] pts, ref double maxDist, ref float minX, ref float maxX, ref float minY, ref float maxY, int curPt) 
        {
            double dist = GSMath.DistanceBetweenPoints(pts[curPt], originWorldPoint);
            if (dist > maxDist)
            {
                maxDist = dist;
            }
            if (pts[curPt].X < minX)
            {
                minX = pts[curPt].X;
            }
            if (pts[curPt].X > maxX)
            {
                maxX = pts[curPt].X;
            }
            if (pts[curPt].Y < minY)
            {
                minY = pts[curPt].Y;
            }
            if (pts[curPt].Y > maxY)
            {
                maxY = pts[curPt].Y;
            }
        }

        protected override void WriteDeviceToXmlNode(XmlDocument doc, TemplateWidgetFlags flags, XmlElement element)
        {
            try
            {
                base.WriteDeviceToXmlNode(doc, flags, element);

                // The list and outline nodes are appended after the base settings; a null node
                // from WriteProperties adds nothing.
                XmlNode temp = MeterZoneList.WriteProperties(doc, flags, "meterZoneList");
                if (temp != null)
                {
                    element.AppendChild(temp);
                }

                temp = NeedleList.WriteProperties(doc, flags, "needleList");
                if (temp != null)
                {
                    element.AppendChild(temp);
                }

                temp = BorderOutline.WriteProperties(doc, flags, "borderOutline");
                if (temp != null)
                {
                    element.AppendChild(temp);
                }
            }
            catch (Exception) { }
        }

        protected override void ReadDeviceFromXmlNode(XmlNode node, TemplateWidgetFlags flags)
        {
            try
            {
                base.ReadDeviceFromXmlNode(node, flags);

                // Each child is read into the existing object only when its element exists, and an
                // exception stops reading the rest.
                if (XmlHelper.DoesElementExist(node, "meterZoneList"))
                {
                    MeterZoneList.ReadProperties(XmlHelper.GetChildNode(node, "meterZoneList"), flags);
                }

                if (XmlHelper.DoesElementExist(node, "needleList"))
                {
                    NeedleList.ReadProperties(XmlHelper.GetChildNode(node, "needleList"), flags);
                }

                if (XmlHelper.DoesElementExist(node, "borderOutline"))
                {
                    BorderOutline.ReadProperties(XmlHelper.GetChildNode(node, "borderOutline"), flags);
                }
            }
            catch (Exception) { }
        }

        public override void WriteImageMapInfo(System.Web.UI.HtmlTextWriter output)
        {
            // Nothing is written for a hidden meter. Needles receive the meter's Location but
            // zones do not, and the widget's own tags are written after its parts.
            if (IsVisible)
            {
                NeedleList.WriteImageMapInfo(output, Location);
                MeterZoneList.WriteImageMapInfo(output);

                base.WriteImageMapInfo(output); // Write the widget tags.
            }
        }
    }
}

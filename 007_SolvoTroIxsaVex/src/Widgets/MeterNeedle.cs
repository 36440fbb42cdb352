/*
 * Draws a gauge needle on an angular scale device and keeps the device's border label in step with
 * the needle's value. PaintNeedle rebuilds the cached paths needlePath, baseCapPath and endCapPath
 * from Value, the device radius and the percent sizes, then fills and outlines them for the chosen
 * MeterNeedleType. IsPointInNeedle and WriteImageMapInfo read the same cached paths, so they
 * reflect the shape from the most recent paint. The pin builders briefly move the device's Origin
 * while they compute points and then put it back. The settings round-trip through XML elements
 * whose names must match between WriteToXmlNode and ReadFromXmlNode.
 */
using System;
using System.Windows.Forms;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.IO;
using System.Xml;
using System.ComponentModel;
using System.Web.UI;

using SolvoTro.IxsaVex.Charting;

namespace SolvoTro.IxsaVex.Widgets
{
	/// <summary>
	/// Summary description for Needle.
	/// </summary>
    [CLSCompliant(true)]
    [TypeConverter(typeof(MeterNeedleConverter))]
    [Browsable(true)]
    [Description("Expand to see the Needle Options")]
    public class MeterNeedle : NeedleBase
    {
        #region Properties

        /// <summary>
        /// Tip distance as a percent of the device Radius. For example, Length 80 with Radius 200
        /// puts the tip 160 units from the origin. Values below 1 are raised to 1, and there is no
        /// upper clamp, so values above 100 reach past the scale radius.
        /// </summary>
        int propLength = 100;
        [DefaultValue(100)]
        [Browsable(true)]
        [Category("Appearance")]
        [Description("Gets and sets the percent length of the needle.")]
        [NotifyParentProperty(true)]
        public int Length
        {
            get { return propLength; }
            set
            {
                // The raw value is stored first and then corrected, so FireChangedEvent always
                // reports the clamped value. For example, 0 or -5 both end up as 1.
                propLength = value;
                if (propLength < 1)
                {
                    propLength = 1;
                }
                FireChangedEvent();
            }
        }

        /// <summary>
        /// Percent of the device Radius. In the Default type it is the radius of the rounded base
        /// around the origin, and in the pin types it is the radius of the base cap circle. For
        /// example, 5 with Radius 200 gives 10 units, so the base is 20 units across. With 0, the
        /// pin types draw no base cap.
        /// </summary>
        int propWidthAtBase = 5;
        [Description("Gets and sets the base width of the needle.")]
        [Browsable(true)]
        [Category("Appearance")]
        [DefaultValue(5)]
        [NotifyParentProperty(true)]
        public int WidthAtBase
        {
            get { return propWidthAtBase; }
            set
            {
                // Clamped to the range 0 to 100. For example, 150 becomes 100 and -3 becomes 0,
                // and the change event fires after the clamp.
                propWidthAtBase = value;
                if (propWidthAtBase < 0)
                {
                    propWidthAtBase = 0;
                }
                else if (propWidthAtBase > 100)
                {
                    propWidthAtBase = 100;
                }
                FireChangedEvent();
            }
        }

        /// <summary>
        /// Percent of the device Radius used as the end cap circle's radius. Only the
        /// PinWithBaseCapEndCap builder reads it, and 0 leaves the end cap path empty.
        /// </summary>
        int propWidthAtEnd = 5;
        [Category("Appearance")]
        [Description("Gets and sets the width of the needle's end cap.")]
        [Browsable(true)]
        [DefaultValue(5)]
        [NotifyParentProperty(true)]
        public int WidthAtEnd
        {
            get { return propWidthAtEnd; }
            set
            {
                // Same 0 to 100 clamp as WidthAtBase, applied before the change event fires.
                propWidthAtEnd = value;
                if (propWidthAtEnd < 0)
                {
                    propWidthAtEnd = 0;
                }
                else if (propWidthAtEnd > 100)
                {
                    propWidthAtEnd = 100;
                }
                FireChangedEvent();
            }
        }

        /// <summary>
        /// Looked up by name in the device's BorderLabelList after every successful paint. Null or
        /// an empty string turns the label update off.
        /// </summary>
        string propBorderLabelName = "";
        [NotifyParentProperty(true)]
        [Browsable(true)]
        [Description("The name of the BorderLabel in the device's BorderLabelList that will display the value of this needle.")]
        [DefaultValue("")]
        [Category("Label")]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public string BorderLabelName
        {
            get { return propBorderLabelName; }
            set
            {
                propBorderLabelName = value;
                FireChangedEvent();
            }
        }

        /// <summary>
        /// Unlike the percent sizes, the pin width is used directly in drawing units and is not
        /// scaled by Radius. Half of it is the pin's half-width, so 3 gives 1.5 on each side of the
        /// needle's centre line.
        /// </summary>
        int propPinWidth = 3;
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        [Browsable(true)]
        [Category("Appearance")]
        [DefaultValue(3)]
        [PersistenceMode(PersistenceMode.Attribute)]
        [NotifyParentProperty(true)]
        [Description("Gets and sets the base width of the needle.")]
        public int PinWidth
        {
            get { return propPinWidth; }
            set
            {
                // Negative widths become 0, and there is no upper bound.
                propPinWidth = value;
                if (propPinWidth < 0)
                {
                    propPinWidth = 0;
                }
                FireChangedEvent();
            }
        }


        /// <summary>
        /// Selects which path builder and painter run in PaintNeedle, and which cached paths
        /// IsPointInNeedle tests. An enum value that no case handles builds, draws and hits
        /// nothing.
        /// </summary>
        MeterNeedleType propMeterNeedleType = MeterNeedleType.Default;
        [PersistenceMode(PersistenceMode.Attribute)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        [Browsable(true)]
        [Category("Appearance")]
        [DefaultValue(MeterNeedleType.Default)]
        [NotifyParentProperty(true)]
        [Description("Gets and sets the needle type.")]
        public MeterNeedleType MeterNeedleType
        {
            get { return propMeterNeedleType; }
            set
            {
                propMeterNeedleType = value;
                FireChangedEvent();
            }
        }

        /// <summary>
        /// Read only by GeneratePinWithBaseCapEndCapPaths, and only when WidthAtEnd is above 0.
        /// </summary>
        EndCapLocation propEndCapLocation = EndCapLocation.OnScale;
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        [Browsable(true)]
        [Category("Appearance")]
        [DefaultValue(EndCapLocation.OnScale)]
        [NotifyParentProperty(true)]
        [Description("Gets and sets where the end cap is positioned.")]
        [PersistenceMode(PersistenceMode.Attribute)]
        public EndCapLocation EndCapLocation
        {
            get { return propEndCapLocation; }
            set
            {
                propEndCapLocation = value;
                FireChangedEvent();
            }
        }

        /// <summary>
        /// Exposed without a setter, so the same instance lives as long as the needle.
        /// CommonConstructor subscribes to its change event so edits made inside it reach
        /// PropertyChangedHandler. It is filled only for the two pin types.
        /// </summary>
        Background propBaseCapBackground = new Background();
        [Browsable(true)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
        [PersistenceMode(PersistenceMode.InnerProperty)]
        [Category("Appearance")]
        [MergableProperty(false)]
        [ReadOnly(true)]
        [Description("Expand to see background properties.")]
        [NotifyParentProperty(true)]
        public virtual Background BaseCapBackground
        {
            get { return propBaseCapBackground; }
        }

        /// <summary>
        /// Used to stroke the base cap path when BaseCapOutlineEnabled is true. Like the
        /// background, its changes are forwarded through the subscription made in
        /// CommonConstructor.
        /// </summary>
        Line propBaseCapOutline = new Line();
        [Category("Appearance")]
        [PersistenceMode(PersistenceMode.InnerProperty)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
        [Browsable(true)]
        [NotifyParentProperty(true)]
        [Description("Expand to see outline properties.")]
        [ReadOnly(true)]
        public virtual Line BaseCapOutline
        {
            get { return propBaseCapOutline; }
        }

        /// <summary>
        /// Fill for the end cap, used only by PaintPinWithBaseCapEndCap. Its special effects are
        /// re-clipped to endCapPath on every paint.
        /// </summary>
        Background propEndCapBackground = new Background();
        [ReadOnly(true)]
        [PersistenceMode(PersistenceMode.InnerProperty)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
        [Browsable(true)]
        [Category("Appearance")]
        [MergableProperty(false)]
        [Description("Expand to see background properties.")]
        [NotifyParentProperty(true)]
        public virtual Background EndCapBackground
        {
            get { return propEndCapBackground; }
        }

        /// <summary>
        /// Stroke for the end cap, applied only when EndCapOutlineEnabled is true.
        /// </summary>
        Line propEndCapOutline = new Line();
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
        [Browsable(true)]
        [Category("Appearance")]
        [NotifyParentProperty(true)]
        [Description("Expand to see outline properties.")]
        [ReadOnly(true)]
        [PersistenceMode(PersistenceMode.InnerProperty)]
        public virtual Line EndCapOutline
        {
            get { return propEndCapOutline; }
        }

        /// <summary>
        /// Gates only the base cap stroke. The needle body's own outline is controlled by
        /// OutlineEnabled from the base class.
        /// </summary>
        bool propBaseCapOutlineEnabled = true;
        [NotifyParentProperty(true)]
        [Description("Set to true to enable outlines to draw around needle's base cap.")]
        [DefaultValue(true)]
        [Category("Appearance")]
        [Browsable(true)]
        public bool BaseCapOutlineEnabled
        {
            get { return propBaseCapOutlineEnabled; }
            set
            {
                propBaseCapOutlineEnabled = value;
                FireChangedEvent();
            }
        }

        /// <summary>
        /// Gates only the end cap stroke.
        /// </summary>
        bool propEndCapOutlineEnabled = true;
        [Category("Appearance")]
        [DefaultValue(true)]
        [Browsable(true)]
        [NotifyParentProperty(true)]
        [Description("Set to true to enable outlines to draw around needle's end cap.")]
        public bool EndCapOutlineEnabled
        {
            get { return propEndCapOutlineEnabled; }
            set
            {
                propEndCapOutlineEnabled = value;
                FireChangedEvent();
            }
        }

        /// <summary>
        /// Supplies the angle mapping, Radius, Origin, scale labels and the border label list.
        /// While it is null, PaintNeedle does nothing and the cached paths keep whatever they held
        /// before. It is hidden from the designer and from designer serialization.
        /// </summary>
        protected AngularScaleDevice propAngularScaleDevice = null;
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public AngularScaleDevice AngularScaleDevice
        {
            get { return propAngularScaleDevice; }
            set
            {
                propAngularScaleDevice = value;
                FireChangedEvent();
            }
        }

        /// <summary>
        /// The getter passes the base value through and the setter discards what it is given, so
        /// this property cannot be changed through a MeterNeedle.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public override bool NeedleNameOn
        {
            get
            {
                return base.NeedleNameOn; ;
            }
            set
            {
                //nothing needed, need to override the original need name on, because it is not needed in this child class
            }
        }

        /// <summary>
        /// Assignments are ignored, and the value read is whatever the base class holds.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public override int NeedleOffset
        {
            get
            {
                return base.NeedleOffset;
            }
            set
            {
                //nothing needed, need to override the original need name on, because it is not needed in this child class
            }
        }

        /// <summary>
        /// Assignments are ignored. The needle's value is shown through the border label named by
        /// BorderLabelName rather than through the base label.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public override bool LabelOn
        {
            get
            {
                return base.LabelOn;
            }
            set
            {
                //nothing needed, need to override the original need name on, because it is not needed in this child class
            }
        }

        /// <summary>
        /// Hidden from the designer. The getter only forwards the base object.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public override TextPainter LabelProperties
        {
            get
            {
                return base.LabelProperties; 
            }
        }

        /// <summary>
        /// Assignments are ignored, and PaintLabel draws nothing, so this offset has no visible
        /// effect here.
        /// </summary>
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public override int LabelOffset
        {
            get
            {
                return base.LabelOffset;
            }
            set
            {
                //nothing needed, need to override the original need name on, because it is not needed in this child class
            }
        }
        #endregion

        #region Construstors
        /// <summary>
        /// Passes the default name "needle" to the base class and then wires up the child objects'
        /// change events.
        /// </summary>
        public MeterNeedle() : base("needle")
        {
            CommonConstructor();
        }

        public MeterNeedle(string needleName) : base(needleName)
        {
            CommonConstructor();
        }

        /// <summary>
        /// Both constructors call this method. Without it, edits to the cap backgrounds and
        /// outlines would not raise this needle's change notification.
        /// </summary>
        protected void CommonConstructor()
        {
            propBaseCapBackground.PropertyChangedEvent += new PropertyChangedEventHandler(this.PropertyChangedHandler);
            propBaseCapOutline.PropertyChangedEvent += new PropertyChangedEventHandler(PropertyChangedHandler);
            propEndCapBackground.PropertyChangedEvent += new PropertyChangedEventHandler(PropertyChangedHandler);
            propEndCapOutline.PropertyChangedEvent += new PropertyChangedEventHandler(PropertyChangedHandler);
        }

        /// <summary>
        /// Removing a freshly created delegate works because delegate equality compares the target
        /// and the method, so each line removes the matching subscription made in
        /// CommonConstructor.
        /// </summary>
        ~MeterNeedle()
        {
            propBaseCapBackground.PropertyChangedEvent -= new PropertyChangedEventHandler(this.PropertyChangedHandler);
            propBaseCapOutline.PropertyChangedEvent -= new PropertyChangedEventHandler(PropertyChangedHandler);
            propEndCapBackground.PropertyChangedEvent -= new PropertyChangedEventHandler(PropertyChangedHandler);
            propEndCapOutline.PropertyChangedEvent -= new PropertyChangedEventHandler(PropertyChangedHandler);
        }
        #endregion

        #region Methodss

        /// <summary>
        /// Left empty on purpose, because SetBorderLabelValue shows the value in a border label
        /// instead.
        /// </summary>
        protected override void PaintLabel(PaintEventArgs e)
        {
            //Nothing needed
            return;
        }

        /// <summary>
        /// Runs after painting. It needs a device and a non-empty BorderLabelName, and it does
        /// nothing if the device has no label with that name. The text uses LabelFormatMask when
        /// one is set, and otherwise the device's own scale label for Value.
        /// </summary>
        private void SetBorderLabelValue()
        {

            if (propAngularScaleDevice != null && propBorderLabelName != null && propBorderLabelName.Length > 0)
            {
                BorderLabel borderLabel = propAngularScaleDevice.BorderLabelList.GetBorderLabel(propBorderLabelName);
                if(borderLabel != null)
                {
                    if(this.LabelFormatMask != null && this.LabelFormatMask.Length > 0)
                    {
                        borderLabel.Text = this.Value.ToString(LabelFormatMask);
                    }
                    else
                    {
                        borderLabel.Text = this.propAngularScaleDevice.GetScaleLabel(this.Value);
                    }
                }
            }
        }


        /// <summary>
        /// Tests the paths cached by the last paint, so before the first paint every path is null
        /// and the result is false. On a hit it records this needle and its runtime type in
        /// widgetArgs for the caller.
        /// </summary>
        public override bool IsPointInNeedle(Point p, WidgetMouseEventArgs widgetArgs)
        {
            bool result = false;

            if (IsVisible)
            {
                switch (propMeterNeedleType)
                {
                    case MeterNeedleType.Default:
                        // Only the needle body counts for the Default type.
                        if (needlePath != null && needlePath.IsVisible(p))
                        {
                            result = true;
                            widgetArgs.Needle = this;
                            widgetArgs.NeedleType = this.GetType();
                        }
                        break;
                    // Both paths must exist. When WidthAtBase is 0, baseCapPath is empty but not
                    // null, so a hit on the needle body still counts.
                    case MeterNeedleType.PinWithCap:
                        if (needlePath != null && baseCapPath != null && (needlePath.IsVisible(p) || baseCapPath.IsVisible(p)))
                        {
                            result = true;
                            widgetArgs.Needle = this;
                            widgetArgs.NeedleType = this.GetType();
                        }
                        break;
                    // A null in any of the three paths, for example after a failed build, means no
                    // point counts as a hit.
                    case MeterNeedleType.PinWithBaseCapEndCap:
                        if (needlePath != null && baseCapPath != null && endCapPath != null)
                        {
                            if (needlePath.IsVisible(p) || baseCapPath.IsVisible(p) || endCapPath.IsVisible(p))
                            {
                                result = true;
                                widgetArgs.Needle = this;
                                widgetArgs.NeedleType = this.GetType();
                            }
                        }
                        break;
                    default:
                        break;
                }
            }
            return result;
        }

        /// <summary>
        /// The steps run in a fixed order: rebuild the paths, draw them for the current type, then
        /// refresh the border label. Any exception is swallowed, so a failure leaves this frame
        /// without the needle or the label update.
        /// </summary>
        protected override void PaintNeedle(PaintEventArgs e)
        {
            try
            {
                if (propAngularScaleDevice != null)
                {
                    // The paint methods read the path fields directly, so the paths must be
                    // rebuilt from the current Value and size settings before any drawing.
                    GenerateNeedlePath();

                    switch (propMeterNeedleType)
                    {
                        case MeterNeedleType.Default:
                            PaintDefaultNeedle(e);
                            break;
                        case MeterNeedleType.PinWithCap:
                            PaintPinWithCap(e);
                            break;
                        case MeterNeedleType.PinWithBaseCapEndCap:
                            PaintPinWithBaseCapEndCap(e);
                            break;
                        default:
                            break;
                    }

                    SetBorderLabelValue();
                }
            }
            catch (Exception)
            {
                //Nothing for now;
            }
        }

        /// <summary>
        /// Draws the needle body: it clips every special effect of Background to needlePath, fills
        /// the path, and strokes it when OutlineEnabled is true.
        /// </summary>
        protected void PaintDefaultNeedle(PaintEventArgs e)
        {
            foreach (SpecialEffectBase specialEffectBase in this.Background.SpecialEffectList)
            {
                // The clip is set before FillPath so the effects stay inside the needle's shape.
                // The next assignment stores the current path instance itself.
                specialEffectBase.propClipShape = ClipShape.Path;
                specialEffectBase.propClipPath = needlePath;
            }
            
            Background.FillPath(e, needlePath);
            if(this.OutlineEnabled == true)
            {
                Outline.PaintPath(e, needlePath);
            }
        }

        /// <summary>
        /// Draws the body first and the base cap second, so the cap is drawn on top of the pin's
        /// base.
        /// </summary>
        protected void PaintPinWithCap(PaintEventArgs e)
        {
            PaintDefaultNeedle(e);
            foreach (SpecialEffectBase specialEffectBase in this.BaseCapBackground.SpecialEffectList)
            {
                specialEffectBase.propClipShape = ClipShape.Path;
                specialEffectBase.propClipPath = baseCapPath;
            }

			// When WidthAtBase is 0, baseCapPath has no figures, so this fill draws nothing.
			BaseCapBackground.FillPath (e, baseCapPath);

            if (BaseCapOutlineEnabled == true)
            {
                BaseCapOutline.PaintPath(e, baseCapPath);
            }
        }

        /// <summary>
        /// Builds on PaintPinWithCap, so the drawing order is body, then base cap, then end cap,
        /// with the end cap on top of the tip.
        /// </summary>
        protected void PaintPinWithBaseCapEndCap(PaintEventArgs e)
        {
            PaintPinWithCap(e);
            foreach (SpecialEffectBase specialEffectBase in this.EndCapBackground.SpecialEffectList)
            {
                specialEffectBase.propClipShape = ClipShape.Path;
                specialEffectBase.propClipPath = endCapPath;
            }
            EndCapBackground.FillPath(e, endCapPath);
            if (EndCapOutlineEnabled == true)
            {
                EndCapOutline.PaintPath(e, endCapPath);
            }
        }

        /// <summary>
        /// Dispatches on the type alone. Paths the current type does not build are not cleared, but
        /// the matching paint and hit-test cases never read them.
        /// </summary>
        private void GenerateNeedlePath()
        {
            try
            {
                switch (propMeterNeedleType)
                {
                    case MeterNeedleType.Default:
                        GenerateDefaultNeedlePath();
                        break;
                    case MeterNeedleType.PinWithCap:
                        GeneratePinWithCapPaths();
                        break;
                    case MeterNeedleType.PinWithBaseCapEndCap:
                        GeneratePinWithBaseCapEndCapPaths();
                        break;
                    default:
                        break;
                }
            }
            catch (Exception)
            {
                //Nothing for now;
            }
        }

        /// <summary>
        /// Shared between the path builders, the painters, hit testing and the image map. Each
        /// paint replaces them with new objects, and a failed build sets them to null.
        /// </summary>
        GraphicsPath needlePath = null;
        GraphicsPath baseCapPath = null;
        GraphicsPath endCapPath = null;

        /// <summary>
        /// Builds one figure: a line from the tip to one side of the base, a half circle around the
        /// origin, and a line back to the tip. For example, with Radius 200, Length 100 and
        /// WidthAtBase 5, the tip is 200 out and the base circle's radius is 10.
        /// </summary>
        private void GenerateDefaultNeedlePath()
        {
            try
            {
                needlePath = new GraphicsPath();
                float degree = propAngularScaleDevice.TransformValueToAngle(this.Value);
                float tipDistance = propAngularScaleDevice.Radius * ((float)this.propLength / 100);
                PointF pEnd = propAngularScaleDevice.TransformRadialPointForAngle(degree, tipDistance);
                float baseDistance = propAngularScaleDevice.Radius * ((float)this.WidthAtBase / 100);
                // A square centred on the device Origin with side 2 * baseDistance, which AddArc
                // needs to trace the circle of radius baseDistance.
                RectangleF baseRectangle = new RectangleF(
                            this.AngularScaleDevice.Origin.X - baseDistance,
                            this.AngularScaleDevice.Origin.Y - baseDistance,
                            baseDistance * 2,
                            baseDistance * 2);

                // The two base points lie at right angles to the needle's direction, one on each
                // side, both at baseDistance from the origin.
                float degree1 = degree + 90;
                PointF pOrigin_1 = propAngularScaleDevice.TransformRadialPointForAngle(degree1, baseDistance);
                PointF pOrigin_2 = propAngularScaleDevice.TransformRadialPointForAngle(degree1 + 180, baseDistance);

                needlePath.AddLine(pEnd, pOrigin_1);
                // Adds a 180-degree arc starting at degree1. Segments added to an open
                // GraphicsPath join the previous point, so the lines and the arc form a single
                // outline.
                needlePath.AddArc(baseRectangle, degree1, 180);
                needlePath.AddLine(pOrigin_2, pEnd);

            }
            catch (Exception)
            {
                // The body path is dropped on failure, so hit testing then reports no hit on it.
                needlePath = null;
            }

        }

        /// <summary>
        /// The pin body is a strip PinWidth wide running from the origin out to 0.9 of the Radius,
        /// which then narrows to the tip. The optional base cap is a full circle around the origin.
        /// </summary>
        private void GeneratePinWithCapPaths()
        {
            try
            {
                needlePath = new GraphicsPath();
                baseCapPath = new GraphicsPath();
                
                float degree = propAngularScaleDevice.TransformValueToAngle(this.Value);
                float tipDistance = propAngularScaleDevice.Radius * ((float)this.propLength / 100);
                PointF pEnd = propAngularScaleDevice.TransformRadialPointForAngle(degree, tipDistance);

                // For example, PinWidth 3 gives pinRadius 1.5, so each edge of the strip lies 1.5
                // units from the centre line.
                float pinRadius = (float)PinWidth / 2;
                RectangleF baseRectangle = new RectangleF(
                            this.AngularScaleDevice.Origin.X - pinRadius,
                            this.AngularScaleDevice.Origin.Y - pinRadius,
                            (float)PinWidth,
                            (float)PinWidth);
                RectangleF tipRectangle = new RectangleF(
                            pEnd.X - pinRadius,
                            pEnd.Y - pinRadius,
                            (float)PinWidth,
                            (float)PinWidth);

                float degree1 = degree - 90;

                // TransformRadialPointForAngle measures from the device Origin, so the Origin is
                // moved to the point 0.9 * Radius along the needle. That way the next two points
                // are measured across the needle at that spot. For example, with Radius 200 that
                // point is 180 out.
                float distanceToBase = AngularScaleDevice.Radius * 0.9f;
                PointF newOrigin = propAngularScaleDevice.TransformRadialPointForAngle(degree, distanceToBase);
                PointF oldOrigin = new PointF(AngularScaleDevice.Origin.X, AngularScaleDevice.Origin.Y);
                AngularScaleDevice.Origin = new PointF(newOrigin.X, newOrigin.Y);

                PointF pOrigin_1 = AngularScaleDevice.TransformRadialPointForAngle(degree1, pinRadius);
                PointF pOrigin_2 = AngularScaleDevice.TransformRadialPointForAngle(degree1 + 180, pinRadius);

                // The Origin must be restored here, because pOrigin_3 and pOrigin_4, the cap and
                // later paints all measure from the real centre.
                AngularScaleDevice.Origin = new PointF(oldOrigin.X, oldOrigin.Y);

                // pOrigin_3 lies on the same side as pOrigin_2 and pOrigin_4 on the same side as
                // pOrigin_1, so the lines trace one polygon without crossing itself.
                float degree2 = degree + 90;
                PointF pOrigin_3 = AngularScaleDevice.TransformRadialPointForAngle(degree2, pinRadius);
                PointF pOrigin_4 = AngularScaleDevice.TransformRadialPointForAngle(degree2 + 180, pinRadius);

                // These lines join in order: across the origin, an implicit joint up to pOrigin_1,
                // then out to the tip and back to pOrigin_2. CloseFigure then connects the last
                // point to pOrigin_3.
                needlePath.AddLine(pOrigin_3, pOrigin_4);
                needlePath.AddLine(pOrigin_1, pEnd);
                needlePath.AddLine(pEnd, pOrigin_2);
                needlePath.CloseFigure();

                // The cap's radius is WidthAtBase percent of Radius, for example 10 for 5 percent
                // of 200. When WidthAtBase is 0 the path is left empty instead of becoming a
                // zero-size circle.
                if (this.WidthAtBase > 0)
                {
                    float baseDistance = propAngularScaleDevice.Radius * ((float)this.WidthAtBase / 100);
                    baseRectangle = new RectangleF(
                                this.AngularScaleDevice.Origin.X - baseDistance,
                                this.AngularScaleDevice.Origin.Y - baseDistance,
                                baseDistance * 2,
                                baseDistance * 2);

                    baseCapPath.AddArc(baseRectangle, 0, 360);
                    baseCapPath.CloseFigure();
                }
            }
            catch (Exception)
            {
                needlePath = null;
                baseCapPath = null;
            }
        }

        /// <summary>
        /// Builds the same pin body and base cap as GeneratePinWithCapPaths, then adds an optional
        /// end cap circle placed along the needle.
        /// </summary>
        private void GeneratePinWithBaseCapEndCapPaths()
        {
            try
            {
                needlePath = new GraphicsPath();
                baseCapPath = new GraphicsPath();
                endCapPath = new GraphicsPath();

                float degree = propAngularScaleDevice.TransformValueToAngle(this.Value);
                float tipDistance = propAngularScaleDevice.Radius * ((float)this.propLength / 100);
                PointF pEnd = propAngularScaleDevice.TransformRadialPointForAngle(degree, tipDistance);

                float pinRadius = (float)PinWidth / 2;
                RectangleF baseRectangle = new RectangleF(
                            this.AngularScaleDevice.Origin.X - pinRadius,
                            this.AngularScaleDevice.Origin.Y - pinRadius,
                            (float)PinWidth,
                            (float)PinWidth);
                RectangleF tipRectangle = new RectangleF(
                            pEnd.X - pinRadius,
                            pEnd.Y - pinRadius,
                            (float)PinWidth,
                            (float)PinWidth);

                float degree1 = degree - 90;

                // Same temporary move of the Origin as in the single-cap builder, and it is undone
                // before the points that are measured from the real centre.
                float distanceToBase = AngularScaleDevice.Radius * 0.9f;
                PointF newOrigin = propAngularScaleDevice.TransformRadialPointForAngle(degree, distanceToBase);
                PointF oldOrigin = new PointF(AngularScaleDevice.Origin.X, AngularScaleDevice.Origin.Y);
                AngularScaleDevice.Origin = new PointF(newOrigin.X, newOrigin.Y);

                PointF pOrigin_1 = AngularScaleDevice.TransformRadialPointForAngle(degree1, pinRadius);
                PointF pOrigin_2 = AngularScaleDevice.TransformRadialPointForAngle(degree1 + 180, pinRadius);

                AngularScaleDevice.Origin = new PointF(oldOrigin.X, oldOrigin.Y);

                float degree2 = degree + 90;
                PointF pOrigin_3 = AngularScaleDevice.TransformRadialPointForAngle(degree2, pinRadius);
                PointF pOrigin_4 = AngularScaleDevice.TransformRadialPointForAngle(degree2 + 180, pinRadius);

                needlePath.AddLine(pOrigin_3, pOrigin_4);
                needlePath.AddLine(pOrigin_1, pEnd);
                needlePath.AddLine(pEnd, pOrigin_2);
                needlePath.CloseFigure();

                if (this.WidthAtBase > 0)
                {
                    float baseDistance = propAngularScaleDevice.Radius * ((float)this.WidthAtBase / 100);
                    baseRectangle = new RectangleF(
                                this.AngularScaleDevice.Origin.X - baseDistance,
                                this.AngularScaleDevice.Origin.Y - baseDistance,
                                baseDistance * 2,
                                baseDistance * 2);

                    baseCapPath.AddArc(baseRectangle, 0, 360);
                    baseCapPath.CloseFigure();
                }

                // The end cap's radius is WidthAtEnd percent of Radius. For example, with Radius
                // 200 and 5 percent it is 10, so InsideScale puts the centre 190 out and
                // OutsideScale puts it 210 out.
                if (this.WidthAtEnd > 0)
                {
                    float endDistance = propAngularScaleDevice.Radius * ((float)this.WidthAtEnd / 100);
                    PointF endOrigin = new PointF(0, 0);
                    switch (propEndCapLocation)
                    {
                        case EndCapLocation.InsideScale:
                            // Pulling the centre in by its own radius keeps the whole circle
                            // inside the scale radius, with its outer edge touching that radius.
                            float insideDistance = AngularScaleDevice.Radius - endDistance;
                            endOrigin = AngularScaleDevice.TransformRadialPointForAngle(degree, insideDistance);
                            break;
                        case EndCapLocation.OnScale:
                            // Centres the cap on the needle tip, which sits at Length percent of
                            // Radius rather than on the scale radius itself.
                            endOrigin = new PointF(pEnd.X, pEnd.Y);
                            break;
                        case EndCapLocation.OutsideScale:
                            // Pushing the centre out by its radius makes the circle's inner edge
                            // touch the scale radius.
                            float outsideDistance = AngularScaleDevice.Radius + endDistance;
                            endOrigin = AngularScaleDevice.TransformRadialPointForAngle(degree, outsideDistance);
                            break;
                    }
                    // An EndCapLocation that no case handles leaves the centre at (0, 0) in device
                    // coordinates.
                    RectangleF endRectangle = new RectangleF(
                                endOrigin.X - endDistance,
                                endOrigin.Y - endDistance,
                                endDistance * 2,
                                endDistance * 2);

                    endCapPath.AddArc(endRectangle, 0, 360);
                    endCapPath.CloseFigure();
                }
            }
            catch (Exception)
            {
                needlePath = null;
                baseCapPath = null;
                // All three paths are cleared together, so for this type hit testing then reports
                // no hit at all.
                endCapPath = null;
            }
        }

        #endregion

        #region Serialization

        /// <summary>
        /// Writes the base element content first, then each simple setting unless XmlHelper says it
        /// may skip a default. Enum values are written by name. An exception stops the writing
        /// silently and leaves a partly written element.
        /// </summary>
        protected override void WriteToXmlNode(XmlDocument doc, TemplateFlags flags, XmlElement element)
        {
            try
            {
                base.WriteToXmlNode(doc, flags, element);
                if (XmlHelper.IgnoreDefaultValue(flags, this, "Length") == false)
                {
                    XmlHelper.WriteElementString(doc, element, "length", Length.ToString());
                }

                if (XmlHelper.IgnoreDefaultValue(flags, this, "WidthAtBase") == false)
                {
                    XmlHelper.WriteElementString(doc, element, "widthAtBase", WidthAtBase.ToString());
                }

                if (XmlHelper.IgnoreDefaultValue(flags, this, "BorderLabelName") == false)
                {
                    XmlHelper.WriteElementString(doc, element, "borderLabelName", BorderLabelName.ToString());
                }

                if (XmlHelper.IgnoreDefaultValue(flags, this, "WidthAtEnd") == false)
                {
                    XmlHelper.WriteElementString(doc, element, "widthAtEnd", WidthAtEnd.ToString());
                }

                if (XmlHelper.IgnoreDefaultValue(flags, this, "PinWidth") == false)
                {
                    XmlHelper.WriteElementString(doc, element, "pinWidth", PinWidth.ToString());
                }

                if (XmlHelper.IgnoreDefaultValue(flags, this, "MeterNeedleType") == false)
                {
                    XmlHelper.WriteElementString(doc, element, "meterNeedleType", MeterNeedleType.ToString());
                }

                if (XmlHelper.IgnoreDefaultValue(flags, this, "EndCapLocation") == false)
                {
                    XmlHelper.WriteElementString(doc, element, "endCapLocation", this.EndCapLocation.ToString());
                }

                // Each child object decides for itself whether it produces an element. A null
                // result means nothing is appended.
                XmlElement childElement = BaseCapBackground.WriteProperties(doc, flags, "baseCapBackground");
                if (childElement != null)
                {
                    element.AppendChild(childElement);
                }

                childElement = BaseCapOutline.WriteProperties(doc, flags, "baseCapOutline");
                if (childElement != null)
                {
                    element.AppendChild(childElement);
                }

                // The element names written here must match those read in ReadFromXmlNode, or the
                // setting is silently lost when read back.
                if (XmlHelper.IgnoreDefaultValue(flags, this, "BaseCapOutlineEnabled") == false)
                {
                    XmlHelper.WriteElementString(doc, element, "baseCapOutlineEnabled", BaseCapOutlineEnabled.ToString());
                }

                childElement = EndCapBackground.WriteProperties(doc, flags, "endCapBackground");
                if (childElement != null)
                {
                    element.AppendChild(childElement);
                }

                childElement = EndCapOutline.WriteProperties(doc, flags, "endCapOutline");
                if (childElement != null)
                {
                    element.AppendChild(childElement);
                }

                if (XmlHelper.IgnoreDefaultValue(flags, this, "EndCapOutlineEnabled") == false)
                {
                    XmlHelper.WriteElementString(doc, element, "endCapOutlineEnabled", EndCapOutlineEnabled.ToString());
                }

            }
            catch (System.Exception)
            {
                //Nothing for now;
            }
        }

        /// <summary>
        /// Reads only the elements that are present, so missing ones keep their current values.
        /// Assignments go through the property setters, so the clamps and change events apply. An
        /// exception stops the reading but keeps the values already applied.
        /// </summary>
        protected override void ReadFromXmlNode(XmlNode node, TemplateFlags flags)
        {
            try
            {
                base.ReadFromXmlNode(node, flags);
                
                if (XmlHelper.DoesElementExist(node, "length") == true)
                {
                    // Goes through the Length setter, so a stored 0 is read back as 1.
                    Length = XmlHelper.ReadElementInt(node, "length");
                }

                if (XmlHelper.DoesElementExist(node, "widthAtBase") == true)
                {
                    WidthAtBase = XmlHelper.ReadElementInt(node, "widthAtBase");
                }

                if (XmlHelper.DoesElementExist(node, "borderLabelName") == true)
                {
                    BorderLabelName = XmlHelper.ReadElementString(node, "borderLabelName");
                }

                if (XmlHelper.DoesElementExist(node, "widthAtEnd") == true)
                {
                    WidthAtEnd = XmlHelper.ReadElementInt(node, "widthAtEnd");
                }

                if (XmlHelper.DoesElementExist(node, "pinWidth") == true)
                {
                    PinWidth = XmlHelper.ReadElementInt(node, "pinWidth");
                }

                if (XmlHelper.DoesElementExist(node, "meterNeedleType") == true)
                {
                    // The parse ignores case. A name that is not in the enum makes Enum.Parse
                    // throw, which ends the read for every element that follows.
                    MeterNeedleType = (MeterNeedleType)Enum.Parse(typeof(MeterNeedleType), XmlHelper.ReadElementString(node, "meterNeedleType"), true);
                }

                if (XmlHelper.DoesElementExist(node, "endCapLocation") == true)
                {
                    EndCapLocation = (EndCapLocation)Enum.Parse(typeof(EndCapLocation), XmlHelper.ReadElementString(node, "endCapLocation"), true);
                }

                if (XmlHelper.DoesElementExist(node, "baseCapBackground") == true)
                {
                    // The child object reads its own sub-element in place, because the property
                    // has no setter.
                    BaseCapBackground.ReadProperties(XmlHelper.GetChildNode(node, "baseCapBackground"), flags);
                }

                if (XmlHelper.DoesElementExist(node, "baseCapOutline") == true)
                {
                    BaseCapOutline.ReadProperties(XmlHelper.GetChildNode(node, "baseCapOutline"), flags);
                }

                if (XmlHelper.DoesElementExist(node, "baseCapOutlineEnabled") == true)
                {
                    BaseCapOutlineEnabled = XmlHelper.ReadElementBoolean(node, "baseCapOutlineEnabled");
                }

                if (XmlHelper.DoesElementExist(node, "endCapBackground") == true)
                {
                    EndCapBackground.ReadProperties(XmlHelper.GetChildNode(node, "endCapBackground"), flags);
                }

                if (XmlHelper.DoesElementExist(node, "endCapOutline") == true)
                {
                    EndCapOutline.ReadProperties(XmlHelper.GetChildNode(node, "endCapOutline"), flags);
                }

                if (XmlHelper.DoesElementExist(node, "endCapOutlineEnabled") == true)
                {
                    EndCapOutlineEnabled = XmlHelper.ReadElementBoolean(node, "endCapOutlineEnabled");
                }


            }
            catch (System.Exception)
            {
                //Nothing for now;
            }
        }

        #endregion

        #region Image Map Methods
        /// <summary>
        /// The image map area is the cached needle body path from the last paint, without any caps,
        /// and its text is the device's scale label for the current Value.
        /// </summary>
        public override void WriteImageMapInfo(HtmlTextWriter output, Point deviceOffset)
        {
            WriteImageMapInfoHelper(output, deviceOffset, this.needlePath, this.AngularScaleDevice.GetScaleLabel(this.Value));
        }
        #endregion
    }
}

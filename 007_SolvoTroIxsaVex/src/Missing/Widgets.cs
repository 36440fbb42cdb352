// The widget (gauge) classes and halves the first commit lacks: the Widget constructor, the device,
// needle, border-label and meter-needle lists, the border outline, the scale layout of linear and
// angular devices, the stop light, the event args and event switches, and the image map helpers.
using System;
using System.Collections;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Text;
using System.Web;
using System.Web.UI;
using System.Windows.Forms;
using System.Xml;
using SolvoTro.IxsaVex.Charting;
using ButtonState = SolvoTro.IxsaVex.Charting.ButtonState;

namespace SolvoTro.IxsaVex.Charting
{
	public partial class VisualChartObject
	{
		/// <summary>The smallest width or height an object can be resized to.</summary>
		public const int MinimumSize = 10;
	}
}

namespace SolvoTro.IxsaVex.Widgets
{
	public partial class Widget
	{
		/// <summary>A widget of 600 x 400 with a background, a border, no devices and no annotations.</summary>
		public Widget()
		{
			propSize = new Size(600, 400);
			propSmoothingMode = SmoothingMode.AntiAlias;
			propImageMapUrl = "";
			propTooltipText = "";
			propImageMapExtraString = "";
			propEnableWebHotSpots = true;
			propAutoInvalidate = true;
			CreateBackground();
			CreateBorder();
			propDeviceList = new DeviceList();
			propDeviceList.SetWidgetBackPointer(this);
			propAnnotationList = new WidgetAnnotationCollection();
			propAnnotationList.SetAnnotationListConsumer(this);
			propWidgetEventsToEnable = new WidgetEventWrapper();
			propDesigners = new WidgetDesigners(this);
			propTemplate = new TemplateWidget(this);
			propAnimatedGif = new AnimatedGif();
			theCursor = Cursors.Default;
			imageExporter = new ImageExporter(this);
			reconcileRecalcEnabled = true;
		}
	}

	/// <summary>The devices of a widget; each forwards its changes to the widget.</summary>
	public class DeviceList : ArrayList
	{
		internal Widget widget;

		internal void SetWidgetBackPointer(Widget widget)
		{
			this.widget = widget;
		}

		public override int Add(object value)
		{
			if (widget != null)
				((DeviceBase)value).PropertyChangedEvent += new PropertyObject.PropertyChangedEventHandler(widget.PropertyChangedHandler);
			return base.Add(value);
		}

		public override void Remove(object value)
		{
			if (value != null && widget != null)
				((DeviceBase)value).PropertyChangedEvent -= new PropertyObject.PropertyChangedEventHandler(widget.PropertyChangedHandler);
			base.Remove(value);
		}

		public DeviceBase GetDevice(int index)
		{
			return index >= 0 && index < Count ? (DeviceBase)this[index] : null;
		}

		public DeviceBase GetDevice(string name)
		{
			foreach (DeviceBase device in this)
			{
				if (device.DeviceName == name)
					return device;
			}
			return null;
		}

		/// <summary>Places the devices from the layout entries (after skipping numToSkip devices).</summary>
		internal void DeviceLayout(LayoutData layoutData, int numToSkip, Size parentSize)
		{
			if (parentSize.Width <= 0 || parentSize.Height <= 0)
				return;
			for (int i = 0; i < layoutData.Count && i + numToSkip < Count; i++)
				((DeviceBase)this[i + numToSkip]).DeviceLayout(layoutData, i, parentSize);
		}

		internal LayoutData GenerateDeviceLayoutData(Size parentSize)
		{
			LayoutData layoutData = new LayoutData();
			foreach (DeviceBase device in this)
				layoutData.Add(device.GenerateDeviceLayout(parentSize));
			return layoutData;
		}

		public XmlElement WriteProperties(XmlDocument doc, TemplateWidgetFlags flags, string nodeName)
		{
			XmlElement element = doc.CreateElement(nodeName);
			foreach (DeviceBase device in this)
			{
				XmlNode node = device.WriteProperties(doc, flags, "device");
				if (node != null)
					element.AppendChild(node);
			}
			return element.HasChildNodes ? element : null;
		}

		public void ReadProperties(XmlNode node, TemplateWidgetFlags flags)
		{
			if (node == null)
				return;
			foreach (XmlNode child in node.SelectNodes("device"))
			{
				DeviceBase device = DeviceBase.CreateDeviceFromXML(child, flags);
				if (device != null)
					Add(device);
			}
		}

		public void WriteImageMapInfo(HtmlTextWriter output)
		{
			for (int i = Count - 1; i >= 0; i--)
			{
				DeviceBase device = (DeviceBase)this[i];
				if (device.IsVisible)
					device.WriteImageMapInfo(output);
			}
		}
	}

	/// <summary>The needles of a meter; each knows its meter.</summary>
	public class MeterNeedleList : ArrayList
	{
		internal AngularScaleDevice angularScaleDevice;

		public override int Add(object value)
		{
			MeterNeedle needle = (MeterNeedle)value;
			if (angularScaleDevice != null)
			{
				needle.AngularScaleDevice = angularScaleDevice;
				needle.PropertyChangedEvent += new PropertyObject.PropertyChangedEventHandler(angularScaleDevice.PropertyChangedHandlerProxy);
			}
			return base.Add(value);
		}

		public MeterNeedle GetNeedle(int index)
		{
			return index >= 0 && index < Count ? (MeterNeedle)this[index] : null;
		}

		public MeterNeedle GetNeedle(string name)
		{
			foreach (MeterNeedle needle in this)
			{
				if (needle.NeedleName == name)
					return needle;
			}
			return null;
		}

		public XmlElement WriteProperties(XmlDocument doc, TemplateFlags flags, string nodeName)
		{
			XmlElement element = doc.CreateElement(nodeName);
			foreach (MeterNeedle needle in this)
			{
				XmlNode node = needle.WriteProperties(doc, flags, "needle");
				if (node != null)
					element.AppendChild(node);
			}
			return element.HasChildNodes ? element : null;
		}

		public void ReadProperties(XmlNode node, TemplateFlags flags)
		{
			if (node == null)
				return;
			foreach (XmlNode child in node.SelectNodes("needle"))
			{
				MeterNeedle needle = new MeterNeedle();
				needle.ReadProperties(child, flags);
				Add(needle);
			}
		}

		public void WriteImageMapInfo(HtmlTextWriter output, Point deviceOffset)
		{
			for (int i = Count - 1; i >= 0; i--)
			{
				MeterNeedle needle = (MeterNeedle)this[i];
				if (needle.IsVisible)
					needle.WriteImageMapInfo(output, deviceOffset);
			}
		}
	}

	public class MeterNeedleListEditor : System.ComponentModel.Design.CollectionEditor
	{
		public MeterNeedleListEditor(Type type) : base(type) { }
		protected override Type CreateCollectionItemType() { return typeof(MeterNeedle); }
	}

	/// <summary>The border labels of a device.</summary>
	public class WidgetBorderLabelList : BorderLabelList
	{
		protected override BorderLabel CreateBorderLabel()
		{
			return new WidgetBorderLabel();
		}
	}

	public class WidgetBorderLabelListEditor : System.ComponentModel.Design.CollectionEditor
	{
		public WidgetBorderLabelListEditor(Type type) : base(type) { }
		protected override Type CreateCollectionItemType() { return typeof(WidgetBorderLabel); }
	}

	public class DeviceListEditor : System.ComponentModel.Design.CollectionEditor
	{
		public DeviceListEditor(Type type) : base(type) { }
		protected override Type[] CreateNewItemTypes() { return new Type[] { typeof(Meter), typeof(Gauge), typeof(Slider), typeof(Thermometer), typeof(StopLight) }; }
	}

	public class MeterNeedleConverter : ExpandableObjectConverter { }
	public class WidgetBorderLabelConverter : ExpandableObjectConverter { }
	public class WidgetConverter : ExpandableObjectConverter { }

	/// <summary>A border drawn along a path (the outline of a meter) rather than a rectangle.</summary>
	public class BorderOutline : Border
	{
		private int propPadding = 5;
		private GraphicsPath path;

		[DefaultValue(5)]
		public int Padding { get { return propPadding; } set { propPadding = value; FireChangedEvent(); } }

		public void AssignPath(GraphicsPath path)
		{
			this.path = path;
		}

		public override void Paint(PaintEventArgs e, PointF location, SizeF size)
		{
			if (path == null || BorderType == BorderType.NoBorder)
				return;
			using (Pen pen = new Pen(Color.FromArgb((100 - SimpleTransparency) * 255 / 100, SimpleColor), SimpleWidth))
			{
				e.Graphics.DrawPath(pen, path);
			}
		}

		protected override void WriteToXmlNode(XmlDocument doc, TemplateFlags flags, XmlElement element)
		{
			base.WriteToXmlNode(doc, flags, element);
			if (!XmlHelper.IgnoreDefaultValue(flags, this, "Padding")) XmlHelper.WriteElementString(doc, element, "padding", Padding.ToString());
		}

		protected override void ReadFromXmlNode(XmlNode node, TemplateFlags flags)
		{
			base.ReadFromXmlNode(node, flags);
			if (XmlHelper.DoesElementExist(node, "padding")) propPadding = XmlHelper.ReadElementInt(node, "padding");
		}
	}

	/// <summary>A fill of part of a linear scale, from MinValue to MaxValue.</summary>
	public interface IFillCondition
	{
		bool IsVisible();
		double MinValue();
		double MaxValue();
		Background BackgroundFill { get; }
	}

	/// <summary>Which mouse events of the widget are raised.</summary>
	[TypeConverter(typeof(ExpandableObjectConverter))]
	public class WidgetEventWrapper : PropertyObject
	{
		private bool propClick, propMove, propHover, propWheel;

		[DefaultValue(false)] public bool EnableWidgetMouseClickEvent { get { return propClick; } set { propClick = value; } }
		[DefaultValue(false)] public bool EnableWidgetMouseMoveEvent { get { return propMove; } set { propMove = value; } }
		[DefaultValue(false)] public bool EnableWidgetMouseHoverEvent { get { return propHover; } set { propHover = value; } }
		[DefaultValue(false)] public bool EnableWidgetMouseWheelEvent { get { return propWheel; } set { propWheel = value; } }

		protected override void WriteToXmlNode(XmlDocument doc, TemplateFlags flags, XmlElement element)
		{
			if (!XmlHelper.IgnoreDefaultValue(flags, this, "EnableWidgetMouseClickEvent")) XmlHelper.WriteElementString(doc, element, "enableWidgetMouseClickEvent", propClick.ToString());
			if (!XmlHelper.IgnoreDefaultValue(flags, this, "EnableWidgetMouseMoveEvent")) XmlHelper.WriteElementString(doc, element, "enableWidgetMouseMoveEvent", propMove.ToString());
			if (!XmlHelper.IgnoreDefaultValue(flags, this, "EnableWidgetMouseHoverEvent")) XmlHelper.WriteElementString(doc, element, "enableWidgetMouseHoverEvent", propHover.ToString());
			if (!XmlHelper.IgnoreDefaultValue(flags, this, "EnableWidgetMouseWheelEvent")) XmlHelper.WriteElementString(doc, element, "enableWidgetMouseWheelEvent", propWheel.ToString());
		}

		protected override void ReadFromXmlNode(XmlNode node, TemplateFlags flags)
		{
			if (XmlHelper.DoesElementExist(node, "enableWidgetMouseClickEvent")) propClick = XmlHelper.ReadElementBoolean(node, "enableWidgetMouseClickEvent");
			if (XmlHelper.DoesElementExist(node, "enableWidgetMouseMoveEvent")) propMove = XmlHelper.ReadElementBoolean(node, "enableWidgetMouseMoveEvent");
			if (XmlHelper.DoesElementExist(node, "enableWidgetMouseHoverEvent")) propHover = XmlHelper.ReadElementBoolean(node, "enableWidgetMouseHoverEvent");
			if (XmlHelper.DoesElementExist(node, "enableWidgetMouseWheelEvent")) propWheel = XmlHelper.ReadElementBoolean(node, "enableWidgetMouseWheelEvent");
		}
	}

	/// <summary>Opens the widget's design dialogs from the property grid.</summary>
	[TypeConverter(typeof(ExpandableObjectConverter))]
	public class WidgetDesigners
	{
		private Widget widget;

		public WidgetDesigners(Widget widget)
		{
			this.widget = widget;
		}

		[Browsable(false)]
		public Widget Widget { get { return widget; } }
	}

	/// <summary>Holds the widget for the template load/save dialog of the property grid.</summary>
	public class TemplateWidget
	{
		private Widget widget;

		public TemplateWidget(Widget widget)
		{
			this.widget = widget;
		}

		[Browsable(false)]
		public Widget Widget { get { return widget; } }
	}

	public class TemplateWidgetEditor : SolvoTro.IxsaVex.Charting.PropDialogEditor { }

	public class WidgetChangedEventArgs : EventArgs
	{
		public bool Invalidate;
		public Rectangle InvalidateRect;
	}

	public class WidgetSelectionChangedEventArgs : EventArgs
	{
		public bool Selected = true;
	}

	/// <summary>A mouse event on a widget: where, which buttons, and what it hit.</summary>
	public class WidgetMouseEventArgs : EventArgs
	{
		public EventType EventType;
		public ButtonState ButtonState;
		public Point WidgetPoint;
		public MouseButtons MouseButtons;
		public int Clicks;
		public int Delta;
		public object Sender;
		public Type SenderType;
		public PointF DevicePt;
		public double ScaleValue;
		public NeedleBase Needle;
		public Type NeedleType;
		public Bulb Bulb;
		public MeterZone MeterZone;

		public WidgetMouseEventArgs()
		{
		}

		public WidgetMouseEventArgs(EventType type, ButtonState state, Point pt, MouseButtons buttons, int clicks, int delta)
		{
			EventType = type;
			ButtonState = state;
			WidgetPoint = pt;
			MouseButtons = buttons;
			Clicks = clicks;
			Delta = delta;
		}
	}

	/// <summary>The control designer of VBWidgetWin.</summary>
	public class WinWidgetDesigner : System.Windows.Forms.Design.ControlDesigner
	{
		internal bool enableDragBox = true;

		/// <summary>Tells the designer host that every property of the control may have changed.</summary>
		public void MakeAllPropertiesDirty()
		{
			IComponentChangeService service = (IComponentChangeService)GetService(typeof(IComponentChangeService));
			if (service != null && Component != null)
			{
				service.OnComponentChanging(Component, null);
				service.OnComponentChanged(Component, null, null, null);
			}
		}
	}

	public partial class DeviceBase
	{
		protected DeviceBase(string deviceName)
		{
			propDeviceName = deviceName;
			propMarginLeft = propMarginRight = propMarginTop = propMarginBottom = 40;
			propTooltipText = "";
			propBorderLabelList = new WidgetBorderLabelList();
			propBorderLabelList.SetVisualChartObjectBackPointer(this);
			Size = new Size(200, 200);
		}

		/// <summary>The area inside the margins, in device coordinates.</summary>
		protected void CalculateMarginRect()
		{
			marginRect = new RectangleF(propMarginLeft, propMarginTop,
				Math.Max(0, Size.Width - propMarginLeft - propMarginRight), Math.Max(0, Size.Height - propMarginTop - propMarginBottom));
		}
	}

	public abstract partial class LinearScaleDevice
	{
		protected LinearScaleDevice(string deviceName) : base(deviceName)
		{
		}

		/// <summary>The scale is a band ScaleThickness wide at the side ScalePosition names; its extents run
		/// along the band.</summary>
		protected void CalculateScaleRect()
		{
			float thickness = Math.Min(propScaleThickness, IsVertical() ? marginRect.Width : marginRect.Height);
			switch (ScalePosition)
			{
				case ScalePosition.Left:
					scaleRect = new RectangleF(marginRect.X, marginRect.Y, thickness, marginRect.Height);
					break;
				case ScalePosition.Right:
					scaleRect = new RectangleF(marginRect.Right - thickness, marginRect.Y, thickness, marginRect.Height);
					break;
				case ScalePosition.Top:
					scaleRect = new RectangleF(marginRect.X, marginRect.Y, marginRect.Width, thickness);
					break;
				default:
					scaleRect = new RectangleF(marginRect.X, marginRect.Bottom - thickness, marginRect.Width, thickness);
					break;
			}
			scaleRectInt = Rectangle.Round(scaleRect);
			minWorldExtent = IsVertical() ? scaleRect.Top : scaleRect.Left;
			maxWorldExtent = IsVertical() ? scaleRect.Bottom : scaleRect.Right;
		}

		/// <summary>With AutoSize the scale fills the margin area as it is.</summary>
		protected void AutoReSize()
		{
			OriginalReSizing();
		}
	}

	public abstract partial class AngularScaleDevice
	{
		protected AngularScaleDevice(string deviceName) : base(deviceName)
		{
		}

		/// <summary>The arc's centre and radius in the margin area, leaving room for the labels; a half circle
		/// or less sits on the edge ScaleOffsetDirection names.</summary>
		protected void CalculateScaleRect()
		{
			scaleRect = marginRect;
			float labelRoom = ScaleLabelsOn ? Math.Max(0, propScaleLabelOffset) + 15 : 0;
			float radius = Math.Max(1, Math.Min(scaleRect.Width, scaleRect.Height) / 2 - labelRoom);
			PointF centre = new PointF(scaleRect.X + scaleRect.Width / 2, scaleRect.Y + scaleRect.Height / 2);
			if (propSweepAngle <= 180)
			{
				switch (propScaleOffsetDirection)
				{
					case ScaleOffsetDirection.Bottom: centre.Y = scaleRect.Bottom - labelRoom; break;
					case ScaleOffsetDirection.Top: centre.Y = scaleRect.Top + labelRoom; break;
					case ScaleOffsetDirection.Left: centre.X = scaleRect.Left + labelRoom; break;
					case ScaleOffsetDirection.Right: centre.X = scaleRect.Right - labelRoom; break;
				}
			}
			originWorldPoint = centre;
			radiusToScale = radius;
		}

		protected void AutoReSize()
		{
			CalculateScaleRect();
		}
	}

	public partial class Meter
	{
		/// <summary>Adds to the path the arc of the scale, widened by the padding and bulging out at each major
		/// tick around its label.</summary>
		private void CreatArcPath(GraphicsPath outlinePath, int padding, Graphics g, float radianInterval, double scaleInterval, ref float startRadians)
		{
			float radius = Radius + propScaleLabelOffset + padding;
			for (int tick = 0; tick < propMajorTicks; tick++)
			{
				string label = GetScaleLabel(propScaleValueMin + tick * scaleInterval);
				SizeF size = g.MeasureString(label, propScaleLabelProperties.Font);
				float r = radius + Math.Max(size.Width, size.Height);
				float angle = startRadians + tick * radianInterval;
				outlinePath.AddLine(Origin.X + (float)Math.Cos(angle) * r, Origin.Y + (float)Math.Sin(angle) * r,
					Origin.X + (float)Math.Cos(angle + radianInterval / 2) * r, Origin.Y + (float)Math.Sin(angle + radianInterval / 2) * r);
			}
			startRadians += radianInterval * Math.Max(0, propMajorTicks - 1);
		}
	}

	/// <summary>Plane geometry helpers.</summary>
	internal sealed class GSMath
	{
		private GSMath() { }

		public static double DistanceBetweenPoints(PointF a, PointF b)
		{
			double dx = a.X - b.X, dy = a.Y - b.Y;
			return Math.Sqrt(dx * dx + dy * dy);
		}
	}

	/// <summary>Which quadrant about an origin a point lies in (screen Y grows downward).</summary>
	internal sealed class CartesianSpace
	{
		private CartesianSpace() { }

		public static CartesianQuadrant FindQuadrant(PointF origin, PointF p)
		{
			float dx = p.X - origin.X, dy = origin.Y - p.Y;
			if (dx == 0 && dy == 0) return CartesianQuadrant.OriginPoint;
			if (dx == 0) return dy > 0 ? CartesianQuadrant.PositiveYAxisLine : CartesianQuadrant.NegativeYAxisLine;
			if (dy == 0) return dx > 0 ? CartesianQuadrant.PositiveXAxisLine : CartesianQuadrant.NegativeXAxisLine;
			if (dx > 0) return dy > 0 ? CartesianQuadrant.QuadrantI : CartesianQuadrant.QuadrantIV;
			return dy > 0 ? CartesianQuadrant.QuadrantII : CartesianQuadrant.QuadrantIII;
		}
	}

	public partial class Thermometer
	{
		public Thermometer() : this("Thermometer") { }

		public Thermometer(string deviceName) : base(deviceName)
		{
			propThermometerBackground = new Background(0, Color.White);
			propThermometerFill = new Background(0, Color.Red);
			propThermometerWidth = 12;
			propThermometerOffset = 10;
			propBorderLabelName = "";
			propLabelFormatMask = "n";
			needle = new SliderNeedle();
			needle.LinearScaleDevice = this;
			propThermometerBackground.PropertyChangedEvent += new PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);
			propThermometerFill.PropertyChangedEvent += new PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);
		}

		/// <summary>The tube beside the scale and the part of it filled up to the value.</summary>
		private new void OriginalReSizing()
		{
			base.OriginalReSizing();
			PointF valuePt = TransformValueToScreenPoint(Math.Max(ScaleValueMin, Math.Min(ScaleValueMax, propValue)));
			if (IsVertical())
			{
				float x = ScalePosition == ScalePosition.Left ? scaleRect.Right + propThermometerOffset : scaleRect.Left - propThermometerOffset - propThermometerWidth;
				thermometerRect = Rectangle.Round(new RectangleF(x, scaleRect.Top, propThermometerWidth, scaleRect.Height));
				thermometerFillRect = ReverseScale
					? Rectangle.Round(new RectangleF(x, scaleRect.Top, propThermometerWidth, valuePt.Y - scaleRect.Top))
					: Rectangle.Round(new RectangleF(x, valuePt.Y, propThermometerWidth, scaleRect.Bottom - valuePt.Y));
			}
			else
			{
				float y = ScalePosition == ScalePosition.Top ? scaleRect.Bottom + propThermometerOffset : scaleRect.Top - propThermometerOffset - propThermometerWidth;
				thermometerRect = Rectangle.Round(new RectangleF(scaleRect.Left, y, scaleRect.Width, propThermometerWidth));
				thermometerFillRect = ReverseScale
					? Rectangle.Round(new RectangleF(valuePt.X, y, scaleRect.Right - valuePt.X, propThermometerWidth))
					: Rectangle.Round(new RectangleF(scaleRect.Left, y, valuePt.X - scaleRect.Left, propThermometerWidth));
			}
		}

		private void AutoReSizing()
		{
			OriginalReSizing();
		}
	}

	public partial class Slider
	{
		public Slider() : this("Slider") { }

		public Slider(string deviceName) : base(deviceName)
		{
			propSliderBackground = new Background(0, Color.LightGray);
			propNeedleFill = new Background(0, Color.SteelBlue);
			propNeedleFillEnabled = true;
			propSliderWidth = 8;
			propNeedle = new SliderNeedle();
			propNeedle.LinearScaleDevice = this;
			propSliderBackground.PropertyChangedEvent += new PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);
			propNeedleFill.PropertyChangedEvent += new PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);
			propNeedle.PropertyChangedEvent += new PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);
		}

		/// <summary>The slot along the middle of the scale and the part of it filled up to the needle.</summary>
		protected override void CalculateLayout()
		{
			base.CalculateLayout();
			PointF valuePt = TransformValueToScreenPoint(Math.Max(ScaleValueMin, Math.Min(ScaleValueMax, propNeedle.Value)));
			if (IsVertical())
			{
				float x = scaleRect.Left + (scaleRect.Width - propSliderWidth) / 2;
				sliderRect = Rectangle.Round(new RectangleF(x, scaleRect.Top, propSliderWidth, scaleRect.Height));
				needleFillRect = ReverseScale
					? Rectangle.Round(new RectangleF(x, scaleRect.Top, propSliderWidth, valuePt.Y - scaleRect.Top))
					: Rectangle.Round(new RectangleF(x, valuePt.Y, propSliderWidth, scaleRect.Bottom - valuePt.Y));
			}
			else
			{
				float y = scaleRect.Top + (scaleRect.Height - propSliderWidth) / 2;
				sliderRect = Rectangle.Round(new RectangleF(scaleRect.Left, y, scaleRect.Width, propSliderWidth));
				needleFillRect = ReverseScale
					? Rectangle.Round(new RectangleF(valuePt.X, y, scaleRect.Right - valuePt.X, propSliderWidth))
					: Rectangle.Round(new RectangleF(scaleRect.Left, y, valuePt.X - scaleRect.Left, propSliderWidth));
			}
		}
	}

	public partial class LinearNeedle
	{
		public LinearNeedle() : this("needle") { }

		public LinearNeedle(string needleName) : base(needleName)
		{
			propNeedlePosition = NeedlePosition.Outside;
			propNeedleType = NeedleType.Arrow;
			propWidth = 10;
			propHeight = 10;
			needlePath = new GraphicsPath();
		}

		/// <summary>A triangle pointing at the point from the side the needle sits on.</summary>
		private void CreateArrowPath(PointF p, NeedleLocation location)
		{
			PointF back = Back(p, location, propHeight);
			PointF[] tri = Side(back, location, propWidth / 2f);
			needlePath = new GraphicsPath();
			needlePath.AddPolygon(new PointF[] { p, tri[0], tri[1] });
			labelPoint = Back(p, location, propHeight + LabelOffset);
		}

		/// <summary>A bar from the point away from the scale.</summary>
		private void CreateBarPath(PointF p, NeedleLocation location)
		{
			PointF[] near = Side(p, location, propWidth / 2f);
			PointF back = Back(p, location, propHeight);
			PointF[] far = Side(back, location, propWidth / 2f);
			needlePath = new GraphicsPath();
			needlePath.AddPolygon(new PointF[] { near[0], near[1], far[1], far[0] });
			labelPoint = Back(p, location, propHeight + LabelOffset);
		}

		/// <summary>A bar with a notch cut to the point.</summary>
		private void CreateNotchPath(PointF p, NeedleLocation location)
		{
			PointF back = Back(p, location, propHeight);
			PointF[] far = Side(back, location, propWidth / 2f);
			PointF[] mid = Side(Back(p, location, propHeight / 3f), location, propWidth / 2f);
			needlePath = new GraphicsPath();
			needlePath.AddPolygon(new PointF[] { p, mid[0], far[0], far[1], mid[1] });
			labelPoint = Back(p, location, propHeight + LabelOffset);
		}

		/// <summary>The point the distance away from p, on the side of the scale the needle sits.</summary>
		private static PointF Back(PointF p, NeedleLocation location, float distance)
		{
			switch (location)
			{
				case NeedleLocation.Left: return new PointF(p.X - distance, p.Y);
				case NeedleLocation.Right: return new PointF(p.X + distance, p.Y);
				case NeedleLocation.Top: return new PointF(p.X, p.Y - distance);
				default: return new PointF(p.X, p.Y + distance);
			}
		}

		/// <summary>The two points half a width either side of p, across the needle.</summary>
		private static PointF[] Side(PointF p, NeedleLocation location, float half)
		{
			if (location == NeedleLocation.Left || location == NeedleLocation.Right)
				return new PointF[] { new PointF(p.X, p.Y - half), new PointF(p.X, p.Y + half) };
			return new PointF[] { new PointF(p.X - half, p.Y), new PointF(p.X + half, p.Y) };
		}
	}

	public partial class NeedleBase
	{
		/// <summary>Writes the needle's path as a polygon area of the image map, offset by the device.</summary>
		protected void WriteImageMapInfoHelper(HtmlTextWriter output, Point deviceOffset, GraphicsPath path, string label)
		{
			if (path == null || path.PointCount == 0)
				return;
			ImageMapArea.Write(output, path, deviceOffset, ImageMapUrl, TooltipText.Length > 0 ? TooltipText : label, ImageMapExtraString);
		}
	}

	/// <summary>Writes a polygon area of an HTML image map.</summary>
	internal sealed class ImageMapArea
	{
		private ImageMapArea() { }

		public static void Write(HtmlTextWriter output, GraphicsPath path, Point offset, string url, string tooltip, string extra)
		{
			using (GraphicsPath flat = (GraphicsPath)path.Clone())
			{
				flat.Flatten();
				StringBuilder coords = new StringBuilder();
				foreach (PointF p in flat.PathPoints)
				{
					if (coords.Length > 0)
						coords.Append(' ');
					coords.Append((int)(p.X + offset.X)).Append(',').Append((int)(p.Y + offset.Y));
				}
				string href = url == null || url.Length == 0 ? "" : " HREF=\"" + HttpUtility.HtmlAttributeEncode(url) + "\"";
				output.Write(output.NewLine);
				output.Write("<AREA SHAPE=POLY COORDS=\"" + coords + "\"" + href + " ALT=\"" + HttpUtility.HtmlAttributeEncode(tooltip == null ? "" : tooltip) + "\" " + extra + ">");
			}
		}
	}

	public partial class MeterZone
	{

		/// <summary>The ring sector of the meter from ValueStart to ValueEnd, ThicknessPercent of the radius
		/// deep.</summary>
		public void Paint(PaintEventArgs e, Meter meter)
		{
			try
			{
				if (!IsVisible || meter.Radius <= 0)
					return;
				float outer = meter.Radius;
				float inner = outer * (1f - Math.Max(0, Math.Min(100, ThicknessPercent)) / 100f);
				float a1 = meter.TransformValueToAngle(ValueStart), a2 = meter.TransformValueToAngle(ValueEnd);
				PointF c = meter.Origin;
				zonePath = new GraphicsPath();
				zonePath.AddArc(c.X - outer, c.Y - outer, 2 * outer, 2 * outer, a1, a2 - a1);
				if (inner > 0)
					zonePath.AddArc(c.X - inner, c.Y - inner, 2 * inner, 2 * inner, a2, a1 - a2);
				else
					zonePath.AddLine(meter.TransformRadialPointForAngle(a2, 0), c);
				zonePath.CloseFigure();
				Background.FillPath(e, zonePath);
				if (OutlineEnabled)
					Outline.PaintPath(e, zonePath);
			}
			catch (Exception)
			{
			}
		}

		public void WriteImageMapInfo(HtmlTextWriter output, Point deviceOffset)
		{
			if (zonePath != null)
				ImageMapArea.Write(output, zonePath, deviceOffset, ImageMapUrl, TooltipText, ImageMapExtraString);
		}
	}

	public partial class Bulb
	{
		public void WriteImageMapInfo(HtmlTextWriter output, Point deviceOffset)
		{
			if (bulbPath != null)
				ImageMapArea.Write(output, bulbPath, deviceOffset, ImageMapUrl, TooltipText, ImageMapExtraString);
		}
	}

	/// <summary>A stop light or row of lamps: bulbs side by side, each lit or not.</summary>
	public class StopLight : DeviceBase
	{
		private BulbList propBulbList = new BulbList();
		private bool propVertical = true;

		public StopLight() : this("StopLight") { }

		public StopLight(string deviceName) : base(deviceName)
		{
			propBulbList.SetDeviceBackPointer(this);
		}

		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public BulbList BulbList { get { return propBulbList; } }

		[DefaultValue(true)]
		public bool Vertical { get { return propVertical; } set { propVertical = value; FireChangedEvent(); } }

		public override DeviceType GetDeviceType()
		{
			return DeviceType.StopLight;
		}

		/// <summary>The index of the bulb at the point, or -1.</summary>
		public override double GetScaleValue(PointF p)
		{
			for (int i = 0; i < propBulbList.Count; i++)
			{
				if (GetBulbRect(i).Contains(p))
					return i;
			}
			return -1;
		}

		/// <summary>The cell of the bulb: the margin area split evenly along the light.</summary>
		internal RectangleF GetBulbRect(int index)
		{
			CalculateMarginRect();
			int count = Math.Max(1, propBulbList.Count);
			if (propVertical)
			{
				float h = marginRect.Height / count;
				return new RectangleF(marginRect.X, marginRect.Y + index * h, marginRect.Width, h);
			}
			float w = marginRect.Width / count;
			return new RectangleF(marginRect.X + index * w, marginRect.Y, w, marginRect.Height);
		}

		protected override void PaintDevice(PaintEventArgs e)
		{
			for (int i = 0; i < propBulbList.Count; i++)
			{
				Bulb bulb = (Bulb)propBulbList[i];
				if (bulb.IsVisible)
					bulb.PaintBulb(e, GetBulbRect(i));
			}
		}

		protected override void WriteDeviceToXmlNode(XmlDocument doc, TemplateWidgetFlags flags, XmlElement element)
		{
			XmlHelper.WriteElementString(doc, element, "vertical", propVertical.ToString());
			XmlElement bulbs = propBulbList.WriteProperties(doc, flags, "bulbList");
			if (bulbs != null)
				element.AppendChild(bulbs);
		}

		protected override void ReadDeviceFromXmlNode(XmlNode node, TemplateWidgetFlags flags)
		{
			if (XmlHelper.DoesElementExist(node, "vertical")) propVertical = XmlHelper.ReadElementBoolean(node, "vertical");
			XmlNode bulbs = XmlHelper.GetChildNode(node, "bulbList");
			if (bulbs != null)
				propBulbList.ReadProperties(bulbs, flags);
		}

		public override void WriteImageMapInfo(HtmlTextWriter output)
		{
			propBulbList.WriteImageMapInfo(output, Location);
		}
	}
}

namespace SolvoTro.IxsaVex.Designer
{
	/// <summary>The base of the widget design dialogs: edits a copy of a widget in a modal form.</summary>
	public class BaseWidgetDesigner : Form
	{
		private SolvoTro.IxsaVex.Widgets.Widget propWidget;

		public BaseWidgetDesigner()
		{
		}

		public BaseWidgetDesigner(SolvoTro.IxsaVex.Widgets.Widget widget)
		{
			propWidget = widget;
		}

		[Browsable(false)]
		public SolvoTro.IxsaVex.Widgets.Widget Widget { get { return propWidget; } set { propWidget = value; } }
	}
}

namespace SolvoTro.IxsaVex.Designer
{
	/// <summary>Adds a device of the chosen type to a widget.</summary>
	public class DeviceSelector : BaseWidgetDesigner
	{
		private ListBox types = new ListBox();

		public DeviceSelector(SolvoTro.IxsaVex.Widgets.Widget widget) : base(widget)
		{
			Text = "Device Selector";
			types.Dock = DockStyle.Fill;
			foreach (SolvoTro.IxsaVex.Widgets.DeviceType type in Enum.GetValues(typeof(SolvoTro.IxsaVex.Widgets.DeviceType)))
			{
				if (type != SolvoTro.IxsaVex.Widgets.DeviceType.Custom)
					types.Items.Add(type);
			}
			types.DoubleClick += new EventHandler(TypeChosen);
			Controls.Add(types);
		}

		private void TypeChosen(object sender, EventArgs e)
		{
			if (types.SelectedItem == null)
				return;
			Widget.DeviceList.Add(SolvoTro.IxsaVex.Widgets.DeviceBase.CreateDeviceClass((SolvoTro.IxsaVex.Widgets.DeviceType)types.SelectedItem));
			DialogResult = DialogResult.OK;
		}
	}

	/// <summary>Edits where the devices of a widget sit.</summary>
	public class WidgetLayoutDesigner : BaseWidgetDesigner
	{
		public WidgetLayoutDesigner(SolvoTro.IxsaVex.Widgets.Widget widget) : base(widget)
		{
			Text = "Widget Layout";
			PropertyGrid grid = new PropertyGrid();
			grid.Dock = DockStyle.Fill;
			grid.SelectedObjects = widget.DeviceList.ToArray();
			Controls.Add(grid);
			Button ok = new Button();
			ok.Text = "OK";
			ok.Dock = DockStyle.Bottom;
			ok.DialogResult = DialogResult.OK;
			Controls.Add(ok);
		}
	}
}

namespace SolvoTro.IxsaVex.Designer
{
	public partial class WidgetPreviewDesigner
	{
		/// <summary>A preview designer that edits a copy of the widget; OK copies it back.</summary>
		public WidgetPreviewDesigner(SolvoTro.IxsaVex.Widgets.Widget widget)
			: base(widget)
		{
			InitializeComponent();
		}
	}
}

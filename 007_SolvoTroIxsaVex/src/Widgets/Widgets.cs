// The widget (gauge) classes and partial halves: the Widget constructor, the device,
// needle, border-label and meter-needle lists, the border outline, the scale layout of linear and
// angular devices (with their best fit when AutoSize is on), the thermometer and slider lanes, the needle
// shapes, the meter zones and outline, the stop light, a fill condition, the event args and event switches,
// the image map helpers, and the widget design dialogs (device selector, layout designer).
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
			propSmoothingMode = SmoothingMode.HighQuality;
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

	/// <summary>A band of the scale from one value to another, filled with a background.</summary>
	public class FillCondition : IFillCondition
	{
		private double minValue, maxValue;
		private Background fill;

		public FillCondition(double minValue, double maxValue, Background fill)
		{
			this.minValue = minValue;
			this.maxValue = maxValue;
			this.fill = fill;
		}

		public bool IsVisible() { return fill != null; }
		public double MinValue() { return minValue; }
		public double MaxValue() { return maxValue; }
		public Background BackgroundFill { get { return fill; } }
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

	public abstract partial class ScaleDeviceBase
	{
		/// <summary>The size of the widest and of the highest scale label (empty when labels are off).</summary>
		internal SizeF LargestLabel()
		{
			SizeF label = new SizeF(0, 0);
			if (propScaleLabelsOn && propMajorTicks >= 2)
			{
				using (Bitmap bitmap = new Bitmap(1, 1))
				using (Graphics g = Graphics.FromImage(bitmap))
				{
					for (int i = 0; i < propMajorTicks; i++)
					{
						SizeF size = g.MeasureString(GetScaleLabel(propScaleValueMin + (propScaleValueMax - propScaleValueMin) * i / (propMajorTicks - 1)), propScaleLabelProperties.Font);
						label = new SizeF(Math.Max(label.Width, size.Width + 2), Math.Max(label.Height, size.Height));
					}
				}
			}
			return label;
		}
	}

	public abstract partial class LinearScaleDevice
	{
		protected LinearScaleDevice(string deviceName) : base(deviceName)
		{
		}

		/// <summary>The scale is a band ScaleThickness thick, centred across the margin area and running its
		/// length; the ticks stand on the band's edge at the side ScalePosition names.</summary>
		protected void CalculateScaleRect()
		{
			PlaceScale(marginRect, 0);
		}

		/// <summary>Places the band in the area; labelRoom is kept beside the band's labelled edge and the
		/// band and that room together are centred across the area.</summary>
		private void PlaceScale(RectangleF area, float labelRoom)
		{
			float thickness = Math.Max(0, Math.Min(propScaleThickness, (IsVertical() ? area.Width : area.Height) - labelRoom));
			float start = ((IsVertical() ? area.Width : area.Height) - thickness - labelRoom) / 2;
			switch (ScalePosition)
			{
				case ScalePosition.Left:
					scaleRect = new RectangleF(area.X + start + labelRoom, area.Y, thickness, area.Height);
					break;
				case ScalePosition.Right:
					scaleRect = new RectangleF(area.X + start, area.Y, thickness, area.Height);
					break;
				case ScalePosition.Top:
					scaleRect = new RectangleF(area.X, area.Y + start + labelRoom, area.Width, thickness);
					break;
				default:
					scaleRect = new RectangleF(area.X, area.Y + start, area.Width, thickness);
					break;
			}
			scaleRectInt = Rectangle.Round(scaleRect);
			minWorldExtent = IsVertical() ? scaleRect.Top : scaleRect.Left;
			maxWorldExtent = IsVertical() ? scaleRect.Bottom : scaleRect.Right;
		}

		/// <summary>Best fit: the scale and its labels fill the whole device, the margins aside; the ends of
		/// the scale move in by half a label so that the end labels stay inside.</summary>
		protected void AutoReSize()
		{
			SizeF label = LargestLabel();
			RectangleF area = new RectangleF(0, 0, Size.Width, Size.Height);
			float labelRoom = label.Width > 0 ? propScaleLabelOffset + (IsVertical() ? label.Width : label.Height) : 0;
			if (IsVertical())
				area.Inflate(0, -label.Height / 2 - 1);
			else
				area.Inflate(-label.Width / 2 - 1, 0);
			PlaceScale(area, labelRoom);
			if (scaleRect.Width <= 0 || scaleRect.Height <= 0)
				transformRatio = 0;
			else
				transformRatio = (maxWorldExtent - minWorldExtent) / (float)(propScaleValueMax - propScaleValueMin);
		}
	}

	public abstract partial class AngularScaleDevice
	{
		protected AngularScaleDevice(string deviceName) : base(deviceName)
		{
		}

		/// <summary>The circle of the scale: as large as the margin area allows, centred in it or pushed to the
		/// side ScaleOffsetDirection names; scaleRect is the circle's bounding square.</summary>
		protected void CalculateScaleRect()
		{
			float radius = Math.Max(1, Math.Min(marginRect.Width, marginRect.Height) / 2);
			PointF centre = new PointF(marginRect.X + marginRect.Width / 2, marginRect.Y + marginRect.Height / 2);
			switch (propScaleOffsetDirection)
			{
				case ScaleOffsetDirection.Left: centre.X = marginRect.Left + radius; break;
				case ScaleOffsetDirection.Right: centre.X = marginRect.Right - radius; break;
				case ScaleOffsetDirection.Top: centre.Y = marginRect.Top + radius; break;
				case ScaleOffsetDirection.Bottom: centre.Y = marginRect.Bottom - radius; break;
			}
			SetScaleCircle(centre, radius);
		}

		internal void SetScaleCircle(PointF centre, float radius)
		{
			originWorldPoint = centre;
			radiusToScale = radius;
			scaleRect = new RectangleF(centre.X - radius, centre.Y - radius, 2 * radius, 2 * radius);
		}

		/// <summary>Best fit of the swept arc (with its labels) into the device.</summary>
		protected abstract void AutoReSize();

		/// <summary>How far outside ticks reach beyond the scale's radius.</summary>
		internal float TickReach()
		{
			return propTickDrawStyle == TickDrawStyle.OutsideAxis ? propTickSize : propTickDrawStyle == TickDrawStyle.ThroughAxis ? propTickSize / 2f : 0;
		}

		/// <summary>The points that bound the dial of the radius about (0, 0): the hub, both ends of the arc and
		/// each quarter point it passes, and the corners of each label box, which lies outward from its
		/// tick as the labels' automatic alignment puts it.</summary>
		internal PointF[] DialPoints(float radius, float hub)
		{
			System.Collections.Generic.List<PointF> pts = new System.Collections.Generic.List<PointF>();
			pts.Add(new PointF(-hub, -hub));
			pts.Add(new PointF(hub, hub));
			float tickOut = radius + TickReach();
			System.Collections.Generic.List<float> angles = new System.Collections.Generic.List<float>();
			angles.Add(propStartAngle);
			angles.Add(propStartAngle + propSweepAngle);
			for (int quarter = (propStartAngle / 90 + 1) * 90; quarter < propStartAngle + propSweepAngle; quarter += 90)
				angles.Add(quarter);
			foreach (float angle in angles)
			{
				double rad = angle * Math.PI / 180;
				pts.Add(new PointF((float)(Math.Cos(rad) * tickOut), (float)(Math.Sin(rad) * tickOut)));
			}
			SizeF label = LargestLabel();
			for (int i = 0; label.Width > 0 && i < propMajorTicks; i++)
			{
				double rad = (propStartAngle + (double)propSweepAngle * i / (propMajorTicks - 1)) * Math.PI / 180;
				float cos = (float)Math.Cos(rad), sin = (float)Math.Sin(rad);
				float r = tickOut + Math.Max(0, propScaleLabelOffset);
				float x = cos * r, y = sin * r;
				float left = cos > 0.01f ? x : cos < -0.01f ? x - label.Width : x - label.Width / 2;
				float top = sin > 0.01f ? y : sin < -0.01f ? y - label.Height : y - label.Height / 2;
				pts.Add(new PointF(left, top));
				pts.Add(new PointF(left + label.Width, top + label.Height));
			}
			return pts.ToArray();
		}
	}

	public partial class Meter
	{
		/// <summary>Makes the dial as large as the device holds, with its labels, and places it as
		/// ScaleOffsetDirection says.</summary>
		protected override void AutoReSize()
		{
			float widestBase = 0;
			foreach (MeterNeedle needle in NeedleList)
				widestBase = Math.Max(widestBase, needle.WidthAtBase / 100f);
			float low = 1, high = Math.Max(Size.Width, Size.Height);
			RectangleF box = Bounds(low, widestBase);
			for (int step = 0; step < 30; step++)
			{
				float mid = (low + high) / 2;
				RectangleF b = Bounds(mid, widestBase);
				if (b.Width <= Size.Width && b.Height <= Size.Height)
				{
					low = mid;
					box = b;
				}
				else
					high = mid;
			}
			float left = (Size.Width - box.Width) / 2, top = (Size.Height - box.Height) / 2;
			switch (propScaleOffsetDirection)
			{
				case ScaleOffsetDirection.Left: left = 0; break;
				case ScaleOffsetDirection.Right: left = Size.Width - box.Width; break;
				case ScaleOffsetDirection.Top: top = 0; break;
				case ScaleOffsetDirection.Bottom: top = Size.Height - box.Height; break;
			}
			SetScaleCircle(new PointF(left - box.X, top - box.Y), low);
		}

		/// <summary>The box round the dial of the radius, about (0, 0).</summary>
		private RectangleF Bounds(float radius, float widestBase)
		{
			PointF[] pts = DialPoints(radius, radius * widestBase);
			double maxDist = 0;
			float minX = float.MaxValue, maxX = float.MinValue, minY = float.MaxValue, maxY = float.MinValue;
			PointF origin = originWorldPoint;
			originWorldPoint = PointF.Empty;
			for (int i = 0; i < pts.Length; i++)
				DetermineMinMax(pts, ref maxDist, ref minX, ref maxX, ref minY, ref maxY, i);
			originWorldPoint = origin;
			return RectangleF.FromLTRB(minX, minY, maxX, maxY);
		}

		/// <summary>Adds to the path, tick by tick from the first, an arc outside each major tick's label (the
		/// padding beyond it) reaching half way to the next tick; the first and last reach past their label.
		/// startRadians ends at the last tick.</summary>
		private void CreatArcPath(GraphicsPath outlinePath, int padding, Graphics g, float radianInterval, double scaleInterval, ref float startRadians)
		{
			float toLabel = Radius + TickReach() + Math.Max(0, propScaleLabelOffset);
			float half = radianInterval / 2;
			for (int i = 0; i < propMajorTicks; i++)
			{
				double value = propReverseScale ? propScaleValueMax - scaleInterval * i : propScaleValueMin + scaleInterval * i;
				SizeF size = propScaleLabelsOn ? g.MeasureString(GetScaleLabel(value), propScaleLabelProperties.Font) : SizeF.Empty;
				float cos = Math.Abs((float)Math.Cos(startRadians)), sin = Math.Abs((float)Math.Sin(startRadians));
				float radius = toLabel + cos * size.Width + sin * size.Height + padding;
				float reach = (float)Math.Atan2((sin * size.Width + cos * size.Height) / 2 + padding, radius);
				float from = i == 0 ? startRadians - reach : startRadians - half;
				float to = i == propMajorTicks - 1 ? startRadians + reach : startRadians + half;
				outlinePath.AddArc(Origin.X - radius, Origin.Y - radius, 2 * radius, 2 * radius, from * 180 / (float)Math.PI, (to - from) * 180 / (float)Math.PI);
				if (i < propMajorTicks - 1)
					startRadians += radianInterval;
			}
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

	public abstract partial class LinearScaleDevice
	{
		/// <summary>A lane along the whole scale, across from cross to cross + width, and the part of it from
		/// the scale's minimum up to the value.</summary>
		internal void LaneRects(float cross, float width, double value, out Rectangle lane, out Rectangle fill)
		{
			PointF valuePt = TransformValueToScreenPoint(Math.Max(ScaleValueMin, Math.Min(ScaleValueMax, value)));
			if (IsVertical())
			{
				lane = Rectangle.Round(new RectangleF(cross, scaleRect.Top, width, scaleRect.Height));
				fill = ReverseScale
					? Rectangle.Round(new RectangleF(cross, scaleRect.Top, width, valuePt.Y - scaleRect.Top))
					: Rectangle.Round(new RectangleF(cross, valuePt.Y, width, scaleRect.Bottom - valuePt.Y));
			}
			else
			{
				lane = Rectangle.Round(new RectangleF(scaleRect.Left, cross, scaleRect.Width, width));
				fill = ReverseScale
					? Rectangle.Round(new RectangleF(valuePt.X, cross, scaleRect.Right - valuePt.X, width))
					: Rectangle.Round(new RectangleF(scaleRect.Left, cross, valuePt.X - scaleRect.Left, width));
			}
		}
	}

	public partial class Thermometer
	{
		public Thermometer() : this("Thermometer") { }

		public Thermometer(string deviceName) : base(deviceName)
		{
			needle = new SliderNeedle();
			CommonConstructor();
			propThermometerFill.Color = Color.Red;
			propThermometerWidth = 10;
			propThermometerOffset = 10;
			propBorderLabelName = "";
			propLabelFormatMask = "";
		}

		/// <summary>The tube ThermometerOffset inside the scale's tick edge, and the part of it filled up to
		/// the value (the scale itself is laid out by the base class).</summary>
		private new void OriginalReSizing()
		{
			float cross;
			switch (ScalePosition)
			{
				case ScalePosition.Left: cross = scaleRect.Left + propThermometerOffset; break;
				case ScalePosition.Right: cross = scaleRect.Right - propThermometerOffset - propThermometerWidth; break;
				case ScalePosition.Top: cross = scaleRect.Top + propThermometerOffset; break;
				default: cross = scaleRect.Bottom - propThermometerOffset - propThermometerWidth; break;
			}
			LaneRects(cross, propThermometerWidth, propValue, out thermometerRect, out thermometerFillRect);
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
			CommonConstructor();
			propSliderBackground.Color = Color.LightGray;
			propNeedleFill.Color = Color.SteelBlue;
			propSliderWidth = 22;
		}

		/// <summary>The slot along the middle of the scale and the part of it filled up to the needle.</summary>
		protected override void CalculateLayout()
		{
			base.CalculateLayout();
			float cross = IsVertical() ? scaleRect.Left + (scaleRect.Width - propSliderWidth) / 2 : scaleRect.Top + (scaleRect.Height - propSliderWidth) / 2;
			LaneRects(cross, propSliderWidth, propNeedle.Value, out sliderRect, out needleFillRect);
		}
	}

	public partial class LinearNeedle
	{
		public LinearNeedle() : this("needle") { }

		public LinearNeedle(string needleName) : base(needleName)
		{
			propNeedlePosition = NeedlePosition.Inside;
			propNeedleType = NeedleType.Arrow;
			propWidth = 30;
			propHeight = 15;
		}

		/// <summary>Width is the needle's size along the screen's x axis and Height along y, whichever way it
		/// points: the length from the point back and the breadth across.</summary>
		private float Length(NeedleLocation location)
		{
			return location == NeedleLocation.Left || location == NeedleLocation.Right ? propWidth : propHeight;
		}

		private float Breadth(NeedleLocation location)
		{
			return location == NeedleLocation.Left || location == NeedleLocation.Right ? propHeight : propWidth;
		}

		/// <summary>A triangle pointing at the point from the side the needle sits on.</summary>
		private void CreateArrowPath(PointF p, NeedleLocation location)
		{
			PointF[] back = Side(Back(p, location, Length(location)), location, Breadth(location) / 2);
			needlePath = new GraphicsPath();
			needlePath.AddPolygon(new PointF[] { p, back[0], back[1] });
			labelPoint = Back(p, location, Length(location) + LabelOffset);
		}

		/// <summary>A bar from the point away from the scale.</summary>
		private void CreateBarPath(PointF p, NeedleLocation location)
		{
			PointF[] near = Side(p, location, Breadth(location) / 2);
			PointF[] far = Side(Back(p, location, Length(location)), location, Breadth(location) / 2);
			needlePath = new GraphicsPath();
			needlePath.AddPolygon(new PointF[] { near[0], near[1], far[1], far[0] });
			labelPoint = Back(p, location, Length(location) + LabelOffset);
		}

		/// <summary>A bar with a V notch cut into its end at the point, a third of its length deep.</summary>
		private void CreateNotchPath(PointF p, NeedleLocation location)
		{
			PointF[] near = Side(p, location, Breadth(location) / 2);
			PointF[] far = Side(Back(p, location, Length(location)), location, Breadth(location) / 2);
			needlePath = new GraphicsPath();
			needlePath.AddPolygon(new PointF[] { near[0], Back(p, location, Length(location) / 3), near[1], far[1], far[0] });
			labelPoint = Back(p, location, Length(location) + LabelOffset);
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

		/// <summary>The ring sector of the meter from ValueStart to ValueEnd, reaching in from the scale
		/// ThicknessPercent of the way to the hub (the base of the widest needle).</summary>
		public void Paint(PaintEventArgs e, Meter meter)
		{
			try
			{
				if (!IsVisible || meter.Radius <= 0)
					return;
				float hub = 0;
				foreach (MeterNeedle needle in meter.NeedleList)
					hub = Math.Max(hub, meter.Radius * needle.WidthAtBase / 100f);
				float outer = meter.Radius;
				float inner = outer - (outer - hub) * ThicknessPercent / 100f;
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

	/// <summary>A stop light or row of lamps: bulbs in a column (or a row, when the margin area is wider
	/// than high), each lit or not.</summary>
	public class StopLight : DeviceBase
	{
		private BulbList propBulbList = new BulbList();

		public StopLight() : this("StopLight") { }

		public StopLight(string deviceName) : base(deviceName)
		{
			propBulbList.SetDeviceBackPointer(this);
		}

		[Description("Press the button to pop up the bulb list dialog."), Category("Appearance")]
		[Editor(typeof(BulbListEditor), typeof(System.Drawing.Design.UITypeEditor))]
		[PersistenceMode(PersistenceMode.InnerProperty), DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public BulbList BulbList { get { return propBulbList; } }

		public override DeviceType GetDeviceType()
		{
			return DeviceType.StopLight;
		}

		/// <summary>The index of the bulb whose cell holds the point, or -1.</summary>
		public override double GetScaleValue(PointF p)
		{
			for (int i = 0; i < propBulbList.Count; i++)
			{
				if (GetBulbRect(i).Contains(p))
					return i;
			}
			return -1;
		}

		protected override bool IsPointInSubObject(Point p, WidgetMouseEventArgs widgetArgs)
		{
			for (int i = propBulbList.Count - 1; i >= 0; i--)
			{
				if (((Bulb)propBulbList[i]).IsPointInBulb(p, widgetArgs))
					return true;
			}
			return false;
		}

		/// <summary>The cell of the bulb: the margin area split evenly along its longer side.</summary>
		internal RectangleF GetBulbRect(int index)
		{
			CalculateMarginRect();
			int count = Math.Max(1, propBulbList.Count);
			if (marginRect.Height >= marginRect.Width)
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
				((Bulb)propBulbList[i]).PaintBulb(e, GetBulbRect(i));
		}

		protected override void WriteDeviceToXmlNode(XmlDocument doc, TemplateWidgetFlags flags, XmlElement element)
		{
			base.WriteDeviceToXmlNode(doc, flags, element);
			XmlElement bulbs = propBulbList.WriteProperties(doc, flags, "bulbList");
			if (bulbs != null)
				element.AppendChild(bulbs);
		}

		protected override void ReadDeviceFromXmlNode(XmlNode node, TemplateWidgetFlags flags)
		{
			base.ReadDeviceFromXmlNode(node, flags);
			if (XmlHelper.DoesElementExist(node, "bulbList"))
				propBulbList.ReadProperties(XmlHelper.GetChildNode(node, "bulbList"), flags);
		}

		public override void WriteImageMapInfo(HtmlTextWriter output)
		{
			if (IsVisible)
			{
				propBulbList.WriteImageMapInfo(output, Location);
				base.WriteImageMapInfo(output);
			}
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
	/// <summary>Adds a device of the chosen type to a widget, filling it.</summary>
	public class DeviceSelector : BaseWidgetDesigner
	{
		private ListBox types = new ListBox();

		public DeviceSelector(SolvoTro.IxsaVex.Widgets.Widget widget) : base(widget)
		{
			Text = "Device Selector";
			FormBorderStyle = FormBorderStyle.FixedDialog;
			MinimizeBox = MaximizeBox = false;
			StartPosition = FormStartPosition.CenterParent;
			ClientSize = new Size(240, 200);
			types.Dock = DockStyle.Fill;
			foreach (SolvoTro.IxsaVex.Widgets.DeviceType type in Enum.GetValues(typeof(SolvoTro.IxsaVex.Widgets.DeviceType)))
			{
				if (type != SolvoTro.IxsaVex.Widgets.DeviceType.Custom)
					types.Items.Add(type);
			}
			types.SelectedIndex = 0;
			types.DoubleClick += new EventHandler(TypeChosen);
			Controls.Add(types);
			Panel buttons = new Panel();
			buttons.Dock = DockStyle.Bottom;
			buttons.Height = 32;
			Button ok = new Button();
			ok.Text = "OK";
			ok.DialogResult = DialogResult.OK;
			ok.Location = new Point(76, 5);
			ok.Click += new EventHandler(TypeChosen);
			Button cancel = new Button();
			cancel.Text = "Cancel";
			cancel.DialogResult = DialogResult.Cancel;
			cancel.Location = new Point(158, 5);
			buttons.Controls.Add(ok);
			buttons.Controls.Add(cancel);
			Controls.Add(buttons);
			AcceptButton = ok;
			CancelButton = cancel;
		}

		private void TypeChosen(object sender, EventArgs e)
		{
			if (types.SelectedItem == null)
				return;
			SolvoTro.IxsaVex.Widgets.DeviceBase device = SolvoTro.IxsaVex.Widgets.DeviceBase.CreateDeviceClass((SolvoTro.IxsaVex.Widgets.DeviceType)types.SelectedItem);
			device.Location = new Point(0, 0);
			device.Size = Widget.Size;
			Widget.DeviceList.Add(device);
			DialogResult = DialogResult.OK;
		}
	}

	/// <summary>Moves and resizes the devices (and annotations) of a copy of the widget with the mouse; OK
	/// copies the layout back.</summary>
	public class WidgetLayoutDesigner : WidgetPreviewDesigner
	{
		public WidgetLayoutDesigner(SolvoTro.IxsaVex.Widgets.Widget widget) : base(widget)
		{
			Text = "Widget Layout Designer";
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

/*
 * Draws one needle beside a linear scale and hit-tests it. The needle's outline is rebuilt as a
 * graphics path on each paint, using the scale's mapping from values to screen points. PaintNeedle
 * calls GenerateNeedlePath, which picks a side of the scale from NeedlePosition and the scale's
 * ScalePosition, shifts the value's screen point toward that side, and builds an arrow, bar or
 * notch path. That path and the chosen side stay in fields, which IsPointInNeedle, PaintLabel and
 * WriteImageMapInfo read afterwards. Every property setter raises the change event, and the XML
 * methods round-trip the four appearance settings. LinearNeedleConverter shows the needle by name
 * in a property grid and lets the designer recreate it through its parameterless constructor.
 */
using System;
using System.Drawing;
using System.Drawing.Design;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.ComponentModel.Design.Serialization;
using System.Drawing.Drawing2D;
using System.Reflection;
using System.Web.UI;
using System.Windows.Forms;
using System.Xml;
using SolvoTro.IxsaVex.Charting;

namespace SolvoTro.IxsaVex.Widgets
{
	[BrowsableAttribute(true)]
	[TypeConverterAttribute(typeof(LinearNeedleConverter)),
	DescriptionAttribute("Expand to see the Needle Options"),
	CLSCompliant(true)]
	public partial class LinearNeedle : NeedleBase
	{
		private NeedlePosition propNeedlePosition;
		private NeedleType propNeedleType;
		private int propWidth;
		private int propHeight;

		/// <summary>
		/// Scale this needle belongs to, assigned by the owning list or slider; while it is null,
		/// PaintNeedle and PaintLabel draw nothing.
		/// </summary>
		protected LinearScaleDevice propLinearScaleDevice;
		/// <summary>
		/// Path from the most recent GenerateNeedlePath; it is null before the first paint and
		/// after a failed build, and then hit tests return false.
		/// </summary>
		private GraphicsPath needlePath;
		/// <summary>
		/// Anchor point that PaintLabel passes to DrawString for the label text.
		/// </summary>
		private PointF labelPoint;
		/// <summary>
		/// Side of the scale chosen by the most recent path build; PaintLabel aligns the label from
		/// it.
		/// </summary>
		private NeedleLocation needleLocation;

		/// <summary>
		/// Gets and sets the needle position.
		/// </summary>
		[Category("Appearance"),
		DefaultValue(NeedlePosition.Inside),
		BrowsableAttribute(true),
		NotifyParentProperty(true),
		DescriptionAttribute("Gets and sets the needle position.")]
		public NeedlePosition NeedlePosition
		{
			get{return this.propNeedlePosition;}
			set
			{
				propNeedlePosition = value;
				// Fires on every assignment, even when the value is unchanged, so listeners are
				// told to repaint.
				this.FireChangedEvent();
			}
		}

		/// <summary>
		/// Gets and sets the needle type.
		/// </summary>
		[Category("Appearance"),
		DefaultValue(NeedleType.Arrow),
		BrowsableAttribute(true),
		NotifyParentProperty(true),
		DescriptionAttribute("Gets and sets the needle type.")]
		public NeedleType NeedleType
		{
			get{return this.propNeedleType;}
			set
			{
				propNeedleType = value;
				this.FireChangedEvent();
			}
		}

		/// <summary>
		/// Gets and sets needle width.
		/// </summary>
		[Category("Appearance"),
		DefaultValue(30),
		BrowsableAttribute(true),
		NotifyParentProperty(true),
		DescriptionAttribute("Gets and sets needle width.")]
		public int Width
		{
			get{return this.propWidth;}
			set
			{
				propWidth = value;
				this.FireChangedEvent();
			}			
		}

		/// <summary>
		/// Gets and sets needle height.
		/// </summary>
		[Category("Appearance"),
		DefaultValue(15),
		BrowsableAttribute(true),
		NotifyParentProperty(true),
		DescriptionAttribute("Gets and sets needle height.")]
		public int Height
		{
			get{return this.propHeight;}
			set
			{
				propHeight = value;
				this.FireChangedEvent();
			}			
		}

		/// <summary>
		/// Kept out of the property grid and designer serialization; the owning list or slider
		/// assigns it at run time, and a new scale also fires the change event.
		/// </summary>
		[Browsable(false),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public LinearScaleDevice LinearScaleDevice
		{
			get{return propLinearScaleDevice;}
			set
			{
				propLinearScaleDevice = value;
				FireChangedEvent();
			}
		}

		/// <summary>
		/// Tests against the path kept from the last paint, so a needle that has not been painted,
		/// or is hidden, never matches. On a hit it stores itself and its runtime type in
		/// widgetArgs, so a SliderNeedle reports SliderNeedle rather than LinearNeedle.
		/// </summary>
		public override bool IsPointInNeedle(Point p, WidgetMouseEventArgs widgetArgs)
		{
			bool isPointInNeedle = false;

			if (needlePath != null && IsVisible && needlePath.IsVisible(p))
			{
				isPointInNeedle = true;

				widgetArgs.Needle = this;
				widgetArgs.NeedleType = this.GetType();
			}

			return isPointInNeedle;
		}

		/// <summary>
		/// Rebuilds the path on every paint so it follows the current Value. It then points every
		/// special effect of the background at the new path, before FillPath, so the effects clip
		/// to this frame's shape rather than an older one. An exception ends the paint without
		/// drawing anything further.
		/// </summary>
		protected override void PaintNeedle(PaintEventArgs e)
		{
			try
			{
				if (propLinearScaleDevice != null)
				{
					GenerateNeedlePath();

					foreach(SpecialEffectBase specialEffect in this.Background.SpecialEffectList)
					{
						specialEffect.propClipShape = ClipShape.Path;
						specialEffect.propClipPath = needlePath;
					}

					Background.FillPath(e, needlePath);

					if (OutlineEnabled)
						Outline.PaintPath(e, needlePath);
				}
			}
			catch(Exception)
			{
			}
		}
	
		/// <summary>
		/// Uses the side chosen by the latest path build to align the label on that side. The text
		/// is built in two parts. With LabelOn, the value is formatted by LabelFormatMask when it
		/// is non-empty, and otherwise by the scale's own label. With NeedleNameOn, the name is
		/// appended, with a space only when both parts are on. Example: scale label "50", name "A",
		/// both on gives "50 A"; with both off, an empty string is still drawn.
		/// </summary>
		protected override void PaintLabel(PaintEventArgs e)
		{
			try
			{
				if (propLinearScaleDevice != null)
				{
					switch(needleLocation)
					{
						case NeedleLocation.Left:
							LabelProperties.AutoSetAlignment(TextPainter.LabelPosition.Left);
							break;
						case NeedleLocation.Right:
							LabelProperties.AutoSetAlignment(TextPainter.LabelPosition.Right);
							break;
						case NeedleLocation.Top:
							LabelProperties.AutoSetAlignment(TextPainter.LabelPosition.Top);
							break;
						case NeedleLocation.Bottom:
							LabelProperties.AutoSetAlignment(TextPainter.LabelPosition.Bottom);
							break;
					}
					
					string labelText = "";
					if (LabelOn)
					{
						if (LabelFormatMask != null && LabelFormatMask.Length > 0)
							labelText = Value.ToString(LabelFormatMask);
						else
							labelText = propLinearScaleDevice.GetScaleLabel(Value);
					}

					if (NeedleNameOn)
					{
						if (LabelOn)
							labelText += " ";
						labelText += NeedleName;
					}
					LabelProperties.DrawString(e, labelText, labelPoint);
				}
			}
			catch(Exception)
			{
			}
		}

		/// <summary>
		/// Clears the path first, so a failed build or a NeedleType that matches no case leaves it
		/// null rather than stale. It then computes the side and anchor point and dispatches to the
		/// builder for the type.
		/// </summary>
		private void GenerateNeedlePath()
		{
			try
			{
				needlePath = null;

				needleLocation = DetermineNeedleLocation();
				PointF needlePoint = this.DetermineNeedlePoint(needleLocation);
			
				switch(this.NeedleType)
				{
					case NeedleType.Arrow:
						CreateArrowPath(needlePoint, needleLocation);
						break;
					case NeedleType.Bar:
						CreateBarPath(needlePoint, needleLocation);
						break;
					case NeedleType.Notch:
						CreateNotchPath(needlePoint, needleLocation);
						break;
				}
			}
			catch(Exception)
			{
				needlePath = null;
			}
		}
		
		/// <summary>
		/// Determines the needle point based on the needle location property.
		/// </summary>
		/// <param name="needleLoc">Needle location.</param>
		/// @exclude
		public PointF DetermineNeedlePoint(NeedleLocation needleLoc)
		{
			// Maps Value to a screen point on the scale, then moves it by the inherited needle
			// offset toward the given side. Example: mapped point (100, 40) with offset 5 gives
			// (95, 40) for Left and (100, 35) for Top. If the mapping throws, (0, 0) is returned.
			PointF needlePoint = new PointF(0,0);
	
			try
			{
				PointF center = this.LinearScaleDevice.TransformValueToScreenPoint(this.Value);
				switch(needleLoc)
				{
					case NeedleLocation.Left:
						needlePoint = new PointF(center.X-this.propNeedleOffset, center.Y);			
						break;
					case NeedleLocation.Right:
						needlePoint = new PointF(center.X+this.propNeedleOffset, center.Y);
						break;
					case NeedleLocation.Top:
						needlePoint = new PointF(center.X, center.Y-this.propNeedleOffset);
						break;
					case NeedleLocation.Bottom:
						needlePoint = new PointF(center.X, center.Y+this.propNeedleOffset);
						break;
				}
			}
			catch(Exception)
			{
			}

			return needlePoint;
		}

		/// <summary>
		/// Determines the needle location based on the scalePosition and needlePosition properties.
		/// </summary>
		/// @exclude
		public NeedleLocation DetermineNeedleLocation()
		{
			// Left is the result when the scale position matches none of the four cases. Outside
			// places the needle on the side opposite the scale (a Left scale gives Right), and any
			// other NeedlePosition places it on the same side as the scale.
			NeedleLocation needleLoc = NeedleLocation.Left;
	
			if (this.NeedlePosition == NeedlePosition.Outside)
			{
				switch(this.LinearScaleDevice.ScalePosition)
				{
					case(ScalePosition.Left):
						needleLoc = NeedleLocation.Right;
						break;
					case(ScalePosition.Right):
						needleLoc = NeedleLocation.Left;
						break;
					case(ScalePosition.Top):
						needleLoc = NeedleLocation.Bottom;
						break;
					case(ScalePosition.Bottom):
						needleLoc = NeedleLocation.Top;
						break;
				}
			}
			else
			{
				// inside
				switch(this.LinearScaleDevice.ScalePosition)
				{
					case(ScalePosition.Left):
						needleLoc = NeedleLocation.Left;
						break;
					case(ScalePosition.Right):
						needleLoc = NeedleLocation.Right;
						break;
					case(ScalePosition.Top):
						needleLoc = NeedleLocation.Top;
						break;
					case(ScalePosition.Bottom):
						needleLoc = NeedleLocation.Bottom;
						break;
				}
			}

			return needleLoc;
		}

		/// <summary>
		/// See PropertyObject.
		/// </summary>
		protected override void WriteToXmlNode(XmlDocument doc, TemplateFlags flags, XmlElement element)
		{
			// Writes the base properties first, then each setting unless the flags say its default
			// value may be skipped. The element names must match the ones ReadFromXmlNode looks
			// for.
			try
			{
				base.WriteToXmlNode(doc, flags, element);
				if(!XmlHelper.IgnoreDefaultValue(flags, this, "NeedleType"))
					XmlHelper.WriteElementString(doc, element, "needleType", this.NeedleType.ToString());
				if(!XmlHelper.IgnoreDefaultValue(flags, this, "NeedlePosition"))
					XmlHelper.WriteElementString(doc, element, "needlePosition", this.NeedlePosition.ToString());
				if(!XmlHelper.IgnoreDefaultValue(flags, this, "Width"))
					XmlHelper.WriteElementString(doc, element, "width", this.Width.ToString());
				if(!XmlHelper.IgnoreDefaultValue(flags, this, "Height"))
					XmlHelper.WriteElementString(doc, element, "height", this.Height.ToString());
			}
			catch(Exception)
			{
			}
		}

		/// <summary>
		/// See PropertyObject.
		/// </summary>
		protected override void ReadFromXmlNode(XmlNode node, TemplateFlags flags)
		{
			// Applies only the elements that are present, so missing ones keep their current
			// values. Enum names are parsed without regard to case, and each value goes through
			// its setter, which fires the change event. An element that fails to parse stops the
			// reads that follow it.
			try
			{
				base.ReadFromXmlNode(node, flags);
				if(XmlHelper.DoesElementExist(node, "needleType"))
					this.NeedleType = (NeedleType) Enum.Parse(typeof(NeedleType), XmlHelper.ReadElementString(node, "needleType"), true);
				if(XmlHelper.DoesElementExist(node, "needlePosition"))
					this.NeedlePosition = (NeedlePosition) Enum.Parse(typeof(NeedlePosition), XmlHelper.ReadElementString(node, "needlePosition"), true);
				if(XmlHelper.DoesElementExist(node, "width"))
					this.Width = XmlHelper.ReadElementInt(node, "width");
				if(XmlHelper.DoesElementExist(node, "height"))
					this.Height = XmlHelper.ReadElementInt(node, "height");
			}
			catch(Exception)
			{
			}
		}

		/// <summary>
		/// The area is the path kept from the last paint, and its text is the scale's label for the
		/// current value.
		/// </summary>
		public override void WriteImageMapInfo(HtmlTextWriter output, Point deviceOffset)
		{
			// using the needlePath member
			WriteImageMapInfoHelper(output, deviceOffset, needlePath, this.propLinearScaleDevice.GetScaleLabel(this.Value));
		}

	}



	/// <summary>
	/// @exclude
	/// </summary>
	class LinearNeedleConverter : ExpandableObjectConverter
	{
		/// <summary>
		/// Accepting InstanceDescriptor lets the designer serialize a needle as a constructor call.
		/// </summary>
		public override bool CanConvertTo(ITypeDescriptorContext context, Type destinationType)
		{
			if(destinationType == typeof(LinearNeedle))
				return true;

			if(destinationType == typeof(InstanceDescriptor))
				return true;
			
			return base.CanConvertTo(context, destinationType);		
		}

		public override bool CanConvertFrom(ITypeDescriptorContext context, Type sourceType)
		{
			if(sourceType == typeof(string))
				return true;

			return base.CanConvertFrom(context, sourceType);		
		}


		/// <summary>
		/// For string, the needle's name becomes the collapsed text in a property grid. For
		/// InstanceDescriptor, it describes a call to the parameterless constructor with no
		/// arguments. The false flag marks that description as incomplete, so the designer also
		/// writes the properties out separately.
		/// </summary>
		public override object ConvertTo(ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value, Type destinationType)
		{
			if (destinationType == typeof(string) && value is LinearNeedle)
			{
				LinearNeedle needle = (LinearNeedle) value;
				return needle.NeedleName;
			}
			else if ( destinationType == typeof(InstanceDescriptor) && value is LinearNeedle)
			{
				ConstructorInfo ci = null;		
				ci = typeof(LinearNeedle).GetConstructor(new Type[0]);

				return new InstanceDescriptor(ci, new object[0], false);
			}

			return base.ConvertTo(context, culture, value, destinationType);

		}
	}
}

/*
 * A slider device: a linear scale drawn over a sunken track, with one needle and an optional fill
 * up to it. CommonConstructor creates the track background, the fill background and the needle,
 * gives the needle this device as its scale, and routes all three change events to
 * PropertyChangedHandler. Painting draws the track, fill, fill conditions, 3D border and scale
 * with antialiasing off, then restores the caller's smoothing mode before drawing the needle. Hit
 * testing and image-map output go through the needle, and the XML methods add the slider's
 * settings and child objects to the base device's. SliderConverter shows a slider by its device
 * name and lets the designer recreate it through its parameterless constructor.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.ComponentModel.Design.Serialization;
using System.Drawing;
using System.Drawing.Design;
using System.Drawing.Drawing2D;
using System.Reflection;
using System.Xml;
using System.Windows.Forms;
using System.Web.UI;
using SolvoTro.IxsaVex.Charting;

namespace SolvoTro.IxsaVex.Widgets
{
	[BrowsableAttribute(true)]
	[TypeConverterAttribute(typeof(SliderConverter)),
			DescriptionAttribute("Expand to see the Slider Options"),
	CLSCompliant(true)]
	public partial class Slider :LinearScaleDevice
	{
		private Background propSliderBackground;
		private Background propNeedleFill;
		private bool propNeedleFillEnabled;
		/// <summary>
		/// The single needle; it is created once and never replaced, which is why its property is
		/// get-only.
		/// </summary>
		private SliderNeedle propNeedle;
		private int propSliderWidth;

		/// <summary>
		/// Track and fill areas that painting fills, and inside which it borders the track.
		/// </summary>
		private Rectangle sliderRect;
		private Rectangle needleFillRect;

		/// <summary>
		/// Expand to see background properties.
		/// </summary>
		[Browsable (true), Category("Slider"),
		NotifyParentProperty(true),
		Description("Expand to see background properties."),
		ReadOnly(true),
		PersistenceMode(PersistenceMode.InnerProperty),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public virtual Background SliderBackground
		{
			// Get-only, and the designer serializes the object's contents rather than replacing
			// the reference.
			get{return propSliderBackground;}
		}
		
		/// <summary>
		/// Expand to see needle fill properties.
		/// </summary>
		[
		DesignerSerializationVisibility(DesignerSerializationVisibility.Content),
		Browsable (true), Category("Slider"),
		NotifyParentProperty(true),
		Description("Expand to see needle fill properties."),
		ReadOnly(true),
		PersistenceMode(PersistenceMode.InnerProperty)]
		public virtual Background NeedleFill
		{
			get{return propNeedleFill;}
		}

		[
		BrowsableAttribute(true), Category("Slider"),
		NotifyParentProperty(true),
		DefaultValue(false),
		Description("Set to true to enable filling the slider up to the needle.")]
		public bool NeedleFillEnabled
		{
			get{return propNeedleFillEnabled;}
			set
			{
				propNeedleFillEnabled = value;
				this.FireChangedEvent();
			}
		}

		/// <summary>
		/// Expand to see needle properties.
		/// </summary>
		[Browsable (true),Category("Slider"),
		NotifyParentProperty(true),
		Description("Expand to see needle properties."),
		ReadOnly(true),
		PersistenceMode(PersistenceMode.InnerProperty),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public virtual SliderNeedle Needle
		{
			get{return propNeedle;}
		}


		[
		BrowsableAttribute(true), Category("Slider"),
		DefaultValue(22),
		NotifyParentProperty(true),
		Description("Gets and sets slider width.")]
		public int SliderWidth
		{
			get{return this.propSliderWidth;}
			set{
				this.propSliderWidth = value;
				this.FireChangedEvent();
			}
		}

		/// <summary>
		/// Painting, hit testing and the XML methods all dereference the objects created here, so
		/// this must run before them. Because the needle's scale is this slider, the needle's value
		/// maps onto this slider's scale.
		/// </summary>
		private void CommonConstructor()
		{
			// generate a new background
			this.propSliderBackground = new Background();
			this.propSliderBackground.PropertyChangedEvent += new PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);

			this.propNeedleFill = new Background();
			this.propNeedleFill.PropertyChangedEvent += new PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);

			this.propNeedle = new SliderNeedle();
			this.propNeedle.LinearScaleDevice = this;
			this.propNeedle.PropertyChangedEvent += new PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);
		}

		/// <summary>
		/// The needle is the only sub-object that takes part in hit testing.
		/// </summary>
		protected override bool IsPointInSubObject(Point p, WidgetMouseEventArgs widgetArgs)
		{
			return this.Needle.IsPointInNeedle(p, widgetArgs);
		}

		public override DeviceType GetDeviceType() { return DeviceType.Slider; }

		/// <summary>
		/// The order sets what covers what: the fill goes over the track, the fill conditions over
		/// the fill, the border and scale over both, and the needle last so it stays on top. The
		/// smoothing mode saved here is restored both on the normal path and in the catch.
		/// </summary>
		protected override void PaintLinearScaleDevice (PaintEventArgs e)
		{
			SmoothingMode oldSM = e.Graphics.SmoothingMode;
			
			try
			{
				// OK for now antialiasing needs to be off so that the ticks line up
				// for some reason when it is on the ticks are offset by one or 2 pixels
				e.Graphics.SmoothingMode = SmoothingMode.None;

				// draw the slider and needle fill
				this.propSliderBackground.FillRect(e, this.sliderRect);

				if (this.propNeedleFillEnabled)
				{
					// draw the needle fill
					this.propNeedleFill.FillRect(e, this.needleFillRect);
					this.PaintFillConditions(e, this.needleFillRect);
				}
	
				
				// The rectangles are relative to the device, as are the coordinates Paint has set up.
				ControlPaint.DrawBorder3D(e.Graphics, 
					this.sliderRect.X,
					this.sliderRect.Y, 
					this.sliderRect.Width, 
					this.sliderRect.Height, 
					Border3DStyle.Sunken);

				// draw the scale
				PaintScale(e);

				// turn anti-aliasing back on so that the needle looks nice
				e.Graphics.SmoothingMode = oldSM;
				
				// draw the needle(s)
				this.propNeedle.Paint(e);
			}
			catch(Exception)
			{
				e.Graphics.SmoothingMode = oldSM;
			}
		}


		/// <summary>
		/// See PropertyObject.
		/// </summary>
		protected override void WriteDeviceToXmlNode(XmlDocument doc, TemplateWidgetFlags flags, XmlElement element)
		{
			// Simple settings are skipped when the flags allow their defaults to be omitted; child
			// objects are appended only when their write returns an element.
			try
			{
				base.WriteDeviceToXmlNode (doc, flags, element);
				if(!XmlHelper.IgnoreDefaultValue(flags, this, "SliderWidth"))
					XmlHelper.WriteElementString(doc, element, "sliderWidth", this.SliderWidth.ToString());
				if(!XmlHelper.IgnoreDefaultValue(flags, this, "NeedleFillEnabled"))
					XmlHelper.WriteElementString(doc, element, "needleFillEnabled", this.NeedleFillEnabled.ToString());
				XmlElement childNode = this.SliderBackground.WriteProperties(doc, flags, "sliderBackground");
				if(childNode != null)
					element.AppendChild(childNode);
				childNode = this.NeedleFill.WriteProperties(doc, flags, "needleFill");
				if(childNode != null)
					element.AppendChild(childNode);
				childNode = this.Needle.WriteProperties(doc, flags, "needle");
				if(childNode != null)
					element.AppendChild(childNode);
			}
			catch(Exception)
			{
			}
		}

		/// <summary>
		/// See PropertyObject.
		/// </summary>
		protected override void ReadDeviceFromXmlNode(XmlNode node, TemplateWidgetFlags flags)
		{
			// Each element that is present is applied through its setter or through the child
			// object's own reader, and missing elements leave current values alone. The names must
			// match those WriteDeviceToXmlNode uses, and a failure stops the reads that follow it.
			try
			{
				base.ReadDeviceFromXmlNode(node, flags);
				if(XmlHelper.DoesElementExist(node, "sliderWidth"))
					this.SliderWidth = XmlHelper.ReadElementInt(node, "sliderWidth");
				if(XmlHelper.DoesElementExist(node, "needleFillEnabled"))
					this.NeedleFillEnabled = XmlHelper.ReadElementBoolean(node, "needleFillEnabled");
				if(XmlHelper.DoesElementExist(node, "sliderBackground"))
					this.SliderBackground.ReadProperties(XmlHelper.GetChildNode(node, "sliderBackground"), flags);
				if(XmlHelper.DoesElementExist(node, "needleFill"))
					this.NeedleFill.ReadProperties(XmlHelper.GetChildNode(node, "needleFill"), flags);
				if(XmlHelper.DoesElementExist(node, "needle"))
					this.Needle.ReadProperties(XmlHelper.GetChildNode(node, "needle"), flags);
			}
			catch(Exception)
			{
			}

		}

		/// <summary>
		/// A hidden slider writes nothing. The needle's area, offset by the device's Location,
		/// comes before the base device's areas, so a browser matches the needle first where they
		/// overlap.
		/// </summary>
		public override void WriteImageMapInfo(HtmlTextWriter output)
		{
			if (IsVisible)
			{
				this.Needle.WriteImageMapInfo(output, Location);
				base.WriteImageMapInfo(output);
			}
		}
	}

	/// <summary>
	/// @exclude
	/// </summary>
	class SliderConverter : ExpandableObjectConverter
	{
		public override bool CanConvertTo(ITypeDescriptorContext context, Type destinationType)
		{
			if(destinationType == typeof(Slider))
				return true;

			if(destinationType == typeof(InstanceDescriptor))
				return true;
			
			return base.CanConvertTo(context, destinationType);		
		}

		public override bool CanConvertFrom(ITypeDescriptorContext context, Type sourceType)
		{
			if(sourceType == typeof(string))
				return true;

			return base.CanConvertFrom (context, sourceType);
		}


		/// <summary>
		/// A slider is shown by its DeviceName, and the designer is given a call to its
		/// parameterless constructor, marked incomplete so the properties are written out
		/// separately.
		/// </summary>
		public override object ConvertTo(ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value, Type destinationType)
		{
			if (destinationType == typeof(string) && value is Slider)
			{
				Slider control = (Slider) value;
				return control.DeviceName;
			}
			else if ( destinationType == typeof(InstanceDescriptor) && value is Slider)
			{
				ConstructorInfo ci = null;		
				ci = typeof(Slider).GetConstructor(new Type[0]);

				return new InstanceDescriptor(ci, new object[0], false);
			}

			return base.ConvertTo(context, culture, value, destinationType);

		}
	}
}

using System;
using System.Xml;
using System.Drawing;
using System.Web.UI;
using System.Drawing.Design;
using System.ComponentModel;
using System.ComponentModel.Design.Serialization;
using System.Reflection;

namespace SolvoTro.IxsaVex.Widgets
{
	/// <summary>
	/// MeterZone is a colored section of arc in the Meter.
	/// Multiple MeterZones can be added to a MeterZoneList to present
	/// the Meter visual as ranges.
	/// </summary>
	[DescriptionAttribute("Expand to see the MeterZone Options")]
	[System.CLSCompliant(true)] 
	[Browsable(true), TypeConverter(typeof(MeterZoneConverter))]
	public partial class MeterZone : Charting.PropertyObject
	{
		// ImageMapUrl when <vbc:ImageMap> link specified for widget
		private string		propImageMapUrl	= "";
		/// <summary>
		/// Indicates the URL to load when this object is clicked on.
		/// </summary>
		[CategoryAttribute("Data"),
		BrowsableAttribute(true),
		DefaultValueAttribute(""),
		DescriptionAttribute("Indicates the URL to load when this object is clicked on."),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Visible),
		NotifyParentProperty(true)]
		public string ImageMapUrl
		{
			get
			{
				return propImageMapUrl;
			}
			set
			{
				propImageMapUrl = value;
			}
		}
		// ImageMapExtraString when <vbc:ImageMap> link specified for widget
		string propImageMapExtraString = "";
		/// <summary>
		/// Specifies an extra string to embed in the visual object's image map entry.
		/// </summary>
		[CategoryAttribute("Data"),
		BrowsableAttribute(true),
		DefaultValueAttribute(""),
		DescriptionAttribute("Specifies an extra string to embed in the visual object's image map entry."),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Visible),
		NotifyParentProperty(true)]
		public string ImageMapExtraString
		{
			get
			{
				return propImageMapExtraString;
			}
			set
			{
				propImageMapExtraString = value;
			}
		}
		// Holds the tooltip text
		internal string		propTooltipText	= "Zone";
		/// <summary>
		/// Indicates the text to display in the popup tooltip.
		/// </summary>
		[CategoryAttribute("Data"),
		BrowsableAttribute(true),
		DefaultValueAttribute("Zone"),
		DescriptionAttribute("Indicates the text to display in the popup tooltip."),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Visible),
		NotifyParentProperty(true)]
		public string TooltipText
		{
			get
			{
				return propTooltipText;
			}
			set
			{
				propTooltipText = value;
			}
		}
		internal string propName = "";
		/// <summary>
		/// Sets and gets the name of the MeterZone. The default name for a MeterZone is an empty string.
		/// </summary>
		[CategoryAttribute("Data"),
		DescriptionAttribute("Sets and gets the name of the MeterZone."),
		BrowsableAttribute(true),
		DefaultValueAttribute(""),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Visible),
		NotifyParentProperty(true)]
		public string Name
		{
			get
			{
				return propName;
			}
			set
			{
				propName = value;
			}
		}
		private bool propIsVisible = true;
		/// <summary>
		/// Specifies whether the MeterZone is visible or not.
		/// </summary>
		[CategoryAttribute("Appearance"),
		DescriptionAttribute("Specifies whether the MeterZone is visible or not."),
		BrowsableAttribute(true),
		DefaultValueAttribute(true),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Visible),
		NotifyParentProperty(true)]
		public bool IsVisible
		{
			get
			{
				return propIsVisible;
			}
			set
			{
				propIsVisible = value;
				// Setting IsVisible raises the changed event so the owning meter redraws;
				// ImageMapUrl, ImageMapExtraString, TooltipText and Name do not raise it.
				FireChangedEvent();
			}
		}
		private Charting.Line propOutline = new Charting.Line();
		/// <summary>
		/// Returns outline properties.
		/// </summary>
		[CategoryAttribute("Appearance"),
		PersistenceMode(PersistenceMode.InnerProperty),
		DescriptionAttribute("Expand to see outline properties."),
		BrowsableAttribute(true),
		ReadOnly(true),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Content),
		NotifyParentProperty(true)]
		public virtual Charting.Line Outline
		{
			get
			{
				return propOutline;
			}
		}
		private bool propOutlineEnabled = true;
		/// <summary>
		/// Set to true to enable outlines to draw around the zone.
		/// </summary>
		[CategoryAttribute("Appearance"),
		DescriptionAttribute("Set to true to enable outlines to draw around needle."),
		BrowsableAttribute(true),
		DefaultValueAttribute(true),
		NotifyParentProperty(true)]
		public bool OutlineEnabled
		{
			get
			{
				return propOutlineEnabled;
			}
			set
			{
				propOutlineEnabled = value;
				// Raising the changed event here lets the meter redraw when outlines are switched
				// on or off.
				FireChangedEvent();
			}
		}
		private Charting.Background propBackground = new Charting.Background();
		/// <summary>
		/// Returns background properties.
		/// </summary>
		[CategoryAttribute("Appearance"),
		PersistenceMode(PersistenceMode.InnerProperty),
		MergableProperty(false),
		DescriptionAttribute("Expand to see background properties."),
		BrowsableAttribute(true),
		ReadOnly(true),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Content),
		NotifyParentProperty(true)]
		public virtual Charting.Background Background
		{
			get
			{
				return propBackground;
			}
		}
		private double propValueStart = 0;
		/// <summary>
		/// Gets and sets the start value of the zone.
		/// </summary>
		[CategoryAttribute("Data"),
		DescriptionAttribute("Gets and sets the start value of the zone."),
		BrowsableAttribute(true),
		DefaultValueAttribute(0d),
		NotifyParentProperty(true)]
		public double ValueStart
		{
			get
			{
				return propValueStart;
			}
			set
			{
				propValueStart = value;
				// The start value is stored as given, with no ordering check against ValueEnd, so
				// a zone may be built with its start above its end.
				FireChangedEvent();
			}
		}
		private double propValueEnd = 0;
		/// <summary>
		/// Gets and sets the end value of the zone.
		/// </summary>
		[CategoryAttribute("Data"),
		DescriptionAttribute("Gets and sets the end value of the zone."),
		BrowsableAttribute(true),
		DefaultValueAttribute(0d),
		NotifyParentProperty(true)]
		public double ValueEnd
		{
			get
			{
				return propValueEnd;
			}
			set
			{
				propValueEnd = value;
				// The end value is likewise stored without comparison to ValueStart.
				FireChangedEvent();
			}
		}
		private int propThicknessPercent = 100;
		/// <summary>
		/// Gets and sets the thickness of the zone.
		/// The thickness is calculated as a percentage of the
		/// difference between the meter radius and the radius
		/// of the blob.
		/// For example a thickness of 50% would make the zone 50%
		/// the size of the arc.  A thickness of 10% would make the size of
		/// the arc 10% the size of the difference between the meter radius
		/// and the radius of the blob.
		/// </summary>
		[CategoryAttribute("Appearance"),
		DescriptionAttribute("Gets and sets the thickness of the zone."),
		BrowsableAttribute(true),
		DefaultValueAttribute(100),
		NotifyParentProperty(true)]
		public int ThicknessPercent
		{
			get
			{
				return propThicknessPercent;
			}
			set
			{
				// Out-of-range input is clamped rather than rejected, so -20 becomes 0 and 150
				// becomes 100; a loaded template cannot push the thickness outside 0 to 100.
				propThicknessPercent = value;
				if (propThicknessPercent < 0)
				{
					propThicknessPercent = 0;
				}
				else if (propThicknessPercent > 100)
				{
					propThicknessPercent = 100;
				}

				// The event fires even when clamping leaves the stored value unchanged.
				FireChangedEvent();
			}
		}

		// internal path of the zone
		System.Drawing.Drawing2D.GraphicsPath zonePath = null;

		/// <summary>
		/// No-argument constructor.
		/// </summary>
		public MeterZone()
		{
			// Forwarding the child objects' change events makes an edit to a fill or outline
			// setting reach whoever listens on this zone, and through the list that is the meter.
			propBackground.PropertyChangedEvent += new Charting.PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);
			propOutline.PropertyChangedEvent += new Charting.PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);
		}

		/// <summary>
		/// Indicates whether the point is within the zone.
		/// Also, sets widgetArgs.MeterZone if point is in the zone. If the point is not
		/// within the zone, false is returned and value of widgetArgs.MeterZone
		/// is not changed.
		/// </summary>
		/// <param name="p">point to test</param>
		/// <param name="widgetArgs">WidgetMouseEventArgs object that manages arguments for various mouse events</param>
		/// <returns>true if point p is within the zone, false otherwise</returns>
		public bool IsPointInZone(Point p, WidgetMouseEventArgs widgetArgs)
		{
			// zonePath is null until a path has been assigned, so hit tests before then always
			// report a miss.
			bool inZone = false;

			if (zonePath != null && zonePath.IsVisible(p))
			{
				inZone = true;
				// widgetArgs is written only on a hit, so when several zones are tested in turn
				// the last zone that matches wins.
				widgetArgs.MeterZone = this;
			}
			return inZone;
		}

		/// <summary>
		/// Overriden ToString() returns the Name of the MeterZone.
		/// </summary>
		public override string ToString()
		{
			// The property grid and the collection editor show this text, so a zone with an empty
			// Name appears with no label.
			return Name;
		}

		/// <summary>
		/// Triggers Property Changed event (internal).
		/// </summary>
		internal void PropertyChangedHandler(System.Object sender, Charting.PropertyEventArgs e)
		{
			// Re-raises a child's event as this zone's own, keeping the original event arguments.
			FirePropertyChangedEvent(e);
		}

		/// <summary>
		/// Writes XML entities for current property values
		/// into the given element.
		/// </summary>
		protected override void WriteToXmlNode(XmlDocument doc, Charting.TemplateFlags flags, XmlElement element)
		{
			//
			// Meter Zone Properties
			//
			try
			{
				// ValueStart
				if (!Charting.XmlHelper.IgnoreDefaultValue(flags, this, "ValueStart") )
					Charting.XmlHelper.WriteElementString(doc, element, "valueStart", ValueStart.ToString());
				// ValueEnd
				if (!Charting.XmlHelper.IgnoreDefaultValue(flags, this, "ValueEnd") )
					Charting.XmlHelper.WriteElementString(doc, element, "valueEnd", ValueEnd.ToString());
				// ThicknessPercent
				if (!Charting.XmlHelper.IgnoreDefaultValue(flags, this, "ThicknessPercent") )
					Charting.XmlHelper.WriteElementString(doc, element, "thicknessPercent", ThicknessPercent.ToString());
				// TooltipText
				if (!Charting.XmlHelper.IgnoreDefaultValue(flags, this, "TooltipText") )
					Charting.XmlHelper.WriteElementString(doc, element, "tooltipText", TooltipText);
				// ImageMapExtraString
				if (!Charting.XmlHelper.IgnoreDefaultValue(flags, this, "ImageMapExtraString") )
					Charting.XmlHelper.WriteElementString(doc, element, "imageMapExtraString", ImageMapExtraString);
				// ImageMapUrl
				if (!Charting.XmlHelper.IgnoreDefaultValue(flags, this, "ImageMapUrl") )
					Charting.XmlHelper.WriteElementString(doc, element, "imageMapUrl", ImageMapUrl);
				// Name
				if (!Charting.XmlHelper.IgnoreDefaultValue(flags, this, "Name") )
					Charting.XmlHelper.WriteElementString(doc, element, "name", Name);
				// IsVisible
				if (!Charting.XmlHelper.IgnoreDefaultValue(flags, this, "IsVisible") )
					Charting.XmlHelper.WriteElementString(doc, element, "isVisible", IsVisible.ToString());
				// OutlineEnabled
				if (!Charting.XmlHelper.IgnoreDefaultValue(flags, this, "OutlineEnabled") )
					Charting.XmlHelper.WriteElementString(doc, element, "outlineEnabled", OutlineEnabled.ToString());

				// background
				XmlElement backgroundNode;
				// A null return means the background had nothing to write under the given flags,
				// so no empty element is appended.
				backgroundNode = Background.WriteProperties(doc, flags, "background");
				if (backgroundNode != null)
					element.AppendChild(backgroundNode);

				// outline
				XmlElement outlineNode;
				// As with the background, a null outline node is skipped.
				outlineNode = Outline.WriteProperties(doc, flags, "outline");
				if (outlineNode != null)
					element.AppendChild(outlineNode);
			}
			catch (Exception)
			{
			}
		}

		/// <summary>
		/// Initializes properties of the object based on data stored in the Xml element.
		/// </summary>
		protected override void ReadFromXmlNode(XmlNode node, Charting.TemplateFlags flags)
		{
			//
			// MeterZone Properties
			//
			try
			{
				// valueStart
				if (Charting.XmlHelper.DoesElementExist(node, "valueStart"))
					ValueStart = Charting.XmlHelper.ReadElementDouble(node, "valueStart");
				// valueEnd
				if (Charting.XmlHelper.DoesElementExist(node, "valueEnd"))
					ValueEnd = Charting.XmlHelper.ReadElementDouble(node, "valueEnd");
				// thicknessPercent
				if (Charting.XmlHelper.DoesElementExist(node, "thicknessPercent"))
					ThicknessPercent = Charting.XmlHelper.ReadElementInt(node, "thicknessPercent");
				// tooltipText
				if (Charting.XmlHelper.DoesElementExist(node, "tooltipText"))
					TooltipText = Charting.XmlHelper.ReadElementString(node, "tooltipText");
				// imageMapExtraString
				if (Charting.XmlHelper.DoesElementExist(node, "imageMapExtraString"))
					ImageMapExtraString = Charting.XmlHelper.ReadElementString(node, "imageMapExtraString");
				// imageMapUrl
				if (Charting.XmlHelper.DoesElementExist(node, "imageMapUrl"))
					ImageMapUrl = Charting.XmlHelper.ReadElementString(node, "imageMapUrl");
				// Name
				if (Charting.XmlHelper.DoesElementExist(node, "name"))
					Name = Charting.XmlHelper.ReadElementString(node, "name");
				// isVisible
				if (Charting.XmlHelper.DoesElementExist(node, "isVisible"))
					IsVisible = Charting.XmlHelper.ReadElementBoolean(node, "isVisible");
				// outlineEnabled
				if (Charting.XmlHelper.DoesElementExist(node, "outlineEnabled"))
					OutlineEnabled = Charting.XmlHelper.ReadElementBoolean(node, "outlineEnabled");

				// background
				if (Charting.XmlHelper.DoesElementExist(node, "background"))
					Background.ReadProperties(Charting.XmlHelper.GetChildNode(node, "background"), flags);
				
				// outline
				if (Charting.XmlHelper.DoesElementExist(node, "outline"))
					Outline.ReadProperties(Charting.XmlHelper.GetChildNode(node, "outline"), flags);
			}
			catch (Exception)
			{
			}
		}
	}

	/// <summary>
	/// MeterZoneConverter class is used to convert the internal class representation to a class that can
	/// be used by the .aspx developer to set MeterZone properties in VS.NET.
	/// </summary>
	public class MeterZoneConverter : ExpandableObjectConverter 
    {
		/// <summary>
		/// Implements CanConvertTo.
		/// </summary>
		/// <param name="context">Context</param>
		/// <param name="destinationType">Destined Type</param>
		/// <returns>boolean value that is true if destinationType is a MeterZone and false otherwise.</returns>
		public override bool CanConvertTo(ITypeDescriptorContext context, Type destinationType)
		{
			// Supporting InstanceDescriptor lets designer code serialization rebuild a zone
			// through its parameterless constructor.
			if (destinationType == typeof(MeterZone))
			{
				return true;
			}
			if (destinationType == typeof(InstanceDescriptor))
			{
				return true;
			}
			return base.CanConvertTo(context, destinationType);
		}

		/// <summary>
		/// Returns true if type is sourceType is a string (because we will convert/persist a zone's name), false otherwise.
		/// </summary>
		/// <param name="context"></param>
		/// <param name="sourceType">Type of the source</param>
		/// <returns>boolean</returns>
		public override bool CanConvertFrom(ITypeDescriptorContext context, Type sourceType)
		{
			// Accepting strings matches ConvertTo, which persists a zone as its Name.
			if (sourceType == typeof(string))
			{
				return true;
			}
			return base.CanConvertFrom(context, sourceType);
		}

		/// <summary>
		/// Converts a meter zone to its name or to an instance descriptor.
		/// </summary>
		public override object ConvertTo(ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value, Type destinationType)
		{
			if ((destinationType == typeof(string)) && (value is MeterZone))
			{
				MeterZone mp = (MeterZone) value;
				// Only the name is produced; the other properties are not part of this string.
				return mp.Name;
			}
			if ((destinationType == typeof(InstanceDescriptor)) && (value is MeterZone))
			{
				ConstructorInfo ci = null;
				ci = typeof(MeterZone).GetConstructor(Type.EmptyTypes);

				// The descriptor is marked incomplete, so the designer serializer must also write
				// the individual properties after calling the constructor.
				return new InstanceDescriptor(ci, new object[0], false);
			}
			return base.ConvertTo(context, culture, value, destinationType);
		}

		/// <summary>
		/// Converts the given value using the base converter.
		/// </summary>
		public override object ConvertFrom(ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value) 
		{			
			// No string parsing is added here, so turning a name back into a zone relies entirely
			// on the base converter.
			return base.ConvertFrom(context, culture, value);
		}
	}
}

using System;
using System.ComponentModel;
using System.ComponentModel.Design.Serialization;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Reflection;
using System.Web.UI;
using System.Xml;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// Defines a light-spot lighting across the chart.
	/// </summary>
	[TypeConverter(typeof(LightSpotConverter))]
	public class LightSpot : SpecialEffectBase
	{
		/// <summary>
		/// X and Y give the spot's center as a percentage of paintRect. Width and Height give its
		/// size as a percentage of paintRect.
		/// </summary>
		internal int propXPercent = 20;
		internal int propYPercent = 20;
		/// <summary>
		/// The default of 125 makes the oval larger than the paint area, so only its inner part,
		/// the brightest region, falls inside the chart.
		/// </summary>
		internal int propWidthPercent = 125;
		internal int propHeightPercent = 125;
		internal Color propCenterColor = Color.WhiteSmoke;
		/// <summary>
		/// Fully transparent black is the default, so by default the spot fades to nothing at its
		/// rim.
		/// </summary>
		internal Color propEdgeColor = Color.FromArgb(0, 0, 0, 0);

		/// <summary>
		/// Sets or returns the x location of the center of the light spot in percentage.
		/// </summary>
		[
		Browsable(true),
		Category("Special Effect"),
		DefaultValue(20),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Visible),
		NotifyParentProperty(true),
		PersistenceMode(PersistenceMode.Attribute),
		Description("Assigns the x location of the center of the light spot.")
		]
		public int XPercent
		{
			get { return this.propXPercent; }
			// Values outside 0..100 are ignored without an exception, which keeps the center
			// inside paintRect.
			set { if (value < 101 && value > -1) { this.propXPercent = value; FireChangedEvent(); } }
		}

		/// <summary>
		/// Sets or returns the y location of the center of the light spot in percentage.
		/// </summary>
		[
		Browsable(true),
		Category("Special Effect"),
		DefaultValue(20),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Visible),
		NotifyParentProperty(true),
		PersistenceMode(PersistenceMode.Attribute),
		Description("Assigns the y location of the center of the light spot.")
		]
		public int YPercent
		{
			get { return this.propYPercent; }
			set { if (value < 101 && value > -1) { this.propYPercent = value; FireChangedEvent(); } }
		}

		/// <summary>
		/// Sets or returns the width of the light spot in percentage.
		/// </summary>
		[
		Browsable(true),
		Category("Special Effect"),
		DefaultValue(125),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Visible),
		NotifyParentProperty(true),
		PersistenceMode(PersistenceMode.Attribute),
		Description("Assigns the light spot's width.")
		]
		public int WidthPercent
		{
			get { return this.propWidthPercent; }
			// No range check is made here, so values above 100 are allowed on purpose (the default
			// is 125). Zero and negative values are accepted too.
			set { this.propWidthPercent = value; FireChangedEvent(); }
		}

		/// <summary>
		/// Sets or returns the height of the light spot in percentage.
		/// </summary>
		[
		Browsable(true),
		Category("Special Effect"),
		DefaultValue(125),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Visible),
		NotifyParentProperty(true),
		PersistenceMode(PersistenceMode.Attribute),
		Description("Assigns the light spot's height.")
		]
		public int HeightPercent
		{
			get { return this.propHeightPercent; }
			set { this.propHeightPercent = value; FireChangedEvent(); }
		}

		/// <summary>
		/// Sets or returns the color of the center of the light spot.
		/// </summary>
		[
		Browsable(true),
		NotifyParentProperty(true),
		Category("Special Effect"),
		Description("Assigns the color of the center of the light spot."),
		PersistenceMode(PersistenceMode.Attribute),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)
		]
		public Color CenterColor
		{
			get { return this.propCenterColor; }
			set { this.propCenterColor = value; FireChangedEvent(); }
		}

		/// <summary>
		/// Sets or returns the color at the edge of the light spot.
		/// </summary>
		[
		Browsable(true),
		NotifyParentProperty(true),
		Category("Special Effect"),
		Description("Assigns the color at the edget of the light spot."),
		PersistenceMode(PersistenceMode.Attribute),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)
		]
		public Color EdgeColor
		{
			get { return this.propEdgeColor; }
			set { this.propEdgeColor = value; FireChangedEvent(); }
		}

		/// <summary>
		/// Initializes a LightSpot object.
		/// </summary>
		public LightSpot()
		{
		}

		/// <summary>
		/// Paint the effect.
		/// </summary>
		/// <param name="gfx">The graphics object to paint onto. The graphics
		/// object has its world transformation matrix set such that (0, 0)
		/// is at the top left of the background.</param>
		public override void PaintEffect(Graphics gfx)
		{
			try
			{
				// The path and the brush are disposed by using blocks even when painting throws.
				using (GraphicsPath gp = new GraphicsPath())
				{
					PointF Center = new PointF(0, 0);
					// Unlike CircularLighting, this code adds paintRect's position directly
					// instead of translating the graphics transform. When both percentages are 0,
					// Center stays at (0, 0) and is not offset by paintRect.
					if (this.XPercent == 0 && this.YPercent != 0)
						Center = new PointF(paintRect.X , paintRect.Y + paintRect.Height * (this.YPercent / 100f));
					else if (this.XPercent != 0 && this.YPercent == 0)
						Center = new PointF(paintRect.X + paintRect.Width * (this.XPercent / 100f), paintRect.Y);
					else if  (this.XPercent != 0 && this.YPercent != 0)
						Center = new PointF(paintRect.X + paintRect.Width * (this.XPercent / 100f), paintRect.Y + paintRect.Height * (this.YPercent / 100f));

					SizeF Size = new SizeF(0,0);
					// When only one dimension is 0, it is replaced by 1 pixel so the ellipse keeps
					// some size. When both are 0, the size stays 0x0.
					if (this.WidthPercent != 0 && this.HeightPercent == 0)
						Size = new SizeF(paintRect.Width * (this.WidthPercent / 100f), 1); 
					else if (this.WidthPercent == 0 && this.HeightPercent != 0)
						Size = new SizeF(1, paintRect.Height * (this.HeightPercent / 100f)); 
					else if (this.WidthPercent != 0 && this.HeightPercent != 0)
						Size = new SizeF(paintRect.Width * (this.WidthPercent / 100f), paintRect.Height * (this.HeightPercent / 100f)); 

					// The rectangle is placed so that Center is its middle. Continuing the
					// example, its corner is (50 - 125, 30 - 62.5) = (-75, -32.5).
					PointF ULCorner = new PointF(Center.X - Size.Width / 2, Center.Y - Size.Height / 2);
					RectangleF LightSpotRect = new RectangleF(ULCorner, Size);
					gp.AddEllipse(LightSpotRect);

					using (PathGradientBrush pgbrush = new PathGradientBrush(gp))
					{
						Color CenterColor = this.CenterColor;
						pgbrush.CenterColor = CenterColor;
						Color[] SurroundColors = {this.EdgeColor};
						// A single surround color is applied all around the rim, so the gradient
						// runs evenly from the center out to the edge.
						pgbrush.SurroundColors = SurroundColors;
						gfx.FillPath(pgbrush, gp);
					}
				}
			}
			catch (Exception)
			{
			}
		}

		// writes the object to a design-time XmlNode
		protected override void WriteToXmlNode(XmlDocument doc, TemplateFlags flags,
			XmlElement element)
		{
			try
			{
				// The base class fields are written first into the same element, and the spot's
				// values follow.
				base.WriteToXmlNode(doc, flags, element);
	
				// each property is only written if it is not the same as the default one.
				if (!XmlHelper.IgnoreDefaultValue(flags, this, "XPercent")) 
					XmlHelper.WriteElementString(doc, element, "xPercent", this.XPercent.ToString());
				if (!XmlHelper.IgnoreDefaultValue(flags, this, "YPercent")) 
					XmlHelper.WriteElementString(doc, element, "yPercent", this.YPercent.ToString());
				if (!XmlHelper.IgnoreDefaultValue(flags, this, "WidthPercent")) 
					XmlHelper.WriteElementString(doc, element, "widthPercent", this.WidthPercent.ToString());
				if (!XmlHelper.IgnoreDefaultValue(flags, this, "HeightPercent")) 
					XmlHelper.WriteElementString(doc, element, "heightPercent", this.HeightPercent.ToString());
	
				if (!XmlHelper.IgnoreDefaultValue(flags, this, "CenterColor")) 
					XmlHelper.WriteElementColor(doc, element, "centerColor", this.CenterColor);
				if (!XmlHelper.IgnoreDefaultValue(flags, this, "EdgeColor")) 
					XmlHelper.WriteElementColor(doc, element, "edgeColor", this.EdgeColor);
			}
			catch (Exception)
			{
			}
		}

		// loads a design-time XmlNode to the object
		protected override void ReadFromXmlNode(XmlNode node, TemplateFlags flags)
		{
			try
			{
				base.ReadFromXmlNode(node, flags);
	
				// Every value passes through its property setter, so X and Y are filtered to
				// 0..100 while Width and Height are taken as they are. Elements that are missing
				// leave the current values unchanged.
				if (XmlHelper.DoesElementExist(node, "xPercent")) XPercent =
					 XmlHelper.ReadElementInt(node, "xPercent");
				if (XmlHelper.DoesElementExist(node, "yPercent")) YPercent =
					 XmlHelper.ReadElementInt(node, "yPercent");
				if (XmlHelper.DoesElementExist(node, "widthPercent")) WidthPercent =
					 XmlHelper.ReadElementInt(node, "widthPercent");
				if (XmlHelper.DoesElementExist(node, "heightPercent")) HeightPercent =
					 XmlHelper.ReadElementInt(node, "heightPercent");

				if (XmlHelper.DoesElementExist(node, "centerColor")) CenterColor =
					 XmlHelper.ReadElementColor(node, "centerColor");
				if (XmlHelper.DoesElementExist(node, "edgeColor")) EdgeColor =
					 XmlHelper.ReadElementColor(node, "edgeColor");
			}
			catch (Exception)
			{
			}
		}
	}

	// A type converter for converting LightSpot between its object and string
	// forms
	internal class LightSpotConverter : ExpandableObjectConverter
	{
		// can convert to LightSpot and InstanceDescriptor
		public override bool CanConvertTo(ITypeDescriptorContext context, Type
				destinationType)
		{
			if (destinationType == typeof(LightSpot))
				return true;

			if (destinationType == typeof(InstanceDescriptor))
				return true;

			return base.CanConvertTo(context, destinationType);
		}

		// can convert from string
		public override bool CanConvertFrom(ITypeDescriptorContext context, Type
				sourceType)
		{
			if (sourceType == typeof(string))
				return true;

			return base.CanConvertFrom(context, sourceType);
		}

		// converts from LightSpot to other representations
		public override object ConvertTo(ITypeDescriptorContext context, System.Globalization.CultureInfo
				culture, object value, Type destinationType)
		{
			// converts to a string
			if (destinationType == typeof(string) && value is LightSpot)
			{
				LightSpot symbol = value as LightSpot;
				// In the designer's string form, the spot is shown by its Name.
				return symbol.Name;
			}

			// converts to InstanceDescriptor
			if (destinationType == typeof(InstanceDescriptor) && value is LightSpot)
			{
				ConstructorInfo ci = null;
				ci = typeof(LightSpot).GetConstructor(Type.EmptyTypes);

				// isComplete is false, so the designer serializer writes the properties after
				// calling the parameterless constructor.
				return new InstanceDescriptor(ci, new Object[]{}, false);
			}

			return base.ConvertTo(context, culture, value, destinationType );
		}
	}
}

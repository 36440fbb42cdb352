/*
 * Paints a see-through rectangle of light whose position and size are percentages of a chart
 * element's paint rectangle, and saves those settings to XML and loads them back. Each change that
 * a setter accepts calls FireChangedEvent. PaintEffect converts the percentages into a rectangle
 * measured from paintRect's top-left corner. It fills that rectangle with a flat colour, or with a
 * path gradient toward EdgeColor when EdgeColorEnabled is set. WriteToXmlNode and ReadFromXmlNode
 * map every property to a lowercase element, and the converter lets designers expand the object
 * and emit it as a parameterless constructor call.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Design;
using System.Drawing.Drawing2D;
using System.Reflection;
using System.Web.UI;
using System.Xml;

namespace SolvoTro.IxsaVex.Charting
{
	[TypeConverter(typeof(RectangularLightingConverter))]
	public class RectangularLighting : SpecialEffectBase
	{
		/// <summary>
		/// XPercent and YPercent place the rectangle's top-left corner as percentages of
		/// paintRect's width and height; their setters limit them to 0 to 100.
		/// </summary>
		internal int propXPercent = 20;
		internal int propYPercent = 20;
		/// <summary>
		/// The width and height percentages have no range check. Their defaults of 125 make the
		/// rectangle larger than paintRect, so from a 20% offset it runs 45% past the right and
		/// bottom edges.
		/// </summary>
		internal int propWidthPercent = 125;
		internal int propHeightPercent = 125;
		internal Color propColor = Color.White;
		/// <summary>
		/// A value from 0 to 100 that is passed to Background.ConvertTransparencyToAlpha to get the
		/// fill's alpha.
		/// </summary>
		internal int propTransparency = 80;
		internal Color propEdgeColor = Color.Transparent;
		/// <summary>
		/// When true, the fill blends from Color toward EdgeColor instead of being flat.
		/// </summary>
		internal bool propEdgeColorEnabled = false;

		public RectangularLighting()
		{
		}

		[Category("Special Effect"), Description("Assigns the x location (left edge) of the rectangle."), BrowsableAttribute(true), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), DefaultValue(20), PersistenceMode(PersistenceMode.InnerProperty), NotifyParentProperty(true)]
		public int XPercent
		{
			get
			{
				return this.propXPercent;
			}
			set
			{
				// Values outside 0 to 100 are dropped silently; the old value stays and no change
				// event fires.
				if (value < 101 && value > -1)
				{
					this.propXPercent = value;

					FireChangedEvent();
				}
			}
		}

		[Category("Special Effect"), Description("Assigns the y location (top edge) of the rectangle."), BrowsableAttribute(true), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), DefaultValue(20), PersistenceMode(PersistenceMode.InnerProperty), NotifyParentProperty(true)]
		public int YPercent
		{
			get
			{
				return this.propYPercent;
			}
			set
			{
				// Same 0 to 100 rule as XPercent.
				if (value < 101 && value > -1)
				{
					this.propYPercent = value;

					FireChangedEvent();
				}
			}
		}

		[Category("Special Effect"), Description("Assigns the rectangle's width."), BrowsableAttribute(true), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), DefaultValue(125), PersistenceMode(PersistenceMode.InnerProperty), NotifyParentProperty(true)]
		public int WidthPercent
		{
			get
			{
				return this.propWidthPercent;
			}
			set
			{
				// Any int is stored, including negatives and values over 100, and the change event
				// always fires.
				this.propWidthPercent = value;

				FireChangedEvent();
			}
		}

		[Category("Special Effect"), Description("Assigns the rectangle's height."), BrowsableAttribute(true), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), DefaultValue(125), PersistenceMode(PersistenceMode.InnerProperty), NotifyParentProperty(true)]
		public int HeightPercent
		{
			get
			{
				return this.propHeightPercent;
			}
			set
			{
				// Like WidthPercent, any int is accepted.
				this.propHeightPercent = value;

				FireChangedEvent();
			}
		}

		[Category("Special Effect"), Description("Defines the color of the light that will be drawn."), BrowsableAttribute(true), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), PersistenceMode(PersistenceMode.InnerProperty), NotifyParentProperty(true)]
		public Color Color
		{
			get
			{
				return this.propColor;
			}
			set
			{
				this.propColor = value;

				FireChangedEvent();
			}
		}

		[Category("Special Effect"), Description("Defines the transparency, how light or dark, the lighting will be drawn."), BrowsableAttribute(true), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), DefaultValue(80), PersistenceMode(PersistenceMode.InnerProperty), NotifyParentProperty(true)]
		public int Transparency
		{
			get
			{
				return this.propTransparency;
			}
			set
			{
				// Same 0 to 100 rule; out-of-range values are ignored.
				if (value < 101 && value > -1)
				{
					this.propTransparency = value;

					FireChangedEvent();
				}
			}
		}

		[Category("Special Effect"), Description("Defines the color of the rectangular diagonal lighting edge."), BrowsableAttribute(true), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), PersistenceMode(PersistenceMode.InnerProperty), NotifyParentProperty(true)]
		public Color EdgeColor
		{
			get
			{
				return this.propEdgeColor;
			}
			set
			{
				this.propEdgeColor = value;

				FireChangedEvent();
			}
		}

		[Category("Special Effect"), Description("Defines whether or not to use the EdgeColor for the rectangular diagonal lighting."), BrowsableAttribute(true), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), DefaultValue(false), PersistenceMode(PersistenceMode.InnerProperty), NotifyParentProperty(true)]
		public bool EdgeColorEnabled
		{
			get
			{
				return this.propEdgeColorEnabled;
			}
			set
			{
				this.propEdgeColorEnabled = value;

				FireChangedEvent();
			}
		}
		
		/// <summary>
		/// Draws in coordinates measured from paintRect's top-left corner and restores the saved
		/// transform afterwards; any exception is caught and ignored, so painting errors never
		/// reach the caller.
		/// </summary>
		public override void PaintEffect(Graphics gfx)
		{
			try
			{
				Matrix mat = gfx.Transform;

				gfx.TranslateTransform(this.paintRect.X, this.paintRect.Y);

				// Example with a 200 × 100 paintRect and the default percentages: X 40, Y 20,
				// Width 250, Height 125, so the fill covers x 40 to 290 and y 20 to 145.
				RectangleF useRect = new RectangleF(0, 0, 0, 0);

				// A zero percentage leaves the coordinate at 0, the same result the multiplication
				// would give.
				if (this.XPercent != 0) useRect.X = (this.XPercent / 100f) * this.paintRect.Width;
				if (this.YPercent != 0) useRect.Y = (this.YPercent / 100f) * this.paintRect.Height;
				if (this.WidthPercent != 0) useRect.Width = (this.WidthPercent / 100f) * this.paintRect.Width;
				if (this.HeightPercent != 0) useRect.Height = (this.HeightPercent / 100f) * this.paintRect.Height;

				// The alpha derived from Transparency replaces Color's own alpha while keeping its
				// RGB values.
				int alpha = Background.ConvertTransparencyToAlpha(this.Transparency);

				Color useColor = Color.FromArgb(alpha, this.Color);

				SolidBrush brush = new SolidBrush(useColor);

				if (this.EdgeColorEnabled == true)
				{
					// The gradient path begins at the rectangle's X and Y, so with edge colour on,
					// the fill is offset the same way FillRectangle is.
					GraphicsPath path = new GraphicsPath();
					// These two calls add the top and bottom edges; GraphicsPath connects them
					// with the right edge, and CloseFigure adds the left edge, tracing the same
					// area as useRect.
					path.AddLine(useRect.X, useRect.Y, useRect.Right, useRect.Y);
					path.AddLine(useRect.Right, useRect.Bottom, useRect.X, useRect.Bottom);
					path.CloseFigure();

					// The using block disposes the gradient brush even if FillPath throws; the
					// colour blends from CenterColor at the path's centre to EdgeColor along the
					// whole outline.
					using (PathGradientBrush pBrush = new PathGradientBrush(path))
					{
						pBrush.CenterColor = useColor;

						Color[] colors = new Color[]{this.EdgeColor};
						pBrush.SurroundColors = colors;

						gfx.FillPath(pBrush, path);
					}
				}
				else
				{
					// Without an edge colour, the rectangle is filled flat with the alpha-adjusted
					// colour.
					gfx.FillRectangle(brush, useRect);
				}

				// Restores the transform saved on entry, so the translation does not carry over to
				// later drawing on this Graphics.
				gfx.Transform = mat;
			}
			catch (Exception)
			{
			}
		}

		/// <summary>
		/// Writes the base data first, then each property as a child element unless
		/// XmlHelper.IgnoreDefaultValue allows skipping it for these flags; an exception stops the
		/// remaining writes and is swallowed.
		/// </summary>
		protected override void WriteToXmlNode(XmlDocument doc, TemplateFlags flags, XmlElement element)
		{
			try
			{
				base.WriteToXmlNode(doc, flags, element);

				if (XmlHelper.IgnoreDefaultValue(flags, this, "XPercent") == false) XmlHelper.WriteElementString(doc, element, "xPercent", this.XPercent.ToString());
				if (XmlHelper.IgnoreDefaultValue(flags, this, "YPercent") == false) XmlHelper.WriteElementString(doc, element, "yPercent", this.YPercent.ToString());
				if (XmlHelper.IgnoreDefaultValue(flags, this, "WidthPercent") == false) XmlHelper.WriteElementString(doc, element, "widthPercent", this.WidthPercent.ToString());
				if (XmlHelper.IgnoreDefaultValue(flags, this, "HeightPercent") == false) XmlHelper.WriteElementString(doc, element, "heightPercent", this.HeightPercent.ToString());
				if (XmlHelper.IgnoreDefaultValue(flags, this, "Color") == false) XmlHelper.WriteElementColor(doc, element, "color", this.Color);
				if (XmlHelper.IgnoreDefaultValue(flags, this, "Transparency") == false) XmlHelper.WriteElementString(doc, element, "transparency", this.Transparency.ToString());
				if (XmlHelper.IgnoreDefaultValue(flags, this, "EdgeColor") == false) XmlHelper.WriteElementColor(doc, element, "edgeColor", this.EdgeColor);
				if (XmlHelper.IgnoreDefaultValue(flags, this, "EdgeColorEnabled") == false) XmlHelper.WriteElementString(doc, element, "edgeColorEnabled", this.EdgeColorEnabled.ToString());
			}
			catch(Exception)
			{
			}
		}

		/// <summary>
		/// Reads each element only if it is present, so absent properties keep their current
		/// values. Values go through the setters: out-of-range x, y and transparency values are
		/// dropped, while any width or height is accepted, and each assignment that is kept fires a
		/// change event.
		/// </summary>
		protected override void ReadFromXmlNode(XmlNode node, TemplateFlags flags)
		{
			try
			{
				base.ReadFromXmlNode(node, flags);

				if (XmlHelper.DoesElementExist(node, "xPercent") == true) this.XPercent = XmlHelper.ReadElementInt(node, "xPercent");
				if (XmlHelper.DoesElementExist(node, "yPercent") == true) this.YPercent = XmlHelper.ReadElementInt(node, "yPercent");
				if (XmlHelper.DoesElementExist(node, "widthPercent") == true) this.WidthPercent = XmlHelper.ReadElementInt(node, "widthPercent");
				if (XmlHelper.DoesElementExist(node, "heightPercent") == true) this.HeightPercent = XmlHelper.ReadElementInt(node, "heightPercent");
				if (XmlHelper.DoesElementExist(node, "transparency") == true) this.Transparency = XmlHelper.ReadElementInt(node, "transparency");
				// A value that cannot be read throws, which skips every read after it.
				if (XmlHelper.DoesElementExist(node, "edgeColorEnabled") == true) this.EdgeColorEnabled = XmlHelper.ReadElementBoolean(node, "edgeColorEnabled");
				if (XmlHelper.DoesElementExist(node, "color") == true) this.Color = XmlHelper.ReadElementColor(node, "color");
				if (XmlHelper.DoesElementExist(node, "edgeColor") == true) this.EdgeColor = XmlHelper.ReadElementColor(node, "edgeColor");
			}
			catch(Exception)
			{
			}
		}
	}

	/// <summary>
	/// Lets designers show the effect as an expandable property and serialize it as a constructor
	/// call.
	/// </summary>
	internal class RectangularLightingConverter : ExpandableObjectConverter
	{
		public override bool CanConvertTo(ITypeDescriptorContext context, Type destinationType)
		{
			if (destinationType == typeof(RectangularLighting))
			{
				return true;
			}

			if (destinationType == typeof(System.ComponentModel.Design.Serialization.InstanceDescriptor))
			{
				return true;
			}

			return base.CanConvertTo(context, destinationType);
		}

		public override bool CanConvertFrom(ITypeDescriptorContext context, Type sourceType)
		{
			if (sourceType == typeof(string))
			{
				return true;
			}
			else
			{
				return base.CanConvertFrom(context, sourceType);
			}
		}

		public override object ConvertTo(ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value, Type destinationType)
		{
			// convert it to a string
			if (destinationType == typeof(string))
			{
				if (value is RectangularLighting)
				{
					RectangularLighting par = value as RectangularLighting;

					// The effect's Name is its display text.
					return par.Name;
				}
			}

			// convert it to code
			if (destinationType == typeof(System.ComponentModel.Design.Serialization.InstanceDescriptor))
			{
				if (value is RectangularLighting)
				{
					ConstructorInfo constructInfo = null;
					constructInfo = typeof(RectangularLighting).GetConstructor(System.Type.EmptyTypes);

					// The empty argument list matches the parameterless constructor; false marks
					// the description as incomplete, so the constructor alone is not taken to
					// recreate the object.
					return new System.ComponentModel.Design.Serialization.InstanceDescriptor(constructInfo, new object[]{}, false);
				}
			}

			return base.ConvertTo(context, culture, value, destinationType);
		}

	}
}

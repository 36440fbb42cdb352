/*
 * Paints a see-through diagonal band of light across a chart element's paint rectangle, and saves
 * its settings to XML and loads them back. Each change that a setter accepts calls
 * FireChangedEvent. PaintEffect turns Start and Distance into two parallel 45-degree edges near
 * the chosen left corner. It joins the edges into one closed figure and fills it, either with a
 * flat colour or with a gradient toward EdgeColor. WriteToXmlNode and ReadFromXmlNode map each
 * property to a lowercase element name, and the converter lets designers expand the object and
 * emit it as a parameterless constructor call.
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
	[TypeConverter(typeof(RectangularDiagonalLightingConverter))]
	public class RectangularDiagonalLighting : SpecialEffectBase
	{
		/// <summary>
		/// Position of the band's first edge as a percentage of paintRect's width, from 0 to 100;
		/// at 0, PaintEffect leaves no visible band.
		/// </summary>
		internal int propStart = 5;
		/// <summary>
		/// Percentage added to Start to place the band's second edge; painting caps the sum at 100.
		/// </summary>
		internal int propDistance = 3;
		internal DiagonalLightingStartPosition propDiagonalLightingStartPosition = DiagonalLightingStartPosition.TopLeft;
		internal Color propColor = Color.White;
		/// <summary>
		/// A value from 0 to 100 that is passed to Background.ConvertTransparencyToAlpha to get the
		/// fill's alpha.
		/// </summary>
		internal int propTransparency = 80;
		internal Color propEdgeColor = Color.Transparent;
		/// <summary>
		/// When true, the fill is a path gradient from Color toward EdgeColor instead of a flat
		/// colour.
		/// </summary>
		internal bool propEdgeColorEnabled = false;

		public RectangularDiagonalLighting()
		{
		}

		[Category("Special Effect"), Description("Defines where our lighting will start from on the left side of the rectangle."), BrowsableAttribute(true), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), DefaultValue(5), PersistenceMode(PersistenceMode.InnerProperty), NotifyParentProperty(true)]
		public int Start
		{
			get
			{
				return this.propStart;
			}
			set
			{
				// Only values from 0 to 100 inclusive are kept; any other value is dropped
				// silently, the field keeps its old value and no change event fires.
				if (value < 101 && value > -1)
				{
					this.propStart = value;

					FireChangedEvent();
				}
			}
		}


		[Category("Special Effect"), Description("Defines how far lighting will extend from the Start."), BrowsableAttribute(true), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), DefaultValue(3), PersistenceMode(PersistenceMode.InnerProperty), NotifyParentProperty(true)]
		public int Distance
		{
			get
			{
				return this.propDistance;
			}
			set
			{
				// Same 0 to 100 rule as Start; the cap on Start + Distance is applied later, in
				// PaintEffect.
				if (value < 101 && value > -1)
				{
					this.propDistance = value;

					FireChangedEvent();
				}
			}
		}


		[Category("Special Effect"), Description("Defines if our diagonal lighting will start from the Top-Left or Bottom-Left."), BrowsableAttribute(true), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), DefaultValue(DiagonalLightingStartPosition.TopLeft), PersistenceMode(PersistenceMode.InnerProperty), NotifyParentProperty(true)]
		public DiagonalLightingStartPosition DiagonalLightingStartPosition
		{
			get
			{
				return this.propDiagonalLightingStartPosition;
			}
			set
			{
				this.propDiagonalLightingStartPosition = value;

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
		/// Draws relative to paintRect's top-left corner by translating the Graphics and then
		/// restoring the saved transform; any exception is caught and ignored, so painting errors
		/// never reach the caller.
		/// </summary>
		public override void PaintEffect(Graphics gfx)
		{
			try
			{
				Matrix mat = gfx.Transform;

				gfx.TranslateTransform(this.paintRect.X, this.paintRect.Y);

				// difA is the slope and dif the offset of a line along paintRect's diagonal. From
				// TopLeft, the slope is minus height over width through the origin. From
				// BottomLeft, it is plus height over width, offset by minus the height. Any other
				// position keeps both at 0.
				float difA = 0;
				float dif = 0;
				switch (this.DiagonalLightingStartPosition)
				{
					case DiagonalLightingStartPosition.TopLeft:
						dif = 0;
						difA = -(this.paintRect.Height / this.paintRect.Width);
						break;
					case DiagonalLightingStartPosition.BottomLeft:
						dif = -this.paintRect.Height;
						difA = this.paintRect.Height / this.paintRect.Width;
						break;
				}

				float leftPercent = 0;
				// leftPercent is the first edge's x distance from the left side; Start 0 leaves it
				// at 0.
				if (this.Start > 0)
				{
					leftPercent = this.paintRect.Width * (this.Start / 100f);
				}

				float leftY = difA * leftPercent + dif;

				float rightPercent = 0;
				// Start also gates the second edge, so with Start 0, Distance has no effect.
				if (this.Start > 0)
				{
					int right = this.Start + this.Distance;

					// Caps the second edge at the right side; for example, Start 95 and Distance
					// 10 give 100, not 105.
					if (right > 100)
					{
						right = 100;
					}

					rightPercent = this.paintRect.Width * (right / 100f);
				}

				float rightY = difA * rightPercent + dif;

				float mul = 1;

				switch (this.DiagonalLightingStartPosition)
				{
					case DiagonalLightingStartPosition.TopLeft:
						mul = 1;
						break;
					case DiagonalLightingStartPosition.BottomLeft:
						mul = -1;
						break;
				}

				// mul (+1 from TopLeft, -1 from BottomLeft) turns each diagonal point into the
				// intercept of a 45-degree line. Example: a 100 × 100 rectangle from TopLeft with
				// Start 5 and Distance 3 gives leftPercent 5, leftY -5, aL1 -10, then rightPercent
				// 8, rightY -8, aR1 -16.
				float aL1 = leftY - mul * leftPercent;
				float aR1 = rightY - mul * rightPercent;

				PointF L1Start = PointF.Empty;
				PointF L1End = PointF.Empty;
				PointF L2Start = PointF.Empty;
				PointF L2End = PointF.Empty;

				switch(this.DiagonalLightingStartPosition)
				{
					case DiagonalLightingStartPosition.TopLeft:
						// Each edge runs from the left side to the top side at equal distances
						// from the corner, so the example gives (0,10)–(10,0) and (16,0)–(0,16).
						L1Start = new PointF(0, Math.Abs(aL1));
						L1End = new PointF(Math.Abs(-aL1 / mul), 0);
						L2Start = new PointF(Math.Abs(-aR1 / mul), 0);
						L2End = new PointF(0, Math.Abs(aR1));
						break;
					case DiagonalLightingStartPosition.BottomLeft:
						// Mirrors the TopLeft case about the bottom edge: in the same 100 × 100
						// example, aL1 is -90 and aR1 is -84, giving (10,100)–(0,90) and
						// (0,84)–(16,100).
						int mulBtm = -1;
						L1Start = new PointF(Math.Abs((-this.paintRect.Height - aL1) / mul), mulBtm * -this.paintRect.Height);
						L1End = new PointF(0, mulBtm * aL1);
						L2Start = new PointF(0, mulBtm * aR1);
						L2End = new PointF(Math.Abs((-this.paintRect.Height - aR1) / mul), mulBtm * -this.paintRect.Height);
						break;
				}


				// Any point equal to PointF.Empty, which is (0,0), skips drawing. This happens
				// from TopLeft when Start is 0, and for any position the switches do not handle.
				if (L1Start != PointF.Empty && L1End != PointF.Empty && L2Start != PointF.Empty && L2End != PointF.Empty)
				{
					GraphicsPath path = new GraphicsPath();

					// AddLine joins the first segment's end to the second segment's start, and
					// CloseFigure joins back to the first point, giving a four-sided band.
					path.AddLine(L1Start, L1End);
					path.AddLine(L2Start, L2End);
					path.CloseFigure();

					// The alpha derived from Transparency replaces Color's own alpha while keeping
					// its RGB values.
					int alpha = Background.ConvertTransparencyToAlpha(this.Transparency);

					Color useColor = Color.FromArgb(alpha, this.Color);

					SolidBrush brush = new SolidBrush(useColor);

					if (this.EdgeColorEnabled == true)
					{
						// The gradient blends from CenterColor at the path's centre to the single
						// SurroundColors entry, so EdgeColor covers the whole outline.
						PathGradientBrush pBrush = new PathGradientBrush(path);

						try
						{
							pBrush.CenterColor = useColor;

							Color[] colors = new Color[]{this.EdgeColor};
							pBrush.SurroundColors = colors;

							gfx.FillPath(pBrush, path);
						}
						finally
						{
							if (pBrush != null) pBrush.Dispose();
						}
					}
					else
					{
						gfx.FillPath(brush, path);
					}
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

				if (XmlHelper.IgnoreDefaultValue(flags, this, "Start") == false) XmlHelper.WriteElementString(doc, element, "start", this.Start.ToString());
				if (XmlHelper.IgnoreDefaultValue(flags, this, "Distance") == false) XmlHelper.WriteElementString(doc, element, "distance", this.Distance.ToString());
				if (XmlHelper.IgnoreDefaultValue(flags, this, "DiagonalLightingStartPosition") == false) XmlHelper.WriteElementString(doc, element, "diagonalLightingStartPosition", this.DiagonalLightingStartPosition.ToString());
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
		/// values. Values go through the setters, so out-of-range numbers are dropped and each
		/// accepted value fires a change event.
		/// </summary>
		protected override void ReadFromXmlNode(XmlNode node, TemplateFlags flags)
		{
			try
			{
				base.ReadFromXmlNode(node, flags);

				if (XmlHelper.DoesElementExist(node, "start") == true) this.Start = XmlHelper.ReadElementInt(node, "start");
				if (XmlHelper.DoesElementExist(node, "distance") == true) this.Distance = XmlHelper.ReadElementInt(node, "distance");
				if (XmlHelper.DoesElementExist(node, "diagonalLightingStartPosition") == true)
				{
					// The enum name is matched case-insensitively; an unknown name throws, which
					// skips every read after it.
					this.DiagonalLightingStartPosition = (DiagonalLightingStartPosition)Enum.Parse(typeof(DiagonalLightingStartPosition), XmlHelper.ReadElementString(node, "diagonalLightingStartPosition"), true);
				}
				if (XmlHelper.DoesElementExist(node, "transparency") == true) this.Transparency = XmlHelper.ReadElementInt(node, "transparency");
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
	internal class RectangularDiagonalLightingConverter : ExpandableObjectConverter
	{
		public override bool CanConvertTo(ITypeDescriptorContext context, Type destinationType)
		{
			if (destinationType == typeof(RectangularDiagonalLighting))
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
				if (value is RectangularDiagonalLighting)
				{
					RectangularDiagonalLighting par = value as RectangularDiagonalLighting;

					// The effect's Name is its display text.
					return par.Name;
				}
			}

			// convert it to code
			if (destinationType == typeof(System.ComponentModel.Design.Serialization.InstanceDescriptor))
			{
				if (value is RectangularDiagonalLighting)
				{
					ConstructorInfo constructInfo = null;
					constructInfo = typeof(RectangularDiagonalLighting).GetConstructor(System.Type.EmptyTypes);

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

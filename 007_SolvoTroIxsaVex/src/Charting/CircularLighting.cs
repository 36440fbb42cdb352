using System;
using System.ComponentModel;
using System.ComponentModel.Design.Serialization;
using System.Drawing;
using System.Drawing.Design;
using System.Drawing.Drawing2D;
using System.Reflection;
using System.Web.UI;
using System.Xml;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// Defines a circular-shaped lighting across the chart.
	/// </summary>
	[TypeConverter(typeof(CircularLightingConverter))]
	public class CircularLighting : SpecialEffectBase
	{
		/// <summary>
		/// Both radii are percentages of the paint rectangle's size, not pixels. With StartRadius
		/// below EndRadius the lit ring lies between the two ellipses.
		/// </summary>
		internal int propStartRadius = 70;
		internal int propEndRadius = 85;

		internal int propStartAngle = 35;
		internal int propSweepAngle = 45;
		internal Color propColor = Color.White;
		internal int propTransparency = 80;

		internal int propBreaks = 0;
		internal int propBreakSweep = 3;

		internal Color propEdgeColor = Color.Transparent;
		internal bool propEdgeColorEnabled = false;

		/// <summary>
		/// Sets or returns the start radius of the circle lighting. Circular lighting is painted
		/// with an inner radius defined by StartRadius and an outer radius defined by EndRadius.
		/// Effectively, this creates a donut-shaped lighting.
		/// </summary>
		[
		Browsable(true),
		Category("Special Effect"),
		DefaultValue(70),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Visible),
		NotifyParentProperty(true),
		PersistenceMode(PersistenceMode.Attribute),
		Description("Defines where our lighting will start from radially outward on the circle.")
		]
		public int StartRadius
		{
			get { return this.propStartRadius; }
			// Values outside 0..100 are dropped without an exception and without firing the
			// changed event. Loading from XML goes through this setter, so it is filtered the same
			// way.
			set { if (value < 101 && value > -1) { this.propStartRadius = value; FireChangedEvent();} }
		}

		/// <summary>
		/// Sets or returns the end radius of the circle lighting. Circular lighting is painted
		/// with an inner radius defined by StartRadius and an outer radius defined by EndRadius.
		/// Effectively, this creates a donut-shaped lighting.
		/// </summary>
		[
		Browsable(true),
		Category("Special Effect"),
		DefaultValue(85),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Visible),
		NotifyParentProperty(true),
		PersistenceMode(PersistenceMode.Attribute),
		Description("Defines where our lighting will end at radially outward on the circle.")
		]
		public int EndRadius
		{
			get { return this.propEndRadius; }
			set { if (value < 101 && value > -1) { this.propEndRadius = value; FireChangedEvent(); } }
		}

		/// <summary>
		/// Sets or returns the starting angle of circular lighting. The angle is measured 
		/// in degrees from east direction (the 3 o'clock direction) in the clockwise direction.
		/// Values from 0 to 359 are accepted.
		/// </summary>
		[
		Browsable(true),
		Category("Special Effect"),
		DefaultValue(35),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Visible),
		NotifyParentProperty(true),
		PersistenceMode(PersistenceMode.Attribute),
		Description("Defines the angle in degrees of where our lighting will start.")
		]
		public int StartAngle
		{
			get { return this.propStartAngle; }
			// Only 0..359 is stored, so StartAngle can never be negative. Any other value leaves
			// the previous angle in place.
			set { if (value < 360 && value > -1) { this.propStartAngle = value; FireChangedEvent(); } }
		}

		/// <summary>
		/// Sets or returns the sweep angle of circular lighting, in degrees, measured
		/// clockwise from StartAngle. Values from 0 to 359 are accepted.
		/// </summary>
		[
		Browsable(true),
		Category("Special Effect"),
		DefaultValue(45),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Visible),
		NotifyParentProperty(true),
		PersistenceMode(PersistenceMode.Attribute),
		Description("Defines how far the light will sweep, or span, from the Start Angle.")
		]
		public int SweepAngle
		{
			get { return this.propSweepAngle; }
			// Negative values are rejected here, so the sweep stored on the object is always
			// 0..359.
			set { if (value < 360 && value > -1) { this.propSweepAngle = value; FireChangedEvent(); } }
		}

		/// <summary>
		/// Sets or returns the light color to use for the circular lighting.
		/// </summary>
		[
		Browsable(true),
		NotifyParentProperty(true),
		Category("Special Effect"),
		Description("Defines the color of the light that will be drawn."),
		PersistenceMode(PersistenceMode.Attribute),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)
		]
		public Color Color
		{
			get { return this.propColor; }
			set { this.propColor = value; FireChangedEvent(); }
		}

		/// <summary>
		/// Sets or returns the light transparency to use for the circular lighting. 
		/// </summary>
		[
		Browsable(true),
		Category("Special Effect"),
		DefaultValue(80),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Visible),
		NotifyParentProperty(true),
		PersistenceMode(PersistenceMode.Attribute),
		Description("Defines the transparency, how light or dark, the circular lighting will be drawn.")
		]
		public int Transparency
		{
			get { return this.propTransparency; }
			// Accepts 0..100. PaintEffect turns this into an alpha value through
			// Background.ConvertTransparencyToAlpha.
			set { if (value < 101 && value > -1) { this.propTransparency = value; FireChangedEvent(); } }
		}

		/// <summary>
		/// Sets or returns the number of breaks in the circular lighting, equally spaced.
		/// This defaults to 0, which means the circular lighting will have no breaks. Breaks
		/// are light holes drawn in the circular lighting.
		/// </summary>
		[
		Browsable(true),
		Category("Special Effect"),
		DefaultValue(0),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Visible),
		NotifyParentProperty(true),
		PersistenceMode(PersistenceMode.Attribute),
		Description("Defines how many light breaks, or empty gaps, appear in the lighted region.")
		]
		public int Breaks
		{
			get { return this.propBreaks; }
			// There is no upper bound. PaintEffect allocates Breaks + 1 paths, so this value
			// directly sets how much work each paint does.
			set { if (value > -1) { this.propBreaks = value; FireChangedEvent(); } }
		}

		/// <summary>
		/// Sets or returns the sweep angle of all the breaks in the circular lighting. This
		/// determines the size of the light holes painted. This defaults to 3 degrees.
		/// </summary>
		[
		Browsable(true),
		Category("Special Effect"),
		DefaultValue(3),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Visible),
		NotifyParentProperty(true),
		PersistenceMode(PersistenceMode.Attribute),
		Description("Defines the length of each light break, or gap, measured in degrees.")
		]
		public int BreakSweep
		{
			get { return this.propBreakSweep; }
			// There is no upper bound. The total gap, Breaks * BreakSweep, is taken out of
			// SweepAngle before the beams are sized.
			set { if (value > -1) { this.propBreakSweep = value; FireChangedEvent(); } }
		}

		/// <summary>
		/// Sets or returns the circular lighting edge color to use.
		/// </summary>
		[
		Browsable(true),
		NotifyParentProperty(true),
		Category("Special Effect"),
		Description("Defines the color of the circular lighting edge, when EdgeColorEnabled is true."),
		PersistenceMode(PersistenceMode.Attribute),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)
		]
		public Color EdgeColor
		{
			get { return this.propEdgeColor; }
			set { this.propEdgeColor = value; FireChangedEvent(); }
		}

		/// <summary>
		/// Sets or returns whether the circular lighting will use the EdgeColor instead of 
		/// pure transparent space. When this is False, the lighting will have the appearance
		/// of floating on top of the background like a donut. When this is True, the lighting 
		/// will have the appearance of emerging out from the background, like a volcano.
		/// </summary>
		[
		Browsable(true),
		Category("Special Effect"),
		DefaultValue(false),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Visible),
		NotifyParentProperty(true),
		PersistenceMode(PersistenceMode.Attribute),
		Description("Defines whether or not to use the EdgeColor for the circular lighting.")
		]
		public bool EdgeColorEnabled
		{
			get { return this.propEdgeColorEnabled; }
			// This only switches between the gradient fill and the solid fill. EdgeColor is kept
			// either way.
			set { this.propEdgeColorEnabled = value; FireChangedEvent(); }
		}

		/// <summary>
		/// Initializes a CircularLighting object.
		/// </summary>
		public CircularLighting()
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
			// Any exception thrown while painting is swallowed, so the effect draws nothing
			// further and the chart paint carries on.
			try
			{
				// rectangle containing circle at start angle
				RectangleF innerRect = new RectangleF(0, 0, 0, 0);
				// A radius of 0 leaves the rectangle at 0x0, and the size check below then skips
				// drawing entirely.
				if (StartRadius > 0)
				{
					// Sizes are truncated to whole pixels. For example, a 400x300 paintRect with
					// StartRadius 70 gives 280x210.
					innerRect.Width = (int)(paintRect.Width * (StartRadius / (float)100));
					innerRect.Height = (int)(paintRect.Height * (StartRadius / (float)100));
				}
				// Centers the ellipse inside paintRect, measured from its own origin. For 400x300
				// and 280x210 the offset is (60, 45).
				innerRect.X = (int)((paintRect.Width - innerRect.Width) / 2);
				innerRect.Y = (int)((paintRect.Height - innerRect.Height) / 2);

				// rectangle containing circle at end angle
				RectangleF outerRect = new RectangleF(0, 0, 0, 0);
				// This is the outer edge of the ring, built the same way as the inner rectangle.
				// With EndRadius 85 and a 400x300 paintRect it is 340x255 at (30, 22).
				if (EndRadius > 0)
				{
					outerRect.Width = (int)(paintRect.Width * (EndRadius /(float) 100));
					outerRect.Height = (int)(paintRect.Height * (EndRadius / (float)100));
				}
				outerRect.X = (int)((paintRect.Width - outerRect.Width) / 2);
				outerRect.Y = (int)((paintRect.Height - outerRect.Height) / 2);

				// do not draw if the rectangles are empty
				if (innerRect.Width >= 1 && innerRect.Height >= 1 && outerRect.Width >= 1 &&
					outerRect.Height >= 1)
				{

					// change transformation matrix so that we draw relative to overall chart
					Matrix savedMatrix = gfx.Transform;
					// The rectangles above are relative to paintRect's corner. Translating by
					// paintRect's position puts them in the right place on the chart.
					gfx.TranslateTransform(paintRect.X, paintRect.Y);

					// each break is a light hole in the lighting, so we divide the lighting
					// arc in to Breaks + 1 paths.
					int beamCount = Breaks + 1;
					// One closed path per lit segment. The gaps between segments are simply never
					// filled.
					GraphicsPath[] beamPaths = new GraphicsPath[beamCount];

					// assume StartAngles and SweepAngles are positive (we may negate them
					// later)
					int startAngle = this.StartAngle;
					// Always between 0 and 359 because of the setter.
					int totalSweepAngle = this.SweepAngle;

					// special case: single beam only, no breaks
					if (Breaks == 0)
					{
						// create a path that covers the sector in one continuous path
						beamPaths[0] = new GraphicsPath();
						// The inner arc runs forward and the outer arc runs back over the same
						// angles. Closing the figure then joins their ends into a single ring
						// sector.
						beamPaths[0].AddArc(innerRect, startAngle, totalSweepAngle);
						beamPaths[0].AddArc(outerRect, startAngle + totalSweepAngle, -totalSweepAngle);
						// Without CloseFigure the radial sides of the sector would not be part of
						// the outline.
						beamPaths[0].CloseFigure();
					}
					else
					{
						// Create beamCount number of discrete paths. Each path is part of the
						// sector (called a beam) and will be painted with a lighting/transparency
						// gradient fill.

						// calculate the sweep angle for each beam
						int beamSweepAngle = (Math.Abs(totalSweepAngle) - Breaks *
								BreakSweep) / (Breaks + 1);

						// calculate the sweep angle for each break
						int breakSweepAngle = BreakSweep;

						// change the sweep angles to negative values if required
						if (totalSweepAngle < 0)
						{
							// The sweeps are mirrored so the beams are laid out in the same
							// direction as the overall sweep.
							beamSweepAngle = -beamSweepAngle;
							breakSweepAngle = -breakSweepAngle;
						}
	
						// Create beamCount number of discrete paths which cover from SectorStart to 
						// SectorStart + SectorSweep. The beams are alternated with BreakSweep number
						// of degrees. Add beams alternatively along the sector.
						int p = startAngle;
						// Worked example with SweepAngle 45, Breaks 2 and BreakSweep 3: each beam
						// is (45 - 6) / 3 = 13 degrees. From a start of 35 the beams begin at 35,
						// 51 and 67. Integer division can leave a remainder unlit at the end of
						// the sweep.
						for (int i = 0; i < beamCount; ++i)
						{
							beamPaths[i] = new GraphicsPath();
							beamPaths[i].AddArc(innerRect, p, beamSweepAngle);
							beamPaths[i].AddArc(outerRect, p + beamSweepAngle, -beamSweepAngle);
							beamPaths[i].CloseFigure();

							// Moves past this beam and then past one gap to reach the start of the
							// next beam.
							p = p + beamSweepAngle + breakSweepAngle;
						}
					}

					// get the transparency color
					int alpha = Background.ConvertTransparencyToAlpha(Transparency);
					// Only the alpha channel of Color is replaced, so its RGB values are kept.
					Color centerLightingColor = Color.FromArgb(alpha, Color);
					SolidBrush brush = new SolidBrush(centerLightingColor);

					// each beam is drawn with a lighting/transparency gradient fill
					if (EdgeColorEnabled)
					{
						// Paints the beams with a lighting/transparency gradient. Each beam
						// is painted as follows:
						// 1. From center, the color is CenterLightingColor.
						// 2. From center to the beam edge, the color gradually changes to
						//    EdgeColor (we delegate this to use a System.Drawing.Drawing2D.
						//    PathGradientBrush).
						for (int j = 0; j < beamCount; ++j)
						{				
							// Each beam gets its own gradient brush, whose center point is
							// computed from that beam's own outline. The light therefore peaks in
							// the middle of each segment, not in the middle of the whole ring.
							using (PathGradientBrush gradientBrush = new
									 PathGradientBrush(beamPaths[j]))
							{
								gradientBrush.CenterColor = centerLightingColor;
								Color[] arColors = {EdgeColor};
								// A single surround color is applied to every point on the
								// boundary, so the whole edge fades to EdgeColor.
								gradientBrush.SurroundColors = arColors;
								gfx.FillPath(gradientBrush, beamPaths[j]);
							}
						}
					}
					else
					{
						// only one color, so we use SolidBrush instead of PathGradientBrush
						// for speed
						for (int j = 0; j < beamCount; ++j)
						{   
							// The same solid brush is reused for every beam, so every segment gets
							// an identical fill.
							gfx.FillPath(brush, beamPaths[j]);
						}
					}

					// restore graphics state
					gfx.Transform = savedMatrix;
					savedMatrix.Dispose();
					brush.Dispose();
					foreach (GraphicsPath beamPath in beamPaths)
						beamPath.Dispose();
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
				// The base class writes its own shared fields first, and this class adds its
				// properties into the same element.
				base.WriteToXmlNode(doc, flags, element);
	
				// each property is only written if it is not the same as the default one.
				if (!XmlHelper.IgnoreDefaultValue(flags, this, "StartRadius")) 
					XmlHelper.WriteElementString(doc, element, "startRadius", this.StartRadius.ToString());
				if (!XmlHelper.IgnoreDefaultValue(flags, this, "StartAngle")) 
					XmlHelper.WriteElementString(doc, element, "startAngle", this.StartAngle.ToString());
				if (!XmlHelper.IgnoreDefaultValue(flags, this, "EndRadius")) 
					XmlHelper.WriteElementString(doc, element, "endRadius", this.EndRadius.ToString());
				if (!XmlHelper.IgnoreDefaultValue(flags, this, "SweepAngle")) 
					XmlHelper.WriteElementString(doc, element, "sweepAngle", this.SweepAngle.ToString());
				if (!XmlHelper.IgnoreDefaultValue(flags, this, "Color")) 
					XmlHelper.WriteElementColor(doc, element, "color", this.Color);
				if (!XmlHelper.IgnoreDefaultValue(flags, this, "Transparency")) 
					XmlHelper.WriteElementString(doc, element, "transparency", this.Transparency.ToString());
				if (!XmlHelper.IgnoreDefaultValue(flags, this, "Breaks")) 
					XmlHelper.WriteElementString(doc, element, "breaks", this.Breaks.ToString());
				if (!XmlHelper.IgnoreDefaultValue(flags, this, "BreakSweep")) 
					XmlHelper.WriteElementString(doc, element, "breakSweep", this.BreakSweep.ToString());
				if (!XmlHelper.IgnoreDefaultValue(flags, this, "EdgeColor")) 
					XmlHelper.WriteElementColor(doc, element, "edgeColor", this.EdgeColor);
				if (!XmlHelper.IgnoreDefaultValue(flags, this, "EdgeColorEnabled")) 
					XmlHelper.WriteElementString(doc, element, "edgeColorEnabled", this.EdgeColorEnabled.ToString());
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
				// The base class reads its shared settings before the properties specific to this
				// class.
				base.ReadFromXmlNode(node, flags);

				// Every value passes through its property setter, so out-of-range numbers from a
				// template are ignored and the current values stay. A missing element also leaves
				// the current value unchanged.
				if (XmlHelper.DoesElementExist(node, "startRadius")) StartRadius =
					 XmlHelper.ReadElementInt(node, "startRadius");
				if (XmlHelper.DoesElementExist(node, "endRadius")) EndRadius =
					 XmlHelper.ReadElementInt(node, "endRadius");
				if (XmlHelper.DoesElementExist(node, "startAngle")) StartAngle =
					XmlHelper.ReadElementInt(node, "startAngle");
				if (XmlHelper.DoesElementExist(node, "sweepAngle")) SweepAngle =
					 XmlHelper.ReadElementInt(node, "sweepAngle"); 
				if (XmlHelper.DoesElementExist(node, "transparency")) Transparency =
					 XmlHelper.ReadElementInt(node, "transparency");
				if (XmlHelper.DoesElementExist(node, "breaks")) Breaks =
					 XmlHelper.ReadElementInt(node, "breaks");
				if (XmlHelper.DoesElementExist(node, "breakSweep")) BreakSweep =
					 XmlHelper.ReadElementInt(node, "breakSweep");
				if (XmlHelper.DoesElementExist(node, "edgeColorEnabled")) EdgeColorEnabled =
					 XmlHelper.ReadElementBoolean(node, "edgeColorEnabled");
				if (XmlHelper.DoesElementExist(node, "color")) Color =
					 XmlHelper.ReadElementColor(node, "color");
				if (XmlHelper.DoesElementExist(node, "edgeColor")) EdgeColor =
					 XmlHelper.ReadElementColor(node, "edgeColor");
			}
			catch (Exception)
			{
			}
		}
	}


	// A type converter for converting CircularLighting between its object and string
	// forms
	internal class CircularLightingConverter : ExpandableObjectConverter
	{
		// can convert to CircularLighting and InstanceDescriptor
		public override bool CanConvertTo(ITypeDescriptorContext context, Type
				destinationType)
		{
			if (destinationType == typeof(CircularLighting))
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

		// converts from CircularLighting to other representations
		public override object ConvertTo(ITypeDescriptorContext context, System.Globalization.CultureInfo
			culture, object value, Type destinationType)
		{
			// converts to a string
			if (destinationType == typeof(string) && value is CircularLighting)
			{
				CircularLighting symbol = value as CircularLighting;
				// In the designer's string form, the object is shown by its Name.
				return symbol.Name;
			}

			// converts to InstanceDescriptor
			if (destinationType == typeof(InstanceDescriptor) && value is CircularLighting)
			{
				ConstructorInfo ci = null;
				ci = typeof(CircularLighting).GetConstructor(Type.EmptyTypes);

				// The parameterless constructor is used with isComplete set to false. This tells
				// the designer serializer that it must still write out the individual properties
				// after constructing the object.
				return new InstanceDescriptor(ci, new Object[]{}, false);
			}

			return base.ConvertTo(context, culture, value, destinationType );
		}
	}
}

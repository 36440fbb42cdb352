/*
 * Holds the settings for decorating a rectangular chart element and paints them: an outline drawn
 * inside the rectangle, an optional edge effect drawn mostly outside it, then a list of special
 * effects, in that order from Paint. Setters notify through FireChangedEvent or
 * FireRedrawChartEvent from PropertyObject; the distance and amount settings use the latter and
 * are also what GetBorderExtent reports. Settings are stored in two ways. One is a sequential
 * XmlTextWriter/XmlTextReader pair that always writes all seventeen values in a fixed order and
 * must read them back in that order. The other is an XmlDocument pair that may skip defaulted
 * values, reads whichever elements exist and also carries the special-effect list. Every paint and
 * persistence routine catches and discards exceptions, so a failure leaves partial drawing or
 * partly applied settings instead of propagating.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Design;
using System.Drawing.Drawing2D;
using System.Windows.Forms;
using System.Xml;
using System.Web.UI;

using SolvoTro.IxsaVex.Charting.Design;
using SolvoTro.IxsaVex.Charting.TypeConverters;

namespace SolvoTro.IxsaVex.Charting
{
	# region Border Class
	/// <summary>
	/// BorderConverter is the converter the property grid uses for this type, and the description
	/// invites expanding it, so Border is edited as a nested group of properties under its owner.
	/// </summary>
	[
	TypeConverter(typeof(BorderConverter)), 
	Browsable(true), 
	Description("Expand to see Border Options"), 
	CLSCompliant(true)
	]
	public class Border : PropertyObject
	{
		/// <summary>
		/// Chooses whether Paint calls DrawSimpleBorder, DrawTextureBorder or nothing, and which
		/// property group ToString includes. The setter has no equality check, so assigning the
		/// current value still raises FireChangedEvent.
		/// </summary>
		[
		Category("Border"),
		Description("Specifies the type border to use."), 
		Browsable(true), NotifyParentProperty(true),
		DefaultValue(BorderType.NoBorder),
		RefreshProperties(RefreshProperties.Repaint)
		]
 		public BorderType BorderType
		{
			get
			{
				return propBorderType;
			}

			set
			{
				propBorderType = value;
				FireChangedEvent();
			}
		}

		/// <summary>
		/// Chooses which edge-effect routine Paint calls and which distance GetBorderExtent
		/// returns. The setter raises FireRedrawChartEvent rather than FireChangedEvent, and does
		/// so even when the value is unchanged.
		/// </summary>
		[
		Category("Border"),
		Description("Specifies the border edge effect to use."), 
		Browsable(true), 
		NotifyParentProperty(true), 
		DefaultValue(EdgeEffectType.NoEdgeEffect),
		RefreshProperties(RefreshProperties.Repaint)
		]
		public EdgeEffectType EdgeEffectType
		{
			get
			{
				return propEdgeEffectType;
			}

			set
			{
				propEdgeEffectType = value;
				FireRedrawChartEvent();
			}
		}

		# region Simple Border and Texture Properties

		/// <summary>
		/// Combined with SimpleTransparency into the pen colour in DrawSimpleBorder. Only a real
		/// change raises FireChangedEvent.
		/// </summary>
		[
		Category("Simple"),
		Description("Specifies the color of the border."), 
		Browsable(true), 
		NotifyParentProperty(true)
		]
		public Color SimpleColor
		{
			get
			{
				return propSimpleColor;
			}

			set
			{
				if (propSimpleColor != value)
				{
					propSimpleColor = value;
					FireChangedEvent();
				}
			}
		}

		/// <summary>
		/// Follows the designer's ShouldSerialize convention: Black is the field's initial value,
		/// so only a non-black colour is persisted. Colour properties carry no DefaultValue
		/// attribute and express their default through this method and its Reset partner instead.
		/// </summary>
		private bool ShouldSerializeSimpleColor()
		{
			return (propSimpleColor != Color.Black);
		}

		/// <summary>
		/// Restores the same Black used by the field initializer and ShouldSerializeSimpleColor;
		/// the three must agree or a reset value would be persisted as non-default.
		/// </summary>
		private void ResetSimpleColor()
		{
			propSimpleColor = Color.Black;
			FireChangedEvent();
		}

		/// <summary>
		/// Pen width for the Simple border. It has no range check. Widths above 1 move the
		/// rectangle inward by half the width, as worked through in DrawSimpleBorder.
		/// </summary>
		[
		Category("Simple"),
		NotifyParentProperty(true), 
		Description("Determines the width of the border."), 
		Browsable(true), 
		DefaultValue(1)
		]
		public int SimpleWidth
		{
			get
			{
				return propSimpleWidth;
			}

			set
			{
				if (propSimpleWidth != value)
				{
					propSimpleWidth = value;
					FireChangedEvent();
				}
			}
		}

		/// <summary>
		/// Percentage, not alpha; DrawSimpleBorder converts it to an alpha with ((100 - t) * 255) /
		/// 100.
		/// </summary>
		[
		Category("Simple"),
		Description("Specifies the transparency of the border (0-100%) where 0 is opaque and 100 is completely transparent."), 
		Browsable(true), 
		NotifyParentProperty(true), 
		DefaultValue(0)
		]
		public int SimpleTransparency
		{
			get
			{
				return propSimpleTransparency;
			}

			set
			{
				// Out-of-range values throw ArgumentOutOfRangeException before anything is stored,
				// so the old value survives. An in-range value equal to the current one raises no
				// event.
				if ((value >= 0) && (value <= 100))
				{
					if (propSimpleTransparency != value)
					{
						propSimpleTransparency = value;
						FireChangedEvent();
					}
				}
				else
				{
					throw (new System.ArgumentOutOfRangeException("Invalid Transparency value passed to Border's set transparency."));
				}
			}
		}

		/// <summary>
		/// Path of an image file; the setter also loads it into textureImage, so the string and the
		/// cached bitmap change together.
		/// </summary>
		[
		Category("Texture"),
		Description("Specifies the border texture image file."), 
		Browsable(true), 
		NotifyParentProperty(true), 
		DefaultValue(""),
		Editor(typeof(System.Windows.Forms.Design.FileNameEditor),typeof(UITypeEditor))
		]
		public string TextureImageFile
		{
			get
			{
				return propTextureImageFile;
			}

			set
			{
				if (propTextureImageFile != value)
				{
					propTextureImageFile = value;

					try
					{
						// Any load failure, such as a missing file or an unreadable format, is
						// swallowed and leaves textureImage null. DrawTextureBorder then draws
						// plain black. The changed event fires in both cases.
						textureImage = new Bitmap(propTextureImageFile);
					}
					catch (Exception)
					{
						textureImage = null;
					}
					FireChangedEvent();
				}
			}
		}

		/// <summary>
		/// True whenever a path string is set, whether or not the image actually loaded.
		/// </summary>
		private bool ShouldSerializeTextureImage()
		{
			if (propTextureImageFile.Length == 0)
			{
				return false;
			}
			else
			{
				return true;
			}
		}

		/// <summary>
		/// Clears the path and the cached bitmap together so that DrawTextureBorder falls back to
		/// black instead of drawing a stale image.
		/// </summary>
		private void ResetTextureImage()
		{
			propTextureImageFile = "";
			textureImage = null;
			FireChangedEvent();
		}

		/// <summary>
		/// Pen width of the texture border, also used for the black fallback when no image loaded.
		/// </summary>
		[
		Category("Texture"),
		NotifyParentProperty(true), 
		Description("Determines the width used for texture borders."), 
		Browsable(true), 
		DefaultValue(3)
		]
		public int TextureWidth
		{
			get
			{
				return propTextureWidth;
			}

			set
			{
				if (propTextureWidth != value)
				{
					propTextureWidth = value;
					FireChangedEvent();
				}
			}
		}

		# endregion Simple Border and Texture Properties

		# region DropShadow Properties

		/// <summary>
		/// Fill colour of both drop-shadow strips. Unlike SimpleColor, the setter notifies even
		/// when the colour is unchanged.
		/// </summary>
		[
		Category("DropShadow"),
		Description("Determines the color used for the drop shadow."), 
		Browsable(true), 
		NotifyParentProperty(true)
		]
		public Color DropShadowColor
		{
			get
			{
				return propDropShadowColor;
			}

			set
			{
				propDropShadowColor = value;
				FireChangedEvent();
			}
		}

		/// <summary>
		/// DimGray matches the field initializer; only other colours are persisted.
		/// </summary>
		private bool ShouldSerializeDropShadowColor()
		{
			return (propDropShadowColor != Color.DimGray);
		}

		private void ResetDropShadowColor()
		{
			propDropShadowColor = Color.DimGray;
			FireChangedEvent();
		}

		/// <summary>
		/// The default of 60 gives alpha ((100 - 60) * 255) / 100 = 102 in DrawDropShadow.
		/// Out-of-range values throw, as with SimpleTransparency.
		/// </summary>
		[
		Category("DropShadow"),
		Description("Specifies the amount of transparency to use for the drop shadow, where 0 is opaque and 100 is completely transparent.."), 
		Browsable(true), 
		NotifyParentProperty(true), 
		DefaultValue(60)
		]
		public int ShadowTransparency
		{
			get
			{
				return propShadowTransparency;
			}

			set
			{
				if ((value >= 0) && (value <= 100))
				{
					if (propShadowTransparency != value)
					{
						propShadowTransparency = value;
						FireChangedEvent();
					}
				}
				else
				{
					throw (new System.ArgumentOutOfRangeException("Invalid Transparency value passed to Border's DropShadow set transparency."));
				}
			}
		}

		/// <summary>
		/// Serves as both the thickness of each shadow strip and how far the shadow is shifted down
		/// and right. It is accepted without a range check and is the value GetBorderExtent reports
		/// for DropShadow.
		/// </summary>
		[
		Category("DropShadow"),
		Description("Specifies how far the shadow extends from the visual element it is associated with."), 
		Browsable(true), 
		NotifyParentProperty(true), 
		DefaultValue(10)
		]
		public int ShadowDistance
		{
			get
			{
				return propShadowDistance;
			}

			set
			{
				propShadowDistance = value;
				FireRedrawChartEvent();
			}
		}

		# endregion DropShadow Properties

		# region GradientDropShadow Properties

		/// <summary>
		/// Opaque end of every gradient in DrawGradientDropShadow; each one runs from this colour
		/// to Color.Transparent.
		/// </summary>
		[
		Category("GradientDropShadow"),
		Description("Specifies the color to use for the gradient drop shadow."), 
		Browsable(true), 
		NotifyParentProperty(true)
		]
		public Color GradientDropShadowColor
		{
			get
			{
				return propGradientDropShadowColor;
			}

			set
			{
				propGradientDropShadowColor = value;
				FireChangedEvent();
			}
		}

		/// <summary>
		/// Black matches the field initializer and the value ResetGradientDropShadowColor restores.
		/// </summary>
		private bool ShouldSerializeGradientDropShadowColor()
		{
			return (propGradientDropShadowColor != Color.Black);
		}

		private void ResetGradientDropShadowColor()
		{
			propGradientDropShadowColor = Color.Black;
			FireChangedEvent();
		}

		/// <summary>
		/// Distance d in DrawGradientDropShadow. The shadow starts 2d below the top-right corner
		/// and 2d right of the bottom-left corner, and extends d beyond the right and bottom edges.
		/// </summary>
		[
		Category("GradientDropShadow"),
		Description("Specifies how far the gradient shadow extends from the visual element it is associated with."), 
		Browsable(true), 
		NotifyParentProperty(true), 
		DefaultValue(10)
		]
		public int GradientShadowDistance
		{
			get
			{
				return propGradientShadowDistance;
			}

			set
			{
				propGradientShadowDistance = value;
				FireRedrawChartEvent();
			}
		}

		# endregion GradientDropShadow Properties

		# region Raised/Lowered Properties

		/// <summary>
		/// Width e of the bevel band drawn on all four sides outside the rectangle by
		/// DrawRaisedLoweredEffect. GetBorderExtent reports it for both Raised and Lowered.
		/// </summary>
		[
		Category("Raised/Lowered"),
		Description("Specifies the amount to raise (or lower) the edge."), 
		Browsable(true), 
		NotifyParentProperty(true), 
		DefaultValue(5)
		]
		public int RaisedLoweredEdgeAmount
		{
			get
			{
				return propRaisedLoweredEdgeAmount;
			}

			set
			{
				propRaisedLoweredEdgeAmount = value;
				FireRedrawChartEvent();
			}
		}

		/// <summary>
		/// Base colour; DrawRaised and DrawLowered derive the light and dark band colours from it
		/// with DefaultColors.GetLighterColor and DefaultColors.GetShadowColor.
		/// </summary>
		[
		Category("Raised/Lowered"),
		Description("Specifies the color to lighten and darken for the edge."), 
		Browsable(true), 
		NotifyParentProperty(true)
		]
		public Color RaisedLoweredColor
		{
			get
			{
				return propRaisedLoweredColor;
			}

			set
			{
				propRaisedLoweredColor = value;
				FireChangedEvent();
			}
		}

		/// <summary>
		/// Gray matches the field initializer and the value ResetRaisedLoweredColor restores.
		/// </summary>
		private bool ShouldSerializeRaisedLoweredColor()
		{
			return (propRaisedLoweredColor != Color.Gray);
		}

		private void ResetRaisedLoweredColor()
		{
			propRaisedLoweredColor = Color.Gray;
			FireChangedEvent();
		}

		/// <summary>
		/// One alpha derived from this value is applied to both bevel colours. Out-of-range values
		/// throw.
		/// </summary>
		[
		Category("Raised/Lowered"),
		Description("Specifies the amount of transparency to use for the raised/lowered effect, where 0 is opaque and 100 is completely transparent.."), 
		Browsable(true), 
		NotifyParentProperty(true), 
		DefaultValue(0)
		]
		public int RaisedLoweredTransparency
		{
			get
			{
				return propRaisedLoweredTransparency;
			}

			set
			{
				if ((value >= 0) && (value <= 100))
				{
					if (propRaisedLoweredTransparency != value)
					{
						propRaisedLoweredTransparency = value;
						FireChangedEvent();
					}
				}
				else
				{
					throw (new System.ArgumentOutOfRangeException("Invalid Transparency value passed to Border's RaisedLowered set transparency."));
				}
			}
		}

		# endregion Raised/Lowered Properties

		# region Fade Properties
		/// <summary>
		/// Depth d of the fade band on all four sides outside the rectangle, reported by
		/// GetBorderExtent for Fade.
		/// </summary>
		[
		Category("Faded"),
		Description("Specifies the distance to fade the edge."), 
		Browsable(true), 
		NotifyParentProperty(true), 
		DefaultValue(25)
		]
		public int FadedEdgeDistance
		{
			get
			{
				return propFadedEdgeDistance;
			}

			set
			{
				propFadedEdgeDistance = value;
				FireRedrawChartEvent();
			}
		}

		/// <summary>
		/// Colour at the rectangle's edge; each fade gradient runs from it to Color.Transparent at
		/// distance d.
		/// </summary>
		[
		Category("Faded"),
		Description("Specifies the color to fade from."), 
		Browsable(true), 
		NotifyParentProperty(true)
		]
		public Color FadedEdgeColor
		{
			get
			{
				return propFadedEdgeColor;
			}

			set
			{
				propFadedEdgeColor = value;
				FireChangedEvent();
			}
		}

		/// <summary>
		/// White matches the field initializer and the value ResetFadedEdgeColor restores.
		/// </summary>
		private bool ShouldSerializeFadedEdgeColor()
		{
			return (propFadedEdgeColor != Color.White);
		}

		private void ResetFadedEdgeColor()
		{
			propFadedEdgeColor = Color.White;
			FireChangedEvent();
		}

		# endregion Fade Properties

		/// <summary>
		/// Has no setter, so the list created with the border is the only one it ever uses. Content
		/// visibility makes the designer serialize the items in the list, and InnerProperty
		/// persists it as a nested element in ASP.NET markup.
		/// </summary>
		[
		Category("Border"),
		Description("Specifies the effects that will apply to the border."), 
		Browsable(true), 
		ReadOnly(true), 
		NotifyParentProperty(true), 
		Editor(typeof(SpecialEffectListEditor),typeof(UITypeEditor)),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Content),
		PersistenceMode(PersistenceMode.InnerProperty)
		]
		public SpecialEffectList SpecialEffectList
		{
			get
			{
				return propSpecialEffectList;
			}
		}

		/// <summary>
		/// These initializers must stay in step with the DefaultValue attributes and the
		/// ShouldSerialize/Reset methods above, because the designer compares against those to
		/// decide what to persist.
		/// </summary>
		private BorderType propBorderType = BorderType.NoBorder;
		private EdgeEffectType propEdgeEffectType = EdgeEffectType.NoEdgeEffect;

		// Simple Border and Texture Properties
		private Color propSimpleColor = Color.Black;
		/// <summary>
		/// Protected, unlike its neighbours. Derived classes that assign it directly bypass the
		/// setter's FireChangedEvent.
		/// </summary>
		protected int propSimpleWidth = 1;
		private int propSimpleTransparency = 0;
		private string propTextureImageFile = "";
		private int propTextureWidth = 3;

		// DropShadow Properties
		private Color propDropShadowColor = Color.DimGray;
		private int propShadowTransparency = 60;
		private int propShadowDistance = 10;

		// GradientDropShadow Properties
		private Color propGradientDropShadowColor = Color.Black;
		private int propGradientShadowDistance = 10;

		// Raised/Lowered Properties
		private int propRaisedLoweredEdgeAmount = 5;
		private Color propRaisedLoweredColor = Color.Gray;
		private int propRaisedLoweredTransparency = 0;

		// Fade Properties
		private int propFadedEdgeDistance = 25;
		private Color propFadedEdgeColor = Color.White;

		/// <summary>
		/// Created here so that CommonConstructor can hand this border to it before any effects are
		/// added.
		/// </summary>
		internal SpecialEffectList propSpecialEffectList = new SpecialEffectList();

		// Internal variables
		internal Bitmap textureImage = null;

		/// <summary>
		/// All construction goes through CommonConstructor so that the special-effect list receives
		/// this border.
		/// </summary>
		public Border() : base()
		{
			CommonConstructor();
		}

		/// <summary>
		/// Passes this border to the list's SetBorderBackPointer; it is public, so calling it again
		/// simply repeats that call.
		/// </summary>
		public void CommonConstructor()
		{
			propSpecialEffectList.SetBorderBackPointer(this);
		}

		/// <summary>
		/// Layers are drawn in a fixed order, so later ones cover earlier ones: outline first, then
		/// the edge effect, then every special effect. Enum values not listed in either switch draw
		/// nothing. The paint routines catch their own exceptions, but a special effect's Paint
		/// does not.
		/// </summary>
		public virtual void Paint(PaintEventArgs e, PointF location, SizeF size)
		{
			switch (BorderType)
			{
				case BorderType.Simple:
					DrawSimpleBorder(e, location, size);
					break;
				case BorderType.Texture:
					DrawTextureBorder(e, location, size);
					break;
				case BorderType.NoBorder:
					break;
			}
			switch (propEdgeEffectType)
			{
				case EdgeEffectType.DropShadow:
					DrawDropShadow(e, location, size);
					break;
				case EdgeEffectType.GradientDropShadow:
					DrawGradientDropShadow(e, location, size);
					break;
				case EdgeEffectType.Raised:
					DrawRaised(e, location, size);
					break;
				case EdgeEffectType.Lowered:
					DrawLowered(e, location, size);
					break;
				case EdgeEffectType.Fade:
					DrawFade(e, location, size);
					break;
				case EdgeEffectType.NoEdgeEffect:
					break;
			}
			// Draw all the Special Effects.
			foreach (SpecialEffectBase currentSpec in SpecialEffectList)
			{
				// Effects receive only the Graphics plus the same location and size, not the
				// PaintEventArgs.
				currentSpec.Paint(e.Graphics, location, size);
			}
		}

		# region Border Paint Routines

		/// <summary>
		/// A pen strokes centred on its path. So for widths above 1 the rectangle is inset by half
		/// the width. With width 4, location (0,0) and size 100×50, the path runs from (2,2) with
		/// size 95.5×45.5, and the stroke covers roughly x 0 to 99.5. Width 1 uses the plain
		/// rectangle shrunk by one, (0,0) with size 99×49, so the line stays inside the 100×50
		/// area.
		/// </summary>
		protected virtual void DrawSimpleBorder(PaintEventArgs e, PointF location, SizeF size)
		{
			try
			{
				Graphics g = e.Graphics;

				// Compute the alpha/transparency component of the color.
				int alpha = ((100 - propSimpleTransparency) * 255) / 100;

				// Create the pen to draw with.
				Color c = Color.FromArgb(alpha, propSimpleColor);
				// Transparency percent becomes alpha by integer arithmetic: 0 gives 255, 100 gives
				// 0, and 33 gives (67 * 255) / 100 = 170. The pen is disposed by the using block.
				using (Pen p = new Pen(c, propSimpleWidth))
				{
					// Paint the border.
					if (propSimpleWidth > 1)
						g.DrawRectangle(p, location.X + (propSimpleWidth / 2.0f), location.Y + (propSimpleWidth / 2.0f), size.Width - propSimpleWidth - 0.5f, size.Height - propSimpleWidth - 0.5f);
					else
						g.DrawRectangle(p, location.X, location.Y, size.Width - propSimpleWidth, size.Height - propSimpleWidth);
				}
			}
			catch (Exception ) {}
		}

		/// <summary>
		/// Always uses the inset geometry of a wide simple border, whatever the width. A null
		/// textureImage, left by a failed or cleared load, draws the same rectangle in solid black
		/// instead.
		/// </summary>
		protected virtual void DrawTextureBorder(PaintEventArgs e, PointF location, SizeF size)
		{
			try
			{
				Graphics g = e.Graphics;

				// If the image is invalid, draw using a black brush and exist.
				if (textureImage == null)
				{
					using (Pen p = new Pen(Color.Black, propTextureWidth))
					{
						// Paint the border.
						g.DrawRectangle(p, location.X + (propTextureWidth / 2.0f), location.Y + (propTextureWidth / 2.0f), size.Width - propTextureWidth - 0.5f, size.Height - propTextureWidth - 0.5f);
					}
					// Returning here keeps a null bitmap from reaching the TextureBrush
					// constructor.
					return;
				}
				// Create the Pen based on the texture image.
				using (TextureBrush tb = new TextureBrush(textureImage))
				{
					// The pen strokes with the tiled bitmap. Both brush and pen are disposed when
					// the using blocks end.
					using (Pen p = new Pen(tb, propTextureWidth))
					{
						// Paint the border.
						g.DrawRectangle(p, location.X + (propTextureWidth / 2.0f), location.Y + (propTextureWidth / 2.0f), size.Width - propTextureWidth - 0.5f, size.Height - propTextureWidth - 0.5f);
					}
				}
			}
			catch (Exception ) {}
		}

		# endregion Border Paint Routines

		# region EdgeEffect Paint Routines

		/// <summary>
		/// Two solid strips form an L-shaped shadow offset down and right. With location (10,10),
		/// size 100×50 and distance 10, the right strip is (110,20,10,50) and the bottom strip is
		/// (20,60,90,10). The bottom strip ends at x 110 where the right strip begins, so the
		/// strips never overlap and no area gets double alpha.
		/// </summary>
		protected virtual void DrawDropShadow(PaintEventArgs e, PointF location, SizeF size)
		{
			try
			{
				// Right strip: starts at the right edge, dropped by the distance, and is as tall
				// as the element, so it reaches the distance below the bottom.
				RectangleF r1 = new RectangleF(location.X + size.Width, location.Y + propShadowDistance, propShadowDistance, size.Height);
				// Bottom strip: starts the distance right of the left edge and stops at the right
				// edge, leaving the corner to the right strip.
				RectangleF r2 = new RectangleF(location.X + propShadowDistance, location.Y + size.Height, size.Width - propShadowDistance, propShadowDistance);

				Graphics g = e.Graphics;
				// Default ShadowTransparency 60 yields alpha 102.
				int alpha = ((100 - propShadowTransparency) * 255) / 100;
				Color c = Color.FromArgb(alpha, propDropShadowColor);
				using (SolidBrush b = new SolidBrush(c))
				{
					g.FillRectangle(b, r1);
					g.FillRectangle(b, r2);
				}
			}
			catch (Exception ) {}
		}

		/// <summary>
		/// Four pieces are filled, each with its own linear gradient from the colour to
		/// transparent: a top-right triangle, a right strip, a bottom strip and a bottom-left
		/// triangle. With location (0,0), size 100×50 and d = 10, the pieces are triangle
		/// (100,10),(110,10),(100,20); quad (100,20),(110,10),(110,60),(100,50); quad
		/// (20,50),(100,50),(110,60),(10,60); and triangle (10,50),(20,50),(10,60).
		/// </summary>
		protected virtual void DrawGradientDropShadow(PaintEventArgs e, PointF location, SizeF size)
		{
			try
			{
				Graphics g = e.Graphics;

				// Draw the Upper Right Gradient
				GraphicsPath path = new GraphicsPath();
				path.StartFigure();
				// Top-right triangle: a horizontal top edge at y = T + d, narrowing down to the
				// right edge at T + 2d.
				path.AddLine(location.X + size.Width, location.Y + propGradientShadowDistance, location.X + size.Width + propGradientShadowDistance, location.Y + propGradientShadowDistance);
				path.AddLine(location.X + size.Width + propGradientShadowDistance, location.Y + propGradientShadowDistance, location.X + size.Width, location.Y + 2.0f * propGradientShadowDistance);
				path.CloseFigure();

				// Vertical gradient, opaque at the triangle's lower point T + 2d and transparent
				// one unit above its top edge. It fades upward.
				PointF p1 = new PointF(location.X + size.Width, location.Y + 2.0f * propGradientShadowDistance);
				PointF p2 = new PointF(location.X + size.Width, location.Y + propGradientShadowDistance - 1);
				using (LinearGradientBrush b = new LinearGradientBrush(p1, p2, propGradientDropShadowColor, Color.Transparent))
				{
					g.FillPath(b, path);
				}

				path.Reset();
				path.StartFigure();
				// Right strip: from the triangle's slanted edge down to a diagonal ending at the
				// bottom-right corner.
				path.AddLine(location.X + size.Width, location.Y + 2.0f * propGradientShadowDistance, location.X + size.Width + propGradientShadowDistance, location.Y + propGradientShadowDistance);
				path.AddLine(location.X + size.Width + propGradientShadowDistance, location.Y + propGradientShadowDistance, location.X + size.Width + propGradientShadowDistance, location.Y + size.Height + propGradientShadowDistance);
				path.AddLine(location.X + size.Width + propGradientShadowDistance, location.Y + size.Height + propGradientShadowDistance, location.X + size.Width, location.Y + size.Height);
				path.CloseFigure();

				// Horizontal gradient, opaque one unit left of the right edge and transparent at R
				// + d. It fades outward to the right.
				p1.X = location.X + size.Width - 1;
				p1.Y = location.Y;
				p2.X = location.X + size.Width + propGradientShadowDistance;
				p2.Y = location.Y;
				using (LinearGradientBrush b = new LinearGradientBrush(p1, p2, propGradientDropShadowColor, Color.Transparent))
				{
					g.FillPath(b, path);
				}
				path.Reset();

				path.StartFigure();
				// Bottom strip, mirroring the right strip: a diagonal at the bottom-right corner,
				// with its left end slanting from L + 2d back to L + d.
				path.AddLine(location.X + 2.0f * propGradientShadowDistance, location.Y + size.Height, location.X + size.Width, location.Y + size.Height);
				path.AddLine(location.X + size.Width, location.Y + size.Height, location.X + size.Width + propGradientShadowDistance, location.Y + size.Height + propGradientShadowDistance);
				path.AddLine(location.X + size.Width + propGradientShadowDistance, location.Y + size.Height + propGradientShadowDistance, location.X + propGradientShadowDistance, location.Y + size.Height + propGradientShadowDistance);
				path.CloseFigure();

				// Vertical gradient, opaque one unit above the bottom edge and transparent at B +
				// d. It fades downward.
				p1.X = location.X + size.Width;
				p1.Y = location.Y + size.Height - 1;
				p2.X = location.X + size.Width;
				p2.Y = location.Y + size.Height + propGradientShadowDistance;
				using (LinearGradientBrush b = new LinearGradientBrush(p1, p2, propGradientDropShadowColor, Color.Transparent))
				{
					g.FillPath(b, path);
				}

				path.Reset();
				path.StartFigure();
				// Bottom-left triangle filling the gap between L + d and L + 2d under the bottom
				// edge.
				path.AddLine(location.X + propGradientShadowDistance, location.Y + size.Height, location.X + 2.0f * propGradientShadowDistance, location.Y + size.Height);
				path.AddLine(location.X + 2.0f * propGradientShadowDistance, location.Y + size.Height, location.X + propGradientShadowDistance, location.Y + size.Height + propGradientShadowDistance);
				path.CloseFigure();

				// Horizontal gradient, opaque at L + 2d and transparent one unit left of L + d. It
				// fades toward the left.
				p1.X = location.X + 2.0f * propGradientShadowDistance;
				p1.Y = location.Y + size.Height;
				p2.X = location.X + propGradientShadowDistance - 1;
				p2.Y = location.Y + size.Height;
				using (LinearGradientBrush b = new LinearGradientBrush(p1, p2, propGradientDropShadowColor, Color.Transparent))
				{
					g.FillPath(b, path);
				}
			}
			catch (Exception ) {}
		}

		/// <summary>
		/// Lighter colour on the upper-left band and shadow colour on the lower-right band, both
		/// with the same alpha, passed to DrawRaisedLoweredEffect.
		/// </summary>
		protected virtual void DrawRaised(PaintEventArgs e, PointF location, SizeF size)
		{
			try
			{
				Graphics g = e.Graphics;

				// Transparency 0, the default, gives alpha 255, a fully opaque bevel.
				int alpha = ((100 - propRaisedLoweredTransparency) * 255) / 100;
				Color upperLeftColor = Color.FromArgb(alpha, DefaultColors.GetLighterColor(propRaisedLoweredColor));
				Color lowerRightColor = Color.FromArgb(alpha, DefaultColors.GetShadowColor(propRaisedLoweredColor));

				DrawRaisedLoweredEffect(g, location, size, upperLeftColor, lowerRightColor);
			}
			catch (Exception ) {}
		}

		/// <summary>
		/// Same as DrawRaised with the two derived colours swapped, so the light band falls
		/// lower-right.
		/// </summary>
		protected virtual void DrawLowered(PaintEventArgs e, PointF location, SizeF size)
		{
			try
			{
				Graphics g = e.Graphics;

				int alpha = ((100 - propRaisedLoweredTransparency) * 255) / 100;
				Color upperLeftColor = Color.FromArgb(alpha, DefaultColors.GetShadowColor(propRaisedLoweredColor));
				Color lowerRightColor = Color.FromArgb(alpha, DefaultColors.GetLighterColor(propRaisedLoweredColor));

				DrawRaisedLoweredEffect(g, location, size, upperLeftColor, lowerRightColor);
			}
			catch (Exception ) {}
		}

		/// <summary>
		/// Has no try block of its own; DrawRaised and DrawLowered catch its exceptions. Two
		/// polygons fill a band of width e around the rectangle and meet on diagonals at the
		/// bottom-left and top-right corners. With location (10,10), size 100×50 and e = 5, the
		/// upper-left polygon is (10,10),(10,60),(5,65),(5,5),(115,5),(110,10), and the lower-right
		/// polygon is (110,10),(110,60),(10,60),(5,65),(115,65),(115,5).
		/// </summary>
		protected virtual void DrawRaisedLoweredEffect(Graphics g, PointF location, SizeF size, Color upperLeftColor, Color lowerRightColor)
		{
			// Draw the upper left triangular polygon.
			using (GraphicsPath path = new GraphicsPath())
			{
				path.StartFigure();
				// Left band plus top band, closed back to the top-left corner; the diagonal ends
				// give the mitred corners.
				path.AddLine(location.X, location.Y, location.X, location.Y + size.Height);
				path.AddLine(location.X, location.Y + size.Height, location.X - propRaisedLoweredEdgeAmount, location.Y + size.Height + propRaisedLoweredEdgeAmount);
				path.AddLine(location.X - propRaisedLoweredEdgeAmount, location.Y + size.Height + propRaisedLoweredEdgeAmount, location.X - propRaisedLoweredEdgeAmount, location.Y - propRaisedLoweredEdgeAmount);
				path.AddLine(location.X - propRaisedLoweredEdgeAmount, location.Y - propRaisedLoweredEdgeAmount, location.X + size.Width + propRaisedLoweredEdgeAmount, location.Y - propRaisedLoweredEdgeAmount);
				path.AddLine(location.X + size.Width + propRaisedLoweredEdgeAmount, location.Y - propRaisedLoweredEdgeAmount, location.X + size.Width, location.Y);
				path.CloseFigure();
				using (SolidBrush ulBrush = new SolidBrush(upperLeftColor))
				{
					g.FillPath(ulBrush, path);
				}

				// Draw the lower right rangular polygon.
				path.Reset();
				path.StartFigure();
				// Right band plus bottom band, traced along the element's own right and bottom
				// edges and then out to the outer corners.
				path.AddLine(location.X + size.Width, location.Y, location.X + size.Width, location.Y + size.Height);
				path.AddLine(location.X + size.Width, location.Y + size.Height, location.X, location.Y + size.Height);
				path.AddLine(location.X, location.Y + size.Height, location.X - propRaisedLoweredEdgeAmount, location.Y + size.Height + propRaisedLoweredEdgeAmount);
				path.AddLine(location.X - propRaisedLoweredEdgeAmount, location.Y + size.Height + propRaisedLoweredEdgeAmount, location.X + size.Width + propRaisedLoweredEdgeAmount, location.Y + size.Height + propRaisedLoweredEdgeAmount);
				path.AddLine(location.X + size.Width + propRaisedLoweredEdgeAmount, location.Y + size.Height + propRaisedLoweredEdgeAmount, location.X + size.Width + propRaisedLoweredEdgeAmount, location.Y - propRaisedLoweredEdgeAmount);
				path.CloseFigure();
				using (SolidBrush lrBrush = new SolidBrush(lowerRightColor))
				{
					g.FillPath(lrBrush, path);
				}
			}
		}

		/// <summary>
		/// Not virtual, unlike the other paint routines. It fills four trapezoids, one per side,
		/// each extending d outward with mitred corners and shaded from FadedEdgeColor at the
		/// rectangle to transparent at the outer edge.
		/// </summary>
		protected void DrawFade(PaintEventArgs e, PointF location, SizeF size)
		{
			try
			{
				Graphics g = e.Graphics;

				// Draw the upper edge.
				GraphicsPath path = new GraphicsPath();
				path.StartFigure();
				// Top band. With location (30,30), size 100×50 and d = 25, its points are
				// (130,30),(155,5),(5,5),(30,30).
				path.AddLine(location.X + size.Width, location.Y, location.X + size.Width + propFadedEdgeDistance, location.Y - propFadedEdgeDistance);
				path.AddLine(location.X + size.Width + propFadedEdgeDistance, location.Y - propFadedEdgeDistance, location.X - propFadedEdgeDistance, location.Y - propFadedEdgeDistance);
				path.AddLine(location.X - propFadedEdgeDistance, location.Y - propFadedEdgeDistance, location.X, location.Y);
				path.CloseFigure();

				// Create the gradient brush.
				PointF p1 = new PointF(location.X, location.Y);
				// The transparent end lies one unit beyond the band's outer edge, at T − d − 1, so
				// the gradient covers the whole band from the top edge upward.
				PointF p2 = new PointF(location.X, location.Y - propFadedEdgeDistance - 1);
				using (LinearGradientBrush b = new LinearGradientBrush(p1, p2, propFadedEdgeColor, Color.Transparent))
				{
					g.FillPath(b, path);
				}

				// Draw the right edge.
				path.Reset();
				path.StartFigure();
				// Right band: from the top-right corner out to R + d, down the outer side, and
				// back to the bottom-right corner.
				path.AddLine(location.X + size.Width, location.Y, location.X + size.Width + propFadedEdgeDistance, location.Y - propFadedEdgeDistance);
				path.AddLine(location.X + size.Width + propFadedEdgeDistance, location.Y - propFadedEdgeDistance, location.X + size.Width + propFadedEdgeDistance, location.Y + size.Height + propFadedEdgeDistance);
				path.AddLine(location.X + size.Width + propFadedEdgeDistance, location.Y + size.Height + propFadedEdgeDistance, location.X + size.Width, location.Y + size.Height);
				path.CloseFigure();

				// Create the gradient brush.
				p1.X = location.X + size.Width - 1;
				// Horizontal gradient from one unit inside the right edge out to R + d.
				p1.Y = location.Y;
				p2.X = location.X + size.Width + propFadedEdgeDistance;
				p2.Y = location.Y;
				using (LinearGradientBrush b = new LinearGradientBrush(p1, p2, propFadedEdgeColor, Color.Transparent))
				{
					g.FillPath(b, path);
				}

				// Draw the bottom edge.
				path.Reset();
				path.StartFigure();
				// Bottom band, mirroring the top band below the rectangle.
				path.AddLine(location.X + size.Width, location.Y + size.Height, location.X + size.Width + propFadedEdgeDistance, location.Y + size.Height + propFadedEdgeDistance);
				path.AddLine(location.X + size.Width + propFadedEdgeDistance, location.Y + size.Height + propFadedEdgeDistance, location.X - propFadedEdgeDistance, location.Y + size.Height + propFadedEdgeDistance);
				path.AddLine(location.X - propFadedEdgeDistance, location.Y + size.Height + propFadedEdgeDistance, location.X, location.Y + size.Height);
				path.CloseFigure();

				// Create the gradient brush.
				p1.X = location.X + size.Width;
				// Vertical gradient from one unit above the bottom edge down to B + d.
				p1.Y = location.Y + size.Height - 1;
				p2.X = location.X + size.Width;
				p2.Y = location.Y + size.Height + propFadedEdgeDistance;
				using (LinearGradientBrush b = new LinearGradientBrush(p1, p2, propFadedEdgeColor, Color.Transparent))
				{
					g.FillPath(b, path);
				}

				// Draw the left edge.
				path.Reset();
				path.StartFigure();
				// Left band, which closes back to the top-left corner.
				path.AddLine(location.X, location.Y, location.X, location.Y + size.Height);
				path.AddLine(location.X, location.Y + size.Height, location.X - propFadedEdgeDistance, location.Y + size.Height + propFadedEdgeDistance);
				path.AddLine(location.X - propFadedEdgeDistance, location.Y + size.Height + propFadedEdgeDistance, location.X - propFadedEdgeDistance, location.Y - propFadedEdgeDistance);
				path.CloseFigure();

				// Create the gradient brush.
				p1.X = location.X + 1;
				// Horizontal gradient from one unit right of the left edge to one unit beyond L −
				// d.
				p1.Y = location.Y + size.Height;
				p2.X = location.X - propFadedEdgeDistance - 1;
				p2.Y = location.Y + size.Height;
				using (LinearGradientBrush b = new LinearGradientBrush(p1, p2, propFadedEdgeColor, Color.Transparent))
				{
					g.FillPath(b, path);
				}
			}
			catch (Exception ) {}
		}

		/// <summary>
		/// Returns how far the current edge effect reaches beyond the rectangle, taken from that
		/// effect's distance setting. The outline width is not counted because the outline is drawn
		/// inside the rectangle. Example: Fade with the default 25 returns 25, and NoEdgeEffect
		/// returns 0.
		/// </summary>
		public int GetBorderExtent()
		{
			int extent = 0;
			switch (propEdgeEffectType)
			{
				case EdgeEffectType.DropShadow:
					extent = propShadowDistance;
					break;
				case EdgeEffectType.GradientDropShadow:
					extent = propGradientShadowDistance;
					break;
				case EdgeEffectType.Raised:
				case EdgeEffectType.Lowered:
					extent = propRaisedLoweredEdgeAmount;
					break;
				case EdgeEffectType.Fade:
					extent = propFadedEdgeDistance;
					break;
				case EdgeEffectType.NoEdgeEffect:
					break;
			}
			return extent;
		}
		/// <summary>
		/// Builds a tag-like summary containing only the properties of the active border type and
		/// edge effect. A Simple border with no effect and default values gives &lt;Border&gt;
		/// &lt;BorderType="Simple" EdgeEffectType="NoEdgeEffect" SimpleColor="Black"
		/// SimpleWidth="1" SimpleTransparency="0" /&gt; &lt;/Border&gt;.
		/// </summary>
		public override string ToString()
		{
			string ret = "<Border> <";
			ret = ret + "BorderType=\"" + BorderType + "\" ";
			ret = ret + "EdgeEffectType=\"" + EdgeEffectType + "\" ";
			// Colours are written by Color.Name, so named colours appear as their names.
			switch (this.BorderType)
			{
				case (BorderType.Simple):
					ret = ret + "SimpleColor=\"" + this.SimpleColor.Name + "\" ";
					ret = ret + "SimpleWidth=\"" + this.SimpleWidth + "\" ";
					ret = ret + "SimpleTransparency=\"" + this.SimpleTransparency + "\" ";
					break;
				case (BorderType.Texture):
					ret = ret + "TextureImageFile=\"" + this.TextureImageFile + "\" ";
					ret = ret + "TextureWidth=\"" + this.TextureWidth + "\" ";
					break;
				case BorderType.NoBorder:
					break;
				default:
					// Throws for any BorderType value outside the three named cases, such as an
					// integer cast to the enum.
					throw (new System.ArgumentException("Unknown border type property value in Border.ToString()."));
			}
			switch (this.EdgeEffectType)
			{
				case EdgeEffectType.DropShadow:
					ret = ret + "DropShadowColor=\"" + this.DropShadowColor.Name + "\" ";
					ret = ret + "ShadowTransparency=\"" + this.ShadowTransparency + "\" ";
					ret = ret + "ShadowDistance=\"" + this.ShadowDistance + "\" ";
					break;
				case EdgeEffectType.GradientDropShadow:
					ret = ret + "GradientDropShadowColor=\"" + this.GradientDropShadowColor.Name + "\" ";
					ret = ret + "GradientShadowDistance=\"" + this.GradientShadowDistance + "\" ";
					break;
				case EdgeEffectType.Raised:
				case EdgeEffectType.Lowered:
					ret = ret + "RaisedLoweredEdgeAmount=\"" + this.RaisedLoweredEdgeAmount + "\" ";
					ret = ret + "RaisedLoweredColor=\"" + this.RaisedLoweredColor.Name + "\" ";
					break;
				case EdgeEffectType.Fade:
					ret = ret + "FadedEdgeDistance=\"" + this.FadedEdgeDistance + "\" ";
					ret = ret + "FadedEdgeColor=\"" + this.FadedEdgeColor.Name + "\" ";
					break;
				case EdgeEffectType.NoEdgeEffect:
					break;
				default:
					throw (new System.ArgumentException("Unknown EdgeEffectType type property value in Border.ToString()."));
			}
			ret = ret + "/> </Border>";
			return ret;
		}

		/// <summary>
		/// Writes every property in one fixed order, whatever the border type and effect. Colours
		/// are written as ToArgb integers, so Color.Black becomes -16777216. The special-effect
		/// list is not written here. Exceptions are discarded, so a failure leaves a truncated
		/// element sequence.
		/// </summary>
		protected override void SerializeToElement(XmlTextWriter writer, TemplateFlags flags)
		{
			try
			{
				writer.WriteElementString("borderType", this.BorderType.ToString());
				writer.WriteElementString("edgeEffectType", this.EdgeEffectType.ToString());
				writer.WriteElementString("simpleColor", this.SimpleColor.ToArgb().ToString());
				writer.WriteElementString("simpleWidth", this.SimpleWidth.ToString());
				writer.WriteElementString("simpleTransparency", this.SimpleTransparency.ToString());
				writer.WriteElementString("textureImageFile", this.TextureImageFile);
				writer.WriteElementString("textureWidth", this.TextureWidth.ToString());
				writer.WriteElementString("dropShadowColor", this.DropShadowColor.ToArgb().ToString());
				writer.WriteElementString("shadowTransparency", this.ShadowTransparency.ToString());
				writer.WriteElementString("shadowDistance", this.ShadowDistance.ToString());
				writer.WriteElementString("gradientDropShadowColor", this.GradientDropShadowColor.ToArgb().ToString());
				writer.WriteElementString("gradientShadowDistance", this.GradientShadowDistance.ToString());
				writer.WriteElementString("raisedLoweredEdgeAmount", this.RaisedLoweredEdgeAmount.ToString());
				writer.WriteElementString("raisedLoweredColor", this.RaisedLoweredColor.ToArgb().ToString());
				writer.WriteElementString("raisedLoweredTransparency", this.RaisedLoweredTransparency.ToString());
				writer.WriteElementString("fadedEdgeDistance", this.FadedEdgeDistance.ToString());
				writer.WriteElementString("fadedEdgeColor", this.FadedEdgeColor.ToArgb().ToString());
			}
			catch (Exception) {}
		}

		/// <summary>
		/// Reads the same seventeen elements in exactly the order SerializeToElement writes them,
		/// because ReadElementString expects the named element at the reader's current position.
		/// Each value goes through its property setter, so events fire and the texture image loads.
		/// The first failure, such as a transparency outside 0–100 throwing, stops reading and
		/// leaves the remaining properties unchanged.
		/// </summary>
		protected override void SerializeFromElement(XmlTextReader reader, TemplateFlags flags)
		{
			try
			{
				// Enum.Parse ignores case here, so "simple" and "Simple" both parse.
				this.BorderType = (BorderType)Enum.Parse(typeof(BorderType), reader.ReadElementString("borderType"), true);
				this.EdgeEffectType = (EdgeEffectType)Enum.Parse(typeof(EdgeEffectType), reader.ReadElementString("edgeEffectType"), true);
				this.SimpleColor = Color.FromArgb(System.Convert.ToInt32(reader.ReadElementString("simpleColor")));
				this.SimpleWidth = System.Convert.ToInt32(reader.ReadElementString("simpleWidth"));
				this.SimpleTransparency = System.Convert.ToInt32(reader.ReadElementString("simpleTransparency"));
				// Going through the property reloads textureImage from the file path read here.
				this.TextureImageFile = reader.ReadElementString("textureImageFile");
				this.TextureWidth = System.Convert.ToInt32(reader.ReadElementString("textureWidth"));
				this.DropShadowColor = Color.FromArgb(System.Convert.ToInt32(reader.ReadElementString("dropShadowColor")));
				this.ShadowTransparency = System.Convert.ToInt32(reader.ReadElementString("shadowTransparency"));
				this.ShadowDistance = System.Convert.ToInt32(reader.ReadElementString("shadowDistance"));
				this.GradientDropShadowColor = Color.FromArgb(System.Convert.ToInt32(reader.ReadElementString("gradientDropShadowColor")));
				this.GradientShadowDistance = System.Convert.ToInt32(reader.ReadElementString("gradientShadowDistance"));
				this.RaisedLoweredEdgeAmount = System.Convert.ToInt32(reader.ReadElementString("raisedLoweredEdgeAmount"));
				this.RaisedLoweredColor = Color.FromArgb(System.Convert.ToInt32(reader.ReadElementString("raisedLoweredColor")));
				this.RaisedLoweredTransparency = System.Convert.ToInt32(reader.ReadElementString("raisedLoweredTransparency"));
				this.FadedEdgeDistance = System.Convert.ToInt32(reader.ReadElementString("fadedEdgeDistance"));
				this.FadedEdgeColor = Color.FromArgb(System.Convert.ToInt32(reader.ReadElementString("fadedEdgeColor")));
			}
			catch (Exception) {}
		}

		/// <summary>
		/// Writes each property as a child element unless XmlHelper.IgnoreDefaultValue says to skip
		/// it for these flags. Colours go through XmlHelper.WriteElementColor. The special-effect
		/// list is written last under "specialEffectList". Element names match those
		/// ReadFromXmlNode looks for.
		/// </summary>
		protected override void WriteToXmlNode(XmlDocument doc, TemplateFlags flags, XmlElement element)
		{
			try
			{
				if (!XmlHelper.IgnoreDefaultValue(flags, this, "BorderType")) XmlHelper.WriteElementString(doc, element, "borderType", this.BorderType.ToString());
				if (!XmlHelper.IgnoreDefaultValue(flags, this, "EdgeEffectType")) XmlHelper.WriteElementString(doc, element, "edgeEffectType", this.EdgeEffectType.ToString());
				if (!XmlHelper.IgnoreDefaultValue(flags, this, "SimpleColor")) XmlHelper.WriteElementColor(doc, element, "simpleColor", this.SimpleColor);
				if (!XmlHelper.IgnoreDefaultValue(flags, this, "SimpleWidth")) XmlHelper.WriteElementString(doc, element, "simpleWidth", this.SimpleWidth.ToString());
				if (!XmlHelper.IgnoreDefaultValue(flags, this, "SimpleTransparency")) XmlHelper.WriteElementString(doc, element, "simpleTransparency", this.SimpleTransparency.ToString());
				if (!XmlHelper.IgnoreDefaultValue(flags, this, "TextureImageFile")) XmlHelper.WriteElementString(doc, element, "textureImageFile", this.TextureImageFile);
				if (!XmlHelper.IgnoreDefaultValue(flags, this, "TextureWidth")) XmlHelper.WriteElementString(doc, element, "textureWidth", this.TextureWidth.ToString());
				if (!XmlHelper.IgnoreDefaultValue(flags, this, "DropShadowColor")) XmlHelper.WriteElementColor(doc, element, "dropShadowColor", this.DropShadowColor);
				if (!XmlHelper.IgnoreDefaultValue(flags, this, "ShadowTransparency")) XmlHelper.WriteElementString(doc, element, "shadowTransparency", this.ShadowTransparency.ToString());
				if (!XmlHelper.IgnoreDefaultValue(flags, this, "ShadowDistance")) XmlHelper.WriteElementString(doc, element, "shadowDistance", this.ShadowDistance.ToString());
				if (!XmlHelper.IgnoreDefaultValue(flags, this, "GradientDropShadowColor")) XmlHelper.WriteElementColor(doc, element, "gradientDropShadowColor", this.GradientDropShadowColor);
				if (!XmlHelper.IgnoreDefaultValue(flags, this, "GradientShadowDistance")) XmlHelper.WriteElementString(doc, element, "gradientShadowDistance", this.GradientShadowDistance.ToString());
				if (!XmlHelper.IgnoreDefaultValue(flags, this, "RaisedLoweredEdgeAmount")) XmlHelper.WriteElementString(doc, element, "raisedLoweredEdgeAmount", this.RaisedLoweredEdgeAmount.ToString());
				if (!XmlHelper.IgnoreDefaultValue(flags, this, "RaisedLoweredColor")) XmlHelper.WriteElementColor(doc, element, "raisedLoweredColor", this.RaisedLoweredColor);
				if (!XmlHelper.IgnoreDefaultValue(flags, this, "RaisedLoweredTransparency")) XmlHelper.WriteElementString(doc, element, "raisedLoweredTransparency", this.RaisedLoweredTransparency.ToString());
				if (!XmlHelper.IgnoreDefaultValue(flags, this, "FadedEdgeDistance")) XmlHelper.WriteElementString(doc, element, "fadedEdgeDistance", this.FadedEdgeDistance.ToString());
				if (!XmlHelper.IgnoreDefaultValue(flags, this, "FadedEdgeColor")) XmlHelper.WriteElementColor(doc, element, "fadedEdgeColor", this.FadedEdgeColor);

				// Write the SpecialEffectList properties
				XmlElement elementSpecialEffectList = this.SpecialEffectList.WriteProperties(doc, flags, "specialEffectList");
				// WriteProperties may return null, and then no list element is appended.
				if (elementSpecialEffectList != null)
				{
					element.AppendChild(elementSpecialEffectList);
				}
			}
			catch (Exception) {}
		}

		/// <summary>
		/// Every element is optional: a missing one leaves the current value, so a template written
		/// with defaults skipped leaves those properties as they are. Values pass through the
		/// setters, so events fire and range checks apply. The first exception abandons the
		/// elements that follow it.
		/// </summary>
		protected override void ReadFromXmlNode(XmlNode node, TemplateFlags flags)
		{
			try
			{
				// Read the XML template.
				if (XmlHelper.DoesElementExist(node, "borderType")) this.BorderType = (BorderType)Enum.Parse(typeof(BorderType), XmlHelper.ReadElementString(node, "borderType"), true);
				// Parsed without regard to case, matching SerializeFromElement.
				if (XmlHelper.DoesElementExist(node, "edgeEffectType")) this.EdgeEffectType = (EdgeEffectType)Enum.Parse(typeof(EdgeEffectType), XmlHelper.ReadElementString(node, "edgeEffectType"), true);
				if (XmlHelper.DoesElementExist(node, "simpleColor")) this.SimpleColor = XmlHelper.ReadElementColor(node, "simpleColor");
				if (XmlHelper.DoesElementExist(node, "simpleWidth")) this.SimpleWidth = XmlHelper.ReadElementInt(node, "simpleWidth");
				if (XmlHelper.DoesElementExist(node, "simpleTransparency")) this.SimpleTransparency = XmlHelper.ReadElementInt(node, "simpleTransparency");
				if (XmlHelper.DoesElementExist(node, "textureImageFile")) this.TextureImageFile = XmlHelper.ReadElementString(node, "textureImageFile");
				if (XmlHelper.DoesElementExist(node, "textureWidth")) this.TextureWidth = XmlHelper.ReadElementInt(node, "textureWidth");
				if (XmlHelper.DoesElementExist(node, "dropShadowColor")) this.DropShadowColor = XmlHelper.ReadElementColor(node, "dropShadowColor");
				if (XmlHelper.DoesElementExist(node, "shadowTransparency")) this.ShadowTransparency = XmlHelper.ReadElementInt(node, "shadowTransparency");
				if (XmlHelper.DoesElementExist(node, "shadowDistance")) this.ShadowDistance = XmlHelper.ReadElementInt(node, "shadowDistance");
				if (XmlHelper.DoesElementExist(node, "gradientDropShadowColor")) this.GradientDropShadowColor = XmlHelper.ReadElementColor(node, "gradientDropShadowColor");
				if (XmlHelper.DoesElementExist(node, "gradientShadowDistance")) this.GradientShadowDistance = XmlHelper.ReadElementInt(node, "gradientShadowDistance");
				if (XmlHelper.DoesElementExist(node, "raisedLoweredEdgeAmount")) this.RaisedLoweredEdgeAmount = XmlHelper.ReadElementInt(node, "raisedLoweredEdgeAmount");
				if (XmlHelper.DoesElementExist(node, "raisedLoweredColor")) this.RaisedLoweredColor = XmlHelper.ReadElementColor(node, "raisedLoweredColor");
				if (XmlHelper.DoesElementExist(node, "raisedLoweredTransparency")) this.RaisedLoweredTransparency = XmlHelper.ReadElementInt(node, "raisedLoweredTransparency");
				if (XmlHelper.DoesElementExist(node, "fadedEdgeDistance")) this.FadedEdgeDistance = XmlHelper.ReadElementInt(node, "fadedEdgeDistance");
				if (XmlHelper.DoesElementExist(node, "fadedEdgeColor")) this.FadedEdgeColor = XmlHelper.ReadElementColor(node, "fadedEdgeColor");

				// Read the SpecialEffectList properties
				if (XmlHelper.DoesElementExist(node, "specialEffectList"))
				{
					// The list reads its own nested node with the same flags.
					this.SpecialEffectList.ReadProperties(XmlHelper.GetChildNode(node, "specialEffectList"), flags);
				}
			}
			catch (Exception) {}
		}

		/// <summary>
		/// Any property change reported by a special effect is re-raised as a change of this border
		/// through FireChangedEvent.
		/// </summary>
		public void SpecialEffectPropertyChangedHandler(object sender, PropertyEventArgs e)
		{
			FireChangedEvent();
		}

		# endregion EdgeEffect Paint Routines
	}
	# endregion Border Class
}

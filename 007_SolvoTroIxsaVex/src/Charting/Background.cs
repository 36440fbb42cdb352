/*
 * Describes how a chart area is painted: a solid color, gradient, image, texture or hatch pattern,
 * with a transparency percentage, an optional 3D shading amount and a list of special effects
 * painted on top. The public Fill methods record the shape to cover (rectangle, ellipse, path,
 * polygon or pie) in instance fields. PaintBackground then dispatches on BackgroundType to a fill
 * routine that builds the matching GDI+ brush and hands it to FillTheShape, which draws the
 * recorded shape. Property setters check ranges, load image files or embedded resources, and call
 * FireChangedEvent only when a value really changes. Four methods save and restore the settings,
 * either as a fixed sequence of XML elements or as optional child elements of an XmlNode.
 */
namespace SolvoTro.IxsaVex.Charting
{
	using System;
	using System.Drawing;
	using System.Drawing.Drawing2D;
	using System.Drawing.Imaging;
	using System.Windows.Forms;
	using System.Drawing.Design;
	using System.Windows.Forms.Design;
	using System.Xml;
	using System.ComponentModel;
	using System.Web.UI;
	using System.IO;
	using System.Diagnostics;
	using System.Reflection;

	using SolvoTro.IxsaVex.Charting.Design;

	[CLSCompliant(true)]
	[DefaultProperty("Type")]
	[Browsable(true)]
	[Description("Expand to see the Background Options")]
	[TypeConverter(typeof(Charting.Design.BackgroundConverter))]
	public partial class Background : PropertyObject
	{
		/// <summary>
		/// Selects which fill routine PaintBackground runs. Apart from ToString and the XML
		/// methods, the gradient, pattern, image and texture fields below are each read only by the
		/// routine for their own type.
		/// </summary>
		private BackgroundType	propType					= BackgroundType.Simple;
		/// <summary>
		/// Percentage from 0 to 100, where 100 is fully see-through. Brush fills turn it into an
		/// alpha of (100 - value) * 255 / 100, so 40 gives 153. Image fills turn it into an alpha
		/// scale of (100 - value) / 100, so 40 gives 0.6.
		/// </summary>
		private int				propTransparency			= 0;
		private Color			propColor					= Color.White;
		private string			propImageFile				= String.Empty;
		/// <summary>
		/// Internal, so other code in this assembly can assign these directly; doing so bypasses
		/// the setters and their call to LoadEmbeddedImage.
		/// </summary>
		internal bool				propImageEmbeddedEnabled	= false;
		internal string				propImageEmbeddedAssembly	= String.Empty;
		private	PositionEffect	propPosition				= PositionEffect.Stretch;
		/// <summary>
		/// Key color removed from the cached image and texture bitmaps by MakeTransparent each time
		/// they are painted.
		/// </summary>
		private Color			propTransparentColor		= Color.Transparent;
		private GradientType	propGradientStyle			= GradientType.VerticalBottomUp;
		private Color			propGradientStartColor		= Color.DeepSkyBlue;
		private Color			propGradientEndColor		= Color.MediumBlue;
		private HatchStyle		propPatternStyle			= HatchStyle.BackwardDiagonal;
		private Color			propPatternForegroundColor	= Color.Black;
		private Color			propPatternBackgroundColor	= Color.White;
		private string			propTextureImageFile		= String.Empty;
		/// <summary>
		/// Shade amount from 0 to 100. It is passed to DefaultColors.GetShadowColor for shaded
		/// fills, and FillPolygon uses it to set its gray overlay's transparency to 100 minus this
		/// value.
		/// </summary>
		private	int					prop3DShadeAmount			= 40;
		/// <summary>
		/// Created with the object and never replaced, since the public property has only a getter;
		/// CommonConstructor hands it a reference back to this instance.
		/// </summary>
		internal SpecialEffectList	propSpecialEffectList		= new SpecialEffectList();

		/// <summary>
		/// Copies of the area last filled, written by each fill call alongside boundingRect.
		/// </summary>
		internal PointF			invalidateLocation;
		internal SizeF			invalidateSize;

		/// <summary>
		/// Drawing state set by the public Fill methods just before painting: the shape kind, its
		/// bounds, the path for Path fills, the pie angles and whether shaded colors are used. The
		/// fill routines read these fields instead of taking parameters, so each Fill call
		/// overwrites the previous call's state, and two fills on one instance must not run at the
		/// same time.
		/// </summary>
		internal FillShape fillShape					= FillShape.Rect;
		internal RectangleF boundingRect;
		internal GraphicsPath pathToFill				= null;
		internal float	pieStartAngle					= 0.0F;
		internal float	pieSpanAngle					= 0.0F;
		internal bool	drawShaded						= false;

		/// <summary>
		/// Represents the background image.
		/// </summary>
		internal Bitmap	image							= null;

		/// <summary>
		/// Represents the texture image.
		/// </summary>
		internal Bitmap	textureImage					= null;


		/// <summary>
		/// RefreshProperties.All makes the property grid re-query every property after the fill
		/// mode changes.
		/// </summary>
		[
		  DefaultValue(BackgroundType.Simple),
		  Category("Background"),
		  Description("Determines the fill mode of the background object."),
		  Browsable(true),
		  RefreshProperties(RefreshProperties.All),
		  NotifyParentProperty(true)
		]
		public BackgroundType BackgroundType
		{
			get {return this.propType;}

			set
			{
				// Assigning the current value again raises no change event; every other setter
				// below uses the same guard.
				if(propType != value)
				{
					this.propType = value;
					FireChangedEvent();
				}
			}
		}

		[
		  DefaultValue(0),
		  Category("Background"),
		  Description("Specifies the transparency of the background (0-100%) where 0 is opaque and 100 is completely transparent."),
		  Browsable(true),
		  RefreshProperties(RefreshProperties.Repaint),
		  NotifyParentProperty(true)
		]
		public int Transparency
		{
			get {return this.propTransparency;}

			set
			{
				// The range check comes before the equality test, so any value outside 0..100
				// throws ArgumentOutOfRangeException even if nothing would change. For example,
				// 101 throws, while 100 is accepted and makes fills fully transparent.
				if((value>=0) && (value<=100))
				{
					if(propTransparency != value)
					{
						propTransparency = value;
						FireChangedEvent();
					}
				}
				else
				{
					throw new ArgumentOutOfRangeException("Invalid Transparency value passed to Background's set transparency.");
				}
			}
		}

		[
		  Category("Simple"),
		  Description("Defines the simple background type color."),
		  Browsable(true),
		  NotifyParentProperty(true)
		]
		public Color Color
		{
			get {return this.propColor;}

			set
			{
				if(propColor != value)
				{
					propColor = value;
					FireChangedEvent();
				}
			}
		}

		/// <summary>
		/// Color has no DefaultValue attribute, so the designer relies on this
		/// ShouldSerialize/Reset pair to decide whether to persist the property and what Reset
		/// restores. Both treat White as the default, which matches the field initializer.
		/// </summary>
		private bool ShouldSerializeColor()
		{
			return (propColor != Color.White);
		}

		private void ResetColor()
		{
			propColor = Color.White;
			FireChangedEvent();
		}

		[
		  DefaultValue(""),
		  Category("Image"),
		  Description("Specifies the name of the image file to use as the background."),
		  Browsable(true),
		  NotifyParentProperty(true),
		  Editor(typeof(FileNameEditor), typeof(UITypeEditor))
		]
		public string ImageFile
		{
			get {return this.propImageFile;}

			set
			{
				if(propImageFile != value)
				{
					try
					{
						// The name is stored before anything is loaded, so it is kept even when
						// loading fails and image ends up null.
						propImageFile = value;
						// A name that resolves to an existing file is loaded from disk. Otherwise
						// the same string is tried as a manifest resource name by
						// LoadEmbeddedImage, which does nothing unless embedding is enabled and an
						// assembly path is set.
						string fileName=FindFileAbsolutePath(propImageFile);
						if(fileName != null)
						{
							image = new Bitmap(fileName);
						}
						else
						{
							image = null;
							LoadEmbeddedImage();
						}
						
					}
					catch(Exception)
					{
						// Any load error leaves image null, and ImageBackground then fills the
						// shape in black. The change event below still fires.
						image = null;
					}

					FireChangedEvent();
				}
			}
		}

		/// <summary>
		/// Specifies if an embedded image file will be used.
		/// </summary>
		[
		  DefaultValue(false),
		  Category("Image"),
		  Description("Specifies if an embedded image file will be used."),
		  Browsable(false),
		  NotifyParentProperty(true)
		]
		public bool ImageEmbeddedEnabled
		{
			get {return this.propImageEmbeddedEnabled;}

			set
			{
				if(propImageEmbeddedEnabled != value)
				{
					try
					{
						// The flag is stored first so LoadEmbeddedImage sees the new value.
						// Turning the flag off leaves any image already loaded in place, because
						// LoadEmbeddedImage acts only when all three of its conditions hold.
						propImageEmbeddedEnabled = value;
						LoadEmbeddedImage();		
					}
					catch(Exception)
					{
					}

					FireChangedEvent();
				}
			}
		}

		/// <summary>
		/// Specifies an embedded image's Assembly that contains the image file.
		/// </summary>
		[
		  DefaultValue(""),
		  Category("Image"),
		  Description("Specifies an embedded image's Assembly that contains the image file."),
		  Browsable(false),
		  NotifyParentProperty(true)
		]
		public string ImageEmbeddedAssembly
		{
			get {return this.propImageEmbeddedAssembly;}

			set
			{
				if(propImageEmbeddedAssembly != value)
				{
					try
					{
						// The last of ImageFile, ImageEmbeddedEnabled and ImageEmbeddedAssembly to
						// be set completes the three conditions and triggers the load, so these
						// setters may run in any order.
						propImageEmbeddedAssembly = value;
						LoadEmbeddedImage();	
					}
					catch(Exception)
					{
					}

					FireChangedEvent();
				}
			}
		}

		/// <summary>
		/// Loads image from a resource stream inside another assembly. It needs the flag on and
		/// both the assembly path and ImageFile non-empty; otherwise image is left as it is. The
		/// assembly is opened with ReflectionOnlyLoadFrom, which reads metadata and resources
		/// without letting its code run, and ImageFile is used verbatim as the resource name.
		/// </summary>
		private void LoadEmbeddedImage()
		{			
			if((ImageEmbeddedEnabled) && (ImageEmbeddedAssembly != String.Empty) && (ImageFile != String.Empty))
			{
				// Cleared first, so a failed or missing resource leaves no stale bitmap from an
				// earlier file.
				image = null;
				try
				{
					string imageName=ImageFile;
					Assembly dll = Assembly.ReflectionOnlyLoadFrom(ImageEmbeddedAssembly);
					Stream streamToLoad=dll.GetManifestResourceStream(imageName);
					// GetManifestResourceStream returns null when no resource has exactly this
					// name, and image then stays null.
					if(streamToLoad != null)
					{
						image = new Bitmap(streamToLoad);
					}
				}
				catch(Exception)
				{
					image = null;
				}
			}
		}

		/// <summary>
		/// Reports whether a background image file name is set; a null or empty name counts as
		/// unset.
		/// </summary>
		private bool ShouldSerializeImage()
		{
			if(propImageFile == null)
				return false;
			if(propImageFile.Length == 0)
				return false;
			return true;
		}

		/// <summary>
		/// Clears both the name and the loaded bitmap, so an Image background falls back to the
		/// black fill.
		/// </summary>
		private void ResetImage()
		{
			propImageFile = "";
			image = null;
			FireChangedEvent();
		}

		[
		  DefaultValue(PositionEffect.Stretch),
		  Category("Image"),
		  Description("Specifies the effect to use when positioning the background image."),
		  Browsable(true),
		  NotifyParentProperty(true)
		]
		public PositionEffect Position
		{
			get {return this.propPosition;}

			set
			{
				if(propPosition != value)
				{
					propPosition = value;
					FireChangedEvent();
				}
			}
		}

		[
		  Category("Image"),
		  Description("Specifies the transparent color used internally in an image."),
		  Browsable(true),
		  NotifyParentProperty(true)
		]
		public Color TransparentColor
		{
			get {return this.propTransparentColor;}

			set
			{
				if(propTransparentColor != value)
				{
					propTransparentColor = value;
					FireChangedEvent();
				}
			}
		}

		/// <summary>
		/// Color.Transparent is treated as the designer default, matching the field initializer.
		/// </summary>
		private bool ShouldSerializeTransparentColor()
		{
			return (propTransparentColor != Color.Transparent);
		}

		private void ResetTransparentColor()
		{
			propTransparentColor = Color.Transparent;
			FireChangedEvent();
		}

		[
		  DefaultValue(GradientType.VerticalBottomUp),
		  Category("Gradient"),
		  Description("Specifies the style and direction of the gradient."),
		  Browsable(true),
		  NotifyParentProperty(true)
		]
		public GradientType GradientStyle
		{
			get {return this.propGradientStyle;}

			set
			{
				if(propGradientStyle != value)
				{
					this.propGradientStyle = value;
					FireChangedEvent();
				}
			}
		}

		[
		  Category("Gradient"),
		  Description("Specifies the gradient start color."),
		  Browsable(true),
		  NotifyParentProperty(true)
		]
		public Color GradientStartColor
		{
			get {return this.propGradientStartColor;}

			set
			{
				if(propGradientStartColor != value)
				{
					propGradientStartColor = value;
					FireChangedEvent();
				}
			}
		}

		/// <summary>
		/// DeepSkyBlue is the designer default for the start color, matching the field initializer.
		/// </summary>
		private bool ShouldSerializeGradientStartColor()
		{
			return (propGradientStartColor != Color.DeepSkyBlue);
		}

		private void ResetGradientStartColor()
		{
			propGradientStartColor = Color.DeepSkyBlue;
			FireChangedEvent();
		}

		[
		  Category("Gradient"),
		  Description("Specifies the gradient end color."),
		  Browsable(true),
		  NotifyParentProperty(true)
		]
		public Color GradientEndColor
		{
			get {return this.propGradientEndColor;}

			set
			{
				if(propGradientEndColor != value)
				{
					propGradientEndColor = value;
					FireChangedEvent();
				}
			}
		}

		/// <summary>
		/// MediumBlue is the designer default for the end color, matching the field initializer.
		/// </summary>
		private bool ShouldSerializeGradientEndColor()
		{
			return (propGradientEndColor != Color.MediumBlue );
		}

		private void ResetGradientGradientEndColor()
		{
			propGradientEndColor = Color.MediumBlue;
			FireChangedEvent();
		}

		[
		  DefaultValue(HatchStyle.BackwardDiagonal),
		  Category("Pattern"),
		  Description("Specifies the pattern style."),
		  Browsable(true),
		  NotifyParentProperty(true)
		]
		public HatchStyle PatternStyle
		{
			get {return this.propPatternStyle;}

			set
			{
				if(this.propPatternStyle != value)
				{
					this.propPatternStyle = value;
					FireChangedEvent();
				}
			}
		}

		[
		  Category("Pattern"),
		  Description("Specifies the pattern foreground color."),
		  Browsable(true),
		  NotifyParentProperty(true)
		]
		public Color PatternForegroundColor
		{
			get {return this.propPatternForegroundColor;}

			set
			{
				if(propPatternForegroundColor != value)
				{
					propPatternForegroundColor = value;
					FireChangedEvent();
				}
			}
		}

		/// <summary>
		/// Black and White are the designer defaults for the two pattern colors, matching their
		/// initializers.
		/// </summary>
		private bool ShouldSerializePatternForegroundColor()
		{
			return (propPatternForegroundColor != Color.Black);
		}

		private void ResetPatternForegroundColor()
		{
			propPatternForegroundColor = Color.Black;
			FireChangedEvent();
		}

		[
		  Category("Pattern"),
		  Description("Specifies the pattern background color."),
		  Browsable(true),
		  NotifyParentProperty(true)
		]
		public Color PatternBackgroundColor
		{
			get {return this.propPatternBackgroundColor;}

			set
			{
				if(propPatternBackgroundColor != value)
				{
					propPatternBackgroundColor = value;
					FireChangedEvent();
				}
			}
		}

		private bool ShouldSerializePatternBackgroundColor()
		{
			return (propPatternBackgroundColor != Color.White);
		}

		private void ResetPatternBackgroundColor()
		{
			propPatternBackgroundColor = Color.White;
			FireChangedEvent();
		}

		[
		  DefaultValue(""),
		  Category("Texture"),
		  Description("Specifies the name of the image file to use for texture type background."),
		  Browsable(true),
		  NotifyParentProperty(true),
		  Editor(typeof(FileNameEditor), typeof(UITypeEditor))
		]
		public string TextureImageFile
		{
			get {return this.propTextureImageFile;}

			set
			{
				if(propTextureImageFile != value)
				{
					try
					{
						propTextureImageFile = value;
						// Unlike ImageFile, an unresolved name is not tried as an embedded
						// resource; textureImage simply becomes null and TextureBackground fills
						// black.
						string fileName=FindFileAbsolutePath(propTextureImageFile);
						if(fileName != null)
						{
							textureImage = new Bitmap(fileName);
						}
						else
						{
							textureImage = null;
						}
					}
					catch(Exception)
					{
						textureImage = null;
					}

					FireChangedEvent();
				}
			}
		}

		/// <summary>
		/// Same null-or-empty test as ShouldSerializeImage, applied to the texture file name.
		/// </summary>
		private bool ShouldSerializeTextureImage()
		{
			if(propTextureImageFile == null)
				return false;
			if(propTextureImageFile.Length == 0)
				return false;
			return true;
		}

		private void ResetTextureImage()
		{
			propTextureImageFile = "";
			textureImage = null;
			FireChangedEvent();
		}

		[
		  Category("Background"),
		  Description("Specifies the amount to shade the shadowed surfaces of a 3D object (0-100%) where 0 is not shaded and 100 is completely dark"),
		  Browsable(true),
		  RefreshProperties(RefreshProperties.Repaint),
		  NotifyParentProperty(true),
		  DefaultValue(40)
		]
		public int Shade3DAmount
		{
			get
			{
				return prop3DShadeAmount;
			}
			set
			{
				// Same 0..100 rule as Transparency. For example, the default of 40 makes
				// FillPolygon's gray overlay 60% transparent.
				if((value>=0) && (value<=100))
				{
					if(prop3DShadeAmount != value)
					{
						prop3DShadeAmount =value;
						FireChangedEvent();
					}
				}
				else
				{
					throw new ArgumentOutOfRangeException("Invalid ShadeAmount  value passed to Background's set Shade3DAmount.");
				}
			}
		}

		/// <summary>
		/// The property has only a getter, so designers and page persistence edit the existing
		/// list's contents (Content visibility, InnerProperty persistence) rather than replacing
		/// it. The list therefore keeps the back reference that CommonConstructor gave it.
		/// </summary>
		[
		Category("Background"),
		Description("Specifies the effects that will apply to the background."),
		Browsable(true),
		Editor(typeof(SpecialEffectListEditor), typeof(UITypeEditor)),
		PersistenceMode(PersistenceMode.InnerProperty),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Content),
		NotifyParentProperty(true),
		ReadOnly(true)
		]
		public SpecialEffectList SpecialEffectList
		{
			get
			{
				return propSpecialEffectList;
			}
		}


		/// <summary>
		/// Every constructor ends with CommonConstructor; the field initializers have already
		/// created the effect list by then.
		/// </summary>
		public Background()
		{
			CommonConstructor();
		}


		/// <summary>
		/// Property setters run before CommonConstructor, so their checks apply here: a
		/// transparency outside 0..100 makes the constructor throw.
		/// </summary>
		public Background(int transparency, Color c)
		{
			this.BackgroundType = BackgroundType.Simple;
			this.Transparency = transparency;
			this.Color = c;
			CommonConstructor();
		}

		public Background(int transparency, Color startGradient, Color endGradient, GradientType type)
		{
			this.BackgroundType = BackgroundType.Gradient;
			this.Transparency = transparency;
			this.GradientStartColor = startGradient;
			this.GradientEndColor = endGradient;
			this.GradientStyle = type;
			CommonConstructor();
		}

		/// <summary>
		/// The ImageFile setter already tries to load the file and the embedded resource. The
		/// direct Bitmap load that follows uses the raw path and is not wrapped in a try, so a
		/// missing or unreadable file makes this constructor throw instead of leaving image null.
		/// </summary>
		public Background(int transparency, string imageFile, PositionEffect pe, Color transparencyColor)
		{
			this.BackgroundType = BackgroundType.Image;
			this.Transparency = transparency;
			this.ImageFile = imageFile;
			this.image = new Bitmap(imageFile);
			this.Position = pe;
			this.TransparentColor = transparencyColor;
			CommonConstructor();
		}

		public Background(int transparency, string textureFile, Color transparencyColor)
		{
			this.BackgroundType = BackgroundType.Texture;
			this.Transparency = transparency;
			this.TextureImageFile = textureFile;
			// Loads from the stored name, again outside any try, so a bad texture path makes the
			// constructor throw here.
			this.textureImage = new Bitmap(this.propTextureImageFile);
			this.TransparentColor = transparencyColor;
			CommonConstructor();
		}

		public Background(int transparency, Color back, Color fore, HatchStyle hs)
		{
			this.BackgroundType = BackgroundType.Pattern;
			this.Transparency = transparency;
			this.PatternBackgroundColor = back;
			this.PatternForegroundColor = fore;
			this.PatternStyle = hs;
			CommonConstructor();
		}

		/// <summary>
		/// Gives the effect list a reference back to this background. Any exception is swallowed,
		/// so construction never fails at this step.
		/// </summary>
		private void CommonConstructor()
		{
			//pass a background pointer to the special effect list object so that they can know which graphic to effect
			try
			{
				this.propSpecialEffectList.SetBackgroundBackPointer(this);
			}
			catch(Exception)
			{
			}
		}


		/// <summary>
		/// Locates a file given a generic filename and returns teh absolute path
		/// </summary>
		private string FindFileAbsolutePath(string fileName)
		{
			// Path.GetFullPath resolves relative names against the process's current directory.
			// The method returns null when the file does not exist or when the string is not a
			// valid path, in which case GetFullPath throws and the catch absorbs it.
			string filePath=null;
			try
			{
				filePath=Path.GetFullPath(fileName);
				if(!File.Exists(filePath))
				{
					filePath=null;
				}
			}
			catch			
			{
				filePath=null;
			}
			return filePath;
		}

		// Methods

		#region Filling Shape Functions (8)

		public void FillRect(PaintEventArgs e, PointF location, SizeF size)
		{
			// The FillRect overloads shown here all forward to FillRect(Graphics, PointF, SizeF).
			FillRect(e.Graphics, location, size);
		}


		public void FillRect(PaintEventArgs e, RectangleF rectToFill)
		{
			FillRect(e.Graphics, rectToFill.Location, rectToFill.Size);
		}


		public void FillRect(Graphics g, RectangleF rectToFill)
		{
			FillRect(g, rectToFill.Location, rectToFill.Size);
		}


		public void FillEllipse(PaintEventArgs e, RectangleF rectToFill)
		{
			FillEllipse(e.Graphics, rectToFill);
		}


		public void FillEllipse(Graphics g, RectangleF rectToFill)
		{
			// Resets the shaded flag left by any earlier polygon fill, records the ellipse bounds
			// and then paints. The Ellipse shape also makes radial gradients follow the ellipse
			// instead of its rectangle.
			drawShaded = false;
			invalidateLocation = rectToFill.Location;
			invalidateSize = rectToFill.Size;
			fillShape = FillShape.Ellipse;
			boundingRect = rectToFill;
			PaintBackground(g);
		}

		public void FillPolygon(Graphics g, PointF[] points, bool shaded)
		{
			// Empty bounds make FillThePath compute the rectangle from the polygon's points.
			RectangleF boundingRect=RectangleF.Empty;
			FillPolygon(g, points, shaded, ref boundingRect);
		}

		/// <summary>
		/// Fills the closed polygon through points. If boundingRect is not Empty, it is used as the
		/// fill bounds instead of one computed from the points, so gradients and images can span a
		/// larger area than the polygon itself.
		/// </summary>
		public void FillPolygon(Graphics g, PointF[] points, bool shaded, ref RectangleF boundingRect)
		{
			drawShaded = shaded;
			this.boundingRect=boundingRect;
			try
			{
				using(GraphicsPath path = new GraphicsPath())
				{
					//below is a work around to get shading:  since you can't shade an Image background we'll change it to a Simple background
					//and look at the prop3DShadeAmount property
					BackgroundType saveType = propType;
					// The type, color and transparency are saved so the temporary Simple overlay
					// below can be undone. They are written directly to the fields, bypassing the
					// setters, so no change events fire.
					Color saveColor = this.propColor;
					int saveTransparency = this.propTransparency;

					path.StartFigure();
					// Joins each point to the next one, and CloseFigure adds the closing edge from
					// the last point back to the first. For example, three points give two lines
					// plus the closing edge.
					for (int i = 1; i<points.Length; i++)
					{
						path.AddLine(points[i-1], points[i]);
					}
					path.CloseFigure();
					// First pass is the normal fill. For Simple, Gradient and Pattern types,
					// drawShaded makes the fill routine darken its own colors.
					FillThePath(g, path);

					if(drawShaded)
					{

						// Image and Texture fills do not darken their pixels, so a second DimGray
						// pass is laid over them. For example, Shade3DAmount 40 sets the
						// transparency to 60, which gives an alpha of 40 * 255 / 100 = 102.
						if((BackgroundType.Image == propType) || (BackgroundType.Texture == propType))
						{
							this.propType = BackgroundType.Simple;
							this.propColor = Color.DimGray ;
							this.propTransparency = 100 - this.prop3DShadeAmount;
							FillThePath(g, path);
						}
					}
					propType = saveType;
					propColor =saveColor;
					propTransparency = saveTransparency;
				}
			}
			catch(Exception)
			{
			}
		}

		public void FillPath(PaintEventArgs e, GraphicsPath path)
		{
			FillPath(e.Graphics, path);
		}


		public void FillPath(Graphics g, GraphicsPath path)
		{
			// Clears state left by earlier calls. FillThePath computes the bounds only when
			// boundingRect is Empty, so without this reset a stale rectangle from the previous
			// fill would be used.
			drawShaded = false;
			boundingRect=RectangleF.Empty;
			FillThePath(g, path);
		}

		protected void FillThePath(Graphics g, GraphicsPath path)
		{
			//calc the bounding box of the path.
			if(this.boundingRect == RectangleF.Empty)
			{
				// Scans every path point for the minimum and maximum X and Y. For example,
				// (10,20), (50,5) and (30,40) give X 10, Y 5, width 40 and height 35.
				PointF tempPoint=path.PathPoints[0];
				float xMin = tempPoint.X;
				float xMax = tempPoint.X;
				float yMin = tempPoint.Y;
				float yMax = tempPoint.Y;

				for (int i = 1; i<path.PointCount; i++)
				{
					tempPoint=path.PathPoints[i];
					if(xMin > tempPoint.X)
						xMin = tempPoint.X;
					if(xMax < tempPoint.X)
						xMax = tempPoint.X;
					if(yMin > tempPoint.Y)
						yMin = tempPoint.Y;
					if(yMax < tempPoint.Y)
						yMax = tempPoint.Y;
				}
				this.boundingRect.X = xMin;
				this.boundingRect.Y = yMin;
				this.boundingRect.Width = xMax-xMin;
				this.boundingRect.Height = yMax-yMin;
			}
			this.invalidateLocation=boundingRect.Location;
			this.invalidateSize = boundingRect.Size;

			// Switching fillShape to Path makes FillTheShape and ImageBackground draw pathToFill
			// itself; the caller's path object is used while PaintBackground runs.
			this.fillShape=FillShape.Path;
			this.pathToFill=path;
			PaintBackground(g);
		}


		public void FillPie(PaintEventArgs e, RectangleF rectToFill, float startAngle, float spanAngle)
		{
			// Records the rectangle of the pie's full ellipse and the start and sweep angles in
			// degrees, as Graphics.FillPie takes them, and then paints.
			drawShaded = false;
			this.invalidateLocation = rectToFill.Location;
			this.invalidateSize = rectToFill.Size;
			this.fillShape = FillShape.Pie;
			this.boundingRect = rectToFill;
			this.pieStartAngle = startAngle;
			this.pieSpanAngle = spanAngle;
			PaintBackground(e.Graphics);
		}

		#endregion


		#region Background Fill Methods (3)

		/// <summary>
		/// Calls the appropriate filling functions to fill the shapes
		/// </summary>
		/// <param name="g"></param>
		protected void PaintBackground(Graphics g)
		{
			// A NaN or infinite coordinate or size is reported through Trace and skips both the
			// fill and the special effects.
			if(float.IsNaN(this.boundingRect.X) ||
				float.IsInfinity(this.boundingRect.X) ||
				float.IsNaN(this.boundingRect.Y) ||
				float.IsInfinity(this.boundingRect.Y) ||
				float.IsNaN(this.boundingRect.Width) ||
				float.IsInfinity(this.boundingRect.Width) ||
				float.IsNaN(this.boundingRect.Height) ||
				float.IsInfinity(this.boundingRect.Height))
			{
				Trace.WriteLine("Invalid BoundingRect in Background.PaintBackground()!");
				return;
			}
			// Dispatches on the fill mode. An unrecognized value throws ArgumentException, which
			// is not caught here, whereas each fill routine swallows its own errors.
			switch(this.BackgroundType)
			{
				case BackgroundType.Simple:
					SimpleBackground(g);
					break;
				case BackgroundType.Gradient:
					GradientBackground(g);
					break;
				case BackgroundType.Image:
					ImageBackground(g);
					break;
				case BackgroundType.Texture:
					TextureBackground(g);
					break;
				case BackgroundType.Pattern:
					PatternBackground(g);
					break;
				default:
					throw new ArgumentException("Unknown background type property value in Background.Paint().");
			}

			try
			{
				//call each of the special effects laid into the specialEffects ArrayList and have them PAINT their own special effect
				foreach(SpecialEffectBase specialEffect in this.SpecialEffectList)
				{
					// Effects paint over the base fill in list order, each receiving the same
					// bounding rectangle. The first effect that throws stops the rest, and its
					// exception is swallowed.
					specialEffect.Paint(g, this.boundingRect);
				}
			}
			catch(Exception)
			{
			}
		}

		/// <summary>
		/// Simple fill graphic with the appropriate fill method and color and transparency
		/// </summary>
		/// <param name="g"></param>
		private void SimpleBackground(Graphics g)
		{
			try
			{
				// Calculate fill color
				Color c = (this.drawShaded ? DefaultColors.GetShadowColor(this.Color, this.prop3DShadeAmount):this.Color);
				// FromArgb keeps only the RGB of c, so the alpha comes from Transparency alone.
				// For example, 25 gives 75 * 255 / 100 = 191, because integer division truncates
				// 191.25.
				int alpha = (100 - this.Transparency) * 255 / 100;
				Color color = Color.FromArgb(alpha, c);
				using(Brush b = new SolidBrush(color))
				{
					FillTheShape(g, b);
				}
			}
			catch(Exception)
			{
			}
		}

		/// <summary>
		/// Apply a gradient fill type to a given graphic
		/// </summary>
		/// <param name="g"></param>
		private void GradientBackground(Graphics g)
		{
			try
			{
				PointF location = this.boundingRect.Location;
				SizeF size = this.boundingRect.Size;
				// Rectangles narrower or shorter than one unit are skipped entirely; nothing is
				// drawn, not even a solid color.
				if ((size.Width >= 1.0f) && (size.Height >= 1.0f))
				{
					int startAlpha = (100 - this.Transparency) * 255 / 100;
					// A start color equal to Color.Transparent is forced to alpha 0; any other
					// color's own alpha is replaced by the one derived from Transparency. The end
					// color is handled the same way.
					if(this.propGradientStartColor == Color.Transparent)
					{
						startAlpha = 0;
					}
					int endAlpha = (100 - this.Transparency) * 255 / 100;
					if(this.propGradientEndColor == Color.Transparent)
					{
						endAlpha = 0;
					}

					Color colorStart = Color.FromArgb(startAlpha, this.GradientStartColor);
					Color colorEnd = Color.FromArgb(endAlpha, this.GradientEndColor);

					if (this.drawShaded)
					{
						// Unlike SimpleBackground, shading here is applied after the alpha is set,
						// so it acts on the already transparent colors.
						colorStart = DefaultColors.GetShadowColor(colorStart, this.prop3DShadeAmount);
						colorEnd = DefaultColors.GetShadowColor(colorEnd, this.prop3DShadeAmount);
					}
					switch(this.GradientStyle)
					{
						case GradientType.VerticalBottomUp:
						case GradientType.VerticalTopDown:
						{
							PointF beginPoint, endPoint;
							// BottomUp puts the start color on the bottom edge and the end color
							// one unit above the top edge, so the end color is reached just
							// outside the area. TopDown swaps the two points.
							if(this.GradientStyle == GradientType.VerticalBottomUp)
							{
								beginPoint = new PointF(location.X, location.Y+size.Height);
								endPoint = new PointF(location.X, location.Y-1f);
							}
							else
							{
								beginPoint = new PointF(location.X, location.Y -1f);
								endPoint = new PointF(location.X, location.Y+size.Height);
							}
							using (LinearGradientBrush lgb = new LinearGradientBrush(beginPoint, endPoint,colorStart, colorEnd))
							{
								lgb.GammaCorrection = true;
								FillTheShape(g, lgb);
							}
						}
							break;

						case GradientType.VerticalMiddleOut:
						case GradientType.VerticalEdgesIn:
						{
							PointF beginPoint, endPoint;
							// MiddleOut runs from the vertical center (start color) to the top
							// edge (end color), and TileFlipXY mirrors that half so the bottom
							// half repeats it. For example, top 0 and height 100 put the start
							// color at y 50 and the end color at 0 and 100. EdgesIn swaps the
							// points.
							if(this.GradientStyle == GradientType.VerticalMiddleOut)
							{
								beginPoint = new PointF(location.X, location.Y+size.Height/2);
								endPoint = new PointF(location.X, location.Y);
							}
							else
							{
								beginPoint = new PointF(location.X, location.Y);
								endPoint = new PointF(location.X, location.Y+size.Height/2);
							}
							using (LinearGradientBrush lgb = new LinearGradientBrush(beginPoint, endPoint, colorStart, colorEnd))
							{
								lgb.WrapMode = WrapMode.TileFlipXY;
								lgb.GammaCorrection = true;
								FillTheShape(g, lgb);
							}
						}
							break;

						case GradientType.HorizontalLeftRight:
						case GradientType.HorizontalRightLeft:
						{
							PointF beginPoint, endPoint;
							// LeftRight runs from the left edge to the right edge; RightLeft swaps
							// the points.
							if(this.GradientStyle == GradientType.HorizontalLeftRight)
							{
								beginPoint = new PointF(location.X, location.Y);
								endPoint = new PointF(location.X+size.Width, location.Y);
							}
							else
							{
								beginPoint = new PointF(location.X+size.Width, location.Y);
								endPoint = new PointF(location.X, location.Y);
							}
							using (LinearGradientBrush lgb = new LinearGradientBrush(beginPoint, endPoint, colorStart, colorEnd))
							{
								lgb.GammaCorrection = true;
								FillTheShape(g, lgb);
							}
						}
							break;

						case GradientType.HorizontalMiddleOut:
						case GradientType.HorizontalEdgesIn:
						{
							PointF beginPoint, endPoint;
							// Works like the vertical middle-out case, but along X: a half-width
							// gradient that TileFlipX mirrors about the center.
							if(this.GradientStyle == GradientType.HorizontalMiddleOut)
							{
								beginPoint = new PointF(location.X + size.Width/2, location.Y);
								endPoint = new PointF(location.X, location.Y);
							}
							else
							{
								beginPoint = new PointF(location.X, location.Y);
								endPoint = new PointF(location.X + size.Width/2, location.Y);
							}
							using (LinearGradientBrush lgb = new LinearGradientBrush(beginPoint, endPoint, colorStart, colorEnd))
							{
								lgb.WrapMode = WrapMode.TileFlipX;
								lgb.GammaCorrection = true;
								FillTheShape(g, lgb);
							}
						}
							break;

						case GradientType.DiagonalBottomLeftUpStartAt:
						case GradientType.DiagonalBottomLeftUpEndAt:
						{
							float angle;
							RectangleF rect;
							// This brush constructor takes an angle in degrees clockwise from the
							// x-axis. At -45 the start color sits at the bottom-left and the end
							// color at the top-right; 135 reverses the direction, so the colors
							// arrive the other way round.
							if(this.GradientStyle == GradientType.DiagonalBottomLeftUpStartAt)
							{
								rect = new RectangleF(location, size);
								angle = -45f;
							}
							else
							{
								rect = new RectangleF(location, size);
								angle = 135f;
							}
							using (LinearGradientBrush lgb = new LinearGradientBrush(rect, colorStart, colorEnd, angle))
							{
								lgb.GammaCorrection = true;
								FillTheShape(g, lgb);
							}
						}
							break;

						case GradientType.DiagonalBottomLeftUpMiddleOut:
						case GradientType.DiagonalBottomLeftUpEdgesIn:
						{
							// The gradient rectangle is the bottom-left quarter of the area, and
							// TileFlipXY mirrors it across the other quarters. With 135 the start
							// color lies at the quarter's top-right corner, which is the center of
							// the area; with -45 it lies at the area's bottom-left corner.
							RectangleF rect=new RectangleF(location.X, location.Y+size.Height/2f, size.Width/2f, size.Height/2f);
							float angle;
							if(this.GradientStyle == GradientType.DiagonalBottomLeftUpMiddleOut)
							{
								angle = 135f;
							}
							else
							{
								angle = -45f;
							}
							using (LinearGradientBrush lgb = new LinearGradientBrush(rect, colorStart, colorEnd, angle))
							{
								lgb.WrapMode = WrapMode.TileFlipXY;
								lgb.GammaCorrection = true;
								FillTheShape(g, lgb);
							}
						}
							break;

						case GradientType.DiagonalTopLeftDownStartAt:
						case GradientType.DiagonalTopLeftDownEndAt:
						{
							RectangleF rect = new RectangleF(location, size);
							float angle;
							// At 45 the gradient runs from top-left to bottom-right; 225 runs from
							// bottom-right to top-left.
							if(this.GradientStyle == GradientType.DiagonalTopLeftDownStartAt)
							{
								angle = 45;
							}
							else
							{
								angle = 225;
							}
							using (LinearGradientBrush lgb = new LinearGradientBrush(rect, colorStart, colorEnd, angle))
							{
								lgb.GammaCorrection = true;
								FillTheShape(g, lgb);
							}
						}
							break;

						case GradientType.DiagonalTopLeftDownMiddleOut:
						case GradientType.DiagonalTopLeftDownEdgesIn:
						{
							// The top-left quarter is mirrored by TileFlipXY. With 225 the start
							// color lies at the quarter's bottom-right corner, the center of the
							// area; with 45 it lies at the area's top-left corner.
							RectangleF rect = new RectangleF(location.X, location.Y, size.Width/2, size.Height/2);
							float angle;
							if(this.GradientStyle == GradientType.DiagonalTopLeftDownMiddleOut)
							{
								angle = 225;
							}
							else
							{
								angle = 45;
							}
							using (LinearGradientBrush lgb = new LinearGradientBrush(rect, colorStart, colorEnd, angle))
							{
								lgb.WrapMode = WrapMode.TileFlipXY;
								lgb.GammaCorrection = true;
								FillTheShape(g, lgb);
							}
						}
							break;

						case GradientType.CornerFromTopLeft:
						case GradientType.CornerFromTopRight:
						case GradientType.CornerFromBottomRight:
						case GradientType.CornerFromBottomLeft:
						{
							using (GraphicsPath path = new GraphicsPath())
							{
								RectangleF rect = new RectangleF(location, size);
								path.AddRectangle(rect);
								using (PathGradientBrush pgb = new PathGradientBrush(path))
								{
									// The path gradient's center point is moved onto the named
									// corner, so the start color radiates from that corner toward
									// the end color on the rectangle's edges.
									if(this.GradientStyle == GradientType.CornerFromTopLeft)
									{
										pgb.CenterPoint = location;
									}
									else if(this.GradientStyle == GradientType.CornerFromTopRight)
									{
										pgb.CenterPoint = new PointF(location.X+size.Width, location.Y);
									}
									else if(this.GradientStyle == GradientType.CornerFromBottomRight)
									{
										pgb.CenterPoint = new PointF(location.X+size.Width, location.Y+size.Height);
									}
									else
									{
										pgb.CenterPoint = new PointF(location.X, location.Y+size.Height);
									}
									pgb.CenterColor = colorStart;
									Color[] colors = new Color[1];
									colors[0] = colorEnd;
									pgb.SurroundColors = colors;
									FillTheShape(g, pgb);
								}
							}
						}
							break;

						case GradientType.RadiallyCenterOut:
						case GradientType.RadiallyEdgesIn:
						{
							using (GraphicsPath path = new GraphicsPath())
							{
								// Only an ellipse fill gets an elliptical gradient path.
								// Rectangles, pies and paths use the bounding rectangle, so a
								// pie's gradient is centered on its full ellipse's bounds.
								if (FillShape.Ellipse == this.fillShape)
								{
									path.AddEllipse(this.boundingRect);
								}
								else
								{
									path.AddRectangle(this.boundingRect);
								}

								using (PathGradientBrush pgb = new PathGradientBrush(path))
								{
									// CenterOut puts the start color in the middle; EdgesIn swaps
									// the two colors.
									if(this.GradientStyle == GradientType.RadiallyCenterOut)
									{
										pgb.CenterColor = colorStart;
										Color[] colors = new Color[1];
										colors[0] = colorEnd;
										pgb.SurroundColors = colors;
									}
									else
									{
										pgb.CenterColor = colorEnd;
										Color[] colors = new Color[1];
										colors[0] = colorStart;
										pgb.SurroundColors = colors;
									}
									FillTheShape(g, pgb);
								}
							}
						}
							break;

						case GradientType.ThreeDBubble:
						{
							using (GraphicsPath path = new GraphicsPath())
							{
								// Builds an oversized ellipse whose center lies up and to the left
								// of the area's center. For example, area (0,0) 100x60 has center
								// (50,30); the ellipse center truncates to (25,15) and its size to
								// 179x107, so the ellipse rectangle is (-64.5,-38.5,179,107).
								PointF centerPoint = new PointF(location.X + size.Width/2, location.Y + size.Height/2);
								PointF centerPath = new PointF((int)(centerPoint.X - (size.Width/4)), (int)(centerPoint.Y - (size.Height/4)));
								SizeF newSize = new SizeF((int)(size.Width * 1.79), (int)(size.Height * 1.79));
								PointF floatUpperLeft = new PointF(centerPath.X-newSize.Width/2, centerPath.Y-newSize.Height/2);
								RectangleF newRect = new RectangleF(floatUpperLeft.X, floatUpperLeft.Y, newSize.Width, newSize.Height);
								path.AddEllipse(newRect);
								using (PathGradientBrush pgb = new PathGradientBrush(path))
								{
									// The center is white at the start alpha, so the start color's
									// RGB is not used, and this white is not shaded even when
									// drawShaded is set; only colorEnd was shaded above.
									Color centerColorSurround=Color.FromArgb(startAlpha, Color.White);
									pgb.CenterColor = centerColorSurround;
									Color[] colors = new Color[1];
									colors[0] = colorEnd;
									pgb.SurroundColors = colors;
									FillTheShape(g, pgb);
								}
							}
						}
							break;

						default:
							// The catch below absorbs this exception, so an unknown style draws
							// nothing.
							throw new ArgumentException("Unknown gradient type property value in Background.GradientBackground().");
					}
				}
			}
			catch(Exception)
			{
			}
		}


		/// <summary>
		/// Applies a background Image to a given graphic and also scales it if NEEDED to fit
		///	inside the given graphic area.
		/// </summary>
		/// <param name="g"></param>
		private void ImageBackground(Graphics g)
		{
			try
			{
				if(this.image == null )
				{
					using(Brush b = new SolidBrush(Color.Black))
					{
						FillTheShape(g, b);
					}
					// No image loaded, create a black filled rect by default
					return;
				}
				// The caller's clip is saved and restored with Replace at the end, so the image,
				// which is drawn as a rectangle, is confined to the shape only during this call.
				Region saveClipRegion = g.Clip;

				using(GraphicsPath clipPath = new GraphicsPath())
				{
					// The clip geometry mirrors FillTheShape's switch, because DrawImage cannot
					// follow a shape on its own.
					switch(fillShape)
					{
						case FillShape.Ellipse:
							clipPath.AddEllipse(boundingRect);
							break;
						case FillShape.Path:
							clipPath.AddPath(pathToFill, false);
							break;
						case FillShape.Pie:
							clipPath.AddPie(boundingRect.X, boundingRect.Y, boundingRect.Width, boundingRect.Height, pieStartAngle, pieSpanAngle);
							break;
						case FillShape.Rect:
							clipPath.AddRectangle(boundingRect);
							break;
					}
					Region clipRegion=new Region(clipPath);
					// Intersect keeps any clip the caller had already set, so the image stays
					// inside that clip as well.
					g.SetClip(clipRegion, CombineMode.Intersect);
					PointF location = this.boundingRect.Location;
					SizeF size = this.boundingRect.Size;

					ColorMatrix colorMatrix = new ColorMatrix();
					colorMatrix.Matrix00 = 1;
					colorMatrix.Matrix11 = 1;
					colorMatrix.Matrix22 = 1;
					// Scales only the alpha channel; for example, Transparency 30 multiplies each
					// pixel's alpha by 0.7 and leaves RGB unchanged.
					colorMatrix.Matrix33 = (float)(100-this.Transparency)/100;
					colorMatrix.Matrix44 = 1;

					ImageAttributes imageAttributes = new ImageAttributes();
					imageAttributes.SetColorMatrix(colorMatrix);
					// MakeTransparent changes the cached bitmap in place, every time this routine
					// runs.
					this.image.MakeTransparent(this.TransparentColor);

					#region Image Efects

					switch(this.Position)
					{
						case PositionEffect.Center:
						{
							// Centers the image at its natural pixel size, using integer halves.
							// For example, area x 0 and width 200 with an image 51 wide give 0 +
							// 100 - 25 = 75. An image larger than the area is cut off by the clip.
							float imageX = location.X + size.Width/2 - this.image.Width/2;
							float imageY = location.Y + size.Height/2 - this.image.Height/2;
							RectangleF drawRect = new RectangleF(imageX, imageY, this.image.Width, this.image.Height);

							// The image is not big enough to fill the fill area
							// fill the entire area with transparency
							if(this.image.Width < size.Width || this.image.Height < size.Height)
							{
								RectangleF borderRect = new RectangleF(location, size);
								Region region = new Region(borderRect);
								region.Exclude(drawRect);
								using(SolidBrush b = new SolidBrush(Color.Transparent))
								{
									g.FillRegion(b, region);
								}
							}

							// Draw the image
							if(this.Transparency == 0) // no transparency
							{
								// With no transparency the plain DrawImage call is used, skipping
								// the color matrix.
								g.DrawImage(this.image, imageX, imageY, this.image.Width, this.image.Height);
							}
							else
							{
								// The ImageAttributes overload needs an integer destination, so
								// the float rectangle is rounded by adding 0.5 and truncating.
								Rectangle drawRect2 = new Rectangle((int)(drawRect.X+.5f), (int)(drawRect.Y+.5f), (int)(drawRect.Width+.5f), (int)(drawRect.Height+.5f));
								g.DrawImage(this.image, drawRect2, 0, 0, this.image.Width, this.image.Height, GraphicsUnit.Pixel, imageAttributes);
							}
							break;
						}

						case PositionEffect.Stretch:
							// Draw the image stretched and filling the entire space
							if(this.Transparency == 0) // no transparency
							{
								// Stretch scales the whole image to the bounds without keeping its
								// aspect ratio.
								g.DrawImage(this.image, location.X, location.Y, size.Width, size.Height);
							}
							else
							{
								Rectangle drawRect2 = new Rectangle((int)(location.X+.5f), (int)(location.Y+.5f), (int)(size.Width+.5f), (int)(size.Height+.5f));
								g.DrawImage(this.image, drawRect2, 0, 0, this.image.Width, this.image.Height, GraphicsUnit.Pixel, imageAttributes);
							}
							break;

						case PositionEffect.Tile:
						{
							// Tiles are drawn at natural size, clamped to the area when the image
							// is larger. The last column and row are cut short and show only the
							// matching left or top part of the image, not a scaled copy. For
							// example, with X 10, width 250 and an image 100 wide, the columns are
							// 10–110, 110–210 and 210–260, the last using source pixels 0–50.
							float imageWidth = this.image.Width > size.Width ? size.Width : this.image.Width;
							float imageHeight = this.image.Height > size.Height ? size.Height : this.image.Height;
							float outerTopDrawY = location.Y;
							float outerBottomDrawY = location.Y + imageHeight;
							float outerLeftDrawX = location.X;
							float outerRightDrawX = location.X + imageWidth;
							while(outerTopDrawY < location.Y + size.Height)
							{
								while(outerLeftDrawX < location.X + size.Width)
								{
									Rectangle destRect=new Rectangle((int)(outerLeftDrawX+.5f),(int)(outerTopDrawY+.5f),(int)(outerRightDrawX-outerLeftDrawX+.5f),(int)(outerBottomDrawY-outerTopDrawY+.5f));
									if(this.Transparency == 0) // no transparency
									{
										g.DrawImage(this.image,destRect, 0, 0, outerRightDrawX-outerLeftDrawX, outerBottomDrawY-outerTopDrawY, GraphicsUnit.Pixel);
									}
									else
									{
										g.DrawImage(this.image,destRect, 0, 0, outerRightDrawX-outerLeftDrawX, outerBottomDrawY-outerTopDrawY, GraphicsUnit.Pixel, imageAttributes);
									}
									outerLeftDrawX = outerRightDrawX;
									outerRightDrawX = outerLeftDrawX + imageWidth < location.X + size.Width ? outerLeftDrawX + imageWidth : location.X + size.Width;
								}
								// After each row, Y moves down one tile height and is clamped to
								// the bottom edge, and the X bounds restart at the left edge.
								outerTopDrawY = outerBottomDrawY;
								outerBottomDrawY = outerTopDrawY + imageHeight < location.Y+size.Height ? outerTopDrawY + imageHeight : location.Y + size.Height;
								outerLeftDrawX = location.X;
								outerRightDrawX = outerLeftDrawX + imageWidth < location.X+size.Width ? outerLeftDrawX + imageWidth : location.X + size.Width;
							}
							break;
						}
					}

					#endregion

					// Restores the exact clip the caller had before this fill.
					g.SetClip(saveClipRegion, CombineMode.Replace);
				}
			}
			catch(Exception)
			{
			}
		}

		/// <summary>
		/// Applies a texture background to a given graphic
		/// </summary>
		/// <param name="g"></param>
		private void TextureBackground(Graphics g)
		{
			try
			{
				if(this.textureImage == null )
				{
					using(Brush b = new SolidBrush(Color.Black))
					{
						FillTheShape(g, b);
					}
					// No image loaded, create a black filled rect by default
					return;
				}
				// Also changes the cached texture bitmap in place.
				this.textureImage.MakeTransparent(this.TransparentColor);
				// With no transparency the texture brush fills the shape directly; its tiles are
				// aligned to the Graphics origin, not to the shape's corner.
				if(this.Transparency == 0) // no transparency
				{
					using(TextureBrush brush = new TextureBrush(this.textureImage))
					{
						FillTheShape(g, brush);
					}
				}
				else
				{
					// Otherwise the shape is painted with the texture into an offscreen bitmap,
					// and that bitmap is drawn back through the alpha-scaling matrix.
					ColorMatrix colorMatrix=new ColorMatrix();
					colorMatrix.Matrix00 = 1;
					colorMatrix.Matrix11 = 1;
					colorMatrix.Matrix22 = 1;
					colorMatrix.Matrix33 = (float)(100-this.Transparency)/100;
					colorMatrix.Matrix44 = 1;

					using(ImageAttributes imageAttributes = new ImageAttributes())
					{
						imageAttributes.SetColorMatrix(colorMatrix);
						// The bounds are rounded to pixels, and the width and height are padded by
						// one so partial edge pixels fit. For example, (10.2, 5.7, 40, 20) gives
						// left 10, top 6, width 41 and height 21.
						int left=(int)(this.boundingRect.Location.X+.5f);
						int top = (int)(this.boundingRect.Location.Y+.5f);
						int width = (int)(this.boundingRect.Size.Width+1.5f);
						int height = (int)(this.boundingRect.Size.Height+1.5f);
						// pathToFill is in the target's coordinates, so for paths the bitmap
						// starts at (0,0) and is widened by the offset; the example above becomes
						// 51 by 27 at the origin.
						if(FillShape.Path == this.fillShape)
						{
							left = 0;
							top = 0;
							width += (int)(this.boundingRect.Location.X+.5f);
							height += (int)(this.boundingRect.Location.Y+.5f);
						}

						Rectangle rect = new Rectangle(left, top, width, height);
						using(Bitmap offscreenBitmap=new Bitmap(rect.Width, rect.Height))
						{
							Graphics offscreenG=Graphics.FromImage(offscreenBitmap);
							using(TextureBrush brush = new TextureBrush(this.textureImage))
							{
								RectangleF offscreenRect = new RectangleF(0, 0, rect.Width, rect.Height);
								// For an ellipse, pie or rectangle the shape is drawn at the
								// bitmap's own origin and then placed at rect by DrawImage; Path
								// ignores offscreenRect and keeps its own coordinates.
								FillTheShape(offscreenG, brush, offscreenRect);
								g.DrawImage(offscreenBitmap, rect, 0, 0, offscreenRect.Width, offscreenRect.Height, GraphicsUnit.Pixel, imageAttributes);
							}
						}
					}
				}
			}
			catch(Exception)
			{
			}
		}

		/// <summary>
		///  Fills the shapes with a pattern
		/// </summary>
		/// <param name="g"></param>
		private void PatternBackground(Graphics g)
		{
			try
			{
				// Transparency is carried by the alpha of both hatch colors.
				int alpha = ConvertTransparencyToAlpha(this.Transparency);
				Color foreColor = Color.FromArgb(alpha, this.PatternForegroundColor);
				Color backColor = Color.FromArgb(alpha, this.PatternBackgroundColor);

				// For 2D-pattern's the shadeAmount is already applied by the kind of color we draw the pattern with 
				if (this.drawShaded)
				{
					// As in the gradient routine, shading is applied after the alpha, so it acts
					// on the already transparent colors.
					foreColor = DefaultColors.GetShadowColor(foreColor, this.prop3DShadeAmount);
					backColor = DefaultColors.GetShadowColor(backColor, this.prop3DShadeAmount);
				}
				using (HatchBrush brush = new HatchBrush(this.PatternStyle, foreColor, backColor))
				{
					FillTheShape(g, brush);
				}
			}
			catch(Exception)
			{
			}
		}

		/// <summary>
		/// Public conversion used by PatternBackground. It does no clamping: 0 gives 255, 100 gives
		/// 0, and a value above 100 gives a negative result, which Color.FromArgb rejects.
		/// </summary>
		public static int ConvertTransparencyToAlpha(int transparency)
		{
			// Calculate brush color
			int alpha = (100 - transparency) * 255 / 100;
			return alpha;
		}

		#endregion


		#region Helper Methods (2)

		protected void FillTheShape(Graphics g, Brush brush)
		{
			// Draws with the bounds recorded by the last Fill call.
			FillTheShape(g, brush, this.boundingRect);
		}


		/// <summary>
		/// The rectangle parameter lets TextureBackground draw into an offscreen bitmap; Path
		/// ignores it and always fills pathToFill. A fillShape outside the four cases draws
		/// nothing.
		/// </summary>
		protected void FillTheShape(Graphics g, Brush brush, RectangleF boundingRect)
		{
			switch(this.fillShape)
			{
				case FillShape.Ellipse:

					g.FillEllipse(brush, boundingRect);
					break;
						
				case FillShape.Path:

					g.FillPath(brush, this.pathToFill);
					break;
						
				case FillShape.Pie:

					g.FillPie(brush, boundingRect.X, boundingRect.Y, boundingRect.Width, boundingRect.Height, this.pieStartAngle, this.pieSpanAngle);
					break;
						
				case FillShape.Rect:

					g.FillRectangle(brush,boundingRect);
					break;
			}
		}

		#endregion


		#region ToString

		/// <summary>
		/// Builds an XML-looking description for debugging: the common fields, those of the current
		/// fill mode and the recorded drawing state. This is not the element format the readers
		/// below accept, and an unknown BackgroundType throws.
		/// </summary>
		public override string ToString() 
		{
			string strLabel = "<Background> <";
			strLabel += "BackgroundType=\"" + this.BackgroundType + "\" ";
			strLabel += "Transparency=\"" + this.Transparency + "\" ";
			strLabel += "Shade3DAmount=\"" + this.Shade3DAmount + "\" ";
			switch(this.BackgroundType)
			{
				case BackgroundType.Simple:
					strLabel += "Color=\"" + this.Color.Name + "\" ";
					break;

				case BackgroundType.Gradient:
					strLabel += "GradientEndColor=\"" + this.GradientEndColor.Name + "\" ";
					strLabel += "GradientStartColor=\"" + this.GradientStartColor.Name + "\" ";
					strLabel += "GradientStyle=\"" + this.GradientStyle + "\" ";
					break;

				case BackgroundType.Image:
					strLabel += "ImageFIle=\"" + this.ImageFile + "\" ";
					strLabel += "Position=\"" + this.Position + "\" ";
					strLabel += "TransparentColor=\"" + this.TransparentColor + "\" ";
					break;

				case BackgroundType.Texture:
					strLabel += "TransparentColor=\"" + this.TransparentColor + "\" ";
					strLabel += "TextureImageFile=\"" + this.TextureImageFile + "\" ";
					break;

				case BackgroundType.Pattern:
					strLabel += "PatternBackgroundColor=\"" + this.PatternBackgroundColor.Name + "\" ";
					strLabel += "PatternForegroundColor=\"" + this.PatternForegroundColor.Name + "\" ";
					strLabel += "PatternStyle=\"" + this.PatternStyle + "\" ";
					break;

				default:
					throw new ArgumentException("Unknown background type property value in Background.ToString().");
			}
			strLabel += "FillShape=\"" + this.fillShape + "\" ";
			strLabel += "BoundingRect=\"" + this.boundingRect + "\" ";
			// A GraphicsPath is printed through its default ToString, so only its type name
			// appears.
			strLabel += "FillPath=\"" + this.pathToFill + "\" ";
			strLabel += "SliceAngle=\"" + this.pieStartAngle + "\" ";
			strLabel += "SliceSpan=\"" + this.pieSpanAngle + "\" ";
			strLabel += "DrawShaded=\"" + this.drawShaded + "\" ";
			strLabel += "/> </Background>";

			return strLabel;
		}

		#endregion

		/// <summary>
		/// Returns the backgroundproperties of the chart in simple XMLForm
		/// 
		/// </summary>
		/// <param name="writer"></param>
		/// <param name="flags"></param>
		protected override void SerializeToElement(XmlTextWriter writer, TemplateFlags flags)
		{
			try
			{
				// Writes every property as a child element, unconditionally and in a fixed order
				// that SerializeFromElement reads back by position; colors are written as signed
				// ARGB integers. Unlike WriteToXmlNode, the special effects are not included.
				writer.WriteElementString("backgroundType", this.BackgroundType.ToString());
				writer.WriteElementString("transparency", this.Transparency.ToString());
				writer.WriteElementString("color", this.Color.ToArgb().ToString());
				writer.WriteElementString("imageFile", this.ImageFile);
				writer.WriteElementString("position", this.Position.ToString());
				writer.WriteElementString("transparentColor", this.TransparentColor.ToArgb().ToString());
				writer.WriteElementString("gradientStyle", this.GradientStyle.ToString());
				writer.WriteElementString("gradientStartColor", this.GradientStartColor.ToArgb().ToString());
				writer.WriteElementString("gradientEndColor", this.GradientEndColor.ToArgb().ToString());
				writer.WriteElementString("textureImageFile", this.TextureImageFile);
				writer.WriteElementString("patternStyle", this.PatternStyle.ToString());
				writer.WriteElementString("patternForegroundColor", this.PatternForegroundColor.ToArgb().ToString());
				writer.WriteElementString("patternBackgroundColor", this.PatternBackgroundColor.ToArgb().ToString());
				writer.WriteElementString("shade3DAmount", this.Shade3DAmount.ToString());
				writer.WriteElementString("imageEmbeddedEnabled", this.ImageEmbeddedEnabled.ToString());
				writer.WriteElementString("imageEmbeddedAssembly", this.ImageEmbeddedAssembly.ToString());
			}
			catch(Exception)
			{
			}
		}

		/// <summary>
		/// Writes the object to an XmlNode
		/// </summary>
		/// <param name="doc"></param>
		/// <param name="flags"></param>
		/// <param name="element"></param>
		protected override void WriteToXmlNode(XmlDocument doc, TemplateFlags flags, XmlElement element)
		{
			//writes out the element* of the current background object out to a presentation style element so it
			//can be saved to disk

			try
			{
				// Background type, do not serialize if background type is the default BackgroundType.Simple
				if(!XmlHelper.IgnoreDefaultValue(flags, this, "BackgroundType"))
				{
					XmlHelper.WriteElementString(doc, element, "backgroundType", this.BackgroundType.ToString());
				}

				// Transparency, do not serialize if transparency is the default value of 0
				if(!XmlHelper.IgnoreDefaultValue(flags, this, "Transparency"))
				{
					XmlHelper.WriteElementString(doc, element, "transparency", this.Transparency.ToString());
				}

				// Color, do not serialize if color is the default of Color.White
				if(!XmlHelper.IgnoreDefaultValue(flags, this, "Color"))
				{
					XmlHelper.WriteElementColor(doc, element, "color", this.Color);
				}

				// ImageFile, do not serialize if the file name is the default of empty string
				if(!XmlHelper.IgnoreDefaultValue(flags, this, "ImageFile"))
				{
					XmlHelper.WriteElementString(doc, element, "imageFile", this.ImageFile);
				}

				// Position, do not serialize if it is the default PostionEffect.Stretch
				if(!XmlHelper.IgnoreDefaultValue(flags, this, "Position"))
				{
					XmlHelper.WriteElementString(doc, element, "position", this.Position.ToString());
				}

				// TransparentColor, do not serialize if it is the default Color.Transparent
				if(!XmlHelper.IgnoreDefaultValue(flags, this, "TransparentColor"))
				{
					XmlHelper.WriteElementColor(doc, element, "transparentColor", this.TransparentColor);
				}

				// GradientStyle, do not serialize if it is the default GradeintStyle.VerticalBottomUp
				if(!XmlHelper.IgnoreDefaultValue(flags, this, "GradientStyle"))
				{
					XmlHelper.WriteElementString(doc, element, "gradientStyle", this.GradientStyle.ToString());
				}

				// GradientStartColor, do not serialize if it is the default of Color.DeepSkyBlue
				if(!XmlHelper.IgnoreDefaultValue(flags, this, "GradientStartColor"))
				{
					XmlHelper.WriteElementColor(doc, element, "gradientStartColor", this.GradientStartColor);
				}

				// GradientEndColor, do not serialize if it is the default of Color.MediumBlue
				if(!XmlHelper.IgnoreDefaultValue(flags, this, "GradientEndColor"))
				{
					XmlHelper.WriteElementColor(doc, element, "gradientEndColor", this.GradientEndColor);
				}

				// TextureImageFile, do not serialize if it is the default of empty string.
				if(!XmlHelper.IgnoreDefaultValue(flags, this, "TextureImageFile"))
				{
					XmlHelper.WriteElementString(doc, element, "textureImageFile", this.TextureImageFile);
				}

				// PatternStyle, do not serialize if it is the default of HatchStyle.BackwardDiagonal
				if(!XmlHelper.IgnoreDefaultValue(flags, this, "PatternStyle"))
				{
					XmlHelper.WriteElementString(doc, element, "patternStyle", this.PatternStyle.ToString());
				}

				// PatternForegroundColor, do not serialize if is the default Color.Black
				if(!XmlHelper.IgnoreDefaultValue(flags, this, "PatternForegroundColor"))
				{
					XmlHelper.WriteElementColor(doc, element, "patternForegroundColor", this.PatternForegroundColor);
				}

				// PatternBackgroundColor, do not serialize it it is the defualt of Color.White
				if(!XmlHelper.IgnoreDefaultValue(flags, this, "PatternBackgroundColor"))
				{
					XmlHelper.WriteElementColor(doc, element, "patternBackgroundColor", this.PatternBackgroundColor);
				}

				// Shade3DAmount, do not serialize if it is the default of 40
				if(!XmlHelper.IgnoreDefaultValue(flags, this, "Shade3DAmount"))
				{
					XmlHelper.WriteElementString(doc, element, "shade3DAmount", this.Shade3DAmount.ToString());
				}

				// The embedded-image settings follow the same default-skipping rule as the
				// properties above.
				if(!XmlHelper.IgnoreDefaultValue(flags, this, "ImageEmbeddedEnabled"))
				{
					XmlHelper.WriteElementString(doc, element, "imageEmbeddedEnabled", this.ImageEmbeddedEnabled.ToString());
				}

				if(!XmlHelper.IgnoreDefaultValue(flags, this, "ImageEmbeddedAssembly"))
				{
					XmlHelper.WriteElementString(doc, element, "imageEmbeddedAssembly", this.ImageEmbeddedAssembly);
				}

				// The effect list builds its own element, which is appended only when
				// WriteProperties returns one.
				XmlElement specialEffectListElement = this.SpecialEffectList.WriteProperties(doc, flags, "specialEffectList");
				if(null != specialEffectListElement)
				{
					element.AppendChild(specialEffectListElement);
				}
			}
			catch(Exception)
			{
			}
		}

		/// <summary>
		/// Populates the object from an XmlNode.
		/// </summary>
		/// <param name="node"></param>
		/// <param name="flags"></param>
		protected override void ReadFromXmlNode(XmlNode node, TemplateFlags flags) 
		{
			//reads in the element* property values of the current background object form a presentation style file.

			try
			{
				// Each element is optional and is applied through the public setter, so range
				// checks, file loading and change events all happen during loading. Enum names are
				// matched case-insensitively.
				if(XmlHelper.DoesElementExist(node, "backgroundType"))
				{
					this.BackgroundType = (BackgroundType) Enum.Parse(typeof(BackgroundType), XmlHelper.ReadElementString(node, "backgroundType"), true);
				}
				if(XmlHelper.DoesElementExist(node, "transparency"))
				{
					// An out-of-range value throws in the setter; the outer catch then ends
					// loading silently, and any later elements are never read.
					this.Transparency = XmlHelper.ReadElementInt(node, "transparency");
				}
				if(XmlHelper.DoesElementExist(node, "color"))
				{
					this.Color = XmlHelper.ReadElementColor(node, "color");
				}
				if(XmlHelper.DoesElementExist(node, "imageFile"))
				{
					// ImageFile is applied before the embedded flag and assembly, and whichever of
					// these three setters runs last performs the embedded-resource load.
					this.ImageFile = XmlHelper.ReadElementString(node, "imageFile");
				}
				if(XmlHelper.DoesElementExist(node, "position"))
				{
					this.Position = (PositionEffect) Enum.Parse(typeof(PositionEffect), XmlHelper.ReadElementString(node, "position"), true);
				}
				if(XmlHelper.DoesElementExist(node, "transparentColor"))
				{
					this.TransparentColor = XmlHelper.ReadElementColor(node, "transparentColor");
				}
				if(XmlHelper.DoesElementExist(node, "gradientStyle"))
				{
					this.GradientStyle = (GradientType) Enum.Parse(typeof(GradientType), XmlHelper.ReadElementString(node, "gradientStyle"), true);
				}
				if(XmlHelper.DoesElementExist(node, "gradientStartColor"))
				{
					this.GradientStartColor = XmlHelper.ReadElementColor(node, "gradientStartColor");
				}
				if(XmlHelper.DoesElementExist(node, "gradientEndColor"))
				{
					this.GradientEndColor = XmlHelper.ReadElementColor(node, "gradientEndColor");
				}
				if(XmlHelper.DoesElementExist(node, "textureImageFile"))
				{
					this.TextureImageFile = XmlHelper.ReadElementString(node, "textureImageFile");
				}
				if(XmlHelper.DoesElementExist(node, "patternStyle"))
				{
					this.PatternStyle = (HatchStyle) Enum.Parse(typeof(HatchStyle), XmlHelper.ReadElementString(node, "patternStyle"), true);
				}
				if(XmlHelper.DoesElementExist(node, "patternForegroundColor"))
				{
					this.PatternForegroundColor = XmlHelper.ReadElementColor(node, "patternForegroundColor");
				}
				if(XmlHelper.DoesElementExist(node, "patternBackgroundColor"))
				{
					this.PatternBackgroundColor = XmlHelper.ReadElementColor(node, "patternBackgroundColor");
				}
				if(XmlHelper.DoesElementExist(node, "shade3DAmount"))
				{
					this.Shade3DAmount = XmlHelper.ReadElementInt(node, "shade3DAmount");
				}

				if(XmlHelper.DoesElementExist(node, "imageEmbeddedEnabled"))
				{
					this.ImageEmbeddedEnabled = XmlHelper.ReadElementBoolean(node, "imageEmbeddedEnabled");
				}

				if(XmlHelper.DoesElementExist(node, "imageEmbeddedAssembly"))
				{
					this.ImageEmbeddedAssembly = XmlHelper.ReadElementString(node, "imageEmbeddedAssembly");
				}

				// The effect list is read last, by the list itself, from its own child node.
				if(XmlHelper.DoesElementExist(node, "specialEffectList"))
				{
					this.SpecialEffectList.ReadProperties(XmlHelper.GetChildNode(node, "specialEffectList"), flags);
				}
			}
			catch(Exception)
			{
			}
		}


		/// <summary>
		/// Parses an XML files stream and does something with the string values.
		/// 
		/// </summary>
		/// <param name="reader"></param>
		/// <param name="flags"></param>
		protected override void SerializeFromElement(XmlTextReader reader, TemplateFlags flags) 
		{
			try
			{
				// ReadElementString consumes elements in sequence, so the names and order must
				// match SerializeToElement exactly. A mismatch or bad value throws, the catch
				// stops reading, and the properties set so far keep their new values.
				this.BackgroundType = (BackgroundType) Enum.Parse(typeof(BackgroundType), reader.ReadElementString("backgroundType"), true);
				this.Transparency = Convert.ToInt32(reader.ReadElementString("transparency"));
				// Color.FromArgb(int) restores the ARGB integer written by ToArgb.
				this.Color = Color.FromArgb(Convert.ToInt32(reader.ReadElementString("color")));
				this.ImageFile = reader.ReadElementString("imageFile");
				this.Position = (PositionEffect) Enum.Parse(typeof(PositionEffect), reader.ReadElementString("position"), true);
				this.TransparentColor = Color.FromArgb(Convert.ToInt32(reader.ReadElementString("transparentColor")));
				this.GradientStyle = (GradientType) Enum.Parse(typeof(GradientType), reader.ReadElementString("gradientStyle"), true);
				this.GradientStartColor = Color.FromArgb(Convert.ToInt32(reader.ReadElementString("gradientStartColor")));
				this.GradientEndColor = Color.FromArgb(Convert.ToInt32(reader.ReadElementString("gradientEndColor")));
				this.TextureImageFile = reader.ReadElementString("textureImageFile");
				this.PatternStyle = (HatchStyle) Enum.Parse(typeof(HatchStyle), reader.ReadElementString("patternStyle"), true);
				this.PatternForegroundColor = Color.FromArgb(Convert.ToInt32(reader.ReadElementString("patternForegroundColor")));
				this.PatternBackgroundColor = Color.FromArgb(Convert.ToInt32(reader.ReadElementString("patternBackgroundColor")));
				this.Shade3DAmount = Convert.ToInt32(reader.ReadElementString("shade3DAmount"));
				this.ImageEmbeddedEnabled = Convert.ToBoolean(reader.ReadElementString("imageEmbeddedEnabled"));
				this.ImageEmbeddedAssembly = reader.ReadElementString("imageEmbeddedAssembly");
			}
			catch(Exception)
			{
			}
		}
		
		
		/// <summary>
		/// Its signature fits a PropertyEventArgs handler, so it can be subscribed to effect change
		/// events; it forwards every such event through FireChangedEvent.
		/// </summary>
		public void SpecialEffectPropertyChangedHandler(object sender, PropertyEventArgs e)
		{
			FireChangedEvent();
		}
	}
}

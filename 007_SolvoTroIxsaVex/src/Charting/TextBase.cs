using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;
using System.Xml;
using System.Web.UI;
using SolvoTro.IxsaVex.Charting;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// TextBase provides a base class for the display of text in the chart. 
	/// Text can be horizontal or vertical with proper alignment.
	/// </summary>
	[System.CLSCompliant(true)]
	[System.ComponentModel.Browsable(true)]
	public class TextBase : VisualChartObject, ITextContainer
	{
		#region Private Members
		/// <summary>
		/// AutoSizeText defaults to true, so a freshly created label refits its font on the first
		/// paint after any text, size or format change.
		/// </summary>
		internal bool propAutoSizeText = true;
		private string propText = "Text";
		private bool verticalText = false;
		private TextPainter propTextFormat = null;
		internal bool noClip = false;
		internal bool autoFormat = true;

		private Region backupClipRegion = null;
		private Matrix oldTransform = null;
		/// <summary>
		/// Set when a refit is requested and cleared once CheckForNewFontSize has built the new
		/// font, so each change costs one measurement at the next paint, not one per property set.
		/// </summary>
		private bool generateNewFontSize = false;	

		#endregion //Private Members


		#region Constructors

		/// <summary>
		/// Default construcotr for the TextBase class.
		/// </summary>
		public TextBase()
		{
			// The painter's change events are routed through PropertyChangedHandler, so font or
			// alignment edits also request a font refit.
			this.propTextFormat = new TextPainter();
			this.propTextFormat.PropertyChangedEvent += new PropertyObject.PropertyChangedEventHandler(this.PropertyChangedHandler);
			this.Size = new System.Drawing.Size(200,40);
			this.generateNewFontSize = false;
		}

		#endregion //Constructors


		#region Public Properties

		/// <summary>
		/// Defines the text to display.
		/// </summary>
		[Category("Text"),DefaultValue("Text")]
		[Browsable(true)]
		[Description("Defines the text to display.")]
		[NotifyParentProperty(true)]
		public virtual string Text
		{
			get { return propText; }
			set 
			{ 				
				if(propText != value)
				{
					propText = value;
					this.FireChangedEvent(this.Rectangle);
					// Only marks the font for refitting; the measuring happens at the next Paint,
					// where a Graphics is available.
					this.AutoSizeFontBasedOnBoundingRect();
				}
			}
		}

		/// <summary>
		/// TextFormat holds the properties of text painting.
		/// </summary>
		[Category("Text")]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		[Description("Expand to see properties text painting properties.")]
		[NotifyParentProperty(true)]
		[ReadOnly(true)]
		[PersistenceMode(PersistenceMode.InnerProperty)]
		public TextPainter TextFormat
		{
			get{ return propTextFormat;}
		}

		/// <summary>
		/// Get's and Sets the vertical attribute, which determines if the text is displayed horizontally or vertically.
		/// </summary>
		[Category("Text"),DefaultValue(false)]
		[Browsable(true)]
		[Description("Set to true to draw the text vertically.")]
		[NotifyParentProperty(true)]
		public bool Vertical
		{
			get { return verticalText; }
			set 
			{ 
				if(verticalText != value)
				{
					verticalText = value;
					this.FireChangedEvent(this.Rectangle);
					this.AutoSizeFontBasedOnBoundingRect();
				}
			}
		}


		/// <summary>
		/// Set to true to turn on auto text sizing.  
		/// </summary>
		[Category("Text")]
		[Browsable(true)]
		[DefaultValue(true)]
		[Description("Turn auto text sizing on and off.")]
		[NotifyParentProperty(true)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
		public bool AutoSizeText 
		{ 
			get {return this.propAutoSizeText;}
			set 
			{
				this.propAutoSizeText = value;
				// Turning auto sizing off also drops a pending refit, so a font the caller sets
				// afterwards is not overwritten at the next paint.
				if(!propAutoSizeText)
					this.generateNewFontSize = false;
			}
		}

		#endregion

		#region Public Methods

		/// <summary>
		/// This method will get called by hosting component and provide 
		/// the chart graphics object for painting (we will need a reference to the chart size, so go ahead
		/// and pass in the Clientrect which is guarenteed to be the chart size.
		/// </summary>
		/// <param name="e"></param>
		public override void Paint(PaintEventArgs e)
		{
			Graphics g = e.Graphics;
			StringFormat stringformat = new StringFormat();

			base.Paint(e);

			if(this.IsVisible)
			{
				//prepare graphics
				this.CheckForNewFontSize(g);
				// CheckForNewFontSize must run before PrepareGraphics because it measures in the
				// untranslated, unclipped state of the Graphics.
				this.PrepareGraphics(g);

				// Coordinates from here on are local to the label, because PrepareGraphics has
				// translated the origin to Location.
				RectangleF rect = new RectangleF(0,0,this.Size.Width, this.Size.Height); 
				float rotateAngle, tmp;
				if(this.TextFormat.RotateAngle != 0)
				{
					//for rotation or vert text...center text to make things easier
					if(autoFormat)
					{
						// With autoFormat on, rotated text is forced to centred alignment,
						// overwriting the user's TextFormat alignment values.
						this.TextFormat.HorizontalAlignment = StringAlignment.Center;
						this.TextFormat.VerticalAlignment = StringAlignment.Center;
					}
					
					rotateAngle = this.TextFormat.RotateAngle;
					rotateAngle %= 360;
					// Normalises the angle into 0..360 so ShouldSwapWidthHeight sees one range;
					// for example -90 % 360 is -90, which becomes 270.
					if(0>rotateAngle) rotateAngle = 360+rotateAngle;
					if( this.ShouldSwapWidthHeight(rotateAngle)) 
					{
						tmp = rect.Width;
						rect.Width = rect.Height; 
						rect.Height = tmp;
						// These are overwritten below from TextFormat, so the alignment that
						// reaches DrawString is the TextFormat one.
						stringformat.Alignment = StringAlignment.Center;
						stringformat.LineAlignment = StringAlignment.Center;
					}

					// Rotates about the centre of the box and then moves the origin to the corner
					// of the possibly swapped rectangle, so a 40x200 layout box rotated 90 degrees
					// lands centred over a 200x40 label.
					g.TranslateTransform((Size.Width /2),(Size.Height / 2));
					g.RotateTransform(rotateAngle);
					g.TranslateTransform(-rect.Width /2, -rect.Height/2);
				}
				if(this.verticalText)
				{
					if(this.autoFormat)
						this.TextFormat.HorizontalAlignment = StringAlignment.Center;
					// A one-pixel wide rectangle at the horizontal centre makes GDI+ wrap every
					// character onto its own line; NoClip lets the glyphs spill past that width.
					rect = new RectangleF(Size.Width/2,0,1,this.Size.Height);
					stringformat.FormatFlags = StringFormatFlags.NoClip;
				}
				
				stringformat.Alignment = this.TextFormat.HorizontalAlignment;
				stringformat.LineAlignment = this.TextFormat.VerticalAlignment;
				if (this.TextFormat.DrawShadow)
				{
					// The shadow is drawn first so the text is painted on top of it.
					DrawShadowText(g,this.propText,this.TextFormat.Font,this.TextFormat.Color,rect,stringformat);
				}
				// TextTransparency is a percentage; 0 gives alpha 255 and 100 gives alpha 0, for
				// example 25 gives 75 * 255 / 100 = 191.
				Color textColor = Color.FromArgb((100 - TextFormat.TextTransparency) * 255 / 100, (int)TextFormat.Color.R, (int)TextFormat.Color.G, (int)TextFormat.Color.B);
				if (this.noClip)
					stringformat.FormatFlags = StringFormatFlags.NoClip;
				using(Brush textBrush = new SolidBrush(textColor))
					g.DrawString(this.propText, this.TextFormat.Font, textBrush,rect,stringformat);
				// Restores the transform and clip saved by PrepareGraphics, undoing the rotation
				// as well, since that was applied on top of the saved transform.
				this.RestoreGraphics(g);
			
			}

			
		}

		#endregion //Public Methods


		#region Private Methods

		/// <summary>
		/// Save off the transform
		/// </summary>
		/// <param name="g"></param>
		private void PrepareGraphics(Graphics g)
		{
			g.TextRenderingHint = this.TextFormat.TextRenderingMode;
			RectangleF rect = new RectangleF(this.Location.X, this.Location.Y ,this.Size.Width, this.Size.Height); 
			// The clip and transform are kept in fields, so one TextBase must not be painted on
			// two Graphics at once.
			this.backupClipRegion = g.Clip;
			if (!this.noClip)
				g.SetClip(rect,CombineMode.Intersect);
			this.oldTransform = g.Transform;
			g.TranslateTransform(this.Location.X, this.Location.Y);
		}
		
		/// <summary>
		/// Restore the transfrom
		/// </summary>
		/// <param name="g"></param>
		private void RestoreGraphics(Graphics g)
		{
			g.Transform = this.oldTransform;
			g.Clip = this.backupClipRegion;
		}

		/// <summary>
		/// Draw shadow behined given text
		/// </summary>
		private void DrawShadowText(Graphics g,string propText, Font font, Color textColor,RectangleF rect, StringFormat format)
		{
			// The shadow offset grows one pixel per 12 points of font size, for example 1 + 24/12
			// = 3 pixels for a 24-point font.
			int shadowX = 1 + (int)(font.SizeInPoints/12);
			int shadowY = 1 + (int)(font.SizeInPoints/12);
			int shadowTransparency = 80;

			textColor = Color.Black;
			// The shadow is always black at 80 percent transparency, alpha (100 - 80) * 255 / 100
			// = 51, regardless of the colour passed in.
			Color color = Color.FromArgb((100 - shadowTransparency) * 255 / 100, (int)textColor.R, (int)textColor.G, (int)textColor.B);

			using(Brush shadowTextBrush = new SolidBrush(color))
			{
				rect = new RectangleF(rect.Location.X + shadowX,rect.Location.Y + shadowY,rect.Size.Width,rect.Size.Height);
				g.DrawString(propText, font, shadowTextBrush,rect,format);
			}
		}

		#endregion // Private Methods


		#region Overrides

		/// <summary>
		/// Returns string value of text.
		/// </summary>
		/// <returns></returns>
		public override string ToString()
		{
			string str = Text;
			return str;
		}

		#region Backwards Compatibility
		/// <summary>
		/// Serialize by BSF component
		/// </summary>
		/// <param name="writer">A write to gsc template.</param>
		/// <param name="flags">Indicates which properties to generate.</param>
		protected override void SerializeToElement(XmlTextWriter writer, TemplateFlags flags)
		{
			try
			{
				// Elements are written in a fixed order, text, vertical, textFormat, which
				// SerializeFromElement reads back in the same order.
				base.SerializeToElement(writer, flags);
				writer.WriteElementString("text",this.Text);
				writer.WriteElementString("vertical", this.Vertical.ToString());
				this.TextFormat.SerializeToTemplate(writer,flags,"textFormat");
			}
			catch(Exception)
			{
				// Failures are only asserted in debug builds; in release a partial template
				// element is written silently.
				Debug.Assert(false);
			}
		}

		/// <summary>
		/// Serialize by BSF component
		/// </summary>
		/// <param name="reader">A writer that holds a gsc template.</param>
		/// <param name="flags">Indicates which properties to read.</param>
		protected override void SerializeFromElement(XmlTextReader reader, TemplateFlags flags)
		{
			try
			{
				base.SerializeFromElement(reader, flags);
				// ReadElementString expects the elements in the order SerializeToElement wrote
				// them; a different order throws and is swallowed below.
				this.Text = reader.ReadElementString("text");

				this.Vertical = Convert.ToBoolean(reader.ReadElementString("vertical"));

				this.TextFormat.SerializeFromTemplate(reader,flags, "textFormat");
			}
			catch(Exception)
			{
				Debug.Assert(false);
			}
		}
		#endregion 

		/// <summary>
		/// Read TextBase properties from an XML Node
		/// </summary>
		/// <param name="node"></param>
		/// <param name="flags"></param>
		protected override void ReadFromXmlNode(XmlNode node, TemplateFlags flags)
		{
			
		}

		/// <summary>
		/// Write TextBase properties to XML node
		/// </summary>
		/// <param name="doc"></param>
		/// <param name="flags"></param>
		/// <param name="element"></param>		
		protected override void WriteToXmlNode(XmlDocument doc, TemplateFlags flags, XmlElement element)
		{
		}

		/// <summary>
		/// Write TextBase properties to XML node
		/// </summary>
		/// <param name="doc"></param>
		/// <param name="flags"></param>
		/// <param name="element"></param>
		/// <param name="ignoreSize"></param>
		/// <param name="ignoreLocation"></param>
		protected override void WriteToXmlNodeWithIgnore(XmlDocument doc, TemplateFlags flags, XmlElement element, bool ignoreSize, bool ignoreLocation)
		{
			try
			{
				base.WriteToXmlNodeWithIgnore(doc, flags, element, ignoreSize, ignoreLocation);


				// Values equal to the property's DefaultValue may be skipped depending on flags,
				// so readers must keep the defaults when an element is absent.
				if(!XmlHelper.IgnoreDefaultValue(flags, this, "Text"))
					XmlHelper.WriteElementString(doc, element, "text", this.Text);

				if(!XmlHelper.IgnoreDefaultValue(flags, this, "Vertical"))
					XmlHelper.WriteElementString(doc, element, "vertical",this.Vertical.ToString());

				if(!XmlHelper.IgnoreDefaultValue(flags, this, "AutoSizeText"))
					XmlHelper.WriteElementString(doc, element, "autoSizeText", this.AutoSizeText.ToString());

				XmlNode textFormatNode = this.TextFormat.WriteProperties(doc, flags, "textFormat");
				if(textFormatNode != null)
					element.AppendChild(textFormatNode);
			}
			catch(Exception)
			{
				Debug.Assert(false);
			}

		}

		/// <summary>
		/// Read TextBase properties from XML node
		/// </summary>
		/// <param name="node"></param>
		/// <param name="flags"></param>
		/// <param name="ignoreSize"></param>
		/// <param name="ignoreLocation"></param>
		protected override void ReadFromXmlNodeWithIgnore(XmlNode node, TemplateFlags flags, bool ignoreSize, bool ignoreLocation)
		{
			try
			{
				base.ReadFromXmlNodeWithIgnore (node, flags, ignoreSize, ignoreLocation);

				if(XmlHelper.DoesElementExist(node,"text"))
				{
					this.Text = XmlHelper.ReadElementString(node, "text");
				}
				if(XmlHelper.DoesElementExist(node,"vertical"))
				{
					this.Vertical = XmlHelper.ReadElementBoolean(node, "vertical");
				}
				if(XmlHelper.DoesElementExist(node,"textFormat"))
					this.TextFormat.ReadProperties(XmlHelper.GetChildNode(node,"textFormat"), flags);
				if(XmlHelper.DoesElementExist(node,"autoSizeText"))
				{
					// Read after textFormat so the final AutoSizeFontBasedOnBoundingRect call sees
					// the stored AutoSizeText setting.
					this.AutoSizeText = XmlHelper.ReadElementBoolean(node, "autoSizeText");
				}
				

				// Requests one refit after all properties are loaded, so the font fits the loaded
				// size even if no element triggered one.
				this.AutoSizeFontBasedOnBoundingRect();
			}
			catch(Exception)
			{
				Debug.Assert(false);
			}
		}

		/// <summary>
		/// Called just after curren tbounding rect has been updated
		/// </summary>
		protected override void PostHandleSizeChanged()
		{
			this.AutoSizeFontBasedOnBoundingRect();
		}
		#endregion

		#region AutoSize Code
		/// <summary>
		/// Auto Sizes the font to fit with the current bounding rect
		/// </summary>
		public void AutoSizeFontBasedOnBoundingRect()
		{
			if(this.AutoSizeText) generateNewFontSize = true;
		}

		/// <summary>
		/// Protected function to static out point size before draw
		/// </summary>
		/// <param name="g"></param>
		protected void CheckForNewFontSize(Graphics g)
		{
			if(generateNewFontSize)
			{
				// With empty or null text the request stays pending and is retried on the next
				// paint.
				if(this.propText == null || this.propText.Length ==0)
				{
					return;
				}
				Rectangle boundingrect = this.Rectangle;
				// Uses the raw RotateAngle, not the 0..360 value Paint computes, so negative
				// angles are passed to ShouldSwapWidthHeight unnormalised.
				if(this.ShouldSwapWidthHeight(this.TextFormat.RotateAngle))
				{
					int tmp = boundingrect.Width;
					boundingrect.Width = boundingrect.Height;
					boundingrect.Height=tmp;
				}
				float size = GenerateFontSizeForRect(g,boundingrect,this.TextFormat.Font, this.Text);
				// The new Font is built from the old one's properties before the old one is disposed.
				Font oldFont = this.TextFormat.Font;
				this.TextFormat.Font = new Font(oldFont.FontFamily, size, oldFont.Style, GraphicsUnit.Pixel, oldFont.GdiCharSet, oldFont.GdiVerticalFont);
				oldFont.Dispose();
				generateNewFontSize = false;
			}
		}
		#endregion

		protected override void PropertyChangedHandler(object sender, PropertyEventArgs e)
		{
			// Any change reported by the text painter or a base property requests a refit before
			// listeners are notified.
			this.AutoSizeFontBasedOnBoundingRect();
			base.PropertyChangedHandler (sender, e);
		}
	}
}

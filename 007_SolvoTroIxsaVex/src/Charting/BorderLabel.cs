using System;
using System.ComponentModel;
using System.Windows.Forms;
using System.Web;
using System.Web.UI;
using System.Xml;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// Called by the BorderLabelEditor, this class stores information about the different 
	/// border labels that are shown on a plot.
	/// </summary>
	[CLSCompliant(true)]
	[TypeConverter(typeof(BorderLabelConverter))]
	[System.ComponentModel.Description("Expand to see the BorderLabel Options")]
	[System.ComponentModel.Browsable(true)]
	public class BorderLabel : PropertyObject, ITextContainer
	{	
		#region Data Fields for border labels
		internal string propName = "";
		string propText = "Label";
		TextPainterLabel propTextFormat = new TextPainterLabel();
		RelativeLocation propRelativeLocation = RelativeLocation.TopMiddle;
		/// <summary>
		/// Default offsets of 5 pixels keep labels off the very edge.
		/// </summary>
		int propOffsetTopBottom = 5;
		int propOffsetLeftRight = 5;
		bool propIsVisible = true;
		bool propFlipText = false;
		protected VisualChartObject propVisualChartObject = null;
		#endregion
		#region Properties (propertyJumpUI)
		
		/// <summary>
		/// Gets and sets the name of the Annotation.
		/// </summary>
		[System.ComponentModel.DefaultValue("")]
		[System.ComponentModel.Browsable(true)]
		[System.ComponentModel.NotifyParentProperty(true)]
		[System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
		[System.ComponentModel.Category("Data")]
		[System.ComponentModel.Description("Sets and gets the name of the annotation.")]
		public string Name 
		{
			get { return this.propName; }
			set { this.propName = value; }
		}
		/// <summary>
		/// Gets and sets the annotation's text.  The string placed here will appear on the image as specified.
		/// </summary>
		[System.ComponentModel.DefaultValue("Label")]
		[System.ComponentModel.Browsable(true)]
		[System.ComponentModel.NotifyParentProperty(true)]
		[System.ComponentModel.Category("Text")]
		[System.ComponentModel.Description("Defines the text to display.")]
		public virtual string Text 
		{
			get { return this.propText; }
			set 
			{ 
				// An event fires only when the text actually changes.
				if (this.propText != value)
				{
					this.propText = value;
					FireChangedEvent ();
				}
			}
		}

		/// <summary>
		/// Gets and sets the textFormat property of the Annotation, which determines the grammar of the 
		/// annotation through the textFormat property of an annotation.
		/// </summary>
		[System.Web.UI.PersistenceMode(PersistenceMode.InnerProperty)]
		[System.ComponentModel.ReadOnly(true)]
		[System.ComponentModel.NotifyParentProperty(true)]
		[System.ComponentModel.Category("Text")]
		[System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		[System.ComponentModel.Description("Expand to see properties text painting properties.")]
		public TextPainter TextFormat 
		{
			get  { return this.propTextFormat;}
		}

		/// <summary>
		/// Gets and sets the relative location of the label.
		/// </summary>
		[System.ComponentModel.NotifyParentProperty(true)]
		[System.ComponentModel.DefaultValue(RelativeLocation.TopMiddle)]
		[System.ComponentModel.Category("Layout")]
		[System.ComponentModel.Browsable(true)]
		[System.ComponentModel.Description("Gets and sets the relative location of the label.")]
		public RelativeLocation RelativeLocation 
		{
			get 
			{ 
				return this.propRelativeLocation; 
			}	
			set 
			{ 
				// Unlike Text, this and the following setters fire even when the value is
				// unchanged.
				this.propRelativeLocation = value;
				this.FireChangedEvent(); 
			}
		}

		/// <summary>
		/// Gets and sets the offset of the top or bottom relative to a label specified
		/// at the top, middle or bottom.
		/// </summary>
		[System.ComponentModel.NotifyParentProperty(true)]
		[System.ComponentModel.DefaultValue(5)]
		[System.ComponentModel.Category("Text")]
		[System.ComponentModel.Browsable(true)]
		[System.ComponentModel.Description("Gets and sets the top/bottom offset.")]
		public int OffsetTopBottom
		{
			get { return this.propOffsetTopBottom; }
			set { this.propOffsetTopBottom = value;
				this.FireChangedEvent(); }
		}

		/// <summary>
		/// Gets and sets the offset of the left,right relative to a label specified
		/// at the left, middle or right.
		/// </summary>
		[System.ComponentModel.NotifyParentProperty(true)]
		[System.ComponentModel.DefaultValue(5)]
		[System.ComponentModel.Category("Layout")]
		[System.ComponentModel.Browsable(true)]
		[System.ComponentModel.Description("Gets and sets the left/right offset.")]
		public int OffsetLeftRight
		{
			get { return this.propOffsetLeftRight; }
			set { this.propOffsetLeftRight = value;
				this.FireChangedEvent(); }
		}

		/// <summary>
		/// Specifies whether the label is visible or not.
		/// </summary>
		[System.ComponentModel.NotifyParentProperty(true)]
		[System.ComponentModel.DefaultValue(true)]
		[System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
		[System.ComponentModel.Category("Layout")]
		[System.ComponentModel.Browsable(true)]
		[System.ComponentModel.Description("Specifies whether the label is visible or not.")]
		public bool IsVisible
		{
			get { return this.propIsVisible; }
			set { this.propIsVisible = value;
				this.FireChangedEvent(); }
		}

		/// <summary>
		/// Specifies whether the text should be flip 180 degrees.
		/// </summary>
		[System.ComponentModel.NotifyParentProperty(true)]
		[System.ComponentModel.DefaultValue(false)]
		[System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
		[System.ComponentModel.Category("Layout")]
		[System.ComponentModel.Browsable(true)]
		[System.ComponentModel.Description("Specifies whether the text should be flip 180 degrees.")]
		public bool FlipText
		{
			get { return this.propFlipText; }
			set { this.propFlipText = value;
				this.FireChangedEvent(); }
		}

		/// <summary>
		/// The chart object to which the border-labels are associated.  This is done
		/// so that the BorderLabel can get the size of it's parent.
		/// </summary>
		[System.ComponentModel.Browsable(false)]
		[System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public VisualChartObject VisualChartObject
		{
			get  { return this.propVisualChartObject; }
			set  { this.propVisualChartObject = value;
				this.FireChangedEvent(); }
		}
		#endregion

		#region Constructors
		/// <summary>
		/// Constructor for the BorderLabel class.  Border class is null (has a null class name) when
		/// constructed with this constructor.
		/// </summary>
		public BorderLabel()
		{
			// Forwards changes in the text format as this label's own change events.
			this.propTextFormat.PropertyChangedEvent += new PropertyObject.PropertyChangedEventHandler(this.PropertyChangedHandler);
		}

		/// <summary>
		/// This constructor lets you specify a name for the BolderLabel class.
		/// </summary>
		/// <param name="labelName">Name of the BorderLabel object.</param>
		public BorderLabel(string labelName)
		{
			this.Name = labelName;
			this.propTextFormat.PropertyChangedEvent += new PropertyObject.PropertyChangedEventHandler(this.PropertyChangedHandler);
		}

		internal void PropertyChangedHandler(Object sender, PropertyEventArgs e)
		{
			FirePropertyChangedEvent(e);
		}

		
		/// <summary>
		/// Draws the Border Label to the image.
		/// </summary>
		/// <param name="e">Paint event arguments.</param>
		 public virtual void Paint(PaintEventArgs e)
		{
			try
			{
				// Hidden labels and null or empty text are not drawn.
				if (this.IsVisible && this.Text != null && this.Text.Length > 0)
				{
					System.Drawing.PointF pt = GetLabelPoint();

					this.propTextFormat.DrawString(e, this.propText, pt);
				}
			}
			catch (Exception)
			{
			}
		}

		private System.Drawing.PointF GetLabelPoint()
		{
			System.Drawing.PointF pt = new System.Drawing.PointF(0, 0);

			// VisualChartObject must be set; this read sits outside the try below and throws when
			// it is null.
			System.Drawing.Size s = this.VisualChartObject.Size;

			try
			{
				// Top and Bottom places use OffsetTopBottom for y and OffsetLeftRight for x; the
				// Left and Right places swap them so both offsets stay measured along and across
				// the edge.
				switch (this.propRelativeLocation)
				{
					case RelativeLocation.BottomLeft: 
						// Example: size 400x300 with offsets 5 and 5 gives the point (5, 295).
						pt = new System.Drawing.PointF(this.propOffsetLeftRight, s.Height - this.propOffsetTopBottom);
						if (this.propFlipText == true)
						{
							this.propTextFormat.AutoSetAlignment(TextPainter.LabelPosition.TopRight, 180);
						}
						else
						{
							this.propTextFormat.AutoSetAlignment(TextPainter.LabelPosition.TopRight, 0);
						}
						break;
					case RelativeLocation.BottomMiddle: 
						// s.Width / 2 is integer division, so an odd width of 401 gives 200.
						pt = new System.Drawing.PointF(s.Width / 2, s.Height - this.propOffsetTopBottom);
						if (this.propFlipText == true)
						{
							this.propTextFormat.AutoSetAlignment(TextPainter.LabelPosition.Top, 180);
						}
						else
						{
							this.propTextFormat.AutoSetAlignment(TextPainter.LabelPosition.Top, 0);
						}
						break;
					case RelativeLocation.BottomRight: 
						pt = new System.Drawing.PointF(s.Width - this.propOffsetLeftRight, s.Height - this.propOffsetTopBottom);
						if (this.propFlipText == true)
						{
							this.propTextFormat.AutoSetAlignment(TextPainter.LabelPosition.TopLeft, 180);
						}
						else
						{
							this.propTextFormat.AutoSetAlignment(TextPainter.LabelPosition.TopLeft, 0);
						}
						break;
					case RelativeLocation.TopLeft: 
						pt = new System.Drawing.PointF(this.propOffsetLeftRight, this.propOffsetTopBottom);
						if (this.propFlipText == true)
						{
							this.propTextFormat.AutoSetAlignment(TextPainter.LabelPosition.BottomRight, 180);
						}
						else
						{
							this.propTextFormat.AutoSetAlignment(TextPainter.LabelPosition.BottomRight, 0);
						}
						break;
					case RelativeLocation.TopMiddle: 
						pt = new System.Drawing.PointF(s.Width / 2, this.propOffsetTopBottom);
						if (this.propFlipText == true)
						{
							this.propTextFormat.AutoSetAlignment(TextPainter.LabelPosition.Bottom, 180);
						}
						else
						{
							this.propTextFormat.AutoSetAlignment(TextPainter.LabelPosition.Bottom, 0);
						}
						break;
					case RelativeLocation.TopRight:
						pt = new System.Drawing.PointF(s.Width - this.propOffsetLeftRight, this.propOffsetTopBottom);
						if (this.propFlipText == true)
						{
							this.propTextFormat.AutoSetAlignment(TextPainter.LabelPosition.BottomLeft, 180);
						}
						else
						{
							this.propTextFormat.AutoSetAlignment(TextPainter.LabelPosition.BottomLeft, 0);
						}
						break;
					case RelativeLocation.LeftBottom: 
						// Side labels read 270 degrees normally and 90 when flipped; the right
						// side uses the opposite pair.
						pt = new System.Drawing.PointF(this.propOffsetTopBottom, s.Height - this.propOffsetLeftRight);
						if (this.propFlipText == true)
						{
							this.propTextFormat.AutoSetAlignment(TextPainter.LabelPosition.TopRight, 90);
						}
						else
						{
							this.propTextFormat.AutoSetAlignment(TextPainter.LabelPosition.TopRight, 270);
						}
						break;
					case RelativeLocation.LeftMiddle: 
						pt = new System.Drawing.PointF(this.propOffsetTopBottom, s.Height / 2);
						if (this.propFlipText == true)
						{
							this.propTextFormat.AutoSetAlignment(TextPainter.LabelPosition.Right, 90);
						}
						else
						{
							this.propTextFormat.AutoSetAlignment(TextPainter.LabelPosition.Right, 270);
						}
						break;
					case RelativeLocation.LeftTop:
						pt = new System.Drawing.PointF(this.propOffsetTopBottom, this.propOffsetLeftRight);
						if (this.propFlipText == true)
						{
							this.propTextFormat.AutoSetAlignment(TextPainter.LabelPosition.BottomRight, 90);
						}
						else
						{
							this.propTextFormat.AutoSetAlignment(TextPainter.LabelPosition.BottomRight, 270);
						}
						break;
					case RelativeLocation.RightBottom:
						pt = new System.Drawing.PointF(s.Width - this.propOffsetTopBottom, s.Height - this.propOffsetLeftRight);
						if (this.propFlipText == true)
						{
							this.propTextFormat.AutoSetAlignment(TextPainter.LabelPosition.TopLeft, 270);
						}
						else
						{
							this.propTextFormat.AutoSetAlignment(TextPainter.LabelPosition.TopLeft, 90);
						}
						break;
					case RelativeLocation.RightMiddle: 
						pt = new System.Drawing.PointF(s.Width - this.propOffsetTopBottom, s.Height / 2);
						if (this.propFlipText == true)
						{
							this.propTextFormat.AutoSetAlignment(TextPainter.LabelPosition.Left, 270);
						}
						else
						{
							this.propTextFormat.AutoSetAlignment(TextPainter.LabelPosition.Left, 90);
						}
						break;
					case RelativeLocation.RightTop:
						pt = new System.Drawing.PointF(s.Width - this.propOffsetTopBottom, this.propOffsetLeftRight);
						if (this.propFlipText == true)
						{
							this.propTextFormat.AutoSetAlignment(TextPainter.LabelPosition.BottomLeft, 270);
						}
						else
						{
							this.propTextFormat.AutoSetAlignment(TextPainter.LabelPosition.BottomLeft, 90);
						}
						break;
				}
			}
			catch (Exception)
			{
			}
			// An unlisted location leaves the point at (0, 0) with the alignment unchanged.
			return pt;

		}
		#endregion	
		#region Template (i.e. xml serialization) Handling Code

		/// <summary>
		/// This method calls the WriteProperties of the underlying class to write the 
		/// non-default properties of the class to a node.
		/// </summary>
		/// <param name="doc">The XML document to write to.</param>
		/// <param name="flags">The TeamplteFlags - Which props/attributes to serialize.</param>
		/// <param name="element">The xml element to write to.</param>
		protected override void WriteToXmlNode(System.Xml.XmlDocument doc, TemplateFlags flags, System.Xml.XmlElement element)
		{
			// only serialize these values if they have changed.

			try
			{
		
				// Each property is written only when the flags and its default value call for it.
				if (XmlHelper.IgnoreDefaultValue(flags, this, "Name") == false)
				{
					XmlHelper.WriteElementString(doc, element, "name", this.Name.ToString());
				}
				if (XmlHelper.IgnoreDefaultValue(flags, this, "Text") == false)
				{
					XmlHelper.WriteElementString(doc, element, "text", this.Text);
				}
				if (XmlHelper.IgnoreDefaultValue(flags, this, "RelativeLocation") == false)
				{
					XmlHelper.WriteElementString(doc, element, "relativeLocation", this.RelativeLocation.ToString());
				}
				if (XmlHelper.IgnoreDefaultValue(flags, this, "OffsetTopBottom") == false)
				{
					XmlHelper.WriteElementString(doc, element, "offsetTopBottom", this.OffsetTopBottom.ToString());
				}
				if (XmlHelper.IgnoreDefaultValue(flags, this, "OffsetLeftRight") == false)
				{
					XmlHelper.WriteElementString(doc, element, "offsetLeftRight", this.OffsetLeftRight.ToString());
				}
				if (XmlHelper.IgnoreDefaultValue(flags, this, "IsVisible") == false)
				{
					XmlHelper.WriteElementString(doc, element, "isVisible", this.IsVisible.ToString());
				}
				if (XmlHelper.IgnoreDefaultValue(flags, this, "FlipText") == false)
				{
					XmlHelper.WriteElementString(doc, element, "flipText", this.FlipText.ToString());
				}

				// The text format always gets the chance to write, and adds nothing when it
				// returns null.
				System.Xml.XmlNode node = this.TextFormat.WriteProperties(doc, flags, "textFormat");
				if (node != null)
				{
					element.AppendChild(node);
				}
			}
			catch (Exception)
			{
			}
		}

		/// <summary>
		/// This method reads from an xml node.
		/// </summary>
		/// <param name="node">The node to read from.</param>
		/// <param name="flags">The TemplateFlags indicates which attributes/properties to read.</param>
		protected override void ReadFromXmlNode(XmlNode node, TemplateFlags flags)
		{

			try
			{

				if (XmlHelper.DoesElementExist(node, "relativeLocation"))
				{
					// Location names are matched ignoring case; an unknown name throws and skips
					// every later property.
					this.RelativeLocation =  (RelativeLocation) Enum.Parse(typeof(RelativeLocation), XmlHelper.ReadElementString(node, "relativeLocation"), true);
				}

				if (XmlHelper.DoesElementExist(node, "name"))
				{
					this.Name = XmlHelper.ReadElementString (node, "name");
				}

				if (XmlHelper.DoesElementExist(node, "text"))
				{
					this.Text = XmlHelper.ReadElementString (node, "text");
				}

				if (XmlHelper.DoesElementExist(node, "offsetTopBottom"))
				{
					this.OffsetTopBottom = XmlHelper.ReadElementInt (node, "offsetTopBottom");
				}

				if (XmlHelper.DoesElementExist(node, "offsetLeftRight"))
				{
					this.OffsetLeftRight = XmlHelper.ReadElementInt (node, "offsetLeftRight");
				}

				if (XmlHelper.DoesElementExist(node, "isVisible"))
				{
					this.IsVisible = XmlHelper.ReadElementBoolean (node, "isVisible");
				}

				if (XmlHelper.DoesElementExist(node, "flipText"))
				{
					this.FlipText = XmlHelper.ReadElementBoolean (node, "flipText");
				}

				if (XmlHelper.DoesElementExist(node, "textFormat"))
				{
					// Text format is read into the existing object, keeping its change wiring
					// intact.
					this.TextFormat.ReadProperties(XmlHelper.GetChildNode(node, "textFormat"), flags);
				}


			}
			catch (Exception)
			{
			}
		}
		#endregion
	}
}

using System;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Design;
using System.Windows.Forms;
using System.Web.UI;
using System.Xml;

namespace SolvoTro.IxsaVex.Charting
{
#region Symbol
    /// <summary>
	/// Represents a symbol object.
	/// </summary>
	[Browsable(true), TypeConverter(typeof(SymbolConverter)),  
    Description("Expand to see Symbol properties."), 
	CLSCompliant(true)]  

	public partial class Symbol : PropertyObject
	{
		#region Fields
		
        /// <summary>
        /// Outline and background fields are never assigned in the code shown here, yet painting,
        /// serialization and the finalizer dereference them.
        /// </summary>
        internal Line           propOutline;
        internal bool           propOutlineEnabled;

        internal RectangleF     boundingRect;
        internal PointF         propCenterLocation;
        internal Background     propBackground;
        internal SymbolType     propSymbolType;  
        internal SymbolShape    propSymbolShape;   
        internal SymbolPattern  propSymbolPattern; 
        internal int            propSymbolSize;
        internal int            propPatternLineThickness;
        internal Color          propPatternLineColor;

        #endregion	// Fields
        
	    #region Properties
        ///<summary>
	    /// Gets a <see cref="SolvoTro.IxsaVex.Charting.Background"/> that represents the content and appearance of
        /// the <see cref="Symbol"/>.
        ///</summary>
        [Browsable(true), ReadOnly(true), DesignerSerializationVisibility(DesignerSerializationVisibility.Content), 
        Description("Expand to see background properties used to fill shape type symbols."), Category( "Background" ),
        NotifyParentProperty(true), PersistenceMode(PersistenceMode.InnerProperty)]
        public Background Background
        { 
            get { return propBackground; }
            
        }

        ///<summary>
		/// Gets a <see cref="SolvoTro.IxsaVex.Charting.Line"></see> that represents the appearance
		/// of the outline around the symbol.
		/// </summary>
		[Browsable(true), ReadOnly(true), DesignerSerializationVisibility(DesignerSerializationVisibility.Content),
        Description("Expand to see Line properties."), NotifyParentProperty(true), PersistenceMode(PersistenceMode.InnerProperty)]
		public Line Outline
		{
			get { return propOutline; }
		}

        ///<summary>
		/// Gets/Sets whether or not to draw an border outline around the symbols.
		/// </summary>
		[Browsable(true), Description("Set to true to enable outlines to draw around symbols."), 
        NotifyParentProperty(true), DefaultValue(true)]
		public bool OutlineEnabled
		{
            get { return this.propOutlineEnabled;}
            set
			{
                this.propOutlineEnabled = value;
                FireChangedEvent();
			}
		}

        ///<summary>
		/// Specifes the <see cref="SolvoTro.IxsaVex.Charting.SymbolType"></see> to be drawn.
		/// </summary>
		[Category( "Type" ), Browsable(true),DefaultValue(SymbolType.Shape), 
        NotifyParentProperty(true), Description("Specify the symbol type.")]
		public SymbolType Type
        {
			get { return propSymbolType; }
            set
			{
                this.propSymbolType = value;
                FireChangedEvent();
			}
		}
        
        ///<summary>
		/// Specifes the <see cref="SolvoTro.IxsaVex.Charting.SymbolShape"></see> to be drawn.
		/// </summary>
		[Category( "Shape" ), Browsable(true), DefaultValue(SymbolShape.Square), 
        NotifyParentProperty(true), Description("If the symbol is a shape type this property specifies the exact shape.")]
		public SymbolShape Shape
        {
			get { return propSymbolShape; }
            set
			{
                this.propSymbolShape = value;
                FireChangedEvent();
			}
		}

		///<summary>
		/// Specifes the <see cref="SolvoTro.IxsaVex.Charting.SymbolPattern"></see> to be drawn.
		/// </summary>
		[Category( "Pattern" ), Browsable(true),DefaultValue(SymbolPattern.PlusSign), 
        NotifyParentProperty(true), Description("If the symbol is a pattern type this property specifies the exact pattern.")]
		public SymbolPattern Pattern
        {
			get { return propSymbolPattern; }
            set
			{
                this.propSymbolPattern = value;
                FireChangedEvent();
			}
		}

		///<summary>
		/// Specifes the size of the <see cref="Symbol"></see>.
		/// </summary>
		[Category( "Size" ), Browsable(true), DefaultValue(8), 
        NotifyParentProperty(true), Description("Defines the symbols width and height.")]
		public int Size
        {
			get { return propSymbolSize; }
            set
			{
                this.propSymbolSize = value;
                RecalcBoundingRect();
                FireChangedEvent();
			}
		}

		///<summary>
		/// Specifes the line thickness of the pattern symbol.
		/// </summary>
		[Category( "Thickness" ), Browsable(true), DefaultValue(1), 
        NotifyParentProperty(true), Description("Defines the line thickness of the pattern Symbol.")]
		public int LineThickness
        {
			get { return propPatternLineThickness; }
            set
			{
                this.propPatternLineThickness = value;
                FireChangedEvent();
			}
		}

        ///<summary>
		/// Specifes the <see cref="System.Drawing.Color"></see> of the pattern symbol's lines.
		/// </summary>
		[Category( "Color" ), Browsable(true), 
        NotifyParentProperty(true), Description("Defines the line color of the pattern Symbol.")]
		public Color PatternColor
        {
			get { return propPatternLineColor; }
            set
			{
                this.propPatternLineColor = value;
                FireChangedEvent();
			}
		}     
	
        /// <summary>
        /// Indicates whether the pattern color differs from its default.
        /// </summary>
        private bool ShouldSerializePatternColor()
        {
            // Together with ResetPatternColor this makes black the designer default for
            // PatternColor, in place of a DefaultValue attribute.
            return this.propPatternLineColor != Color.Black;
        }

        private void ResetPatternColor()
        {
            this.propPatternLineColor = Color.Black;
            FireChangedEvent();
        }

        /// <summary>
        /// These attributes belong to Center below; the doc comment between them does not change
        /// that.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), 
        Browsable(false)]
        
        /// <summary>
		/// Gets and sets the center Point%. Used to paint the symbol.
		/// </summary>
		public PointF Center
        { 
            // Setting Center moves boundingRect but raises no change event, unlike the other
            // setters.
            get { return this.propCenterLocation; }
            set
			{
                this.propCenterLocation = value;
                RecalcBoundingRect();
			}
		}
		#endregion  //Properties
		
		#region Constructors
		///<summary>
		/// Symbol object destructor.
		/// </summary>
		~Symbol ()
		{
            // The background was expected to be wired to PropertyChanged and the outline to
            // PropertyChangedHandler; each unsubscribe must name the same method used when
            // subscribing or it removes nothing.
            if (propBackground != null) propBackground.PropertyChangedEvent -= new PropertyChangedEventHandler (this.PropertyChanged);
            if (propOutline != null) propOutline.PropertyChangedEvent -= new PropertyChangedEventHandler (this.PropertyChangedHandler);
		}
		#endregion //Constructors
        
        #region EventHandler Methods
        private void PropertyChanged(object sender, PropertyEventArgs e)
        {
            FirePropertyChangedEvent(e);
        }    
        #endregion EventHandler Methods

        #region Methods
		///<summary>
		/// Recalculates the bounding rectangle of this symbol.
		/// Called whenever the symbol size or center point changes.
		/// </summary>
		protected void RecalcBoundingRect()
		{
			// Recalc Bounds from our Center
            SizeF symbolSize = new SizeF(propSymbolSize, propSymbolSize);
            // Example: size 8 with center (20,30) gives a rect at (16,26) of 8 by 8, so the symbol
            // sits centered on Center.
            this.boundingRect.Size = symbolSize;
			PointF boundsLocation = new PointF(
                propCenterLocation.X - symbolSize.Width/2,
                propCenterLocation.Y - symbolSize.Height/2);
			this.boundingRect.Location = boundsLocation;
		}
        
        ///<summary>
		/// Paints the symbol using vars that are in memory.
		/// </summary>
        public void Paint(PaintEventArgs e, RectangleF bounds)
		{
			// Rejects only an empty rect; the exception type is ArgumentNullException even though
			// bounds is a value type.
			if(bounds.IsEmpty)
            {
                throw(new ArgumentNullException("Empty boundign rect was passed into Symbol.Paint()."));
            }

            // The passed bounds replace the size-based rect, so a bounds not square with Size
            // draws a stretched symbol until Size or Center is set again.
            this.boundingRect = bounds;
        	
		    // Calc center so that it is based on the bounds passed in instead of always to 0,0
			this.propCenterLocation.X = bounds.X + bounds.Width/2;
			this.propCenterLocation.Y = bounds.Y + bounds.Height/2;
			
			Paint( e.Graphics );
 		}

		///<summary>
		/// Paints the symbol using vars that are in memory.
		/// </summary>
        public void Paint(Graphics g)
		{
            switch (propSymbolType)
			{
                case SymbolType.Shape:
                    PaintShape(g);
                    break;
                case SymbolType.Pattern:
					PaintPattern(g);
					break;
                default:
                    throw(new ArgumentException("Unknown SymbolType in Symbol.Paint()!"));
			}
		}

        /// <summary>
		/// Paints the Symbol using arguments directly from the Symbol object (encapsulating class.)
		/// </summary>
		/// <param name="e"> provided by the Windows.Forms' event mechanism.</param>
		protected void PaintShape(PaintEventArgs e)
		{
            PaintShape( e.Graphics );
        }

		/// <summary>
		/// Paints the Symbol using arguments directly from the Symbol object (encapsulating class.)
		/// </summary>
		/// <param name="g"> Graphics instance provided by the user.</param>
		protected void PaintShape(Graphics g)
		{
            using (GraphicsPath path = new GraphicsPath())
            {	
                // Calc some points of interest on the bounding rect
                PointF one = new PointF(boundingRect.X, boundingRect.Y);
                PointF two = new PointF(boundingRect.X+boundingRect.Width, boundingRect.Y);
                PointF three = new PointF(boundingRect.X, boundingRect.Y+boundingRect.Height);
                PointF four = new PointF(boundingRect.X+boundingRect.Width, boundingRect.Y+boundingRect.Height);
                PointF five = new PointF(boundingRect.X, boundingRect.Y+boundingRect.Height/2);
                PointF six = new PointF(boundingRect.X+boundingRect.Width, boundingRect.Y+boundingRect.Height/2);
                PointF seven = new PointF(boundingRect.X+boundingRect.Width/2, boundingRect.Y);
                PointF eight = new PointF(boundingRect.X+boundingRect.Width/2, boundingRect.Y+boundingRect.Height);
                PointF[] arrPointFs;

                switch (propSymbolShape)
                {
                    // Each shape both adds itself to path and fills through the background, so the
                    // outline below traces the same geometry that was filled.
                    case SymbolShape.Circle :
                        path.AddEllipse(boundingRect);
                        propBackground.FillEllipse(g, boundingRect);
                        break;
                    case SymbolShape.Diamond :
                        arrPointFs = new PointF[]{five, seven, six, eight};
                        path.AddPolygon(arrPointFs);
                        propBackground.FillPath(g, path);
                        break;
                    case SymbolShape.Square :
                        path.AddRectangle(boundingRect);
                        propBackground.FillRect(g, boundingRect);
                        break;
                    case SymbolShape.Triangle :
                        arrPointFs = new PointF[]{three, seven, four};
                        path.AddPolygon(arrPointFs);
                        propBackground.FillPath(g, path);
                        break;
                    case SymbolShape.UpsideDownTriangle :
                        arrPointFs = new PointF[]{one, eight, two};
                        path.AddPolygon(arrPointFs);
                        propBackground.FillPath(g, path);
                        break;
                    default:
                        throw(new ArgumentException("Unknown SymbolShape in Symbol.PaintSimpleShape()!"));
                    }
                    
                // The path is still built when the outline is off, because filling the polygons
                // uses it too.
                if (propOutlineEnabled) 
                    propOutline.PaintPath(g, path);
            } 
        }

		/// <summary>
		/// Paints the pattern <see cref="Symbol"/> within its bounding rectangle.
		/// </summary>
		/// <param name="g"> Graphics instance provided by the user.</param>
		protected void PaintPattern(Graphics g)
		{
            // Pattern symbols draw only lines with this pen; Background and Outline are not used
            // for them.
            using (Pen pen = new Pen(propPatternLineColor, propPatternLineThickness))
            {	
                // Calc some points of interest on the bounding rect
                PointF one = new PointF(boundingRect.X, boundingRect.Y);
                PointF two = new PointF(boundingRect.X+boundingRect.Width, boundingRect.Y);
                PointF three = new PointF(boundingRect.X, boundingRect.Y+boundingRect.Height);
                PointF four = new PointF(boundingRect.X+boundingRect.Width, boundingRect.Y+boundingRect.Height);
                PointF five = new PointF(boundingRect.X, boundingRect.Y+boundingRect.Height/2);
                PointF six = new PointF(boundingRect.X+boundingRect.Width, boundingRect.Y+boundingRect.Height/2);
                PointF seven = new PointF(boundingRect.X+boundingRect.Width/2, boundingRect.Y);
                PointF eight = new PointF(boundingRect.X+boundingRect.Width/2, boundingRect.Y+boundingRect.Height);
                
                PointF[] arrPointFs;
                switch (propSymbolPattern)
                {
                    // Plus joins the left and right midpoints and the top and bottom midpoints; X
                    // joins opposite corners.
                    case SymbolPattern.PlusSign :
                        g.DrawLine(pen, five, six);
                        g.DrawLine(pen, seven, eight);
                        break;
                    case SymbolPattern.X:
                        g.DrawLine(pen, one, four);
                        g.DrawLine(pen, three, two);
                        break;
                    // The "Filled" patterns are only outlined here, a diamond, square or circle
                    // stroked with the plus or X drawn over it.
                    case SymbolPattern.PlusFilledDiamond :
                        arrPointFs = new PointF[]{five, seven, six, eight};
                        g.DrawPolygon(pen, arrPointFs);
                        g.DrawLine(pen, five, six);
                        g.DrawLine(pen, seven, eight);
                        break;
                    case SymbolPattern.XFilledSquared :
                        g.DrawRectangle(pen, boundingRect.X, boundingRect.Y, boundingRect.Width, boundingRect.Height);
                        g.DrawLine(pen, one, four);
                        g.DrawLine(pen, three, two);
                        break;
                    case SymbolPattern.PlusFilledCircle :
                        g.DrawEllipse(pen, boundingRect);
                        g.DrawLine(pen, five, six);
                        g.DrawLine(pen, seven, eight);
                        break;
                    default:
                        throw(new ArgumentException("Unknown SymbolPattern in Symbol.PaintPattern()!"));
                }
            }
		}	
        
		/// <summary>
        /// Overridden - string representation of the symbol.
        /// </summary>
		/// <returns>String representation of symbol</returns>
		public override string ToString()
		{
			// Add in opening "tag"
			string strRtn = "<Symbol> <"; 
			
			// Add in fields opposed to properties to examine raw fields
			strRtn += "SymbolType=\"" + Type + "\" "; 
			// The raw field is used because Center is hidden from the designer; the output
			// imitates a tag but is not meant to be parsed.
			strRtn += "CenterLocation=\"" + propCenterLocation + "\" "; 
			strRtn += "SymbolSize=\"" + Size + "\" "; 

			switch (Type)
			{
				case SymbolType.Pattern:
					strRtn += "SymbolPattern=\"" + Pattern + "\" ";
					strRtn += "LineThickness=\"" + LineThickness + "\" ";
					strRtn += "PatternColor=\"" + PatternColor.Name + "\" ";
					break;
				
				case SymbolType.Shape:
					strRtn += "SymbolShape=\"" + Shape + "\" ";
					// Shape symbols list their background, pattern symbols their pen settings,
					// matching what each type paints with.
					strRtn += "Background=\"" + this.Background + "\" ";
				break;
				
				default:
					throw(new ArgumentException("Unknown symbol type property value in Symbol.ToString()."));
			}

			// Close out final tag
			strRtn += "/> </Symbol>";
			return strRtn;
		}
        #endregion Methods
        
        #region PropertyChanged

        protected void PropertyChangedHandler(object sender, PropertyEventArgs e)
        {
            FireChangedEvent();
        }
        #endregion PropertyChanged	

        /// <summary>
        /// Element order here is the order SerializeFromElement reads back, since the reader
        /// consumes elements in sequence; reorder both together.
        /// </summary>
        protected override void SerializeToElement(XmlTextWriter writer, TemplateFlags flags)
        {
            try
            {
                this.Background.SerializeToTemplate(writer, flags, "background");
                this.Outline.SerializeToTemplate(writer, flags, "outline");
                writer.WriteElementString("type", this.Type.ToString());
                // Every value is written regardless of defaults, unlike WriteToXmlNode.
                writer.WriteElementString("shape", this.Shape.ToString());			// allways serialize
                writer.WriteElementString("pattern", this.Pattern.ToString());
                writer.WriteElementString("size", this.Size.ToString());
                writer.WriteElementString("lineThickness", this.LineThickness.ToString());
                // Color goes out as a signed ARGB int so FromArgb can rebuild it exactly.
                writer.WriteElementString("patternColor", this.PatternColor.ToArgb().ToString());
            }
            catch(Exception)
            {
            }
        }

        protected override void SerializeFromElement(XmlTextReader reader, TemplateFlags flags)
        {
            try
            {
                // Setters fire a change event per property during load; a failure midway leaves
                // earlier values applied and the rest unchanged.
                this.Background.SerializeFromTemplate(reader, flags, "background");
                this.Outline.SerializeFromTemplate(reader, flags, "outline");
                this.Type = (SymbolType) Enum.Parse(typeof (SymbolType), reader.ReadElementString("type"), true);
                this.Shape = (SymbolShape) Enum.Parse(typeof (SymbolShape), reader.ReadElementString("shape"), true);
                this.Pattern = (SymbolPattern) Enum.Parse(typeof (SymbolPattern), reader.ReadElementString("pattern"), true);
                this.Size = Convert.ToInt32(reader.ReadElementString("size"));
                this.LineThickness = Convert.ToInt32(reader.ReadElementString("lineThickness"));
                this.PatternColor = Color.FromArgb(Convert.ToInt32(reader.ReadElementString("patternColor")));
            }
            catch(Exception)
            {
            }
        }

        protected override void WriteToXmlNode(XmlDocument doc, TemplateFlags flags, XmlElement element)
        {
            try
            {
                // Values equal to their defaults may be skipped depending on flags, so the reader
                // must treat each element as optional.
                if (!XmlHelper.IgnoreDefaultValue(flags, this, "Type"))
                    XmlHelper.WriteElementString(doc, element, "type", Type.ToString());
                if (!XmlHelper.IgnoreDefaultValue(flags, this, "Shape"))
                    XmlHelper.WriteElementString(doc, element, "shape", Shape.ToString());
                if (!XmlHelper.IgnoreDefaultValue(flags, this, "Pattern"))
                    XmlHelper.WriteElementString(doc, element, "pattern", Pattern.ToString());
                if (!XmlHelper.IgnoreDefaultValue(flags, this, "Size"))
                    XmlHelper.WriteElementString(doc, element, "size", Size.ToString());
                if (!XmlHelper.IgnoreDefaultValue(flags, this, "LineThickness"))
                    XmlHelper.WriteElementString(doc, element, "lineThickness", LineThickness.ToString());
                if (!XmlHelper.IgnoreDefaultValue(flags, this, "PatternColor"))
                    XmlHelper.WriteElementColor(doc, element, "patternColor", PatternColor);

                XmlNode node = Background.WriteProperties(doc, flags, "background");
                if (null != node)
                    element.AppendChild(node);
                node = Outline.WriteProperties(doc, flags, "outline");
                if (null != node)
                    element.AppendChild(node);
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// Every element is optional and applied only if present, so a sparse template keeps
        /// current values for the rest; case-insensitive enum parsing accepts "circle" as well as
        /// "Circle".
        /// </summary>
        protected override void ReadFromXmlNode(XmlNode node, TemplateFlags flags)
        {
            try
            {
                if (XmlHelper.DoesElementExist(node, "background"))
                    Background.ReadProperties(XmlHelper.GetChildNode(node, "background"), flags);
                    
                if (XmlHelper.DoesElementExist(node, "outline"))
                    this.Outline.ReadProperties(XmlHelper.GetChildNode(node, "outline"), flags);

                if (XmlHelper.DoesElementExist(node, "type"))
                    this.Type = (SymbolType) Enum.Parse(typeof (SymbolType), XmlHelper.ReadElementString(node, "type"), true);

                if (XmlHelper.DoesElementExist(node, "shape"))
                    this.Shape = (SymbolShape) Enum.Parse(typeof (SymbolShape), XmlHelper.ReadElementString(node, "shape"), true);

                if (XmlHelper.DoesElementExist(node, "pattern"))
                    this.Pattern = (SymbolPattern) Enum.Parse(typeof (SymbolPattern), XmlHelper.ReadElementString(node, "pattern"), true);

                if (XmlHelper.DoesElementExist(node, "size"))
                    this.Size = XmlHelper.ReadElementInt(node, "size");

                if (XmlHelper.DoesElementExist(node, "lineThickness"))
                    this.LineThickness = XmlHelper.ReadElementInt(node, "lineThickness");

                if (XmlHelper.DoesElementExist(node, "patternColor"))
                    this.PatternColor = XmlHelper.ReadElementColor(node, "patternColor");
            }
            catch (Exception)
            {
            }
        }
    }
    #endregion Symbol
    #region SymbolConverter

    /// <summary>
	///  Class that converts one form of <see cref="TypeConverter"/>'d Symbol object
	///  to another or from/to other objects.
	///  <seealso cref="System.TypeConverter"/> 
	///  <seealso cref="SolvoTro.IxsaVex.Charting.Symbol"/>
	/// </summary>
	public class SymbolConverter : ExpandableObjectConverter  
    {
		///<summary>
		/// Can we convert "to" the object indicated by the destinationType param
		/// from the object we are converting?
		/// </summary>
		/// <seealso cref="SolvoTro.IxsaVex.Charting.Symbol"/>
		/// <param name="destinationType">
		/// Can we convert "to" this type?
		/// </param>
		/// <param name="context">
		/// Good for casting to an object further down the inheritance hierarchy
		/// to introspect state and whatnot.
		/// </param>	
		public override bool CanConvertTo(ITypeDescriptorContext context, Type destinationType) 
		{
			// We can always convert "to" Symbol.
			if(destinationType == typeof(Symbol))
			{
				// Returning true for Symbol while ConvertTo has no Symbol branch leaves that case
				// to the base converter.
				return true;
			}

			if(destinationType == typeof(System.ComponentModel.Design.Serialization.InstanceDescriptor))
			{
				// Refusing InstanceDescriptor keeps the designer from generating constructor code
				// for a Symbol; its content is serialized through its properties.
				return false;
			}
			return base.CanConvertTo(context, destinationType);
		}

		///<summary>
		/// Can we convert "from" the object indicated by the sourceType param
		/// into the object we are converting in this class?
		/// </summary>
		/// <seealso cref="SolvoTro.IxsaVex.Charting.Symbol"/>
		/// <param name="sourceType">
		/// Can we convert "to" this type?
		/// </param>
		/// <param name="context">
		/// Good for casting to an object further down the inheritance hierarchy
		/// to introspect state and whatnot.
		/// </param>	
		public override bool CanConvertFrom(ITypeDescriptorContext context, Type sourceType) 
		{
			// We allow strings to be converted to Symbol objects
			if(sourceType == typeof(string))
			{
				// Strings are accepted here, but ConvertFrom passes them to the base converter
				// without handling them itself.
				return true;
			}
			return base.CanConvertFrom(context, sourceType);
		}

		///<summary>
		/// Converts the object passed into the "destinationType" object.
		/// <seealso cref="SolvoTro.IxsaVex.Charting.Symbol"/>
		/// </summary>
		public override object ConvertTo(ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value, Type destinationType)
		{
			if(destinationType == typeof(string) && value is Symbol)
			{
				// An empty string keeps the property grid row blank while the properties stay
				// expandable.
				return "";
			}
            
			return base.ConvertTo(context, culture, value, destinationType);
		}
		///<summary>
		/// Converts the object passed into the "Symbol"
		/// <seealso cref="SolvoTro.IxsaVex.Charting.Symbol"/>
		/// </summary>
        public override object ConvertFrom(ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value)
		{	
            return base.ConvertFrom(context, culture, value);
		}
	}
	#endregion SymbolConverter
}

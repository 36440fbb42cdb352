using System;
using System.Collections;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Drawing;
using System.Drawing.Design;
using System.Drawing.Drawing2D;
using System.Windows.Forms;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Xml;

namespace SolvoTro.IxsaVex.Charting
{
	[CLSCompliant(true)]
	[TypeConverter(typeof(SolvoTro.IxsaVex.Charting.LegendConverter))]
	[Browsable(true), Description("Expand to see the Legend Options")]
	public partial class Legend : VisualChartObject
	{
		#region protected/private/internal members

		private bool propReverseOrder = false;
		private bool propIconOutlineEnabled = true;
		internal int propMarginLeft = 5;
		internal int propMarginRight = 5;
		internal int propMarginTop = 5;
		internal int propMarginBottom = 5;
		internal string propTooltipText = "Legend";
		internal System.Drawing.Drawing2D.SmoothingMode legendSmoothingMode = System.Drawing.Drawing2D.SmoothingMode.AntiAlias;

		private Size boxSize;
		private LegendBoxAlignment boxAlignment = LegendBoxAlignment.LeftCenter;
		private int numColumns = 1;
		private bool displayHorizontal = false;
		private bool autoTextColor = true;
		private LegendBoxMode boxMode = LegendBoxMode.IconsOn; 

		private Size legendObjectSize;
		internal MarkerType chartMarkerType;
		internal Point boxLocation;

		internal Rectangle textRectangle;
		internal TextPainter textPainter;
		private ArrayList legendObjects;
    
		#endregion
    
		#region Formatting Properties
    
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content), 
		CategoryAttribute("TextFormat"), Browsable(true), ReadOnly(true),
		DescriptionAttribute("Expand to see properties that control the display of text in the legend."),
		NotifyParentProperty(true), PersistenceMode(PersistenceMode.InnerProperty)]
		public TextPainter TextFormat
		{
			get
			{
				return textPainter;
			}
		}
    
		/// <summary>
		/// Gets or sets the size of the legend item box.
		/// </summary>
		[DescriptionAttribute("Defines the size of the box for all legend items.."),
		NotifyParentProperty(true), CategoryAttribute("Legend"), RefreshProperties(RefreshProperties.Repaint),
		Browsable(true)]
		public Size BoxSize
		{
			get
			{
				return boxSize;
			}
			set
			{
				if (boxSize != value) 
				{
					boxSize = value;
					FireChangedEvent(Rectangle);
				}
			}
		}
		/// <summary>
		/// The designer persists BoxSize only when it differs from 27 x 20, which is treated as the
		/// default size.
		/// </summary>
		private bool ShouldSerializeBoxSize()
		{
			Size defaultValue = new Size(27,20);
			return !boxSize.Equals(defaultValue);
		}
    
    
		/// <summary>
		/// Gets or sets the mode for filling in the box with the icon/marker color 
		/// or with the marker border color.
		/// </summary>
		[DescriptionAttribute("Determines whether or not to display the box/icon with the legend item text."),
		NotifyParentProperty(true), Browsable(true), CategoryAttribute("Legend"),
		DefaultValue(LegendBoxMode.IconsOn)]
		public LegendBoxMode BoxMode
		{
			get
			{
				return boxMode;
			}
			set
			{
				if (boxMode != value) 
				{
					boxMode = value;
					FireChangedEvent(Rectangle);
				}
			}
		}  
    
		/// <summary>
		/// Gets or sets which way to align the colored box to the legend item
		/// (bottom left, top left, bottom right, top right, left center, right center,top center, bottom center).
		/// </summary>
		[CategoryAttribute("Legend"), 
		DescriptionAttribute("Determins the position of the box relative to the legend item text."),
		NotifyParentProperty(true), RefreshProperties(RefreshProperties.Repaint), Browsable(true),
		DefaultValue(LegendBoxAlignment.LeftCenter)]
		public LegendBoxAlignment BoxAlignment
		{
			get
			{
				return boxAlignment;
			}
			set
			{
				if (boxAlignment != value) 
				{
					boxAlignment = value;
					// Box positions are recomputed before the change event, so the repaint already
					// uses the new alignment.
					AlignBoxes();
					FireChangedEvent(Rectangle);
				}
			}
		}
    
		/// <summary>
		/// Gets or sets the number of columns for displaying the legend items.
		/// </summary>
		[RefreshProperties(RefreshProperties.Repaint), CategoryAttribute("NumberOfColumns"),
		Browsable(true), NotifyParentProperty(true),
		DescriptionAttribute("Defines the number of columns in the legend."), DefaultValue(1)]
		public int NumberOfColumns 
		{
			get 
			{
				return numColumns;
			}
			set 
			{
				// Zero and negative column counts are silently ignored, so the legend always has
				// at least one column.
				if ( (numColumns != value) && (value > 0)) 
				{
					numColumns = value;
					FireChangedEvent(Rectangle);
				}
			}
		}
    
		/// <summary>
		/// Gets or sets the whether or not to display the legend items horizontally.
		/// </summary>
		[DescriptionAttribute("Set this property to true to display all of the legend items horizontally in one row."),
		RefreshProperties(RefreshProperties.All), CategoryAttribute("Legend"), DefaultValue(false), 
                NotifyParentProperty(true), Browsable(true)]
		public bool DisplayHorizontal
		{
			get
			{
				return displayHorizontal;
			}
			set 
			{
				if (displayHorizontal != value) 
				{
					displayHorizontal = value;
					FireChangedEvent(Rectangle);
				}
			}
		}

		/// <summary>
		/// Gets or sets whether or not to display the legend items in reverse order.
		/// </summary>
		[DescriptionAttribute("Set this property to true to display the legend items in the reverse order."),
		Browsable(true), NotifyParentProperty(true), RefreshProperties(RefreshProperties.All), 
		CategoryAttribute("Legend"), DefaultValue(false)]
		public bool ReverseOrder 
		{
			get
			{
				return propReverseOrder;
			}
			set 
			{
				// Unlike the other setters this one does not compare first, so assigning the same
				// value still triggers a layout recalculation.
				propReverseOrder = value;
				FireRecalcLayoutEvent();				
			}
		}

		/// <summary>
		/// Gets or sets whether or not to draw the outline around the legend icon marker if it is turned on.
		/// </summary>
		[DescriptionAttribute("Set this property to true to outline the legend icons and boxes if they are turned on."),
		Browsable(true), NotifyParentProperty(true), RefreshProperties(RefreshProperties.All),
		CategoryAttribute("Legend"), DefaultValue(true)]
		public bool IconOutlineEnabled 
		{
			get
			{
				return propIconOutlineEnabled;
			}
			set 
			{
				if (propIconOutlineEnabled != value) 
				{
					propIconOutlineEnabled = value;
					FireChangedEvent(Rectangle);
				}
			}
		}

		/// <summary>
		/// Gets or sets the left margin within the legend object's drawing area.
		/// </summary>
		[DescriptionAttribute("Defines the left margin within the legend object's drawing area."), NotifyParentProperty(true), Browsable(true)]
		[CategoryAttribute("Legend"), DefaultValue(5)]
		public int MarginLeft 
		{
			get 
			{
				return propMarginLeft;
			}
			set 
			{
				propMarginLeft = value;
				FireChangedEvent();
			}
		}

		/// <summary>
		/// Gets or sets the right margin within the legend object's drawing area.
		/// </summary>
		[DescriptionAttribute("Defines the right margin within the legend object's drawing area."), 
		Browsable(true), DefaultValue(5), CategoryAttribute("Legend"), NotifyParentProperty(true)]
		public int MarginRight 
		{
			get 
			{
				return propMarginRight;
			}
			set 
			{
				propMarginRight = value;
				FireChangedEvent();
			}
		}

		/// <summary>
		/// Gets or sets the top margin within the legend object's drawing area.
		/// </summary>
		[DescriptionAttribute("Defines the top margin within the legend object's drawing area."), Browsable(true), 
		DefaultValue(5), CategoryAttribute("Legend"), NotifyParentProperty(true)]
		public int MarginTop 
		{
			get 
			{
				return propMarginTop;
			}
			set 
			{
				propMarginTop = value;
				FireChangedEvent();
			}
		}
  
		/// <summary>
		/// Gets or sets the bottom margin within the legend object's drawing area.
		/// </summary>
		[DescriptionAttribute("Defines the bottom margin within the legend object's drawing area."), CategoryAttribute("Legend"), Browsable(true), DefaultValue(5), NotifyParentProperty(true)]
		public int MarginBottom 
		{
			get 
			{
				return propMarginBottom;
			}
			set 
			{
				propMarginBottom = value;
				FireChangedEvent();
			}
		}

		/// <summary>
		/// Gets or setss whether or not to make the legend text color automatically tracked 
		/// with the color of the series' markers.
		/// </summary>
		[DescriptionAttribute("Setting this property to true will color the legend item text color to the same color as the series it represents."),
		NotifyParentProperty(true), Browsable(true), CategoryAttribute("Legend"), DefaultValue(true)]
		public bool AutoTextColor
		{
			get 
			{
				return autoTextColor;
			}
			set
			{       
				if (autoTextColor != value) 
				{
					autoTextColor = value;
					FireChangedEvent(Rectangle);
				}
			}
		}
    
		#endregion
    
		#region Data Properties
    
		/// <summary>
		/// Gets or sets the tooltip text for the legend graphics object.
		/// </summary>
		[DescriptionAttribute("Indicates the text to display in the popup tooltip."),
		Browsable(true), CategoryAttribute("Data"), NotifyParentProperty(true),
		DefaultValue("Legend"),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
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
      
		/// <summary>
		/// Gets or sets the antialias mode for this object's drawings.
		/// </summary>
		[DescriptionAttribute("Modifies smoothing mode (anti-aliasing) of lines and curves of chart."),
		DefaultValue(SmoothingMode.AntiAlias), NotifyParentProperty(true), Browsable(false),
		ReadOnly(false)]
		public System.Drawing.Drawing2D.SmoothingMode SmoothingMode
		{
			get
			{
				return legendSmoothingMode;
			}
			set
			{       
				//Map the invalid (-1) value to None(3).
				if ((int)value == -1)      // the value same as SmoothingMode.Invalid
					value = System.Drawing.Drawing2D.SmoothingMode.None;
				legendSmoothingMode = value;
			}
		}

		#endregion


		/// <summary>
		///  Create a new legend with the specified display direction, box alignment, and box size.
		/// </summary>
		/// <param name="newDisplayHorizontal">Whether to display the legend items horizontally in one row.</param> 
		/// <param name="newBoxAlignment">Alignment of the box relative to the text.</param>
		/// <param name="newBoxSize">Size of the box for single series or aggregate boxes.</param>
		public Legend ( bool newDisplayHorizontal, LegendBoxAlignment newBoxAlignment, Size newBoxSize) 
		{
			boxSize = newBoxSize;
			numColumns = 1;
			displayHorizontal = newDisplayHorizontal;
			boxAlignment = newBoxAlignment;
			CommonConstructorDefaults();
		}
    
		/// <summary>
		/// Create a new legend with the specified number of columns, box alignment, and box size.
		/// </summary>
		/// <param name="newNumberOfColumns">Number of columns for the legend items.</param> 
		/// <param name="newBoxAlignment">Alignment of the box relative to the text.</param>
		/// <param name="newBoxSize">Size of the box for single series or aggregate boxes.</param>
		public Legend ( int newNumberOfColumns, LegendBoxAlignment newBoxAlignment, Size newBoxSize) 
		{
			boxSize = newBoxSize;
			numColumns = newNumberOfColumns;
			displayHorizontal = false;
			boxAlignment = newBoxAlignment;
			CommonConstructorDefaults();
		}
    
		protected override CoupleToObject GetCoupleToObjectType()
		{
			return CoupleToObject.Legend;
		}
    
		internal void ReconcileLegend (SeriesDrawingCollection seriesDrawingList, ChartTypeBase chartTypeHelper)
		{
			// The item list is rebuilt from scratch on every reconcile; the chart type fills it
			// back in through AddLegendObject, so series removed since the last call disappear.
			legendObjects = new ArrayList();
			// The default marker type must be set before the items are created, because each item
			// falls back to it when its series has no marker of its own.
			chartMarkerType = chartTypeHelper.GetDefaultMarkerType();
			chartTypeHelper.InstantiateLegendObjects (this, seriesDrawingList);
			ResizeLegendObjects();
			FireChangedEvent(Rectangle);
		}
    
		public override void WriteImageMapInfo(HtmlTextWriter output)
		{
			if (IsVisible) 
			{
				try
				{
					// An area is written only when a link, a tooltip or extra attributes exist; a
					// legend with all three empty adds nothing to the image map.
					if ( (ImageMapUrl.Length > 0) || (TooltipText.Length > 0) || (ImageMapExtraString.Length > 0) ) 
					{
						WriteImageMapRect (output, Rectangle, ImageMapUrl, TooltipText,
                               ImageMapExtraString);
					}
				}
				catch {}
			}
		}

		public override void Paint ( PaintEventArgs e )
		{
			base.Paint(e);
			if (IsVisible) 
			{
				ResizeLegendObjects();

				//Draw the legend objects
				Graphics g = e.Graphics;
				// The previous clip and transform are saved here and restored after the items
				// paint, so the legend's clip rectangle and origin shift do not leak into objects
				// drawn later.
				Region oldClip = g.Clip;
				Matrix oldTransform = g.Transform;
				// Items are clipped to the legend's own bounds and drawn in coordinates relative
				// to its top-left corner, so each item's Location is an offset inside the legend.
				g.SetClip(new Rectangle(this.Location,this.Size), CombineMode.Intersect);
				g.TranslateTransform(this.Location.X,this.Location.Y);
				foreach(LegendObject legendObject in legendObjects )
				{
					legendObject.Paint(e);
				}
				g.Transform = oldTransform;
				g.Clip = oldClip;
			}
		}

		internal void AddLegendObject ( LegendObject legendObject ) 
		{
			// Assumes ReconcileLegend has already created the list; a call before that throws on a
			// null list.
			legendObjects.Add (legendObject);
		}
    
		public override bool IsPointInObject(Point p, ChartMouseEventArgs chartArgs )
		{
			bool ansBool = base.IsPointInObject(p);
			if (ansBool) 
			{
				chartArgs.Sender = this;
				chartArgs.SenderType = this.GetType();
			}
			return ansBool;
		}
    
		/// <summary>
		/// Elements are written in a fixed order with no tooltip, reverse order or outline flag;
		/// SerializeFromElement reads them back in exactly this order, so both methods must change
		/// together.
		/// </summary>
		protected override void SerializeToElement(XmlTextWriter writer, TemplateFlags flags)
		{
			try
			{
				// Any failure stops writing silently and leaves the template with the elements
				// written so far.
				base.SerializeToElement(writer, flags);
				// serialize in the properties for this objects
				writer.WriteElementString("boxWidth", BoxSize.Width.ToString());
				writer.WriteElementString("boxHeight", BoxSize.Height.ToString());
				writer.WriteElementString("boxMode", BoxMode.ToString());
				writer.WriteElementString("boxAlignment", BoxAlignment.ToString());
				writer.WriteElementString("numberOfColumns", NumberOfColumns.ToString());
				writer.WriteElementString("displayHorizontal", DisplayHorizontal.ToString());
				writer.WriteElementString("marginLeft", MarginLeft.ToString());
				writer.WriteElementString("marginRight", MarginRight.ToString());
				writer.WriteElementString("marginTop", MarginTop.ToString());
				writer.WriteElementString("marginBottom", MarginBottom.ToString());
				writer.WriteElementString("autoTextColor", AutoTextColor.ToString());
				TextFormat.SerializeToTemplate(writer, flags, "text");	
			}
			catch (System.Exception ){}
	
        
		}

		protected override void SerializeFromElement(XmlTextReader reader, TemplateFlags flags)
		{
			try
			{
				base.SerializeFromElement(reader, flags);
				// read in this object's properties
				int width = Convert.ToInt32(reader.ReadElementString("boxWidth"));
				int height = Convert.ToInt32(reader.ReadElementString("boxHeight"));
				BoxSize = new Size(width, height);
				BoxMode = (LegendBoxMode)Enum.Parse(typeof(LegendBoxMode), reader.ReadElementString("boxMode"), true);
				BoxAlignment = (LegendBoxAlignment)Enum.Parse(typeof(LegendBoxAlignment), reader.ReadElementString("boxAlignment"), true);
				// A zero or negative column count read here is dropped by the NumberOfColumns
				// setter.
				NumberOfColumns = Convert.ToInt32(reader.ReadElementString("numberOfColumns"));
				DisplayHorizontal = Convert.ToBoolean(reader.ReadElementString("displayHorizontal"));
				MarginLeft = Convert.ToInt32(reader.ReadElementString("marginLeft"));
				MarginRight = Convert.ToInt32(reader.ReadElementString("marginRight"));
				MarginTop = Convert.ToInt32(reader.ReadElementString("marginTop"));
				MarginBottom = Convert.ToInt32(reader.ReadElementString("marginBottom"));
				AutoTextColor = Convert.ToBoolean(reader.ReadElementString("autoTextColor"));
				TextFormat.SerializeFromTemplate(reader, flags, "text");	
			}
			catch (System.Exception ){}
		}

		protected override void WriteToXmlNode(XmlDocument doc, TemplateFlags flags, XmlElement element)
		{
			try
			{
				//Don't write out the node if we don't need to... otherwise, write out the members.
				if (flags.IgnoreLegend) return;
				base.WriteToXmlNodeWithIgnore(doc, flags, element, flags.IgnoreLegendSize, flags.IgnoreLegendLocation);
				// Each property is written only when the flags do not ask to skip values still at
				// their default, which keeps templates small.
				if (!XmlHelper.IgnoreDefaultValue(flags, this, "BoxSize")) 
				{
					XmlHelper.WriteElementString(doc, element, "boxWidth", BoxSize.Width.ToString());
					XmlHelper.WriteElementString(doc, element, "boxHeight", BoxSize.Height.ToString());
				}
				if (!XmlHelper.IgnoreDefaultValue(flags, this, "BoxMode")) 
				{
					XmlHelper.WriteElementString(doc, element, "boxMode", BoxMode.ToString());
				}
				if (!XmlHelper.IgnoreDefaultValue(flags, this, "BoxAlignment")) 
				{
					XmlHelper.WriteElementString(doc, element, "boxAlignment", BoxAlignment.ToString());
				}
				if (!XmlHelper.IgnoreDefaultValue(flags, this, "NumberOfColumns")) 
				{
					XmlHelper.WriteElementString(doc, element, "numberOfColumns", NumberOfColumns.ToString());
				}
				if (!XmlHelper.IgnoreDefaultValue(flags, this, "DisplayHorizontal")) 
				{
					XmlHelper.WriteElementString(doc, element, "displayHorizontal", DisplayHorizontal.ToString());
				}
				if (!XmlHelper.IgnoreDefaultValue(flags, this, "ReverseOrder")) 
				{
					XmlHelper.WriteElementString(doc, element, "reverseOrder", ReverseOrder.ToString());
				}
				if (!XmlHelper.IgnoreDefaultValue(flags, this, "IconOutlineEnabled")) 
				{
					XmlHelper.WriteElementString(doc, element, "iconOutlineEnabled", IconOutlineEnabled.ToString());
				}
				if (!XmlHelper.IgnoreDefaultValue(flags, this, "MarginLeft")) 
				{
					XmlHelper.WriteElementString(doc, element, "marginLeft", MarginLeft.ToString());
				} 
				if (!XmlHelper.IgnoreDefaultValue(flags, this, "MarginRight")) 
				{
					XmlHelper.WriteElementString(doc, element, "marginRight", MarginRight.ToString());
				}
				if (!XmlHelper.IgnoreDefaultValue(flags, this, "MarginTop"))
				{
					XmlHelper.WriteElementString(doc, element, "marginTop", MarginTop.ToString());
				} 
				if (!XmlHelper.IgnoreDefaultValue(flags, this, "MarginBottom"))
				{
					XmlHelper.WriteElementString(doc, element, "marginBottom", MarginBottom.ToString());
				} 
				if (!XmlHelper.IgnoreDefaultValue(flags, this, "AutoTextColor")) 
				{
					XmlHelper.WriteElementString(doc, element, "autoTextColor", AutoTextColor.ToString());
				}
				if (!XmlHelper.IgnoreDefaultValue(flags, this, "TooltipText"))
				{
					XmlHelper.WriteElementString(doc, element, "tooltipText", TooltipText.ToString());
				}
				XmlNode childElement = TextFormat.WriteProperties(doc, flags, "text");
				if (childElement!=null) element.AppendChild(childElement);
			}
			catch (System.Exception ){}
    
		}

		protected override void ReadFromXmlNode(XmlNode node, TemplateFlags flags)
		{
			try
			{
				//Make sure we only do it if we didn't ignore the legend.
				if (flags.IgnoreLegend) return;
				base.ReadFromXmlNodeWithIgnore(node, flags, flags.IgnoreLegendSize, flags.IgnoreLegendLocation);
				// Width and height are read independently, so a template with only one of them
				// keeps the current value of the other.
				int width = BoxSize.Width;
				if (XmlHelper.DoesElementExist(node, "boxWidth"))
				{
					width = XmlHelper.ReadElementInt(node, "boxWidth");
				}
				int height = BoxSize.Height;
				if (XmlHelper.DoesElementExist(node, "boxHeight"))
				{
					height = XmlHelper.ReadElementInt(node, "boxHeight");
				}
				BoxSize = new Size(width, height);
				if (XmlHelper.DoesElementExist(node, "boxMode")) 
				{
					// Enum names are parsed ignoring case; an unknown name throws, and the catch
					// skips all properties that follow.
					BoxMode = (LegendBoxMode)Enum.Parse(typeof(LegendBoxMode), XmlHelper.ReadElementString(node, "boxMode"), true);
				}
				if (XmlHelper.DoesElementExist(node, "boxAlignment")) 
				{
					BoxAlignment = (LegendBoxAlignment)Enum.Parse(typeof(LegendBoxAlignment), XmlHelper.ReadElementString(node, "boxAlignment"), true);
				}
				if (XmlHelper.DoesElementExist(node, "numberOfColumns")) 
				{
					NumberOfColumns = XmlHelper.ReadElementInt(node, "numberOfColumns");
				}
				if (XmlHelper.DoesElementExist(node, "displayHorizontal")) 
				{
					DisplayHorizontal = XmlHelper.ReadElementBoolean(node, "displayHorizontal");
				}
				if (XmlHelper.DoesElementExist(node, "reverseOrder")) 
				{
					ReverseOrder = XmlHelper.ReadElementBoolean(node, "reverseOrder");
				}
				if (XmlHelper.DoesElementExist(node, "iconOutlineEnabled")) 
				{
					IconOutlineEnabled = XmlHelper.ReadElementBoolean(node, "iconOutlineEnabled");
				}
				if (XmlHelper.DoesElementExist(node, "marginLeft")) 
				{
					MarginLeft = XmlHelper.ReadElementInt(node, "marginLeft");
				}
				if (XmlHelper.DoesElementExist(node, "marginRight")) 
				{
					MarginRight = XmlHelper.ReadElementInt(node, "marginRight");
				}
				if (XmlHelper.DoesElementExist(node, "marginTop"))
				{
					MarginTop = XmlHelper.ReadElementInt(node, "marginTop");
				}
				if (XmlHelper.DoesElementExist(node, "marginBottom")) 
				{
					MarginBottom = XmlHelper.ReadElementInt(node, "marginBottom");
				}
				if (XmlHelper.DoesElementExist(node, "autoTextColor")) 
				{
					AutoTextColor = XmlHelper.ReadElementBoolean(node, "autoTextColor");
				}
				if (XmlHelper.DoesElementExist(node, "text"))
				{
					TextFormat.ReadProperties(XmlHelper.GetChildNode(node, "text"), flags);
				}
				if (XmlHelper.DoesElementExist(node, "tooltipText"))
				{
					TooltipText = XmlHelper.ReadElementString(node, "tooltipText");
				}
			}
			catch (System.Exception ){}
    
		}

		private void HandleMyTextPainterEvent ( object sender, PropertyEventArgs e )
		{
			// Changes in the text settings are passed on with the legend's full rectangle as the
			// area to redraw.
			e.InvalidateRect = this.Rectangle;
			FirePropertyChangedEvent(e);
		}
	}

	#region LegendConverter
	public class LegendConverter : ExpandableObjectConverter 
	{
		public override bool CanConvertTo(ITypeDescriptorContext context, Type destinationType)
		{
			if (destinationType == typeof(string)) 
			{
				return true;
			}
			return base.CanConvertTo(context, destinationType);
		}

		public override bool CanConvertFrom(ITypeDescriptorContext context, 
			Type sourceType)
		{
			if (sourceType == typeof(string))
			{
				return true;
			}
			return base.CanConvertFrom(context, sourceType);

		}


		public override object ConvertTo(ITypeDescriptorContext context, 
			System.Globalization.CultureInfo culture, 
			object value, Type destinationType)
		{
			if (destinationType == typeof(string))
			{
				if (value is Legend)
				{
					// An empty string keeps the property grid from showing a type name on the
					// collapsed Legend row.
					return "";                
				}
			}    
			return base.ConvertTo(context, culture, value, destinationType);
		}

		public override object ConvertFrom(ITypeDescriptorContext context, 
			System.Globalization.CultureInfo culture, 
			object value)
		{
			return base.ConvertFrom(context, culture, value);
		}

		public override bool GetPropertiesSupported(ITypeDescriptorContext context)
		{
			return true;
		}


		public override PropertyDescriptorCollection GetProperties(
			ITypeDescriptorContext context, 
			object value, 
			Attribute[] attributes)
		{
			Legend l = (Legend)value;
			//Get all properites, and then filter out any that we don't want to show.
			PropertyDescriptorCollection properties = TypeDescriptor.GetProperties((Legend)value, true); 
			PropertyDescriptorCollection newProperties =  new PropertyDescriptorCollection(null);
    
			foreach (PropertyDescriptor p in properties)
			{
				// keep browsable properties other than the number of columns; 
				// show the number of columns only when the legend 
                // is not displayed horizontally
				if ( (p.Category != "NumberOfColumns" && p.IsBrowsable) ||
					(p.Category == "NumberOfColumns" && !l.DisplayHorizontal) )
				{
					newProperties.Add (p);
				}
			}
			return newProperties;
		}

	}
	#endregion
}

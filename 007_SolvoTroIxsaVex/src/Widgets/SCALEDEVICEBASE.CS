namespace SolvoTro.IxsaVex.Widgets 
{
	using System;
	using System.Xml;
	using System.Windows.Forms;
	using System.Web.UI;
	using System.ComponentModel;
	using SolvoTro.IxsaVex.Charting;
	
	/// <summary>
	/// <remarks>
	/// A Scale Device is a device that emulates a ruler. It has the ability to display a tick at each interval as 
	/// well as the labels. 
	/// </remarks>
	/// </summary>
	[DescriptionAttribute("Expand to see the scale Options")]
	[BrowsableAttribute(true)]
	[CLSCompliant(true)]
	public abstract partial class ScaleDeviceBase : DeviceBase
	{
		// *************************************************************************************************
		// 
		// PROPERTIES
		//
		// *************************************************************************************************
		/// <summary>
		/// The optional label generator to use when creating scale labels.
		/// </summary>
		private	IAxisLabelGenerator propScaleLabelGenerator = null;
		/// <summary>
		/// Gets and sets the scale label generator interface. May be null.
		/// </summary>
		[DescriptionAttribute("Sets and gets the scale label generator interface.")]
		[DesignerSerializationVisibility (DesignerSerializationVisibility.Hidden)]
		[Browsable(false)]
		public IAxisLabelGenerator ScaleLabelGenerator
		{
			get {
				return propScaleLabelGenerator;
			}
			set {
				propScaleLabelGenerator = value;
				FireChangedEvent();
			}
		}
		/// <summary>
		/// A TextPainterObject to draw the labels on the scale.
		/// </summary>
		internal TextPainterAxis propScaleLabelProperties = new TextPainterAxis();
		/// <summary>
		/// Gets and sets the scale text painting properties.
		/// </summary>
		[DescriptionAttribute("Expand to see properties that affect the way scale labels paint")]
		[CategoryAttribute("Scale Labels")]
		[NotifyParentProperty(true)]
		[DesignerSerializationVisibility (DesignerSerializationVisibility.Content)]
		[PersistenceMode(PersistenceMode.InnerProperty)]
		[ReadOnly(true)]
		public virtual TextPainter ScaleLabelProperties
		{
			get {
				return propScaleLabelProperties;
			}
		}
		/// <summary>
		/// Determines the label offset from the device on the scale.
		/// </summary>
		internal int propScaleLabelOffset = 5;
		/// <summary>
		/// The offset of labels from the device. Default is 5.
		/// </summary>
		[CategoryAttribute("Scale Labels")]
		[NotifyParentProperty(true)]
		[DefaultValue(5)]
		[DescriptionAttribute("Defines the offset of the scale labels from the scale.")]
		public virtual int ScaleLabelOffset
		{
			get {
				return propScaleLabelOffset;
			}
			set {
				propScaleLabelOffset = value;
				FireChangedEvent();
			}
		}
		/// <summary>
		/// The Mask to use for formatting the scale value labels.
		/// </summary>
		internal string propScaleLabelFormatMask = "n";
		/// <summary>
		/// The String mask used to format the label values.
		/// </summary>
		/// <seealso cref="System.Double.ToString()"/>
		/// <seealso cref="System.Single.ToString()"/>
		/// <seealso cref="System.Int32.ToString()"/>
		[DescriptionAttribute("Defines the mask for formatting scale labels.")]
		[DefaultValue("n")]
		[CategoryAttribute("Scale Labels")]
		[NotifyParentProperty(true)]
		public virtual string ScaleLabelFormatMask
		{
			get { 
				return propScaleLabelFormatMask;
			}
			set {
				propScaleLabelFormatMask = value;
				FireChangedEvent();
			}
		}

		internal bool propScaleLabelsOn = true;
		/// <summary>
		/// Turns on the scale labels for this scale device.
		/// </summary>
		[DefaultValue(true)]
		[DescriptionAttribute("Determines whether scale labels are turned on for the scale.")]
		[CategoryAttribute("Scale Labels")]
		[NotifyParentProperty(true)]
		public virtual bool ScaleLabelsOn
		{
			get { 
				return propScaleLabelsOn;
			}
			set {
				propScaleLabelsOn = value;
				FireChangedEvent();
			}
		}

		/// <summary>
		/// The absolute minimum scale value. Default 0.
		/// </summary>
		internal double propScaleValueMin = 0;
		/// <summary>
		/// The absolute minimum scale value.
		/// </summary>
		[DefaultValue(0d)]
		[DescriptionAttribute("Gets and sets the minumum scale value.")]
		[CategoryAttribute("Scale")]
		[NotifyParentProperty(true)]
		[Browsable(true)]
		public virtual double ScaleValueMin
		{
			get {
				return propScaleValueMin;
			}
			set {
				propScaleValueMin = value;
				FireChangedEvent();
			}
		}

		/// <summary>
		/// The absolute maximum value of the scale
		/// </summary>
		internal double propScaleValueMax = 100;
		/// <summary>
		/// Gets and sets the maximum scale value.
		/// </summary>
		[DefaultValue(100d)]
		[DescriptionAttribute("Gets and sets the maximum scale value.")]
		[CategoryAttribute("Scale")]
		[NotifyParentProperty(true)]
		[Browsable(true)]
		public virtual double ScaleValueMax
		{
			get {
				return propScaleValueMax;
			}
			set {
				propScaleValueMax = value;
				FireChangedEvent();
			}
		}
		
		/// <summary>
		/// Defines the number of major ticks that are to be displayed. Default is 5.
		/// </summary>
		internal int propMajorTicks = 5;
		/// <summary>
		/// Defines the number of major ticks that are to be displayed. Default is 5.
		/// Values below 2 turn the major ticks off.
		/// </summary>
        /// <seealso cref="MinorTicks"/>
		[DescriptionAttribute("Defines the total number of major ticks to display.")]
		[CategoryAttribute("Scale")]
		[NotifyParentProperty(true)]
		[DefaultValue(5)]
		public virtual int MajorTicks
		{
			get {
				return propMajorTicks;
			}
			set {
				if( value <= 1 ) {
					propMajorTicks = 0;
				} else {
					propMajorTicks = value;
				}
				FireChangedEvent();
			}
		}

		/// <summary>
		/// The Number of minor ticks to display between major ticks. Default is 1.
		/// </summary>
		internal int propMinorTicks = 1;
        /// <summary>
        /// The Number of minor ticks to display between major ticks. Default is 1.
        /// These ticks are displayed between the major ticks. 
        /// </summary>
        /// <seealso cref="MajorTicks"/>
		[CategoryAttribute("Scale")]
		[DescriptionAttribute("Defines the number of minor ticks to display between each major tick.")]
		[NotifyParentProperty(true)]
		[DefaultValue(1)]
		public virtual int MinorTicks
		{
			get {
				return propMinorTicks;
			}
			set {
				if( value < 0 ) {
					propMinorTicks = 0;
				} else {
					propMinorTicks = value;
				}
				FireChangedEvent();
			}
		}

		/// <summary>
		/// The size of the tick marks in pixels. The size of the ticks display in the same direction as the orientation.
		/// 
		/// If the orientation is horizontal, the tick sizes display up and down from the scale. If the orientation is vertical,
		/// the ticks display left and right from the scale.
		/// 
		/// The default value is 10 pixels.
		/// </summary>
		internal int propTickSize = 10;
		/// <summary>
		/// Gets and sets the size in pixels of the TickMarks.
		/// </summary>
		[DefaultValue(10)]
		[NotifyParentProperty(true)]
		[CategoryAttribute("Scale")]
		[DescriptionAttribute("Defines the size of the tick marks.")]
		public virtual int TickSize 
		{
			get {
				return propTickSize;
			}
			set {
				if( value < 0 ) {
					propTickSize = 0;
				} else {
					propTickSize = value;
				}
				FireChangedEvent();
			}
		}

		/// <summary>
		/// The DrawStyle of the tickmarks in relation to the scale.
		/// </summary>
		internal TickDrawStyle propTickDrawStyle = TickDrawStyle.InsideAxis;
		/// <summary>
		/// Defines how to draw the tick marks on the scale in relation to the scale.
		/// </summary>
		[CategoryAttribute("Scale")]
		[NotifyParentProperty(true)]
		[DefaultValue(TickDrawStyle.InsideAxis)]
		[DescriptionAttribute("Determines how the tick marks draw when turned on.")]	
		public TickDrawStyle TickDrawStyle
		{
			get { 
				return propTickDrawStyle;
			}
			set {
				propTickDrawStyle = value;
				FireChangedEvent();
			}
		}

	
		/// <summary>
		/// The line that is used to display the tick marks.
		/// </summary>
		internal Line propTickLineProperties = new Line();
		/// <summary>
		/// Gets and sets the line properties for painting ticks.
		/// </summary>
		[CategoryAttribute("Scale")]
		[NotifyParentProperty(true)]
		[DesignerSerializationVisibility (DesignerSerializationVisibility.Content)]
		[PersistenceMode(PersistenceMode.InnerProperty)]
		[ReadOnly(true)]
		[DescriptionAttribute("Expand to see the line object properties for painting ticks.")]
		public virtual Line TickLineProperties
		{
			get {
				return propTickLineProperties;
			}
		}

		/// <summary>
		/// Determines whether the scale line of the device will display.
		/// </summary>
		internal bool propTickScaleLineOn = true;
		/// <summary>
		/// Determines whether the scale line of the device will display.
		/// </summary>
		[CategoryAttribute("Scale")]
		[NotifyParentProperty(true)]
		[DefaultValue(true)]
		[DescriptionAttribute("Determines whether tick scale line is visible.")]
		public virtual bool TickScaleLineOn
		{
			get { 
				return propTickScaleLineOn;
			}
			set {
				propTickScaleLineOn = value;
				FireChangedEvent();
			}
		}

		// *************************************************************************************************
		// 
		// CONSTRUCTORS
		//
		// *************************************************************************************************

		/// <summary>
		/// Creates a Scale Device and assigns the default name.
		/// </summary>
		public ScaleDeviceBase() :
			base("Scale Device Base")
		{
			CommonConstructor();
		}


		/// <summary>
		/// Creates a Device Base and assigns the name passed in the parameter.
		/// </summary>
		/// <param name="deviceName">The friendly name of the device.</param>
		public ScaleDeviceBase(String deviceName) :
			base(deviceName)
		{
			CommonConstructor();
		}

		// *************************************************************************************************
		// 
		// METHODS
		//
		// *************************************************************************************************

		private void CommonConstructor() 
		{
			propScaleLabelProperties.PropertyChangedEvent += new PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);
			propTickLineProperties.PropertyChangedEvent += new PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);
		}


		/// <seealso>WidgetBase.OnPaint</seealso>
		protected override void PaintDevice(PaintEventArgs e) 
		{
			try {
				CalculateMarginRect();
				CalculateLayout();
				PaintScaleDevice(e);
			} catch(Exception) {
			}
		}

	
		/// <summary>
		/// Paints the device description and scale.
		/// </summary>
		/// <param name="e"></param>
		protected abstract void PaintScaleDevice(PaintEventArgs e);

		/// <summary>
		/// Calculates the layout parameters for the device.
		/// </summary>
		protected abstract void CalculateLayout();
		/// <summary>
		/// Gets the label to display at the specified value on the scale.
		/// </summary>
		/// <param name="val">The value on which to format the label.</param>
		public virtual string GetScaleLabel(double val) 
		{
			string lblText = null;
			try {

				if(propScaleLabelGenerator != null) {
					try {
						lblText = propScaleLabelGenerator.GenerateLabel(val);
					} catch {
						// NOP
					}
				}

				if(lblText == null) {
					if(propScaleLabelFormatMask != null) {
						lblText = val.ToString(propScaleLabelFormatMask);
					} else
						lblText = val.ToString();
				}
			} 
			catch(Exception) {
				lblText = val.ToString();
			}
			return lblText;
		}
	
		// *****************************************************************************************
		//
		// XML Utility Methods
		//
		// *****************************************************************************************
		/// <summary>
		/// Writes the basic properties of the scale device to the specified XmlElement and the document passed in.
		/// </summary>
		/// <param name="doc">The XmlDocument that will store the element.</param>
		/// <param name="flags">Specify what to save</param>
		/// <param name="element">The XmlElement to write the properties to.</param>
		/// <seealso cref="DeviceBase.WriteDeviceToXmlNode"/>
		protected override void WriteDeviceToXmlNode(XmlDocument doc, TemplateWidgetFlags flags, XmlElement element) 
		{
			try {
				base.WriteDeviceToXmlNode(doc, flags, element);

				if(!XmlHelper.IgnoreDefaultValue(flags, this, "ScaleLabelOffset")) 
					XmlHelper.WriteElementString(doc, element, "scaleLabelOffset", ScaleLabelOffset.ToString());
			
				if(!XmlHelper.IgnoreDefaultValue(flags, this, "ScaleLabelFormatMask")) 
					XmlHelper.WriteElementString(doc, element, "scaleLabelFormatMask", ScaleLabelFormatMask);

				if(!XmlHelper.IgnoreDefaultValue(flags, this, "ScaleLabelsOn")) 
					XmlHelper.WriteElementString(doc, element, "scaleLabelsOn", ScaleLabelsOn.ToString());

				if(!XmlHelper.IgnoreDefaultValue(flags, this, "ScaleValueMin")) 
					XmlHelper.WriteElementString(doc, element, "scaleValueMin", ScaleValueMin.ToString());

				if(!XmlHelper.IgnoreDefaultValue(flags, this, "ScaleValueMax")) 
					XmlHelper.WriteElementString(doc, element, "scaleValueMax", ScaleValueMax.ToString());

				if(!XmlHelper.IgnoreDefaultValue(flags, this, "MajorTicks")) 
					XmlHelper.WriteElementString(doc, element, "majorTicks", MajorTicks.ToString());
			
				if(!XmlHelper.IgnoreDefaultValue(flags, this, "MinorTicks")) 
					XmlHelper.WriteElementString(doc, element, "minorTicks", MinorTicks.ToString());

				if(!XmlHelper.IgnoreDefaultValue(flags, this, "TickSize")) 
					XmlHelper.WriteElementString(doc, element, "tickSize", TickSize.ToString());

				if(!XmlHelper.IgnoreDefaultValue(flags, this, "TickDrawStyle")) 
					XmlHelper.WriteElementString(doc, element, "tickDrawStyle", TickDrawStyle.ToString());

				if(!XmlHelper.IgnoreDefaultValue(flags, this, "TickScaleLineOn")) 
					XmlHelper.WriteElementString(doc, element, "tickScaleLineOn", TickScaleLineOn.ToString());

				XmlElement el;

				el = this.ScaleLabelProperties.WriteProperties(doc, flags, "scaleLabelProperties");
				if(el != null)
					element.AppendChild(el);

				el = this.TickLineProperties.WriteProperties(doc, flags, "tickLineProperties");
				if(el != null)
					element.AppendChild(el);
	
			} catch(Exception) {
			}
		}


		/// <summary>
		/// Reads the basic properties of the scale device from the XmlElement
		/// </summary>
		/// <param name="node">The XmlNode that contains the properties of the widget.</param>
		/// <param name="flags">Specify which properties to read</param>
		/// <seealso cref="DeviceBase.ReadDeviceFromXmlNode"/>
		protected override void ReadDeviceFromXmlNode(XmlNode node, TemplateWidgetFlags flags) 
		{
			try {
				base.ReadDeviceFromXmlNode(node, flags);

				if(XmlHelper.DoesElementExist(node, "scaleLabelOffset"))
					ScaleLabelOffset = XmlHelper.ReadElementInt(node, "scaleLabelOffset");

				if(XmlHelper.DoesElementExist(node, "scaleLabelFormatMask"))
					ScaleLabelFormatMask = XmlHelper.ReadElementString(node, "scaleLabelFormatMask");
			
				if(XmlHelper.DoesElementExist(node, "scaleLabelsOn"))
					ScaleLabelsOn = XmlHelper.ReadElementBoolean(node, "scaleLabelsOn");

				if(XmlHelper.DoesElementExist(node, "scaleValueMin"))
					ScaleValueMin = XmlHelper.ReadElementDouble(node, "scaleValueMin");

				if(XmlHelper.DoesElementExist(node, "scaleValueMax"))
					ScaleValueMax = XmlHelper.ReadElementDouble(node, "scaleValueMax");

				if(XmlHelper.DoesElementExist(node, "majorTicks"))
					MajorTicks = XmlHelper.ReadElementInt(node, "majorTicks");
			
				if(XmlHelper.DoesElementExist(node, "minorTicks"))
					MinorTicks = XmlHelper.ReadElementInt(node, "minorTicks");

				if(XmlHelper.DoesElementExist(node, "tickSize")) 
					TickSize = XmlHelper.ReadElementInt(node, "tickSize");

				if(XmlHelper.DoesElementExist(node, "tickDrawStyle"))
					TickDrawStyle = (TickDrawStyle) Enum.Parse(typeof(TickDrawStyle), XmlHelper.ReadElementString(node, "tickDrawStyle"), true);

				if(XmlHelper.DoesElementExist(node, "tickScaleLineOn"))
					TickScaleLineOn = XmlHelper.ReadElementBoolean(node, "tickScaleLineOn");

				if(XmlHelper.DoesElementExist(node, "scaleLabelProperties"))
					ScaleLabelProperties.ReadProperties(XmlHelper.GetChildNode(node, "scaleLabelProperties"), flags);

				if(XmlHelper.DoesElementExist(node, "tickLineProperties"))
					TickLineProperties.ReadProperties(XmlHelper.GetChildNode(node, "tickLineProperties"), flags);

			} catch(Exception) {
			}
		} 
	}
}

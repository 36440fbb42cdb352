/*
 * Thermometer is a linear scale device that draws a bar beside its scale, filled up to its value,
 * and writes the value into a named border label on each paint. Every public setter stores its
 * value and then calls FireChangedEvent, and both Background objects forward their own changes to
 * PropertyChangedHandler. CalculateLayout resizes the device, and PaintLinearScaleDevice then
 * draws from the two rectangle fields. The XML read and write overrides call the base versions
 * first and then handle this class's own elements. Layout, painting and XML errors are caught and
 * dropped. ThermometerConverter shows the device by its DeviceName in property grids and builds an
 * InstanceDescriptor from the parameterless constructor.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.ComponentModel.Design.Serialization;
using System.Drawing;
using System.Drawing.Design;
using System.Globalization;
using System.Reflection;
using System.Runtime;
using System.Web.UI;
using System.Windows.Forms;
using System.Xml;

namespace SolvoTro.IxsaVex.Widgets
{
    //-----------------------------------------------------------------------

    [
    Browsable(true),
    CLSCompliant(true),
    TypeConverter(typeof(ThermometerConverter)),
    Description("Expand to see the Thermometer Options")
    ]
    public partial class Thermometer : LinearScaleDevice
    {				
        //-------------------------------------------------------------------

        #region Fields

        private SolvoTro.IxsaVex.Charting.Background propThermometerBackground;
        /// <summary>
        /// Painted over thermometerFillRect after the background, so it appears as the filled part
        /// of the bar.
        /// </summary>
        private SolvoTro.IxsaVex.Charting.Background propThermometerFill;
        private double propValue;
        private int propThermometerWidth;
        private int propThermometerOffset;
        private string propBorderLabelName;
        /// <summary>
        /// Internal rather than private, so other code in the assembly can read or set the mask
        /// without going through the setter, which means no change event is fired.
        /// </summary>
        internal string propLabelFormatMask;

        /// <summary>
        /// The full bar area, filled with the background and framed by the sunken border. It is
        /// only read here, by PaintLinearScaleDevice, so it must hold the current layout before
        /// painting.
        /// </summary>
        private Rectangle thermometerRect;
        /// <summary>
        /// The filled part of the bar. Both the fill and the fill conditions are drawn into this
        /// rectangle.
        /// </summary>
        private Rectangle thermometerFillRect;
        /// <summary>
        /// CommonConstructor links this needle back to the device.
        /// </summary>
        private SliderNeedle needle; 

        #endregion // Fields

        //-------------------------------------------------------------------

        #region Properties
        /// <summary>
        /// Gets a Background for the Thermometer.
        /// </summary>
        [
        Category("Thermometer"),
        Description("Expand to see background properties."),
        NotifyParentProperty(true),
        Browsable(true),
        DesignerSerializationVisibility(DesignerSerializationVisibility.Content),
        ReadOnly(true),
        PersistenceMode(PersistenceMode.InnerProperty)
            ]
        public virtual SolvoTro.IxsaVex.Charting.Background ThermometerBackground
        {
            // Returns the same instance each time. Together with ReadOnly and Content
            // serialization, this lets the designer edit and persist its inner properties instead
            // of replacing the object.
            get
            {
                return propThermometerBackground;
            }
        }

        /// <summary>
        /// Gets a Background for the Thermometer fill.
        /// </summary>
        [
        Category("Thermometer"),
        Description("Expand to see Thermometer fill properties."),
        NotifyParentProperty(true),
        Browsable(true),
        DesignerSerializationVisibility(DesignerSerializationVisibility.Content),
        ReadOnly(true),
        PersistenceMode(PersistenceMode.InnerProperty)
            ]
        public virtual SolvoTro.IxsaVex.Charting.Background ThermometerFill
        {
            // Same pattern as ThermometerBackground: the object itself is fixed, and only its
            // contents are edited and serialized.
            get
            {
                return propThermometerFill;
            }
        }

        /// <summary>
        /// Gets and sets the Value of the Thermometer.
        /// </summary>		
        [
        Category("Data"),
        Description("Gets and sets the value of the thermometer."),
        NotifyParentProperty(true),
        Browsable(true),
        DefaultValue(0d)
        ]
        public double Value
        {
            set
            {
                // There is no range check and no same-value test, so every assignment fires a
                // change event, including one that repeats the current value.
                propValue = value;
                FireChangedEvent();
            }
            get
            {
                return propValue;
            }
        }

        /// <summary>
        ///Set and get Thermometer width
        /// </summary>	
        [
        Category("Thermometer"),
        Description("Gets and sets Thermometer width."),
        NotifyParentProperty(true),
        Browsable(true),
        DefaultValue(10)
        ]
        public int ThermometerWidth
        {
            get
            {
                return propThermometerWidth;
            }
            set
            {
                // Any int is stored as given, including zero or negative widths.
                propThermometerWidth = value;
                FireChangedEvent();
            }
        }

        /// <summary>
        /// Gets and sets the offset of the Thermometer from the scale.
        /// </summary>		
        [
        Category("Thermometer"),
        Description("Gets and sets the offset of the Thermometer from the scale."),
        NotifyParentProperty(true),
        Browsable(true),
        DefaultValue(10)
        ]
        public int ThermometerOffset
        {
            set
            {
                // Stored without validation and passed straight to the change event.
                propThermometerOffset = value;
                FireChangedEvent();
            }
            get
            {
                return propThermometerOffset;
            }
        }

        /// <summary>
        /// The name of the BorderLabel in the device's BorderLabelList that will display 
        /// the value of this device.
        /// </summary>
        [
        Category("Label"),
        Description("The name of the BorderLabel in the device's BorderLabelList that will display " +
        "the value of this device."),
        NotifyParentProperty(true),
        Browsable(true),
        DefaultValue(""),
        DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)
        ]
        public string BorderLabelName
        {
            get
            {
                return propBorderLabelName;
            }
            set
            {
                // A null or empty name turns off label updates in SetBorderLabelValue.
                propBorderLabelName = value;
                FireChangedEvent();
            }
        }

        /// <summary>
        /// Defines the mask for formatting the value label.
        /// </summary>
        [
        NotifyParentProperty(true),
        Category("Label"),
        Description("Defines the mask for formatting the value label."),
        DefaultValue("")
        ]
        public virtual string LabelFormatMask
        {
            get { return propLabelFormatMask; }
            set
            {
                // A null or empty mask makes SetBorderLabelValue fall back to the scale's own
                // label format.
                propLabelFormatMask = value;
                FireChangedEvent();
            }
        }
        #endregion //Properties

        //-------------------------------------------------------------------

        #region Method


        private void CommonConstructor()
        {
            // Each Background is created and then subscribed, so later edits to its properties
            // reach PropertyChangedHandler and can trigger a redraw.
            propThermometerBackground = new SolvoTro.IxsaVex.Charting.Background();
            propThermometerBackground.PropertyChangedEvent += new SolvoTro.IxsaVex.Charting.PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);
            propThermometerFill = new SolvoTro.IxsaVex.Charting.Background();
            propThermometerFill.PropertyChangedEvent += new SolvoTro.IxsaVex.Charting.PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);
            // Gives the needle a reference to this device.
            needle.LinearScaleDevice = this;
        }

        private void SetBorderLabelValue()
        {
            // Skips the lookup entirely when no label name is set.
            if ((propBorderLabelName != null) && (propBorderLabelName.Length > 0))
            {
                // If no label in BorderLabelList has this name, the result is null and nothing is
                // written.
                SolvoTro.IxsaVex.Charting.BorderLabel label = BorderLabelList.GetBorderLabel(propBorderLabelName);
                if (label != null)
                {
                    if ((LabelFormatMask != null) && (LabelFormatMask.Length > 0))
                    {
                        // With mask "0.0", a Value of 37.26 gives "37.3". No format provider is
                        // passed, so the current culture sets the decimal separator.
                        label.Text = Value.ToString(LabelFormatMask);
                    }
                    else
                    {
                        // Without a mask, the label shows the value exactly as the scale would
                        // label it.
                        label.Text = GetScaleLabel(Value);		
                    }
                }
            }
        }

        public override DeviceType GetDeviceType()
        {
            return DeviceType.Thermometer;
        }

        protected override void CalculateLayout()
        {
            try
            {
                // The base layout runs first, and the thermometer-specific resizing then builds on
                // its result.
                base.CalculateLayout();

                // AutoSize picks which resizing routine runs. Any exception in either one is
                // swallowed and can leave the layout partly updated.
                if (AutoSize)
                {
                    AutoReSizing();
                }
                else
                {
                    OriginalReSizing();
                }

            }
            catch (Exception)
            {
            }
        }

        protected override void PaintLinearScaleDevice(PaintEventArgs e)
        {		
            // Saved here so it can be restored on both the normal path and the exception path.
            System.Drawing.Drawing2D.SmoothingMode sm = e.Graphics.SmoothingMode;
            try 
            {			
                // Antialiasing is turned off so the rectangle edges and the 3D border come out
                // crisp.
                e.Graphics.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.None;

                // The scale is drawn first, and the bar painted after it appears on top.
                PaintScale(e);

                // Order matters: background, then fill, then fill conditions. Each later layer
                // covers the earlier ones.
                propThermometerBackground.FillRect(e, thermometerRect);
                propThermometerFill.FillRect(e, thermometerFillRect);
                PaintFillConditions(e, thermometerFillRect);
                // The sunken border goes round thermometerRect in the device coordinates that Paint
                // has already set up.
                ControlPaint.DrawBorder3D(e.Graphics, thermometerRect.X, thermometerRect.Y, thermometerRect.Width, thermometerRect.Height, Border3DStyle.Sunken);
                // The caller's smoothing mode is restored before the label update.
                e.Graphics.SmoothingMode = sm;

                // The label text is refreshed on every paint, so it shows the Value as of the most
                // recent paint.
                SetBorderLabelValue();				
            }
            catch (Exception)
            {
                // On failure, only the smoothing mode is restored and the border label is left
                // unchanged.
                e.Graphics.SmoothingMode = sm;
            }		
        }

        protected override void WriteDeviceToXmlNode(XmlDocument doc, TemplateWidgetFlags flags, XmlElement element)
        {
            try
            {
                // The base device elements are written before the thermometer elements.
                base.WriteDeviceToXmlNode(doc, flags, element);


                // Each scalar is written only when the helper, queried by property name under
                // these flags, does not skip it. The name strings must match the property names
                // exactly.
                if (!Charting.XmlHelper.IgnoreDefaultValue(flags, this, "ThermometerWidth"))
                {
                    Charting.XmlHelper.WriteElementString(doc, element, "thermometerWidth", ThermometerWidth.ToString());
                }
                if (!Charting.XmlHelper.IgnoreDefaultValue(flags, this, "BorderLabelName"))
                {
                    Charting.XmlHelper.WriteElementString(doc, element, "borderLabelName", BorderLabelName);
                }
                if (!Charting.XmlHelper.IgnoreDefaultValue(flags, this, "LabelFormatMask"))
                {
                    Charting.XmlHelper.WriteElementString(doc, element, "labelFormatMask", LabelFormatMask);
                }
                if (!Charting.XmlHelper.IgnoreDefaultValue(flags, this, "Value"))
                {
                    // Value.ToString() uses the current culture, so the text written depends on
                    // the culture of the machine doing the writing.
                    Charting.XmlHelper.WriteElementString(doc, element, "value", Value.ToString());				
                }
                if (!Charting.XmlHelper.IgnoreDefaultValue(flags, this, "ThermometerOffset"))
                {
                    Charting.XmlHelper.WriteElementString(doc, element, "thermometerOffset", ThermometerOffset.ToString());
                }

                // Each Background writes its own named child element. A null result means nothing
                // is added.
                XmlElement bar = ThermometerBackground.WriteProperties(doc, flags, "thermometerBackground");
                if (bar != null)
                {
                    element.AppendChild(bar);
                }

                bar = ThermometerFill.WriteProperties(doc, flags, "thermometerFill");
                if (bar != null)
                {
                    element.AppendChild(bar);
                }

            }
            catch (Exception)
            {
            }
        }

        protected override void ReadDeviceFromXmlNode(XmlNode node, TemplateWidgetFlags flags)
        {
            try
            {
                // Base properties are restored before the thermometer-specific elements.
                base.ReadDeviceFromXmlNode(node, flags);

                // Only elements that are present are applied, and missing ones leave the current
                // values as they are. Each assignment goes through its setter, so every element
                // found fires a change event.
                if (Charting.XmlHelper.DoesElementExist(node, "thermometerWidth"))
                {
                    ThermometerWidth = Charting.XmlHelper.ReadElementInt(node, "thermometerWidth");
                }
                if (Charting.XmlHelper.DoesElementExist(node, "borderLabelName"))
                {
                    BorderLabelName = Charting.XmlHelper.ReadElementString(node, "borderLabelName");
                }
                if (Charting.XmlHelper.DoesElementExist(node, "labelFormatMask"))
                {
                    LabelFormatMask = Charting.XmlHelper.ReadElementString(node, "labelFormatMask");
                }
                if (Charting.XmlHelper.DoesElementExist(node, "value"))
                {
                    // Read through the helper. Any exception here aborts the rest of the read, and
                    // the values already applied are kept.
                    Value = Charting.XmlHelper.ReadElementDouble(node, "value");					
                }
                if (Charting.XmlHelper.DoesElementExist(node, "thermometerOffset"))
                {
                    ThermometerOffset = Charting.XmlHelper.ReadElementInt(node, "thermometerOffset");
                }

                if (Charting.XmlHelper.DoesElementExist(node, "thermometerBackground"))
                {
                    // Reads into the existing Background instance instead of replacing it, so the
                    // PropertyChangedHandler subscription stays in place.
                    ThermometerBackground.ReadProperties(Charting.XmlHelper.GetChildNode(node, "thermometerBackground"), flags);
                }
                if (Charting.XmlHelper.DoesElementExist(node, "thermometerFill"))
                {
                    ThermometerFill.ReadProperties(Charting.XmlHelper.GetChildNode(node, "thermometerFill"), flags);
                }
            }
            catch (Exception)
            {
            }
        }


        #endregion // Thermometer Methods

        public override void WriteImageMapInfo(HtmlTextWriter output)
        {
            // A hidden device adds no image map entries.
            if(IsVisible)
            {
                base.WriteImageMapInfo(output);
            }
        }
    }

    //-----------------------------------------------------------------------
    /// <summary>
    /// Type converter for the Thermometer.
    /// </summary>
    internal class ThermometerConverter : ExpandableObjectConverter
    {

        /// <summary>
        /// Converts a given value object to the specified type, using the 
        /// specified context and culture information.
        /// </summary>
        /// <param name="context">
        /// An ITypeDescriptorContext that provides a format context.
        /// </param>
        /// <param name="destinationType">
        /// The Type to convert the value parameter to. 
        /// </param>
        /// <returns>
        /// true if this converter can perform the conversion; otherwise, false.
        /// </returns>
        public override bool CanConvertTo(ITypeDescriptorContext context, Type destinationType)
        {
            // Declares conversion to the Thermometer type itself as supported.
            if (destinationType == typeof(Thermometer))
            {
                return true;
            }
            // InstanceDescriptor support lets the designer serializer generate code that creates
            // the device.
            if (destinationType == typeof(System.ComponentModel.Design.Serialization.InstanceDescriptor))
            {
                return true;
            }

            return base.CanConvertTo(context, destinationType);
        }

        /// <summary>
        /// Returns whether this converter can convert an object of 
        /// the given type to the type of this converter
        /// </summary>
        /// <param name="context">An ITypeDescriptorContext that provides a format context. </param>
        /// <param name="sourceType">A Type that represents the type you want to convert from.</param>
        /// <returns>true if this converter can perform the conversion; otherwise, false.</returns>
        public override bool CanConvertFrom(ITypeDescriptorContext context, Type sourceType)
        {
            // Reports string as a source type. Actual conversion from a string is left to the base
            // converter.
            if (sourceType == typeof(string))
            {
                return true;
            }
            return base.CanConvertFrom(context, sourceType);
        }

        /// <summary>
        /// Converts the given value object to the specified type, using the specified
        /// context and culture information
        /// </summary>
        /// <param name="context">
        /// An ITypeDescriptorContext that provides a format context.
        /// </param>
        /// <param name="culture">
        /// A CultureInfo. If null is passed, the current culture is assumed.
        /// </param>
        /// <param name="value">
        /// The Object to convert.
        /// </param>
        /// <param name="destinationType">
        /// The Type to convert the value parameter to.
        /// </param>
        /// <returns>
        /// An Object that represents the converted value.
        /// </returns>
        public override object ConvertTo(ITypeDescriptorContext context,
            CultureInfo culture, object value, Type destinationType)
        {

            // In property grids the device is shown by its DeviceName.
            if ((destinationType == typeof(string)) && (value is Thermometer))
            {
                Thermometer t = (Thermometer)value;
                return t.DeviceName;
            }
            if ((destinationType == typeof(System.ComponentModel.Design.Serialization.InstanceDescriptor)) && (value is Thermometer))
            {
                ConstructorInfo ci = null;

                // Looks up the public parameterless constructor, called with an empty argument
                // array below.
                ci = typeof(Thermometer).GetConstructor(System.Type.EmptyTypes);

                // isComplete is false, so the serializer treats this descriptor as only partial
                // and also serializes the device's properties after construction.
                return new InstanceDescriptor(ci, new object[] { }, false);
            }

            // All other value and type combinations fall through to ExpandableObjectConverter.
            return base.ConvertTo(context, culture, value, destinationType);
        }

    }

}

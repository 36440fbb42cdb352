/*
 * Builds a linear gauge widget from its base class's linear scale logic, adding a scale border, a
 * scale background and a list of needles, along with a type converter for designers. Painting
 * draws the background, fill conditions, border and scale with antialiasing, then puts the
 * caller's smoothing mode back before drawing the needles. Construction subscribes
 * PropertyChangedHandler to the border's and background's change events and gives the needle list
 * a pointer back to this gauge. XML persistence first lets the base device write or read its own
 * data, then handles the three child objects under fixed element names.
 */
namespace SolvoTro.IxsaVex.Widgets
{
	using System;
	using System.Drawing;
	using System.Drawing.Drawing2D;
	using System.ComponentModel;
	using System.Web.UI;
	using System.Windows.Forms;
	using System.Windows.Forms.Design;
	using SolvoTro;
	using SolvoTro.IxsaVex.Charting;


	/// <summary>
	/// The TypeConverter attribute lets property grids expand a Gauge and lets designer code
	/// generation recreate one through GaugeConverter.
	/// </summary>
	[Browsable(true), CLSCompliant(true), TypeConverter( typeof( GaugeConverter ) ) , Description("Expand to see the Gauge Options")]
	public class Gauge : LinearScaleDevice
	{

		// ------ Scale Borders -----------
		private Border propScaleBorder = new Border();		
		/// <summary>
		/// Only a getter is exposed, so callers edit this Border in place; its PropertyChangedEvent
		/// subscription is made once in CommonConstructor on this same instance.
		/// </summary>
		[NotifyParentProperty(true),Browsable(true),
			PersistenceMode(PersistenceMode.InnerProperty),
			DesignerSerializationVisibility(DesignerSerializationVisibility.Content),
			Category("Scale"), Description("Expand to see border properties."), ReadOnly(true)]
		public virtual Border ScaleBorder
		{
			get{	return propScaleBorder; }
		}

		//----------------- BackgroundProperties -------
		private Background propScaleBackground = new Background();
		[Browsable(true), Description("Expand to see background properties for the scale."), Category("Scale"),
		PersistenceMode(PersistenceMode.InnerProperty),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Content),
		NotifyParentProperty(true), ReadOnly(true)]
		public virtual Background ScaleBackground
		{
			get {return propScaleBackground;}
		}

		//---------------------- Gauges --------
		internal NeedleList propNeedleList = new NeedleList();
		/// <summary>
		/// The list instance is fixed for the gauge's lifetime and is edited through
		/// NeedleListEditor in the property grid.
		/// </summary>
		[Category("Scale"),Browsable(true), NotifyParentProperty(true),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Content),
		PersistenceMode(PersistenceMode.InnerProperty),
		Editor(typeof(NeedleListEditor), typeof(System.Drawing.Design.UITypeEditor)),
		Description("Press the button to pop up the needle list dialog.")]
		public NeedleList NeedleList
		{
			get { return propNeedleList; }
		}


		//==============================
		public Gauge() : base("Gauge") 
		{
			// Both constructors run the same wiring, so a gauge built either way reports border
			// and background changes and owns its needle list.
			CommonConstructor();
		}
		public Gauge( string deviceName ) : base(deviceName)
		{
			CommonConstructor();
		}
		/// <summary>
		/// The finalizer detaches PropertyChangedHandlerProxy from each needle's
		/// PropertyChangedEvent.
		/// </summary>
		~Gauge()
		{
			foreach( LinearNeedle lnb in this.NeedleList )
				lnb.PropertyChangedEvent -= new SolvoTro.IxsaVex.Charting.PropertyObject.PropertyChangedEventHandler(this.PropertyChangedHandlerProxy );
		}

		//=============================
		private void CommonConstructor()
		{
			propScaleBorder.PropertyChangedEvent += new PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);
			propScaleBackground.PropertyChangedEvent += new PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);

			// Hands the needle list its owning device; this is done once, since the list field is
			// never replaced.
			propNeedleList.SetDeviceBackPointer(this);
		}

		public override DeviceType GetDeviceType()
		{
			return DeviceType.Gauge;
		}
		//======= Layout Functions ==========
		protected override void PaintLinearScaleDevice(PaintEventArgs e)
		{
			// Saved so both the normal path and the catch block can restore the caller's mode.
			SmoothingMode smoothMode = e.Graphics.SmoothingMode;

			try
			{
				// Everything up to and including the scale is antialiased; background, fill
				// conditions, border, then ticks and labels are drawn in that order, so each layer
				// covers the one before it.
				e.Graphics.SmoothingMode = SmoothingMode.AntiAlias;

				// paint Scale background
				propScaleBackground.FillRect(e, scaleRectInt);

				// paint FillConditins
				PaintFillConditions(e, scaleRectInt);

				// paint Scale border
				propScaleBorder.Paint(e, scaleRectInt.Location, scaleRectInt.Size);

				PaintScale(e);
				e.Graphics.SmoothingMode = smoothMode;

				//Draw all the needles, they might use graphics mode aother than antialias
				foreach( LinearNeedle lnb in this.NeedleList )
				{	lnb.Paint(e);
				}
			}
			catch (System.Exception)
			{
				// On a failure the mode is restored and the exception dropped, so the remaining
				// layers and the needles are not drawn for this paint.
				e.Graphics.SmoothingMode = smoothMode;
			}
		}

		//Get the needle whose point is the point (or p2) passed to the function
		protected override bool IsPointInSubObject(Point p, WidgetMouseEventArgs widgetArgs)
		{
			// Loop through the needle list
			bool found = false;
			for ( int i = this.NeedleList.Count - 1; i >= 0; i-- ) // do it in reverse order to get the top one
			{
				NeedleBase tb = (NeedleBase)this.NeedleList[i];
				if ( tb.IsPointInNeedle( p, widgetArgs ) )
				{	found = true; 	break;		}
			}

			// True for the first hit scanning from the last needle, which is drawn on top; false
			// when the list is empty or no needle contains the point.
			return found;
		}


		//===================================================
		protected override void WriteDeviceToXmlNode(System.Xml.XmlDocument doc, TemplateWidgetFlags flags, System.Xml.XmlElement element)
		{
			try
			{

				// Base device data goes into the same element first; each child object then
				// returns its own element or null, and only non-null results are appended, under
				// names that ReadDeviceFromXmlNode looks up.
				base.WriteDeviceToXmlNode(doc, flags, element);

				System.Xml.XmlElement tElement = null;

				//assumes xmlDoc has already been checked for null
				tElement = ScaleBorder.WriteProperties(doc, flags, "scaleBorder");
				if( tElement != null )
					element.AppendChild(tElement);
				tElement = ScaleBackground.WriteProperties(doc, flags, "scaleBackground");
				if( tElement != null )
					element.AppendChild(tElement);
				tElement = NeedleList.WriteProperties(doc, flags, "needleList");
				if( tElement != null )
					element.AppendChild(tElement);
			}
			catch (System.Exception)
			{
			}
		}

		protected override void ReadDeviceFromXmlNode(System.Xml.XmlNode node, TemplateWidgetFlags flags)
		{
			try
			{

				// Missing child elements leave the current border, background or needles
				// unchanged; any exception is swallowed, so elements after the failing one are not
				// read.
				base.ReadDeviceFromXmlNode(node, flags);

				//assumes xmlDoc has already been checked for null
				if (XmlHelper.DoesElementExist(node, "scaleBorder"))
					ScaleBorder.ReadProperties(XmlHelper.GetChildNode(node, "scaleBorder"), flags);
				if (XmlHelper.DoesElementExist(node, "scaleBackground"))
					ScaleBackground.ReadProperties(XmlHelper.GetChildNode(node, "scaleBackground"), flags);
				if ( XmlHelper.DoesElementExist( node, "needleList" ) )
					this.NeedleList.ReadProperties( XmlHelper.GetChildNode( node, "needleList" ), flags );
			}
			catch (System.Exception)
			{
			}
		}

		public override void WriteImageMapInfo(System.Web.UI.HtmlTextWriter output)
		{
			// A hidden gauge writes no image map areas at all.
			if (IsVisible)
			{
				// Needle areas come before the whole-widget area because an HTML image map gives
				// an overlapping click to the area listed first, which keeps needles clickable.
				this.NeedleList.WriteImageMapInfo(output, this.Location);

				// Write out the area info for the entire widget.
				base.WriteImageMapInfo( output );
			}
		}

	} // Gauge



	//--------------------------------
	internal class GaugeConverter : ExpandableObjectConverter 
	{ 
		public override bool CanConvertTo(
			ITypeDescriptorContext context, 
			Type destinationType) 
		{ 
			// A Gauge type and InstanceDescriptor are reported as targets; any other type falls
			// through to ExpandableObjectConverter.
			if (destinationType == typeof(Gauge)) 
			{ 
				return true; 
			} 

			if (destinationType == typeof(System.ComponentModel.Design.Serialization.InstanceDescriptor)) 
			{ 
				return true; 
			} 

			return base.CanConvertTo(context, destinationType); 
		} 

		public override bool CanConvertFrom(
			ITypeDescriptorContext context,
			Type sourceType) 
		{ 
			// String input is reported as supported, while the conversion itself is left to the
			// inherited ConvertFrom.
			if (sourceType == typeof(string)) 
			{ 
				return true; 
			} 

			return base.CanConvertFrom(context, sourceType); 
		} 

		public override object ConvertTo(
			ITypeDescriptorContext context,
			System.Globalization.CultureInfo culture, 
			object value, 
			Type destinationType) 
		{ 
			// The string form is just the DeviceName, which a property grid shows on the collapsed
			// row.
			if (destinationType == typeof(string) &&
				value is Gauge)
			{ 
				Gauge g = (Gauge)value; 

				// Return the name of the widget..
				return g.DeviceName; 
			} 

			// Convert the instance into code.
			// 
			if (destinationType == 
				typeof(System.ComponentModel.Design.Serialization.InstanceDescriptor) &&
				value is Gauge) 
			{ 
				System.Reflection.ConstructorInfo ctor = null; 
				// Designer code generation gets the parameterless constructor with no arguments;
				// isComplete false tells the serializer the instance still needs its properties
				// written after construction.
				ctor = typeof(Gauge).GetConstructor(Type.EmptyTypes); 

				return new System.ComponentModel.Design.Serialization.InstanceDescriptor(
					ctor, new object[0], false);
			} 

			return base.ConvertTo(context, culture, value, destinationType); 
		} 

	} 

}

/*
 * Groups four optional marker lines (open, close, high and low), each a Line style paired with an
 * on/off flag, and exposes them to design-time property grids and ASP.NET markup. The constructor
 * subscribes to each Line's change event, so edits inside a Line are raised again by this object
 * through PropertyChangedHandler. Setting any Enabled flag raises the object's own changed event.
 * MarkerLinesHighLowConverter shows the object as an expandable node with blank text, whose
 * sub-properties can be edited in place.
 */
using System;
using System.ComponentModel;
using System.Drawing.Design;
using System.Globalization;
using System.Drawing.Imaging;
using System.Windows.Forms;

using Dart.PowerWEB.LiveControls;
using System.Web.UI;

namespace SolvoTro.IxsaVex.Charting
{
	#region MarkerLinesHighLow
	[CLSCompliant(true)]
	[TypeConverter(typeof(MarkerLinesHighLowConverter))]
	[Browsable(true), Description("Expand to see the Open-High-Low-Close Line Options")]
	public class MarkerLinesHighLow : PropertyObject
	{
		/// <summary>
		/// Each Line is created once here and never reassigned, because the Line properties have
		/// only getters; this keeps the constructor's event subscriptions attached to the instances
		/// callers edit.
		/// </summary>
		internal Line	propMarkerOpenLine = new Line();
		internal bool	propMarkerOpenLineEnabled = false;
		internal Line	propMarkerCloseLine = new Line();
		internal bool	propMarkerCloseLineEnabled = false;
		internal Line	propMarkerHighLine = new Line();
		internal bool	propMarkerHighLineEnabled = false;
		internal Line	propMarkerLowLine = new Line();
		internal bool	propMarkerLowLineEnabled = false;

		public MarkerLinesHighLow()
		{
			propMarkerOpenLine.PropertyChangedEvent += new PropertyChangedEventHandler(this.PropertyChangedHandler);
			propMarkerCloseLine.PropertyChangedEvent += new PropertyChangedEventHandler(this.PropertyChangedHandler);
			propMarkerHighLine.PropertyChangedEvent += new PropertyChangedEventHandler(this.PropertyChangedHandler);
			propMarkerLowLine.PropertyChangedEvent += new PropertyChangedEventHandler(this.PropertyChangedHandler);
		}

		~MarkerLinesHighLow()
		{
			// Removing a newly created delegate works because delegates with the same target and
			// method compare equal, so these lines detach the handlers added in the constructor.
			propMarkerOpenLine.PropertyChangedEvent -= new PropertyChangedEventHandler(this.PropertyChangedHandler);
			propMarkerCloseLine.PropertyChangedEvent -= new PropertyChangedEventHandler(this.PropertyChangedHandler);
			propMarkerHighLine.PropertyChangedEvent -= new PropertyChangedEventHandler(this.PropertyChangedHandler);
			propMarkerLowLine.PropertyChangedEvent -= new PropertyChangedEventHandler(this.PropertyChangedHandler);
		}

		/// <summary>
		/// Content serialization and InnerProperty persistence store the Line's own settings as
		/// nested content rather than a replacement instance, which matches the getter-only
		/// property.
		/// </summary>
		[
		Description("Expand to see line properties used to draw line markers."),
		DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content),
		PersistenceMode(PersistenceMode.InnerProperty),
		NotifyParentPropertyAttribute(true),
		Browsable(true),
		ReadOnly(true) 
		]
		public Line MarkerOpenLine
		{
			get 
			{ 
				return propMarkerOpenLine;
			}
		}

		[
		Description("Set to true to use the MarkerOpenLine."),
		DefaultValue(false),
		NotifyParentPropertyAttribute(true),
		Browsable(true) 
		] 
		public bool MarkerOpenLineEnabled
		{
			get 
			{ 
				return propMarkerOpenLineEnabled;
			}
			set
			{
				// The flag is stored before FireChangedEvent is called, so listeners see the new
				// value; the event is raised even when the value did not change.
				propMarkerOpenLineEnabled = value;
				FireChangedEvent();
			}
		}

		[
		Description("Expand to see line properties used to draw line markers."),
		DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content),
		PersistenceMode(PersistenceMode.InnerProperty),
		NotifyParentPropertyAttribute(true),
		Browsable(true),
		ReadOnly(true) 
		]
		public Line MarkerCloseLine
		{
			get 
			{ 
				return propMarkerCloseLine;
			}
		}

		[
		Description("Set to true to use the MarkerCloseLine."),
		DefaultValue(false),
		NotifyParentPropertyAttribute(true),
		Browsable(true) 
		] 
		public bool MarkerCloseLineEnabled
		{
			get 
			{ 
				return propMarkerCloseLineEnabled;
			}
			set
			{
				propMarkerCloseLineEnabled = value;
				FireChangedEvent();
			}
		}

		[
		Description("Expand to see line properties used to draw line markers."),
		DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content),
		PersistenceMode(PersistenceMode.InnerProperty),
		NotifyParentPropertyAttribute(true),
		Browsable(true),
		ReadOnly(true) 
		]
		public Line MarkerHighLine
		{
			get 
			{ 
				return propMarkerHighLine;
			}
		}

		[
		Description("Set to true to use the MarkerHighLine."),
		DefaultValue(false),
		NotifyParentPropertyAttribute(true),
		Browsable(true) 
		] 
		public bool MarkerHighLineEnabled
		{
			get 
			{ 
				return propMarkerHighLineEnabled;
			}
			set
			{
				propMarkerHighLineEnabled = value;
				FireChangedEvent();
			}
		}

		[
		Description("Expand to see line properties used to draw line markers."),
		DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content),
		PersistenceMode(PersistenceMode.InnerProperty),
		NotifyParentPropertyAttribute(true),
		Browsable(true),
		ReadOnly(true) 
		]
		public Line MarkerLowLine
		{
			get 
			{ 
				return propMarkerLowLine;
			}
		}

		[
		Description("Set to true to use the MarkerLowLine."),
		DefaultValue(false),
		NotifyParentPropertyAttribute(true),
		Browsable(true) 
		] 
		public bool MarkerLowLineEnabled
		{
			get 
			{ 
				return propMarkerLowLineEnabled;
			}
			set
			{
				propMarkerLowLineEnabled = value;
				FireChangedEvent();
			}
		}

		/// <summary>
		/// Passes the nested Line's PropertyEventArgs upward unchanged, so listeners on this object
		/// receive that Line's change details.
		/// </summary>
		protected void PropertyChangedHandler(object sender, PropertyEventArgs e)
		{
			FirePropertyChangedEvent(e);
		}
	}
	#endregion

	#region MarkerLinesHighLowConverter
	public class MarkerLinesHighLowConverter : ExpandableObjectConverter 
	{
		public override bool CanConvertTo(ITypeDescriptorContext context, Type destinationType) 
		{
			// Conversion to its own type is reported as supported, and InstanceDescriptor is
			// refused, so this converter never lets designer serialization describe the object as
			// a constructor call.
			if (destinationType == typeof(MarkerLinesHighLow))
				return true;

			if (destinationType == typeof(System.ComponentModel.Design.Serialization.InstanceDescriptor))
				return false;

			return base.CanConvertTo(context, destinationType);
		}

		// Convert from string to the data object
		public override bool CanConvertFrom(ITypeDescriptorContext context, Type sourceType) 
		{
			if (sourceType == typeof(string))
				return true;

			return (base.CanConvertFrom (context, sourceType));
		}

		// Convert the MarkerLinesHighLow instance to a string for the property sheet.
		public override object ConvertTo(ITypeDescriptorContext context, CultureInfo culture, object value, Type destinationType) 
		{
			// Any instance shows as an empty string, which leaves the grid row blank beside its
			// expand button; other values and target types go to the base converter.
			if (destinationType == typeof(string))
				if (value is MarkerLinesHighLow) 
					return "";

			return base.ConvertTo(context, culture, value, destinationType);
		}

		public override object ConvertFrom(ITypeDescriptorContext context, CultureInfo culture, object value) 
		{
			return base.ConvertFrom (context, culture, value);
		}

		/// <summary>
		/// Returning true lets the property grid list the object's properties, so the four Lines
		/// and their flags can be expanded and edited.
		/// </summary>
		public override bool GetPropertiesSupported(ITypeDescriptorContext context) 
		{
			return true;
		}
	}
	#endregion
}

using System;
using System.ComponentModel;
using System.ComponentModel.Design.Serialization;
using System.Globalization;
using System.Reflection;
using System.Security;
using System.Security.Permissions;

using System.Windows;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// AnnotationConverter is a type converter to convert from one Annotation reference to another 
	/// Annotation object reference, which allows for muhiple values to reference the same Annotation object.
	/// </summary>
	public class AnnotationConverter : ExpandableObjectConverter
	{
		#region Public Methods

		/// <summary>
		/// Checks to see if this converter can convert from an Annotation reference to 
		/// another Annotation reference.
		/// </summary>
		/// <param name="context">The ITypeDescriptorContext context</param>
		/// <param name="destinationType">The destination type.</param>
		/// <returns>True if destination type is Annotation</returns>
		public override bool CanConvertTo(ITypeDescriptorContext context, Type destinationType)
		{
			// Lets the designer treat an Annotation-typed property as convertible to itself, so a
			// shared reference can stand without a copy.
			if (destinationType == typeof(Annotation))
			{
				return true;
			}
			else if (destinationType == typeof(InstanceDescriptor))
			{
				return true;			
			}
			return base.CanConvertTo(context, destinationType);
		}

		/// <summary>
		/// Checks to see if this converter can convert from another Annotation reference to 
		/// this annotation object.
		/// </summary>
		/// <param name="context">The ITypeDescriptorContext context.</param>
		/// <param name="sourceType">Data source type.</param>
		/// <returns>True if source type is string.</returns>
		public override bool CanConvertFrom(ITypeDescriptorContext context, Type sourceType)
		{
			if (sourceType == typeof(String))
			{
				 return true;
			}
			
			return base.CanConvertFrom(context, sourceType);
			
		}

		/// <summary>
		/// Called during the serialization of Annotations.
		/// </summary>
		/// <param name="context">The ITypeDescriptorContext context.</param>
		/// <param name="culture">The CultureInfo.</param>
		/// <param name="value">The Annotation reference to convert.</param>
		/// <param name="destinationType">The data type to convert to - an Annotation reference.</param>
		/// <returns>Reference to an annotation object.</returns>
		public override object ConvertTo(ITypeDescriptorContext context, CultureInfo culture, object value, Type destinationType)
		{
			// The string form is the annotation's text, so the property grid shows the text rather
			// than the type name.
			if ((destinationType == typeof(string)) &&  (value is Annotation)) 
			{
				Annotation annotation = (Annotation)value;
				return annotation.Text;
			}
			else if ((destinationType == typeof(InstanceDescriptor)) && (value is Annotation)) 
			{
				// The descriptor names only the empty constructor and passes no arguments, so
				// property values must be persisted by the serializer separately.
				ConstructorInfo constructor = null;
				
				constructor = typeof(Annotation).GetConstructor(Type.EmptyTypes);
				
				// The false flag marks the descriptor as incomplete, telling the serializer to
				// also write the object's properties after construction.
				return new System.ComponentModel.Design.Serialization.InstanceDescriptor(constructor, new object[0], false);
		
			}
			return base.ConvertTo(context, culture, value, destinationType);
		}

		/// <summary>
		/// Converts the annotation reference to another Annotation reference.
		/// </summary>
		/// <param name="context">The ITypeDescriptorContext context.</param>
		/// <param name="culture">The CultureInfo</param>
		/// <param name="value">The data source value.</param>
		/// <returns>Reference to an annotation object.</returns>
		public override object ConvertFrom(ITypeDescriptorContext context, CultureInfo culture, object value)
		{
			// No string parsing is added here, so strings reach the base converter even though
			// CanConvertFrom accepts them.
			return base.ConvertFrom(context, culture, value);
		}
		#endregion
	}
}

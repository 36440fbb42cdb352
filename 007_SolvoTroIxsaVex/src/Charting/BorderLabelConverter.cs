using System;
using System.ComponentModel;
using System.ComponentModel.Design.Serialization;
using System.Globalization;
using System.Reflection;
using System.Security;
using System.Security.Permissions;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// Designer converter for BorderLabel, matching AnnotationConverter but showing the label's
	/// name.
	/// </summary>
	internal class BorderLabelConverter : ExpandableObjectConverter
	{
		#region Public Methods

		/// <summary>
		/// Checks to see if this converter can convert from BorderLabel an BorderLabel
		/// </summary>
		/// <param name="context">A ITypeDescriptorContext context</param>
		/// <param name="destinationType">The destination type</param>
		/// <returns>True if destination type is BorderLabel</returns>
		public override bool CanConvertTo(ITypeDescriptorContext context, Type destinationType) 
		{
			// Allows a BorderLabel reference to stand as a BorderLabel value in the designer.
			if (destinationType == typeof(BorderLabel)) 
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
		/// Checks to see if this converter can convert from BorderLabel to this annotation object.
		/// </summary>
		/// <param name="context">A ITypeDescriptorContext context</param>
		/// <param name="sourceType">Data source type</param>
		/// <returns>True if source type is string</returns>
		public override bool CanConvertFrom(ITypeDescriptorContext context, Type sourceType) 
		{
			// Strings are declared convertible, though ConvertFrom is left to the base converter.
			if (sourceType == typeof(String))
			{
				 return true;
			}
			
			return base.CanConvertFrom (context, sourceType);

			
		}

		/// <summary>
		/// Called during the serialization of Annotations.
		/// </summary>
		public override object ConvertTo(ITypeDescriptorContext context, CultureInfo culture, object value, Type destinationType) 
		{
			if ((destinationType == typeof(string)) &&  (value is BorderLabel)) 
			{
				BorderLabel borderLabel = (BorderLabel) value;
				// The grid shows the Name, which defaults to an empty string.
				return borderLabel.Name;
			}
			else if ((destinationType == typeof(InstanceDescriptor)) && (value is BorderLabel)) 
			{
				ConstructorInfo constructor = null;
				
				// Rebuilds through the parameterless constructor, so the name and other properties
				// come only from property serialization.
				constructor = typeof(BorderLabel).GetConstructor(Type.EmptyTypes);
				
				// False marks the descriptor incomplete, so the serializer writes the remaining
				// properties too.
				return new System.ComponentModel.Design.Serialization.InstanceDescriptor(constructor, new object[0], false);
		
			}
			return base.ConvertTo(context, culture, value, destinationType);
		}
		#endregion
	}
}

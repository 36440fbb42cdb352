/*
 * Handles designer conversion for any SpecialEffectBase value. It shows the value as an empty
 * string in property grids and emits it as a parameterless constructor call on the value's runtime
 * type.
 */
using System;
using System.ComponentModel;
using System.Drawing.Design;
using System.Drawing.Drawing2D;
using System.Reflection;
using System.Web.UI;

namespace SolvoTro.IxsaVex.Charting
{
	public class SpecialEffectBaseConverter : ExpandableObjectConverter
	{
		public override bool CanConvertTo(ITypeDescriptorContext context, Type destinationType)
		{
			if (destinationType == typeof(SpecialEffectBase))
			{
				return true;
			}

			if (destinationType == typeof(System.ComponentModel.Design.Serialization.InstanceDescriptor))
			{
				return true;
			}

			return base.CanConvertTo(context, destinationType);
		}

		public override object ConvertTo(ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value, Type destinationType)
		{
			// convert it to a string
			if (destinationType == typeof(string))
			{
				if (value is SpecialEffectBase)
				{
					// Every special effect shows as empty text here, whatever its type.
					return "";
				}
			}

			// convert it to code
			if (destinationType == typeof(System.ComponentModel.Design.Serialization.InstanceDescriptor))
			{
				if (value is SpecialEffectBase)
				{
					ConstructorInfo constructInfo = null;
					// The descriptor is built from the parameterless constructor
					// of the runtime type of the value.
					constructInfo = value.GetType().GetConstructor(System.Type.EmptyTypes);

					// false marks the description as incomplete, so the constructor call alone is
					// not taken to recreate the object.
					return new System.ComponentModel.Design.Serialization.InstanceDescriptor(constructInfo, new object[]{}, false);
				}
			}

			return base.ConvertTo(context, culture, value, destinationType);
		}
	}
}

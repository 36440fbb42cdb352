/*
 * Controls how an AxisY is converted at design time. CanConvertTo accepts AxisY and
 * InstanceDescriptor targets. ConvertTo turns an AxisY into an empty string or into a descriptor
 * of its parameterless constructor. Every other request, and any exception raised here, falls
 * through to AxisConverter.
 */
using System;
using System.ComponentModel;
using System.Reflection;
using System.Drawing.Design;
using System.ComponentModel.Design.Serialization;
using System.Drawing.Text;
using System.Globalization;

namespace SolvoTro.IxsaVex.Charting 
{
	/// <summary>
	/// This class is necessary to support design time editing implying what properties
	/// we'll allow to see and use at design time.
	/// </summary>
	public class AxisYConverter : AxisConverter
	{
		public override bool CanConvertTo(ITypeDescriptorContext context, Type destinationType)
		{
      try {
          if (destinationType == typeof(AxisY)) {
              return true;
          }
        if(destinationType == typeof(System.ComponentModel.Design.Serialization.InstanceDescriptor)) {
          return true;
        }
      } catch(Exception) {
      }
			return base.CanConvertTo(context, destinationType);
		}

		public override object ConvertTo(ITypeDescriptorContext context, CultureInfo culture,
			object value, Type destinationType)
		{
      try {
        // converting to string ?
        if(destinationType == typeof(string)) {
          // The empty text means no summary is shown beside the axis, and its properties are
          // expanded instead.
          if(value is AxisY) {
            return String.Empty;
          }

        }

        // putting us into instance descriptor ?
        ConstructorInfo constInfo;
        if(destinationType == typeof(System.ComponentModel.Design.Serialization.InstanceDescriptor)) {
          if(value is AxisY) {
            constInfo = typeof(AxisY).GetConstructor(Type.EmptyTypes);
            object[] args = new object[] { };
            // With isComplete set to false, the descriptor only says how to construct the axis, so
            // the serializer must still write its property values separately.
            return new InstanceDescriptor(constInfo,
            args,
            false);

          }
        }
      } catch(Exception) {
      }
      return base.ConvertTo(context, culture, value, destinationType);
		}
	}
}

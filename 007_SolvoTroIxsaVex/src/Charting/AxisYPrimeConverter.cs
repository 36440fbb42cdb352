/*
 * Governs design-time conversion of an AxisYPrime. CanConvertTo reports support for AxisYPrime and
 * InstanceDescriptor targets. ConvertTo yields an empty string, or a descriptor that recreates the
 * axis through its parameterless constructor. Unhandled targets and any exception caught here are
 * passed on to AxisConverter.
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
	public class AxisYPrimeConverter : AxisConverter
	{
		public override bool CanConvertTo(ITypeDescriptorContext context, Type destinationType)
		{
      try {
          if (destinationType == typeof(AxisYPrime)) {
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
          // Returning empty text hides any summary string, leaving the axis to be expanded to show
          // its properties.
          if(value is AxisYPrime) {
            return String.Empty;
          }
        }

        // putting us into instance descriptor ?
        ConstructorInfo constInfo;
        if(destinationType == typeof(System.ComponentModel.Design.Serialization.InstanceDescriptor)) {
          if(value is AxisYPrime) {
            constInfo = typeof(AxisYPrime).GetConstructor(Type.EmptyTypes);
            object[] args = new object[] { };
            // Because isComplete is false, the descriptor covers only construction, and property
            // values must be serialized separately afterwards.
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

/*
 * Type converter for axis objects in a property grid. It lets an axis expand into its child
 * properties and shows an empty string as the collapsed text for any AxisBase. It also accepts
 * strings as a source type and refuses conversion to InstanceDescriptor, so designer code
 * generation cannot take that route.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.Design.Serialization;
using System.Drawing.Design;
using System.Globalization;
using System.Windows.Forms;
using Microsoft.Win32;
namespace SolvoTro.IxsaVex.Charting
{
	#region AxisConverter Class
	public class AxisConverter:ExpandableObjectConverter  
	{		
		#region CanConvertTo
		public override bool CanConvertTo(ITypeDescriptorContext context, Type destinationType)
			{
				// Returning false for InstanceDescriptor stops the base converter from offering
				// constructor-based code serialization for the axis.
				if (destinationType == typeof(AxisBase))
					return true;
				else if (destinationType == typeof(InstanceDescriptor))
					return false;
				return base.CanConvertTo (context, destinationType);
			}
		#endregion

		#region CanConvertFrom
		public override bool CanConvertFrom(ITypeDescriptorContext context, Type sourceType)
			{
				if (sourceType == typeof(String))
					return true;
				return base.CanConvertFrom(context, sourceType);
			}
		#endregion

		#region ConvertTo
		public override object ConvertTo(ITypeDescriptorContext context, CultureInfo culture, object value, Type destinationType)
			{
				if (destinationType == typeof(String) && value is AxisBase)
					return "";
				return base.ConvertTo(context, culture, value, destinationType);
			}
		#endregion

		#region ConvertFrom
		public override object ConvertFrom(ITypeDescriptorContext context, CultureInfo culture, object value)
			{
				return base.ConvertFrom (context, culture, value);
			}

		#endregion

	}
	#endregion
}

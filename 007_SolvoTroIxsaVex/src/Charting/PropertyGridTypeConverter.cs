/*
 * For string display, shows a fixed prompt instead of the value's text, and hands every other
 * destination type to the base TypeConverter.
 */
using System;
using System.Globalization;

using System.ComponentModel;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// Summary description for PropertyGridTypeConverter.
	/// </summary>
	public class PropertyGridTypeConverter : TypeConverter
	{
		public override object ConvertTo(System.ComponentModel.ITypeDescriptorContext pContext, CultureInfo pCulture, Object pValue, Type pDestinationType)
		{
			if (pDestinationType == typeof(System.String))
			{
				return "Click here to edit";
			}

			return base.ConvertTo(pContext, pCulture, pValue, pDestinationType);
		}
	}
}

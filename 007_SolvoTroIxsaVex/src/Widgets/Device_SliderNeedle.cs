/*
 * The slider's needle: a LinearNeedle whose parameterless constructor names it "needle".
 * SliderNeedleConverter refuses InstanceDescriptor conversion and shows an empty string as the
 * needle's text. The slider exposes the needle get-only with content serialization, so the
 * designer writes its properties rather than a constructor call.
 */
using System.ComponentModel;
using System;
using System.Windows.Forms;
using System.ComponentModel.Design;
using System.ComponentModel.Design.Serialization;
using System.Drawing.Design;
using System.Drawing.Drawing2D;
using SolvoTro.IxsaVex.Charting;

namespace SolvoTro.IxsaVex.Widgets
{
	[BrowsableAttribute(true),
	TypeConverterAttribute(typeof(SliderNeedleConverter)),
	DescriptionAttribute("Expand to see the Needle Options"),
	CLSCompliant(true)]
	public class SliderNeedle : LinearNeedle
	{
		public SliderNeedle() : base("needle")
		{
		}
		
		public SliderNeedle(string needleName) : base(needleName)
		{
		}
	}
	
	/// <summary>
	/// @exclude
	/// </summary>
	class SliderNeedleConverter : ExpandableObjectConverter
	{
		public override bool CanConvertTo(ITypeDescriptorContext context, Type destinationType)
		{
			if(destinationType == typeof(SliderNeedle))
				return true;

			// False here, unlike LinearNeedleConverter, so this needle is never described to the
			// designer as a constructor call.
			if(destinationType == typeof(InstanceDescriptor))
				return false;
			
			return base.CanConvertTo(context, destinationType);		
		}

		public override bool CanConvertFrom(ITypeDescriptorContext context, Type sourceType)
		{
			if(sourceType == typeof(string))
				return true;

			return base.CanConvertFrom(context, sourceType);		
		}

		public override object ConvertTo(ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value, Type destinationType)
		{
			// The collapsed text in a property grid is blank rather than the needle's name.
			if (destinationType == typeof(string) && value is SliderNeedle)
			{
				return "";
			}
			return base.ConvertTo(context, culture, value, destinationType);

		}
	}
}

using System;
using System.ComponentModel;
using System.Xml;
using SolvoTro.IxsaVex.SeriesData;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// Represents the Y axis in a 3D chart.
	/// </summary>
	[Browsable(true)]
	public class Axis3DY : Axis3DLinear
	{
		/// <summary>
		/// default constructor
		/// </summary>
		public Axis3DY()
		{
		}

		/// <summary>
		/// Returns the series component charted on this axis: SeriesComponent.Y
		/// </summary>
		/// <returns></returns>
		public override SeriesComponent GetSeriesComponentType()
		{
			return SeriesComponent.Y;
		}

		/// <summary>
		/// Returns the axis' type: AxisTypes.Y3D
		/// </summary>
		/// <returns></returns>
		public override AxisTypes GetAxisType()
		{
			return AxisTypes.Y3D;
		}

		protected override void WriteToXmlNode(System.Xml.XmlDocument doc, 
			TemplateFlags flags, System.Xml.XmlElement element)
		{
			try
			{
				// When the template excludes this axis, base settings are neither written nor
				// read.
				if( flags.Ignore3DYAxis )
				{
					return;
				}
				base.WriteToXmlNode( doc, flags, element );
			}
			catch( Exception )
			{
			}
		}

		protected override void ReadFromXmlNode( XmlNode node, TemplateFlags flags)
		{
			try
			{
				// Skips reading so this axis keeps its current settings.
				if( flags.Ignore3DYAxis )
				{
					return;
				}
				base.ReadFromXmlNode( node, flags );
			}
			catch( Exception )
			{
			}
		}

		/// <summary>
		/// Returns the name of this class.
		/// </summary>
		/// <returns></returns>
		public override string ToString()
		{
			return "Axis3DY";
		}
	}
}

using System;
using System.ComponentModel;
using System.Xml;
using SolvoTro.IxsaVex.SeriesData;
using SolvoTro.IxsaVex.Charting;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// Represents the X axis in a 3D chart.
	/// </summary>
	[Browsable(true)]
	public class Axis3DX : Axis3DLinear
	{
		/// <summary>
		/// Determines the size of the gap between the sets of bars (0 to 100).
		/// </summary>
		[Description( "Determines the size of the gap between the sets of bars (0 to 100)." )]
		[NotifyParentProperty(true)]
		[DefaultValue( 20 )]
		public int BarGap
		{
			get
			{
				return this.barGap;
			}
			set
			{
				// Stored without range checks; values outside 0 to 100 are kept as given.
				this.barGap = value;
				FireRecalcLayoutEvent();
			}
		}
		/// <summary>
		/// Changing this drops any cached sort order so it is rebuilt on the next layout.
		/// </summary>
		[Description( "Sorts chart data point values in the first series if set to true." )]
		[NotifyParentProperty(true)]
		[DefaultValue( false )]
		public bool IsPareto
		{
			get
			{
				return this.propIsPareto;
			}
			set
			{
				this.propIsPareto = value;
				// The cached order was built for the previous setting and must not outlive it.
				ClearSortedDataPoints();
				FireRecalcLayoutEvent();
			}
		}

		internal int barGap = 20;
		internal bool propIsPareto = false;
		/// <summary>
		/// This array will represent an array of data point indicies in sorted order.
		/// </summary>
		int[] sortedDataPoints = null;
		/// <summary>
		/// First data point that sortedDataPoints[0] stands for; the array is offset by this value.
		/// </summary>
		int startDataPoint = 0;

		/// <summary>
		/// default constructor
		/// </summary>
		public Axis3DX()
		{
			AxisMode = AxisMode.Category;
		}

		/// <summary>
		/// The array is held by reference, not copied.
		/// </summary>
		internal void SetSortedDataPoints( int[] array, int start )
		{
			this.sortedDataPoints = array;
			this.startDataPoint = start;
		}

		internal void ClearSortedDataPoints()
		{
			this.sortedDataPoints = null;
			this.startDataPoint = 0;
		}

		internal bool IsSortedDataArrayNull()
		{
			if( sortedDataPoints == null )
			{
				return true;
			}
			return false;
		}

		/// <summary>
		/// Maps a data point to its sorted position; with start 5 and array {2,0,1}, point 6 maps
		/// to 0. Points outside the cached window, or any point when nothing is cached, map to
		/// themselves.
		/// </summary>
		internal int GetSortedDataPoint( int dataPoint )
		{
			if( this.sortedDataPoints == null )
			{
				return dataPoint;
			}
			int index = dataPoint - this.startDataPoint;
			if( ( index >= 0 ) && ( index < sortedDataPoints.Length ) )
			{
				return this.sortedDataPoints[index];
			}
			else
			{
				return dataPoint;
			}
		}

		/// <summary>
		/// Returns the series component charted on this axis: SeriesComponent.X
		/// </summary>
		/// <returns></returns>
		public override SeriesComponent GetSeriesComponentType()
		{
			return SeriesComponent.X;
		}

		/// <summary>
		/// Returns the axis' type: AxisTypes.X3D
		/// </summary>
		/// <returns></returns>
		public override AxisTypes GetAxisType()
		{
			return AxisTypes.X3D;
		}

		/// <summary>
		/// Serializes this object's properties to an XmlTextWriter.
		/// </summary>
		/// <param name="writer"></param>
		/// <param name="flags"></param>
		protected override void SerializeToElement( System.Xml.XmlTextWriter writer, TemplateFlags flags )
		{
			try
			{
				writer.WriteElementString( "barGap", this.BarGap.ToString() );
				// Field order must match SerializeFromElement, which reads barGap then isPareto in
				// sequence.
				writer.WriteElementString( "isPareto", this.IsPareto.ToString() );
			}
			catch( Exception )
			{
			}
		}

		/// <summary>
		/// Serializes this object's properties from an XmlTextReader.
		/// </summary>
		/// <param name="reader"></param>
		/// <param name="flags"></param>
		protected override void SerializeFromElement( System.Xml.XmlTextReader reader, TemplateFlags flags )
		{
			try
			{
				// A missing or malformed element stops reading at that point; earlier values stay
				// set.
				this.BarGap = Convert.ToInt32( reader.ReadElementString("barGap") );
				this.IsPareto = Convert.ToBoolean( reader.ReadElementString("isPareto") );
			}
			catch( Exception )
			{
			}
		}

		protected override void WriteToXmlNode(System.Xml.XmlDocument doc, 
			TemplateFlags flags, System.Xml.XmlElement element)
		{
			try
			{
				// When the template excludes this axis, neither base nor own settings are written.
				if( flags.Ignore3DXAxis )
				{
					return;
				}
				base.WriteToXmlNode( doc, flags, element );

				// Defaults may be left out of the template; ReadFromXmlNode then keeps the current
				// value.
				if( ! XmlHelper.IgnoreDefaultValue( flags, this, "BarGap" ) )
				{
					XmlHelper.WriteElementString( doc, element, "barGap", this.BarGap.ToString() );
				}
				if( ! XmlHelper.IgnoreDefaultValue( flags, this, "IsPareto" ) )
				{
					XmlHelper.WriteElementString( doc, element, "isPareto", this.IsPareto.ToString() );
				}
			}
			catch( Exception )
			{
			}
		}

		protected override void ReadFromXmlNode( XmlNode node, TemplateFlags flags)
		{
			try
			{
				if( flags.Ignore3DXAxis )
				{
					return;
				}
				base.ReadFromXmlNode( node, flags );

				// Absent elements leave the current value unchanged rather than resetting to the
				// default.
				if( XmlHelper.DoesElementExist( node, "barGap" ) )
				{
					this.BarGap = XmlHelper.ReadElementInt( node, "barGap" );
				}
				if( XmlHelper.DoesElementExist( node, "isPareto" ) )
				{
					this.IsPareto = XmlHelper.ReadElementBoolean( node, "isPareto" );
				}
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
			return "Axis3DX";
		}
	} 
}

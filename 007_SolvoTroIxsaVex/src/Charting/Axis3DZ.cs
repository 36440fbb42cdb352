using System;
using System.ComponentModel;
using SolvoTro.IxsaVex.SeriesData;
using System.Xml;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// Represents the Z axis in a 3D chart.
	/// </summary>
	[Browsable(true)]
	public class Axis3DZ : Axis3DLinear
	{
		/// <summary>
		/// Determines the size of the gap between the sets of bars (0 to 100).
		/// </summary>
		[NotifyParentProperty(true)]
		[DefaultValue( 20 )]
		[Description( "Determines the size of the gap between the sets of bars (0 to 100)." )]
		public int BarGap
		{
			get
			{
				return this.propBarGap;
			}
			set
			{
				this.propBarGap = value;
				FireRecalcLayoutEvent();
			}
		}

		/// <summary>
		/// Determines how large bars will be in the z direction (e.g. 0.25, 1, 8, etc.)
		/// </summary>
		[NotifyParentProperty(true)]
		[DefaultValue( 1.0F )]
		[Description( "Determines how large bars will be in the z direction (e.g. 0.25, 1, 8, etc.)" )]
		public float BarDepthToWidthRatio
		{
			get
			{
				return this.propBarDepthToWidthRatio;
			}
			set
			{
				this.propBarDepthToWidthRatio = value;
				FireRecalcLayoutEvent();
			}
		}

		internal int propBarGap = 20;
		/// <summary>
		/// Depth ratio 1 makes bars as deep as they are wide; 0.25 makes them a quarter as deep.
		/// </summary>
		internal float propBarDepthToWidthRatio = 1;

		/// <summary>
		/// default constructor
		/// </summary>
		public Axis3DZ()
		{
			AxisMode = AxisMode.Category;
		}

		/// <summary>
		/// Returns the series component charted on this axis: SeriesComponent.Z
		/// </summary>
		/// <returns></returns>
		public override SeriesComponent GetSeriesComponentType()
		{
			return SeriesComponent.Z;
		}

		/// <summary>
		/// Returns the axis' type: AxisTypes.Z3D
		/// </summary>
		/// <returns></returns>
		public override AxisTypes GetAxisType()
		{
			return AxisTypes.Z3D;
		}

		/// <summary>
		/// Reconcile the axis to the data being charted on it.
		///  setup maxAxisValueCalculated and minAxisValueCalculated.
		///
		///  Since a Z axis is different than an X or Y axis, since we can't look at the 
		///  DataArray for each SeriesDrawing, we have to ask the chart type helper for 
		///  the data extents.
		/// </summary>
		/// <param name="seriesDrawingList">A list of all series.</param>
		/// <param name="chartTypeHelper">The chart type helper.</param>
		/// <param name="startDataPoint">The first data point to consider.</param>
		/// <param name="endDataPoint">The last data point to consider.</param>
		public override void ReconcileAxisToData( 
			SeriesDrawingCollection seriesDrawingList, // doesn't get changed.
			ChartTypeBase chartTypeHelper, // doesn't get changed.
			int startDataPoint,
			int endDataPoint)
		{
			try
			{
				// first we need to get the axis ranges.
				this.minAxisValueCalculated = 0;
				this.maxAxisValueCalculated = 0;
				this.totalDataPoints = 0;

				double a, b;
				int c;
				// The helper supplies min, max and point count, since a Z extent depends on the
				// chart type.
				chartTypeHelper.GetAxisData(this, seriesDrawingList, 
					startDataPoint, endDataPoint, out a, out b, out c);

				this.minAxisValueCalculated = a;
				this.maxAxisValueCalculated = b;
				this.totalDataPoints = c;

				// In category mode the range runs over point indices: 5 points give 0 to 4, or 0
				// to 5 when gap aligned.
				if( AxisMode.Category == this.AxisMode )
				{
					this.maxAxisValueCalculated = this.totalDataPoints - 1;
					if( this.IsGapAligned && AxisMode.Category == this.AxisMode )
					{
						this.maxAxisValueCalculated += 1;
					}
				}

				// With no data the axis falls back to 10 points and a max of 10, so the scale is
				// never empty.
				if (this.totalDataPoints == 0)
				{
					this.totalDataPoints = 10;
					this.maxAxisValueCalculated = 10;
				}

			}
			catch( Exception )
			{
			}
		}

		/// <summary>
		/// Serializes this objects properties to an XmlTextWriter.
		/// </summary>
		/// <param name="writer"></param>
		/// <param name="flags"></param>
		protected override void SerializeToElement( System.Xml.XmlTextWriter writer, TemplateFlags flags )
		{
			try
			{
				writer.WriteElementString( "barGap", this.BarGap.ToString() );
				// Written with current culture formatting, so reading back under another culture
				// may fail.
				writer.WriteElementString( "barDepthToWidthRatio", this.BarDepthToWidthRatio.ToString() );
			}
			catch( Exception )
			{
			}
		}

		/// <summary>
		/// Serializes this objects properties from an XmlTextReader.
		/// </summary>
		/// <param name="reader"></param>
		/// <param name="flags"></param>
		protected override void SerializeFromElement( System.Xml.XmlTextReader reader, TemplateFlags flags )
		{
			try
			{
				// Elements are read in the order written; a mismatch aborts the rest of the read.
				this.BarGap = Convert.ToInt32( reader.ReadElementString("barGap") );
				this.BarDepthToWidthRatio = Convert.ToSingle( reader.ReadElementString("barDepthToWidthRatio") );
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
				if( flags.Ignore3DZAxis )
				{
					return;
				}
				base.WriteToXmlNode( doc, flags, element );

				// Defaults may be left out of the template; absent elements are skipped on read.
				if( ! XmlHelper.IgnoreDefaultValue( flags, this, "BarGap" ) )
				{
					XmlHelper.WriteElementString( doc, element, "barGap", this.BarGap.ToString() );
				}
				if( ! XmlHelper.IgnoreDefaultValue( flags, this, "BarDepthToWidthRatio" ) )
				{
					XmlHelper.WriteElementString( doc, element, "barDepthToWidthRatio", this.BarDepthToWidthRatio.ToString() );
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
				// Skips reading so this axis keeps its current settings.
				if( flags.Ignore3DZAxis )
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
				if( XmlHelper.DoesElementExist( node, "barDepthToWidthRatio" ) )
				{
					this.BarDepthToWidthRatio = XmlHelper.ReadElementSingle( node, "barDepthToWidthRatio" );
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
			return "Axis3DZ";
		}
	}
}

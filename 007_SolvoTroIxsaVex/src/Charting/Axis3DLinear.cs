using System;
using System.ComponentModel;
using System.Drawing;
using System.Collections;
using SolvoTro.IxsaVex.SeriesData;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// Base class for the linear axes of a 3D chart.
	/// </summary>
	[Browsable(true)]
	public class Axis3DLinear : AxisLinear
	{
		/// <summary>
		/// Size of tick marks, used only when the axis is the Z axis in a 3D chart.
		/// </summary>
		[NotifyParentProperty(true)]
		[Browsable(false)]
		[DefaultValue( 4 ) ]
		public override int TickSize
		{
			get
			{
				return this.tickSize;
			}
			set
			{
				this.tickSize = value;
			}
		}

		/// <summary>
		/// Returns or sets the number of minor intervals that appear between each major interval mark on the axis. (not supported in 3D)
		/// </summary>
		[NotifyParentProperty(true)]
		[DefaultValue( 0 )]
		[Browsable(false)]
		public override int MinorTicks
		{
			get
			{
				return this.minorTicks;
			}
			set
			{
				this.minorTicks = value;
			}
		}

		/// <summary>
		/// default constructor
		/// </summary>
		public Axis3DLinear()
		{
		}

		/// <summary>
		/// override AxisLinear's method for preparing the axis for
		/// drawing.
		/// </summary>
		/// <param name="rect"></param>
		public override void PrepareAxisCoordinateSystem( System.Drawing.Rectangle rect )
		{ 
			try
			{
				AxisScaleType currentAxisScale = this.AxisScale;

				// The scale is read into a local before the mode is forced to ValueLinear, so a
				// log or date mode never reaches 3D drawing but the chosen scale still applies.
				if( AxisMode.ValueLog == this.AxisMode ||
					AxisMode.Date == this.AxisMode)
				{
					// default scaling for 3D charts is AxisLinear
					this.AxisMode = AxisMode.ValueLinear;
				}

				// An unknown scale type leaves the active min and max as they were.
				switch( currentAxisScale )
				{
					// ZeroOrigin keeps zero inside the range: data from 5 to 40 gives 0 to 40,
					// data from -10 to -2 gives -10 to 0.
					case AxisScaleType.ZeroOrigin:

						this.activeMaxValue = this.maxAxisValueCalculated;
						if( this.activeMaxValue < 0 )
						{
							this.activeMaxValue = 0;
						}

						if( this.minAxisValueCalculated > 0 )
						{
							this.activeMinValue = 0;
						}
						else
						{
							this.activeMinValue = this.minAxisValueCalculated;
						}


						break;

					case AxisScaleType.UserDefined:

						// A user range is used only when max is above min, and it can only widen
						// the data range, never clip it: user 0 to 50 with data -3 to 80 gives -3
						// to 80.
						if( this.userMaxValue > this.userMinValue )
						{
							if( this.userMaxValue < this.maxAxisValueCalculated )
							{
								this.activeMaxValue = this.maxAxisValueCalculated;
							}
							else
							{
								this.activeMaxValue = this.userMaxValue;
							}

							if( this.minAxisValueCalculated < this.userMinValue )
							{
								this.activeMinValue = this.minAxisValueCalculated;
							}
							else
							{
								this.activeMinValue = this.userMinValue;
							}							
						}
						else
						{
							this.activeMaxValue = this.maxAxisValueCalculated;
							this.activeMinValue = this.minAxisValueCalculated;
						}

						break;

					case AxisScaleType.BestFit:

						this.activeMaxValue = this.maxAxisValueCalculated;
						this.activeMinValue = this.minAxisValueCalculated;

						break;

					case AxisScaleType.AutoRound:

						// A positive MajorTickCount takes precedence; otherwise rounding follows
						// majorTickInterval.
						if( this.MajorTickCount > 0 )
						{
							AutoRoundValuesForTickCount( this.minAxisValueCalculated, this.maxAxisValueCalculated,
								this.MajorTickCount, out this.activeMinValue, out this.activeMaxValue );
						}
						else
						{
							AutoRoundValuesForTickInterval( this.minAxisValueCalculated, this.maxAxisValueCalculated,
								this.majorTickInterval, out this.activeMinValue, out this.activeMaxValue );
						}

						break;

					case AxisScaleType.SmartScaling:

						if( this.MajorTickCount > 0 )
						{
							SmartScalingValuesForTickCount( this.minAxisValueCalculated, this.maxAxisValueCalculated,
								this.MajorTickCount, out this.activeMinValue, out this.activeMaxValue );
						}
						else
						{
							SmartScalingValuesForTickInterval( this.minAxisValueCalculated, this.maxAxisValueCalculated,
								this.majorTickInterval, out this.activeMinValue, out this.activeMaxValue );
						}

						break;
				}
			}
			catch( Exception )
			{
			}

		}

		/// <summary>
		/// Every series belongs to a 3D axis.
		/// </summary>
		/// <param name="seriesDrawing"></param>
		/// <returns></returns>
		public override bool DoesSeriesBelongToAxis( SeriesDrawing seriesDrawing )
		{
			// Every series is plotted against the 3D axes, so no series is filtered out.
			return true;
		}

		/// <summary>
		/// 3D axes generate no drawing objects here.
		/// </summary>
		/// <param name="visualGridObjList"></param>
		/// <param name="visualAxisList"></param>
		/// <param name="axisMap"></param>
		public override void GenerateDrawingObjects( ArrayList visualGridObjList, 
			ArrayList visualAxisList, Hashtable axisMap )
		{
		}
	}
}

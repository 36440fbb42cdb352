/*
 * Event handlers for a chart wizard copy the axis, clipping, margin and pie settings chosen on the
 * form onto the preview chart in gsWizardChart. For the X and Y axes, each handler asks IsChart3D
 * about the chart type's name and writes to Axis3DX or Axis3DY for 3D charts, or to AxisX or AxisY
 * otherwise; the Z axis handlers only touch Axis3DZ. Text boxes are parsed inside try/catch: on
 * bad input they show a resource message, refocus the box and leave the chart alone. Accepted
 * values are applied, then most handlers call RecalcLayout and SetIsDirty(true). Major tick
 * interval and tick count are kept exclusive per axis, and the clipping choices are remembered in
 * the isXClip fields so they survive a trip through 3D.
 */
using System;
using System.Windows.Forms;
using System.ComponentModel;
using System.Drawing;
using SolvoTro.IxsaVex.Charting;
using SolvoTro.IxsaVex.Designer;
using System.Drawing.Drawing2D;

namespace SolvoTro.IxsaVex.Designer
{
	public partial class VBChartWizard : WizardBaseChartDesigner
	{
		// For X Axis Minor Ticks
		private void txtXMinorTick_TextChanged( object sender, EventArgs e )
		{
			// Runs on every keystroke. Int32.Parse accepts surrounding spaces, so " -3" parses to
			// -3 and is reset to 0. Text such as "abc", or a number too large for an int, throws;
			// the catch then shows the message and nothing is applied.
			int m_XAxisMinorTicks = 0;
			bool Result = false;
			try
			{
				if( txtXMinorTick.Text.Trim() != String.Empty )
				{
					m_XAxisMinorTicks = Int32.Parse( txtXMinorTick.Text );
					if( m_XAxisMinorTicks < 0 )
					{
						// Writing a different Text from inside TextChanged raises the event again.
						// The nested call then parses "0" and applies it.
						txtXMinorTick.Text = "0";
						m_XAxisMinorTicks = 0;
					}
				}
				else
				{
					txtXMinorTick.Text = "0";
					m_XAxisMinorTicks = 0;
				}
				Result = true;
			}
			catch
			{
				MessageBox.Show( resourceManager.GetString( "Axis_HelpMsg_IntegerValue_Text" ) );
				Result = false;
				txtXMinorTick.Focus();
			}
			// Result stays false after a parse failure. The chart keeps its previous MinorTicks,
			// and the dirty flag is not set.
			if( Result )
			{
                // The chart type's enum name is passed as a string. That choice decides whether
                // the 3D axis or the 2D axis gets the value.
                if( IsChart3D( gsWizardChart.Chart.ChartType.ToString() ) )
				{
					gsWizardChart.Chart.Grid.Axis3DX.MinorTicks = m_XAxisMinorTicks;
				}
				else
				{
					gsWizardChart.Chart.Grid.AxisX.MinorTicks = m_XAxisMinorTicks;
				}
				gsWizardChart.Chart.RecalcLayout( );
				SetIsDirty( true );
			}
		}

		// For X Axis GridLines
		private void chkXAxisGridLine_CheckStateChanged( object sender, EventArgs e )
		{
			// Turns grid lines on or off for the active X axis. The grid line colour picker is
			// enabled only while grid lines are on, so a colour can't be picked for lines that
			// aren't drawn.
			if( IsChart3D( gsWizardChart.Chart.ChartType.ToString() ) )
			{
				gsWizardChart.Chart.Grid.Axis3DX.GridLinesOn = chkXAxisGridLine.Checked;
			}
			else
			{
				gsWizardChart.Chart.Grid.AxisX.GridLinesOn = chkXAxisGridLine.Checked;
			}
			if( chkXAxisGridLine.Checked )
			{
				colorPickerXAxisGridLineColor.Enabled = true;
			}
			else
			{
				colorPickerXAxisGridLineColor.Enabled = false;
			}
			gsWizardChart.Chart.RecalcLayout( );
			SetIsDirty( true );
		}

		// For X Axis Color
		private void colorPickerXAxisColor_ColorChanged( object sender, EventArgs e )
		{
			// Colours the X axis line itself. The grid line colour is set separately, through
			// GridLineProperties, by the handler below.
			if( IsChart3D( gsWizardChart.Chart.ChartType.ToString() ) )
			{
				gsWizardChart.Chart.Grid.Axis3DX.Color = colorPickerXAxisColor.Color;
			}
			else
			{
				gsWizardChart.Chart.Grid.AxisX.Color = colorPickerXAxisColor.Color;
			}
			gsWizardChart.Chart.RecalcLayout( );
			SetIsDirty( true );
		}

		// For X Axis Gridline Color
		private void colorPickerXAxisGridLineColor_ColorChanged( object sender, EventArgs e )
		{
			if( IsChart3D( gsWizardChart.Chart.ChartType.ToString() ) )
			{
				gsWizardChart.Chart.Grid.Axis3DX.GridLineProperties.Color	= colorPickerXAxisGridLineColor.Color;
			}
			else
			{
				gsWizardChart.Chart.Grid.AxisX.GridLineProperties.Color	= colorPickerXAxisGridLineColor.Color;
			}
			gsWizardChart.Chart.RecalcLayout( );
			SetIsDirty( true );
		}

		// Axis Mode is Category
		private void radioButtonXAxisModeCategory_CheckedChanged( object sender, EventArgs e )
		{
			// CheckedChanged is raised both for the radio button losing its check and for the one
			// gaining it. The guard lets only the newly checked button write AxisMode. The value
			// is written to the 2D AxisX even when the chart is 3D.
			if( radioButtonXAxisModeCategory.Checked )
			{
				gsWizardChart.Chart.Grid.AxisX.AxisMode		= AxisMode.Category;
				gsWizardChart.Chart.RecalcLayout( );
				SetIsDirty( true );
			}
		}

		// Axis Mode is Numeric
		private void radioButtonXAxisModeNumeric_CheckedChanged( object sender, EventArgs e )
		{
			if( radioButtonXAxisModeNumeric.Checked )
			{
				gsWizardChart.Chart.Grid.AxisX.AxisMode		= AxisMode.Numeric;
				gsWizardChart.Chart.RecalcLayout( );
				SetIsDirty( true );
			}
		}

		/// <summary>
		/// Compares the raw text, so only an exact "0" counts as zero. For example, interval "0"
		/// with count "0" disables the grid line checkbox, but "0.0" or "00" leave it enabled.
		/// </summary>
		private void CheckAxisYTickIntervalAndTickCount()
		{
			if( txtYTickInterval.Text == "0" &&
				txtYTickCount.Text == "0" )
			{
				chkYAxisGridLine.Enabled				= false;
			}
			else
			{
				chkYAxisGridLine.Enabled				= true;
			}
		}

		private void radioYTickInterval_CheckedChanged( object sender, EventArgs e )
		{
			if( radioYTickInterval.Checked )
			{				
				// The count box is emptied to "0" before CheckAxisYTickIntervalAndTickCount runs.
				// The check therefore sees a zero count and decides from the interval box alone.
				txtYTickCount.Enabled					= false;
				txtYTickCount.Text						= "0";
				txtYTickInterval.Enabled				= true;

		        if( IsChart3D( gsWizardChart.Chart.ChartType.ToString() ) )
				{
					// The interval is read from the box's current text, and MajorTickCount is set
					// to 0. That leaves only the interval rule active on the chart.
					gsWizardChart.Chart.Grid.Axis3DY.MajorTickInterval	= Double.Parse( txtYTickInterval.Text );					
					gsWizardChart.Chart.Grid.Axis3DY.MajorTickCount		= 0;
				}
				else
				{
					gsWizardChart.Chart.Grid.AxisY.MajorTickInterval	= Double.Parse( txtYTickInterval.Text );
					gsWizardChart.Chart.Grid.AxisY.MajorTickCount		= 0;
				}

				gsWizardChart.Chart.RecalcLayout( );
				CheckAxisYTickIntervalAndTickCount();
				SetIsDirty( true );
			}
		}

		private void radioYMajorTickCount_CheckedChanged( object sender, EventArgs e )
		{
			if( radioYMajorTickCount.Checked )
			{
				// Mirror of the interval case. The interval box is locked and set to "0", and the
				// chart gets interval 0.0 plus the parsed count.
				txtYTickInterval.Enabled				= false;
				txtYTickCount.Enabled					= true;
				txtYTickInterval.Text					= "0";

				if( IsChart3D( gsWizardChart.Chart.ChartType.ToString() ) )
				{
					gsWizardChart.Chart.Grid.Axis3DY.MajorTickInterval	= 0.0;
					gsWizardChart.Chart.Grid.Axis3DY.MajorTickCount		= Int32.Parse( txtYTickCount.Text );
				}
				else
				{
					gsWizardChart.Chart.Grid.AxisY.MajorTickInterval	= 0.0;
					gsWizardChart.Chart.Grid.AxisY.MajorTickCount		= Int32.Parse( txtYTickCount.Text );
				}
				gsWizardChart.Chart.RecalcLayout( );
				CheckAxisYTickIntervalAndTickCount();
				SetIsDirty( true );
			}
		}

		/// <summary>
		/// Runs when focus leaves the box, not on each keystroke. Double.Parse allows fractions, so
		/// "2.5" gives ticks every 2.5 units, while "-1" is clamped to 0 and empty text becomes 0.
		/// </summary>
		private void txtYTickInterval_Leave( object sender, EventArgs e )
		{
			double m_YAxisMajorTickInterval = 0;
			bool Result = false;
			try
			{
				if( txtYTickInterval.Text.Trim() != String.Empty )
				{
					m_YAxisMajorTickInterval = Double.Parse( txtYTickInterval.Text );
					if( m_YAxisMajorTickInterval < 0 )
					{
						txtYTickInterval.Text = "0";
						m_YAxisMajorTickInterval = 0;
					}
				}
				else
				{
					txtYTickInterval.Text = "0";
					m_YAxisMajorTickInterval = 0;
				}
				Result = true;
			}
			catch
			{
				MessageBox.Show( resourceManager.GetString( "Axis_HelpMsg_IntegerValue_Text" ) );
				Result = false;
				// The box is a Leave handler, so refocusing it returns the user to the box that
				// holds the bad text.
				txtYTickInterval.Focus();
			}

			if( Result )
			{
				if( IsChart3D( gsWizardChart.Chart.ChartType.ToString() ) )
				{
					// MajorTickCount is zeroed before the interval is written, so the count can't
					// compete with the new interval.
					gsWizardChart.Chart.Grid.Axis3DY.MajorTickCount		= 0;
					gsWizardChart.Chart.Grid.Axis3DY.MajorTickInterval	= m_YAxisMajorTickInterval;
				}
				else
				{
					gsWizardChart.Chart.Grid.AxisY.MajorTickCount		= 0;
					gsWizardChart.Chart.Grid.AxisY.MajorTickInterval	= m_YAxisMajorTickInterval;
				}
				gsWizardChart.Chart.RecalcLayout( );
				CheckAxisYTickIntervalAndTickCount();
				SetIsDirty( true );
			}
		}

		/// <summary>
		/// Unlike the interval Leave handler, this one writes only MajorTickCount and leaves
		/// MajorTickInterval on the chart as it is.
		/// </summary>
		private void txtYTickCount_Leave( object sender, EventArgs e )
		{
			int m_YAxisMajorTickCount = 0;
			bool Result = false;
			try
			{
				if( txtYTickCount.Text.Trim() != String.Empty )
				{
					m_YAxisMajorTickCount = Int32.Parse( txtYTickCount.Text );
					if( m_YAxisMajorTickCount < 0 )
					{
						txtYTickCount.Text = "0";
						m_YAxisMajorTickCount = 0;
					}
				}
				else
				{
					txtYTickCount.Text = "0";
					m_YAxisMajorTickCount = 0;
				}
				Result = true;
			}
			catch
			{
				MessageBox.Show( resourceManager.GetString( "Axis_HelpMsg_IntegerValue_Text" ) );
				Result = false;
				txtYTickCount.Focus();
			}
			if( Result )
			{
				if( IsChart3D( gsWizardChart.Chart.ChartType.ToString() ) )
				{
					gsWizardChart.Chart.Grid.Axis3DY.MajorTickCount		= m_YAxisMajorTickCount;
				}
				else
				{
					gsWizardChart.Chart.Grid.AxisY.MajorTickCount		= m_YAxisMajorTickCount;
				}
				gsWizardChart.Chart.RecalcLayout( );
				CheckAxisYTickIntervalAndTickCount();
				SetIsDirty( true );
			}
		}

		/// <summary>
		/// Same parse, clamp and default rules as the X minor tick handler, applied to the active Y
		/// axis.
		/// </summary>
		private void txtYMinorTick_TextChanged( object sender, EventArgs e )
		{
			int m_YAxisMinorTicks = 0;
			bool Result = false;
			try
			{
				if( txtYMinorTick.Text.Trim() != String.Empty )
				{
					m_YAxisMinorTicks = Int32.Parse( txtYMinorTick.Text );
					if( m_YAxisMinorTicks < 0 )
					{
						txtYMinorTick.Text = "0";
						m_YAxisMinorTicks = 0;
					}
				}
				else
				{
					txtYMinorTick.Text = "0";
					m_YAxisMinorTicks = 0;
				}
				Result = true;
			}
			catch
			{
				MessageBox.Show( resourceManager.GetString( "Axis_HelpMsg_IntegerValue_Text" ) );
				Result = false;
				txtYMinorTick.Focus();
			}
			if( Result )
			{
				if( IsChart3D( gsWizardChart.Chart.ChartType.ToString() ) )
				{
					gsWizardChart.Chart.Grid.Axis3DY.MinorTicks = m_YAxisMinorTicks;
				}
				else
				{
					gsWizardChart.Chart.Grid.AxisY.MinorTicks = m_YAxisMinorTicks;
				}
				gsWizardChart.Chart.RecalcLayout( );
				SetIsDirty( true );
			}
		}


		// For Y Axis GridLines
		private void chkYAxisGridLine_CheckStateChanged( object sender, EventArgs e )
		{
			// Same pairing as for X: grid lines on or off, with the Y grid line colour picker
			// enabled only while they are on.
			if( IsChart3D( gsWizardChart.Chart.ChartType.ToString() ) )
			{
				gsWizardChart.Chart.Grid.Axis3DY.GridLinesOn = chkYAxisGridLine.Checked;
			}
			else
			{
				gsWizardChart.Chart.Grid.AxisY.GridLinesOn = chkYAxisGridLine.Checked;
			}
			if( chkYAxisGridLine.Checked )
			{
				colorPickerYAxisGridLineColor.Enabled = true;
			}
			else
			{
				colorPickerYAxisGridLineColor.Enabled = false;
			}
			gsWizardChart.Chart.RecalcLayout( );
			SetIsDirty( true );
		}

		// For Y Axis Color
		private void colorPickerYAxisColor_ColorChanged( object sender, EventArgs e )
		{
			if( IsChart3D( gsWizardChart.Chart.ChartType.ToString() ) )
			{
				gsWizardChart.Chart.Grid.Axis3DY.Color = colorPickerYAxisColor.Color;
			}
			else
			{
				gsWizardChart.Chart.Grid.AxisY.Color = colorPickerYAxisColor.Color;
			}
			gsWizardChart.Chart.RecalcLayout( );
			SetIsDirty( true );
		}

		// For Y Axis GridLine Color
		private void colorPickerYAxisGridLineColor_ColorChanged( object sender, EventArgs e )
		{
			if( IsChart3D( gsWizardChart.Chart.ChartType.ToString() ) )
			{
				gsWizardChart.Chart.Grid.Axis3DY.GridLineProperties.Color	= colorPickerYAxisGridLineColor.Color;
			}
			else
			{
				gsWizardChart.Chart.Grid.AxisY.GridLineProperties.Color	= colorPickerYAxisGridLineColor.Color;
			}
			gsWizardChart.Chart.RecalcLayout( );
			SetIsDirty( true );
		}

		// For Z Axes tab
		private void CheckAxisZTickIntervalAndTickCount()
		{
			// Same exact-text rule as for Y. Only when both Z boxes read "0" is the Z grid line
			// checkbox disabled.
			if( txtZTickInterval.Text == "0" &&
				txtZTickCount.Text == "0" )
			{
				chkZAxisGridLine.Enabled				= false;
			}
			else
			{
				chkZAxisGridLine.Enabled				= true;
			}
		}

		private void radioZTickInterval_CheckedChanged( object sender, EventArgs e )
		{
			if( radioZTickInterval.Checked )
			{
				// The Z axis exists only on 3D charts, so no IsChart3D test is made. The count box
				// is zeroed and locked, and the interval box's text becomes the interval.
				txtZTickCount.Enabled					= false;
				txtZTickCount.Text						= "0";
				txtZTickInterval.Enabled				= true;

				gsWizardChart.Chart.Grid.Axis3DZ.MajorTickInterval	= Double.Parse( txtZTickInterval.Text );
				gsWizardChart.Chart.Grid.Axis3DZ.MajorTickCount		= 0;

				gsWizardChart.Chart.RecalcLayout( );
				CheckAxisZTickIntervalAndTickCount();
				SetIsDirty( true );
			}			
		}

		private void radioZMajorTickCount_CheckedChanged( object sender, EventArgs e )
		{
			if( radioZMajorTickCount.Checked )
			{
				// Locks and zeroes the interval box, then applies the count box's text as the Z
				// major tick count with interval 0.0.
				txtZTickInterval.Enabled				= false;
				txtZTickCount.Enabled					= true;
				txtZTickInterval.Text					= "0";

				gsWizardChart.Chart.Grid.Axis3DZ.MajorTickInterval	= 0.0;
				gsWizardChart.Chart.Grid.Axis3DZ.MajorTickCount		= Int32.Parse( txtZTickCount.Text );

				gsWizardChart.Chart.RecalcLayout( );
				CheckAxisZTickIntervalAndTickCount();
				SetIsDirty( true );
			}
		}

		/// <summary>
		/// For Z, a committed count also forces MajorTickInterval to 0.0, so a leftover interval
		/// can't stay active. Empty or negative input becomes 0.
		/// </summary>
		private void txtZTickCount_Leave( object sender, EventArgs e )
		{
			int m_ZAxisMajorTickCount = 0;
			bool Result = false;
			try
			{
				if( txtZTickCount.Text.Trim() != String.Empty )
				{
					m_ZAxisMajorTickCount = Int32.Parse( txtZTickCount.Text );
					if( m_ZAxisMajorTickCount < 0 )
					{
						txtZTickCount.Text = "0";
						m_ZAxisMajorTickCount = 0;
					}
				}
				else
				{
					txtZTickCount.Text = "0";
					m_ZAxisMajorTickCount = 0;
				}
				Result = true;
			}
			catch
			{
				MessageBox.Show( resourceManager.GetString( "Axis_HelpMsg_IntegerValue_Text" ) );
				Result = false;
				txtZTickCount.Focus();
			}
			if( Result )
			{
				gsWizardChart.Chart.Grid.Axis3DZ.MajorTickInterval	= 0.0;
				gsWizardChart.Chart.Grid.Axis3DZ.MajorTickCount		= m_ZAxisMajorTickCount;

				gsWizardChart.Chart.RecalcLayout( );
				CheckAxisZTickIntervalAndTickCount();
				SetIsDirty( true );
			}
		}

		/// <summary>
		/// Committed interval for Z. Count is set to 0 first, and the parsed and clamped interval
		/// is then written; for example "5" gives interval 5 and count 0.
		/// </summary>
		private void txtZTickInterval_Leave( object sender, EventArgs e )
		{
			double m_ZAxisMajorTickInterval = 0;
			bool Result = false;
			try
			{
				if( txtZTickInterval.Text.Trim() != String.Empty )
				{
					m_ZAxisMajorTickInterval = Double.Parse( txtZTickInterval.Text );
					if( m_ZAxisMajorTickInterval < 0 )
					{
						txtZTickInterval.Text = "0";
						m_ZAxisMajorTickInterval = 0;
					}
				}
				else
				{
					txtZTickInterval.Text = "0";
					m_ZAxisMajorTickInterval = 0;
				}
				Result = true;
			}
			catch
			{
				MessageBox.Show( resourceManager.GetString( "Axis_HelpMsg_IntegerValue_Text" ) );
				Result = false;
				txtZTickInterval.Focus();
			}
			if( Result )
			{
				gsWizardChart.Chart.Grid.Axis3DZ.MajorTickCount		= 0;
				gsWizardChart.Chart.Grid.Axis3DZ.MajorTickInterval	= m_ZAxisMajorTickInterval;

				gsWizardChart.Chart.RecalcLayout( );
				CheckAxisZTickIntervalAndTickCount();
				SetIsDirty( true );
			}
		}

		/// <summary>
		/// Parses, clamps and applies Z minor ticks with the same rules as X and Y, writing
		/// straight to Axis3DZ.
		/// </summary>
		private void txtZMinorTick_TextChanged( object sender, EventArgs e )
		{
			int m_ZAxisMinorTicks = 0;
			bool Result = false;
			try
			{
				if( txtZMinorTick.Text.Trim() != String.Empty )
				{
					m_ZAxisMinorTicks = Int32.Parse( txtZMinorTick.Text );
					if( m_ZAxisMinorTicks < 0 )
					{
						txtZMinorTick.Text = "0";
						m_ZAxisMinorTicks = 0;
					}
				}
				else
				{
					txtZMinorTick.Text = "0";
					m_ZAxisMinorTicks = 0;
				}
				Result = true;
			}
			catch
			{
				MessageBox.Show( resourceManager.GetString( "Axis_HelpMsg_IntegerValue_Text" ) );
				Result = false;
				txtZMinorTick.Focus();
			}
			if( Result )
			{
				gsWizardChart.Chart.Grid.Axis3DZ.MinorTicks = m_ZAxisMinorTicks;
				gsWizardChart.Chart.RecalcLayout( );
				SetIsDirty( true );
			}
		}

		// For Z Axis GridLines
		private void chkZAxisGridLine_CheckStateChanged( object sender, EventArgs e )
		{
			// Toggles Z grid lines and enables the Z grid line colour picker only while they are
			// on.
			gsWizardChart.Chart.Grid.Axis3DZ.GridLinesOn = chkZAxisGridLine.Checked;
			if( chkZAxisGridLine.Checked )
			{
				colorPickerZAxisGridLineColor.Enabled = true;
			}
			else
			{
				colorPickerZAxisGridLineColor.Enabled = false;
			}
			gsWizardChart.Chart.RecalcLayout( );
			SetIsDirty( true );
		}

		// For Z Axis Color
		private void colorPickerZAxisColor_ColorChanged( object sender, EventArgs e )
		{
			gsWizardChart.Chart.Grid.Axis3DZ.Color = colorPickerZAxisColor.Color;
			gsWizardChart.Chart.RecalcLayout( );
			SetIsDirty( true );
		}
		
		// For Z Axis GridLineColor
		private void colorPickerZAxisGridLineColor_ColorChanged( object sender, EventArgs e )
		{
			gsWizardChart.Chart.Grid.Axis3DZ.GridLineProperties.Color	= colorPickerZAxisGridLineColor.Color;
			gsWizardChart.Chart.RecalcLayout( );
			SetIsDirty( true );
		}

		// For Clipping Tab
		private void chkRightMarginClipping_CheckStateChanged( object sender, EventArgs e )
		{
			// The checkbox value is stored in isRightClip as well as on the chart.
			// SetClippingAsPerChartType can then put it back after the chart has been 3D.
			gsWizardChart.Chart.Grid.ClipToRightMargin = chkRightMarginClipping.Checked;
			isRightClip = chkRightMarginClipping.Checked;
			gsWizardChart.Chart.RecalcLayout( );
			SetIsDirty( true );
		}

		private void chkLeftMarginClipping_CheckStateChanged( object sender, EventArgs e )
		{
			gsWizardChart.Chart.Grid.ClipToLeftMargin = chkLeftMarginClipping.Checked;
			isLeftClip = chkLeftMarginClipping.Checked;
			gsWizardChart.Chart.RecalcLayout( );
			SetIsDirty( true );
		}

		private void chkTopMarginClipping_CheckStateChanged( object sender, EventArgs e )
		{
			gsWizardChart.Chart.Grid.ClipToTopMargin = chkTopMarginClipping.Checked;
			isTopClip = chkTopMarginClipping.Checked;
			gsWizardChart.Chart.RecalcLayout( );
			SetIsDirty( true );
		}

		private void chkBottomMarginClipping_CheckStateChanged( object sender, EventArgs e )
		{
			gsWizardChart.Chart.Grid.ClipToBottomMargin = chkBottomMarginClipping.Checked;
			isBottomClip = chkBottomMarginClipping.Checked;
			gsWizardChart.Chart.RecalcLayout( );
			SetIsDirty( true );
		}

		/// <summary>
		/// Uses whatever ChartType holds when it is called. For 3D it saves the four checkbox
		/// states into the fields and forces all chart clipping off. For 2D it copies the saved
		/// fields back to the chart. Example: right clipping checked in 2D, switch to 3D, and
		/// ClipToRightMargin becomes false while isRightClip stays true; switch back, and it
		/// becomes true again.
		/// </summary>
		private void SetClippingAsPerChartType()
		{
			if( IsChart3D( gsWizardChart.Chart.ChartType.ToString() ) )
			{
				isRightClip              = chkRightMarginClipping.Checked;
				isBottomClip             = chkBottomMarginClipping.Checked;
				isLeftClip               = chkLeftMarginClipping.Checked;
				isTopClip                = chkTopMarginClipping.Checked;

				gsWizardChart.Chart.Grid.ClipToRightMargin  = false;
				gsWizardChart.Chart.Grid.ClipToBottomMargin = false;
				gsWizardChart.Chart.Grid.ClipToLeftMargin   = false;
				gsWizardChart.Chart.Grid.ClipToTopMargin    = false;
				gsWizardChart.Chart.RecalcLayout( );
							
			}
			else
			{
				// Restores from the fields rather than the checkboxes. These are the values last
				// saved by the 3D branch or the clipping handlers.
				gsWizardChart.Chart.Grid.ClipToRightMargin  = isRightClip;
				gsWizardChart.Chart.Grid.ClipToBottomMargin = isBottomClip;
				gsWizardChart.Chart.Grid.ClipToLeftMargin   = isLeftClip;
				gsWizardChart.Chart.Grid.ClipToTopMargin    = isTopClip;
				gsWizardChart.Chart.RecalcLayout( );			
			}
		}

		// For Layout Tab
		private void txtAxisLeftMargin_Leave( object sender, EventArgs e )
		{
			// Margins don't clamp negatives the way tick counts do. Empty text falls back to 40:
			// for example "" becomes 40 in both the box and MarginAxisLeft, while "15" gives 15.
			int m_MarginLeft = 0;
			bool Result = false;
			try
			{
				if( txtAxisLeftMargin.Text.Trim() != String.Empty )
				{
					m_MarginLeft = Int32.Parse( txtAxisLeftMargin.Text );
				}
				else
				{
					txtAxisLeftMargin.Text = "40";
					m_MarginLeft = 40;
				}
				Result = true;
			}
			catch
			{
				MessageBox.Show( resourceManager.GetString( "Axis_HelpMsg_IntegerValue_Text" ) );
				Result = false;
				txtAxisLeftMargin.Focus();
			}
			if( Result )
			{
				gsWizardChart.Chart.Grid.MarginAxisLeft = m_MarginLeft;
				gsWizardChart.Chart.RecalcLayout( );
				SetIsDirty( true );
			}
		}

		/// <summary>
		/// Same rules as the left margin: empty text means 40, a parse error shows the message and
		/// refocuses, and any integer is applied.
		/// </summary>
		private void txtAxisRightMargin_Leave( object sender, EventArgs e )
		{
			int m_MarginRight = 0;
			bool Result = false;
			try
			{
				if( txtAxisRightMargin.Text.Trim() != String.Empty )
				{
					m_MarginRight = Int32.Parse( txtAxisRightMargin.Text );
				}
				else
				{
					txtAxisRightMargin.Text = "40";
					m_MarginRight = 40;
				}
				Result = true;
			}
			catch
			{
				MessageBox.Show( resourceManager.GetString( "Axis_HelpMsg_IntegerValue_Text" ) );
				Result = false;
				txtAxisRightMargin.Focus();
			}
			if( Result )
			{
                gsWizardChart.Chart.Grid.MarginAxisRight = m_MarginRight;
				gsWizardChart.Chart.RecalcLayout( );
				SetIsDirty( true );
			}
		}

		/// <summary>
		/// Same parse-or-default-40 rule, applied to MarginAxisTop.
		/// </summary>
		private void txtAxisTopMargin_Leave( object sender, EventArgs e )
		{
			int m_MarginTop = 0;
			bool Result = false;
			try
			{
				if( txtAxisTopMargin.Text.Trim() != String.Empty )
				{
					m_MarginTop = Int32.Parse( txtAxisTopMargin.Text );
				}
				else
				{
					txtAxisTopMargin.Text = "40";
					m_MarginTop = 40;
				}
				Result = true;
			}
			catch
			{
				MessageBox.Show( resourceManager.GetString( "Axis_HelpMsg_IntegerValue_Text" ) );
				Result = false;
				txtAxisTopMargin.Focus();
			}
			if( Result )
			{
				gsWizardChart.Chart.Grid.MarginAxisTop = m_MarginTop;
				gsWizardChart.Chart.RecalcLayout( );
				SetIsDirty( true );
			}
		}

		/// <summary>
		/// Same parse-or-default-40 rule, applied to MarginAxisBottom.
		/// </summary>
		private void txtAxisBottomMargin_Leave( object sender, EventArgs e )
		{
			int m_MarginBottom = 0;
			bool Result = false;
			try
			{
				if( txtAxisBottomMargin.Text.Trim() != String.Empty )
				{
					m_MarginBottom = Int32.Parse( txtAxisBottomMargin.Text );
				}
				else
				{
					txtAxisBottomMargin.Text = "40";
					m_MarginBottom = 40;
				}
				Result = true;
			}
			catch
			{
				MessageBox.Show( resourceManager.GetString( "Axis_HelpMsg_IntegerValue_Text" ) );
				Result = false;
				txtAxisBottomMargin.Focus();
			}
			if( Result )
			{
				gsWizardChart.Chart.Grid.MarginAxisBottom = m_MarginBottom;
				gsWizardChart.Chart.RecalcLayout( );
				SetIsDirty( true );
			}
		}
		/// <summary>
		/// Reacts only while the pie axis tab isn't already marked selected, so clicking an open
		/// tab does nothing.
		/// </summary>
		private void pictureBoxAxisPieSelected_Click(object sender, System.EventArgs e)
		{
			if( !this.pictureBoxAxisPieSelected.SelectedTab )
			{
				SelectPieInnerTab("AxisPie");
			}
		}

		/// <summary>
		/// Only "AxisPie" is handled; any other name leaves the panels as they are. The case shows
		/// the sub-panel, marks the tab selected, resets its cursor and raises it above sibling
		/// controls.
		/// </summary>
		private void SelectPieInnerTab( string tabName )
		{
			switch( tabName )
			{
				case "AxisPie":
					this.panelPieAxisSub.Visible = true;
					this.pictureBoxAxisPieSelected.SelectedTab = true;
					this.pictureBoxAxisPieSelected.Cursor = Cursors.Default;
					this.pictureBoxAxisPieSelected.BringToFront();
					break;
			}
		}

		private void comboBoxPieAxisDirection_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			// SelectedItem is unboxed straight to RotationDirection. The combo box items must be
			// values of that enum, or the cast throws.
			this.gsWizardChart.Chart.Grid.AxisPie.Direction = (RotationDirection)this.comboBoxPieAxisDirection.SelectedItem;
			this.gsWizardChart.Chart.RecalcLayout( );
			SetIsDirty( true );
		}

		private void comboBoxPieAxisStartPosition_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			// Same unboxing pattern. The items must be PolarAxisPositionType values.
			this.gsWizardChart.Chart.Grid.AxisPie.StartPosition = (PolarAxisPositionType)this.comboBoxPieAxisStartPosition.SelectedItem;
			this.gsWizardChart.Chart.RecalcLayout( );
			SetIsDirty( true );
		}

		private void comboBoxPieAxisLabelLocation_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			// The label location is set on series drawing 0 only, the first series in the drawing
			// list.
			this.gsWizardChart.Chart.SeriesDrawingList.GetSeriesDrawing( 0 ).PieLabelLocation = (PieLabelLocation)this.comboBoxPieAxisLabelLocation.SelectedItem;
			this.gsWizardChart.Chart.RecalcLayout( );
			SetIsDirty( true );
		}

		private void sliderPieAxis3DRotation_Scroll(object sender, System.EventArgs e)
		{
			// Series drawing 0 gets the slider value. The value is then echoed into the text box,
			// which raises txtPieAxis3DRotation_TextChanged and applies the same number again.
			this.gsWizardChart.Chart.SeriesDrawingList.GetSeriesDrawing( 0 ).Pie3DRotation = this.sliderPieAxis3DRotation.Value;
			this.txtPieAxis3DRotation.Text = this.sliderPieAxis3DRotation.Value.ToString();
			this.gsWizardChart.Chart.RecalcLayout();
			SetIsDirty( true );
		}

		/// <summary>
		/// Result starts true here, so only a parse failure or an out-of-range value clears it.
		/// Accepted values run from 0 to 89: for example "45" moves the slider and rotates the pie,
		/// while "120" shows the range message.
		/// </summary>
		private void txtPieAxis3DRotation_TextChanged(object sender, System.EventArgs e)
		{
			int m_AxisPie3DRotation = 0;
			bool Result = true;
			try
			{
				if( this.txtPieAxis3DRotation.Text.Trim() != string.Empty )
				{
					m_AxisPie3DRotation = Int32.Parse( this.txtPieAxis3DRotation.Text );
				}
				else
				{
					// Setting the text to "0" re-enters this handler. The outer call still goes on
					// with 0 and applies it as well.
					this.txtPieAxis3DRotation.Text = "0";
					m_AxisPie3DRotation = 0;
				}
			}
			catch
			{
				Result = false;
				MessageBox.Show( this.resourceManager.GetString( "Axis_HelpMsg_IntegerValue_Text" ) );
			}

			if( Result )
			{
				if( m_AxisPie3DRotation >= 0 &&
					m_AxisPie3DRotation < 90 )
				{			
					this.sliderPieAxis3DRotation.Value = m_AxisPie3DRotation;
					this.gsWizardChart.Chart.SeriesDrawingList.GetSeriesDrawing( 0 ).Pie3DRotation = this.sliderPieAxis3DRotation.Value;
					this.gsWizardChart.Chart.RecalcLayout();
					SetIsDirty( true );
				}
				else
				{
					MessageBox.Show( resourceManager.GetString( "HelpMsg_Range0-89_Text" ) );
					Result = false;
				}
			}
			if( !Result )
			{
				// After any rejection, the box is rewritten from the slider. The text, slider and
				// chart then agree on the last accepted rotation.
				this.txtPieAxis3DRotation.Text = this.sliderPieAxis3DRotation.Value.ToString();
			}
		}

		/// <summary>
		/// Sets the thickness of series drawing 0 from the slider and echoes the value into the
		/// thickness text box.
		/// </summary>
		private void sliderPieAxis3DThickness_Scroll(object sender, System.EventArgs e)
		{
			this.gsWizardChart.Chart.SeriesDrawingList.GetSeriesDrawing( 0 ).Pie3DThickness = this.sliderPieAxis3DThickness.Value;
			this.txtPieAxis3DThickness.Text = this.sliderPieAxis3DThickness.Value.ToString();
			this.gsWizardChart.Chart.RecalcLayout();
			SetIsDirty( true );
		}
	}
}

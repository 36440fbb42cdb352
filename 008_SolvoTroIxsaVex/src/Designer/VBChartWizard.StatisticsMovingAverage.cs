/*
 * Drives the statistics page of the chart wizard: six picture-box tabs choose which of six option
 * panels is shown, and the moving-average-trend panel edits a trend attached to one series of the
 * wizard's chart. LoadMAT fills the series combo, and its index is then used as the series index
 * into the chart. GetMATObject and GetMATIndex find the trend by searching the selected series for
 * a Mean-type trend. The property handlers write to the chart only when that trend exists.
 * Handlers follow their changes with RecalcLayout and SetIsDirty(true).
 */
using System;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using System.Resources;
using System.Drawing.Printing;
using System.Drawing.Design;

namespace SolvoTro.IxsaVex.Designer
{
	public partial class VBChartWizard : WizardBaseChartDesigner
	{
		/// <summary>
		/// Shows the panel named by tabName, hides the other five and marks only the matching
		/// picture box as selected. It then moves the six picture boxes into one of two layouts. In
		/// the first, MAT, StandardDeviation and MinMax sit at x 24 and the other three at x 0. In
		/// the second, MAT and StandardDeviation sit at x 0 and the rest at x 24. An unknown
		/// tabName matches no case, so nothing moves, and _redraw ends true while _redrawPaint
		/// stays false.
		/// </summary>
		private void SelectStatisticsInnerTab(string tabName)
		{
			// Both flags stay cleared through the switch; each case sets them back just before its
			// last picture-box move.
			_redraw = false;
			_redrawPaint = false;
			switch (tabName)
			{
				case "MovingAverageTrend":
					// Suspending layout around the visibility change lets ResumeLayout(true) lay
					// out the panel's children once it is shown.
					panelStatisticsMovingAverageTrend.SuspendLayout();
					panelStatisticsMovingAverageTrend.Visible = true;
					panelStatisticsMovingAverageTrend.BringToFront();
					panelStatisticsMovingAverageTrend.ResumeLayout(true);

					panelStatisticsMinMax.Visible = false;
					panelStatisticsStandardDeviation.Visible = false;
					panelStatisticsErrorBarX.Visible = false;
					panelStatisticsErrorBarY.Visible = false;
					panelStatisticsTrendMean.Visible = false;


					pictureBoxMAT.SelectedTab = true;
					pictureBoxMinMax.SelectedTab = false;
					pictureBoxStandardDeviation.SelectedTab = false;
					pictureBoxErrorBarX.SelectedTab = false;
					pictureBoxErrorBarY.SelectedTab = false;
					pictureBoxMean.SelectedTab = false;


					pictureBoxMAT.BringToFront();

					pictureBoxErrorBarX.Location = new Point(0,48);
					pictureBoxErrorBarY.Location = new Point(0,149);
					pictureBoxMAT.Location = new Point(24,36);
					pictureBoxStandardDeviation.Location = new Point(24,143);
					pictureBoxMinMax.Location = new Point(24,266);
					_redraw = true;
					_redrawPaint = true;
					pictureBoxMean.Location = new Point(0,250);

					break;
				case "MinMax":

					panelStatisticsMinMax.SuspendLayout();
					panelStatisticsMinMax.Visible = true;
					panelStatisticsMinMax.BringToFront();
					panelStatisticsMinMax.ResumeLayout(true);

					panelStatisticsMovingAverageTrend.Visible = false;
					panelStatisticsStandardDeviation.Visible = false;
					panelStatisticsErrorBarX.Visible = false;
					panelStatisticsErrorBarY.Visible = false;
					panelStatisticsTrendMean.Visible = false;

					pictureBoxMAT.SelectedTab = false;
					pictureBoxMinMax.SelectedTab = true;
					pictureBoxStandardDeviation.SelectedTab = false;
					pictureBoxErrorBarX.SelectedTab = false;
					pictureBoxErrorBarY.SelectedTab = false;
					pictureBoxMean.SelectedTab = false;


					pictureBoxMinMax.BringToFront();

					// MinMax keeps whichever layout is current. With MAT at x 24 (after
					// MovingAverageTrend or StandardDeviation) it keeps the first layout,
					// otherwise (after an error-bar or mean tab) the second, so choosing MinMax
					// never swaps the columns.
					if (pictureBoxMAT.Location.X == 24)
					{
						pictureBoxMAT.Location = new Point(24,36);
						pictureBoxStandardDeviation.Location = new Point(24,143);
						pictureBoxMinMax.Location = new Point(24,266);
						pictureBoxErrorBarX.Location = new Point(0,48);
						pictureBoxErrorBarY.Location = new Point(0,149);
						_redraw = true;
						_redrawPaint = true;
						pictureBoxMean.Location = new Point(0,250);
					}
					else
					{
						pictureBoxMAT.Location = new Point(0,80);
						pictureBoxStandardDeviation.Location = new Point(0,187);
						pictureBoxMinMax.Location = new Point(24,287);
						pictureBoxErrorBarX.Location = new Point(24,24);
						pictureBoxErrorBarY.Location = new Point(24,125);
						_redraw = true;
						_redrawPaint = true;
						pictureBoxMean.Location = new Point(24,226);
					}
					
					
					break;
				case "StandardDeviation":
					panelStatisticsStandardDeviation.SuspendLayout();
					panelStatisticsStandardDeviation.Visible = true;
					panelStatisticsStandardDeviation.BringToFront();
					panelStatisticsStandardDeviation.ResumeLayout(true);

					panelStatisticsMovingAverageTrend.Visible = false;
					panelStatisticsMinMax.Visible = false;
					panelStatisticsErrorBarX.Visible = false;
					panelStatisticsErrorBarY.Visible = false;
					panelStatisticsTrendMean.Visible = false;

					pictureBoxMAT.SelectedTab = false;
					pictureBoxMinMax.SelectedTab = false;
					pictureBoxStandardDeviation.SelectedTab = true;
					pictureBoxErrorBarX.SelectedTab = false;
					pictureBoxErrorBarY.SelectedTab = false;
					pictureBoxMean.SelectedTab = false;


					pictureBoxStandardDeviation.BringToFront();

					pictureBoxMAT.Location = new Point(24,36);
					pictureBoxStandardDeviation.Location = new Point(24,143);
					pictureBoxMinMax.Location = new Point(24,266);
					pictureBoxErrorBarX.Location = new Point(0,48);
					pictureBoxErrorBarY.Location = new Point(0,149);
					_redraw = true;
					_redrawPaint = true;
					pictureBoxMean.Location = new Point(0,250);
					break;
				case "ErrorBarX":
					panelStatisticsErrorBarX.SuspendLayout();
					// The X error-bar options are editable only when the X axis is in TimeSpan
					// mode; otherwise the panel is still shown, just disabled.
					if (gsWizardChart.Chart.Grid.AxisX.AxisMode == SolvoTro.IxsaVex.Charting.AxisMode.TimeSpan)
						panelStatisticsErrorBarX.Enabled = true;
					else
						panelStatisticsErrorBarX.Enabled = false;
					panelStatisticsErrorBarX.Visible = true;
					panelStatisticsErrorBarX.BringToFront();
					panelStatisticsErrorBarX.ResumeLayout(true);

					panelStatisticsMovingAverageTrend.Visible = false;
					panelStatisticsMinMax.Visible = false;
					panelStatisticsStandardDeviation.Visible = false;
					panelStatisticsErrorBarY.Visible = false;
					panelStatisticsTrendMean.Visible = false;


					pictureBoxMAT.SelectedTab = false;
					pictureBoxMinMax.SelectedTab = false;
					pictureBoxStandardDeviation.SelectedTab = false;
					pictureBoxErrorBarX.SelectedTab = true;
					pictureBoxErrorBarY.SelectedTab = false;
					pictureBoxMean.SelectedTab = false;


					pictureBoxErrorBarX.BringToFront();

					// Error-bar and mean tabs always use the second layout, with MAT and
					// StandardDeviation moved to x 0.
					pictureBoxMAT.Location = new Point(0,80);
					pictureBoxStandardDeviation.Location = new Point(0,187);
					pictureBoxMinMax.Location = new Point(24,287);
					pictureBoxErrorBarX.Location = new Point(24,24);
					pictureBoxErrorBarY.Location = new Point(24,125);
					_redraw = true;
					_redrawPaint = true;
					pictureBoxMean.Location = new Point(24,226);
					break;
				case "ErrorBarY":
					panelStatisticsErrorBarY.SuspendLayout();
					panelStatisticsErrorBarY.Visible = true;
					panelStatisticsErrorBarY.BringToFront();
					panelStatisticsErrorBarY.ResumeLayout(true);

					panelStatisticsMovingAverageTrend.Visible = false;
					panelStatisticsMinMax.Visible = false;
					panelStatisticsStandardDeviation.Visible = false;
					panelStatisticsErrorBarX.Visible = false;
					panelStatisticsTrendMean.Visible = false;


					pictureBoxMAT.SelectedTab = false;
					pictureBoxMinMax.SelectedTab = false;
					pictureBoxStandardDeviation.SelectedTab = false;
					pictureBoxErrorBarX.SelectedTab = false;
					pictureBoxErrorBarY.SelectedTab = true;
					pictureBoxMean.SelectedTab = false;


					pictureBoxErrorBarY.BringToFront();

					pictureBoxMAT.Location = new Point(0,80);
					pictureBoxStandardDeviation.Location = new Point(0,187);
					pictureBoxMinMax.Location = new Point(24,287);
					pictureBoxErrorBarX.Location = new Point(24,24);
					pictureBoxErrorBarY.Location = new Point(24,125);
					_redraw = true;
					_redrawPaint = true;
					pictureBoxMean.Location = new Point(24,226);
					break;
				case "TrendMean":
					panelStatisticsTrendMean.SuspendLayout();
					panelStatisticsTrendMean.Visible = true;
					panelStatisticsTrendMean.BringToFront();
					panelStatisticsTrendMean.ResumeLayout(true);

					panelStatisticsMovingAverageTrend.Visible = false;
					panelStatisticsMinMax.Visible = false;
					panelStatisticsStandardDeviation.Visible = false;
					panelStatisticsErrorBarX.Visible = false;
					panelStatisticsErrorBarY.Visible = false;

					pictureBoxMAT.SelectedTab = false;
					pictureBoxMinMax.SelectedTab = false;
					pictureBoxStandardDeviation.SelectedTab = false;
					pictureBoxErrorBarX.SelectedTab = false;
					pictureBoxErrorBarY.SelectedTab = false;
					pictureBoxMean.SelectedTab = true;

					pictureBoxMean.BringToFront();

					pictureBoxMAT.Location = new Point(0,80);
					pictureBoxStandardDeviation.Location = new Point(0,187);
					pictureBoxMinMax.Location = new Point(24,287);
					pictureBoxErrorBarX.Location = new Point(24,24);
					pictureBoxErrorBarY.Location = new Point(24,125);
					_redraw = true;
					_redrawPaint = true;
					pictureBoxMean.Location = new Point(24,226);
					break;

			}
			// After the switch, the tab strip panel is raised above the inner panel that was just
			// brought to front.
			panelStatisticsTab.BringToFront();
			_redraw = true;
		}

		private void pictureBoxMAT_Click(object sender, System.EventArgs e)
		{
			SelectStatisticsInnerTab("MovingAverageTrend");
		}

		private void pictureBoxMinMax_Click(object sender, System.EventArgs e)
		{
			SelectStatisticsInnerTab("MinMax");
		}

		private void pictureBoxStandardDeviation_Click(object sender, System.EventArgs e)
		{
			SelectStatisticsInnerTab("StandardDeviation");
		}

		private void pictureBoxErrorBarX_Click(object sender, System.EventArgs e)
		{
			SelectStatisticsInnerTab("ErrorBarX");
		}

		private void pictureBoxErrorBarY_Click(object sender, System.EventArgs e)
		{
			SelectStatisticsInnerTab("ErrorBarY");
		}

		private void pictureBoxMean_Click(object sender, System.EventArgs e)
		{
			// The mean picture box maps to "TrendMean", the label used by the switch, not "Mean".
			SelectStatisticsInnerTab("TrendMean");		
		}

		#region Load MAT
		/// <summary>
		/// Fills the series combo in SeriesDrawingList order, so a combo index is also the index
		/// passed to GetSeriesDrawing throughout this file. It also fills the dash-style list with
		/// five DashStyle values.
		/// </summary>
		private void LoadMAT()
		{
			cboMATSeries.Items.Clear();
			for(int i = 0;i<gsWizardChart.Chart.SeriesDrawingList.Count;i++)
			{
				cboMATSeries.Items.Add(gsWizardChart.Chart.SeriesDrawingList.GetSeriesDrawing(i).SeriesName);
			}
			cboMATLineDashStyle.Items.Clear();
			cboMATLineDashStyle.Items.AddRange(new object[5] {System.Drawing.Drawing2D.DashStyle.Solid,System.Drawing.Drawing2D.DashStyle.Dot,System.Drawing.Drawing2D.DashStyle.Dash,System.Drawing.Drawing2D.DashStyle.DashDot,System.Drawing.Drawing2D.DashStyle.DashDotDot});
			
			if(cboMATSeries.Items.Count > 0)
			{
				// Clearing left SelectedIndex at -1, so selecting 0 changes it and raises the
				// combo's SelectedIndexChanged event.
				cboMATSeries.SelectedIndex = 0;
				// The panel stays disabled for Bar3D, Gantt3D, Pie2D and Pie3D charts, and when
				// the chart has no series at all.
				if((gsWizardChart.Chart.ChartType != SolvoTro.IxsaVex.Charting.ChartType.Bar3D) &&
					(gsWizardChart.Chart.ChartType != SolvoTro.IxsaVex.Charting.ChartType.Gantt3D) && 
					(gsWizardChart.Chart.ChartType != SolvoTro.IxsaVex.Charting.ChartType.Pie2D ) && 
					(gsWizardChart.Chart.ChartType != SolvoTro.IxsaVex.Charting.ChartType.Pie3D ))
				{
					panelStatisticsMovingAverageTrend.Enabled = true;
				}
				else
				{
					panelStatisticsMovingAverageTrend.Enabled = false;
				}
			}
			else
			{
				panelStatisticsMovingAverageTrend.Enabled = false;
			}

		}

		/// <summary>
		/// Returns the first trend of the selected series whose Trendtype is Mean, cast to
		/// TrendMovingAvgMid, or null if there is none. GetMATIndex does the same search and
		/// returns the position instead, so both always refer to the same trend.
		/// </summary>
		private SolvoTro.IxsaVex.Charting.TrendMovingAvgMid GetMATObject()
		{
			for(int i=0;i<gsWizardChart.Chart.GetSeriesDrawing(cboMATSeries.SelectedIndex).TrendCount;i++)
			{
				if(gsWizardChart.Chart.GetSeriesDrawing(cboMATSeries.SelectedIndex).GetTrend(i).Trendtype == SolvoTro.IxsaVex.Charting.TrendType.Mean)
				{
					return (SolvoTro.IxsaVex.Charting.TrendMovingAvgMid)gsWizardChart.Chart.GetSeriesDrawing(cboMATSeries.SelectedIndex).GetTrend(i);
				}
			}
			return null;
		}

		/// <summary>
		/// Position of that same first Mean trend, or -1; callers use it both to test presence and
		/// to remove the trend.
		/// </summary>
		private int GetMATIndex()
		{
			for(int i=0;i<gsWizardChart.Chart.GetSeriesDrawing(cboMATSeries.SelectedIndex).TrendCount;i++)
			{
				if(gsWizardChart.Chart.GetSeriesDrawing(cboMATSeries.SelectedIndex).GetTrend(i).Trendtype == SolvoTro.IxsaVex.Charting.TrendType.Mean)
				{
					return i;
				}
			}
			return -1;
		}

		/// <summary>
		/// Mirrors the newly selected series's trend into the controls when it has one; otherwise
		/// it disables the controls and resets them to defaults.
		/// </summary>
		private void cboMATSeries_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			if(GetMATIndex() != -1)
			{
				colorPickerMATLineColor.Enabled = true;
				cboMATLineDashStyle.Enabled = true;
				sliderMATLineThickness.Enabled = true;
				txtMATLineThickness.Enabled = true;
				txtMATTransparency.Enabled = true;
				sliderMATTransparency.Enabled = true;
				txtMATPointToAvg.Enabled = true;

				// If this changes the box, chkMATOn_CheckStateChanged runs, finds the trend
				// already present, adds nothing and only re-enables the controls.
				chkMATOn.Checked = true;
				SolvoTro.IxsaVex.Charting.TrendMovingAvgMid matObj = GetMATObject();
				if(matObj != null)
				{
					colorPickerMATLineColor.Color = matObj.LineProperties.Color;
					// Setting SelectedItem raises the dash-style combo's SelectedIndexChanged,
					// which writes the same value back to the trend. Setting a TrackBar's Value
					// does not raise Scroll, so each text box is filled directly.
					cboMATLineDashStyle.SelectedItem = matObj.LineProperties.DashStyle;
					sliderMATLineThickness.Value = Convert.ToInt32(matObj.LineProperties.Thickness);
					txtMATLineThickness.Text = matObj.LineProperties.Thickness.ToString();
					txtMATTransparency.Text = matObj.LineProperties.Transparency.ToString();
					sliderMATTransparency.Value = matObj.LineProperties.Transparency;
					txtMATPointToAvg.Text = matObj.NumberPtsToAvg.ToString();
				}
			}
			else
			{
				colorPickerMATLineColor.Enabled = false;
				cboMATLineDashStyle.Enabled = false;
				sliderMATLineThickness.Enabled = false;
				txtMATLineThickness.Enabled = false;
				txtMATTransparency.Enabled = false;
				sliderMATTransparency.Enabled = false;
				txtMATPointToAvg.Enabled = false;
				// Unchecking runs chkMATOn_CheckStateChanged, which finds no trend to remove and
				// applies the same defaults.
				if(chkMATOn.Checked == true)
					chkMATOn.Checked = false;

				// Defaults are black, solid, thickness 1, transparency 0 and two points to
				// average; the two matches the period given to a new trend in
				// chkMATOn_CheckStateChanged.
				colorPickerMATLineColor.Color = System.Drawing.Color.Black;
				cboMATLineDashStyle.SelectedItem = System.Drawing.Drawing2D.DashStyle.Solid;
				sliderMATLineThickness.Value = 1;
				txtMATLineThickness.Text = "1";
				txtMATTransparency.Text = "0";
				sliderMATTransparency.Value = 0;
				txtMATPointToAvg.Text = "2";

			}
			// The layout is recalculated and the wizard marked dirty even when only the series
			// selection changed.
			gsWizardChart.Chart.RecalcLayout();
			SetIsDirty(true);
		}

		/// <summary>
		/// Checking attaches a moving-average trend to the selected series if it has none;
		/// unchecking removes it and resets the controls.
		/// </summary>
		private void chkMATOn_CheckStateChanged(object sender, System.EventArgs e)
		{
			if(chkMATOn.Checked == true)
			{
				if(GetMATObject() == null)
				{
					// The new trend averages the Y component over 2 points. Its line properties
					// come from the constructor, and the controls are not reloaded from it.
					SolvoTro.IxsaVex.Charting.TrendMovingAvgMid matObj = new SolvoTro.IxsaVex.Charting.TrendMovingAvgMid(SolvoTro.IxsaVex.SeriesData.SeriesComponent.Y,2);
					gsWizardChart.Chart.GetSeriesDrawing(cboMATSeries.SelectedIndex).AddTrend(matObj);
				}
				colorPickerMATLineColor.Enabled = true;
				cboMATLineDashStyle.Enabled = true;
				sliderMATLineThickness.Enabled = true;
				txtMATLineThickness.Enabled = true;
				txtMATTransparency.Enabled = true;
				sliderMATTransparency.Enabled = true;
				txtMATPointToAvg.Enabled = true;
			}
			else
			{
				// The trend is removed before the controls are reset. Any property handlers the
				// reset triggers then get null from GetMATObject and leave the chart alone.
				if(GetMATIndex() != -1)
				{
					gsWizardChart.Chart.GetSeriesDrawing(cboMATSeries.SelectedIndex).RemoveTrend(GetMATIndex());
				}
				colorPickerMATLineColor.Enabled = false;
				cboMATLineDashStyle.Enabled = false;
				sliderMATLineThickness.Enabled = false;
				txtMATLineThickness.Enabled = false;
				txtMATTransparency.Enabled = false;
				sliderMATTransparency.Enabled = false;
				txtMATPointToAvg.Enabled = false;


				colorPickerMATLineColor.Color = System.Drawing.Color.Black;
				cboMATLineDashStyle.SelectedItem = System.Drawing.Drawing2D.DashStyle.Solid;
				sliderMATLineThickness.Value = 1;
				txtMATLineThickness.Text = "1";
				txtMATTransparency.Text = "0";
				sliderMATTransparency.Value = 0;
				txtMATPointToAvg.Text = "2";
			}
			gsWizardChart.Chart.RecalcLayout();
			SetIsDirty(true);

		}
		/// <summary>
		/// Writes only when the selected series has a trend, so colours set during a reset never
		/// reach the chart.
		/// </summary>
		private void colorPickerMATLineColor_ColorChanged(object sender, System.EventArgs e)
		{
			SolvoTro.IxsaVex.Charting.TrendMovingAvgMid matObj = GetMATObject();
			if(matObj != null)
			{
				matObj.LineProperties.Color = colorPickerMATLineColor.Color;
				gsWizardChart.Chart.RecalcLayout();
				SetIsDirty(true);
			}
		}

		private void cboMATLineDashStyle_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			SolvoTro.IxsaVex.Charting.TrendMovingAvgMid matObj = GetMATObject();
			if(matObj != null)
			{
				// The combo holds only the DashStyle values added by LoadMAT, so the cast matches
				// the items.
				matObj.LineProperties.DashStyle = (System.Drawing.Drawing2D.DashStyle) cboMATLineDashStyle.SelectedItem;
				gsWizardChart.Chart.RecalcLayout();
				SetIsDirty(true);
			}
		}


		/// <summary>
		/// Dragging pushes the thickness into the trend and mirrors it into the text box, keeping
		/// the two controls in step.
		/// </summary>
		private void sliderMATLineThickness_Scroll(object sender, System.EventArgs e)
		{
			SolvoTro.IxsaVex.Charting.TrendMovingAvgMid matObj = GetMATObject();
			if(matObj != null)
			{
				matObj.LineProperties.Thickness = sliderMATLineThickness.Value ;
				txtMATLineThickness.Text = sliderMATLineThickness.Value.ToString();
				gsWizardChart.Chart.RecalcLayout();
				SetIsDirty(true);
			}
		}

		/// <summary>
		/// Validates the typed thickness when the mouse leaves the box. Non-integer text shows an
		/// integer message and refocuses the box, and values outside 1 to 40 show a range message;
		/// either way the text reverts to the slider value. Blank text becomes "0", which then
		/// fails the range check. Example: "55" with the slider at 3 shows the range message, and
		/// the box returns to "3".
		/// </summary>
		private void txtMATLineThickness_MouseLeave(object sender, System.EventArgs e)
		{
			int value = 0;
			bool bShouldAdvance = true;
			try
			{
				if (this.txtMATLineThickness.Text.Trim() != string.Empty)
				{
					value = int.Parse(this.txtMATLineThickness.Text);
				}
				else
				{
					txtMATLineThickness.Text = "0";
					value = 0;
				}
			}
			catch
			{
				bShouldAdvance = false;
				System.Windows.Forms.MessageBox.Show(this.resourceManager.GetString("Axis_HelpMsg_IntegerValue_Text"));
				txtMATLineThickness.Focus();
			}
			if(bShouldAdvance == true)
			{
				// Accepts 1 to 40 inclusive. With a valid value but no trend, nothing is written
				// and the typed text stays as entered.
				if((value >= 1) && (value < 41))
				{
					SolvoTro.IxsaVex.Charting.TrendMovingAvgMid matObj = GetMATObject();
					if(matObj != null)
					{
						matObj.LineProperties.Thickness = value ;
						sliderMATLineThickness.Value = value;
						gsWizardChart.Chart.RecalcLayout();
						SetIsDirty(true);
					}
				}
				else
				{
					System.Windows.Forms.MessageBox.Show(this.resourceManager.GetString("Statistics_HelpMsg_Range1-40_Text"));
					bShouldAdvance = false;
				}
			}
			if(bShouldAdvance == false)
			{
				txtMATLineThickness.Text = sliderMATLineThickness.Value.ToString();
			}	
		}

		/// <summary>
		/// Same pattern as the thickness box, but the accepted range is 0 to 100 inclusive, so a
		/// blank box becomes 0 and is accepted.
		/// </summary>
		private void txtMATTransparency_MouseLeave(object sender, System.EventArgs e)
		{
			int value = 0;
			bool bShouldAdvance = true;
			try
			{
				if (this.txtMATTransparency.Text.Trim() != string.Empty)
				{
					value = int.Parse(this.txtMATTransparency.Text);
				}
				else
				{
					txtMATTransparency.Text = "0";
					value = 0;
				}
			}
			catch
			{
				bShouldAdvance = false;
				System.Windows.Forms.MessageBox.Show(this.resourceManager.GetString("Axis_HelpMsg_IntegerValue_Text"));
				txtMATTransparency.Focus();
			}
			if(bShouldAdvance == true)
			{
				if((value >= 0) && (value < 101))
				{
					SolvoTro.IxsaVex.Charting.TrendMovingAvgMid matObj = GetMATObject();
					if(matObj != null)
					{
						sliderMATTransparency.Value = value; 
						matObj.LineProperties.Transparency = value;
						gsWizardChart.Chart.RecalcLayout();
						SetIsDirty(true);
					}
				}
				else
				{
					System.Windows.Forms.MessageBox.Show(this.resourceManager.GetString("Statistics_HelpMsg_Range1-100_Text"));
					bShouldAdvance = false;
				}
			}
			if(bShouldAdvance == false)
			{
				txtMATTransparency.Text = sliderMATTransparency.Value.ToString();
			}	
		}

		/// <summary>
		/// Dragging pushes the transparency into the trend and mirrors it into the text box.
		/// </summary>
		private void sliderMATTransparency_Scroll(object sender, System.EventArgs e)
		{
			SolvoTro.IxsaVex.Charting.TrendMovingAvgMid matObj = GetMATObject();
			if(matObj != null)
			{
				matObj.LineProperties.Transparency = sliderMATTransparency.Value ;
				txtMATTransparency.Text = sliderMATTransparency.Value.ToString();
				gsWizardChart.Chart.RecalcLayout();
				SetIsDirty(true);
			}
		}


		/// <summary>
		/// Validates the number of points to average on Leave. Blank or negative input becomes 1
		/// (for example "-3" is stored as 1), zero is kept as 0, and there is no upper limit.
		/// </summary>
		private void txtMATPointToAvg_Leave(object sender, System.EventArgs e)
		{
			int value = 0;
			bool bShouldAdvance = true;
			try
			{
				if (this.txtMATPointToAvg.Text.Trim() != string.Empty)
				{
					value = int.Parse(this.txtMATPointToAvg.Text);
					if(value < 0)
					{
						txtMATPointToAvg.Text = "1";
						value = 1;
					}
				}
				else
				{
					txtMATPointToAvg.Text = "1";
					value = 1;
				}
			}
			catch
			{
				// Non-integer text resets the box to "1" and refocuses it, but the trend keeps its
				// previous point count.
				bShouldAdvance = false;
				System.Windows.Forms.MessageBox.Show(this.resourceManager.GetString("Axis_HelpMsg_IntegerValue_Text"));
				txtMATPointToAvg.Text = "1";
				txtMATPointToAvg.Focus();
			}
			if(bShouldAdvance == true)
			{
				SolvoTro.IxsaVex.Charting.TrendMovingAvgMid matObj = GetMATObject();
				if(matObj != null)
				{
					matObj.NumberPtsToAvg = value;
					gsWizardChart.Chart.RecalcLayout();
					SetIsDirty(true);
				}
			}

		}

		#endregion
	}
}

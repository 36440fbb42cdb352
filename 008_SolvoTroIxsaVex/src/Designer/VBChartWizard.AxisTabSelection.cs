/*
 * Drives the Axis page of the chart wizard. It picks which of four axis panels (pie, polar, radar,
 * or the cartesian X/Y/Z set) to show from the current chart type's name, and fills that panel's
 * controls from the chart's grid settings. It also switches the inner sub-tabs of the cartesian
 * panel: panels are hidden and shown, one tab picture is marked selected and moved into a fixed
 * slot, and the shared _redraw and _redrawPaint flags are cleared before the change and set after
 * it. The X tick handlers keep major tick interval and major tick count exclusive on the X axis
 * (Axis3DX for 3D charts, AxisX otherwise). After each change they recalculate the chart layout,
 * refresh the grid-line checkbox and mark the wizard dirty.
 */
using System ;
using System.ComponentModel ;
using System.Data ;
using System.Windows.Forms ;
using SolvoTro.IxsaVex.Charting ;
using SolvoTro.IxsaVex.Helpers ;


namespace SolvoTro.IxsaVex.Designer
{
	public partial class VBChartWizard: WizardBaseChartDesigner
	{
		#region Axis Tab

		/// <summary>
		/// The chart type is tested as a string in this order: pie (2D or 3D), then polar, then
		/// radar, and anything else falls through to the cartesian panel. Each branch makes its own
		/// panel visible and hides the other three, so only one axis panel shows at a time.
		/// </summary>
		private void SelectAxisTypeOfInnerTab()
		{
			if (IsPie2D(gsWizardChart.Chart.ChartType.ToString()) || IsPie3D(gsWizardChart.Chart.ChartType.ToString()))
			{
				// Pie controls are filled from the chart before the pie panel becomes visible.
				SelectPieAxisTab();
				SelectPieInnerTab("AxisPie");

				panelAxisPie.Visible = true;
				panelAxis.Visible = false;
				panelAxisPolar.Visible = false;
				panelAxisRadar.Visible = false;

				SelectPieInnerTab("PieAxis");
				return;
			}

			if (IsPolar(gsWizardChart.Chart.ChartType.ToString()))
			{
				// Polar opens on its "Angular" inner tab.
				SelectPolarAxisTab("Angular");
				
				panelAxisPolar.Visible = true;
				panelAxis.Visible = false;
				panelAxisPie.Visible = false;
				panelAxisRadar.Visible = false;
				return;
			}
			
			if (IsRadar(gsWizardChart.Chart.ChartType.ToString()))
			{
				// Radar fields are filled before the radar inner tab is selected.
				SelectRadarAxisTab();
				SelectRadarInnerTab("AxisRadar");
				
				panelAxisRadar.Visible = true;
				panelAxis.Visible = false;
				panelAxisPie.Visible = false;
				panelAxisPolar.Visible = false;				
				return;
			}

			// FillAxisTab runs before the sub-tab is chosen, and the cartesian panel always opens
			// on "X-Axis".
			FillAxisTab();
			SelectAxisInnerTab("X-Axis");
			
			panelAxis.Visible = true;
			panelAxisPie.Visible = false;
			panelAxisPolar.Visible = false;
			panelAxisRadar.Visible = false;
		}

		/// <summary>
		/// Shows the one sub-panel named by AxisInnerTabName and marks its tab picture selected. 2D
		/// charts accept "X-Axis", "Y-Axis", "Clipping", "XAxisTextFormat", "YAxisTextFormat" and
		/// "Margins". 3D charts accept "X-Axis", "Y-Axis", "Z-Axis", "XAxisTextFormat",
		/// "YAxisTextFormat" and "ZAxisTextFormat". A key not listed for the current mode changes
		/// no panel and leaves _redrawPaint false, while _redraw is still set true at the end.
		/// </summary>
		private void SelectAxisInnerTab(string AxisInnerTabName)
		{
			_redraw = false;
			_redrawPaint = false;

			// Non-3D charts: colour panels and the X-axis mode group are usable, Z tabs and panels
			// are hidden, and clipping and margin tabs are shown. The movable tab pictures get
			// their default slots: X text format at (24,239), Y text format at (0,48), margin at
			// (0,177).
			if (!IsChart3D(gsWizardChart.Chart.ChartType.ToString()))
			{
				panelXAxisColor.Visible = true;
				panelYAxisColor.Visible = true;
				panelZAxisColor.Visible = true;

				groupBoxXAxisMode.Enabled = true;

				picBoxZAxisWhite.Visible = false;
				pictureBoxZAxisTextFormat.Visible = false;
				panelZAxis.Visible = false;
				panelZAxisTextFormat.Visible = false;

				pictureBoxAxisClipping.Visible = true;
				pictureBoxAxisMargin.Visible = true;
				pictureBoxXAxisTextFormat.Left = 24;
				pictureBoxXAxisTextFormat.Top = 239;
				pictureBoxYAxisTextFormat.Left = 0;
				pictureBoxYAxisTextFormat.Top = 48;
				pictureBoxAxisMargin.Left = 0;
				pictureBoxAxisMargin.Top = 177;

				switch (AxisInnerTabName)
				{
					case "X-Axis":
						panelXAxis.Visible = true;
						panelXAxis.BringToFront();

						panelYAxis.Visible = false;
						panelAxisClipping.Visible = false;
						panelXAxisTextFormat.Visible = false;
						panelYAxisTextFormat.Visible = false;
						panelAxisMargins.Visible = false;

						// Each case sets SelectedTab so exactly one of the six tab pictures is
						// true.
						picBoxXAxisWhite.SelectedTab = true;
						picBoxYAxisWhite.SelectedTab = false;
						pictureBoxAxisClipping.SelectedTab = false;
						pictureBoxXAxisTextFormat.SelectedTab = false;
						pictureBoxYAxisTextFormat.SelectedTab = false;
						pictureBoxAxisMargin.SelectedTab = false;

						_redrawPaint = true;
						_redraw = true;

						// Bringing the selected tab picture to the front draws it over its
						// neighbours.
						picBoxXAxisWhite.BringToFront();

						break;

					case "Y-Axis":
						panelYAxis.Visible = true;
						panelYAxis.BringToFront();

						panelXAxis.Visible = false;
						panelAxisClipping.Visible = false;
						panelXAxisTextFormat.Visible = false;
						panelYAxisTextFormat.Visible = false;
						panelAxisMargins.Visible = false;

						picBoxXAxisWhite.SelectedTab = false;
						picBoxYAxisWhite.SelectedTab = true;
						pictureBoxAxisClipping.SelectedTab = false;
						pictureBoxXAxisTextFormat.SelectedTab = false;
						pictureBoxYAxisTextFormat.SelectedTab = false;
						pictureBoxAxisMargin.SelectedTab = false;

						_redrawPaint = true;
						_redraw = true;

						picBoxYAxisWhite.BringToFront();

						break;

					case "Clipping":
						panelAxisClipping.Visible = true;
						panelAxisClipping.BringToFront();

						panelXAxis.Visible = false;
						panelYAxis.Visible = false;
						panelXAxisTextFormat.Visible = false;
						panelYAxisTextFormat.Visible = false;
						panelAxisMargins.Visible = false;

						picBoxXAxisWhite.SelectedTab = false;
						picBoxYAxisWhite.SelectedTab = false;
						pictureBoxAxisClipping.SelectedTab = true;
						pictureBoxXAxisTextFormat.SelectedTab = false;
						pictureBoxYAxisTextFormat.SelectedTab = false;
						pictureBoxAxisMargin.SelectedTab = false;

						_redrawPaint = true;
						_redraw = true;

						pictureBoxAxisClipping.BringToFront();

						break;

					case "XAxisTextFormat":
						panelXAxisTextFormat.Visible = true;
						panelXAxisTextFormat.BringToFront();

						panelXAxis.Visible = false;
						panelYAxis.Visible = false;
						panelAxisClipping.Visible = false;
						panelYAxisTextFormat.Visible = false;
						panelAxisMargins.Visible = false;

						picBoxXAxisWhite.SelectedTab = false;
						picBoxYAxisWhite.SelectedTab = false;
						pictureBoxAxisClipping.SelectedTab = false;
						pictureBoxXAxisTextFormat.SelectedTab = true;
						pictureBoxYAxisTextFormat.SelectedTab = false;
						pictureBoxAxisMargin.SelectedTab = false;

						// The selected tab picture always takes the (24,239) slot; here X keeps
						// it, so the positions equal the defaults set above.
						pictureBoxXAxisTextFormat.Left = 24;
						pictureBoxXAxisTextFormat.Top = 239;
						pictureBoxYAxisTextFormat.Left = 0;
						pictureBoxYAxisTextFormat.Top = 48;
						pictureBoxAxisMargin.Left = 0;
						pictureBoxAxisMargin.Top = 177;

						_redrawPaint = true;
						_redraw = true;

						pictureBoxXAxisTextFormat.BringToFront();

						break;

					case "YAxisTextFormat":
						panelYAxisTextFormat.Visible = true;
						panelYAxisTextFormat.BringToFront();

						panelXAxis.Visible = false;
						panelYAxis.Visible = false;
						panelAxisClipping.Visible = false;
						panelXAxisTextFormat.Visible = false;
						panelAxisMargins.Visible = false;

						picBoxXAxisWhite.SelectedTab = false;
						picBoxYAxisWhite.SelectedTab = false;
						pictureBoxAxisClipping.SelectedTab = false;
						pictureBoxXAxisTextFormat.SelectedTab = false;
						pictureBoxYAxisTextFormat.SelectedTab = true;
						pictureBoxAxisMargin.SelectedTab = false;

						// Y takes the (24,239) slot and X moves to Y's (0,48), so the two swap;
						// the margin tab stays at (0,177).
						pictureBoxYAxisTextFormat.Left = 24;
						pictureBoxYAxisTextFormat.Top = 239;
						pictureBoxXAxisTextFormat.Left = 0;
						pictureBoxXAxisTextFormat.Top = 48;
						pictureBoxAxisMargin.Left = 0;
						pictureBoxAxisMargin.Top = 177;

						_redrawPaint = true;
						_redraw = true;
						pictureBoxYAxisTextFormat.BringToFront();

						break;

					case "Margins":
						panelAxisMargins.Visible = true;
						panelAxisMargins.BringToFront();

						panelYAxisTextFormat.Visible = false;						
						panelXAxis.Visible = false;
						panelYAxis.Visible = false;
						panelAxisClipping.Visible = false;
						panelXAxisTextFormat.Visible = false;

						picBoxXAxisWhite.SelectedTab = false;
						picBoxYAxisWhite.SelectedTab = false;
						pictureBoxAxisClipping.SelectedTab = false;
						pictureBoxXAxisTextFormat.SelectedTab = false;
						pictureBoxYAxisTextFormat.SelectedTab = false;
						pictureBoxAxisMargin.SelectedTab = true;
						
						// The margin tab takes (24,239), Y moves to the margin's default (0,177),
						// and X goes to (0,48).
						pictureBoxYAxisTextFormat.Left = 0;
						pictureBoxYAxisTextFormat.Top = 177;
						pictureBoxXAxisTextFormat.Left = 0;
						pictureBoxXAxisTextFormat.Top = 48;
						pictureBoxAxisMargin.Left = 24;
						pictureBoxAxisMargin.Top = 239;

						_redrawPaint = true;
						_redraw = true;

						pictureBoxAxisMargin.BringToFront();

						break;
				}
			}
			else
			{
				// 3D charts: colour panels, the margins panel and the clipping and margin tabs are
				// hidden, the X-axis mode group is disabled, and Z tabs appear. Default slots are
				// X text format (24,199), Y (0,48), Z (0,177), so the selected slot sits 40 pixels
				// higher than in 2D (239 - 199).
				panelXAxisColor.Visible = false;
				panelYAxisColor.Visible = false;
				panelZAxisColor.Visible = false;

				panelAxisMargins.Visible = false;

				groupBoxXAxisMode.Enabled = false;

				pictureBoxAxisClipping.Visible = false;
				pictureBoxAxisMargin.Visible = false;

				picBoxZAxisWhite.Visible = true;
				pictureBoxZAxisTextFormat.Visible = true;
				pictureBoxXAxisTextFormat.Left = 24;
				pictureBoxXAxisTextFormat.Top = 199;
				pictureBoxYAxisTextFormat.Left = 0;
				pictureBoxYAxisTextFormat.Top = 48;
				pictureBoxZAxisTextFormat.Left = 0;
				pictureBoxZAxisTextFormat.Top = 177;

				switch (AxisInnerTabName)
				{
					case "X-Axis":
						// The 3D cases call no BringToFront and set no _redraw inside the case;
						// the assignment after the switch sets _redraw.
						panelXAxis.Visible = true;

						panelYAxis.Visible = false;
						panelZAxis.Visible = false;
						panelZAxisTextFormat.Visible = false;
						panelXAxisTextFormat.Visible = false;
						panelYAxisTextFormat.Visible = false;

						picBoxXAxisWhite.SelectedTab = true;
						picBoxYAxisWhite.SelectedTab = false;
						picBoxZAxisWhite.SelectedTab = false;
						pictureBoxXAxisTextFormat.SelectedTab = false;
						pictureBoxYAxisTextFormat.SelectedTab = false;
						_redrawPaint = true;
						pictureBoxZAxisTextFormat.SelectedTab = false;
						break;

					case "Y-Axis":
						panelXAxis.Visible = false;
						panelYAxis.Visible = true;
						panelZAxis.Visible = false;
						panelXAxisTextFormat.Visible = false;
						panelYAxisTextFormat.Visible = false;
						panelZAxisTextFormat.Visible = false;
						
						picBoxXAxisWhite.SelectedTab = false;
						picBoxYAxisWhite.SelectedTab = true;
						picBoxZAxisWhite.SelectedTab = false;
						pictureBoxXAxisTextFormat.SelectedTab = false;
						pictureBoxYAxisTextFormat.SelectedTab = false;
						_redrawPaint = true;
						pictureBoxZAxisTextFormat.SelectedTab = false;
						break;

					case "Z-Axis":
						panelXAxis.Visible = false;
						panelYAxis.Visible = false;
						panelZAxis.Visible = true;
						panelXAxisTextFormat.Visible = false;
						panelYAxisTextFormat.Visible = false;
						panelZAxisTextFormat.Visible = false;

						picBoxXAxisWhite.SelectedTab = false;
						picBoxYAxisWhite.SelectedTab = false;
						picBoxZAxisWhite.SelectedTab = true;
						pictureBoxXAxisTextFormat.SelectedTab = false;
						pictureBoxYAxisTextFormat.SelectedTab = false;						
						_redrawPaint = true;
						pictureBoxZAxisTextFormat.SelectedTab = false;
						break;

					case "XAxisTextFormat":
						panelXAxis.Visible = false;
						panelYAxis.Visible = false;
						panelZAxis.Visible = false;
						panelXAxisTextFormat.Visible = true;
						panelYAxisTextFormat.Visible = false;
						panelZAxisTextFormat.Visible = false;

						picBoxXAxisWhite.SelectedTab = false;
						picBoxYAxisWhite.SelectedTab = false;
						picBoxZAxisWhite.SelectedTab = false;
						pictureBoxXAxisTextFormat.SelectedTab = true;
						pictureBoxYAxisTextFormat.SelectedTab = false;
						pictureBoxZAxisTextFormat.SelectedTab = false;
						pictureBoxXAxisTextFormat.Left = 24;
						pictureBoxXAxisTextFormat.Top = 199;
						pictureBoxYAxisTextFormat.Left = 0;
						pictureBoxYAxisTextFormat.Top = 48;
						pictureBoxZAxisTextFormat.Left = 0;
						pictureBoxZAxisTextFormat.Top = 177;
						_redrawPaint = true;

						break;

					case "YAxisTextFormat":
						panelXAxis.Visible = false;
						panelYAxis.Visible = false;
						panelZAxis.Visible = false;
						panelXAxisTextFormat.Visible = false;
						panelYAxisTextFormat.Visible = true;
						panelZAxisTextFormat.Visible = false;

						picBoxXAxisWhite.SelectedTab = false;
						picBoxYAxisWhite.SelectedTab = false;
						picBoxZAxisWhite.SelectedTab = false;
						pictureBoxXAxisTextFormat.SelectedTab = false;
						pictureBoxYAxisTextFormat.SelectedTab = true;
						pictureBoxZAxisTextFormat.SelectedTab = false;
						// Y takes (24,199) and X moves to (0,48), while Z keeps (0,177).
						pictureBoxYAxisTextFormat.Left = 24;
						pictureBoxYAxisTextFormat.Top = 199;
						pictureBoxXAxisTextFormat.Left = 0;
						pictureBoxXAxisTextFormat.Top = 48;
						pictureBoxZAxisTextFormat.Left = 0;
						pictureBoxZAxisTextFormat.Top = 177;
						_redrawPaint = true;

						break;

					case "ZAxisTextFormat":
						panelXAxis.Visible = false;
						panelYAxis.Visible = false;
						panelZAxis.Visible = false;
						panelXAxisTextFormat.Visible = false;
						panelYAxisTextFormat.Visible = false;
						panelZAxisTextFormat.Visible = true;

						picBoxXAxisWhite.SelectedTab = false;
						picBoxYAxisWhite.SelectedTab = false;
						picBoxZAxisWhite.SelectedTab = false;
						pictureBoxXAxisTextFormat.SelectedTab = false;
						pictureBoxYAxisTextFormat.SelectedTab = false;
						_redrawPaint = true;
						pictureBoxZAxisTextFormat.SelectedTab = true;
						// Z takes (24,199), X goes to (0,48), and Y goes to Z's default (0,177).
						pictureBoxZAxisTextFormat.Left = 24;
						pictureBoxZAxisTextFormat.Top = 199;
						pictureBoxXAxisTextFormat.Left = 0;
						pictureBoxXAxisTextFormat.Top = 48;
						pictureBoxYAxisTextFormat.Left = 0;
						pictureBoxYAxisTextFormat.Top = 177;
						_redrawPaint = true;

						break;
				}
			}

			// _redraw ends true for every key, matched or not.
			_redraw = true;
		}

		/// <summary>
		/// Fills the pie controls from the chart. Direction and start position come from
		/// Grid.AxisPie; label location and the 3D values are read from series drawing 0 only.
		/// </summary>
		private void SelectPieAxisTab()
		{
			comboBoxPieAxisDirection.SelectedItem = gsWizardChart.Chart.Grid.AxisPie.Direction;
			comboBoxPieAxisStartPosition.SelectedItem = gsWizardChart.Chart.Grid.AxisPie.StartPosition;
			comboBoxPieAxisLabelLocation.SelectedItem = gsWizardChart.Chart.SeriesDrawingList.GetSeriesDrawing(0).PieLabelLocation;
			chkPieMarkerLabel.Checked = gsWizardChart.Chart.SeriesDefaults.MarkerLabelsOn;
			comboBoxPieAxisLabelLocation.Enabled = chkMarkerLabelsOn.Checked;

			// Only a chart type whose name is exactly "3D Pie" loads and shows the rotation and
			// thickness sliders. Any other pie hides them and leaves the slider values untouched.
			if (gsWizardChart.Chart.ChartType.ToString() == "3D Pie")
			{
				sliderPieAxis3DRotation.Value = gsWizardChart.Chart.SeriesDrawingList.GetSeriesDrawing(0).Pie3DRotation;
				sliderPieAxis3DThickness.Value = gsWizardChart.Chart.SeriesDrawingList.GetSeriesDrawing(0).Pie3DThickness;

				panelPieAxis3DRotation.Visible = true;
				panelPieAxis3DThickness.Visible = true;
			}
			else
			{
				// Pie chart
				panelPieAxis3DRotation.Visible = false;
				panelPieAxis3DThickness.Visible = false;
			}
		}

		/// <summary>
		/// Copies radar axis settings from Grid.AxisRadar into the radar controls, writing numbers
		/// as text via ToString.
		/// </summary>
		private void SelectRadarAxisTab()
		{
			chkAxisRadarReverseValues.Checked = gsWizardChart.Chart.Grid.AxisRadar.ReverseValues;
			cboAxisRadarRotationDirection.SelectedItem = gsWizardChart.Chart.Grid.AxisRadar.RotationDirection;
			txtAxisRadarMajorTickInterval.Text = gsWizardChart.Chart.Grid.AxisRadar.MajorTickCount.ToString();
			txtAxisRadarMajorTickCount.Text = gsWizardChart.Chart.Grid.AxisRadar.MinorTicks.ToString();
		}
		#endregion

		#region Axis Tab

		/// <summary>
		/// Each tab picture's click passes its key string to SelectAxisInnerTab. The strings must
		/// match its case labels exactly, since an unmatched key changes no panel.
		/// </summary>
		private void picBoxZAxisWhite_Click(object sender, System.EventArgs e)
		{
			SelectAxisInnerTab("Z-Axis");	
		}

		private void picBoxYAxisWhite_Click(object sender, System.EventArgs e)
		{
			SelectAxisInnerTab("Y-Axis");	
		}

		private void picBoxXAxisWhite_Click(object sender, System.EventArgs e)
		{
			SelectAxisInnerTab("X-Axis");	
		}

		private void pictureBoxAxisClipping_Click(object sender, System.EventArgs e)
		{
			SelectAxisInnerTab("Clipping");
		}

		private void pictureBoxXAxisTextFormat_Click(object sender, System.EventArgs e)
		{
			SelectAxisInnerTab("XAxisTextFormat");
		}

		private void pictureBoxYAxisTextFormat_Click(object sender, System.EventArgs e)
		{
			SelectAxisInnerTab("YAxisTextFormat");
		}

		private void pictureBoxZAxisTextFormat_Click(object sender, System.EventArgs e)
		{
			SelectAxisInnerTab("ZAxisTextFormat");
		}

		private void pictureBoxAxisMargin_Click(object sender, System.EventArgs e)
		{
			SelectAxisInnerTab("Margins");
		}

		/// <summary>
		/// The grid-line checkbox is disabled only when both text boxes read exactly "0". The test
		/// compares text, so "0.0" or " 0" counts as non-zero and keeps it enabled.
		/// </summary>
		private void CheckAxisTickIntervalAndTickCount()
		{
			if (txtXTickInterval.Text == "0" && txtXTickCount.Text == "0")
				chkXAxisGridLine.Enabled = false;
			else
				chkXAxisGridLine.Enabled = true;
		}

		/// <summary>
		/// CheckedChanged fires on both check and uncheck, so work is done only for the radio being
		/// checked. Interval mode zeroes the count in both the text box and the axis, so only one
		/// of the two drives the ticks.
		/// </summary>
		private void radioXTickInterval_CheckedChanged(object sender, System.EventArgs e)
		{
			if (radioXTickInterval.Checked)
			{
				txtXTickCount.Enabled = false;
				txtXTickCount.Text = "0";
				txtXTickInterval.Enabled = true;

				// 3D charts keep their X settings on Axis3DX and others on AxisX; both are cast to
				// AxisLinear.
				if (IsChart3D(gsWizardChart.Chart.ChartType.ToString()))
				{
					((AxisLinear)gsWizardChart.Chart.Grid.Axis3DX).MajorTickInterval = double.Parse(txtXTickInterval.Text);
					((AxisLinear)gsWizardChart.Chart.Grid.Axis3DX).MajorTickCount = 0;
				}
				else
				{
					((AxisLinear)gsWizardChart.Chart.Grid.AxisX).MajorTickInterval = double.Parse(txtXTickInterval.Text);
					((AxisLinear)gsWizardChart.Chart.Grid.AxisX).MajorTickCount = 0;
				}

				// The layout is recalculated after the axis values change. The grid-line check
				// then runs on the updated texts, and finally the wizard is marked dirty.
				gsWizardChart.Chart.RecalcLayout();

				CheckAxisTickIntervalAndTickCount();

				SetIsDirty(true);
			}
		}

		/// <summary>
		/// Mirror of the interval handler: count mode zeroes the interval text and axis value and
		/// takes the count from txtXTickCount.
		/// </summary>
		private void radioXMajorTickCount_CheckedChanged(object sender, System.EventArgs e)
		{
			if (radioXMajorTickCount.Checked)
			{
				txtXTickInterval.Enabled = false;
				txtXTickCount.Enabled = true;
				txtXTickInterval.Text = "0";

				if (IsChart3D(gsWizardChart.Chart.ChartType.ToString()))
				{
					((AxisLinear)gsWizardChart.Chart.Grid.Axis3DX).MajorTickInterval = 0;
					((AxisLinear)gsWizardChart.Chart.Grid.Axis3DX).MajorTickCount = int.Parse(txtXTickCount.Text);
				}
				else
				{
					((AxisLinear)gsWizardChart.Chart.Grid.AxisX).MajorTickInterval = 0;
					((AxisLinear)gsWizardChart.Chart.Grid.AxisX).MajorTickCount = int.Parse(txtXTickCount.Text);
				}

				gsWizardChart.Chart.RecalcLayout();

				CheckAxisTickIntervalAndTickCount();

				SetIsDirty(true);
			}
		}

		/// <summary>
		/// Validates the interval when focus leaves the box. Empty or whitespace text becomes "0",
		/// and a negative number is clamped to 0 (e.g. "-2.5" gives 0). Text double.Parse can't
		/// read (e.g. "abc") shows a message and returns focus without touching the axis.
		/// double.Parse follows the current culture, so the decimal separator depends on the user's
		/// settings.
		/// </summary>
		private void txtXTickInterval_Leave(object sender, System.EventArgs e)
		{
			double value = 0;
			bool state = false;

			try 
			{
				if (txtXTickInterval.Text.Trim() != string.Empty)
				{
					value = double.Parse(txtXTickInterval.Text);

					if (value < 0)
					{
						txtXTickInterval.Text = "0";
						value = 0;
					}
				}
				else
				{
					txtXTickInterval.Text = "0";
					value = 0;
				}

				state = true;
			}
			catch
			{
				MessageBox.Show(resourceManager.GetString("Axis_HelpMsg_IntegerValue_Text"));
				state = false;

				txtXTickInterval.Focus();
			}

			if (state == true)
			{
				// On success the count is zeroed before the interval is written, keeping the two
				// settings exclusive.
				if (IsChart3D(gsWizardChart.Chart.ChartType.ToString()))
				{
					((AxisLinear)gsWizardChart.Chart.Grid.Axis3DX).MajorTickCount = 0;
					((AxisLinear)gsWizardChart.Chart.Grid.Axis3DX).MajorTickInterval = value;
				}
				else
				{
					((AxisLinear)gsWizardChart.Chart.Grid.AxisX).MajorTickCount = 0;
					((AxisLinear)gsWizardChart.Chart.Grid.AxisX).MajorTickInterval = value;
				}

				gsWizardChart.Chart.RecalcLayout();

				CheckAxisTickIntervalAndTickCount();

				SetIsDirty(true);
			}
		}

		/// <summary>
		/// Same flow with int.Parse. "2.5" or a number outside the int range also fails, shows the
		/// message and returns focus, while "-3" is clamped to 0.
		/// </summary>
		private void txtXTickCount_Leave(object sender, System.EventArgs e)
		{
			int value = 0;
			bool state = false;

			try 
			{
				if (txtXTickCount.Text.Trim() != string.Empty)
				{
					value = int.Parse(txtXTickCount.Text);

					if (value < 0)
					{
						txtXTickCount.Text = "0";
						value = 0;
					}
				}
				else
				{
					txtXTickCount.Text = "0";
					value = 0;
				}

				state = true;
			}
			catch
			{
				MessageBox.Show(resourceManager.GetString("Axis_HelpMsg_IntegerValue_Text"));
				state = false;

				txtXTickCount.Focus();
			}

			if (state == true)
			{

				// The interval is zeroed before the count is written, keeping the two settings
				// exclusive.
				if (IsChart3D(gsWizardChart.Chart.ChartType.ToString()))
				{
					((AxisLinear)gsWizardChart.Chart.Grid.Axis3DX).MajorTickInterval = 0;
					((AxisLinear)gsWizardChart.Chart.Grid.Axis3DX).MajorTickCount = value;
				}
				else
				{
					((AxisLinear)gsWizardChart.Chart.Grid.AxisX).MajorTickInterval = 0;
					((AxisLinear)gsWizardChart.Chart.Grid.AxisX).MajorTickCount = value;
				}

				// As with the interval, the layout is recalculated before the grid-line check and
				// the dirty flag.
				gsWizardChart.Chart.RecalcLayout();

				CheckAxisTickIntervalAndTickCount();

				SetIsDirty(true);
			}
		}

		#endregion
	}
}

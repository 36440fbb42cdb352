/*
 * Wires the chart wizard's statistics page to the selected series' trend list, with one section
 * for a min/max trend and one for a standard deviation trend. Each section's load method fills its
 * series and dash style lists and selects the first series. The selection handler then finds that
 * series' trend by type and either shows the trend's line settings or resets the controls to
 * defaults. The on/off checkbox adds or removes the trend, and the color, dash, thickness and
 * transparency handlers write straight into the trend's LineProperties. Almost every handler ends
 * by calling RecalcLayout on the chart and SetIsDirty(true); the min/max value-edit handlers do so
 * only when a trend exists.
 */
using System;
using System.Drawing;
using System.Drawing.Text;
using System.Drawing.Printing;
using System.Drawing.Drawing2D;
using System.Drawing.Design;
using System.Windows.Forms;
using System.Data;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Resources;
using SolvoTro.IxsaVex.Charting;
using SolvoTro.IxsaVex.SeriesData;

namespace SolvoTro.IxsaVex.Designer
{
	public partial class VBChartWizard: WizardBaseChartDesigner
	{
		#region Minimum/Maximum
		/// <summary>
		/// Fills the min/max series list from the chart's series drawings and offers five dash
		/// styles. It enables the min/max panel only when there is at least one series and the
		/// chart is not a candle, bubble, polar or radar chart.
		/// </summary>
		private void LoadMinMax()
		{
			//load series
			cboMinMaxSeries.Items.Clear();
			// Combo positions match series drawing positions, so later handlers use
			// cboMinMaxSeries.SelectedIndex directly as the series index in GetSeriesDrawing.
			for(int i = 0; i < gsWizardChart.Chart.SeriesDrawingList.Count; i++)
			{ 
				cboMinMaxSeries.Items.Add(gsWizardChart.Chart.SeriesDrawingList.GetSeriesDrawing(i).SeriesName);
			}

			//load line dash style
			cboMinMaxLineDashStyle.Items.Clear();
			// These five DashStyle values are the only choices offered, so a trend whose dash
			// style is not among them cannot be matched by SelectedItem when it is loaded.
			cboMinMaxLineDashStyle.Items.AddRange(new object[] { System.Drawing.Drawing2D.DashStyle.Solid, System.Drawing.Drawing2D.DashStyle.Dot, System.Drawing.Drawing2D.DashStyle.Dash, System.Drawing.Drawing2D.DashStyle.DashDot, System.Drawing.Drawing2D.DashStyle.DashDotDot});

			// With no series the combo keeps SelectedIndex at -1 after Clear, and the panel stays
			// disabled so no handler indexes a missing series.
			if(cboMinMaxSeries.Items.Count > 0)
			{
				// Moving from -1 to 0 makes the combo raise SelectedIndexChanged, so
				// cboMinMaxSeries_SelectedIndexChanged fills the line controls before the panel is
				// enabled or disabled.
				cboMinMaxSeries.SelectedIndex = 0;
				//if not Candlestick, Bubble, Polar or Radar, then selected
				if(gsWizardChart.Chart.ChartType != ChartType.Candle && gsWizardChart.Chart.ChartType != ChartType.Bubble && gsWizardChart.Chart.ChartType != ChartType.Polar 
					&& gsWizardChart.Chart.ChartType != ChartType.Radar)
				{
					// The panel's enabled state depends only on the chart type, not on whether the
					// selected series already has a min/max trend; the controls inside are enabled
					// separately by the selection and checkbox handlers.
					panelStatisticsMinMax.Enabled = true;
				}
				else
				{
					panelStatisticsMinMax.Enabled = false;
				}	
			}
			else
			{
				// Reached when the chart has no series at all.
				panelStatisticsMinMax.Enabled = false;
			}
		}

		/// <summary>
		///  Helper function to return a minimum(maximum) item for the selected series
		/// </summary>
		private TrendMinMax GetMinMaxObject()
		{
			// Scans the selected series' trends in order and returns the first one whose Trendtype
			// is TrendMinMax, so if a series held two, only the first would ever be edited.
			for(int i = 0; i < gsWizardChart.Chart.GetSeriesDrawing(cboMinMaxSeries.SelectedIndex).TrendCount; i++)
			{
				if(gsWizardChart.Chart.GetSeriesDrawing(cboMinMaxSeries.SelectedIndex).GetTrend(i).Trendtype == TrendType.TrendMinMax)
				{
					return (TrendMinMax)gsWizardChart.Chart.GetSeriesDrawing(cboMinMaxSeries.SelectedIndex).GetTrend(i);
				}
			}

			// Null means the selected series has no min/max trend; every value handler below
			// checks for this before writing.
			return null;
		}
		
		/// <summary>
		/// Helper function to return a minimum(maximum) index for the selected series
		/// </summary>
		private int GetMinMaxIndex()
		{
			// Uses the same scan as GetMinMaxObject, returning the position instead, which
			// RemoveTrend needs. For example, trends [moving average, min/max] give 1.
			for(int i = 0; i < gsWizardChart.Chart.GetSeriesDrawing(cboMinMaxSeries.SelectedIndex).TrendCount; i++)
			{
				if(gsWizardChart.Chart.GetSeriesDrawing(cboMinMaxSeries.SelectedIndex).GetTrend(i).Trendtype == TrendType.TrendMinMax)
				{
					return i;
				}
			}

			// -1 is the "not found" marker tested by the selection and checkbox handlers.
			return -1;
		}

		/// <summary>
		/// Mirrors the selected series' min/max trend into the controls, or clears them when the
		/// series has none. It runs on every series change, including the one raised by LoadMinMax.
		/// </summary>
		private void cboMinMaxSeries_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			// The order matters: the controls are enabled and the checkbox set before values are
			// copied from the trend.
			if(GetMinMaxIndex() != -1)
			{
				colorPickerMinMaxLineColor.Enabled = true;
				cboMinMaxLineDashStyle.Enabled=true;
				sliderMinMaxLineThickness.Enabled = true;
				txtMinMaxLineThickness.Enabled = true;
				txtMinMaxTransparency.Enabled = true;
				sliderMinMaxTransparency.Enabled = true;

				// Setting Checked to true raises chkMinMaxOn_CheckStateChanged when it was false.
				// That handler finds the existing trend and adds no second one.
				chkMinMaxOn.Checked = true;

				// Not null here, because the index check above found a min/max trend in this same
				// series.
				TrendMinMax trendMinMax = GetMinMaxObject();
				colorPickerMinMaxLineColor.Color = trendMinMax.LineProperties.Color;
				cboMinMaxLineDashStyle.SelectedItem = trendMinMax.LineProperties.DashStyle;
				sliderMinMaxLineThickness.Value = System.Convert.ToInt32(trendMinMax.LineProperties.Thickness);
				txtMinMaxLineThickness.Text = trendMinMax.LineProperties.Thickness.ToString();
				txtMinMaxTransparency.Text = trendMinMax.LineProperties.Transparency.ToString();
				sliderMinMaxTransparency.Value = trendMinMax.LineProperties.Transparency;
			}
			else
			{
				// No min/max trend on this series, so the line controls are disabled and set back
				// to defaults.
				colorPickerMinMaxLineColor.Enabled = false;
				cboMinMaxLineDashStyle.Enabled=false;
				sliderMinMaxLineThickness.Enabled = false;
				txtMinMaxLineThickness.Enabled = false;
				txtMinMaxTransparency.Enabled = false;
				sliderMinMaxTransparency.Enabled = false;

				// Unchecking raises chkMinMaxOn_CheckStateChanged. Its remove branch finds no
				// trend and only resets the same controls.
				if(chkMinMaxOn.Checked)
				{
					chkMinMaxOn.Checked = false;
				}

				// Setting the dash combo's SelectedItem can raise its SelectedIndexChanged
				// handler. That handler finds no trend here and so changes nothing.
				colorPickerMinMaxLineColor.Color = System.Drawing.Color.Black;
				cboMinMaxLineDashStyle.SelectedItem = System.Drawing.Drawing2D.DashStyle.Solid;
				sliderMinMaxLineThickness.Value = 1;
				txtMinMaxLineThickness.Text = "1";
				txtMinMaxTransparency.Text = "0";
				sliderMinMaxTransparency.Value = 0;
			}
			
			//recalcLayout
			gsWizardChart.Chart.RecalcLayout();
			// Marks the wizard as changed even when only the selected series changed.
			SetIsDirty(true);
		}

		/// <summary>
		/// Adds or removes the min/max trend on the selected series as the checkbox changes. This
		/// includes changes made by cboMinMaxSeries_SelectedIndexChanged.
		/// </summary>
		private void chkMinMaxOn_CheckStateChanged(object sender, System.EventArgs e)
		{
			// Checked branch: ensure exactly one min/max trend exists, then let the user edit it.
			if(chkMinMaxOn.Checked == true)
			{
				//checks that the series does not already have a trendMax
				if(GetMinMaxObject() == null)
				{
					//create Min/max with the series selected
					TrendMinMax trendMinMax = new TrendMinMax(SeriesComponent.Y);
					// The new trend is built on the series' Y component. Its line settings come
					// from its own constructor, not from the values currently shown in the
					// controls.
					gsWizardChart.Chart.GetSeriesDrawing(cboMinMaxSeries.SelectedIndex).AddTrend(trendMinMax);
				}

				colorPickerMinMaxLineColor.Enabled = true;
				cboMinMaxLineDashStyle.Enabled=true;
				sliderMinMaxLineThickness.Enabled = true;
				txtMinMaxLineThickness.Enabled = true;
				txtMinMaxTransparency.Enabled = true;
				sliderMinMaxTransparency.Enabled = true;
			}
			else
			{
				// Unchecked branch: remove the trend if present, then disable and reset the
				// controls. GetMinMaxIndex is called once for the test and again for the argument.
				if(GetMinMaxIndex() != -1)
				{
					// Only the first min/max trend found is removed.
					gsWizardChart.Chart.GetSeriesDrawing(cboMinMaxSeries.SelectedIndex).RemoveTrend(GetMinMaxIndex());
				}
				
				colorPickerMinMaxLineColor.Enabled = false;
				cboMinMaxLineDashStyle.Enabled=false;
				sliderMinMaxLineThickness.Enabled = false;
				txtMinMaxLineThickness.Enabled = false;
				txtMinMaxTransparency.Enabled = false;
				sliderMinMaxTransparency.Enabled = false;

				// These defaults match the ones used by the selection handler: black, solid,
				// thickness 1, transparency 0.
				colorPickerMinMaxLineColor.Color = System.Drawing.Color.Black;
				cboMinMaxLineDashStyle.SelectedItem = System.Drawing.Drawing2D.DashStyle.Solid;
				sliderMinMaxLineThickness.Value = 1;
				txtMinMaxLineThickness.Text = "1";
				txtMinMaxTransparency.Text = "0";
				sliderMinMaxTransparency.Value = 0;
			}

			//recalcLayout
			gsWizardChart.Chart.RecalcLayout();
			// Both branches end here, so toggling the checkbox always redraws and marks the wizard
			// as changed.
			SetIsDirty(true);
		}

		/// <summary>
		/// Copies the picked color into the selected series' min/max trend. It does nothing when
		/// the series has no such trend.
		/// </summary>
		private void colorPickerMinMaxLineColor_ColorChanged(object sender, System.EventArgs e)
		{
			TrendMinMax trendMinMax = GetMinMaxObject();
			// This guard also makes the handler harmless when it is raised while the controls are
			// being reset.
			if(trendMinMax != null)
			{
				trendMinMax.LineProperties.Color = this.colorPickerMinMaxLineColor.Color;
				gsWizardChart.Chart.RecalcLayout();
				SetIsDirty(true);
			}
		}

		/// <summary>
		/// Writes the chosen dash style into the trend. It also runs when the selection handler
		/// sets SelectedItem, and then writes back the same value.
		/// </summary>
		private void cboMinMaxLineDashStyle_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			TrendMinMax trendMinMax = GetMinMaxObject();
			if(trendMinMax != null)
			{
				// The cast is valid because the combo is filled only with DashStyle values in
				// LoadMinMax.
				trendMinMax.LineProperties.DashStyle = (DashStyle)this.cboMinMaxLineDashStyle.SelectedItem;
				gsWizardChart.Chart.RecalcLayout();
				SetIsDirty(true);
			}
		}
		
		/// <summary>
		/// Applies the slider thickness to the trend and echoes it into the text box, so the slider
		/// and the text stay equal.
		/// </summary>
		private void sliderMinMaxLineThickness_Scroll(object sender, System.EventArgs e)
		{
			TrendMinMax trendMinMax = GetMinMaxObject();
			if(trendMinMax != null)
			{
				trendMinMax.LineProperties.Thickness = sliderMinMaxLineThickness.Value;
				// Keeps the text in step, so a later Leave on the text box sees the slider's
				// value.
				txtMinMaxLineThickness.Text = sliderMinMaxLineThickness.Value.ToString();
				gsWizardChart.Chart.RecalcLayout();
				SetIsDirty(true);
			}
		}

		/// <summary>
		/// Validates the thickness typed in the text box when focus leaves it. Whole numbers 1 to
		/// 40 are applied to both the trend and the slider. Anything else shows a message and puts
		/// the slider's value back into the text.
		/// </summary>
		private void txtMinMaxLineThickness_Leave(object sender, System.EventArgs e)
		{
			//The input can be anything so validate the data in the text box
			int txtVal = 0;
			bool tryParse = true;
			try
			{
				// Blank or all-space text is treated as 0, which then fails the 1 to 40 check.
				if(txtMinMaxLineThickness.Text.Trim() != string.Empty)
				{	
					txtVal = int.Parse(txtMinMaxLineThickness.Text);
				}
				else
				{
					// Example: an empty box becomes "0", fails the range check, shows the range
					// message, and is then replaced by the slider value, such as "3".
					txtMinMaxLineThickness.Text = "0";
					txtVal = 0;
				}
			}
			catch
			{
				// Non-numeric text or a number too big for int, such as "99999999999", lands here.
				// Focus is sent back to the box and the text is reverted below.
				tryParse = false;		
				System.Windows.Forms.MessageBox.Show(this.resourceManager.GetString("Axis_HelpMsg_IntegerValue_Text"));
				txtMinMaxLineThickness.Focus();
			}
			
			//Validate that the txt value is within range
			if(tryParse)
			{
				// The range is 1 to 40 inclusive. For example, "12" sets the thickness and slider
				// to 12, while "41" shows the range message.
				if(txtVal >= 1 && txtVal < 41)
				{
					TrendMinMax trendMinMax = GetMinMaxObject();
					if(trendMinMax != null)
					{
						trendMinMax.LineProperties.Thickness = txtVal;
						sliderMinMaxLineThickness.Value = txtVal;
						gsWizardChart.Chart.RecalcLayout();
						SetIsDirty(true);
					}
				}
				else
				{
					MessageBox.Show(resourceManager.GetString("Statistics_HelpMsg_Range1-40_Text"));
					tryParse = false;
				}
			}
	
			//If needed, set the text back to the slider value.
			if(!tryParse)
			{
				// Restores the last accepted value. A valid value entered while the series has no
				// trend is neither applied nor reverted.
				txtMinMaxLineThickness.Text = sliderMinMaxLineThickness.Value.ToString();
			}
		}

		/// <summary>
		/// Applies the slider transparency to the trend and mirrors it into the text box.
		/// </summary>
		private void sliderMinMaxTransparency_Scroll(object sender, System.EventArgs e)
		{
			TrendMinMax trendMinMax = GetMinMaxObject();
			if(trendMinMax != null)
			{
				trendMinMax.LineProperties.Transparency = sliderMinMaxTransparency.Value;
				txtMinMaxTransparency.Text = sliderMinMaxTransparency.Value.ToString();
				gsWizardChart.Chart.RecalcLayout();
				SetIsDirty(true);
			}
		}

		/// <summary>
		/// Validates the transparency text on leave. The accepted range is 0 to 100 inclusive.
		/// </summary>
		private void txtMinMaxTransparency_Leave(object sender, System.EventArgs e)
		{
			//The input can be anything so validate the data in the text box
			int txtVal = 0;
			bool tryParse = true;
			try
			{
				// Blank text becomes 0, and because 0 is in range it is applied as a real value,
				// unlike the thickness box.
				if(txtMinMaxTransparency.Text.Trim() != string.Empty)
				{	
					txtVal = int.Parse(txtMinMaxTransparency.Text);
				}
				else
				{
					txtMinMaxTransparency.Text = "0";
					txtVal = 0;
				}
			}
			catch
			{
				tryParse = false;		
				System.Windows.Forms.MessageBox.Show(this.resourceManager.GetString("Axis_HelpMsg_IntegerValue_Text"));
				txtMinMaxTransparency.Focus();
			}
			
			//Validate that the txt value is within range
			if(tryParse)
			{
				// Example: "50" sets the slider and the trend to 50, while "101" or "-1" shows the
				// range message and reverts the text.
				if(txtVal >= 0 && txtVal < 101)
				{
					TrendMinMax trendMinMax = GetMinMaxObject();
					if(trendMinMax != null)
					{
						// Here the slider is set before the trend, the reverse of the thickness
						// handler. Both end with the same pair of values.
						sliderMinMaxTransparency.Value = txtVal;
						trendMinMax.LineProperties.Transparency = txtVal;
						gsWizardChart.Chart.RecalcLayout();
						SetIsDirty(true);
					}
				}
				else
				{
					MessageBox.Show(resourceManager.GetString("Statistics_HelpMsg_Range1-100_Text"));
					tryParse = false;
				}
			}
	
			//If needed, set the text back to the slider value.
			if(!tryParse)
			{
				// Only reached after a parse failure or an out-of-range value.
				txtMinMaxTransparency.Text = sliderMinMaxTransparency.Value.ToString();
			}
		}
		#endregion

		#region Standard Deviation
		/// <summary>
		/// Does the same work as LoadMinMax for the standard deviation controls. It uses the same
		/// chart-type rule to enable the panel.
		/// </summary>
		private void LoadStandardDeviation()
		{
			//load series
			cboStandardDeviationSeries.Items.Clear();
			for(int i = 0; i < gsWizardChart.Chart.SeriesDrawingList.Count; i++)
			{ 
				cboStandardDeviationSeries.Items.Add(gsWizardChart.Chart.SeriesDrawingList.GetSeriesDrawing(i).SeriesName);
			}

			//load line dash style
			cboStandardDeviationLineDashStyle.Items.Clear();
			cboStandardDeviationLineDashStyle.Items.AddRange(new object[] { System.Drawing.Drawing2D.DashStyle.Solid, System.Drawing.Drawing2D.DashStyle.Dot, System.Drawing.Drawing2D.DashStyle.Dash, System.Drawing.Drawing2D.DashStyle.DashDot, System.Drawing.Drawing2D.DashStyle.DashDotDot});

			// Setting SelectedIndex to 0 raises cboStandardDeviationSeries_SelectedIndexChanged,
			// which fills the controls from the first series.
			if(cboStandardDeviationSeries.Items.Count > 0)
			{
				cboStandardDeviationSeries.SelectedIndex = 0;

				//if not Candlestick, Bubble, Polar or Radar, then selected
				if(gsWizardChart.Chart.ChartType != ChartType.Candle && gsWizardChart.Chart.ChartType != ChartType.Bubble && gsWizardChart.Chart.ChartType != ChartType.Polar 
					&& gsWizardChart.Chart.ChartType != ChartType.Radar)
				{
					panelStatisticsStandardDeviation.Enabled = true;
				}
				else
				{
					panelStatisticsStandardDeviation.Enabled = false;
				}	
			}
			else
			{
				panelStatisticsStandardDeviation.Enabled = false;
			}
		}

		/// <summary>
		///  Helper function to return a standard deviation item for the selected series
		/// </summary>
		private TrendStandardDeviation GetStandardDeviationObject()
		{
			// Returns the first trend of type TrendStdDeviation on the selected series, or null
			// when there is none.
			for(int i = 0; i < gsWizardChart.Chart.GetSeriesDrawing(cboStandardDeviationSeries.SelectedIndex).TrendCount; i++)
			{
				if(gsWizardChart.Chart.GetSeriesDrawing(cboStandardDeviationSeries.SelectedIndex).GetTrend(i).Trendtype == TrendType.TrendStdDeviation)
				{
					return (TrendStandardDeviation)gsWizardChart.Chart.GetSeriesDrawing(cboStandardDeviationSeries.SelectedIndex).GetTrend(i);
				}
			}

			return null;
		}

		/// <summary>
		/// Helper function to return a standard deviation index for the selected series
		/// </summary>
		private int GetStandardDeviationIndex()
		{
			// Returns that trend's position for RemoveTrend, or -1 when the series has none.
			for(int i = 0; i < gsWizardChart.Chart.GetSeriesDrawing(cboStandardDeviationSeries.SelectedIndex).TrendCount; i++)
			{
				if(gsWizardChart.Chart.GetSeriesDrawing(cboStandardDeviationSeries.SelectedIndex).GetTrend(i).Trendtype == TrendType.TrendStdDeviation)
				{
					return i;
				}
			}

			return -1;
		}
		
		/// <summary>
		/// Shows the selected series' standard deviation trend in the controls, or resets them when
		/// it has none. It follows the min/max handler and also covers the deviation count box.
		/// </summary>
		private void cboStandardDeviationSeries_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			if(GetStandardDeviationIndex() != -1)
			{
				colorPickerStandardDeviationLineColor.Enabled = true;
				cboStandardDeviationLineDashStyle.Enabled=true;
				sliderStandardDeviationLineThickness.Enabled = true;
				txtStandardDeviationLineThickness.Enabled = true;
				txtStandardDeviationTransparency.Enabled = true;
				sliderStandardDeviationTransparency.Enabled = true;
				// The deviation count box is enabled and disabled together with the line controls.
				txtStandardDeviationNoOfDeviation.Enabled = true;

				chkStandardDeviationOn.Checked = true;

				TrendStandardDeviation trendStandardDeviation = GetStandardDeviationObject();
				colorPickerStandardDeviationLineColor.Color = trendStandardDeviation.LineProperties.Color;
				cboStandardDeviationLineDashStyle.SelectedItem = trendStandardDeviation.LineProperties.DashStyle;
				sliderStandardDeviationLineThickness.Value = System.Convert.ToInt32(trendStandardDeviation.LineProperties.Thickness);
				txtStandardDeviationLineThickness.Text = trendStandardDeviation.LineProperties.Thickness.ToString();
				txtStandardDeviationTransparency.Text = trendStandardDeviation.LineProperties.Transparency.ToString();
				sliderStandardDeviationTransparency.Value = trendStandardDeviation.LineProperties.Transparency;
				// Shows the trend's current NumberOfDevs. Edits to it take effect only through the
				// box's Leave handler.
				txtStandardDeviationNoOfDeviation.Text = trendStandardDeviation.NumberOfDevs.ToString();
			}
			else
			{
				colorPickerStandardDeviationLineColor.Enabled = false;
				cboStandardDeviationLineDashStyle.Enabled=false;
				sliderStandardDeviationLineThickness.Enabled = false;
				txtStandardDeviationLineThickness.Enabled = false;
				txtStandardDeviationTransparency.Enabled = false;
				sliderStandardDeviationTransparency.Enabled = false;
				txtStandardDeviationNoOfDeviation.Enabled = false;

				// Unchecking here raises chkStandardDeviationOn_CheckStateChanged, which finds
				// nothing to remove and applies the same defaults.
				if(chkStandardDeviationOn.Checked)
				{
					chkStandardDeviationOn.Checked = false;
				}

				//reset the controls
				colorPickerStandardDeviationLineColor.Color = System.Drawing.Color.Black;
				cboStandardDeviationLineDashStyle.SelectedItem = System.Drawing.Drawing2D.DashStyle.Solid;
				sliderStandardDeviationLineThickness.Value = 1;
				txtStandardDeviationLineThickness.Text = "1";
				txtStandardDeviationTransparency.Text = "0";
				sliderStandardDeviationTransparency.Value = 0;
				// The default deviation count shown for a series without the trend is 2.
				txtStandardDeviationNoOfDeviation.Text = "2";
			}
			
			//recalcLayout
			gsWizardChart.Chart.RecalcLayout();
			SetIsDirty(true);
		}

		/// <summary>
		/// Adds a standard deviation trend on the Y component when checked and none exists yet.
		/// Removes the first one when unchecked. Then it redraws and marks the wizard as changed.
		/// </summary>
		private void chkStandardDeviationOn_CheckStateChanged(object sender, System.EventArgs e)
		{
			if(chkStandardDeviationOn.Checked == true)
			{
				//checks that the series does not already have a standard deviation
				if(GetStandardDeviationObject() == null)
				{
					//create standard deviation with the series selected
					TrendStandardDeviation trendStandardDeviation = new TrendStandardDeviation(SeriesComponent.Y);
					// The new trend takes its settings from its constructor; the values in the
					// controls, including the count box, are not copied into it here.
					gsWizardChart.Chart.GetSeriesDrawing(cboStandardDeviationSeries.SelectedIndex).AddTrend(trendStandardDeviation);
				}

				colorPickerStandardDeviationLineColor.Enabled = true;
				cboStandardDeviationLineDashStyle.Enabled=true;
				sliderStandardDeviationLineThickness.Enabled = true;
				txtStandardDeviationLineThickness.Enabled = true;
				txtStandardDeviationTransparency.Enabled = true;
				sliderStandardDeviationTransparency.Enabled = true;
				txtStandardDeviationNoOfDeviation.Enabled = true;
			}
			else
			{
				if(GetStandardDeviationIndex() != -1)
				{
					// GetStandardDeviationIndex is evaluated again for the argument; the list has
					// not changed since the test, so it gives the same position.
					gsWizardChart.Chart.GetSeriesDrawing(cboStandardDeviationSeries.SelectedIndex).RemoveTrend(GetStandardDeviationIndex());
				}
				
				colorPickerStandardDeviationLineColor.Enabled = false;
				cboStandardDeviationLineDashStyle.Enabled=false;
				sliderStandardDeviationLineThickness.Enabled = false;
				txtStandardDeviationLineThickness.Enabled = false;
				txtStandardDeviationTransparency.Enabled = false;
				sliderStandardDeviationTransparency.Enabled = false;
				txtStandardDeviationNoOfDeviation.Enabled = false;

				colorPickerStandardDeviationLineColor.Color = System.Drawing.Color.Black;
				cboStandardDeviationLineDashStyle.SelectedItem = System.Drawing.Drawing2D.DashStyle.Solid;
				sliderStandardDeviationLineThickness.Value = 1;
				txtStandardDeviationLineThickness.Text = "1";
				txtStandardDeviationTransparency.Text = "0";
				sliderStandardDeviationTransparency.Value = 0;
				txtStandardDeviationNoOfDeviation.Text = "2";
			}
			
			//recalcLayout
			gsWizardChart.Chart.RecalcLayout();
			SetIsDirty(true);
		}
		
		/// <summary>
		/// Writes the picked color into the trend when the selected series has one.
		/// </summary>
		private void colorPickerStandardDeviationLineColor_ColorChanged(object sender, System.EventArgs e)
		{
			TrendStandardDeviation trendStandardDeviation = GetStandardDeviationObject();
			if(trendStandardDeviation != null)
			{
				trendStandardDeviation.LineProperties.Color = this.colorPickerStandardDeviationLineColor.Color;
				gsWizardChart.Chart.RecalcLayout();
				SetIsDirty(true);
			}
		}

		/// <summary>
		/// The cast holds because only DashStyle values are put in this combo.
		/// </summary>
		private void cboStandardDeviationLineDashStyle_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			TrendStandardDeviation trendStandardDeviation = GetStandardDeviationObject();
			if(trendStandardDeviation != null)
			{
				trendStandardDeviation.LineProperties.DashStyle = (DashStyle)this.cboStandardDeviationLineDashStyle.SelectedItem;
				gsWizardChart.Chart.RecalcLayout();
				SetIsDirty(true);
			}
		}
		
		/// <summary>
		/// Applies the slider thickness and copies it to the text box so both show the same number.
		/// </summary>
		private void sliderStandardDeviationLineThickness_Scroll(object sender, System.EventArgs e)
		{
			TrendStandardDeviation trendStandardDeviation = GetStandardDeviationObject();
			if(trendStandardDeviation != null)
			{
				trendStandardDeviation.LineProperties.Thickness = sliderStandardDeviationLineThickness.Value;
				txtStandardDeviationLineThickness.Text = sliderStandardDeviationLineThickness.Value.ToString();
				gsWizardChart.Chart.RecalcLayout();
				SetIsDirty(true);
			}
		}

		/// <summary>
		/// Same rules as the min/max thickness box: blank counts as 0, non-integers and overflow
		/// show the integer message, and only 1 to 40 is applied.
		/// </summary>
		private void txtStandardDeviationLineThickness_Leave(object sender, System.EventArgs e)
		{
			//The input can be anything so validate the data in the text box
			int txtVal = 0;
			bool tryParse = true;
			try
			{
				if(txtStandardDeviationLineThickness.Text.Trim() != string.Empty)
				{	
					txtVal = int.Parse(txtStandardDeviationLineThickness.Text);
				}
				else
				{
					txtStandardDeviationLineThickness.Text = "0";
					txtVal = 0;
				}
			}
			catch
			{
				tryParse = false;		
				System.Windows.Forms.MessageBox.Show(this.resourceManager.GetString("Axis_HelpMsg_IntegerValue_Text"));
				txtStandardDeviationLineThickness.Focus();
			}
			
			//Validate that the txt value is within range
			if(tryParse)
			{
				// Example: "40" is accepted, "0" or "41" shows the range message and the text
				// reverts to the slider.
				if(txtVal >= 1 && txtVal < 41)
				{
					TrendStandardDeviation trendStandardDeviation = GetStandardDeviationObject();
					if(trendStandardDeviation != null)
					{
						trendStandardDeviation.LineProperties.Thickness = txtVal;
						sliderStandardDeviationLineThickness.Value = txtVal;
						gsWizardChart.Chart.RecalcLayout();
						SetIsDirty(true);
					}
				}
				else
				{
					MessageBox.Show(resourceManager.GetString("Statistics_HelpMsg_Range1-40_Text"));
					tryParse = false;
				}
			}
	
			//If needed, set the text back to the slider value.
			if(!tryParse)
			{
				// Restores the slider's value after a rejected entry.
				txtStandardDeviationLineThickness.Text = sliderStandardDeviationLineThickness.Value.ToString();
			}
		}

		/// <summary>
		/// Applies the slider transparency to the trend and mirrors it in the text box.
		/// </summary>
		private void sliderStandardDeviationTransparency_Scroll(object sender, System.EventArgs e)
		{
			TrendStandardDeviation trendStandardDeviation = GetStandardDeviationObject();
			if(trendStandardDeviation != null)
			{
				trendStandardDeviation.LineProperties.Transparency = sliderStandardDeviationTransparency.Value;
				txtStandardDeviationTransparency.Text = sliderStandardDeviationTransparency.Value.ToString();
				gsWizardChart.Chart.RecalcLayout();
				SetIsDirty(true);
			}
		}

		/// <summary>
		/// Same rules as the min/max transparency box: blank counts as 0 and is applied, and 0 to
		/// 100 inclusive is accepted.
		/// </summary>
		private void txtStandardDeviationTransparency_Leave(object sender, System.EventArgs e)
		{
			//The input can be anything so validate the data in the text box
			int txtVal = 0;
			bool tryParse = true;
			try
			{
				if(txtStandardDeviationTransparency.Text.Trim() != string.Empty)
				{	
					txtVal = int.Parse(txtStandardDeviationTransparency.Text);
				}
				else
				{
					txtStandardDeviationTransparency.Text = "0";
					txtVal = 0;
				}
			}
			catch
			{
				tryParse = false;		
				System.Windows.Forms.MessageBox.Show(this.resourceManager.GetString("Axis_HelpMsg_IntegerValue_Text"));
				txtStandardDeviationTransparency.Focus();
			}
			
			//Validate that the txt value is within range
			if(tryParse)
			{
				// Example: "100" is applied, while "150" shows the range message and restores the
				// slider value.
				if(txtVal >= 0 && txtVal < 101)
				{
					TrendStandardDeviation trendStandardDeviation = GetStandardDeviationObject();
					if(trendStandardDeviation != null)
					{
						sliderStandardDeviationTransparency.Value = txtVal;
						trendStandardDeviation.LineProperties.Transparency = txtVal;
						gsWizardChart.Chart.RecalcLayout();
						SetIsDirty(true);
					}
				}
				else
				{
					MessageBox.Show(resourceManager.GetString("HelpMsg_Range0-100_Text"));
					tryParse = false;
				}
			}
	
			//If needed, set the text back to the slider value.
			if(!tryParse)
			{
				// Only reached after a parse failure or an out-of-range value.
				txtStandardDeviationTransparency.Text = sliderStandardDeviationTransparency.Value.ToString();
			}
		}

		/// <summary>
		/// Reads the number of deviations from its text box when focus leaves it and stores it in
		/// the trend's NumberOfDevs.
		/// </summary>
		private void txtStandardDeviationNoOfDeviation_Leave(object sender, System.EventArgs e)
		{
			//The input can be anything so validate the data in the text box
			int txtVal = 0;
			bool tryParse = true;
			try
			{
				// Unlike the other boxes, blank text here means 1 rather than 0.
				if(txtStandardDeviationNoOfDeviation.Text.Trim() != string.Empty)
				{	
					txtVal = int.Parse(txtStandardDeviationNoOfDeviation.Text);
				}
				else
				{
					// Example: clearing the box sets the text to "1" and NumberOfDevs to 1 when
					// the series has a trend.
					txtStandardDeviationNoOfDeviation.Text = "1";
					txtVal = 1;
				}
			}
			catch
			{
				// A non-integer or overflowing entry shows the integer message. The box is set to
				// "1", but the trend keeps its previous NumberOfDevs because tryParse is now
				// false.
				tryParse = false;		
				System.Windows.Forms.MessageBox.Show(this.resourceManager.GetString("Axis_HelpMsg_IntegerValue_Text"));
				// The box is filled with "1" here, not the trend's current value.
				txtStandardDeviationNoOfDeviation.Text = "1";
				txtStandardDeviationNoOfDeviation.Focus();
			}
			
			// No range is checked, so any parsed integer, including 0 or a negative number, goes
			// to NumberOfDevs as typed.
			if(tryParse)
			{
				TrendStandardDeviation trendStandardDeviation = GetStandardDeviationObject();
				if(trendStandardDeviation != null)
				{
					// Applied only when the selected series has a standard deviation trend.
					// Otherwise the text is kept but not stored anywhere.
					trendStandardDeviation.NumberOfDevs = txtVal;

					gsWizardChart.Chart.RecalcLayout();
					SetIsDirty(true);
				}
			}
		}
		#endregion
	}
}

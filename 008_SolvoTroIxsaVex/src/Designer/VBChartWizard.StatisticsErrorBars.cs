/*
 * Keeps the wizard's error-bar controls for the X and Y directions in step with the ErrorBarX and
 * ErrorBarY settings of the chart grid reached through gsWizardChart. LoadErrorBarX and
 * LoadErrorBarY fill the combo lists and copy the current settings into the controls. They then
 * call SetAsPerBarType or SetAsPerYBarType so that only the inputs the chosen error-bar type uses
 * are enabled. Each event handler writes one control's value back into the grid setting, calls
 * RecalcLayout on the chart and then SetIsDirty(true). Each slider is paired with a text box:
 * scrolling writes the slider value to the chart and the box, while leaving a box parses and
 * range-checks it, then either pushes it to the slider and chart or restores the box from the
 * slider.
 */
using System;
using System.Data;
using System.Drawing;
using System.Drawing.Design;
using System.Windows.Forms;
using SolvoTro.IxsaVex.Charting;
using SolvoTro.IxsaVex.Charting.Designer;



namespace SolvoTro.IxsaVex.Designer
	{ 
	public partial class VBChartWizard : WizardBaseChartDesigner
			{

/// <summary>
/// Clears both lists before refilling them so that loading again does not duplicate entries. It
/// then copies every ErrorBarX setting into its control and finishes with SetAsPerBarType so that
/// enablement matches the loaded type.
/// </summary>
private void LoadErrorBarX()
		   {
			   cboErrorBarXType.Items.Clear();
				// SetAsPerBarType and the type handler cast SelectedItem straight back to
				// ErrorBarType, so only values of that enum belong in this list.
				cboErrorBarXType.Items.AddRange(new System.Object[]{
																	 SolvoTro.IxsaVex.Charting.ErrorBarType.None,
																	 SolvoTro.IxsaVex.Charting.ErrorBarType.FixedValue,
																	 SolvoTro.IxsaVex.Charting.ErrorBarType.Percent,
																	 SolvoTro.IxsaVex.Charting.ErrorBarType.StError,
																	 SolvoTro.IxsaVex.Charting.ErrorBarType.StdDev});
				cboErrorBarXLineDashStyle.Items.Clear();
				cboErrorBarXLineDashStyle.Items.AddRange(new System.Object[]{
																				  System.Drawing.Drawing2D.DashStyle.Solid,
																				  System.Drawing.Drawing2D.DashStyle.Dot,
																				  System.Drawing.Drawing2D.DashStyle.Dash,
																				  System.Drawing.Drawing2D.DashStyle.DashDot,
																				  System.Drawing.Drawing2D.DashStyle.DashDotDot});
			
				// The lists are filled above so that the stored type and dash style can be found
				// among the items when they are selected.
				cboErrorBarXType.SelectedItem = gsWizardChart.Chart.Grid.ErrorBarX.ErrorBarType;

				chkErrorBarXMinusBar.Checked = gsWizardChart.Chart.Grid.ErrorBarX.DisplayMinusBar;

				chkErrorBarXPlusBar.Checked = gsWizardChart.Chart.Grid.ErrorBarX.DisplayPlusBar;

				txtErrorBarXFixedValue.Text = gsWizardChart.Chart.Grid.ErrorBarX.FixedValue.ToString();

				// Convert.ToInt32 rounds a double to the nearest integer, with ties going to the
				// even value. A stored 2.5 therefore shows as 2 on the slider, while the text box
				// below shows "2.5".
				sliderErrorBarXStandardDeviation.Value = System.Convert.ToInt32(gsWizardChart.Chart.Grid.ErrorBarX.NumberOfStdDev);
				txtErrorBarXStandardDeviation.Text = gsWizardChart.Chart.Grid.ErrorBarX.NumberOfStdDev.ToString();

				sliderErrorBarXPercentage.Value = System.Convert.ToInt32(gsWizardChart.Chart.Grid.ErrorBarX.Percent);
				txtErrorBarXPercentage.Text = gsWizardChart.Chart.Grid.ErrorBarX.Percent.ToString();

				colorPickerErrorBarXLineColor.Color = gsWizardChart.Chart.Grid.ErrorBarX.LineProperties.Color;
				cboErrorBarXLineDashStyle.SelectedItem = gsWizardChart.Chart.Grid.ErrorBarX.LineProperties.DashStyle;
				// The thickness reaches the slider through its string form, and the text box
				// receives the same string.
				sliderErrorBarXLineThickness.Value = System.Convert.ToInt32(gsWizardChart.Chart.Grid.ErrorBarX.LineProperties.Thickness.ToString());
				txtErrorBarXLineThickness.Text = gsWizardChart.Chart.Grid.ErrorBarX.LineProperties.Thickness.ToString();
				// Runs after the type has been selected above, because the enablement is read from
				// the combo's current item.
				SetAsPerBarType();

		}
		/// <summary>
		/// Reads the selected X type and enables one group of inputs. FixedValue enables the
		/// fixed-value box, Percent enables the percentage slider and box, and StdDev enables the
		/// standard deviation slider and box.
		/// </summary>
		private void SetAsPerBarType()
		{
			if ((SolvoTro.IxsaVex.Charting.ErrorBarType) cboErrorBarXType.SelectedItem == ErrorBarType.FixedValue)
			{
				txtErrorBarXFixedValue.Enabled = true;
				sliderErrorBarXStandardDeviation.Enabled = false;
				txtErrorBarXStandardDeviation.Enabled = false;
				sliderErrorBarXPercentage.Enabled = false;
				txtErrorBarXPercentage.Enabled = false;
			}
			else if ((SolvoTro.IxsaVex.Charting.ErrorBarType) cboErrorBarXType.SelectedItem == ErrorBarType.Percent)
			{
				txtErrorBarXFixedValue.Enabled = false;
				sliderErrorBarXStandardDeviation.Enabled = false;
				txtErrorBarXStandardDeviation.Enabled = false;
				sliderErrorBarXPercentage.Enabled = true;
				txtErrorBarXPercentage.Enabled = true;
			}
			else if ((SolvoTro.IxsaVex.Charting.ErrorBarType) cboErrorBarXType.SelectedItem == ErrorBarType.StdDev)
			{
				txtErrorBarXFixedValue.Enabled = false;
				sliderErrorBarXStandardDeviation.Enabled = true;
				txtErrorBarXStandardDeviation.Enabled = true;
				sliderErrorBarXPercentage.Enabled = false;
				txtErrorBarXPercentage.Enabled = false;
			}
			else
			{// for both the other cases
				// None and StError use none of these inputs, so every parameter control is
				// disabled.
				txtErrorBarXFixedValue.Enabled = false;
				sliderErrorBarXStandardDeviation.Enabled = false;
				txtErrorBarXStandardDeviation.Enabled = false;
				sliderErrorBarXPercentage.Enabled = false;
				txtErrorBarXPercentage.Enabled = false;
			}

		}

		/// <summary>
		/// Stores the new type in the grid before refreshing enablement and recalculating the
		/// layout, so the chart and the controls agree.
		/// </summary>
		private void cboErrorBarXType_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			 
			gsWizardChart.Chart.Grid.ErrorBarX.ErrorBarType = (SolvoTro.IxsaVex.Charting.ErrorBarType)cboErrorBarXType.SelectedItem;
			SetAsPerBarType();
			gsWizardChart.Chart.RecalcLayout();
			 SetIsDirty(true);
		}
		/// <summary>
		/// Copies the checkbox state into DisplayMinusBar, then recalculates and flags the change.
		/// </summary>
		private void chkErrorBarXMinusBar_CheckStateChanged(object sender, System.EventArgs e)
		{
			gsWizardChart.Chart.Grid.ErrorBarX.DisplayMinusBar = chkErrorBarXMinusBar.Checked;
			gsWizardChart.Chart.RecalcLayout();
			 SetIsDirty(true);
		}
		/// <summary>
		/// Copies the checkbox state into DisplayPlusBar, then recalculates and flags the change.
		/// </summary>
		private void chkErrorMarXPlusBar_CheckStateChanged(object sender, System.EventArgs e)
		{
			gsWizardChart.Chart.Grid.ErrorBarX.DisplayPlusBar = chkErrorBarXPlusBar.Checked;
			gsWizardChart.Chart.RecalcLayout();
			 SetIsDirty(true);
		}

		/// <summary>
		/// Parses the fixed value when focus leaves the box. A blank box skips parsing and leaves
		/// tmpInt at 0, so FixedValue becomes 0 while the box stays blank. Text that is not a whole
		/// number, such as "2.5", or that exceeds the int range falls into the catch.
		/// </summary>
		private void txtErrorBarXFixedValue_Leave(object sender, System.EventArgs e)
		{
			int tmpInt = 0;
			bool noError = true;
			try 
			{
				if (txtErrorBarXFixedValue.Text.Trim()!= string.Empty)
				{
					tmpInt = int.Parse(txtErrorBarXFixedValue.Text);
				} 
			}
			catch {
				noError = false;
				MessageBox.Show(resourceManager.GetString("Axis_HelpMsg_IntegerValue_Text"));
			}
			if (noError)
			{
				// Only whole numbers get past the parse, so the stored double never has a
				// fractional part.
				gsWizardChart.Chart.Grid.ErrorBarX.FixedValue = (double) tmpInt;
				gsWizardChart.Chart.RecalcLayout();
			 SetIsDirty(true);
			}
			if (!noError)
			{
				// On bad input the chart keeps its old value; the box is emptied and gets focus
				// back for another entry.
				txtErrorBarXFixedValue.Text ="";
				txtErrorBarXFixedValue.Focus();
			}
		}

		/// <summary>
		/// Writes the slider value into NumberOfStdDev and mirrors it in the box, so the two stay
		/// equal without the Leave handler running.
		/// </summary>
		private void sliderErrorBarXStandardDeviation_Scroll(object sender, System.EventArgs e)
		{
			gsWizardChart.Chart.Grid.ErrorBarX.NumberOfStdDev = (double) sliderErrorBarXStandardDeviation.Value;
			txtErrorBarXStandardDeviation.Text = sliderErrorBarXStandardDeviation.Value.ToString();
			gsWizardChart.Chart.RecalcLayout();
			 SetIsDirty(true);
		}

		/// <summary>
		/// Accepts whole numbers from 1 to 10. A blank box is set to "1", but tmpInt stays 0, so
		/// the range check below fails. The range message then shows and the box is reloaded from
		/// the slider; for example, with the slider at 3 the box ends as "3".
		/// </summary>
		private void txtErrorBarXStandardDeviation_Leave(object sender, System.EventArgs e)
		{
			int tmpInt = 0;
			bool noError  = true;
			try
			{
				if (txtErrorBarXStandardDeviation.Text.Trim() != string.Empty)
				{
					tmpInt = int.Parse(txtErrorBarXStandardDeviation.Text); 
				}
				else
				{
					txtErrorBarXStandardDeviation.Text = "1";
					tmpInt = 0;
				}
			
			}
			catch {
				// On a parse failure focus returns to the box here, and the text is restored from
				// the slider further down.
				noError = false;
				MessageBox.Show(resourceManager.GetString("Axis_HelpMsg_IntegerValue_Text"));
				txtErrorBarXStandardDeviation.Focus();
			}
			if (noError)
			{
				// The upper bound is written as "< 11", so 10 is the largest value accepted and 11
				// brings up the range message.
				if ((tmpInt  >= 1) && (tmpInt < 11))
				{
					// Moves the slider to the accepted value so that the slider, the box and the
					// chart all hold the same number.
					sliderErrorBarXStandardDeviation.Value = tmpInt;
					gsWizardChart.Chart.Grid.ErrorBarX.NumberOfStdDev = (double) tmpInt;
					gsWizardChart.Chart.RecalcLayout();
					 SetIsDirty(true);
				}
				else
				{
					MessageBox.Show(resourceManager.GetString("Statistics_HelpMsg_Range1-10_Text"));
					noError = false;
				}
			}
			// Both parse and range failures end here. The slider still holds the last accepted
			// value, so the box goes back to that value.
			if (!noError)
			{
				txtErrorBarXStandardDeviation.Text =  sliderErrorBarXStandardDeviation.Value.ToString();
			}
		}

		/// <summary>
		/// Writes the slider value into Percent and mirrors it in the box.
		/// </summary>
		private void sliderErrorBarXPercentage_Scroll(object sender, System.EventArgs e)
		{
			gsWizardChart.Chart.Grid.ErrorBarX.Percent = (double) sliderErrorBarXPercentage.Value;
			txtErrorBarXPercentage.Text = sliderErrorBarXPercentage.Value.ToString();
			gsWizardChart.Chart.RecalcLayout();
			 SetIsDirty(true);
		}

		/// <summary>
		/// Accepts whole numbers from 0 to 100. A blank box becomes "0" with tmpInt 0, which passes
		/// the check, so Percent is set to 0 and the slider moves to 0.
		/// </summary>
		private void txtErrorBarXPercentage_Leave(object sender, System.EventArgs e)
		{
			int tmpInt = 0;
			bool noError = true;
			try
			{
				if (txtErrorBarXPercentage.Text.Trim() != string.Empty)
				{
					tmpInt = int.Parse(txtErrorBarXPercentage.Text); 
				}
				else
				{
					txtErrorBarXPercentage.Text = "0";
					tmpInt = 0;
				}
			}

			catch
			{
				noError = false;
				MessageBox.Show(resourceManager.GetString("Axis_HelpMsg_IntegerValue_Text"));
				txtErrorBarXPercentage.Focus();
			}
			if (noError)
			{
				// "< 101" makes 100 the highest value accepted; entering 150 shows the range
				// message and the box is restored from the slider.
				if ((tmpInt  >= 0) && (tmpInt < 101))
				{
					sliderErrorBarXPercentage.Value = tmpInt;
					gsWizardChart.Chart.Grid.ErrorBarX.Percent = (double) tmpInt;
					gsWizardChart.Chart.RecalcLayout();
					 SetIsDirty(true);
				}
				else
				{
					MessageBox.Show(resourceManager.GetString("Statistics_HelpMsg_Range1-100_Text"));
					noError = false;
				}
			}
			if (!noError)
			{
				txtErrorBarXPercentage.Text =  sliderErrorBarXPercentage.Value.ToString();
			}
		}

		/// <summary>
		/// Copies the picked colour into the X error-bar line properties.
		/// </summary>
		private void colorPickerErrorBarXLineColor_ColorChanged(object sender, System.EventArgs e)
		{
			gsWizardChart.Chart.Grid.ErrorBarX.LineProperties.Color = colorPickerErrorBarXLineColor.Color;
			gsWizardChart.Chart.RecalcLayout();
			 SetIsDirty(true);
		}

		private void cboErrorBarXLineDashStyle_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			// The cast relies on the list holding only the DashStyle values added in
			// LoadErrorBarX.
			gsWizardChart.Chart.Grid.ErrorBarX.LineProperties.DashStyle = (System.Drawing.Drawing2D.DashStyle)cboErrorBarXLineDashStyle.SelectedItem;
			gsWizardChart.Chart.RecalcLayout();
			 SetIsDirty(true);
		}

		private void sliderErrorBarXLineThickness_Scroll(object sender, System.EventArgs e)
		{
			// The slider's integer value is stored as a float thickness and echoed to the box.
			gsWizardChart.Chart.Grid.ErrorBarX.LineProperties.Thickness = (float) sliderErrorBarXLineThickness.Value;
			txtErrorBarXLineThickness.Text = sliderErrorBarXLineThickness.Value.ToString();
			gsWizardChart.Chart.RecalcLayout();
			 SetIsDirty(true);
		}

		/// <summary>
		/// Accepts whole thickness values from 1 to 40. A blank box becomes "0" with tmpInt 0,
		/// which fails the range check, so the range message shows and the box is restored from the
		/// slider.
		/// </summary>
		private void txtErrorBarXLineThickness_Leave(object sender, System.EventArgs e)
		{
			int tmpInt = 0;
			bool noError = true;
			try
			{
				if (txtErrorBarXLineThickness.Text.Trim()  != string.Empty)
				{
					tmpInt = int.Parse(txtErrorBarXLineThickness.Text); 
				}
				else
				{
					txtErrorBarXLineThickness.Text = "0";
					tmpInt = 0;
				}
			}

			catch
			{
				noError = false;
				MessageBox.Show(resourceManager.GetString("Axis_HelpMsg_IntegerValue_Text"));
				txtErrorBarXLineThickness.Focus();
			}
			if (noError)
			{
				if ((tmpInt  >= 1) && (tmpInt < 41))
				{
					// The grid thickness is set before the slider here, the reverse of the
					// standard deviation handler; both end with all three values equal.
					gsWizardChart.Chart.Grid.ErrorBarX.LineProperties.Thickness = (float) tmpInt;
					sliderErrorBarXLineThickness.Value = tmpInt;
					gsWizardChart.Chart.RecalcLayout();
					 SetIsDirty(true);
				}
				else
				{
					MessageBox.Show(resourceManager.GetString("Statistics_HelpMsg_Range1-40_Text"));
					noError = false;
				}
			}
			if (!noError)
			{
				txtErrorBarXLineThickness.Text =  sliderErrorBarXLineThickness.Value.ToString();
			}
		}

		  /// <summary>
		  /// Y counterpart of LoadErrorBarX. It fills the Y lists, copies each ErrorBarY setting
		  /// into its control and ends with SetAsPerYBarType.
		  /// </summary>
		  private void LoadErrorBarY()
		  {
			cboErrorBarTypeY.Items.Clear();
				cboErrorBarTypeY.Items.AddRange(new System.Object[]{
																	 SolvoTro.IxsaVex.Charting.ErrorBarType.None,
																	 SolvoTro.IxsaVex.Charting.ErrorBarType.FixedValue,
																	 SolvoTro.IxsaVex.Charting.ErrorBarType.Percent,
																	 SolvoTro.IxsaVex.Charting.ErrorBarType.StError,
																	 SolvoTro.IxsaVex.Charting.ErrorBarType.StdDev});
				cboErrorBarYLineDashStyle.Items.Clear();
				cboErrorBarYLineDashStyle.Items.AddRange(new System.Object[]{
																				  System.Drawing.Drawing2D.DashStyle.Solid,
																				  System.Drawing.Drawing2D.DashStyle.Dot,
																				  System.Drawing.Drawing2D.DashStyle.Dash,
																				  System.Drawing.Drawing2D.DashStyle.DashDot,
																				  System.Drawing.Drawing2D.DashStyle.DashDotDot});
			
				cboErrorBarTypeY.SelectedItem = gsWizardChart.Chart.Grid.ErrorBarY.ErrorBarType;

				chkErrorBarYMinusBar.Checked = gsWizardChart.Chart.Grid.ErrorBarY.DisplayMinusBar;

				chkErrorBarYPlusBar.Checked = gsWizardChart.Chart.Grid.ErrorBarY.DisplayPlusBar;

				txtErrorBarYFixedValue.Text = gsWizardChart.Chart.Grid.ErrorBarY.FixedValue.ToString();

				// The same rounding applies here: a fractional NumberOfStdDev or Percent shows
				// rounded on the slider but unrounded in the box.
				sliderErrorBarYStandardDeviation.Value = System.Convert.ToInt32(gsWizardChart.Chart.Grid.ErrorBarY.NumberOfStdDev);
				txtErrorBarYStandardDeviation.Text = gsWizardChart.Chart.Grid.ErrorBarY.NumberOfStdDev.ToString();

				sliderErrorBarYPercentage.Value = System.Convert.ToInt32(gsWizardChart.Chart.Grid.ErrorBarY.Percent);
				txtErrorBarYPercentage.Text = gsWizardChart.Chart.Grid.ErrorBarY.Percent.ToString();

				colorPickerErrorBarYLineColor.Color = gsWizardChart.Chart.Grid.ErrorBarY.LineProperties.Color;
				cboErrorBarYLineDashStyle.SelectedItem = gsWizardChart.Chart.Grid.ErrorBarY.LineProperties.DashStyle;
				sliderErrorBarYLineThickness.Value = System.Convert.ToInt32(gsWizardChart.Chart.Grid.ErrorBarY.LineProperties.Thickness.ToString());
				txtErrorBarYLineThickness.Text = gsWizardChart.Chart.Grid.ErrorBarY.LineProperties.Thickness.ToString();
				SetAsPerYBarType();

		  }
		  /// <summary>
		  /// Enables the Y inputs by the same rule as SetAsPerBarType, reading cboErrorBarTypeY
		  /// instead.
		  /// </summary>
		  private void SetAsPerYBarType()
		  {
			if ((SolvoTro.IxsaVex.Charting.ErrorBarType) cboErrorBarTypeY.SelectedItem == ErrorBarType.FixedValue)
			{
				txtErrorBarYFixedValue.Enabled = true;
				sliderErrorBarYStandardDeviation.Enabled = false;
				txtErrorBarYStandardDeviation.Enabled = false;
				sliderErrorBarYPercentage.Enabled = false;
				txtErrorBarYPercentage.Enabled = false;
			}
			else if ((SolvoTro.IxsaVex.Charting.ErrorBarType) cboErrorBarTypeY.SelectedItem == ErrorBarType.Percent)
			{
				txtErrorBarYFixedValue.Enabled = false;
				sliderErrorBarYStandardDeviation.Enabled = false;
				txtErrorBarYStandardDeviation.Enabled = false;
				sliderErrorBarYPercentage.Enabled = true;
				txtErrorBarYPercentage.Enabled = true;
			}
			else if ((SolvoTro.IxsaVex.Charting.ErrorBarType) cboErrorBarTypeY.SelectedItem == ErrorBarType.StdDev)
			{
				txtErrorBarYFixedValue.Enabled = false;
				sliderErrorBarYStandardDeviation.Enabled = true;
				txtErrorBarYStandardDeviation.Enabled = true;
				sliderErrorBarYPercentage.Enabled = false;
				txtErrorBarYPercentage.Enabled = false;
			}
			else
			{// for both the other cases
				txtErrorBarYFixedValue.Enabled = false;
				sliderErrorBarYStandardDeviation.Enabled = false;
				txtErrorBarYStandardDeviation.Enabled = false;
				sliderErrorBarYPercentage.Enabled = false;
				txtErrorBarYPercentage.Enabled = false;
			}

		  }

		/// <summary>
		/// Stores the Y type, refreshes the Y enablement, recalculates the layout and flags the
		/// change.
		/// </summary>
		private void cboErrorBarTypeY_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			gsWizardChart.Chart.Grid.ErrorBarY.ErrorBarType = (SolvoTro.IxsaVex.Charting.ErrorBarType)cboErrorBarTypeY.SelectedItem;
			SetAsPerYBarType();
			gsWizardChart.Chart.RecalcLayout();
			 SetIsDirty(true);
		}

		/// <summary>
		/// Copies the checkbox state into the Y DisplayMinusBar.
		/// </summary>
		private void chkErrorBarYMinusBar_CheckStateChanged(object sender, System.EventArgs e)
		{
			gsWizardChart.Chart.Grid.ErrorBarY.DisplayMinusBar = chkErrorBarYMinusBar.Checked;
			gsWizardChart.Chart.RecalcLayout();
			 SetIsDirty(true);
		}

		/// <summary>
		/// Copies the checkbox state into the Y DisplayPlusBar.
		/// </summary>
		private void chkErrorBarYPlusBar_CheckStateChanged(object sender, System.EventArgs e)
		{
			gsWizardChart.Chart.Grid.ErrorBarY.DisplayPlusBar = chkErrorBarYPlusBar.Checked;
			gsWizardChart.Chart.RecalcLayout();
			 SetIsDirty(true);
			}

		/// <summary>
		/// Behaves like the X fixed-value handler: a blank box stores 0, while a non-integer is
		/// rejected, then cleared and refocused.
		/// </summary>
		private void txtErrorBarYFixedValue_Leave(object sender, System.EventArgs e)
		{
			int tmpInt = 0;
			bool noError = true;
			try 
			{
				if (txtErrorBarYFixedValue.Text.Trim() != string.Empty)
				{
					tmpInt = int.Parse(txtErrorBarYFixedValue.Text);
				} 
			}
			catch
			{
				noError = false;
				MessageBox.Show(resourceManager.GetString("Axis_HelpMsg_IntegerValue_Text"));
			}
			if (noError)
			{
				gsWizardChart.Chart.Grid.ErrorBarY.FixedValue = (double) tmpInt;
				gsWizardChart.Chart.RecalcLayout();
			 	SetIsDirty(true);
			}
			if (!noError)
			{
				txtErrorBarYFixedValue.Text ="";
				txtErrorBarYFixedValue.Focus();
			}
		}

		/// <summary>
		/// Writes the Y slider value into NumberOfStdDev and mirrors it in the box.
		/// </summary>
		private void sliderErrorBarYStandardDeviation_Scroll(object sender, System.EventArgs e)
		{
			gsWizardChart.Chart.Grid.ErrorBarY.NumberOfStdDev = (double) sliderErrorBarYStandardDeviation.Value;
			txtErrorBarYStandardDeviation.Text = sliderErrorBarYStandardDeviation.Value.ToString();
			gsWizardChart.Chart.RecalcLayout();
			 SetIsDirty(true);
		}

		/// <summary>
		/// Uses the same 1-to-10 rule and the same blank-box path as the X version. Focus is
		/// returned in the shared failure block, so range failures also put focus back in the box.
		/// </summary>
		private void txtErrorBarYStandardDeviation_Leave(object sender, System.EventArgs e)
		{
			int tmpInt = 0;
			bool noError  = true;
			try
			{
				if (txtErrorBarYStandardDeviation.Text.Trim() != string.Empty)
				{
					tmpInt = int.Parse(txtErrorBarYStandardDeviation.Text); 
				}
				else
				{
					txtErrorBarYStandardDeviation.Text = "1";
					tmpInt = 0;
				}
			}
			catch
			{
				noError = false;
				MessageBox.Show(resourceManager.GetString("Axis_HelpMsg_IntegerValue_Text"));
			}
			if (noError)
			{
				if ((tmpInt  >= 1) && (tmpInt < 11))
				{
					sliderErrorBarYStandardDeviation.Value = tmpInt;
					gsWizardChart.Chart.Grid.ErrorBarY.NumberOfStdDev = (double) tmpInt;
					gsWizardChart.Chart.RecalcLayout();
					 SetIsDirty(true);
				}
				else
				{
					MessageBox.Show(resourceManager.GetString("Statistics_HelpMsg_Range1-10_Text"));
					noError = false;
				}
			}
			if (!noError)
			{
				txtErrorBarYStandardDeviation.Text =  sliderErrorBarYStandardDeviation.Value.ToString();
				txtErrorBarYStandardDeviation.Focus();
			}
		}

		/// <summary>
		/// Writes the Y slider value into Percent and mirrors it in the box.
		/// </summary>
		private void sliderErrorBarYPercentage_Scroll(object sender, System.EventArgs e)
		{
			gsWizardChart.Chart.Grid.ErrorBarY.Percent = (double) sliderErrorBarYPercentage.Value;
			txtErrorBarYPercentage.Text = sliderErrorBarYPercentage.Value.ToString();
			gsWizardChart.Chart.RecalcLayout();
			 SetIsDirty(true);
		}

		/// <summary>
		/// Uses the same 0-to-100 rule as the X percentage handler; a blank box stores 0. Any
		/// failure restores the box from the slider and refocuses it.
		/// </summary>
		private void txtErrorBarYPercentage_Leave(object sender, System.EventArgs e)
		{
			int tmpInt = 0;
			bool noError = true;
			try
			{
				if (txtErrorBarYPercentage.Text.Trim()!= string.Empty)
				{
					tmpInt = int.Parse(txtErrorBarYPercentage.Text); 
				}
				else
				{
					txtErrorBarYPercentage.Text = "0";
					tmpInt = 0;
				}
			}

			catch
			{
				noError = false;
				MessageBox.Show(resourceManager.GetString("Axis_HelpMsg_IntegerValue_Text"));
			}
			if (noError)
			{
				if ((tmpInt  >= 0) && (tmpInt < 101))
				{
					sliderErrorBarYPercentage.Value = tmpInt;
					gsWizardChart.Chart.Grid.ErrorBarY.Percent = (double) tmpInt;
					gsWizardChart.Chart.RecalcLayout();
					 SetIsDirty(true);
				}
				else
				{
					MessageBox.Show(resourceManager.GetString("Statistics_HelpMsg_Range1-100_Text"));
					noError = false;
				}
			}
			if (!noError)
			{
				txtErrorBarYPercentage.Text =  sliderErrorBarYPercentage.Value.ToString();
				txtErrorBarYPercentage.Focus();
			}
		}

		/// <summary>
		/// Copies the picked colour into the Y error-bar line properties.
		/// </summary>
		private void colorPickerErrorBarYLineColor_ColorChanged(object sender, System.EventArgs e)
		{
			gsWizardChart.Chart.Grid.ErrorBarY.LineProperties.Color = colorPickerErrorBarYLineColor.Color;
			gsWizardChart.Chart.RecalcLayout();
			 SetIsDirty(true);
		}

		private void cboErrorBarYLineDashStyle_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			// The cast relies on the Y list holding only the DashStyle values added in
			// LoadErrorBarY.
			gsWizardChart.Chart.Grid.ErrorBarY.LineProperties.DashStyle = (System.Drawing.Drawing2D.DashStyle)cboErrorBarYLineDashStyle.SelectedItem;
			gsWizardChart.Chart.RecalcLayout();
			 SetIsDirty(true);
		}

		private void sliderErrorBarYLineThickness_Scroll(object sender, System.EventArgs e)
		{
			// The Y slider's integer value is stored as a float thickness and echoed to the box.
			gsWizardChart.Chart.Grid.ErrorBarY.LineProperties.Thickness = (float) sliderErrorBarYLineThickness.Value;
			txtErrorBarYLineThickness.Text = sliderErrorBarYLineThickness.Value.ToString();
			gsWizardChart.Chart.RecalcLayout();
			 SetIsDirty(true);
		}

		/// <summary>
		/// Uses the same 1-to-40 rule as the X thickness handler. Focus is returned only after a
		/// parse failure; a range failure just restores the box from the slider.
		/// </summary>
		private void txtErrorBarYLineThickness_Leave(object sender, System.EventArgs e)
		{
			int tmpInt = 0;
			bool noError = true;
			try
			{
				if (txtErrorBarYLineThickness.Text.Trim() != string.Empty)
				{
					tmpInt = int.Parse(txtErrorBarYLineThickness.Text); 
				}
				else
				{
					txtErrorBarYLineThickness.Text = "0";
					tmpInt = 0;
				}
			}

			catch
			{
				noError = false;
				MessageBox.Show(resourceManager.GetString("Axis_HelpMsg_IntegerValue_Text"));
				txtErrorBarYLineThickness.Focus();
			}
			if (noError)
			{
				if ((tmpInt  >= 1) && (tmpInt < 41))
				{
					// The grid is updated before the slider, matching the X thickness handler.
					gsWizardChart.Chart.Grid.ErrorBarY.LineProperties.Thickness = (float) tmpInt;
					sliderErrorBarYLineThickness.Value = tmpInt;
					gsWizardChart.Chart.RecalcLayout();
					 SetIsDirty(true);
				}
				else
				{
					MessageBox.Show(resourceManager.GetString("Statistics_HelpMsg_Range1-40_Text"));
					noError = false;
				}
			}
			if (!noError)
			{
				txtErrorBarYLineThickness.Text =  sliderErrorBarYLineThickness.Value.ToString();
			}
		}
			}
}

/*
 * Handles the chart wizard's pie, polar and radar axis tabs and its markers-and-symbols tab,
 * moving values between form controls and the wizard's chart. Text-box Leave handlers parse an
 * integer and fall back to a default when the box is blank. On success they write the value into
 * the chart's axis or series settings, call RecalcLayout so the preview redraws, and call
 * SetIsDirty(true) to record the change. The tab-selection methods switch which panel is visible
 * and attach the shared text-format user controls the first time a tab is shown. Marker colors
 * make a round trip: AddMarkerColorGridData writes MarkerColorList into a DataTable as color names
 * or "R,G,B" strings, and MarkerColorPickerValueChanged parses that table back into the list.
 * chkMarkerLabelsOn and chkPieMarkerLabel mirror each other, with the boolMarkerCheckedInternally
 * flag stopping the echo.
 */
using System;
using System.Text;
using System.Data;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using System.Resources;

using SolvoTro.IxsaVex.Charting;
using SolvoTro.IxsaVex.Charting.Designer;
using SolvoTro.IxsaVex.Charting.Util;
using SolvoTro.IxsaVex.Charting.ModelSpec;
using SolvoTro.IxsaVex.Charting.Data;

namespace SolvoTro.IxsaVex.Designer
{
	/// <summary>
	/// Summary description for VBChartWizard.
	/// </summary>
	public partial class VBChartWizard : WizardBaseChartDesigner
	{
		#region Events

		//Pie Axis Tab 
		private void txtPieAxis3DThickness_Leave(object sender, EventArgs e)
		{
			// Unlike the other Leave handlers, proceed starts true here and only the catch block
			// clears it.
			int numVal = 0;
			bool proceed = true;

			try
			{
				//if value entered is not blank then parse the value
				if(txtPieAxis3DThickness.Text.Trim() != string.Empty)
				{
					// int.Parse accepts surrounding spaces but throws on non-numeric text or
					// values beyond the int range, and the bare catch below takes both cases.
					numVal = int.Parse(txtPieAxis3DThickness.Text);					
				}
					//else default to 1
				else
				{
					// A blank box becomes 1, the lowest accepted thickness, so a blank entry never
					// reaches the slider as zero.
					txtPieAxis3DThickness.Text = "1";
					numVal = 1;
				}			
			}
			catch
			{
				proceed = false;
				// After a parse failure proceed stays false, so the text is restored from the
				// slider further down.
				MessageBox.Show(resourceManager.GetString("Axis_HelpMsg_IntegerValue_Text"));				
			}

			if (proceed)
			{
				//If input value is within the value change it to the new value
				if((numVal >= 1) && (numVal <= 10))
				{
					// The slider is set first and its value is then copied to the chart, so both
					// always hold the same value; for example, typing 7 gives a slider value of 7
					// and Pie3DThickness 7. Only series drawing 0 is updated.
					sliderPieAxis3DThickness.Value = numVal;
					gsWizardChart.Chart.SeriesDrawingList.GetSeriesDrawing(0).Pie3DThickness = sliderPieAxis3DThickness.Value;
					gsWizardChart.Chart.RecalcLayout();
				}
					//else if value entered is outside the defined range revert to previously used value
				else
				{				
					// A number such as 12 falls outside 1 to 10, so the user gets a message and
					// the text reverts below.
					MessageBox.Show(resourceManager.GetString("Axis_HelpMsg_Range1-40_Text"));
					proceed = false;
				}
			}

			if (proceed == false)
			{
				// The slider still holds the last accepted value, so it is the undo source for
				// both unparsable and out-of-range input.
				txtPieAxis3DThickness.Text = sliderPieAxis3DThickness.Value.ToString();
			}
			// This runs even when the input was rejected, so leaving the box always marks the
			// wizard dirty.
			SetIsDirty(true);
		}

		private void chkPieMarkerLabel_CheckStateChanged(object sender, EventArgs e)
		{
			// The flag is true only while chkMarkerLabelsOn_CheckStateChanged is setting this box,
			// which stops the change from echoing back.
			if(boolMarkerCheckedInternally == false)
			{
				// Changing chkMarkerLabelsOn fires its own handler, which stores MarkerLabelsOn on
				// the chart defaults and redraws.
				chkMarkerLabelsOn.Checked = chkPieMarkerLabel.Checked;
				// The label location choice is only editable while marker labels are on.
				comboBoxPieAxisLabelLocation.Enabled = chkMarkerLabelsOn.Checked;
			}
		}


		//Polar Axis Tab
		private void pictureBoxAxisPolarAngular_Click(object sender, EventArgs e)
		{
			// Each tab-image click passes a fixed string that must exactly match a case in
			// SelectPolarAxisTab, or nothing changes.
			SelectPolarAxisTab("Angular");
		}

		private void pictureBoxAxisPolarRadial_Click(object sender, EventArgs e)
		{
			SelectPolarAxisTab("Radial");
		}

		private void pictureBoxAngularTextFormat_Click(object sender, EventArgs e)
		{
			SelectPolarAxisTab("AngularTextFormat");
		}

		private void pictureBoxRadialTextFormat_Click(object sender, EventArgs e)
		{
			SelectPolarAxisTab("RadialTextFormat");
		}


		//This method allows the display of the polar axis parameters
		private void SelectPolarAxisTab(string PolarAxisType)
		{
			// Each case shows one of four panels and hides the other three. It marks that tab
			// image selected, gives it the default cursor and gives the others the hand cursor. A
			// string that matches no case leaves the form unchanged.
			switch(PolarAxisType)
			{
				case "Angular":
					//We show the polar axis angular panel and set the button focus
					panelAxisPolarAngular.Visible = true;
					panelAxisPolarRadial.Visible = false;
					panelAngularTextFormat.Visible = false;
					panelRadialTextFormat.Visible = false;
					pictureBoxAxisPolarAngular.SelectedTab = true;
					pictureBoxAxisPolarRadial.SelectedTab = false;
					pictureBoxAngularTextFormat.SelectedTab = false;
					pictureBoxRadialTextFormat.SelectedTab = false;
					pictureBoxAxisPolarAngular.Cursor = Cursors.Default;
					pictureBoxAxisPolarRadial.Cursor = Cursors.Hand;
					pictureBoxAngularTextFormat.Cursor = Cursors.Hand;
					pictureBoxRadialTextFormat.Cursor = Cursors.Hand;
					// Brings the active tab image to the front so it draws above the other tab
					// images.
					this.pictureBoxAxisPolarAngular.BringToFront();
					break;

				case "Radial":
					//We show the polar axis radial panel and set the button focus
					panelAxisPolarRadial.Visible = true;
					panelAxisPolarAngular.Visible = false;
					panelAngularTextFormat.Visible = false;
					panelRadialTextFormat.Visible = false;
					pictureBoxAxisPolarAngular.SelectedTab = false;
					pictureBoxAxisPolarRadial.SelectedTab = true;
					pictureBoxAngularTextFormat.SelectedTab = false;
					pictureBoxRadialTextFormat.SelectedTab = false;
					pictureBoxAxisPolarAngular.Cursor = Cursors.Hand;
					pictureBoxAxisPolarRadial.Cursor = Cursors.Default;
					pictureBoxAngularTextFormat.Cursor = Cursors.Hand;
					pictureBoxRadialTextFormat.Cursor = Cursors.Hand;
					this.pictureBoxAxisPolarRadial.BringToFront();
					break;

				case "AngularTextFormat":
					//We add a user control to the selected panel and set it visible
					if (!panelAngularTextFormat.Controls.Contains(textFormatAxisAngularCtrl))
					{
						// The Contains check means the control is configured with the chart and
						// attached only on the first visit; later visits only toggle visibility.
						textFormatAxisAngularCtrl.SetControlProperties("AngularAxisTextFormat", gsWizardChart.Chart);
						panelAngularTextFormat.Controls.Add(textFormatAxisAngularCtrl);
						textFormatAxisAngularCtrl.Left = 0;
						textFormatAxisAngularCtrl.Top = 20;						
					}
					panelAngularTextFormat.Visible = true;
					panelAxisPolarAngular.Visible = false;
					panelAxisPolarRadial.Visible = false;
					panelRadialTextFormat.Visible = false;
					pictureBoxAxisPolarAngular.SelectedTab = false;
					pictureBoxAxisPolarRadial.SelectedTab = false;
					pictureBoxAngularTextFormat.SelectedTab = true;
					pictureBoxRadialTextFormat.SelectedTab = false;
					pictureBoxAxisPolarAngular.Cursor = Cursors.Hand;
					pictureBoxAxisPolarRadial.Cursor = Cursors.Hand;
					pictureBoxAngularTextFormat.Cursor = Cursors.Default;
					pictureBoxRadialTextFormat.Cursor = Cursors.Hand;
					// The two text-format tab images swap places: the selected one moves to
					// (24,196) and the other to (0,72). The RadialTextFormat case mirrors this.
					pictureBoxAngularTextFormat.Location = new Point(24,196);
					pictureBoxRadialTextFormat.Location = new Point(0,72);
					this.pictureBoxAngularTextFormat.BringToFront();
					break;

				case "RadialTextFormat":
					//We add a user control to the selected panel and set it visible
					if (!panelRadialTextFormat.Controls.Contains(textFormatAxisRadialCtrl))
					{
						textFormatAxisRadialCtrl.SetControlProperties("RadialAxisTextFormat", gsWizardChart.Chart);
						panelRadialTextFormat.Controls.Add(textFormatAxisRadialCtrl);
						textFormatAxisRadialCtrl.Left = 0;
						textFormatAxisRadialCtrl.Top = 20;
					}
					panelRadialTextFormat.Visible = true;
					panelAxisPolarAngular.Visible = false;
					panelAxisPolarRadial.Visible = false;
					panelAngularTextFormat.Visible = false;
					pictureBoxAxisPolarAngular.SelectedTab = false;
					pictureBoxAxisPolarRadial.SelectedTab = false;
					pictureBoxAngularTextFormat.SelectedTab = false;
					pictureBoxRadialTextFormat.SelectedTab = true;
					pictureBoxAxisPolarAngular.Cursor = Cursors.Hand;
					pictureBoxAxisPolarRadial.Cursor = Cursors.Hand;
					pictureBoxAngularTextFormat.Cursor = Cursors.Hand;
					pictureBoxRadialTextFormat.Cursor = Cursors.Default;
					// Mirror of the angular case: the radial image takes the selected position.
					pictureBoxRadialTextFormat.Location = new Point(24,196);
					pictureBoxAngularTextFormat.Location = new Point(0,72);
					this.pictureBoxRadialTextFormat.BringToFront();
					break;
			}
		}

		private void txtAxisPolarAngularMajorTickCount_Leave(object sender, EventArgs e)
		{
			int numVal = 0;
			// proceed is set true only after parsing completes, so any exception leaves the chart
			// untouched.
			bool proceed = false;

			try
			{
				//if value entered is not blank then parse the value
				if(txtAxisPolarAngularMajorTickCount.Text.Trim() != string.Empty)
				{
					// No range check is made here, so any int, including a negative one, is passed
					// on.
					numVal = int.Parse(txtAxisPolarAngularMajorTickCount.Text);					
				}
					//else default to 0
				else
				{
					txtAxisPolarAngularMajorTickCount.Text = "0";
					numVal = 0;
				}
				proceed = true;
			}
			catch
			{
				MessageBox.Show(resourceManager.GetString("Axis_HelpMsg_IntegerValue_Text"));
				proceed = false;
				// Focus returns to the box so the user can correct the entry. The chart and the
				// dirty flag are not changed.
				txtAxisPolarAngularMajorTickCount.Focus();
			}

			if (proceed)
			{
				// The int is widened to double for MajorTickInterval, and a blank entry gives 0.
				gsWizardChart.Chart.Grid.AxisAngular.MajorTickInterval = (double)numVal;
				gsWizardChart.Chart.RecalcLayout();
				SetIsDirty(true);
			}
		}

		private void txtAxisPolarAngularMinorTickCount_Leave(object sender, EventArgs e)
		{
			int numVal = 0;
			bool proceed = false;

			try
			{
				//if value entered is not blank then parse the value
				if(txtAxisPolarAngularMinorTickCount.Text.Trim() != string.Empty)
				{
					numVal = int.Parse(txtAxisPolarAngularMinorTickCount.Text);					
				}
					//else default to 0
				else
				{
					txtAxisPolarAngularMinorTickCount.Text = "0";
					numVal = 0;
				}
				proceed = true;
			}
			catch
			{
				MessageBox.Show(resourceManager.GetString("Axis_HelpMsg_IntegerValue_Text"));
				proceed = false;
				txtAxisPolarAngularMinorTickCount.Focus();
			}

			if (proceed)
			{
				// MinorTicks takes the int directly, and a blank entry gives 0.
				gsWizardChart.Chart.Grid.AxisAngular.MinorTicks = numVal;
				gsWizardChart.Chart.RecalcLayout();
				SetIsDirty(true);
			}
		}

		private void cboAxisPolarAngularStartPosition_SelectedIndexChanged(object sender, EventArgs e)
		{
			// The cast requires the combo's items to be PolarAxisPositionType values. A missing
			// selection or an item of another type makes the cast throw.
			gsWizardChart.Chart.Grid.AxisAngular.StartPosition = (PolarAxisPositionType)this.cboAxisPolarAngularStartPosition.SelectedItem;
			gsWizardChart.Chart.RecalcLayout();
			SetIsDirty(true);
		}

		private void txtAxisPolarRadialMajorTickInterval_Leave(object sender, EventArgs e)
		{
			int numVal = 0;
			bool proceed = false;

			try
			{
				//if value entered is not blank then parse the value
				if(txtAxisPolarRadialMajorTickInterval.Text.Trim() != string.Empty)
				{
					numVal = int.Parse(txtAxisPolarRadialMajorTickInterval.Text);
					// Only this handler clamps negatives: for example, -5 becomes 0 and the box is
					// rewritten to show "0".
					if (numVal < 0)
					{
						txtAxisPolarRadialMajorTickInterval.Text = "0";
						numVal = 0;
					}					
				}
					//else default to 0
				else
				{
					txtAxisPolarRadialMajorTickInterval.Text = "0";
					numVal = 0;
				}
				proceed = true;
			}
			catch
			{
				MessageBox.Show(resourceManager.GetString("Axis_HelpMsg_IntegerValue_Text"));
				proceed = false;
				txtAxisPolarRadialMajorTickInterval.Focus();
			}

			if (proceed)
			{
				// The clamped value, never below 0, is stored as a double interval on the radial
				// axis.
				gsWizardChart.Chart.Grid.AxisRadial.MajorTickInterval = (double)numVal;
				gsWizardChart.Chart.RecalcLayout();
				SetIsDirty(true);
			}
		}

		private void txtAxisPolarRadialMinorTickCount_Leave(object sender, EventArgs e)
		{
			int numVal = 0;
			bool proceed = false;

			try
			{
				//if value entered is not blank then parse the value
				if(txtAxisPolarRadialMinorTickCount.Text.Trim() != string.Empty)
				{
					numVal = int.Parse(txtAxisPolarRadialMinorTickCount.Text);					
				}
					//else default to 0
				else
				{
					txtAxisPolarRadialMinorTickCount.Text = "0";
					numVal = 0;
				}
				proceed = true;
			}
			catch
			{
				MessageBox.Show(resourceManager.GetString("Axis_HelpMsg_IntegerValue_Text"));
				proceed = false;
				txtAxisPolarRadialMinorTickCount.Focus();
			}

			if (proceed)
			{
				// Same pattern as the angular minor ticks, applied to the radial axis.
				gsWizardChart.Chart.Grid.AxisRadial.MinorTicks = numVal;
				gsWizardChart.Chart.RecalcLayout();
				SetIsDirty(true);
			}
		}

		private void cboAxisPolarRadialAxisPosition_SelectedIndexChanged(object sender, EventArgs e)
		{
			// Same cast rule as the angular start position: the items must be
			// PolarAxisPositionType values.
			gsWizardChart.Chart.Grid.AxisRadial.AxisPosition = (PolarAxisPositionType)this.cboAxisPolarRadialAxisPosition.SelectedItem;
			gsWizardChart.Chart.RecalcLayout();
			SetIsDirty(true);
		}


		//Radar Axis
		private void pictureBoxAxisRadar_Click(object sender, EventArgs e)
		{
			// Routes through SelectRadarInnerTab, whose case strings must match these literals.
			SelectRadarInnerTab("AxisRadar");
		}

		private void pictureBoxAxisRadarTextFormat_Click(object sender, EventArgs e)
		{
			SelectRadarInnerTab("AxisRadarTextFormat");
		}
		//This method allows the display of the radar axis parameters
		private void SelectRadarInnerTab(string tabName)
		{
			// Two cases with the same show, hide, cursor and front-order pattern as the polar
			// tabs. Any other string does nothing.
			switch(tabName)
			{
				case "AxisRadar":
					//We show the radar axis panel and set the button focus
					panelAxisRadarInner.Visible = true;
					panelAxisRadarTextFormat.Visible = false;
					pictureBoxAxisRadar.SelectedTab = true;
					pictureBoxAxisRadarTextFormat.SelectedTab = false;
					pictureBoxAxisRadar.Cursor = Cursors.Default;
					pictureBoxAxisRadarTextFormat.Cursor = Cursors.Hand;
					this.pictureBoxAxisRadar.BringToFront();
					break;

				case "AxisRadarTextFormat":
					//We add a user control to the selected panel and set it visible
					if (!panelAxisRadarTextFormat.Controls.Contains(textFormatAxisRadarCtrl))
					{
						// As with the polar tabs, the text-format control is configured and
						// attached only on the first visit.
						textFormatAxisRadarCtrl.SetControlProperties("RadarAxisTextFormat", gsWizardChart.Chart);
						panelAxisRadarTextFormat.Controls.Add(textFormatAxisRadarCtrl);
						textFormatAxisRadarCtrl.Left = 0;
						textFormatAxisRadarCtrl.Top = 20;						
					}
					panelAxisRadarTextFormat.Visible = true;
					panelAxisRadarInner.Visible = false;
					pictureBoxAxisRadar.SelectedTab = false;
					pictureBoxAxisRadarTextFormat.SelectedTab = true;
					pictureBoxAxisRadar.Cursor = Cursors.Hand;
					pictureBoxAxisRadarTextFormat.Cursor = Cursors.Default;
					this.pictureBoxAxisRadarTextFormat.BringToFront();
					break;
			}
		}

		private void chkAxisRadarReverseValues_CheckStateChanged(object sender, EventArgs e)
		{
			// The checkbox state is copied directly onto the radar axis, followed by a redraw.
			gsWizardChart.Chart.Grid.AxisRadar.ReverseValues = chkAxisRadarReverseValues.Checked;
			gsWizardChart.Chart.RecalcLayout();
			SetIsDirty(true);
		}

		private void cboAxisRadarRotationDirection_SelectedIndexChanged(object sender, EventArgs e)
		{
			// The combo's items must be RotationDirection values for this cast to succeed.
			gsWizardChart.Chart.Grid.AxisRadar.RotationDirection = (RotationDirection)this.cboAxisRadarRotationDirection.SelectedItem;
			gsWizardChart.Chart.RecalcLayout();
			SetIsDirty(true);
		}

		private void txtAxisRadarMajorTickInterval_Leave(object sender, EventArgs e)
		{
			int numVal = 0;
			bool proceed = false;

			try
			{
				//if value entered is not blank then parse the value
				if(txtAxisRadarMajorTickInterval.Text.Trim() != string.Empty)
				{
					numVal = int.Parse(txtAxisRadarMajorTickInterval.Text);					
				}
					//else default to 0
				else
				{
					txtAxisRadarMajorTickInterval.Text = "0";
					numVal = 0;
				}
				proceed = true;
			}
			catch
			{
				MessageBox.Show(resourceManager.GetString("Axis_HelpMsg_IntegerValue_Text"));
				proceed = false;
				txtAxisRadarMajorTickInterval.Focus();
			}

			if (proceed)
			{
				// The parsed integer is stored in AxisRadar.MajorTickCount, and a blank entry
				// gives 0.
				gsWizardChart.Chart.Grid.AxisRadar.MajorTickCount = numVal;
				gsWizardChart.Chart.RecalcLayout();
				SetIsDirty(true);
			}
		}

		private void txtAxisRadarMajorTickCount_Leave(object sender, EventArgs e)
		{
			int numVal = 0;
			bool proceed = false;

			try
			{
				//if value entered is not blank then parse the value
				if(txtAxisRadarMajorTickCount.Text.Trim() != string.Empty)
				{
					numVal = int.Parse(txtAxisRadarMajorTickCount.Text);					
				}
					//else default to 0
				else
				{
					txtAxisRadarMajorTickCount.Text = "0";
					numVal = 0;
				}
				proceed = true;
			}
			catch
			{
				MessageBox.Show(resourceManager.GetString("Axis_HelpMsg_IntegerValue_Text"));
				proceed = false;
				txtAxisRadarMajorTickCount.Focus();
			}

			if (proceed)
			{
				// The parsed integer from this box is stored in AxisRadar.MinorTicks.
				gsWizardChart.Chart.Grid.AxisRadar.MinorTicks = numVal;
				gsWizardChart.Chart.RecalcLayout();
				SetIsDirty(true);
			}
		}


		//Markers And Symbols	
		private void InitMarkers()
		{
			//Set radio button selection
			if (SymbolType.Shape.ToString() == "Shape")
			{
				radioButtonSymbol.Checked = true;
			}
			else
			{
				radioButtonPattern.Checked = true;
			}

			// The symbol size controls and the symbol or pattern radio buttons are enabled only
			// while symbols are on.
			if(chkSymbolOn.Checked)
			{
				sliderSymbolSize.Enabled = true;
				txtSymbolSize.Enabled = true;
				radioButtonSymbol.Enabled = true;
				radioButtonPattern.Enabled = true;
			}
			else
			{
				sliderSymbolSize.Enabled = false;
				txtSymbolSize.Enabled = false;
				radioButtonSymbol.Enabled = false;
				radioButtonPattern.Enabled = false;
			}
			// Builds the marker color table and grid. The table it creates is the one
			// MarkerColorPickerValueChanged later reads.
			InitMarkerColorGrid();
		}
		private void pictureBoxMarkersMarkerWhite_Click(object sender, EventArgs e)
		{
			// Switches the markers tab to its Marker sub-panel.
			SelectMarkerSubTab("Marker");
		}
		private void pictureBoxMarkersSymbolWhite_Click(object sender, EventArgs e)
		{
			SelectMarkerSubTab("Symbol");
		}
		//Load Chart Data
		private void LoadMarkers()
		{
			//Markers
			chkMarkerLabelsOn.Checked = gsWizardChart.Chart.SeriesDefaults.MarkerLabelsOn;
			// The thickness is turned into text and parsed back as an int, so it must hold a whole
			// number; for example, 3 gives a slider value of 3.
			sliderMarkerLineThickness.Value = int.Parse(
				Convert.ToString(gsWizardChart.Chart.SeriesDefaults.MarkerLineThickness));
			txtMarkerLineThickness.Text = sliderMarkerLineThickness.Value.ToString();
			sliderMarkerOutlineThickness.Value = int.Parse(
				Convert.ToString(gsWizardChart.Chart.SeriesDefaults.MarkerOutlineThickness));
			txtMarkerOutlineThickness.Text = sliderMarkerOutlineThickness.Value.ToString();
			// The outline thickness panel below is enabled to match this checkbox.
			chkMarkersOutlineOn.Checked = gsWizardChart.Chart.SeriesDefaults.MarkerOutlineEnabled;
			if(chkMarkersOutlineOn.Checked)
			{
				panelMarkerOutlineThickness.Enabled = true;
			}
			else
			{
				panelMarkerOutlineThickness.Enabled = false;
			}

			//Symbols
			chkSymbolOn.Checked = gsWizardChart.Chart.SeriesDefaults.SymbolsOn;
			// If the size is fractional, Convert.ToInt32 rounds to the nearest whole number with
			// ties to even, so 2.5 gives 2.
			sliderSymbolSize.Value = Convert.ToInt32(gsWizardChart.Chart.SeriesDefaults.SymbolSize);
			txtSymbolSize.Text = sliderSymbolSize.Value.ToString();
			// A SymbolType other than Pattern or Shape leaves both radio buttons as they were.
			switch(gsWizardChart.Chart.SeriesDefaults.SymbolType)
			{
				case SymbolType.Pattern:
					radioButtonPattern.Checked = true;
					break;
				case SymbolType.Shape:
					radioButtonSymbol.Checked = true;
					break;
				default:
					break;
			}
			if(chkSymbolOn.Checked)
			{
				sliderSymbolSize.Enabled = true;
				txtSymbolSize.Enabled = true;
				radioButtonSymbol.Enabled = true;
				radioButtonPattern.Enabled = true;
			}
			else
			{
				sliderSymbolSize.Enabled = false;
				txtSymbolSize.Enabled = false;
				radioButtonSymbol.Enabled = false;
				radioButtonPattern.Enabled = false;
			}
			// With no series drawings the whole markers panel is disabled.
			if(gsWizardChart.Chart.SeriesDrawingList.Count == 0)
			{
				panelMarkers.Enabled = false;
			}
			else
			{
				panelMarkers.Enabled = true;
			}
		}
				
		/// <summary>
		/// Shows one of the two marker sub-panels and marks its tab image. An unknown name does
		/// nothing.
		/// </summary>
		private void SelectMarkerSubTab(string tabName)
		{
			switch(tabName)
			{
				case "Marker":
					//We show the Markers panel and set the button focus
					panelMarkersMarker.Visible = true;
					panelMarkersSymbol.Visible = false;
					pictureBoxMarkersMarkerWhite.SelectedTab = true;
					pictureBoxMarkersSymbolWhite.SelectedTab = false;					
					break;
				case "Symbol":
					//We show the Symbols panel and set the button focus
					panelMarkersSymbol.Visible = true;
					panelMarkersMarker.Visible = false;
					pictureBoxMarkersMarkerWhite.SelectedTab = false;
					pictureBoxMarkersSymbolWhite.SelectedTab = true;
					break;
			}
		}

		private void InitMarkerColorGrid()
		{
			// A new table replaces the field on each call. Rows carry a ColorName column and a
			// string Color column that defaults to Black's name.
			markerColorNamesDataTable = new DataTable("ColorNamesTable");
			markerColorNamesDataTable.Columns.Add(new DataColumn("ColorName"));
			DataColumn dc;
			dc = new DataColumn("Color", typeof(String));
			dc.DefaultValue = Color.Black.Name;
			markerColorNamesDataTable.Columns.Add(dc);
			DataSet ds = new DataSet();
			ds.Tables.Add(markerColorNamesDataTable);
			// The grid binds through a DataSet, and DataMember picks the table by the same name
			// the table style maps to.
			dataGridMarkerColorList.DataSource = ds;
			dataGridMarkerColorList.DataMember = "ColorNamesTable";
			
			if(gsWizardChart.Chart.SeriesDefaults.PaletteType == PaletteType.Custom)
			{
				//Palette is custom, see if the MarkerColorList is empty.  If so set the paletteType to 'CUSTOM'
				if(gsWizardChart.Chart.SeriesDefaults.MarkerColorList.Count == 0)
				{
					gsWizardChart.Chart.SeriesDefaults.PaletteType = PaletteType.Custom;
				}
			}			
			// The style must be added before the rows are filled.
			AddMarkerColorGridStyle();
			AddMarkerColorGridData();
		}
		//Add grid Style to Chart Color Grid
		private void AddMarkerColorGridStyle()
		{
			//Set up Grid Table Style
			DataGridTableStyle tableStyle = new DataGridTableStyle();
			// The style applies only because this MappingName equals the table name given above.
			tableStyle.MappingName = "ColorNamesTable";

			//Set up Grid Names Column Style
			DataGridColorPickerColumn colorColumn = new DataGridColorPickerColumn();
			colorColumn.MappingName = "Color";
			colorColumn.HeaderText = "Color";
			// With more than five colors the column is narrowed by 18 pixels. With five or fewer
			// it spans the full grid width.
			if(gsWizardChart.Chart.SeriesDefaults.MarkerColorList.Count > 5)
			{
				colorColumn.Width = dataGridMarkerColorList.Width - 18;
			}
			else
			{
				colorColumn.Width = dataGridMarkerColorList.Width;
			}
			
			tableStyle.GridColumnStyles.Add(colorColumn);
			// Each color picked in a cell raises this event, which rebuilds the chart's marker
			// color list.
			colorColumn.ColorValueChangedEvent+=new DataGridColorPickerColumn.ColorValueChangedHandler(MarkerColorPickerValueChanged);

			tableStyle.PreferredRowHeight = 19;
			tableStyle.RowHeadersVisible = false;
			tableStyle.BackColor = Color.White;
			tableStyle.GridLineStyle = DataGridLineStyle.Solid;
			dataGridMarkerColorList.TableStyles.Add(tableStyle);
		}
		//Handle changes to grid color cell
		private void MarkerColorPickerValueChanged(object sender, ColorChangedEventArgs e)
		{
			// The list is rebuilt from every table row in order. The edited row, at e.Position,
			// takes e.SelectedColor instead of its stored text.
			gsWizardChart.Chart.SeriesDefaults.MarkerColorList.Clear();
			for(int i = 0;i <  markerColorNamesDataTable.Rows.Count; i++)
			{
				ColorConverter colorConverter = new ColorConverter();
				Color color;
				if(i == e.Position)
				{
					color = e.SelectedColor;
				}
				else
				{
					// Item 1 is the Color column; item 0 is ColorName.
					string strColor = markerColorNamesDataTable.Rows[i].ItemArray.GetValue(1).ToString();
					// Text with a comma is read as R,G,B, the format AddMarkerColorGridData
					// writes. For example, "12,34,56" becomes Color.FromArgb(12,34,56) with full
					// alpha.
					if(strColor.IndexOf(",") > 0)
					{
						char[] delimiter = {','};
						string[] Values = strColor.Split(delimiter);
						int red = System.Convert.ToInt32(Values[0]);
						int green = System.Convert.ToInt32(Values[1]);
						int blue = System.Convert.ToInt32(Values[2]);
						color = Color.FromArgb(red, green, blue);
					}
					else
					{
						// Any other text is treated as a color name. A name Color.FromName does
						// not recognise gives a color whose ARGB components are all zero.
						color = Color.FromName(strColor);
					}
				}
				gsWizardChart.Chart.SeriesDefaults.MarkerColorList.Add(color);
			}
			// Every series drawing is reset from the defaults, passing its zero-based position, so
			// the new colors reach the drawn series.
			int seriesIndex = 0;
			foreach(SeriesDrawing curSeriesDrawing in gsWizardChart.Chart.SeriesDrawingList)
			{
				gsWizardChart.Chart.SeriesDefaults.SetDefaultSeriesDrawingProperties(curSeriesDrawing, seriesIndex, gsWizardChart.Chart.ChartType);
				seriesIndex ++;
			}			
			gsWizardChart.Chart.RecalcLayout();
			SetIsDirty(true);
			// When CheckIsColorListDirty reports a change, the colors combo is moved to index 6.
			if(CheckIsColorListDirty())
			{
				//Set combobox to be displaying 'User Defined' if the color list is changed
				cboColors.SelectedIndex = 6;
			}
		}
		//Add grid Data to Chart Color Grid
		private void AddMarkerColorGridData()
		{
			// The rows are cleared first so the grid holds exactly one row per entry in
			// MarkerColorList.
			markerColorNamesDataTable.Rows.Clear();
			DataRow dr;
			for(int i = 0; i < gsWizardChart.Chart.SeriesDefaults.MarkerColorList.Count; i++)
			{
				dr = markerColorNamesDataTable.NewRow();
				Color curColor = (Color)gsWizardChart.Chart.SeriesDefaults.MarkerColorList[i];
				string curColorStr;
				if(curColor.IsNamedColor)
				{
					curColorStr = curColor.Name;
				}
				else
				{
					// Argument 1 is the comma, so R=12, G=34, B=56 gives "12,34,56". Alpha is not
					// written. Named colors are stored by name instead.
					curColorStr = string.Format("{0}{1}{2}{1}{3}", curColor.R, ",", curColor.G, curColor.B);
				}
				dr["Color"] = curColorStr;
				markerColorNamesDataTable.Rows.Add(dr);
			}
			// AcceptChanges marks the freshly loaded rows as unchanged.
			markerColorNamesDataTable.AcceptChanges();
		}

		#region ChkMarkerLabels Handlers
		private void chkMarkerLabelsOn_CheckStateChanged(object sender, EventArgs e)
		{
			gsWizardChart.Chart.SeriesDefaults.MarkerLabelsOn = chkMarkerLabelsOn.Checked;
			// The flag is raised around the mirror assignment so chkPieMarkerLabel's handler does
			// not write back to this box.
			boolMarkerCheckedInternally = true;
			chkPieMarkerLabel.Checked = chkMarkerLabelsOn.Checked;
			boolMarkerCheckedInternally = false;
			gsWizardChart.Chart.RecalcLayout();
			SetIsDirty(true);
		}
		#endregion

		#region Slider (-U Bar) Control Event Handlers
		private void sliderMarkerLineThickness_Scroll(object sender, EventArgs e)
		{
			// The slider's int becomes the float thickness, and the text box is kept in step with
			// the slider.
			gsWizardChart.Chart.SeriesDefaults.MarkerLineThickness = (float)sliderMarkerLineThickness.Value;
			txtMarkerLineThickness.Text = sliderMarkerLineThickness.Value.ToString();
			gsWizardChart.Chart.RecalcLayout();
			SetIsDirty(true);
		}
		private void sliderMarkerOutlineThickness_Scroll(object sender, EventArgs e)
		{
			// Same as the line thickness slider, applied to the marker outline thickness.
			gsWizardChart.Chart.SeriesDefaults.MarkerOutlineThickness = (float)sliderMarkerOutlineThickness.Value;
			txtMarkerOutlineThickness.Text = sliderMarkerOutlineThickness.Value.ToString();
			gsWizardChart.Chart.RecalcLayout();
			SetIsDirty(true);
		}
		#endregion
		#endregion Events
	}
}

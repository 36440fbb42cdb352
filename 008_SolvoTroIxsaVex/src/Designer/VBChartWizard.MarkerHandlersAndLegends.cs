/*
 * Event handlers and loaders for the marker, symbol, legend and title pages of the chart wizard,
 * which copy control values into gsWizardChart.Chart (mostly its SeriesDefaults or Legend), then
 * call RecalcLayout and usually SetIsDirty(true). Numeric settings come in pairs of a text box and
 * a slider. The text handlers parse and range-check the text, then push the value into both the
 * slider and the chart. On bad input they show a resource message and copy the slider value back
 * into the box, which raises TextChanged again. Loaders such as LoadDefaultLegendProp and
 * LoadTitles copy chart state into the controls, and those assignments themselves fire the change
 * handlers.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Text;
using System.Windows.Forms;
using System.Data;
using System.Resources;
using SolvoTro.IxsaVex.Charting;
using SolvoTro.IxsaVex.Columns;

namespace SolvoTro.IxsaVex.Designer
{
	public partial class VBChartWizard : SolvoTro.IxsaVex.Designer.WizardBaseChartDesigner
	{
		/// <summary>
		/// Parses the marker line thickness box, accepting 1 through 10. For example "12" parses
		/// but fails the range test, so the message shows and the box is reset to the slider's
		/// value, say "4", whose own TextChanged then applies 4 to the chart.
		/// </summary>
		private void txtMarkerLineThickness_TextChanged(object sender, System.EventArgs e)
		{
			int markerlinethickness = 0;
			bool valid = true;
			try
			{						
				if(txtMarkerLineThickness.Text.Trim() != string.Empty)
				{
					// Int32.Parse throws on non-digits such as "abc" or on values beyond Int32
					// range; both land in the catch and leave valid false.
					markerlinethickness = Int32.Parse(txtMarkerLineThickness.Text);
				}				
				else
				{
					// Writing "1" raises TextChanged again with "1" before this call finishes, so
					// the value 1 is applied by the nested call and then once more here.
					txtMarkerLineThickness.Text = "1";
					markerlinethickness = 1;
				}
			}
			catch
			{
				valid = false;
				MessageBox.Show(this.resourceManager.GetString("Axis_HelpMsg_IntegerValue_Text"));
			}
			if(valid)
			{
				if(markerlinethickness >= 1 && markerlinethickness < 11)
				{
					// The slider is updated first and then read back as the chart value, so slider
					// and chart hold the same number.
					this.sliderMarkerLineThickness.Value = markerlinethickness;
					this.gsWizardChart.Chart.SeriesDefaults.MarkerLineThickness = this.sliderMarkerLineThickness.Value;
					this.gsWizardChart.Chart.RecalcLayout();
				}
				else
				{					
					MessageBox.Show(this.resourceManager.GetString("Axis_HelpMsg_Range1-10_Text"));

					valid = false;
				}
			}
			if(!valid)
			{
				// Restoring the slider's value puts the box back in line with the slider and
				// chart; the new text re-enters this handler.
				this.txtMarkerLineThickness.Text = this.sliderMarkerLineThickness.Value.ToString();
			}
		}

		/// <summary>
		/// Uses the same parse, default and range rules as the line thickness handler (1 to 10
		/// inclusive), but for the outline thickness, and it also marks the wizard dirty on
		/// success.
		/// </summary>
		private void txtMarkerOutlineThickness_TextChanged(object sender, System.EventArgs e)
		{
			int makeroutlinethickness = 0;
			bool valid = true;
			try
			{						
				if(txtMarkerOutlineThickness.Text.Trim() != string.Empty)
				{
					makeroutlinethickness = Int32.Parse(txtMarkerOutlineThickness.Text);
				}				
				else
				{
					// An empty box is rewritten as "1", and this rewrite raises TextChanged again
					// with "1".
					txtMarkerOutlineThickness.Text = "1";
					makeroutlinethickness = 1;
				}
			}
			catch
			{
				valid = false;
				MessageBox.Show(this.resourceManager.GetString("Axis_HelpMsg_IntegerValue_Text"));
			}
			if(valid)
			{
				if(makeroutlinethickness >= 1  && makeroutlinethickness <= 10)
				{
					this.sliderMarkerOutlineThickness.Value = makeroutlinethickness;
					this.gsWizardChart.Chart.SeriesDefaults.MarkerOutlineThickness = this.sliderMarkerOutlineThickness.Value;
					this.gsWizardChart.Chart.RecalcLayout();
					this.SetIsDirty(true);
				}
				else
				{					
					MessageBox.Show(this.resourceManager.GetString("Axis_HelpMsg_Range1-10_Text"));
					valid = false;
				}
			}
			if(!valid)
			{
				this.txtMarkerOutlineThickness.Text = this.sliderMarkerOutlineThickness.Value.ToString();
			}
		}

		/// <summary>
		/// The outline thickness panel is usable only while outlines are on; the chart flag is set
		/// before layout is recomputed.
		/// </summary>
		private void chkMarkersOutlineOn_CheckStateChanged(object sender, System.EventArgs e)
		{
			this.gsWizardChart.Chart.SeriesDefaults.MarkerOutlineEnabled = this.chkMarkersOutlineOn.Checked;
			if(chkMarkersOutlineOn.Checked)
			{
				this.panelMarkerOutlineThickness.Enabled = true;
			}
			else
			{
				this.panelMarkerOutlineThickness.Enabled = false;
			}
			this.gsWizardChart.Chart.RecalcLayout();
			this.SetIsDirty(true);
		}

		/// <summary>
		/// Turning symbols off disables the size slider, the size box and both symbol-type radio
		/// buttons, but SymbolSize and SymbolType on the chart keep their values.
		/// </summary>
		private void chkSymbolOn_CheckStateChanged(object sender, System.EventArgs e)
		{
			this.gsWizardChart.Chart.SeriesDefaults.SymbolsOn = this.chkSymbolOn.Checked;
			if(chkSymbolOn.Checked)
			{
				this.sliderSymbolSize.Enabled = true;
				this.txtSymbolSize.Enabled = true;
				this.radioButtonSymbol.Enabled = true;
				this.radioButtonPattern.Enabled = true;
			}
			else
			{
				this.sliderSymbolSize.Enabled = false;
				this.txtSymbolSize.Enabled = false;
				this.radioButtonSymbol.Enabled = false;
				this.radioButtonPattern.Enabled = false;
			}
			this.gsWizardChart.Chart.RecalcLayout();
			this.SetIsDirty(true);
		}

		private void sliderSymbolSize_Scroll(object sender, System.EventArgs e)
		{
			// Assigning the text below raises txtSymbolSize_TextChanged when the number differs,
			// and that handler sets the same size on the slider and chart a second time.
			this.gsWizardChart.Chart.SeriesDefaults.SymbolSize = this.sliderSymbolSize.Value;
			this.txtSymbolSize.Text = this.sliderSymbolSize.Value.ToString();
			this.gsWizardChart.Chart.RecalcLayout();
			this.SetIsDirty(true);
		}

		/// <summary>
		/// Accepts symbol sizes 1 through 45 (the test is below 46). Empty text becomes "1", and
		/// non-numbers or out-of-range values fall back to the slider's current value.
		/// </summary>
		private void txtSymbolSize_TextChanged(object sender, System.EventArgs e)
		{
			int symbolSize = 0;
			bool valid = true;
			try
			{						
				if(txtSymbolSize.Text.Trim() != string.Empty)
				{
					symbolSize = Int32.Parse(txtSymbolSize.Text);
				}				
				else
				{
					txtSymbolSize.Text = "1";
					symbolSize = 1;
				}
			}
			catch
			{
				valid = false;
				MessageBox.Show(this.resourceManager.GetString("Axis_HelpMsg_IntegerValue_Text"));
			}
			if(valid)
			{
				if(symbolSize >= 1 && symbolSize < 46)
				{
					this.sliderSymbolSize.Value = symbolSize;
					this.gsWizardChart.Chart.SeriesDefaults.SymbolSize = this.sliderSymbolSize.Value;
					this.gsWizardChart.Chart.RecalcLayout();
					this.SetIsDirty(true);
				}
				else
				{					
					MessageBox.Show(this.resourceManager.GetString("Axis_HelpMsg_Range1-45_Text"));
					valid = false;
				}
			}
			if(!valid)
			{
				this.txtSymbolSize.Text = this.sliderSymbolSize.Value.ToString();
			}
		}

		/// <summary>
		/// CheckedChanged fires on the button being cleared as well as on the one being checked.
		/// The guard lets only the newly checked button set SymbolType, while layout and the dirty
		/// flag run in both calls.
		/// </summary>
		private void radioButtonSymbol_CheckedChanged(object sender, System.EventArgs e)
		{
			if(this.radioButtonSymbol.Checked)
			{
				this.gsWizardChart.Chart.SeriesDefaults.SymbolType = SymbolType.Shape;
			}
			this.gsWizardChart.Chart.RecalcLayout();
			this.SetIsDirty(true);
		}

		private void radioButtonPattern_CheckedChanged(object sender, System.EventArgs e)
		{
			if(this.radioButtonPattern.Checked)
			{
				this.gsWizardChart.Chart.SeriesDefaults.SymbolType = SymbolType.Pattern;
			}
			this.gsWizardChart.Chart.RecalcLayout();
			this.SetIsDirty(true);
		}

		/// <summary>
		/// Shows the Legend sub-tab first, then fills its controls from the chart.
		/// </summary>
		private void LoadLegends()
		{		
			this.SelectLegendSubTab("Legend");	
			LoadDefaultLegendProp();
		}

		/// <summary>
		/// Copies the chart's legend settings into the legend page controls. Selecting index 0
		/// raises lbDataSeriesText_SelectedIndexChanged, which puts the first series name into
		/// txtDataSeriesText. The size and column box assignments below likewise fire their
		/// TextChanged handlers when the text differs, and those write the same values back to the
		/// legend and call SetIsDirty(true).
		/// </summary>
		private void LoadDefaultLegendProp()
		{
			this.lbDataSeriesText.Items.Clear();
			for(int i=0; i<gsWizardChart.Chart.SeriesDrawingList.Count; i++)
			{
				this.lbDataSeriesText.Items.Add(this.gsWizardChart.Chart.SeriesDrawingList.GetSeriesDrawing(i).SeriesName);
			}
			if(this.lbDataSeriesText.Items.Count > 0)
			{
				this.lbDataSeriesText.SelectedIndex = 0;
			}

			this.txtLagendIconWidth.Text = this.gsWizardChart.Chart.Legend.BoxSize.Width.ToString();
			this.txtLegendIconHeight.Text = this.gsWizardChart.Chart.Legend.BoxSize.Height.ToString();
			this.sliderIconHeight.Value = this.gsWizardChart.Chart.Legend.BoxSize.Height;
			this.sliderIconWidth.Value = this.gsWizardChart.Chart.Legend.BoxSize.Width;
			this.txtNoOfColumns.Text = this.gsWizardChart.Chart.Legend.NumberOfColumns.ToString();
			this.chkLegendAutoTextColor.Checked = this.gsWizardChart.Chart.Legend.AutoTextColor;
			// Pie and Stacked100 charts get no per-series name editing. Other chart types allow it
			// only when there is at least one series to select.
			if(this.gsWizardChart.Chart.ChartType == ChartType.Pie || this.gsWizardChart.Chart.ChartType == ChartType.Stacked100)
			{
				this.lbDataSeriesText.Enabled = false;
				this.txtDataSeriesText.Enabled = false;
			}
			else if (this.lbDataSeriesText.Items.Count > 0)
			{
				this.lbDataSeriesText.Enabled = true;
				this.txtDataSeriesText.Enabled = true;
			}
			else
			{
				this.lbDataSeriesText.Enabled = false;
				this.txtDataSeriesText.Enabled = false;
			}

			// The index chosen here is read back by cboIconType_SelectedIndexChanged through the
			// selected item's text. The mode therefore round-trips only if the combo items sit in
			// this order: 0 for series icons, 1 for boxes, 2 for none. A mode not listed leaves
			// the combo unchanged.
			switch(this.gsWizardChart.Chart.Legend.BoxMode)
			{
				case LegendBoxMode.BoxesDefault:
					this.cboIconType.SelectedIndex = 1;
					this.txtLagendIconWidth.Enabled = true;
					this.txtLegendIconHeight.Enabled = true;
					this.sliderIconHeight.Enabled = true;
					this.sliderIconWidth.Enabled = true;				
					break;
				case LegendBoxMode.SeriesIcons:
					this.cboIconType.SelectedIndex = 0;
					this.txtLagendIconWidth.Enabled = true;
					this.txtLegendIconHeight.Enabled = true;
					this.sliderIconHeight.Enabled = true;
					this.sliderIconWidth.Enabled = true;
					break;
				case LegendBoxMode.None:				
					this.cboIconType.SelectedIndex = 2;
					this.txtLagendIconWidth.Enabled = false;
					this.txtLegendIconHeight.Enabled = false;
					this.sliderIconHeight.Enabled = false;
					this.sliderIconWidth.Enabled = false;
					break;
			}
			// The eight alignments map to indices 0 to 7 in left, center, right order. There is no
			// center-center entry, and any other value leaves the combo's selection as it was.
			switch(this.gsWizardChart.Chart.Legend.BoxAlignment)
			{
				case LegendBoxAlignment.LeftTop:
					this.cboIconAlignment.SelectedIndex = 0;
					break;
				case LegendBoxAlignment.LeftCenter:
					this.cboIconAlignment.SelectedIndex = 1;
					break;
				case LegendBoxAlignment.LeftBottom:
					this.cboIconAlignment.SelectedIndex = 2;
					break;
				case LegendBoxAlignment.CenterTop:
					this.cboIconAlignment.SelectedIndex = 3;
					break;
				case LegendBoxAlignment.CenterBottom:
					this.cboIconAlignment.SelectedIndex = 4;
					break;
				case LegendBoxAlignment.RightTop:
					this.cboIconAlignment.SelectedIndex = 5;
					break;
				case LegendBoxAlignment.RightCenter:
					this.cboIconAlignment.SelectedIndex = 6;
					break;
				case LegendBoxAlignment.RightBottom:
					this.cboIconAlignment.SelectedIndex = 7;
					break;
			}
		}

		/// <summary>
		/// Shows one of the four legend sub-panels and marks its tab picture as selected. Both
		/// redraw flags are cleared on entry. _redrawPaint is set again just before the chosen
		/// picture is brought to front, and _redraw only after the switch. An unknown tab name
		/// changes nothing but these flags.
		/// </summary>
		private void SelectLegendSubTab(string tabName)
		{
			this._redraw = false;
			this._redrawPaint = false;
			switch(tabName)
			{
				case "Legend":
					this.panelLegendsLegend.Visible = true;
					this.panelLegendsLegend.BringToFront();
					this.panelLegendBackground.Visible = false;
					this.panelLegendBorder.Visible = false;
					this.panelLegendTextFormat.Visible = false;
					this.pictureBoxLegendsLegend.SelectedTab = true;
					this.pictureBoxLegendsBackground.SelectedTab = false;
					this.pictureBoxLegendsBorder.SelectedTab = false;
					this.pictureBoxLegendTextFormat.SelectedTab = false;
					this._redrawPaint = true;
					this.pictureBoxLegendsLegend.BringToFront();
					break;
				case "LegendBackground":
					this.panelLegendBackground.Visible = true;
					this.panelLegendBackground.BringToFront();
					this.panelLegendsLegend.Visible = false;
					this.panelLegendBorder.Visible = false;
					this.panelLegendTextFormat.Visible = false;
					this.pictureBoxLegendsLegend.SelectedTab = false;
					this.pictureBoxLegendsBackground.SelectedTab = true;
					this.pictureBoxLegendsBorder.SelectedTab = false;
					this.pictureBoxLegendTextFormat.SelectedTab = false;
					this._redrawPaint = true;
					this.pictureBoxLegendsBackground.BringToFront();
					break;
				case "LegendBorder":
					this.panelLegendBorder.Visible = true;
					this.panelLegendBorder.BringToFront();
					this.panelLegendsLegend.Visible = false;
					this.panelLegendBackground.Visible = false;
					this.panelLegendTextFormat.Visible = false;
					// The Border and TextFormat pictures trade places: the selected one sits at
					// (24, 211) and the other at (0, 96). The Border picture's Left of 24 tells
					// which layout is current, so the move runs only when a swap is needed.
					if(this.pictureBoxLegendsBorder.Left != 24)
					{
						this.pictureBoxLegendTextFormat.Left = 0; this.pictureBoxLegendTextFormat.Top = 96;
						this.pictureBoxLegendsBorder.Left = 24; this.pictureBoxLegendsBorder.Top = 211;
					}
					this.pictureBoxLegendsLegend.SelectedTab = false;
					this.pictureBoxLegendsBackground.SelectedTab = false;
					this.pictureBoxLegendsBorder.SelectedTab = true;
					this.pictureBoxLegendTextFormat.SelectedTab = false;
					this._redrawPaint = true;
					this.pictureBoxLegendsBorder.BringToFront();
					break;
				case "LegendTextFormat":
					this.panelLegendTextFormat.Visible = true;
					this.panelLegendTextFormat.BringToFront();
					this.panelLegendBorder.Visible = false;
					this.panelLegendsLegend.Visible = false;
					this.panelLegendBackground.Visible = false;
					// Reverses the swap made for the Border tab when the Border picture still
					// holds the selected slot.
					if(this.pictureBoxLegendsBorder.Left == 24)
					{
						this.pictureBoxLegendTextFormat.Left = 24; this.pictureBoxLegendTextFormat.Top = 211;
						this.pictureBoxLegendsBorder.Left = 0; this.pictureBoxLegendsBorder.Top = 96;
					}
					this.pictureBoxLegendsLegend.SelectedTab = false;
					this.pictureBoxLegendsBackground.SelectedTab = false;
					this.pictureBoxLegendsBorder.SelectedTab = false;
					this.pictureBoxLegendTextFormat.SelectedTab = true;
					this._redrawPaint = true;
					this.pictureBoxLegendTextFormat.BringToFront();
					break;					
			}
			this._redraw = true;
		}

		private void pictureBoxLegendsLegend_Click(object sender, System.EventArgs e)
		{
			this.SelectLegendSubTab("Legend");
		}

		private void pictureBoxLegendsBackground_Click(object sender, System.EventArgs e)
		{
			this.SelectLegendSubTab("LegendBackground");
		}

		private void pictureBoxLegendsBorder_Click(object sender, System.EventArgs e)
		{
			this.SelectLegendSubTab("LegendBorder");
		}

		private void pictureBoxLegendTextFormat_Click(object sender, System.EventArgs e)
		{
			this.SelectLegendSubTab("LegendTextFormat");
		}

		private void chkLegendOnCheck_CheckStateChanged(object sender, System.EventArgs e)
		{
			this.gsWizardChart.Chart.Legend.IsVisible = this.chkLegendOnCheck.Checked;
			// Keeps chkLegendOn showing the same state as this box.
			this.chkLegendOn.Checked = this.chkLegendOnCheck.Checked;
			this.gsWizardChart.Chart.RecalcLayout();
			this.SetIsDirty(true);
		}		

		private void chkLegendHorizontalcheck_CheckStateChanged(object sender, System.EventArgs e)
		{
			this.gsWizardChart.Chart.Legend.DisplayHorizontal = this.chkLegendHorizontalcheck.Checked;
			this.chkLegendHorizontal.Checked = this.chkLegendHorizontalcheck.Checked;
			// In horizontal mode the column count shown is the number of series, for example "3"
			// for 3 series. Setting the text raises txtNoOfColumns_TextChanged, which stores that
			// count in Legend.NumberOfColumns.
			if(chkLegendHorizontalcheck.Checked)
			{
				this.txtNoOfColumns.Text = this.gsWizardChart.Chart.SeriesDrawingList.Count.ToString();
			}
			else
			{
				this.txtNoOfColumns.Text = this.gsWizardChart.Chart.Legend.NumberOfColumns.ToString();
			}
			this.gsWizardChart.Chart.RecalcLayout();
			this.SetIsDirty(true);
		}

		private void chkLegendAutoTextColor_CheckedChanged(object sender, System.EventArgs e)
		{
			this.gsWizardChart.Chart.Legend.AutoTextColor = this.chkLegendAutoTextColor.Checked;
			this.gsWizardChart.Chart.RecalcLayout();
			this.SetIsDirty(true);
		}

		/// <summary>
		/// Maps the selected item's text to a LegendBoxAlignment. Text that matches no case leaves
		/// the alignment as it was but still recomputes layout.
		/// </summary>
		private void cboIconAlignment_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			switch(this.cboIconAlignment.SelectedItem.ToString())
			{
				case "LeftTop":
					this.gsWizardChart.Chart.Legend.BoxAlignment = LegendBoxAlignment.LeftTop;
					break;
				case  "LeftCenter":
					this.gsWizardChart.Chart.Legend.BoxAlignment =  LegendBoxAlignment.LeftCenter;
					break;
				case  "LeftBottom":
					this.gsWizardChart.Chart.Legend.BoxAlignment =  LegendBoxAlignment.LeftBottom;
					break;
				case  "CenterTop":
					this.gsWizardChart.Chart.Legend.BoxAlignment =  LegendBoxAlignment.CenterTop;
					break;
				case  "CenterBottom":
					this.gsWizardChart.Chart.Legend.BoxAlignment =  LegendBoxAlignment.CenterBottom;
					break;
				case  "RightTop":
					this.gsWizardChart.Chart.Legend.BoxAlignment =  LegendBoxAlignment.RightTop;
					break;
				case  "RightCenter":
					this.gsWizardChart.Chart.Legend.BoxAlignment =  LegendBoxAlignment.RightCenter;
					break;
				case  "RightBottom":
					this.gsWizardChart.Chart.Legend.BoxAlignment =  LegendBoxAlignment.RightBottom;
					break;
			}
			this.gsWizardChart.Chart.RecalcLayout();
			this.SetIsDirty(true);
		}

		/// <summary>
		/// Zero or negative counts are clamped to 1 and the box is rewritten, which re-enters this
		/// handler with "1". Empty or non-numeric text throws in Int32.Parse, so the message shows,
		/// focus returns to the box, and NumberOfColumns keeps its old value. Layout and the dirty
		/// flag are updated in either case.
		/// </summary>
		private void txtNoOfColumns_TextChanged(object sender, System.EventArgs e)
		{
			try
			{
				int i = Int32.Parse(this.txtNoOfColumns.Text);
				if(i <= 0)
				{
					i = 1;
					this.txtNoOfColumns.Text = "1";
				}				
				this.gsWizardChart.Chart.Legend.NumberOfColumns = i;
			}
			catch 
			{						
				MessageBox.Show(this.resourceManager.GetString("Axis_HelpMsg_IntegerValue_Text"));
				this.txtNoOfColumns.Focus();
			}
			this.gsWizardChart.Chart.RecalcLayout();
			this.SetIsDirty(true);
		}

		private void lbDataSeriesText_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			// The list index doubles as the index into SeriesDrawingList, because the list is
			// filled from it in that order.
			this.txtDataSeriesText.Text = gsWizardChart.Chart.SeriesDrawingList.GetSeriesDrawing(this.lbDataSeriesText.SelectedIndex).SeriesName;
		}

		/// <summary>
		/// Renames the selected series and rebuilds the list so it shows the new name.
		/// blnDataSeriesInternally is raised during the rebuild so that the list's selection
		/// events, which write txtDataSeriesText, do not re-enter this body. The previous index is
		/// restored afterwards.
		/// </summary>
		private void txtDataSeriesText_TextChanged(object sender, System.EventArgs e)
		{
			if(!this.blnDataSeriesInternally)
			{
				gsWizardChart.Chart.SeriesDrawingList.GetSeriesDrawing(this.lbDataSeriesText.SelectedIndex).SeriesName = this.txtDataSeriesText.Text;
				blnDataSeriesInternally = true;
				int index = this.lbDataSeriesText.SelectedIndex;
				this.lbDataSeriesText.Items.Clear();
				for(int i=0; i<gsWizardChart.Chart.SeriesDrawingList.Count; i++)
				{
					this.lbDataSeriesText.Items.Add(this.gsWizardChart.Chart.SeriesDrawingList.GetSeriesDrawing(i).SeriesName);
				}
				if(this.lbDataSeriesText.Items.Count > 0)
				{
					this.lbDataSeriesText.SelectedIndex = index;
				}
				gsWizardChart.Chart.RecalcLayout();
				this.SetIsDirty(true);
				this.blnDataSeriesInternally = false;
			}
		}

		/// <summary>
		/// Text-based counterpart of the BoxMode switch in LoadDefaultLegendProp. The icon size
		/// boxes and sliders are usable only while a mode other than None is chosen.
		/// </summary>
		private void cboIconType_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			switch(this.cboIconType.SelectedItem.ToString())
			{
				case "Off":
					this.gsWizardChart.Chart.Legend.BoxMode = LegendBoxMode.None;
					this.txtLagendIconWidth.Enabled = false;
					this.txtLegendIconHeight.Enabled = false;
					this.sliderIconHeight.Enabled = false;
					this.sliderIconWidth.Enabled = false;					
					break;	
				case "IconsOn":
					this.gsWizardChart.Chart.Legend.BoxMode = LegendBoxMode.SeriesIcons;
					this.txtLagendIconWidth.Enabled = true;
					this.txtLegendIconHeight.Enabled = true;
					this.sliderIconHeight.Enabled = true;
					this.sliderIconWidth.Enabled = true;
					break;
				case "BoxesOn":
					this.gsWizardChart.Chart.Legend.BoxMode = LegendBoxMode.BoxesDefault;
					this.txtLagendIconWidth.Enabled = true;
					this.txtLegendIconHeight.Enabled = true;
					this.sliderIconHeight.Enabled = true;
					this.sliderIconWidth.Enabled = true;
					break;
				
			}						
			this.gsWizardChart.Chart.RecalcLayout();
			this.SetIsDirty(true);
		}

		/// <summary>
		/// Accepts widths 1 through 45 inclusive and builds a new Size that keeps the current
		/// height, since Size is a value type. Out-of-range text is reset to the slider's width,
		/// which re-enters this handler, while non-numeric text only shows a message. Layout and
		/// the dirty flag update on every path.
		/// </summary>
		private void txtLagendIconWidth_TextChanged(object sender, System.EventArgs e)
		{
			try
			{
				int i = Int32.Parse(this.txtLagendIconWidth.Text);
				if(i >= 1 && i<= 45)
				{
					gsWizardChart.Chart.Legend.BoxSize = new Size(i,gsWizardChart.Chart.Legend.BoxSize.Height);					
					this.sliderIconWidth.Value = i;
				}
				else
				{				
					MessageBox.Show(this.resourceManager.GetString("Axis_HelpMsg_Range1-45_Text"));
					this.txtLagendIconWidth.Text = this.sliderIconWidth.Value.ToString();
					this.txtLagendIconWidth.Focus();
				}
			}
			catch 
			{
				MessageBox.Show(this.resourceManager.GetString("Axis_HelpMsg_IntegerValue_Text"));
				this.txtLagendIconWidth.Focus();
			}
			this.gsWizardChart.Chart.RecalcLayout();
			this.SetIsDirty(true);
		}

		/// <summary>
		/// Follows the same rules as the width handler, but for the height, keeping the current
		/// width.
		/// </summary>
		private void txtLegendIconHeight_TextChanged(object sender, System.EventArgs e)
		{
			try
			{
				int i = Int32.Parse(this.txtLegendIconHeight.Text);
				if(i >= 1 && i <= 45)
				{
					gsWizardChart.Chart.Legend.BoxSize = new Size(gsWizardChart.Chart.Legend.BoxSize.Width,i);
					this.sliderIconHeight.Value = i;
				}
				else
				{
					MessageBox.Show(this.resourceManager.GetString("Axis_HelpMsg_Range1-45_Text"));
					this.txtLegendIconHeight.Text = this.sliderIconHeight.Value.ToString();
					this.txtLegendIconHeight.Focus();
				}
			}
			catch 
			{
				MessageBox.Show(this.resourceManager.GetString("Axis_HelpMsg_IntegerValue_Text"));
				this.txtLegendIconHeight.Focus();
			}
			this.gsWizardChart.Chart.RecalcLayout();
			this.SetIsDirty(true);
		}

		/// <summary>
		/// Writes the slider height into BoxSize first. The text assignment then raises
		/// txtLegendIconHeight_TextChanged, which sets the same height again when the text differs.
		/// </summary>
		private void sliderIconHeight_Scroll(object sender, System.EventArgs e)
		{
			gsWizardChart.Chart.Legend.BoxSize = new Size(gsWizardChart.Chart.Legend.BoxSize.Width,this.sliderIconHeight.Value);
			this.txtLegendIconHeight.Text = this.sliderIconHeight.Value.ToString();
			this.gsWizardChart.Chart.RecalcLayout();
			this.SetIsDirty(true);
		}

		/// <summary>
		/// Width counterpart of sliderIconHeight_Scroll, keeping the current height.
		/// </summary>
		private void sliderIconWidth_Scroll(object sender, System.EventArgs e)
		{
			gsWizardChart.Chart.Legend.BoxSize = new Size(this.sliderIconWidth.Value,gsWizardChart.Chart.Legend.BoxSize.Height);
			this.txtLagendIconWidth.Text = this.sliderIconWidth.Value.ToString();
			this.gsWizardChart.Chart.RecalcLayout();
			this.SetIsDirty(true);
		}

		/// <summary>
		/// Fills the title page from the chart. The left and bottom grid titles are each read
		/// inside their own try block. If reading one throws, its text box is cleared, its two
		/// check boxes are unchecked, and the rest of that block, including SetControlProperties,
		/// is skipped, while the other title still loads. The ChartTitle sub-tab is selected last.
		/// </summary>
		private void LoadTitles()
		{
			this.txtTitleChartTitle.Text	= this.gsWizardChart.Chart.ChartTitle.Text ;						
			this.chkTitleChartTitleAutoSizeText.Checked = this.gsWizardChart.Chart.ChartTitle.AutoSizeText;
			this.chkChartTitleVertical.Checked = this.gsWizardChart.Chart.ChartTitle.Vertical;
			try
			{
				this.txtTitleLeft.Text = gsWizardChart.Chart.GetGridLeftTitle().Text;
				this.chkTitleLeftTitleAutoSizeText.Checked = gsWizardChart.Chart.GetGridLeftTitle().AutoSizeText;
				this.chkLeftTitleVertical.Checked = this.gsWizardChart.Chart.GetGridLeftTitle().Vertical;					
				this.textFormatStyleLeftTitle.SetControlProperties("LeftTitle",this.gsWizardChart.Chart);
			}
			catch
			{
				this.txtTitleLeft.Text = "";
				this.chkTitleLeftTitleAutoSizeText.Checked = false;
				this.chkLeftTitleVertical.Checked = false;
			}		
			try
			{
				this.txtTitleBottom.Text = gsWizardChart.Chart.GetGridBottomTitle().Text;
				this.chkTitleBottomTitleAutoSizeText.Checked = gsWizardChart.Chart.GetGridBottomTitle().AutoSizeText;
				this.chkBottomTitlevertical.Checked = this.gsWizardChart.Chart.GetGridBottomTitle().Vertical;
				this.textFormatStyleBottomTitle.SetControlProperties("BottomTitle",this.gsWizardChart.Chart);
			}
			catch
			{
				this.txtTitleBottom.Text = "";
				this.chkTitleBottomTitleAutoSizeText.Checked = false;
				this.chkBottomTitlevertical.Checked = false;
			}
			this.SelectTitlesSubTab("ChartTitle");
		}
	}
}

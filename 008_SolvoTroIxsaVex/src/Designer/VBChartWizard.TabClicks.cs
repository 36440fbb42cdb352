/*
 * Handles clicks on the wizard's picture-box headers, and hides page panels by index. Each click
 * handler converts the current chart's ChartType to its string name for the Is...Category tests,
 * enables or disables that page's controls from the results, and only then calls SelectTab with
 * the page name. This order means the page appears with its controls already set. The Legends,
 * Titles, Background and Statistics handlers call their Load method before selecting the tab.
 * HideShowTabs hides a page's panels by numeric index and, for three pages, calls
 * HideShowTabPanels to hide their inner panels too.
 */
using SolvoTro.IxsaVex;
using SolvoTro.IxsaVex.Charting;
using SolvoTro.IxsaVex.Charting.Designer;
using System;
using System.ComponentModel;
using System.Drawing.Design;
using System.Resources;
using System.Windows.Forms;
namespace SolvoTro.IxsaVex.Designer
{
	public partial class VBChartWizard : WizardBaseChartDesigner
	{
		/// <summary>
		/// Opens the Axis page. The major tick group boxes and grid line checkboxes for all three
		/// axes switch together as one set, and the three minor tick text boxes switch as a second
		/// set under a separate category test.
		/// </summary>
		private void picBoxAxisWhite_Click(object sender, EventArgs e)
		{
			if (IsAxisCategory(this.gsWizardChart.Chart.ChartType.ToString()))
			{		
				this.gbXMajorTick.Enabled = true;
				this.chkXAxisGridLine.Enabled = true;
				this.gbYMajorTicks.Enabled = true;
				this.chkYAxisGridLine.Enabled = true;
				this.gbZMajorTicks.Enabled = true;
				this.chkZAxisGridLine.Enabled = true;
			}
			else
			{	
				this.gbXMajorTick.Enabled = false;
				this.chkXAxisGridLine.Enabled = false;
				this.gbYMajorTicks.Enabled = false;
				this.chkYAxisGridLine.Enabled = false;
				this.gbZMajorTicks.Enabled = false;
				this.chkZAxisGridLine.Enabled = false;		
			}
			if (IsAxisMinorTickCountCategory(this.gsWizardChart.Chart.ChartType.ToString()))
			{
				this.txtXMinorTick.Enabled = true;
				this.txtYMinorTick.Enabled = true;
				this.txtZMinorTick.Enabled = true;
			}
			else
			{
				this.txtXMinorTick.Enabled = false;
				this.txtYMinorTick.Enabled = false;
				this.txtZMinorTick.Enabled = false;
			}
			// Runs after the enabled flags are set and before SelectTab, so the inner axis tab is
			// chosen while the page is still being prepared.
			this.SelectAxisTypeOfInnerTab();
			this.SelectTab("Axis");
		}
		/// <summary>
		/// Opens the Markers page after each group of marker controls is enabled or disabled by its
		/// own category test. The blocks run in order, so a later block can overwrite a value an
		/// earlier one set.
		/// </summary>
		private void picBoxMarkersWhite_Click(object sender, EventArgs e)
		{
			if (IsMarkerLineThicknessCategory(this.gsWizardChart.Chart.ChartType.ToString()))
			{
				this.sliderMarkerLineThickness.Enabled = true;
				this.txtMarkerLineThickness.Enabled = true;
				this.lblMarkerLineThickness.Enabled = true;
			}
			else
			{
				this.sliderMarkerLineThickness.Enabled = false;
				this.txtMarkerLineThickness.Enabled = false;
				this.lblMarkerLineThickness.Enabled = false;
			}
			if (IsMarkerLabelsOnCategory(this.gsWizardChart.Chart.ChartType.ToString()))
			{
				this.chkMarkerLabelsOn.Enabled = true;
			}
			else
			{
				this.chkMarkerLabelsOn.Enabled = false;
			}
			if (IsMarkerOutlineCategory(this.gsWizardChart.Chart.ChartType.ToString()))
			{
				this.sliderMarkerOutlineThickness.Enabled = true;
				this.txtMarkerOutlineThickness.Enabled = true;
				this.chkMarkersOutlineOn.Enabled = true;
				this.panelMarkerOutlineThickness.Enabled = true;
			}
			else
			{
				this.sliderMarkerOutlineThickness.Enabled = false;
				this.txtMarkerOutlineThickness.Enabled = false;
				this.chkMarkersOutlineOn.Enabled = false;				
				this.panelMarkerOutlineThickness.Enabled= false;
			}
			if (IsPatternSymbolCategory(this.gsWizardChart.Chart.ChartType.ToString()))
			{
				this.chkSymbolOn.Enabled = true;
			}
			else
			{
				this.chkSymbolOn.Enabled = false;
			}
			// Uses the same test as the block above, so at this point chkSymbolOn and the pattern,
			// symbol and size controls all share one enabled state.
			if (IsPatternSymbolCategory(this.gsWizardChart.Chart.ChartType.ToString()))
			{
				this.radioButtonPattern.Enabled = true;
				this.radioButtonSymbol.Enabled = true;
				this.sliderSymbolSize.Enabled = true;
				this.txtSymbolSize.Enabled = true;
			}
			else
			{
				this.radioButtonPattern.Enabled = false;
				this.radioButtonSymbol.Enabled = false;
				this.sliderSymbolSize.Enabled = false;
				this.txtSymbolSize.Enabled = false;
			}
			// These two chart type values override the symbol checkbox settings from above: it is
			// checked and disabled even if the pattern-symbol test enabled it, and the marker
			// panel is disabled. For every other type the panel is re-enabled, because an earlier
			// click may have left it disabled.
			if (this.gsWizardChart.Chart.ChartType == (ChartType)350 || this.gsWizardChart.Chart.ChartType == (ChartType)360)
			{
				this.panelMarkersMarker.Enabled = false;
				this.chkSymbolOn.Checked = true;
				this.chkSymbolOn.Enabled = false;
			}
			else
			{
				this.panelMarkersMarker.Enabled = true;				
			}
			// The Marker sub tab is selected on each click, so reopening this page always starts
			// on that sub tab.
			this.SelectMarkerSubTab("Marker");
			this.SelectTab("Markers");
		}
		private void picBoxLegendsWhite_Click(object sender, EventArgs e)
		{
			this.LoadLegends();
			this.SelectTab("Legends");
		}
		private void picBoxTitlesWhite_Click(object sender, EventArgs e)
		{
			this.LoadTitles();
			this.SelectTab("Title");
		}
		private void picBoxBackgroundWhite_Click(object sender, EventArgs e)
		{
			this.LoadBackground();
			this.SelectTab("Background");
		}
		/// <summary>
		/// Loads the statistics values first, then enables or disables the whole panel as one unit.
		/// For chart types outside the category, the loaded values stay visible but cannot be
		/// edited.
		/// </summary>
		private void picBoxStatisticsWhite_Click(object sender, EventArgs e)
		{
			this.LoadStatistics();
			if (IsStatisticsCategory(this.gsWizardChart.Chart.ChartType.ToString()))
			{
                this.panelStatistics.Enabled = true;
			}
			else
			{
                this.panelStatistics.Enabled = false;
			}
			this.SelectTab("Statistics");
		}
		/// <summary>
		/// Sets the Visible state of each inner panel for the named page. The key must match
		/// exactly, and any other string changes nothing. A panel is only written when its current
		/// state differs, so a panel already in the requested state is left alone.
		/// </summary>
		private void HideShowTabPanels(string horizontalTab, bool visibility)
		{
			switch (horizontalTab)
			{
			case "Titles":
				if (this.panelTitlesChartTitle.Visible != visibility)
				{
                    this.panelTitlesChartTitle.Visible = visibility;
				}
				if (this.panelTitlesBottomTitle.Visible != visibility)
				{
                    this.panelTitlesBottomTitle.Visible = visibility;
				}
				if (this.panelTitlesLeftTitle.Visible != visibility)
				{
                    this.panelTitlesLeftTitle.Visible = visibility;
				}
				if (this.panelTitlesChartTitleBackground.Visible != visibility)
				{
                    this.panelTitlesChartTitleBackground.Visible = visibility;
				}
				if (this.panelTitlesChartTitleBorder.Visible != visibility)
				{
                    this.panelTitlesChartTitleBorder.Visible = visibility;
				}
				break;
			case "Background":
				if (this.panelBackgroundPageBackground.Visible != visibility)
				{
                    this.panelBackgroundPageBackground.Visible = visibility;
				}
				if (this.panelBackgroundPageBorder.Visible != visibility)
				{
                    this.panelBackgroundPageBorder.Visible = visibility;
				}
				if (this.panelBackgroundGridBackground.Visible != visibility)
				{
                    this.panelBackgroundGridBackground.Visible = visibility;
				}
				if (this.panelBackgroundGridBorder.Visible != visibility)
				{
                    this.panelBackgroundGridBorder.Visible = visibility;
				}
				if (this.panelBackgroundAxisBackground.Visible != visibility)
				{
                    this.panelBackgroundAxisBackground.Visible = visibility;
				}
				break;
			case "Statistics":
				if (this.panelStatisticsErrorBarX.Visible != visibility)
				{
                    this.panelStatisticsErrorBarX.Visible = visibility;
				}
				if (this.panelStatisticsErrorBarY.Visible != visibility)
				{
                    this.panelStatisticsErrorBarY.Visible = visibility;
				}
				if (this.panelStatisticsMinMax.Visible != visibility)
				{
                    this.panelStatisticsMinMax.Visible = visibility;
				}
				if (this.panelStatisticsMovingAverageTrend.Visible != visibility)
				{
                    this.panelStatisticsMovingAverageTrend.Visible = visibility;
				}
				if (this.panelStatisticsStandardDeviation.Visible != visibility)
				{
                    this.panelStatisticsStandardDeviation.Visible = visibility;
				}
				if (this.panelStatisticsTrendMean.Visible != visibility)
				{
                    this.panelStatisticsTrendMean.Visible = visibility;
				}
				break;
			}
		}
		/// <summary>
		/// Only hides panels: the case for the given index sets that page's outer panel invisible.
		/// Index order is General, Axis, Markers, Legends, Titles, Background, Statistics,
		/// Annotations, 3D for 0 to 8, and any other index does nothing.
		/// </summary>
		private void HideShowTabs(int selectedTab)
		{
			switch (selectedTab)
			{
			case 0:
                this.panelGeneral.Visible = false;
				return;
			// Hides all four axis panels, so whichever one is currently showing is hidden.
			case 1:
				this.panelAxis.Visible = false;
                this.panelAxisPie.Visible = false;
                this.panelAxisPolar.Visible = false;
                this.panelAxisRadar.Visible = false;
				return;
			case 2:
				this.panelMarkers.Visible = false;

				return;
			case 3:
				this.panelLegends.Visible = false;
				return;
			// Indexes 4 to 6 hide the outer panel first, then the inner panels through
			// HideShowTabPanels.
			case 4:
                this.panelTitlesTab.Visible = false;
				this.HideShowTabPanels("Titles", false);

				return;
			case 5:
                this.panelBackgroundTab.Visible = false;		
				this.HideShowTabPanels("Background", false);
				return;
			case 6:
                this.panelStatisticsTab.Visible = false;
				this.HideShowTabPanels("Statistics", false);
				return;
			case 7:
				this.panelAnnotations.Visible= false;
			    return;
            case 8:
	            this.panel3D.Visible = false;
	            return;
            }
		}
	}
}

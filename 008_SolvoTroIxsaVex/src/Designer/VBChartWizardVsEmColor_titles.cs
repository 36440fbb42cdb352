/*
 * Drives the Titles tab of the chart wizard. It switches among five title sub-tabs by showing one
 * settings panel, marking one tab image as selected and arranging the tab images. It also pushes
 * each edit from a text box, checkbox or text-format dialog into gsWizardChart.Chart. Every edit
 * handler follows the same order: write the value to the chart, call RecalcLayout so the preview
 * shows it, then SetIsDirty(true). LoadBackground, at the end, syncs the axis background controls
 * from the chart grid and opens the page background sub-tab.
 */
using System;

namespace SolvoTro.IxsaVex.Designer
{
	partial class VBChartWizard
	{
		/// <summary>
		/// Shows the panel and selects the tab image named by tabName, hiding the other four
		/// panels. A name that matches no case changes no panel or tab and leaves _redrawPaint
		/// false. panelTitlesTab is still brought forward and _redraw set back to true.
		/// </summary>
		private void SelectTitlesSubTab(string tabName)
		{
			// Both flags are false while controls are moved. _redraw comes back only after the
			// switch, and _redrawPaint only inside a matched case.
			_redraw = false;
			_redrawPaint = false;


			switch (tabName)
			{
				case "ChartTitle":
					// Layout is suspended while the panel is shown and raised. ResumeLayout(true)
					// then runs the pending layout once.
					panelTitlesChartTitle.SuspendLayout();
					panelTitlesChartTitle.Visible = true;
					panelTitlesChartTitle.BringToFront();
					panelTitlesChartTitle.ResumeLayout(true);

					panelTitlesBottomTitle.Visible = false;
					panelTitlesChartTitleBackground.Visible = false;
					panelTitlesLeftTitle.Visible = false;
					panelTitlesChartTitleBorder.Visible = false;
					// The tab images have two arrangements, told apart by
					// pictureBoxChartTitle.Left. At 24, chart title (Top 0) and background (Top
					// 101) sit indented, with left title (Top 40) and border (Top 141) at Left 0.
					// The positions are rewritten only when the other arrangement is current.
					if (pictureBoxChartTitle.Left != 24)
					{
						pictureBoxChartTitle.Left = 24;
						pictureBoxChartTitleBackground.Left = 24;
						pictureBoxLeftTitle.Left = 0;
						pictureBoxChartTitleBorder.Left = 0;
						
						pictureBoxChartTitle.Top = 0;
						pictureBoxChartTitleBackground.Top = 101;
						pictureBoxLeftTitle.Top = 40;
						pictureBoxChartTitleBorder.Top = 141;
					}
					pictureBoxChartTitle.SelectedTab = true;
					pictureBoxChartTitleBackground.SelectedTab = false;
					pictureBoxBottomTitle.SelectedTab = false;
					pictureBoxLeftTitle.SelectedTab = false;
					_redrawPaint = true;
					pictureBoxChartTitleBorder.SelectedTab = false;
					// Raises the selected tab image above its siblings in the z-order.
					pictureBoxChartTitle.BringToFront();
				  break;
					case "ChartTitleBackground":
					panelTitlesChartTitleBackground.SuspendLayout();
					panelTitlesChartTitleBackground.Visible = true;
					panelTitlesChartTitleBackground.BringToFront();
					panelTitlesChartTitleBackground.ResumeLayout(true);

					panelTitlesChartTitle.Visible = false; 
					panelTitlesBottomTitle.Visible = false;
					panelTitlesLeftTitle.Visible = false;
					panelTitlesChartTitleBorder.Visible = false;
					if (pictureBoxChartTitle.Left != 24)
					{
						pictureBoxChartTitle.Left = 24;
						pictureBoxChartTitleBackground.Left = 24;
						pictureBoxLeftTitle.Left = 0;
						pictureBoxChartTitleBorder.Left = 0;
						
						pictureBoxChartTitle.Top = 0;
						pictureBoxChartTitleBackground.Top = 101;
						pictureBoxLeftTitle.Top = 40;
						pictureBoxChartTitleBorder.Top = 141;
					}
					pictureBoxChartTitle.SelectedTab = false;
					pictureBoxChartTitleBackground.SelectedTab = true;
					pictureBoxBottomTitle.SelectedTab = false;
					pictureBoxLeftTitle.SelectedTab = false;
					_redrawPaint = true;
					pictureBoxChartTitleBorder.SelectedTab = false;
					pictureBoxChartTitleBackground.BringToFront();
				  break;
					// The bottom title case rewrites no positions, so the tab images keep
					// whichever arrangement the last case left.
					case "BottomTitle":
					panelTitlesBottomTitle.SuspendLayout();
					panelTitlesBottomTitle.Visible = true;
					panelTitlesBottomTitle.BringToFront();
					panelTitlesBottomTitle.ResumeLayout(true);

					panelTitlesChartTitle.Visible = false; 
					panelTitlesChartTitleBackground.Visible = false;
					panelTitlesLeftTitle.Visible = false;
					panelTitlesChartTitleBorder.Visible = false;
					pictureBoxChartTitle.SelectedTab = false;
					pictureBoxChartTitleBackground.SelectedTab = false;
					pictureBoxBottomTitle.SelectedTab = true;
					pictureBoxLeftTitle.SelectedTab = false;
					_redrawPaint = true;
					pictureBoxChartTitleBorder.SelectedTab = false;
					pictureBoxBottomTitle.BringToFront();
				  break;
					case "LeftTitle":
					panelTitlesLeftTitle.SuspendLayout();
					panelTitlesLeftTitle.Visible = true;
					panelTitlesLeftTitle.BringToFront();
					panelTitlesLeftTitle.ResumeLayout(true);

					panelTitlesChartTitle.Visible = false; 
					panelTitlesBottomTitle.Visible = false;
					panelTitlesChartTitleBackground.Visible = false;
					panelTitlesChartTitleBorder.Visible = false;
					// This is the mirror arrangement: left title (Top 0) and border (Top 101)
					// indented to 24, with chart title (Top 40) and background (Top 141) at Left
					// 0. Both the left title and border cases set it.
					if (pictureBoxChartTitle.Left != 0)
					{
						pictureBoxChartTitle.Left = 0;
						pictureBoxChartTitleBackground.Left = 0;
						pictureBoxLeftTitle.Left = 24;
						pictureBoxChartTitleBorder.Left = 24;
						pictureBoxChartTitle.Top = 40;
						pictureBoxChartTitleBackground.Top = 141;
						pictureBoxLeftTitle.Top = 0;
						pictureBoxChartTitleBorder.Top = 101;
					}
					pictureBoxChartTitle.SelectedTab = false;
					pictureBoxChartTitleBackground.SelectedTab = false;
					pictureBoxBottomTitle.SelectedTab = false;
					pictureBoxLeftTitle.SelectedTab = true;
					_redrawPaint = true;
					pictureBoxChartTitleBorder.SelectedTab = false;
					pictureBoxLeftTitle.BringToFront();
				  break;
				case "ChartTitleBorder":
					panelTitlesChartTitleBorder.SuspendLayout();
					panelTitlesChartTitleBorder.Visible = true;
					panelTitlesChartTitleBorder.BringToFront();
					panelTitlesChartTitleBorder.ResumeLayout(true);

					panelTitlesChartTitle.Visible = false; 
					panelTitlesBottomTitle.Visible = false;
					panelTitlesChartTitleBackground.Visible = false;
					panelTitlesLeftTitle.Visible = false;

					if (pictureBoxChartTitle.Left != 0)
					{
						pictureBoxChartTitle.Left = 0;
						pictureBoxChartTitleBackground.Left = 0;
						pictureBoxLeftTitle.Left = 24;
						pictureBoxChartTitleBorder.Left = 24;
						
						pictureBoxChartTitle.Top = 40;
						pictureBoxChartTitleBackground.Top = 141;
						pictureBoxLeftTitle.Top = 0;
						pictureBoxChartTitleBorder.Top = 101;
					}

					pictureBoxChartTitle.SelectedTab = false;
					pictureBoxChartTitleBackground.SelectedTab = false;
					pictureBoxBottomTitle.SelectedTab = false;
					pictureBoxChartTitleBorder.SelectedTab = true;
					_redrawPaint = true;
					pictureBoxLeftTitle.SelectedTab = false;
					pictureBoxChartTitleBorder.BringToFront();
				  break;
			}


			// Brings the titles tab container forward after the sub-panel changes. It runs whether
			// or not a case matched.
			panelTitlesTab.BringToFront();
			_redraw = true;
		}

		/// <summary>
		/// Each tab image click passes a name that must match a case label in SelectTitlesSubTab
		/// exactly, or the click changes nothing.
		/// </summary>
		private void pictureBoxChartTitleBorder_Click(object sender, System.EventArgs e)
		{
			SelectTitlesSubTab("ChartTitleBorder");
		}
		private void pictureBoxChartTitle_Click(object sender, System.EventArgs e)
		{
			SelectTitlesSubTab("ChartTitle");
		}

		private void pictureBoxChartTitleBackground_Click(object sender, System.EventArgs e)
		{
			SelectTitlesSubTab("ChartTitleBackground");
		}

		private void pictureBoxBottomTitle_Click(object sender, System.EventArgs e)
		{
			SelectTitlesSubTab("BottomTitle");
		}

		private void pictureBoxLeftTitle_Click(object sender, System.EventArgs e)
		{
			SelectTitlesSubTab("LeftTitle");
		}


		private void btnLeftTitletextFormat_Click(object sender, System.EventArgs e)
		{
			
			// The dialog gets the left title's TextFormat object. The dialog is modal, and its
			// result is not checked. Layout is recalculated and the wizard marked dirty after
			// every close.
			SolvoTro.IxsaVex.Charting.TextFormatDlg format = new SolvoTro.IxsaVex.Charting.TextFormatDlg(this.gsWizardChart.Chart.GetGridLeftTitle().TextFormat);
			format.ShowDialog(this);
			this.gsWizardChart.Chart.RecalcLayout();
			this.SetIsDirty(true);
		}

		private void txtTitleChartTitle_TextChanged(object sender, EventArgs e)
		{
			// The text is written straight to the chart title on each keystroke, so the preview
			// updates as the user types.
			this.gsWizardChart.Chart.ChartTitle.Text = this.txtTitleChartTitle.Text;
			this.gsWizardChart.Chart.RecalcLayout();
			this.SetIsDirty(true);
		}
		private void txtTitleBottom_TextChanged(object sender, EventArgs e)
		{
			// The chart gets the new bottom title first. The text is then copied to
			// txtBottomTitle, and the style control is refreshed from the chart under the
			// "BottomTitle" key, so it reads the updated title.
			this.gsWizardChart.Chart.SetGridBottomTitle(this.txtTitleBottom.Text);
			this.txtBottomTitle.Text = this.txtTitleBottom.Text;
			this.textFormatStyleBottomTitle.SetControlProperties("BottomTitle",gsWizardChart.Chart);
			this.gsWizardChart.Chart.RecalcLayout();
			this.SetIsDirty(true);
		}

		private void btnBottomTitleTextFormat_Click(object sender, System.EventArgs e)
		{
			
			SolvoTro.IxsaVex.Charting.TextFormatDlg format = new SolvoTro.IxsaVex.Charting.TextFormatDlg(this.gsWizardChart.Chart.GetGridBottomTitle().TextFormat);
			format.ShowDialog(this);
			this.gsWizardChart.Chart.RecalcLayout();
			this.SetIsDirty(true);
		}

		private void btnTitleChartTextFormat_Click(object sender, System.EventArgs e)
		{
			SolvoTro.IxsaVex.Charting.TextFormatDlg format = new SolvoTro.IxsaVex.Charting.TextFormatDlg(this.gsWizardChart.Chart.ChartTitle.TextFormat);
			format.ShowDialog(this);
			this.gsWizardChart.Chart.RecalcLayout();
			this.SetIsDirty(true);
		}

		private void txtTitleLeft_TextChanged(object sender, EventArgs e)
		{
			// Same order as the bottom title: update the chart, mirror the text into txtLeftTitle,
			// then refresh the style control from the chart under "LeftTitle".
			this.gsWizardChart.Chart.SetGridLeftTitle(this.txtTitleLeft.Text);
			this.txtLeftTitle.Text = this.txtTitleLeft.Text;
			this.textFormatStyleLeftTitle.SetControlProperties("LeftTitle",gsWizardChart.Chart);
			this.gsWizardChart.Chart.RecalcLayout();
			this.SetIsDirty(true);
		}

		private void chkTitleLeftTitleAutoSizeText_CheckStateChanged(object sender, System.EventArgs e)
		{
			// If the getter, setter or layout throws, the exception is discarded. The steps after
			// it are skipped, so the wizard is not marked dirty.
			try
			{
				this.gsWizardChart.Chart.GetGridLeftTitle().AutoSizeText = this.chkTitleLeftTitleAutoSizeText.Checked;
				this.gsWizardChart.Chart.RecalcLayout();
				this.SetIsDirty(true);
			}
			catch
			{
			}
		}

		private void chkTitleChartTitleAutoSizeText_CheckStateChanged(object sender, System.EventArgs e)
		{
			// Unlike the grid title handlers, this assignment has no try block, so an exception
			// here reaches the caller.
			this.gsWizardChart.Chart.ChartTitle.AutoSizeText = this.chkTitleChartTitleAutoSizeText.Checked;
			this.gsWizardChart.Chart.RecalcLayout();
			this.SetIsDirty(true);
		}

		private void chkTitleBottomTitleAutoSizeText_CheckStateChanged(object sender, System.EventArgs e)
		{
			try
			{
				this.gsWizardChart.Chart.GetGridBottomTitle().AutoSizeText = this.chkTitleBottomTitleAutoSizeText.Checked;
				this.gsWizardChart.Chart.RecalcLayout();
				this.SetIsDirty(true);
			}
			catch{}
		}

		private void chkChartTitleVertical_CheckedChanged(object sender, System.EventArgs e)
		{
			try
			{
				// Vertical is set on the chart title itself, not on a grid title. Any exception is
				// swallowed as in the other checkbox handlers.
				this.gsWizardChart.Chart.ChartTitle.Vertical = this.chkChartTitleVertical.Checked;
				this.gsWizardChart.Chart.RecalcLayout();
				this.SetIsDirty(true);
			}
			catch{}
		}

		private void chkBottomTitlevertical_CheckedChanged(object sender, System.EventArgs e)
		{
			try
			{
				// Reads the bottom title through GetGridBottomTitle on each change rather than
				// holding a reference.
				this.gsWizardChart.Chart.GetGridBottomTitle().Vertical = this.chkBottomTitlevertical.Checked;
				this.gsWizardChart.Chart.RecalcLayout();
				this.SetIsDirty(true);
			}
			catch{}
		}

		private void chkLeftTitleVertical_CheckStateChanged(object sender, System.EventArgs e)
		{
			try
			{
				this.gsWizardChart.Chart.GetGridLeftTitle().Vertical = this.chkLeftTitleVertical.Checked;
				this.gsWizardChart.Chart.RecalcLayout();
				this.SetIsDirty(true);
			}
			catch{}
		}

		/// <summary>
		/// Copies the grid's AxisBackgroundEnabled into the checkbox, and enables
		/// backgroundAxisCtrl only when it is true.
		/// </summary>
		private void LoadBackground()
		{
			checkBoxAxisBackground.Checked = gsWizardChart.Chart.Grid.AxisBackgroundEnabled;
			if (checkBoxAxisBackground.Checked)
			{
				backgroundAxisCtrl.Enabled = true;
			}
			else
			{
				backgroundAxisCtrl.Enabled = false;
			}
			// Loading always opens the page background sub-tab, whatever sub-tab was showing
			// before.
			SelectBackgroundSubTab("PageBackground");

		}

	}
}

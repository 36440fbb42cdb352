/*
 * Sets up the chart wizard form when it loads. A scrollable preview panel is sized to the chart
 * being designed, kept within the screen's working area and a minimum form size. A separate
 * preview chart and the editing controls are then filled through a fixed sequence of loader calls,
 * and per-series display flags are copied from the designed chart onto the preview. The option
 * panels are centred in the body, and their tab strips are placed at their left edges. Layout then
 * branches on the runtime version. Redrawing stays off through _redraw and _redrawPaint until
 * setup ends, and IsDirty is cleared at the end.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using System.Reflection;
using System.Text;
using System.Security.Cryptography;
using System.Resources;
using SolvoTro.IxsaVex.Charting.Designer;
using Wizard = SolvoTro.IxsaVex.Designer.Wizard;
namespace SolvoTro.IxsaVex.Designer
{
#pragma warning disable 1591
    public partial class VBChartWizard : WizardBaseChartDesigner 
    {
        /// <summary>
        /// Load handler that does nothing when Chart is null; in that case the redraw flags and
        /// layout are left untouched.
        /// </summary>
        private void Wizard_Load(object sender, EventArgs e)
        {
            if (Chart == null) return;
            // Redraw is switched off while the many property changes below are applied, and both
            // flags are restored near the end of this method.
            _redraw = false;
            _redrawPaint = false;
            // Called before any sizing so that the Location values read and replaced below start
            // from the adjusted position.
            ReadjustLocation();

            // The working area is the screen without the taskbar, so the size limits below keep
            // the form clear of it.
            int iScreenWidth = SystemInformation.WorkingArea.Width;
            int iScreenHeight = SystemInformation.WorkingArea.Height; ;
            int iScrollbarWidth = SystemInformation.VerticalScrollBarWidth;
            int iScrollbarHeight = SystemInformation.HorizontalScrollBarHeight ;
            // Both margins are taken from the designer layout before panelChart is resized to the
            // chart. For example, a 900x700 form holding a 700x500 panel gives 900-700+10 = 210
            // and 700-500+10 = 210.
            int iFormToChartTreadY = Size.Width - panelChart.Width + 10;
            int iFormToChartTreadX = Size.Height - (panelChart.Height) + 10;
            // Width and height of the border and title bar, that is, the part of the form outside
            // its client area.
            int iformwidth = Size.Width - ClientSize.Width;
            int iFormHeight = Size.Height - ClientSize.Height;
            panelChart.Size = Chart.Size;
            // A chart too wide for the screen is cut to fit, and the panel grows by a scrollbar's
            // height to make room for the horizontal scrollbar. With a 1280 wide work area, a
            // 1200x600 chart, a margin of 210 and a border of 16, the panel becomes 1054 wide and
            // 600 plus the scrollbar height tall, and the form moves to the left edge.
            if ((panelChart.Size.Width + iFormToChartTreadY) > iScreenWidth)
            {
                panelChart.Size = new Size(iScreenWidth - iFormToChartTreadY -iformwidth  , panelChart.Size.Height + iScrollbarHeight);
                Location = new Point(0, Location.Y);
            }
            // Same rule for height: the panel is cut to the work area and widened by a vertical
            // scrollbar's width, and the form moves to the top.
            if ((panelChart.Size.Height + iFormToChartTreadX) > iScreenHeight)
            {
                panelChart.Size = new Size(panelChart.Size.Width + iScrollbarWidth , iScreenHeight - iFormToChartTreadX- iFormHeight );
                Location = new Point(Location.X, 0);
            }
            // The form size is the panel size plus the original margins, raised to minFormSize in
            // each direction so a small chart still leaves room for the controls.
            int wizFormWidth = panelChart.Width + iFormToChartTreadY;
            int wizFormHeight = panelChart.Height + iFormToChartTreadX;
            if (wizFormWidth < minFormSize.Width)
            {
                wizFormWidth = minFormSize.Width;
            }
            if (wizFormHeight < minFormSize.Height)
            {
                wizFormHeight = minFormSize.Height;
            }
            Size = new Size(wizFormWidth, wizFormHeight);
            // The preview chart is stripped of its context menu and its copy, print and save
            // buttons. It is sized like Chart and placed in the auto-scrolling panelChart, so a
            // cut-down panel scrolls instead of shrinking the chart.
            gsWizardChart.Chart.RunTimeProperties.ContextMenuItems = Charting.ContextMenuItem.None;
            gsWizardChart.EnableCopyButton = false;
            gsWizardChart.EnablePrintButton  = false;
            gsWizardChart.EnableSaveButton  =false;
            gsWizardChart.Size = Chart.Size;
            panelChart.AutoScroll = true;
            panelChart.Controls.Add(gsWizardChart);
            gsWizardChart.Chart.Size = Chart.Size;
            // Passing false resumes layout without forcing an immediate layout pass.
            panelChart.ResumeLayout(false);
            // The loaders run in this fixed order. The data dialog is bound to the preview chart,
            // not to Chart, so data edits go to the preview.
            LoadSettings();
            dlgData = new Wizard.DataDialog(gsWizardChart.Chart);
            LoadMarkerListDefaults();
            LoadSeriesDefaults();
            LoadTrendDefaults();
            InitControls();
            ApplyDefaultTemplateAndColorScheme();
            LoadMarkers();
            SelectTab("General");
            FillDefaultValues();
            // Custom data label series are loaded only when Chart carries custom data, and
            // IsCustomValue is set first.
            if (Chart.CustomDataList.Count > 0)
            {
                IsCustomValue = true;
                LoadCustomDataLabelSeries();
            }
            // The default path addresses series 0, 1 and 2, so it relies on the preview holding at
            // least three series after AddSeriesRandom. ResourceManager.GetString returns null for
            // a key that is not in the resource set.
            if (DefaultLoad)
            {
                gsWizardChart.Chart.AddSeriesRandom();
                gsWizardChart.Chart.GetSeriesDrawing(0).PieLabelLineLength  = 20;
                resourceManager = new ResourceManager("GSWizardResource", Assembly.GetExecutingAssembly());
                gsWizardChart.Chart.ChartTitle.Text = resourceManager.GetString("ChartTitle_Text");
                gsWizardChart.Chart.GetSeriesDrawing(0).SeriesName = resourceManager.GetString("Chart_Series_1_Name_Text");
                gsWizardChart.Chart.GetSeriesDrawing(1).SeriesName = resourceManager.GetString("Chart_Series_2_Name_Text");
                gsWizardChart.Chart.GetSeriesDrawing(2).SeriesName = resourceManager.GetString("Chart_Series_3_Name_Text");
            }
            RefreshPieCharts();
            // The loop is bounded by Chart's series count, not the preview's. Each property copy
            // is in its own try, so a failure on one series or one property skips only that copy.
            for (int i = 0; i < Chart.SeriesDrawingList.Count; i++)
            {
                try
                {
                    gsWizardChart.Chart.GetSeriesDrawing(i).MarkerLabelsOn = Chart.GetSeriesDrawing(i).MarkerLabelsOn;
                }
                catch
                {
                }
                try
                {
                    gsWizardChart.Chart.GetSeriesDrawing(i).SymbolsOn = Chart.GetSeriesDrawing(i).SymbolsOn;
                }

                catch
                {
                }
            }
            // The layout is recalculated after the copied flags are applied and before the panels
            // are positioned.
            gsWizardChart.Chart.RecalcLayout();
            // Centres the chart panel vertically in panelBody with integer division. The result is
            // negative when the chart panel is taller than the body.
            panelChart.Top = Convert.ToInt32(((panelBody.Height - panelChart.Height) / 2));
            // The button area starts at half the form width, for example at 400 for an 800 wide
            // form.
            panelButtonArea.Left = int.Parse((wizFormWidth / 2).ToString ());
            if (!IsWizardAsApplication )
            {
                // Outside application mode the button area is narrowed by the save image width
                // plus 5. In application mode it gets a fixed left position instead.
                panelButtonArea.Width = panelButtonArea.Width - pictureBoxSaveImage.Width - 5;
            }
            else
            {
               panelButtonArea.Left=376;
            }
            panelTab.Left = Convert.ToInt32((wizFormWidth - panelTab.Width) / 2);
            // Places the close box at 83% of the form width. For example, an 800 wide form gives
            // 800 - 136 = 664.
            pictureBoxClose.Left = wizFormWidth - Convert.ToInt32(0.17 * wizFormWidth);

            // Every option panel is centred vertically in panelBody by the same rule as
            // panelChart.
            panelGeneral.Top = Convert.ToInt32(((panelBody.Height - panelGeneral.Height) / 2));
            panelAxis.Top = Convert.ToInt32(((panelBody.Height - panelAxis.Height) / 2));
            panelAxisPie.Top = Convert.ToInt32(((panelBody.Height - panelAxisPie.Height) / 2));
            panelAxisPolar.Top = Convert.ToInt32(((panelBody.Height - panelAxisPolar.Height) / 2));
            panelAxisRadar.Top = Convert.ToInt32(((panelBody.Height - panelAxisRadar.Height) / 2));
            panelMarkers.Top = Convert.ToInt32(((panelBody.Height - panelMarkers.Height) / 2));
            panelLegends.Top = Convert.ToInt32(((panelBody.Height - panelLegends.Height) / 2));
            panelTitles.Top = Convert.ToInt32(((panelBody.Height - panelTitles.Height) / 2));
            panelBackground.Top = Convert.ToInt32(((panelBody.Height - panelBackground.Height) / 2));
            panelStatistics.Top = Convert.ToInt32(((panelBody.Height - panelStatistics.Height) / 2));
            panelAnnotations.Top = Convert.ToInt32(((panelBody.Height - panelAnnotations.Height) / 2));
            panel3D.Top = Convert.ToInt32(((panelBody.Height - panel3D.Height) / 2));

            // Right-aligns the auto-run check box with the button area and puts it 8 pixels above
            // it.
            chkAutoRun.Left = panelButtonArea.Left+ panelButtonArea.Width - chkAutoRun.Width;
            chkAutoRun.Top = panelButtonArea.Top - chkAutoRun.Height-8;

            // Each tab strip ends one pixel past its panel's left edge, so the two overlap by one
            // pixel. The title strip sits 16 pixels down and the other two 12.
            panelTitlesTab.Left = panelTitles.Left - panelTitlesTab.Width + 1;
            panelTitlesTab.Top = panelTitles.Top + 16;
            panelBackgroundTab.Left = panelBackground.Left - panelBackgroundTab.Width + 1;
            panelBackgroundTab.Top = panelBackground.Top + 12;
            panelStatisticsTab.Left = panelStatistics.Left - panelStatisticsTab.Width + 1;
            panelStatisticsTab.Top = panelStatistics.Top + 12;
           
            // Environment.Version reports the runtime version. On 1.1 these controls get
            // transparent backgrounds.
            if (Environment.Version.Minor == 1 && Environment.Version.Major == 1)
            {
                panelButtonArea.BackColor = Color.Transparent;
                panelGeneral.BackColor = Color.Transparent;
                pictureBoxTabTransparent.BackColor = Color.Transparent;
                pictureBoxClose.BackColor = Color.Transparent;
            }
            else if (Environment.Version.Minor == 0 && Environment.Version.Major == 1)
            {
                // On runtime 1.0 the tab strip, close box, option panels and buttons are moved
                // onto the form itself. Each panel's Top is raised by panelTop.Height so it stays
                // below the top area once it is measured from the form.
                pictureBoxTabTransparent.BackColor = Color.FromArgb(86, 148, 238);
                SetControlsBackgroundForOldVersion();
                panelTab.Parent = this;
                panelTab.BringToFront();
                pictureBoxClose.Parent = this;
                pictureBoxClose.BringToFront();
                pictureBoxClose.Cursor = Cursors.Hand;
                panel3D.Parent = this;
                panel3D.Top = panelTop.Height + panel3D.Top;
                panel3D.BringToFront();

                panelAnnotations.Parent = this;
                panelAnnotations.Top = panelTop.Height + panelAnnotations.Top;
                panelAnnotations.BringToFront();

                panelLegends.Parent = this;
                panelLegends.Top = panelTop.Height + panelLegends.Top;
                panelLegends.BringToFront();

                panelMarkers.Parent = this;
                panelMarkers.Top = panelTop.Height + panelMarkers.Top;
                panelMarkers.BringToFront();

                panelAxis.Parent = this;
                panelAxis.Top = panelTop.Height + panelAxis.Top;
                panelAxis.BringToFront();

                panelAxisPie.Parent = this;
                panelAxisPie.Top = panelTop.Height + panelAxisPie.Top;
                panelAxisPie.BringToFront();

                panelAxisPolar.Parent = this;
                panelAxisPolar.Top = panelTop.Height + panelAxisPolar.Top;
                panelAxisPolar.BringToFront();

                panelAxisRadar.Parent = this;
                panelAxisRadar.Top = panelTop.Height + panelAxisRadar.Top;
                panelAxisRadar.BringToFront();

                panelGeneral.Parent = this;
                panelGeneral.Top = panelTop.Height + panelGeneral.Top;
                panelGeneral.BringToFront();

                // panelButtonArea is moved to form coordinates first. Each button below keeps its
                // old position relative to that area, so adding the area's now-updated Top and
                // Left places it in the same spot on the form. This is why this step must come
                // before the buttons.
                panelButtonArea.Parent = this;
                panelButtonArea.Top = panelBottom.Top + panelButtonArea.Top;
                panelButtonArea.BringToFront();

                pictureBoxHelp.Parent = this;
                pictureBoxHelp.Top = panelButtonArea.Top + pictureBoxHelp.Top;
                pictureBoxHelp.Left = panelButtonArea.Left + pictureBoxHelp.Left;
                pictureBoxHelp.BringToFront();

                pictureBoxTemplate.Parent = this;
                pictureBoxTemplate.Top = panelButtonArea.Top + pictureBoxTemplate.Top;
                pictureBoxTemplate.Left = panelButtonArea.Left + pictureBoxTemplate.Left;
                pictureBoxTemplate.BringToFront();

                pictureBoxData.Parent = this;
                pictureBoxData.Top = panelButtonArea.Top + pictureBoxData.Top;
                pictureBoxData.Left = panelButtonArea.Left + pictureBoxData.Left;
                pictureBoxData.BringToFront();

                pictureBoxFinish.Parent = this;
                pictureBoxFinish.Top = panelButtonArea.Top + pictureBoxFinish.Top;
                pictureBoxFinish.Left = panelButtonArea.Left + pictureBoxFinish.Left;
                pictureBoxFinish.BringToFront();

                pictureBoxPrint.Parent = this;
                pictureBoxPrint.Top = panelButtonArea.Top + pictureBoxPrint.Top;
                pictureBoxPrint.Left = panelButtonArea.Left + pictureBoxPrint.Left;
                pictureBoxPrint.BringToFront();

                pictureBoxSaveImage.Parent = this;
                pictureBoxSaveImage.Top = panelButtonArea.Top + pictureBoxSaveImage.Top;
                pictureBoxSaveImage.Left = panelButtonArea.Left + pictureBoxSaveImage.Left;
                pictureBoxSaveImage.BringToFront();

                chkAutoRun.Parent = this;
                chkAutoRun.Left = panelButtonArea.Left + panelButtonArea.Width - chkAutoRun.Width;
                chkAutoRun.Top = panelButtonArea.Top - chkAutoRun.Height - 8;
                chkAutoRun.BringToFront();
                // After its buttons and the check box have been moved out, the button area itself
                // is hidden.
                panelButtonArea.Visible = false;
            }
            // On every runtime the statistics, background and titles panels move onto the form and
            // are shifted down by panelTop.Height. Their tab strips are placed again afterwards
            // because they depend on the panels' new Top values.
            panelStatistics.Parent = this;
            panelStatistics.Top = panelTop.Height + panelStatistics.Top;
            panelStatistics.BringToFront();
            panelStatisticsTab.Parent = this;
            panelStatisticsTab.Left = panelStatistics.Left - panelStatisticsTab.Width + 1;
            panelStatisticsTab.Top = panelStatistics.Top + 12;
            panelStatisticsTab.BringToFront();

            panelBackground.Parent = this;
            panelBackground.Top = panelTop.Height + panelBackground.Top;
            panelBackground.BringToFront();
            panelBackgroundTab.Parent = this;
            panelBackgroundTab.Left = panelBackground.Left - panelBackgroundTab.Width + 1;
            panelBackgroundTab.Top = panelBackground.Top + 12;
            panelBackgroundTab.BringToFront();

            panelTitles.Parent = this;
            panelTitles.Top = panelTop.Height + panelTitles.Top;
            panelTitles.BringToFront();
            panelTitlesTab.Parent = this;
            panelTitlesTab.Left = panelTitles.Left - panelTitlesTab.Width + 1;
            panelTitlesTab.Top = panelTitles.Top + 16;
            panelTitlesTab.BringToFront();

            // The background sub-pages all take panelBackground's location, so they sit exactly on
            // top of one another, and the container panel is then hidden.
            panelBackgroundPageBackground.Parent = this;
            panelBackgroundPageBackground.Location = panelBackground.Location;
            panelBackgroundPageBorder.Parent = this;
            panelBackgroundPageBorder.Location = panelBackground.Location;
            panelBackgroundGridBackground.Parent = this;
            panelBackgroundGridBackground.Location = panelBackground.Location;
            panelBackgroundGridBorder.Parent = this;
            panelBackgroundGridBorder.Location = panelBackground.Location;
            panelBackgroundAxisBackground.Parent = this;
            panelBackgroundAxisBackground.Location = panelBackground.Location;

            panelBackground.Visible = false;

            // Title sub-pages are stacked on panelTitles' location in the same way, and
            // panelTitles is hidden.
            panelTitlesChartTitle.Parent = this;
            panelTitlesChartTitle.Location = panelTitles.Location;
            panelTitlesBottomTitle.Parent = this;
            panelTitlesBottomTitle.Location = panelTitles.Location;
            panelTitlesLeftTitle.Parent = this;
            panelTitlesLeftTitle.Location = panelTitles.Location;
            panelTitlesChartTitleBackground.Parent = this;
            panelTitlesChartTitleBackground.Location = panelTitles.Location;
            panelTitlesChartTitleBorder.Parent = this;
            panelTitlesChartTitleBorder.Location = panelTitles.Location;
            panelTitles.Visible = false;

            // Statistics sub-pages are stacked on panelStatistics' location, and panelStatistics
            // is hidden.
            panelStatisticsErrorBarX.Parent = this;
            panelStatisticsErrorBarX.Location = panelStatistics.Location;
            panelStatisticsErrorBarY.Parent = this;
            panelStatisticsErrorBarY.Location = panelStatistics.Location;
            panelStatisticsMinMax.Parent = this;
            panelStatisticsMinMax.Location = panelStatistics.Location;
            panelStatisticsMovingAverageTrend.Parent = this;
            panelStatisticsMovingAverageTrend.Location = panelStatistics.Location;
            panelStatisticsStandardDeviation.Parent = this;
            panelStatisticsStandardDeviation.Location = panelStatistics.Location;
            panelStatisticsTrendMean.Parent = this;
            panelStatisticsTrendMean.Location = panelStatistics.Location;
            panelStatistics.Visible = false;

            // Redraw is turned back on only after the user controls are loaded. IsDirty is then
            // reset to false, since the setup steps above may have set it.
            LoadUserControls();
            _redraw = true;
            _redrawPaint = true;
            IsDirty = false;
            // When the wizard runs as an application, it gets its own taskbar entry.
            if(IsWizardAsApplication)
            {
                ShowInTaskbar = true;
            }
            // On runtime major version 2, DisableVisualStyles is called on each listed combo box.
            if (Environment.Version.Major == 2)
            {
                UxThemeStyle uxtstyle = new UxThemeStyle();
                uxtstyle.DisableVisualStyles(cboProjectionType);
                uxtstyle.DisableVisualStyles(cboIconAlignment);
                uxtstyle.DisableVisualStyles(cboIconType);
                uxtstyle.DisableVisualStyles(cboErrorBarTypeY);
                uxtstyle.DisableVisualStyles(cboErrorBarXType);
                uxtstyle.DisableVisualStyles(cboStandardDeviationSeries);
                uxtstyle.DisableVisualStyles(cboStandardDeviationLineDashStyle);
                uxtstyle.DisableVisualStyles(cboMinMaxSeries);
                uxtstyle.DisableVisualStyles(cboMinMaxLineDashStyle);
                uxtstyle.DisableVisualStyles(cboMATSeries);
                uxtstyle.DisableVisualStyles(cboMATLineDashStyle);
                uxtstyle.DisableVisualStyles(cboQuickLayout);
                uxtstyle.DisableVisualStyles(cboAxisPolarRadialAxisPosition);
                uxtstyle.DisableVisualStyles(cboAxisPolarAngularStartPosition);
                uxtstyle.DisableVisualStyles(cboAxisRadarRotationDirection);
                uxtstyle.DisableVisualStyles(cboTrendMeanSeries);
                uxtstyle.DisableVisualStyles(cboTrendMeanLineDashStyle);
                uxtstyle.DisableVisualStyles(cboErrorBarYLineDashStyle);
                uxtstyle.DisableVisualStyles(cboErrorBarXLineDashStyle);
                uxtstyle.DisableVisualStyles(cboColors);
                uxtstyle.DisableVisualStyles(cboTemplates);
                uxtstyle.DisableVisualStyles(comboBoxPieAxisDirection);
                uxtstyle.DisableVisualStyles(comboBoxPieAxisLabelLocation);
                uxtstyle.DisableVisualStyles(comboBoxPieAxisStartPosition);
            }
        }
    }
}
#pragma warning restore 1591

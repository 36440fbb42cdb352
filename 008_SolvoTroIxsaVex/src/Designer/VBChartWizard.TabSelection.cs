/*
 * Drives tab switching in the chart wizard. A tab name decides which header images show their
 * highlighted (blue) or plain (white) variant, which settings panel is raised, and which editor
 * controls are attached to it. Each tab has a fixed index held in intSelectedTab: General 0, Axis
 * 1, Markers 2, Legends 3, Title 4, Background 5, Statistics 6, Annotations 7, 3D 8. Each switch
 * passes the index being left to HideShowTabs and then stores the new index, so tab changes go
 * through SelectTab to keep that index in step with what is shown. The click handlers for the 3D
 * and annotation headers prepare their panel's data first and then call SelectTab.
 */
using System;
using System.Drawing;
using System.Drawing.Design;
using System.Windows.Forms;

namespace SolvoTro.IxsaVex.Designer
{
    public partial class VBChartWizard : WizardBaseChartDesigner
    {
        /// <summary>
        /// Switches the visible tab to TabName. The redraw flags are cleared and form layout is
        /// suspended for the whole switch, then restored at the end. Within a case the order is:
        /// attach any editor controls still missing, swap the header images so only the chosen tab
        /// shows blue, raise the tab's panel, call HideShowTabs with the previous index, and record
        /// the new index. A name that matches no case changes only the flags: _redraw ends true,
        /// _redrawPaint stays false, and intSelectedTab keeps its value.
        /// </summary>
        private void SelectTab(string TabName)
        {
            // Both flags are false while controls are rearranged. Only _redraw is set back
            // unconditionally after the switch; _redrawPaint is set by the matching case.
            _redraw = false;
            _redrawPaint = false;
            // Suspending layout here batches the many Visible and BringToFront changes below into
            // one layout pass at ResumeLayout(true).
            SuspendLayout();

            // Names are matched exactly and case-sensitively. For example, "Title" selects the
            // titles tab, while "Titles" falls through every case.
            switch (TabName)
            {
                case "General":
                    // For each header exactly one of its two images ends up visible: blue for the
                    // chosen tab, white for every other tab. Here General shows blue and the other
                    // eight show white.
                    picBoxGeneralBlue.Visible = true;
                    picBox3DWhite.Visible = true;
                    picBoxAnnotationWhite.Visible = true;
                    picBoxStatisticsWhite.Visible = true;
                    picBoxAxisWhite.Visible = true;
                    picBoxMarkersWhite.Visible = true;
                    picBoxLegendsWhite.Visible = true;
                    picBoxTitlesWhite.Visible = true;
                    picBoxBackgroundWhite.Visible = true;

                    // Only this case also brings the visible header images to the front, raising
                    // them above the hidden variants in z-order; the other cases rely on Visible
                    // alone.
                    picBoxGeneralBlue.BringToFront();
                    picBox3DWhite.BringToFront();
                    picBoxAnnotationWhite.BringToFront();
                    picBoxStatisticsWhite.BringToFront();
                    picBoxAxisWhite.BringToFront();
                    picBoxMarkersWhite.BringToFront();
                    picBoxLegendsWhite.BringToFront();
                    picBoxTitlesWhite.BringToFront();
                    picBoxBackgroundWhite.BringToFront();

                    picBoxGeneralWhite.Visible = false;
                    picBox3DBlue.Visible = false;
                    picBoxAnnotationBlue.Visible = false;
                    picBoxStatisticsBlue.Visible = false;
                    picBoxAxisBlue.Visible = false;
                    picBoxMarkersBlue.Visible = false;
                    picBoxLegendsBlue.Visible = false;
                    picBoxTitlesBlue.Visible = false;
                    picBoxBackgroundBlue.Visible = false;
                    // Set after the header images are swapped and before the panel is loaded and
                    // shown.
                    _redrawPaint = true;
                    // The General panel's layout is held while LoadGeneral fills it, so the panel
                    // is laid out once as it becomes visible.
                    panelGeneral.SuspendLayout();
                    LoadGeneral();
                    panelGeneral.Visible = true;
                    panelGeneral.BringToFront();
                    panelGeneral.ResumeLayout(true);

                    // HideShowTabs receives the index of the tab being left. When intSelectedTab
                    // is already 0 there is no other previous tab, so each index from 1 through 8
                    // is passed instead of a single one.
                    if (intSelectedTab != 0)
                    {
                        HideShowTabs(intSelectedTab);
                    }
                    else
                    {
                        HideShowTabs(1);
                        HideShowTabs(2);
                        HideShowTabs(3);
                        HideShowTabs(4);
                        HideShowTabs(5);
                        HideShowTabs(6);
                        HideShowTabs(7);
                        HideShowTabs(8);
                    }

                    // Recorded last so the HideShowTabs calls above still see the previous index;
                    // every case keeps this order.
                    intSelectedTab = 0;
                    break;
                // Axis attaches one text-format editor per axis but raises no panel of its own
                // here. Apart from the header images, it only calls HideShowTabs with the previous
                // index.
                case "Axis":
                    // Any exception in the attach steps is swallowed by the empty catch below. The
                    // remaining attachments in the same try block are then skipped, but the header
                    // images and tab index are still updated.
                    try
                    {
                        // The Contains check makes attachment happen once. On the first visit the
                        // editor is bound to the chart under a key and added; on later visits it
                        // is already a child, so it is neither re-added nor reconfigured.
                        if (!panelXAxisTextFormat.Contains(textFormatXAxisCtrl))
                        {
                            // The key string tells the editor which chart setting it edits. Every
                            // editor in this method is given the same chart instance,
                            // gsWizardChart.Chart.
                            textFormatXAxisCtrl.SetControlProperties("XAxisTextFormat", gsWizardChart.Chart);
                            panelXAxisTextFormat.Controls.Add(textFormatXAxisCtrl);
                            // Position is set after the control joins the panel, placing it 1
                            // pixel from the left and 20 from the top of its host panel.
                            textFormatXAxisCtrl.Left = 1;
                            textFormatXAxisCtrl.Top = 20;
                        }

                        if (!panelYAxisTextFormat.Contains(textFormatYAxisCtrl))
                        {
                            textFormatYAxisCtrl.SetControlProperties("YAxisTextFormat", gsWizardChart.Chart);
                            panelYAxisTextFormat.Controls.Add(textFormatYAxisCtrl);
                            textFormatYAxisCtrl.Left = 1;
                            textFormatYAxisCtrl.Top = 20;
                        }

                        if (!panelZAxisTextFormat.Contains(textFormatZAxisCtrl))
                        {
                            textFormatZAxisCtrl.SetControlProperties("ZAxisTextFormat", gsWizardChart.Chart);
                            panelZAxisTextFormat.Controls.Add(textFormatZAxisCtrl);
                            textFormatZAxisCtrl.Left = 1;
                            textFormatZAxisCtrl.Top = 20;
                        }
                    }
                    catch { }
                    
                    picBoxGeneralWhite.Visible = true;
                    picBox3DWhite.Visible = true;
                    picBoxAnnotationWhite.Visible = true;
                    picBoxStatisticsWhite.Visible = true;
                    picBoxAxisBlue.Visible = true;
                    picBoxMarkersWhite.Visible = true;
                    picBoxLegendsWhite.Visible = true;
                    picBoxTitlesWhite.Visible = true;
                    picBoxBackgroundWhite.Visible = true;
                    picBoxGeneralBlue.Visible = false;
                    picBox3DBlue.Visible = false;
                    picBoxAnnotationBlue.Visible = false;
                    picBoxStatisticsBlue.Visible = false;
                    picBoxAxisWhite.Visible = false;
                    picBoxMarkersBlue.Visible = false;
                    picBoxLegendsBlue.Visible = false;
                    picBoxTitlesBlue.Visible = false;
                    picBoxBackgroundBlue.Visible = false;
                    _redrawPaint = true;
                    // Passed the index of the tab being left. For example, switching from Markers
                    // (2) to Axis calls HideShowTabs(2) and then stores 1.
                    HideShowTabs(intSelectedTab);
                    intSelectedTab = 1;

                    break;
                // Markers has no editors to attach. Like General, it fills its panel with
                // LoadMarkers while the panel's layout is suspended.
                case "Markers":
                    picBoxGeneralWhite.Visible = true;
                    picBox3DWhite.Visible = true;
                    picBoxAnnotationWhite.Visible = true;
                    picBoxAxisWhite.Visible = true;
                    picBoxMarkersBlue.Visible = true;
                    picBoxLegendsWhite.Visible = true;
                    picBoxTitlesWhite.Visible = true;
                    picBoxBackgroundWhite.Visible = true;
                    picBoxStatisticsWhite.Visible = true;
                    picBoxGeneralBlue.Visible = false;
                    picBox3DBlue.Visible = false;
                    picBoxAnnotationBlue.Visible = false;
                    picBoxStatisticsBlue.Visible = false;
                    picBoxAxisBlue.Visible = false;
                    picBoxMarkersWhite.Visible = false;
                    picBoxLegendsBlue.Visible = false;
                    picBoxTitlesBlue.Visible = false;
                    picBoxBackgroundBlue.Visible = false;
                    _redrawPaint = true;
                    panelMarkers.SuspendLayout();
                    LoadMarkers();
                    panelMarkers.Visible = true;
                    panelMarkers.BringToFront();
                    panelMarkers.ResumeLayout(true);
                    HideShowTabs(intSelectedTab);
                    intSelectedTab = 2;

                    break;
                // Legends attaches background, border and text-format editors. Only the
                // text-format editor is given an explicit position; the other two keep whatever
                // location they already have.
                case "Legends":
                    try
                    {
                        if (!panelLegendBackground.Contains(backgroundLegendCtrl))
                        {
                            backgroundLegendCtrl.SetControlProperties("LegendBackground", gsWizardChart.Chart);
                            panelLegendBackground.Controls.Add(backgroundLegendCtrl);
                        }

                        if (!panelLegendBorder.Contains(borderLegendCtrl))
                        {
                            borderLegendCtrl.SetControlProperties("LegendBorder", gsWizardChart.Chart);
                            panelLegendBorder.Controls.Add(borderLegendCtrl);
                        }

                        if (!panelLegendTextFormat.Contains(textFormatLegendCtrl))
                        {
                            textFormatLegendCtrl.SetControlProperties("LegendTextFormat", gsWizardChart.Chart);
                            panelLegendTextFormat.Controls.Add(textFormatLegendCtrl);
                            textFormatLegendCtrl.Left = 1;
                            textFormatLegendCtrl.Top = 20;
                        }
                    }
                    catch { }
                    
                    picBoxGeneralWhite.Visible = true;
                    picBox3DWhite.Visible = true;
                    picBoxAnnotationWhite.Visible = true;
                    picBoxStatisticsWhite.Visible = true;
                    picBoxAxisWhite.Visible = true;
                    picBoxMarkersWhite.Visible = true;
                    picBoxLegendsBlue.Visible = true;
                    picBoxTitlesWhite.Visible = true;
                    picBoxBackgroundWhite.Visible = true;
                    picBoxGeneralBlue.Visible = false;
                    picBox3DBlue.Visible = false;
                    picBoxAnnotationBlue.Visible = false;
                    picBoxStatisticsBlue.Visible = false;
                    picBoxAxisBlue.Visible = false;
                    picBoxMarkersBlue.Visible = false;
                    picBoxLegendsWhite.Visible = false;
                    picBoxTitlesBlue.Visible = false;
                    picBoxBackgroundBlue.Visible = false;
                    _redrawPaint = true;
                    // Unlike Markers, no load routine is called here; the panel is only made
                    // visible and raised.
                    panelLegends.SuspendLayout();
                    panelLegends.Visible = true;
                    panelLegends.BringToFront();
                    panelLegends.ResumeLayout(true);
                    HideShowTabs(intSelectedTab);
                    intSelectedTab = 3;

                    break;
                // Title attaches three text-format editors, one each for the chart, bottom and
                // left titles, plus a background editor and a border editor.
                case "Title":
                    try
                    {
                        // The three title editors sit at the same offset, 131 pixels from the top
                        // of their panels, lower than the 20-pixel offset used for the axis and
                        // legend editors.
                        if (!panelTitlesChartTitle.Contains(textFormatStyleChartTitle))
                        {
                            textFormatStyleChartTitle.SetControlProperties("ChartTitle", gsWizardChart.Chart);
                            panelTitlesChartTitle.Controls.Add(textFormatStyleChartTitle);
                            textFormatStyleChartTitle.Left = 1;
                            textFormatStyleChartTitle.Top = 131;
                        }

                        if (!panelTitlesBottomTitle.Contains(textFormatStyleBottomTitle))
                        {
                            textFormatStyleBottomTitle.SetControlProperties("BottomTitle", gsWizardChart.Chart);
                            panelTitlesBottomTitle.Controls.Add(textFormatStyleBottomTitle);
                            textFormatStyleBottomTitle.Left = 1;
                            textFormatStyleBottomTitle.Top = 131;
                        }

                        if (!panelTitlesLeftTitle.Contains(textFormatStyleLeftTitle))
                        {
                            textFormatStyleLeftTitle.SetControlProperties("LeftTitle", gsWizardChart.Chart);
                            panelTitlesLeftTitle.Controls.Add(textFormatStyleLeftTitle);
                            textFormatStyleLeftTitle.Left = 1;
                            textFormatStyleLeftTitle.Top = 131;
                        }

                        if (!panelTitlesChartTitleBackground.Contains(backgroundTitleCtrl))
                        {
                            backgroundTitleCtrl.SetControlProperties("TitleBackground", gsWizardChart.Chart);
                            panelTitlesChartTitleBackground.Controls.Add(backgroundTitleCtrl);
                            // The host panel's background is made transparent only when the editor
                            // is first attached; afterwards the Contains check skips this line.
                            panelTitlesChartTitleBackground.BackColor = Color.Transparent;
                        }

                        if (!panelTitlesChartTitleBorder.Contains(borderChartTitleCtrl))
                        {
                            borderChartTitleCtrl.SetControlProperties("TitleBorder", gsWizardChart.Chart);
                            panelTitlesChartTitleBorder.Controls.Add(borderChartTitleCtrl);
                            panelTitlesChartTitleBorder.BackColor = Color.Transparent;
                        }
                    }
                    catch { }

                    picBoxGeneralWhite.Visible = true;
                    picBox3DWhite.Visible = true;
                    picBoxAnnotationWhite.Visible = true;
                    picBoxStatisticsWhite.Visible = true;
                    picBoxAxisWhite.Visible = true;
                    picBoxMarkersWhite.Visible = true;
                    picBoxLegendsWhite.Visible = true;
                    picBoxTitlesBlue.Visible = true;
                    picBoxBackgroundWhite.Visible = true;
                    picBoxGeneralBlue.Visible = false;
                    picBox3DBlue.Visible = false;
                    picBoxAnnotationBlue.Visible = false;
                    picBoxStatisticsBlue.Visible = false;
                    picBoxAxisBlue.Visible = false;
                    picBoxMarkersBlue.Visible = false;
                    picBoxLegendsBlue.Visible = false;
                    picBoxTitlesWhite.Visible = false;
                    picBoxBackgroundBlue.Visible = false;
                    _redrawPaint = true;
                    // The titles panel is shown without suspending its layout, as are the
                    // Background and Statistics panels.
                    panelTitlesTab.Visible = true;
                    panelTitlesTab.BringToFront();
                    HideShowTabs(intSelectedTab);
                    intSelectedTab = 4;

                    break;
                // Background is the only case that sets _redrawPaint before the attach block. The
                // flag stays true while the five editors are attached, is cleared while the header
                // images are swapped, and is set again before the panel is shown.
                case "Background":
                    _redrawPaint = true;
                    try
                    {
                        if (!panelBackgroundPageBackground.Contains(backgroundPageCtrl))
                        {
                            backgroundPageCtrl.SetControlProperties("PageBackground", gsWizardChart.Chart);
                            panelBackgroundPageBackground.Controls.Add(backgroundPageCtrl);
                            panelBackgroundPageBackground.BackColor = Color.Transparent;
                        }

                        if (!panelBackgroundGridBackground.Contains(backgroundGridCtrl))
                        {
                            backgroundGridCtrl.SetControlProperties("GridBackground", gsWizardChart.Chart);
                            panelBackgroundGridBackground.Controls.Add(backgroundGridCtrl);
                            panelBackgroundGridBackground.BackColor = Color.Transparent;
                        }

                        if (!panelBackgroundAxisBackground.Contains(backgroundAxisCtrl))
                        {
                            backgroundAxisCtrl.SetControlProperties("AxisBackground", gsWizardChart.Chart);
                            panelBackgroundAxisBackground.Controls.Add(backgroundAxisCtrl);
                            // Only the axis background editor gets a position, 50 pixels from the
                            // top of its panel. The page and grid editors instead make their host
                            // panels transparent.
                            backgroundAxisCtrl.Top = 50;
                        }

                        if (!panelBackgroundPageBorder.Contains(borderPageCtrl))
                        {
                            borderPageCtrl.SetControlProperties("PageBorder", gsWizardChart.Chart);
                            panelBackgroundPageBorder.Controls.Add(borderPageCtrl);
                            panelBackgroundPageBorder.BackColor = Color.Transparent;
                        }

                        if (!panelBackgroundGridBorder.Contains(borderGridCtrl))
                        {
                            borderGridCtrl.SetControlProperties("GridBorder", gsWizardChart.Chart);
                            panelBackgroundGridBorder.Controls.Add(borderGridCtrl);
                            panelBackgroundGridBorder.BackColor = Color.Transparent;
                        }
                    }
                    catch { }

                    _redrawPaint = false;
                    picBoxGeneralWhite.Visible = true;
                    picBox3DWhite.Visible = true;
                    picBoxAnnotationWhite.Visible = true;
                    picBoxStatisticsWhite.Visible = true;
                    picBoxAxisWhite.Visible = true;
                    picBoxMarkersWhite.Visible = true;
                    picBoxLegendsWhite.Visible = true;
                    picBoxTitlesWhite.Visible = true;
                    picBoxBackgroundBlue.Visible = true;
                    picBoxGeneralBlue.Visible = false;
                    picBox3DBlue.Visible = false;
                    picBoxAnnotationBlue.Visible = false;
                    picBoxStatisticsBlue.Visible = false;
                    picBoxAxisBlue.Visible = false;
                    picBoxMarkersBlue.Visible = false;
                    picBoxLegendsBlue.Visible = false;
                    picBoxTitlesBlue.Visible = false;
                    picBoxBackgroundWhite.Visible = false;
                    // Set again here, so after this case _redrawPaint ends true, as in every other
                    // matched case.
                    _redrawPaint = true;
                    panelBackgroundTab.Visible = true;
                    panelBackgroundTab.BringToFront();
                    HideShowTabs(intSelectedTab);
                    intSelectedTab = 5;

                    break;
                // Statistics attaches nothing and loads nothing here; it only swaps the header
                // images and shows its panel.
                case "Statistics":
                    picBoxGeneralWhite.Visible = true;
                    picBox3DWhite.Visible = true;
                    picBoxAnnotationWhite.Visible = true;
                    picBoxStatisticsBlue.Visible = true;
                    picBoxAxisWhite.Visible = true;
                    picBoxMarkersWhite.Visible = true;
                    picBoxLegendsWhite.Visible = true;
                    picBoxTitlesWhite.Visible = true;
                    picBoxBackgroundWhite.Visible = true;
                    picBoxGeneralBlue.Visible = false;
                    picBox3DBlue.Visible = false;
                    picBoxAnnotationBlue.Visible = false;
                    picBoxStatisticsWhite.Visible = false;
                    picBoxAxisBlue.Visible = false;
                    picBoxMarkersBlue.Visible = false;
                    picBoxLegendsBlue.Visible = false;
                    picBoxTitlesBlue.Visible = false;
                    picBoxBackgroundBlue.Visible = false;
                    _redrawPaint = true;
                    panelStatisticsTab.Visible = true;
                    panelStatisticsTab.BringToFront();
                    HideShowTabs(intSelectedTab);
                    intSelectedTab = 6;

                    break;
                // Annotations attaches its three editors here. The annotation list itself is
                // loaded by the header click handler before SelectTab is called.
                case "Annotations":
                    try
                    {
                        if (!panelAnnotationsBackground.Contains(backgroundAnnotationsCtrl))
                        {
                            backgroundAnnotationsCtrl.SetControlProperties("AnnotationsBackground", gsWizardChart.Chart);
                            panelAnnotationsBackground.Controls.Add(backgroundAnnotationsCtrl);
                            panelAnnotationsBackground.BackColor = Color.Transparent;
                        }

                        if (!panelAnnotationsBorder.Contains(borderAnnotationsCtrl))
                        {
                            borderAnnotationsCtrl.SetControlProperties("AnnotationsBorder", gsWizardChart.Chart);
                            panelAnnotationsBorder.Controls.Add(borderAnnotationsCtrl);
                            panelAnnotationsBorder.BackColor = Color.Transparent;
                        }

                        if (!panelAnnotationsTextFormat.Contains(textFormatAnnotationsCtrl))
                        {
                            textFormatAnnotationsCtrl.SetControlProperties("AnnotationsTextFormat", gsWizardChart.Chart);
                            panelAnnotationsTextFormat.Controls.Add(textFormatAnnotationsCtrl);
                            panelAnnotationsTextFormat.BackColor = Color.Transparent;
                            // The text-format editor is placed 10 pixels from the top. Its panel,
                            // like the other two, turns transparent on first attachment.
                            textFormatAnnotationsCtrl.Top = 10;
                        }
                    }
                    catch { }
                    
                    picBoxGeneralWhite.Visible = true;
                    picBox3DWhite.Visible = true;
                    picBoxAnnotationBlue.Visible = true;
                    picBoxStatisticsWhite.Visible = true;
                    picBoxAxisWhite.Visible = true;
                    picBoxMarkersWhite.Visible = true;
                    picBoxLegendsWhite.Visible = true;
                    picBoxTitlesWhite.Visible = true;
                    picBoxBackgroundWhite.Visible = true;
                    picBoxGeneralBlue.Visible = false;
                    picBox3DBlue.Visible = false;
                    picBoxAnnotationWhite.Visible = false;
                    picBoxStatisticsBlue.Visible = false;
                    picBoxAxisBlue.Visible = false;
                    picBoxMarkersBlue.Visible = false;
                    picBoxLegendsBlue.Visible = false;
                    picBoxTitlesBlue.Visible = false;
                    picBoxBackgroundBlue.Visible = false;
                    _redrawPaint = true;
                    // Layout of the annotations panel is held only around showing and raising it;
                    // no load runs inside.
                    panelAnnotations.SuspendLayout();
                    panelAnnotations.Visible = true;
                    panelAnnotations.BringToFront();
                    panelAnnotations.ResumeLayout(true);
                    HideShowTabs(intSelectedTab);
                    intSelectedTab = 7;

                    break;
                // 3D shows its panel without loading it. Whether the panel is enabled and loaded
                // is decided by the header click handler below.
                case "3D":
                    picBoxGeneralWhite.Visible = true;
                    picBox3DBlue.Visible = true;
                    picBoxAnnotationWhite.Visible = true;
                    picBoxStatisticsWhite.Visible = true;
                    picBoxAxisWhite.Visible = true;
                    picBoxMarkersWhite.Visible = true;
                    picBoxLegendsWhite.Visible = true;
                    picBoxTitlesWhite.Visible = true;
                    picBoxBackgroundWhite.Visible = true;
                    picBoxGeneralBlue.Visible = false;
                    picBox3DWhite.Visible = false;
                    picBoxAnnotationBlue.Visible = false;
                    picBoxStatisticsBlue.Visible = false;
                    picBoxAxisBlue.Visible = false;
                    picBoxMarkersBlue.Visible = false;
                    picBoxLegendsBlue.Visible = false;
                    picBoxTitlesBlue.Visible = false;
                    picBoxBackgroundBlue.Visible = false;
                    _redrawPaint = true;
                    panel3D.SuspendLayout();
                    panel3D.Visible = true;
                    panel3D.BringToFront();
                    panel3D.ResumeLayout(true);
                    HideShowTabs(intSelectedTab);
                    intSelectedTab = 8;

                    break;
            }
            // One layout pass covers everything changed above. It runs for every name, including
            // one that matches no case.
            ResumeLayout(true);
            // _redraw is re-enabled only after layout resumes, so it stays false throughout the
            // switch.
            _redraw = true;
        }

        /// <summary>
        /// Handles a click on the plain 3D header image. The 3D tab is always selected, but its
        /// settings are loaded and editable only for chart types that IsChart3D accepts. For any
        /// other type the panel is shown disabled, with whatever it held before.
        /// </summary>
        private void picBox3DWhite_Click(object sender, EventArgs e)
        {
            // IsChart3D receives the chart type as its ToString() text, not as the enum value
            // itself.
            if (IsChart3D(gsWizardChart.Chart.ChartType.ToString()))
            {
                panel3D.Enabled = true;
                Load3D();
            }
            else
                panel3D.Enabled = false;

            // Called after the enabled state is set, so the panel already has its final state when
            // SelectTab raises it.
            SelectTab("3D");
        }

        /// <summary>
        /// Handles a click on the plain annotation header image. It reloads the annotation list,
        /// selects a default entry and sub-tab, then switches to the Annotations tab.
        /// </summary>
        private void picBoxAnnotationWhite_Click(object sender, EventArgs e)
        {
            // Loaded before SelectTab, so the list is filled by the time the panel is raised.
            LoadAnnotations();

            // With an empty list the selection is left alone; otherwise the first annotation, at
            // index 0, is selected.
            if (lbAnnotations.Items.Count > 0)
                lbAnnotations.SelectedIndex = 0;

            // The Annotations sub-tab is chosen before the main tab switch, so the panel opens on
            // that sub-tab.
            SelectAnnotationsSubTabs("Annotations");
            SelectTab("Annotations");
        }
    }
}

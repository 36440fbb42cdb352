/*
 * Wires the wizard's mean-trend page, annotations page, window dragging, help button and 3D test
 * to the preview chart held in gsWizardChart. Every edit handler changes the preview chart
 * directly, then calls RecalcLayout and SetIsDirty(true). The trend-mean handlers work on the
 * series picked in cboTrendMeanSeries and find that series' mean trend afresh on each call, so
 * they keep no state of their own. The annotation handlers match list-box positions to
 * AnnotationList positions and rebuild the list box with LoadAnnotations after each change, so
 * both lists must stay in the same order.
 */
using System;
using System.Drawing;
using System.Drawing.Design;
using System.ComponentModel;
using System.Windows.Forms;
using SolvoTro.IxsaVex.Charting;
using SolvoTro.IxsaVex.SeriesData;
using SolvoTro.IxsaVex.Composites;
using SolvoTro.IxsaVex.Designer.Wizard;

namespace SolvoTro.IxsaVex.Designer
{
 public partial class VBChartWizard : WizardBaseChartDesigner
 {
  #region Statistics-Trend/Mean

  /// <summary>
  /// Refills the series and dash-style drop-downs from the preview chart. The page is enabled only
  /// when the chart has at least one series and its type is not Funnel, Radar2D, Pie2D or Pie3D.
  /// </summary>
  private void LoadTrendMean()
  {
   // Load series
   cboTrendMeanSeries.Items.Clear();
   // Item i of the drop-down is series drawing i, so SelectedIndex can be passed straight to
   // GetSeriesDrawing.
   for (int i = 0; i < gsWizardChart.Chart.SeriesDrawingList.Count; i++)
    cboTrendMeanSeries.Items.Add(gsWizardChart.Chart.SeriesDrawingList.GetSeriesDrawing(i).SeriesName);

   // Load line dash style
   cboTrendMeanLineDashStyle.Items.Clear();
   // These are the only dash styles offered; a trend whose DashStyle is not in this list cannot be
   // selected in the drop-down.
   cboTrendMeanLineDashStyle.Items.AddRange(new object[] {System.Drawing.Drawing2D.DashStyle.Solid, 
                 System.Drawing.Drawing2D.DashStyle.Dot, 
                 System.Drawing.Drawing2D.DashStyle.Dash, 
                 System.Drawing.Drawing2D.DashStyle.DashDot, 
                 System.Drawing.Drawing2D.DashStyle.DashDotDot});

   
   if (cboTrendMeanSeries.Items.Count > 0)
   {
    // Selects the first series; Items.Clear left SelectedIndex at -1.
    cboTrendMeanSeries.SelectedIndex = 0;
    if (gsWizardChart.Chart.ChartType != ChartType.Funnel && gsWizardChart.Chart.ChartType != ChartType.Radar2D &&
        gsWizardChart.Chart.ChartType != ChartType.Pie2D && gsWizardChart.Chart.ChartType != ChartType.Pie3D)
     panelStatisticsTrendMean.Enabled = true;
    else
     panelStatisticsTrendMean.Enabled = false;
   }
   else
    panelStatisticsTrendMean.Enabled = false;

  }

  /// <summary>
  /// Returns the first trend of type Mean on the selected series, or null when it has none;
  /// GetTrendMeanIndex searches in the same order, so the two always name the same trend.
  /// </summary>
  private TrendMean GetTrendMeanObject()
  {
   for (int j = 0; j < gsWizardChart.Chart.GetSeriesDrawing(cboTrendMeanSeries.SelectedIndex).TrendCount; j++)
   {
    if (gsWizardChart.Chart.GetSeriesDrawing(cboTrendMeanSeries.SelectedIndex).GetTrend(j).Trendtype == TrendType.Mean)
     return (TrendMean)gsWizardChart.Chart.GetSeriesDrawing(cboTrendMeanSeries.SelectedIndex).GetTrend(j);
   }
   return null;
  }

  /// <summary>
  /// Same search as GetTrendMeanObject, giving the trend's position for RemoveTrend, or -1 when the
  /// series has no mean trend.
  /// </summary>
  private int GetTrendMeanIndex()
  {
   for (int j = 0; j < gsWizardChart.Chart.GetSeriesDrawing(cboTrendMeanSeries.SelectedIndex).TrendCount; j++)
   {
    if (gsWizardChart.Chart.GetSeriesDrawing(cboTrendMeanSeries.SelectedIndex).GetTrend(j).Trendtype == TrendType.Mean)
     return j;
   }
   return -1;
  }

  /// <summary>
  /// Shows the newly selected series' mean trend: when it has one, the controls are enabled and
  /// filled from its line properties; otherwise they are disabled and reset to black, solid,
  /// thickness 1, transparency 0.
  /// </summary>
  private void cboTrendMeanSeries_SelectedIndexChanged(object sender, System.EventArgs e)
  {
   if (GetTrendMeanIndex() != -1)
   {
    colorPickerTrendMeanLineColor.Enabled = true;
    cboTrendMeanLineDashStyle.Enabled = true;
    sliderTrendMeanLineThickness.Enabled = true;
    txtTrendMeanLineThickness.Enabled = true;
    txtTrendMeanTransparency.Enabled = true;
    sliderTrendMeanTransparency.Enabled = true;
    // Checking here finds the mean trend already present, and the check handler adds a trend only
    // when none exists, so no second mean trend is made.
    chkTrendMeanOn.Checked = true;
    TrendMean tm = GetTrendMeanObject();
    colorPickerTrendMeanLineColor.Color = tm.LineProperties.Color;
    cboTrendMeanLineDashStyle.SelectedItem = tm.LineProperties.DashStyle;
    // Convert.ToInt32 rounds to the nearest integer, halves to even: a thickness of 2.5 puts the
    // slider at 2, while the text box shows 2.5.
    sliderTrendMeanLineThickness.Value = System.Convert.ToInt32(tm.LineProperties.Thickness);
    txtTrendMeanLineThickness.Text = tm.LineProperties.Thickness.ToString();
    txtTrendMeanTransparency.Text = tm.LineProperties.Transparency.ToString();
    sliderTrendMeanTransparency.Value = tm.LineProperties.Transparency;
   }
   else
   {
    colorPickerTrendMeanLineColor.Enabled = false;
    cboTrendMeanLineDashStyle.Enabled = false;
    sliderTrendMeanLineThickness.Enabled = false;
    txtTrendMeanLineThickness.Enabled = false;
    txtTrendMeanTransparency.Enabled = false;
    sliderTrendMeanTransparency.Enabled = false;
    // Unchecks only when checked; the series has no mean trend, so the check handler's removal
    // finds nothing to remove.
    if (chkTrendMeanOn.Checked)
     chkTrendMeanOn.Checked = false;

    colorPickerTrendMeanLineColor.Color = Color.Black;
    cboTrendMeanLineDashStyle.SelectedItem = System.Drawing.Drawing2D.DashStyle.Solid;
    sliderTrendMeanLineThickness.Value = 1;
    txtTrendMeanLineThickness.Text = "1";
    txtTrendMeanTransparency.Text = "0";
    sliderTrendMeanTransparency.Value = 0;
   }
   gsWizardChart.Chart.RecalcLayout();
   SetIsDirty(true);
  }

  /// <summary>
  /// Checking adds a mean trend on the Y component to the selected series if it lacks one;
  /// unchecking removes it and resets the controls to their defaults.
  /// </summary>
  private void chkTrendMeanOn_CheckStateChanged(object sender, System.EventArgs e)
  {
   if (chkTrendMeanOn.Checked)
   {
    if (GetTrendMeanObject() == null)
    {
     // The new trend keeps its own default line properties; the controls are not copied into it.
     TrendMean tm = new TrendMean(SeriesComponent.Y);
     gsWizardChart.Chart.GetSeriesDrawing(cboTrendMeanSeries.SelectedIndex).AddTrend(tm);
    }
    colorPickerTrendMeanLineColor.Enabled = true;
    cboTrendMeanLineDashStyle.Enabled = true;
    sliderTrendMeanLineThickness.Enabled = true;
    txtTrendMeanLineThickness.Enabled = true;
    txtTrendMeanTransparency.Enabled = true;
    sliderTrendMeanTransparency.Enabled = true;
   }
   else
   {
    // GetTrendMeanIndex is evaluated twice, once to test and once for RemoveTrend; nothing changes
    // the trend list between the two calls.
    if (GetTrendMeanIndex() != -1)
     gsWizardChart.Chart.GetSeriesDrawing(cboTrendMeanSeries.SelectedIndex).RemoveTrend(GetTrendMeanIndex());
    
    colorPickerTrendMeanLineColor.Enabled = false;
    cboTrendMeanLineDashStyle.Enabled = false;
    sliderTrendMeanLineThickness.Enabled = false;
    txtTrendMeanLineThickness.Enabled = false;
    txtTrendMeanTransparency.Enabled = false;
    sliderTrendMeanTransparency.Enabled = false;
    
    colorPickerTrendMeanLineColor.Color = Color.Black;
    cboTrendMeanLineDashStyle.SelectedItem = System.Drawing.Drawing2D.DashStyle.Solid;
    sliderTrendMeanLineThickness.Value = 1;
    txtTrendMeanLineThickness.Text = "1";
    txtTrendMeanTransparency.Text = "0";
    sliderTrendMeanTransparency.Value = 0;
   }
   gsWizardChart.Chart.RecalcLayout();
   SetIsDirty(true);
  }

  /// <summary>
  /// Each of the following edit handlers writes to the selected series' mean trend only when one
  /// exists, so a control changed while there is none does not touch the chart.
  /// </summary>
  private void colorPickerTrendMeanLineColor_ColorChanged(object sender, System.EventArgs e)
  {
   TrendMean tm = GetTrendMeanObject();
   if (tm != null)
   {
    tm.LineProperties.Color = colorPickerTrendMeanLineColor.Color;
    gsWizardChart.Chart.RecalcLayout();
    SetIsDirty(true);
   }
  }

  private void cboTrendMeanLineDashStyle_SelectedIndexChanged(object sender, System.EventArgs e)
  {
   TrendMean tm = GetTrendMeanObject();
   if (tm != null)
   {
    // The cast holds because the drop-down holds only DashStyle values.
    tm.LineProperties.DashStyle = (System.Drawing.Drawing2D.DashStyle)cboTrendMeanLineDashStyle.SelectedItem;
    gsWizardChart.Chart.RecalcLayout();
    SetIsDirty(true);
   }
  }

  private void sliderTrendMeanLineThickness_Scroll(object sender, System.EventArgs e)
  {
   TrendMean tm = GetTrendMeanObject();
   if (tm != null)
   {
    // The slider gives whole numbers, so the thickness set here is always integral; the text box
    // is kept in step.
    tm.LineProperties.Thickness = (float)sliderTrendMeanLineThickness.Value;
    txtTrendMeanLineThickness.Text = sliderTrendMeanLineThickness.Value.ToString();
    gsWizardChart.Chart.RecalcLayout();
    SetIsDirty(true);
   }
  }

  /// <summary>
  /// Applies a typed thickness when focus leaves the box. Empty text becomes "0", which then fails
  /// the 1 to 40 range; text that is not an integer shows a message and returns focus.
  /// </summary>
  private void txtTrendMeanLineThickness_Leave(object sender, System.EventArgs e)
  {
   int val = 0;
   bool flag = true;
   try
   {
    if (txtTrendMeanLineThickness.Text.Trim() != "")
     val = System.Int32.Parse(txtTrendMeanLineThickness.Text);
    else
    {
     txtTrendMeanLineThickness.Text = "0";
     val = 0;
    }
   }
   catch
   {
    flag = false;
    MessageBox.Show(resourceManager.GetString ("Axis_HelpMsg_IntegerValue_Text"));
    txtTrendMeanLineThickness.Focus();
   }
   if (flag)
   {
    // Accepts 1 through 40 inclusive: "40" is applied, "41" shows the range message and the text
    // returns to the slider's value.
    if ((val >= 1) && (val < 41))
    {
     TrendMean tm = GetTrendMeanObject();
     if (tm != null)
     { 
      tm.LineProperties.Thickness = val;
      sliderTrendMeanLineThickness.Value = val;
      gsWizardChart.Chart.RecalcLayout();
      SetIsDirty(true);
     }
    }
    else
    {
     MessageBox.Show(resourceManager.GetString("Statistics_HelpMsg_Range1-40_Text"));
     flag = false;
    }
   }
   // On any rejection the box is restored from the slider, which still holds the last accepted
   // thickness.
   if (!flag)
    txtTrendMeanLineThickness.Text = sliderTrendMeanLineThickness.Value.ToString();
  }

  private void sliderTrendMeanTransparency_Scroll(object sender, System.EventArgs e)
  {
   TrendMean tm = GetTrendMeanObject();
   if (tm != null)
   {
    tm.LineProperties.Transparency = sliderTrendMeanTransparency.Value;
    txtTrendMeanTransparency.Text = sliderTrendMeanTransparency.Value.ToString();
    gsWizardChart.Chart.RecalcLayout();
    SetIsDirty(true);
   }
  }

  /// <summary>
  /// Same as the thickness box, but the range is 0 through 100, so empty text, turned into "0", is
  /// accepted and applied as full opacity of the transparency value 0.
  /// </summary>
  private void txtTrendMeanTransparency_Leave(object sender, System.EventArgs e)
  {
   int val = 0;
   bool flag = true;
   try
   {
    if (txtTrendMeanTransparency.Text.Trim() != "")
     val = System.Int32.Parse(txtTrendMeanTransparency.Text);
    else
    {
     txtTrendMeanTransparency.Text = "0";
     val = 0;
    }
   }
   catch
   {
    flag = false;
    MessageBox.Show(resourceManager.GetString ("Axis_HelpMsg_IntegerValue_Text"));
    txtTrendMeanTransparency.Focus();
   }

   if (flag)
   {
    if ((val >= 0) && (val < 101))
    {
     TrendMean tm = GetTrendMeanObject();
     if (tm != null)
     {
      sliderTrendMeanTransparency.Value = val;
      tm.LineProperties.Transparency = val;
      gsWizardChart.Chart.RecalcLayout();
      SetIsDirty(true);
     }
    }
    else
    {
     MessageBox.Show(resourceManager.GetString("Statistics_HelpMsg_Range1-100_Text"));
     flag = false;
    }
   }
   if (!flag)
    txtTrendMeanTransparency.Text = sliderTrendMeanTransparency.Value.ToString();
  }


  #endregion
  #region "Annotations"

  /// <summary>
  /// Rebuilds the list box from the annotation texts, position for position. Editors are enabled
  /// when any annotation exists; when none does, they are disabled and cleared. No item is selected
  /// here; callers set the selection.
  /// </summary>
  private void LoadAnnotations()
  {
   lbAnnotations.Items.Clear();
   for (int i = 0; i < gsWizardChart.Chart.AnnotationList.Count; i++)
    lbAnnotations.Items.Add(((Annotation)gsWizardChart.Chart.AnnotationList[i]).Text);

   if (lbAnnotations.Items.Count > 0)
   {
    backgroundAnnotationsCtrl.Enabled = true;
    borderAnnotationsCtrl.Enabled = true;
    textFormatAnnotationsCtrl.Enabled = true;
    txtAnnotationText.Enabled = true;
    chkAnnotationVertical.Enabled = true;
    chkAnnotationAutoSizeText.Enabled = true;
    btnAnnotationDelete.Enabled = true;
   }
   else
   {
    backgroundAnnotationsCtrl.Enabled = false;
    borderAnnotationsCtrl.Enabled = false;
    textFormatAnnotationsCtrl.Enabled = false;
    txtAnnotationText.Enabled = false;
    chkAnnotationVertical.Enabled = false;
    chkAnnotationAutoSizeText.Enabled = false;

    txtAnnotationText.Text = "";
    chkAnnotationVertical.Checked = false;
    chkAnnotationAutoSizeText.Checked = false;

    btnAnnotationDelete.Enabled = false;
   }
  }

  /// <summary>
  /// The four tab clicks each pass the key of their sub-page to SelectAnnotationsSubTabs.
  /// </summary>
  private void pictureBoxAnnotations_Click(object sender, System.EventArgs e)
  {
   this.SelectAnnotationsSubTabs("Annotations");
  }

  private void pictureBoxAnnotationsBackgroundSelected_Click(object sender, System.EventArgs e)
  {
   this.SelectAnnotationsSubTabs("AnnotationsBackground");
  }

  private void pictureBoxAnnotationsBorder_Click(object sender, System.EventArgs e)
  {
   this.SelectAnnotationsSubTabs("AnnotationsBorder");
  }

  private void pictureBoxAnnotationsTextFormat_Click(object sender, System.EventArgs e)
  {
   this.SelectAnnotationsSubTabs("AnnotationsTextFormat");
  }

  /// <summary>
  /// Shows the panel of the chosen sub-page, hides the other three, and marks only its tab picture
  /// box as selected. An unknown name changes nothing and leaves _redrawPaint false.
  /// </summary>
  private void SelectAnnotationsSubTabs(string tabName)
  {
   // Both flags are cleared while panels and tabs switch; _redrawPaint is set again just before
   // the chosen tab is brought to front, and _redraw at the end.
   _redraw = false;
   _redrawPaint = false;

	switch (tabName)
	{
	case "Annotations":
		panelAnnotationAnnotation.Visible = true;
		panelAnnotationsBackground.Visible = false;
		panelAnnotationsBorder.Visible = false;
		panelAnnotationsTextFormat.Visible = false;

		pictureBoxAnnotations.SelectedTab = true;
		pictureBoxAnnotationsBackground.SelectedTab = false;
		pictureBoxAnnotationsBorder.SelectedTab = false;
		pictureBoxAnnotationsTextFormat.SelectedTab = false;

		_redrawPaint = true;
		pictureBoxAnnotations.BringToFront();
		break;
	case "AnnotationsBackground":
		panelAnnotationsBackground.Visible = true;
		panelAnnotationsBackground.BringToFront();

		panelAnnotationAnnotation.Visible = false;
		panelAnnotationsBorder.Visible = false;
		panelAnnotationsTextFormat.Visible = false;

		pictureBoxAnnotations.SelectedTab = false;
		pictureBoxAnnotationsBackground.SelectedTab = true;
		pictureBoxAnnotationsBorder.SelectedTab = false;
		pictureBoxAnnotationsTextFormat.SelectedTab = false;

		_redrawPaint = true;
		pictureBoxAnnotationsBackground.BringToFront();
		break;
	case "AnnotationsBorder":
		panelAnnotationsBorder.Visible = true;
		panelAnnotationsBorder.BringToFront();

		panelAnnotationAnnotation.Visible = false;
		panelAnnotationsBackground.Visible = false;
		panelAnnotationsTextFormat.Visible = false;

		pictureBoxAnnotations.SelectedTab = false;
		pictureBoxAnnotationsBackground.SelectedTab = false;
		pictureBoxAnnotationsBorder.SelectedTab = true;
		pictureBoxAnnotationsTextFormat.SelectedTab = false;

		_redrawPaint = true;
		pictureBoxAnnotationsBorder.BringToFront();
		break;
	case "AnnotationsTextFormat":
		panelAnnotationsTextFormat.Visible = true;
		panelAnnotationsTextFormat.BringToFront();

		panelAnnotationAnnotation.Visible = false;
		panelAnnotationsBackground.Visible = false;
		panelAnnotationsBorder.Visible = false;

		pictureBoxAnnotations.SelectedTab = false;
		pictureBoxAnnotationsBackground.SelectedTab = false;
		pictureBoxAnnotationsBorder.SelectedTab = false;
		pictureBoxAnnotationsTextFormat.SelectedTab = true;

		_redrawPaint = true;
		pictureBoxAnnotationsTextFormat.BringToFront();
		break;
	}

   _redraw = true;
  }

  /// <summary>
  /// Adds an annotation with the text "Text" and a background at transparency 100, then rebuilds
  /// the list and selects the new entry so its text box can be edited at once.
  /// </summary>
  private void btnAnnotationAdd_Click(object sender, System.EventArgs e)
  {
   int index = -1;
   index = gsWizardChart.Chart.AnnotationList.Add(new Annotation("Text"));
   ((Annotation)gsWizardChart.Chart.AnnotationList[index]).Background.Transparency = 100;
   gsWizardChart.Chart.RecalcLayout();

   LoadAnnotations();
   // Add returns the new position; -1 would fall back to the first entry.
   if (index == -1)
    lbAnnotations.SelectedIndex = 0;
   else
    lbAnnotations.SelectedIndex = index;
   btnAnnotationDelete.Enabled = true;
   txtAnnotationText.Focus();
   this.SetIsDirty(true);
  }

  /// <summary>
  /// Removes the selected annotation and selects the entry now at its position, or the last one
  /// when it was the end: deleting position 2 of 3 leaves 2 entries, and 2 &gt; 1 selects position
  /// 1.
  /// </summary>
  private void btnAnnotationDelete_Click(object sender, System.EventArgs e)
  {
   int index = lbAnnotations.SelectedIndex;
   gsWizardChart.Chart.AnnotationList.RemoveAnnotation(lbAnnotations.SelectedIndex);
   gsWizardChart.Chart.RecalcLayout();

   LoadAnnotations();
   // With the list now empty, Count-1 is -1, which clears the selection.
   if (index > lbAnnotations.Items.Count-1)
    lbAnnotations.SelectedIndex = lbAnnotations.Items.Count-1;
   else
    lbAnnotations.SelectedIndex = index;

   if (lbAnnotations.Items.Count <= 0)
    btnAnnotationDelete.Enabled = false;
  }

  /// <summary>
  /// Loads the selected annotation into the controls and points the three style editors at the same
  /// position so they edit the same annotation.
  /// </summary>
  private void lbAnnotations_SelectedIndexChanged(object sender, System.EventArgs e)
  {
   // Any exception from reading the selected annotation, as with no selection, is swallowed and
   // leaves the controls as they were.
   try
   {
    txtAnnotationText.Text = ((Annotation)gsWizardChart.Chart.AnnotationList[lbAnnotations.SelectedIndex]).Text;
    chkAnnotationVertical.Checked = ((Annotation)gsWizardChart.Chart.AnnotationList[lbAnnotations.SelectedIndex]).Vertical;
    chkAnnotationAutoSizeText.Checked = ((Annotation)gsWizardChart.Chart.AnnotationList[lbAnnotations.SelectedIndex]).AutoSizeText;

    backgroundAnnotationsCtrl.AnnotationIndex = lbAnnotations.SelectedIndex;
    borderAnnotationsCtrl.AnnotationIndex = lbAnnotations.SelectedIndex;
    textFormatAnnotationsCtrl.AnnotationIndex = lbAnnotations.SelectedIndex;
   }
   catch
   {}
  }

  /// <summary>
  /// Each keystroke updates the annotation and its list entry. LoadAnnotations clears the list box,
  /// which drops the selection, so the position is saved in temp and selected again.
  /// </summary>
  private void txtAnnotationText_TextChanged(object sender, System.EventArgs e)
  {
   if (lbAnnotations.SelectedIndex == -1)
   {}
   else
   {
    int temp = lbAnnotations.SelectedIndex;
    ((Annotation)gsWizardChart.Chart.AnnotationList[lbAnnotations.SelectedIndex]).Text = txtAnnotationText.Text;
    gsWizardChart.Chart.RecalcLayout();
    LoadAnnotations();
    // Re-selecting loads the same text back into the box; an unchanged Text raises no new
    // TextChanged, so this does not loop.
    lbAnnotations.SelectedIndex = temp;
    SetIsDirty(true);
   }
  }

  private void chkAnnotationVertical_CheckStateChanged(object sender, System.EventArgs e)
  {
   if (lbAnnotations.SelectedIndex == -1)
   {}
   else
   {
    ((Annotation)gsWizardChart.Chart.AnnotationList[lbAnnotations.SelectedIndex]).Vertical = chkAnnotationVertical.Checked;
    gsWizardChart.Chart.RecalcLayout();
    SetIsDirty(true);
   }
  }

  private void chkAnnotationAutoSizeText_CheckStateChanged(object sender, System.EventArgs e)
  {
   if (lbAnnotations.SelectedIndex == -1)
   {}
   else
   {
    ((Annotation)gsWizardChart.Chart.AnnotationList[lbAnnotations.SelectedIndex]).AutoSizeText = chkAnnotationAutoSizeText.Checked;
    gsWizardChart.Chart.RecalcLayout();
    SetIsDirty(true);
   }
  }

  #endregion
  #region "Tabs"

  /// <summary>
  /// Dragging the tab panel moves the form: the cursor's offset from the form's top-left corner is
  /// kept. With Left at 100 and the cursor at 130, XDifference is 30; a cursor at 200 then puts
  /// Left at 170.
  /// </summary>
  private void panelTab_MouseDown(object sender, System.Windows.Forms.MouseEventArgs e)
  {
   XDifference = Cursor.Position.X - this.Left;
   YDifference = Cursor.Position.Y - this.Top;
   isMoving = true;
  }

  private void panelTab_MouseMove(object sender, System.Windows.Forms.MouseEventArgs e)
  {
   if (isMoving)
   {
    this.Left = Cursor.Position.X - XDifference;
    this.Top = Cursor.Position.Y - YDifference;
   }
  }

  /// <summary>
  /// Clearing isMoving stops MouseMove from moving the form until the next MouseDown.
  /// </summary>
  private void panelTab_MouseUp(object sender, System.Windows.Forms.MouseEventArgs e)
  {
   isMoving = false;
   XDifference = 0;
   YDifference = 0;
  }
  #endregion

  #region HELP

  private void btnHelp_Click(object sender, System.EventArgs e)
  {
   // The help keyword is looked up by the index of the page now shown; each entry of helpKeywords
   // must be a string for the cast.
   string strKeyword = (string)helpKeywords[intSelectedTab];
   Help.ShowHelp (this, GlobalConstants.WizardHelpFile, strKeyword);
  }

  #endregion

  #region 3D views
  /// <summary>
  /// Helper function to decide whether a given chart is a 3D chart or not.
  /// </summary>
  internal bool IsChart3D(string chartType)
  {
  	// Names are brought to their first declared form, so either name of a chart type matches the
  	// cases below.
  	chartType = ChartTypeNames.FirstName(chartType);
   bool returnBool = false;

   // Only the types listed with true count as 3D; Pie3D and any name not listed give false.
   switch (chartType)
   {
    case "Area2D":
    case "AreaStacked2D":
    case "AreaStackedFloating2D":
    case "AreaStackedPercent2D":
    case "Bar2D":
    case "Bar2DHorizontal":
    case "BarStacked2D":
    case "BarStacked2DHorizontal":
    case "BarStackedFloating2D":
    case "BarStackedFloating2DHorizontal":
    case "BarStackedPercent2D":
    case "BarStackedPercent2DHorizontal":
     returnBool = false;
     break;
    case "Area3D":
    case "AreaStacked3D":
    case "AreaStackedPercent3D":
    case "BarSimple3D":
    case "BarSimple3DHorizontal":
    case "BarStacked3D":
    case "BarStacked3DHorizontal":
    case "BarStackedFloating3D":
    case "BarStackedFloating3DHorizontal":
    case "BarStackedPercent3D":
    case "BarStackedPercent3DHorizontal":
    case "BarZCluster3D":
    case "BarZCluster3DHorizontal":
     returnBool = true;
     break;
    case "Bubble2D":
     returnBool = false;
     break;
    case "CandleStick2D":
     returnBool = false;
     break;
    case "Funnel":
     returnBool = false;
     break;
    case "Gantt2D":
     returnBool = false;
     break;
    case "HighLow2D":
     returnBool = false;
     break;
    case "Line2D":
     returnBool = false;
     break;
    case "Line3D":
     returnBool = true;
     break;
    case "Pie2D":
     returnBool = false;
     break;
    case "Pie3D":
     returnBool = false;
     break;
    case "Polar2D":
     returnBool = false;
     break;
    case "Radar2D":
     returnBool = false;
     break;
    case "Range2D":
     returnBool = false;
     break;
    case "Scatter2D":
     returnBool = false;
     break;
    case "Scatter3D":
     returnBool = true;
     break;
    case "Surface3D":
     returnBool = true;
     break;
    case "Volume2D":
     returnBool = false;
     break;
   }
   return returnBool;
  }
  #endregion
 }
}

/*
 * Event handlers for the data dialog, where the user chooses between a database connection and
 * hand-entered grid data for the chart being designed. The two radio buttons switch which panel is
 * visible, and Finish saves the chosen mode and sets IsModified and IsCustomValue. The series list
 * box holds the SeriesDrawing objects and acts as the source for gsWinChart.SeriesDrawingList. The
 * component comboboxes bind columns to the selected series, while gsCustomWinChart holds the
 * series behind the custom grid. The flags isLoading, isPageLoad and isBindingTrue suppress
 * handler work while controls are being filled or switched.
 */
namespace SolvoTro.IxsaVex.Designer.Wizard
{
    #region namespace level imports...

    //imports of System namespace
    using System;
    using System.Windows.Forms;
    using System.Drawing.Printing;
    using System.Reflection;
    using System.Resources;
    using System.Data;
    using System.Data.OleDb;
    using System.ComponentModel;
    using SolvoTro.IxsaVex;
    using SolvoTro.IxsaVex.Serialize;
    using SolvoTro.IxsaVex.Gauge;
    using SolvoTro.IxsaVex.Charting;
    using SolvoTro.IxsaVex.SeriesData;

    #endregion

    /// <summary>
    /// Dialog to get the Data Connection Settings.
    /// </summary>
    internal partial class DataDialog : Form
    {
        #region Private Methods...

        /// <summary>
        /// Sets DialogResult to OK before saving anything. If neither radio button is checked,
        /// nothing is saved and the modified flags stay as they were, but the layout is still
        /// recalculated.
        /// </summary>
        private void btnFinish_Click(object sender, System.EventArgs e)
        {
            this.DialogResult = DialogResult.OK;
            if (this.radioDataConnection.Checked == true)
            {
                // Connection mode marks the value as not custom, so a later switch to custom data
                // will show the one-time warning again.
                SaveDataConnectionAndSeriesSettings();
                this.IsModified = true;
                this.IsCustomValue = false;
            }
            else
            {
                if (this.radioCustomData.Checked == true)
                {
                    // Custom mode marks the value as custom, which suppresses the custom-data
                    // warning in radioDataConnection_CheckedChanged.
                    this.SaveCustomGridAndApplySeries();
                    this.IsModified = true;
                    this.IsCustomValue = true;
                }
            }
            //It's essential to recalculate the layout
            //after any property changed the width or the height of the object.
            this.parentChart.RecalcLayout();

            // Close the dialog.
            this.Close();
        }

        private void btnCancel_Click(object sender, System.EventArgs e)
        {
            // An earlier Apply has already pushed changes, so the caller gets OK rather than
            // Cancel and keeps them.
            if (this.isApplyClicked)
            {
                this.DialogResult = DialogResult.OK;
            }
            else
            {
                this.DialogResult = DialogResult.Cancel;
            }
            // Drops the dialog's references to both charts before closing.
            this.gsCustomWinChart = null;
            this.gsWinChart = null;
            this.Close();
        }

        private void btnHelp_Click(object sender, System.EventArgs e)
        {
            // Open the Help file..
            Help.ShowHelp(this, GlobalConstants.WizardHelpFile, "data_dialog.htm");
        }

        private void btnClearSeriesData_Click(object sender, EventArgs e)
        {
            // Empties the custom chart's series and starts from fresh tables. The last assignment
            // gives the grid's table the name "CustomDataTable".
            gsCustomWinChart.SeriesDrawingList.Clear();
            datatable = new DataTable();
            datatableXAxisLabels = new DataTable();
            datatable = new DataTable("CustomDataTable");
            // The grid is rebuilt, styled and filled in that order before a row can be added to
            // the new table.
            CreateBlankGrid();
            this.AddCustomGridStyle();
            this.FillCustomGrid();
            //Add blank rwo in a table.
            this.datatable.Rows.Add(this.datatable.NewRow());
            this.dgCustomData.Focus();
        }

        private void btnRandomizeSeries_Click(object sender, System.EventArgs e)
        {
            //Clear the Connection String..
            this.txtConnectionString.Text = "";
            //Clear the Query String. ..
            this.txtQueryStatement.Text = "";
            //Clears the Connection String proerty....
            this.ConnectionString = "";

            //Clearing the seriesDrawings etc...
            gsCustomWinChart.SeriesDrawingList.Clear();
            // Adds exactly three random series. Each name is assigned at index Count - 1, which is
            // the series just appended, using resource keys numbered 1 to 3.
            resourceManager = new ResourceManager("GSWizardResource", Assembly.GetExecutingAssembly());
            gsCustomWinChart.AddSeriesRandom();
            gsCustomWinChart.GetSeriesDrawing(gsCustomWinChart.SeriesDrawingList.Count - 1).SeriesName = resourceManager.GetString("Chart_Series_1_Name_Text");
            gsCustomWinChart.AddSeriesRandom();
            gsCustomWinChart.GetSeriesDrawing(gsCustomWinChart.SeriesDrawingList.Count - 1).SeriesName = resourceManager.GetString("Chart_Series_2_Name_Text");
            gsCustomWinChart.AddSeriesRandom();
            gsCustomWinChart.GetSeriesDrawing(gsCustomWinChart.SeriesDrawingList.Count - 1).SeriesName = resourceManager.GetString("Chart_Series_3_Name_Text");
            // The grid is filled from the new series before the style is applied.
            FillCustomGrid();
            this.AddCustomGridStyle();
        }

        private void btnSeriesAdd_Click(object sender, System.EventArgs e)
        {
            // Create a new series drawing.
            SeriesDrawing newSD = new SeriesDrawing();
            // The resource key is built from the next series number. With two series already
            // present, the key is "Chart_Series_3_Name_Text". ResourceManager.GetString returns
            // null when no such key exists, leaving the name null.
            resourceManager = new ResourceManager("GSWizardResource", Assembly.GetExecutingAssembly());
            string sRes = "Chart_Series_" + (this.gsWinChart.SeriesDrawingList.Count + 1).ToString() + "_Name_Text";
            newSD.SeriesName = resourceManager.GetString(sRes);

            // Add it to the chart.
            int sdIndex = this.gsWinChart.SeriesDrawingList.Add(newSD);
            SeriesDrawing sd = gsWinChart.GetSeriesDrawing(sdIndex);

            // Add to the list box too.
            int lbIndex = this.lbChartSeries.Items.Add(sd);
            // Selecting the new list entry here means the SelectedIndex check below normally
            // passes.
            this.lbChartSeries.SelectedIndex = lbIndex;

            // Set some defaults.
            gsWinChart.SeriesDefaults.SetDefaultSeriesDrawingProperties(newSD, gsWinChart.SeriesDrawingList.Count - 1, gsWinChart.ChartType);

            if (lbChartSeries.SelectedIndex != -1)
            {
                // Setup interface data-binding combobox for chart type and currently selected series drawing.
                this.SetDataBindingAsPerChartType();
            }

            // Set the selected series.
            this.SetSelectedSeriesDrawing();
        }

        /// <summary>
        /// Removes the selected series from the list box, then rebuilds the chart's series from
        /// what remains, so the chart order follows the list box order.
        /// </summary>
        private void btnSeriesDelete_Click(object sender, System.EventArgs e)
        {

            if (this.lbChartSeries.SelectedIndex != -1)
            {
                int i = this.lbChartSeries.SelectedIndex;
                this.lbChartSeries.Items.RemoveAt(i);
                // Keeps the selection at the same position, or steps back one when the last item
                // was removed. For example, with three items and index 2 removed, the count
                // becomes 2 and the selection moves to 1.
                if (i >= this.lbChartSeries.Items.Count)
                    i--;
                if (i > -1)
                    this.lbChartSeries.SelectedIndex = i;
                else
                {
                    // With no series left, every component combobox is disabled because there is
                    // nothing to bind to.
                    this.cboXValue.Enabled = false;
                    this.cboYValue.Enabled = false;
                    this.cboZValue.Enabled = false;
                    this.cboHighValue.Enabled = false;
                    this.cboLowValue.Enabled = false;
                    this.cboCloseValue.Enabled = false;
                    this.cboOpenValue.Enabled = false;
                    this.cboAngleValue.Enabled = false;
                    this.cboRadiusValue.Enabled = false;
                }
                // Update the chart.
                this.gsWinChart.RemoveAllSeries();

                for (int x = 0; x < this.lbChartSeries.Items.Count; x++)
                {
                    this.gsWinChart.SeriesDrawingList.Add(
                        (SeriesDrawing)this.lbChartSeries.Items[x]);
                }

                // Refreshes the selected series after the chart list has been rebuilt.
                SetSelectedSeriesDrawing();
            }
        }

        /// <summary>
        /// Runs whenever the connection radio button changes state, so unchecking it in favour of
        /// custom data is handled here too. It does nothing while the dialog is loading.
        /// </summary>
        private void radioDataConnection_CheckedChanged(object sender, System.EventArgs e)
        {
            if (!isLoading)
            {
                if(radioDataConnection.Checked == true)
                {
                    //just to remove overhead of setting bindings on combobox twice.
                    //while setting DatatConncetion radio button as checked is true.
                    bool bPrevVal = this.isBindingTrue;
                    if (isBindingTrue == true)
                        this.isBindingTrue = false;
                    this.panelDataConnection.Visible = true;
                    this.panelCustomData.Visible = false;
                    this.isBindingTrue = bPrevVal;
                }
                else if (radioCustomData.Checked == true)
                {
                    // The warning appears at most once per dialog instance, and only when the
                    // chart is not already using custom data.
                    if (!IsCustomValue && !isShownCustomWarningMsg)
                    {
                        MessageBox.Show(resourceManager.GetString("HelpMsg_CustomData_WarningMsg"));
                        this.isShownCustomWarningMsg = true;
                    }
                    this.panelDataConnection.Visible = false;
                    this.panelCustomData.Visible = true;
                }
            }
        }

        /// <summary>
        /// Each component combobox binds only when a series is selected. BindComponent ties the
        /// chosen column to the named component of that series.
        /// </summary>
        private void cboXValue_SelectedIndexChanged(object sender, System.EventArgs e)
        {
            if (selectedSeriesDrawing != null)
            {
                this.BindComponent(cboXValue, SeriesComponent.X);
            }
        }

        private void cboYValue_SelectedIndexChanged(object sender, System.EventArgs e)
        {
            if (selectedSeriesDrawing != null)
            {
                this.BindComponent(cboYValue, SeriesComponent.Y);
            }
        }

        private void cboZValue_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (selectedSeriesDrawing != null)
            {
                this.BindComponent(cboZValue, SeriesComponent.Z);
            }
        }
        
        /// <summary>
        /// High, Low, Open and Close follow the same pattern as X, Y and Z for the price-style
        /// components.
        /// </summary>
        private void cboHighValue_SelectedIndexChanged(object sender, System.EventArgs e)
        {
            if (selectedSeriesDrawing != null)
            {
                this.BindComponent(cboHighValue, SeriesComponent.High);
            }

        }

        private void cboLowValue_SelectedIndexChanged(object sender, System.EventArgs e)
        {
            if (selectedSeriesDrawing != null)
            {
                this.BindComponent(cboLowValue, SeriesComponent.Low);
            }
        }

        private void cboCloseValue_SelectedIndexChanged(object sender, System.EventArgs e)
        {
            if (selectedSeriesDrawing != null)
            {
                this.BindComponent(cboCloseValue, SeriesComponent.Close);
            }
        }

        private void cboOpenValue_SelectedIndexChanged(object sender, System.EventArgs e)
        {
            if (selectedSeriesDrawing != null)
            {
                this.BindComponent(cboOpenValue, SeriesComponent.Open);
            }
        }

        /// <summary>
        /// Angle and Radius are bound the same way for the polar-style components.
        /// </summary>
        private void cboAngleValue_SelectedIndexChanged(object sender, System.EventArgs e)
        {
            if (selectedSeriesDrawing != null)
            {
                this.BindComponent(cboAngleValue, SeriesComponent.Angle);
            }
        }

        private void cboRadiusValue_SelectedIndexChanged(object sender, System.EventArgs e)
        {
            if (selectedSeriesDrawing != null)
            {
                this.BindComponent(cboRadiusValue, SeriesComponent.Radius);
            }
        }

        private void cboXAxisLabels_SelectedIndexChanged(object sender, System.EventArgs e)
        {
            // Every change installs a new Series as the X-axis label series, which discards any
            // earlier label binding.
            if (isBindingTrue == true)
            {
                Series labelSeries = new Series();
                gsWinChart.Grid.AxisX.LabelSeries = labelSeries;

                // A null selection or an empty string leaves the new label series without a Labels
                // component.
                if (this.cboXAxisLabels.SelectedItem == null)
                {
                    labelSeries.RemoveComponent(SeriesComponent.Labels);
                }
                else
                {
                    if (0 == string.Compare("", this.cboXAxisLabels.SelectedItem.ToString()))
                    {
                        labelSeries.RemoveComponent(SeriesComponent.Labels);
                        return;
                    }
                    // Binds the labels to the chosen column name through the chart's OleDB data
                    // provider.
                    gsWinChart.Grid.AxisX.LabelSeries.BindComponent(
                        SeriesComponent.Labels, this.gsWinChart.OleDBConnect.OleDBDataProvider,
                        this.cboXAxisLabels.SelectedItem.ToString());
                }
            }
           
        }

        private void txtConnectionString_Leave(object sender, EventArgs e)
        {
            // Skipped during page load, so filling the textbox at startup does not write back to
            // the chart. Otherwise the chart's connect string is updated when the textbox loses
            // focus.
            if (this.isPageLoad == false)
            {
                this.gsWinChart.OleDBConnect.ConnectString = this.txtConnectionString.Text;
            }
        }

        private void txtQueryStatement_Leave(object sender, EventArgs e)
        {
            // Uses the same page-load guard to store the query as the chart's OleDB select string.
            if (this.isPageLoad == false)
            {
                this.gsWinChart.OleDBConnect.SelectString = this.txtQueryStatement.Text;
            }
        }

        private void lbChartSeries_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Ignores selection changes made while the page loads, and otherwise updates the
            // selected series drawing.
            if (this.isPageLoad == false)
            {
                this.SetSelectedSeriesDrawing();
            }
        }
        #endregion
    }
}

/*
 * This partial class of the wizard's data dialog moves chart data between the main chart
 * (parentChart) and a working chart (gsCustomWinChart) through two editable grids. One grid is a
 * 12-column table with one row per series for Y values, and the other is a one-row table of 12
 * X-axis labels. CreateBlankGrid builds and binds both tables once and AddCustomGridStyle formats
 * them. LoadCustomSeries copies the parent's series into the working chart, and FillCustomGrid
 * writes that chart's values and labels into the tables. On Apply with custom data selected,
 * SaveCustomGridAndApplySeries rebuilds series from the rows and pushes them, plus one shared
 * label series, onto the parent chart. Other helpers snapshot per-series marker and symbol flags,
 * copy drawing styles property by property, and attach localized tooltips.
 */
using System;
using System.Drawing;
using System.Collections;
using System.ComponentModel;
using System.Windows.Forms;

using System.Data.OleDb;
using System.Data.SqlClient;
using System.Data.Odbc;

using System.Data;
using SolvoTro.IxsaVex.Charting;
using SolvoTro.IxsaVex.Charting.Axes;
using SolvoTro.IxsaVex.Charting.Designer;
using SolvoTro.IxsaVex.SeriesData;

namespace SolvoTro.IxsaVex.Designer.Wizard
{
	/// <summary>
	/// Summary description for DataDialog.
	/// </summary>
	internal partial class DataDialog : System.Windows.Forms.Form
	{
		// Custom Data Grid Methods

		private void CreateBlankGrid()
		{
			// A new DataSet is made on every call, but a table is attached to it only on the first
			// pass, while the columns are still missing.
			System.Data.DataSet blankdataset = new System.Data.DataSet();			

			// A DataTable can belong to only one DataSet, so building and binding only while
			// datatable has no columns keeps repeat calls from adding it a second time; later
			// calls leave the existing columns, rows and binding untouched.
			if (datatable.Columns.Count <= 0) // check if columns are added, if they are skip this
			{				
				// Column headers are read from the GSWizardResource resources, so the column names
				// are localized strings, not fixed text.
				resourceManager = new System.Resources.ResourceManager("GSWizardResource",  System.Reflection.Assembly.GetExecutingAssembly() );

				// Create and Name your Data columns here
				datatable.Columns.Add(resourceManager.GetString("Custom_DataPoint_1_Text"));
				datatable.Columns.Add(resourceManager.GetString("Custom_DataPoint_2_Text"));
				datatable.Columns.Add(resourceManager.GetString("Custom_DataPoint_3_Text"));
				datatable.Columns.Add(resourceManager.GetString("Custom_DataPoint_4_Text"));
				datatable.Columns.Add(resourceManager.GetString("Custom_DataPoint_5_Text"));
				datatable.Columns.Add(resourceManager.GetString("Custom_DataPoint_6_Text"));
				datatable.Columns.Add(resourceManager.GetString("Custom_DataPoint_7_Text"));
				datatable.Columns.Add(resourceManager.GetString("Custom_DataPoint_8_Text"));
				datatable.Columns.Add(resourceManager.GetString("Custom_DataPoint_9_Text"));
				datatable.Columns.Add(resourceManager.GetString("Custom_DataPoint_10_Text"));
				datatable.Columns.Add(resourceManager.GetString("Custom_DataPoint_11_Text"));
				// Twelve columns means at most twelve data points per series can be edited in this
				// grid.
				datatable.Columns.Add(resourceManager.GetString("Custom_DataPoint_12_Text"));	


				// Make data types string and default to null
				for (int i=0; i < datatable.Columns.Count; i++)
				{
					// No default value
					datatable.Columns[i].DefaultValue = null;
					// Create string data type columns only
					datatable.Columns[i].DataType = Type.GetType("System.String");
				}

				// Create one blank row for each series
				for (int i=0; i<gsCustomWinChart.SeriesDrawingList.Count; i++)
				{
					// This gives one empty row per series in gsCustomWinChart at the time of the
					// first call; FillCustomGrid later rebuilds the rows to match the current
					// series count.
					DataRow datarow = datatable.NewRow();
					datatable.Rows.Add(datarow);
				}

				// Tie this dataset into our datagrid
				blankdataset.Tables.Add(datatable);
				// Edits in dgCustomData land directly in datatable through this binding, and
				// SaveCustomGridAndApplySeries reads them from there.
				dgCustomData.DataSource = blankdataset.Tables[0];
			}
			

			// CREATE X AXIS DATA GRID
			try
			{
				// datasetLabels is replaced on each call but only receives the label table on the
				// first pass, for the same one-DataSet rule as the data table.
				datasetLabels = new System.Data.DataSet();
				
				if (datatableXAxisLabels.Columns.Count <= 0)
				{
					// This name matches the MappingName of the label table style in
					// AddCustomGridStyle, which is how the DataGrid picks up that style.
					datatableXAxisLabels.TableName = "datatableXAxisLabels";
					resourceManager = new System.Resources.ResourceManager("GSWizardResource",  System.Reflection.Assembly.GetExecutingAssembly() );
					datatableXAxisLabels.Columns.Add(resourceManager.GetString("Custom_XLabel_1_Text"));
					datatableXAxisLabels.Columns.Add(resourceManager.GetString("Custom_XLabel_2_Text"));
					datatableXAxisLabels.Columns.Add(resourceManager.GetString("Custom_XLabel_3_Text"));
					datatableXAxisLabels.Columns.Add(resourceManager.GetString("Custom_XLabel_4_Text"));
					datatableXAxisLabels.Columns.Add(resourceManager.GetString("Custom_XLabel_5_Text"));
					datatableXAxisLabels.Columns.Add(resourceManager.GetString("Custom_XLabel_6_Text"));
					datatableXAxisLabels.Columns.Add(resourceManager.GetString("Custom_XLabel_7_Text"));
					datatableXAxisLabels.Columns.Add(resourceManager.GetString("Custom_XLabel_8_Text"));
					datatableXAxisLabels.Columns.Add(resourceManager.GetString("Custom_XLabel_9_Text"));
					datatableXAxisLabels.Columns.Add(resourceManager.GetString("Custom_XLabel_10_Text"));
					datatableXAxisLabels.Columns.Add(resourceManager.GetString("Custom_XLabel_11_Text"));
					// There is one label column per data column, so label i belongs to data point
					// i.
					datatableXAxisLabels.Columns.Add(resourceManager.GetString("Custom_XLabel_12_Text"));
					for (int i=0; i < datatableXAxisLabels.Columns.Count; i++)
					{
						// No default value, and Create string data type columns only
						datatableXAxisLabels.Columns[i].DefaultValue = null;
						datatableXAxisLabels.Columns[i].DataType = Type.GetType("System.String");
					}

					// Create one blank row for the single x-axis row
					DataRow datarow2 = datatableXAxisLabels.NewRow();
					// This is the only row. FillCustomGrid and SaveCustomGridAndApplySeries index
					// Rows[0] directly, so it must exist before they run.
					datatableXAxisLabels.Rows.Add(datarow2);

				
					// Tie this dataset into our datagrid
					datasetLabels.Tables.Add(datatableXAxisLabels);
					dgCustomColumnLabel.DataSource = datasetLabels.Tables[0];
				}
			}
			catch
			{}
		}

		/// <summary>
		/// Adds a DataGrid table style to each grid. It builds one column style per column of
		/// datatable, so CreateBlankGrid has to have run first; with no columns, the styles get no
		/// column styles.
		/// </summary>
		private void AddCustomGridStyle()
		{			
			// DATA GRID CELL FORMATTING
			try
			{
				DataGridTableStyle tableStyle = new DataGridTableStyle();
				tableStyle.MappingName = "CustomDataTable";

				// Set the grid text types
				for (int i=0; i < datatable.Columns.Count; i++)
				{
					DataGridTextBoxColumnStyle styleCol = new DataGridTextBoxColumnStyle();
					// The column is matched by name, and that same localized name becomes the
					// header text.
					styleCol.MappingName = datatable.Columns[i].ColumnName;
					styleCol.HeaderText = datatable.Columns[i].ColumnName;

					tableStyle.GridColumnStyles.Add(styleCol);
					styleCol.TextValueChangedEvent += new SolvoTro.IxsaVex.Charting.Designer.DataGridTextBoxColumnStyle.TextValueChangedHandler(this.CustomDataGridValueChanged);
				}

				tableStyle.PreferredRowHeight = 19;
				// The data grid shows row headers; the label grid hides them because it has a
				// single row.
				tableStyle.RowHeadersVisible = true;
				// Sorting is off so rows stay in series order, which saving relies on when it
				// turns rows into series.
				tableStyle.AllowSorting = false;
				tableStyle.BackColor = Color.White;
				tableStyle.GridLineStyle = DataGridLineStyle.Solid;
			
				// Add it to the table
				this.dgCustomData.TableStyles.Add(tableStyle);
			}
			catch
			{}
			
			
			// AXIS LABELS DATA GRID FORMATTING
			try
			{
				DataGridTableStyle tableStyle = new DataGridTableStyle();
				// Same name as the TableName given to datatableXAxisLabels in CreateBlankGrid.
				tableStyle.MappingName = "datatableXAxisLabels";

				// Set the grid text types
				for (int i=0; i < datatable.Columns.Count; i++)
				{
					DataGridNonNumericTextBoxColumnStyle styleCol = new DataGridNonNumericTextBoxColumnStyle();
					styleCol.MappingName = datatableXAxisLabels.Columns[i].ColumnName;
					styleCol.HeaderText = datatableXAxisLabels.Columns[i].ColumnName;

					tableStyle.GridColumnStyles.Add(styleCol);
					styleCol.TextValueChangedEvent += new SolvoTro.IxsaVex.Charting.Designer.DataGridNonNumericTextBoxColumnStyle.TextValueChangedHandler(this.CustomXLabelDataGridValueChanged);
				}

				tableStyle.PreferredRowHeight = 19;
				tableStyle.RowHeadersVisible = false;
				tableStyle.AllowSorting = false;
				tableStyle.BackColor = Color.White;
				tableStyle.GridLineStyle = DataGridLineStyle.Solid;
			
				// Add it to the table
				this.dgCustomColumnLabel.TableStyles.Add(tableStyle);
			}
			catch
			{}
		}

		private void CustomDataGridValueChanged(object sender, SolvoTro.IxsaVex.Charting.Designer.TextChangedEventArgs e)
		{
		}

		private void CustomXLabelDataGridValueChanged(object sender, SolvoTro.IxsaVex.Charting.Designer.TextChangedEventArgs e)
		{
		}

		/// <summary>
		/// Fills the grid with data from the series.  Preserves the data in a single series.
		/// </summary>
		private void FillCustomGrid()
		{	
			// Rows are rebuilt on every call so the grid matches the current series. Any grid
			// edits not yet saved are discarded here.
			datatable.Rows.Clear();

			for (int seriesIndex = 0; seriesIndex < this.gsCustomWinChart.SeriesDrawingList.Count; seriesIndex++) 
			{
				// Make sure that the table has enough rows to display all the series
				if (datatable.Rows.Count <= seriesIndex)
				{
					// Because the rows were just cleared, this adds exactly one row on each pass.
					datatable.Rows.Add(datatable.NewRow());
				}
				
				Series series = ((SeriesDrawing) this.gsCustomWinChart.SeriesDrawingList[seriesIndex]).GetSeries();
				
				for (int dataPointIndex = 0; dataPointIndex < datatable.Columns.Count; dataPointIndex++) 
				{
					// A cell shows "(null)" when the series has fewer points than the grid has
					// columns or when the point is hidden. Saving treats "(null)" like a blank
					// cell.
					if (dataPointIndex < gsCustomWinChart.GetSeriesDrawing(seriesIndex).GetSeries().DataPointCount(SeriesComponent.YValues))
					{
						if (gsCustomWinChart.GetSeriesDrawing(seriesIndex).IsDataPointVisible(dataPointIndex))
						{
							// Example: a series with 5 Y values fills columns 0-4 with its values,
							// or "(null)" where a point is hidden, and fills columns 5-11 with
							// "(null)".
							datatable.Rows[seriesIndex][dataPointIndex] = series.GetValue(SeriesComponent.YValues, dataPointIndex);
						}
						else // Data Point is Hidden
						{
							datatable.Rows[seriesIndex][dataPointIndex] = "(null)"; 
						}
					}
					else // The actual series being read has less datapoints than the datatable being populated
					{
						datatable.Rows[seriesIndex][dataPointIndex] = "(null)"; 
					}
				}
			}

			// ADD LABELS TO X-AXIS GRID

			if (this.parentChart.Grid.AxisX.LabelSeries == null) // no label series yet
			{
				// Add dummy values to the x-axis grid, so that it will be saved
				if (this.gsCustomWinChart.SeriesDrawingList.Count > 0)
				{
					// Without a label series, the X values of the first series fill all twelve
					// label cells. If there are no series at all, the label row keeps whatever it
					// already held.
					Series customseries = ((SeriesDrawing) this.gsCustomWinChart.SeriesDrawingList[0]).GetSeries();

					for (int dataPointIndex = 0; dataPointIndex < datatableXAxisLabels.Columns.Count; dataPointIndex++) 
					{
						// Rows[0] is the single row made in CreateBlankGrid. This table is not
						// cleared here, so every cell is overwritten in place.
						datatableXAxisLabels.Rows[0][dataPointIndex] = customseries.GetValue(SeriesComponent.XValues, dataPointIndex); 
					}
				}
			}
			else // There is a custom labelseries specified, so we fill the grid
			{
				for (int dataPointIndex = 0; dataPointIndex < datatableXAxisLabels.Columns.Count; dataPointIndex++) 
				{
					// Labels are read by point index from the X axis label series, one per label
					// column.
					datatableXAxisLabels.Rows[0][dataPointIndex] = this.parentChart.Grid.AxisX.LabelSeries.GetLabel(SeriesComponent.Labels, dataPointIndex); 
				}
			}
		}
		

		/// <summary>
		/// Saves the data of the data grid to the new series.
		/// </summary>
		private void SaveCustomGridAndApplySeries()
		{
			int rowIndex = 0;
			// After the scan, lastTokenIndex is the last column of the row that gets written into
			// the series.
			int lastTokenIndex = -1;

			// Reset the chart and Clear out all other series
			this.gsCustomWinChart.SeriesDrawingList.Clear();
				
			// The working chart was emptied just above, so it ends up holding only series built
			// from rows that contain data.
			for (rowIndex = 0; rowIndex < datatable.Rows.Count; rowIndex++) 
			{
				// Reset for each row so one row's extent does not carry into the next.
				lastTokenIndex = -1;
				for (int i = 0; i < datatable.Columns.Count; i++) 
				{
					// lastTokenIndex ends as the highest column index in this row holding a value
					// other than blank or "(null)", or -1 for an empty row.
					if (datatable.Rows[rowIndex].ItemArray.GetValue(i) != null 
						&& datatable.Rows[rowIndex].ItemArray.GetValue(i).ToString().Trim() != ""
						&& datatable.Rows[rowIndex].ItemArray.GetValue(i).ToString().Trim() != "(null)" && lastTokenIndex < i)
					{					
						// Example: a row of "3", "", "5", "(null)" and then blanks gives
						// lastTokenIndex 2.
						lastTokenIndex = i;
					}					 
				}

				// Create and populate a series only for rows holding data
				if (lastTokenIndex >= 0)
				{
					// Create series here only when needed				
					if (rowIndex >= this.gsCustomWinChart.SeriesDrawingList.Count) // Create a new series if it doesn't exist
					{
						// The list starts empty and gains at most one drawing per row, so its
						// count never exceeds rowIndex and every row with data gets a new drawing
						// here. Empty rows add nothing, so later series move up: if rows 0 and 2
						// hold data, two series result and the second comes from row 2.
						Series tempseries = new Series();
						SeriesDrawing tempseriesdrawing = new SeriesDrawing(tempseries);
					
						// Make sure the series has a different name than the others
						this.gsCustomWinChart.SeriesDrawingList.Add(tempseriesdrawing);

						if (rowIndex < this.parentChart.SeriesDrawingList.Count)
						{
							// The name is looked up by row index in the parent chart, not by the
							// new series' position. With an empty row in between, a series
							// therefore takes the name of the parent series at its row.
							tempseriesdrawing.SeriesName = this.parentChart.GetSeriesDrawing(rowIndex).SeriesName;
						}
						else if (rowIndex < 10)
						{
							this.resourceManager = new System.Resources.ResourceManager("GSWizardResource",  System.Reflection.Assembly.GetExecutingAssembly() );
							// Rows 0-9 fall back to resource names; for rowIndex 2 the key is
							// "Chart_Series_3_Name_Text". Rows 10 and 11 with no parent series
							// keep the name the new SeriesDrawing starts with.
							string seriesname = "Chart_Series_" + (rowIndex+1).ToString() + "_Name_Text";
							tempseriesdrawing.SeriesName = this.resourceManager.GetString(seriesname);
						}
						// Defaults are chosen by the new drawing's position (Count - 1), not by
						// rowIndex, and by the working chart's current type.
						this.gsCustomWinChart.SeriesDefaults.SetDefaultSeriesDrawingProperties(tempseriesdrawing, ((ArrayList) this.gsCustomWinChart.SeriesDrawingList).Count - 1, this.gsCustomWinChart.ChartType);
					}

					// Populate the series with the values from the datagrid
					Series customgridseries = ((SeriesDrawing) this.gsCustomWinChart.SeriesDrawingList[this.gsCustomWinChart.SeriesDrawingList.Count - 1]).GetSeries();
				
					for (int i = 0; i < datatable.Columns.Count; i++) 
					{
						// Only fill the columns needed
						if (i <= lastTokenIndex) 
						{
							// Empty cells come back from the DataRow as DBNull, whose string form
							// is empty, so the Trim() != "" test is what catches them, not the
							// null check.
							if (datatable.Rows[rowIndex].ItemArray.GetValue(i) != null 
								&& datatable.Rows[rowIndex].ItemArray.GetValue(i).ToString().Trim() != ""
								&& datatable.Rows[rowIndex].ItemArray.GetValue(i).ToString().Trim() != "(null)")
							{
								this.gsCustomWinChart.GetSeriesDrawing(this.gsCustomWinChart.SeriesDrawingList.Count - 1).ShowDataPoint(i);
								// The stored value is the cell's object, a string because every
								// column was typed System.String in CreateBlankGrid.
								customgridseries.SetValue(SeriesComponent.YValues, i, datatable.Rows[rowIndex].ItemArray.GetValue(i));
							}
							else // add blanks if any other cell is empty
							{
								// Gaps inside the row become null values with the point hidden,
								// which FillCustomGrid later shows as "(null)".
								customgridseries.SetValue(SeriesComponent.YValues, i, null);
								this.gsCustomWinChart.GetSeriesDrawing(this.gsCustomWinChart.SeriesDrawingList.Count - 1).HideDataPoint(i);
							}
 						}
					}
				}				
			}

			// POPULATE X-AXIS VALUES


			// First Create a new labelseries, then it is used for X,Radar and Funnel axes
			Series customaxislabelseries = new Series();
			
			// The bound comes from datatable, which like the label table has twelve columns.
			for (int i = 0; i < datatable.Columns.Count; i++) 
			{
				if (datatableXAxisLabels.Rows[0].ItemArray.GetValue(i) != null 
					&& datatableXAxisLabels.Rows[0].ItemArray.GetValue(i).ToString().Trim() != "")					
				{
					// Only non-blank label cells are set. Each one also becomes a user label on
					// the pie axis at the same index.
					customaxislabelseries.SetValue(SeriesComponent.Labels, i, datatableXAxisLabels.Rows[0].ItemArray.GetValue(i) );
					this.parentChart.Grid.AxisPie.SetUserLabel(i, (Object)datatableXAxisLabels.Rows[0].ItemArray.GetValue(i) );
				}
			}
			customaxislabelseries.SeriesName = "SeriesName";
			// One label series object is shared by the 3D X, X, radar and funnel axes, so a change
			// to it shows on all four.
			this.parentChart.Grid.Axis3DX.LabelSeries = customaxislabelseries;
			this.parentChart.Grid.AxisX.LabelSeries = customaxislabelseries;
			this.parentChart.Grid.AxisRadar.LabelSeries = customaxislabelseries;
			this.parentChart.Grid.AxisFunnel.LabelSeries = customaxislabelseries;

			// NOW MODIFY THE ORIGINAL CHART WITH THE NEW DATA

		
			// Add the series to the parent chart, one by one
			this.parentChart.SeriesDrawingList.Clear();
				
			// The parent list was cleared just above, so each pass creates a fresh drawing with
			// the parent's defaults for that index and chart type. Only the series and its name
			// are taken from the working chart; other drawing settings come from those defaults.
			for (rowIndex = 0; rowIndex < gsCustomWinChart.SeriesDrawingList.Count; rowIndex++) 
			{
				if (rowIndex >= parentChart.SeriesDrawingList.Count) // Create a new series if it doesn't exist
				{
					Series tempseries = new Series();
					SeriesDrawing tempseriesdrawing = new SeriesDrawing(tempseries);

					parentChart.SeriesDrawingList.Add(tempseriesdrawing);
					parentChart.SeriesDefaults.SetDefaultSeriesDrawingProperties(tempseriesdrawing, rowIndex, parentChart.ChartType);
				}
				// The working chart's Series instance itself is passed to ReplaceSeries; no copy
				// is made at this point.
				parentChart.ReplaceSeries(rowIndex, gsCustomWinChart.GetSeriesDrawing(rowIndex).GetSeries() );

				parentChart.GetSeriesDrawing(rowIndex).SeriesName = gsCustomWinChart.GetSeriesDrawing(rowIndex).SeriesName;
			}		

			// Recalculation runs once all series are in place and before the pie and cylinder
			// adjustments below.
			parentChart.ReconcileAndRecalcAll();

			if (parentChart.ChartType == ChartType.Pie || parentChart.ChartType == ChartType.Cylinder ) // because the sample data is created, the label settings must always be set
			{
				if (parentChart.SeriesDrawingList.Count > 0)
				{
					// Add labeling to the charts with pie/cylinder
					((SeriesDrawing) parentChart.SeriesDrawingList[0]).MarkerType = MarkerType.None;
					if (parentChart.SeriesDrawingList.Count > 0)
					{
						// Only series 0 is adjusted: its marker labels follow the series defaults,
						// and its pie label lines get length 20.
						parentChart.GetSeriesDrawing(0).MarkerLabelsOn = parentChart.SeriesDefaults.MarkerLabelsOn;
						parentChart.GetSeriesDrawing(0).PieLabelLineLength = 20;
					}
				}
			}

			parentChart.SeriesDefaults.MarkerLabelsOn = parentChart.SeriesDefaults.MarkerLabelsOn;
			parentChart.SeriesDefaults.SymbolsOn = parentChart.SeriesDefaults.SymbolsOn;
		}

		/// <summary>
		/// Loads the customseries from the parent chart (real chart)
		/// </summary>
		private void LoadCustomSeries()
		{
			// load only the series' that exist in the realchart, therefore clear out all other series in the customchart
			this.gsCustomWinChart.SeriesDrawingList.Clear();

			// Copying only the parent's series gives the working chart exactly as many series as
			// the parent; FillCustomGrid then reads these copies.
			for (int i=0; i < this.parentChart.SeriesDrawingList.Count; i++)
			{
				// Object reference needs to be different, hence need to .Copy()
				this.gsCustomWinChart.AddSeries(this.parentChart.GetSeriesDrawing(i).GetSeries().Copy());
			}
		}

		/// <summary>
		/// Snapshots each parent series' MarkerLabelsOn and SymbolsOn flags into two lists, indexed
		/// by series position, so SaveMarkersSymbols can write them back.
		/// </summary>
		private void LoadMarkersSymbols()
		{
			this._arrMarkersOn.Clear();
			this._arrSymbolsOn.Clear();

			for (int i=0; i<this.parentChart.SeriesDrawingList.Count; i++)
			{
				this._arrMarkersOn.Add(this.parentChart.GetSeriesDrawing(i).MarkerLabelsOn);
				this._arrSymbolsOn.Add(this.parentChart.GetSeriesDrawing(i).SymbolsOn);
			}
		}

		private void SaveMarkersSymbols()
		{
			// Flags are restored by position. The bounds checks let the parent hold more series
			// than were snapshotted, and those extra series keep their current flags.
			for (int i=0; i<this.parentChart.SeriesDrawingList.Count; i++)
			{
				if (i < this._arrMarkersOn.Count)
					this.parentChart.GetSeriesDrawing(i).MarkerLabelsOn = (bool) this._arrMarkersOn[i];
				if (i < this._arrSymbolsOn.Count)
					this.parentChart.GetSeriesDrawing(i).SymbolsOn = (bool) this._arrSymbolsOn[i];
			}
		}
		
		private void SetTooltips()
		{
			// Every tooltip text is read from GSWizardResource, and a fresh ToolTip is created on
			// each call.
			resourceManager = new System.Resources.ResourceManager("GSWizardResource",  System.Reflection.Assembly.GetExecutingAssembly() );

			// Create the ToolTip and associate all controls
			this.toolTip = new System.Windows.Forms.ToolTip();

			// Set up the ToolTip text for all tooltips
			toolTip.SetToolTip(this.radioDataConnection, resourceManager.GetString("DataDialog_DataConnection_ToolTip"));
			// A label and its input control share one text, so hovering over either shows the same
			// hint.
			toolTip.SetToolTip(this.radioCustomData, resourceManager.GetString("DataDialog_CustomData_ToolTip"));
			
			toolTip.SetToolTip(this.lblConnectionString, resourceManager.GetString("DataDialog_ConnectionString_ToolTip"));
			toolTip.SetToolTip(this.txtConnectionString, resourceManager.GetString("DataDialog_ConnectionString_ToolTip"));
			
			toolTip.SetToolTip(this.lblQueryStatement, resourceManager.GetString("DataDialog_QueryStatement_ToolTip"));
			toolTip.SetToolTip(this.txtQueryStatement, resourceManager.GetString("DataDialog_QueryStatement_ToolTip"));

			toolTip.SetToolTip(this.btnTestConnection, resourceManager.GetString("DataDialog_TestConnection_ToolTip"));
			
			toolTip.SetToolTip(this.lbChartSeries, resourceManager.GetString("DataDialog_ChartSeries_ToolTip"));
			toolTip.SetToolTip(this.lblChartSeries, resourceManager.GetString("DataDialog_ChartSeries_ToolTip"));

			toolTip.SetToolTip(this.btnSeriesAdd, resourceManager.GetString("DataDialog_AddSeries_ToolTip"));
			toolTip.SetToolTip(this.btnSeriesDelete, resourceManager.GetString("DataDialog_DeleteSeries_ToolTip"));
		
			toolTip.SetToolTip(this.cboXValue, resourceManager.GetString("DataDialog_XValue_ToolTip"));
			toolTip.SetToolTip(this.labelXValue, resourceManager.GetString("DataDialog_XValue_ToolTip"));
			
			toolTip.SetToolTip(this.cboYValue, resourceManager.GetString("DataDialog_YValue_ToolTip"));
			toolTip.SetToolTip(this.labelYValue, resourceManager.GetString("DataDialog_YValue_ToolTip"));
			
			toolTip.SetToolTip(this.cboZValue, resourceManager.GetString("DataDialog_ZValue_ToolTip"));
			toolTip.SetToolTip(this.lblZValue, resourceManager.GetString("DataDialog_ZValue_ToolTip"));
			
			toolTip.SetToolTip(this.cboHighValue, resourceManager.GetString("DataDialog_HighValue_ToolTip"));
			toolTip.SetToolTip(this.lblHighValue, resourceManager.GetString("DataDialog_HighValue_ToolTip"));
			
			toolTip.SetToolTip(this.cboLowValue, resourceManager.GetString("DataDialog_LowValue_ToolTip"));			
			toolTip.SetToolTip(this.lblLowValue, resourceManager.GetString("DataDialog_LowValue_ToolTip"));
			
			toolTip.SetToolTip(this.cboCloseValue, resourceManager.GetString("DataDialog_CloseValue_ToolTip"));
			toolTip.SetToolTip(this.lblCloseValue, resourceManager.GetString("DataDialog_CloseValue_ToolTip"));

			toolTip.SetToolTip(this.cboOpenValue, resourceManager.GetString("DataDialog_OpenValue_ToolTip"));
			toolTip.SetToolTip(this.lblOpenValue, resourceManager.GetString("DataDialog_OpenValue_ToolTip"));
			
			toolTip.SetToolTip(this.cboAngleValue, resourceManager.GetString("DataDialog_AngleValue_ToolTip"));
			toolTip.SetToolTip(this.lblAngleValue, resourceManager.GetString("DataDialog_AngleValue_ToolTip"));
			
			toolTip.SetToolTip(this.cboRadiusValue, resourceManager.GetString("DataDialog_RadiusValue_ToolTip"));
			toolTip.SetToolTip(this.lblRadiusValue, resourceManager.GetString("DataDialog_RadiusValue_ToolTip"));
			
			toolTip.SetToolTip(this.lblCustomData, resourceManager.GetString("DataDialog_SetCustomData_ToolTip"));
			toolTip.SetToolTip(this.dgCustomData, resourceManager.GetString("DataDialog_SetCustomData_ToolTip"));
			
			toolTip.SetToolTip(this.btnHelp, resourceManager.GetString("DataDialog_Help_ToolTip"));
			toolTip.SetToolTip(this.btnCancel, resourceManager.GetString("DataDialog_Cancel_ToolTip"));
			toolTip.SetToolTip(this.btnApply, resourceManager.GetString("DataDialog_Apply_ToolTip"));
			toolTip.SetToolTip(this.btnFinish, resourceManager.GetString("DataDialog_Finish_ToolTip"));			
		}



		/// <summary>
		/// Receives the chart control of the main chart.
		/// </summary>
		/// <param name="chart">The chart control of the main GSControl/VBChart.</param>
        public void GetGSControl(SolvoTro.IxsaVex.Charting.VBChartWin chart)
        {
            // Stores the inner chart object of the passed control in gsWinChart, not the control
            // itself.
            gsWinChart = chart.Chart;
        }
		
		

		protected virtual void LoadSettings()
		{

		}

		private void ApplySeriesDrawing(SeriesDrawing TargetSD, SolvoTro.IxsaVex.Charting.SeriesDrawing SourceSD)
		{
			// Copies drawing settings from SourceSD onto TargetSD one property at a time. Nested
			// fills, lines, text settings and the symbol go through the Apply helpers, which write
			// into the objects TargetSD's getters return instead of assigning the source's
			// objects. The series data itself is not copied.
			TargetSD.CandleStickBoxWidth = SourceSD.CandleStickBoxWidth;
		
			TargetSD.ColorCloseHigher = SourceSD.ColorCloseHigher;
			TargetSD.ColorCloseLower = SourceSD.ColorCloseLower;		
			TargetSD.DisplayInLegend = SourceSD.DisplayInLegend;		
			TargetSD.DoughnutThickness = SourceSD.DoughnutThickness;		
			
			ApplyBackground(TargetSD.GanttCompletionFill, SourceSD.GanttCompletionFill);
			
			TargetSD.ImageMapExtraString = SourceSD.ImageMapExtraString;
			TargetSD.ImageMapUrl = SourceSD.ImageMapUrl;
			TargetSD.LinesOn = SourceSD.LinesOn;
			TargetSD.MapToXPrime = SourceSD.MapToXPrime;
			TargetSD.MapToYPrime = SourceSD.MapToYPrime;
			
			ApplyBackground(TargetSD.MarkerFill,SourceSD.MarkerFill);
			
			TargetSD.MarkerLabelGap = SourceSD.MarkerLabelGap;
			
			ApplyTextPainter(TargetSD.MarkerLabelProperties, SourceSD.MarkerLabelProperties);
			
			TargetSD.MarkerLabelsOn = SourceSD.MarkerLabelsOn;
			
			ApplyLine(TargetSD.MarkerLine, SourceSD.MarkerLine);
			ApplyLine(TargetSD.MarkerOutline, SourceSD.MarkerOutline);
			
			TargetSD.MarkerOutlineEnabled = SourceSD.MarkerOutlineEnabled;
			TargetSD.MarkerType = SourceSD.MarkerType;
			TargetSD.Pie3DRotation = SourceSD.Pie3DRotation; 				
			TargetSD.Pie3DThickness = SourceSD.Pie3DThickness;
			TargetSD.PieExplodePercent = SourceSD.PieExplodePercent ;
			
			ApplyLine(TargetSD.PieLabelLine, SourceSD.PieLabelLine);

			TargetSD.PieLabelLineLength = SourceSD.PieLabelLineLength;
			TargetSD.PieLabelLocation = SourceSD.PieLabelLocation;
			TargetSD.PieLabelThreshold = SourceSD.PieLabelThreshold;
			TargetSD.PieSize = SourceSD.PieSize;
			TargetSD.PieSmartLabelMidPoint = SourceSD.PieSmartLabelMidPoint;
			TargetSD.PieSmartLabelMinFontSize = SourceSD.PieSmartLabelMinFontSize;
			TargetSD.PieSmartLabelOffset = SourceSD.PieSmartLabelOffset;
			TargetSD.PieUnits = SourceSD.PieUnits;
			TargetSD.RadarFillEnabled = SourceSD.RadarFillEnabled;
			TargetSD.SeriesName = SourceSD.SeriesName;
			TargetSD.SticksOn = SourceSD.SticksOn;
			
			ApplySymbol(TargetSD.Symbol, SourceSD.Symbol);

			TargetSD.SymbolsOn = SourceSD.SymbolsOn;
			
			TargetSD.TickWidthClose = SourceSD.TickWidthClose;
			TargetSD.TickWidthHigh = SourceSD.TickWidthHigh;
			TargetSD.TickWidthLow = SourceSD.TickWidthLow;
			TargetSD.TickWidthOpen = SourceSD.TickWidthOpen;
		}

		private void ApplyBackground(SolvoTro.IxsaVex.Charting.Background TargetBackground,SolvoTro.IxsaVex.Charting.Background SourceBackground)
		{
			// Copies each background setting shown, image file paths included, onto the target
			// background.
			TargetBackground.BackgroundType = SourceBackground.BackgroundType;
			TargetBackground.Color = SourceBackground.Color;
			TargetBackground.GradientEndColor = SourceBackground.GradientEndColor;
			TargetBackground.GradientStartColor = SourceBackground.GradientStartColor;
			TargetBackground.GradientStyle = SourceBackground.GradientStyle;
			TargetBackground.ImageFile = SourceBackground.ImageFile;
			TargetBackground.PatternBackgroundColor =SourceBackground.PatternBackgroundColor; 
			TargetBackground.PatternForegroundColor =SourceBackground.PatternForegroundColor;
			TargetBackground.PatternStyle = SourceBackground.PatternStyle;
			TargetBackground.Position = SourceBackground.Position;
			TargetBackground.Shade3DAmount = SourceBackground.Shade3DAmount; 
			TargetBackground.TextureImageFile = SourceBackground.TextureImageFile;
			TargetBackground.Transparency = SourceBackground.Transparency;
			TargetBackground.TransparentColor = SourceBackground.TransparentColor;
		}
		private void ApplyTextPainter(SolvoTro.IxsaVex.Charting.TextPainter TargetTextPainter, SolvoTro.IxsaVex.Charting.TextPainter SourceTextPainter)
		{
			// Copies text color, shadow, font, alignment, rotation, rendering, transparency and
			// trimming settings.
			TargetTextPainter.Color = SourceTextPainter.Color;
			TargetTextPainter.DrawShadow = SourceTextPainter.DrawShadow;
			TargetTextPainter.Font = SourceTextPainter.Font;
			TargetTextPainter.HorizontalAlignment = SourceTextPainter.HorizontalAlignment;
			TargetTextPainter.RotateAngle = SourceTextPainter.RotateAngle; 
			TargetTextPainter.TextRenderingMode = SourceTextPainter.TextRenderingMode;
			TargetTextPainter.TextTransparency = SourceTextPainter.TextTransparency;
			TargetTextPainter.TextTrimmingMode = SourceTextPainter.TextTrimmingMode;
			TargetTextPainter.VerticalAlignment = SourceTextPainter.VerticalAlignment;
		}

		private void ApplyLine(SolvoTro.IxsaVex.Charting.Line TargetLine, SolvoTro.IxsaVex.Charting.Line SourceLine)
		{
			// Copies color, dash, thickness and transparency from one line to the other.
			TargetLine.Color = SourceLine.Color;
			TargetLine.DashPattern = SourceLine.DashPattern;
			TargetLine.DashStyle = SourceLine.DashStyle;
			TargetLine.Thickness = SourceLine.Thickness;
			TargetLine.Transparency = SourceLine.Transparency;
		}

		private void ApplySymbol(SolvoTro.IxsaVex.Charting.Symbol TargetSymbol, SolvoTro.IxsaVex.Charting.Symbol SourceSymbol)
		{
			// The symbol's fill and outline go through ApplyBackground and ApplyLine before its
			// plain settings are assigned.
			ApplyBackground(TargetSymbol.Background,SourceSymbol.Background);
			TargetSymbol.Center = SourceSymbol.Center;
			TargetSymbol.LineThickness = SourceSymbol.LineThickness;
			ApplyLine(TargetSymbol.Outline,SourceSymbol.Outline);
			TargetSymbol.OutlineEnabled = SourceSymbol.OutlineEnabled;
			TargetSymbol.Pattern = SourceSymbol.Pattern;
			TargetSymbol.PatternColor = SourceSymbol.PatternColor;
			TargetSymbol.Shape = SourceSymbol.Shape;
			TargetSymbol.Size = SourceSymbol.Size;
			TargetSymbol.Type = SourceSymbol.Type;
		}

		private void btnTestConnection_Click(object sender, System.EventArgs e) 
		{
			// The test button does its work by rebinding the axis drop-downs.
			BindAxisDropDowns();
		}

		private void btnApply_Click(object sender, System.EventArgs e) 
		{
			// Custom values only when the custom grid is the source, as Finish sets it.
			IsCustomValue = this.radioCustomData.Checked;

			// If neither radio button is checked, nothing is saved and IsModified stays as it was,
			// but the layout is still recalculated below.
			if (this.radioDataConnection.Checked)
			{
				SaveDataConnectionAndSeriesSettings();
				// IsModified is set only after a save branch has run.
				this.IsModified = true;
			}
			else if (this.radioCustomData.Checked)
			{
				// The custom grid's rows and labels replace the parent chart's series and X
				// labels.
				SaveCustomGridAndApplySeries();
				this.IsModified = true;

			}

			// Recorded after the save so it reflects that an Apply has taken place.
			this.isApplyClicked = true;

			// Recalcs and relayouts the chart
			this.parentChart.RecalcLayout();
		}
	}
}

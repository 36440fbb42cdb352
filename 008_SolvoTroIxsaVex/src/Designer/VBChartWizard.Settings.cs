/*
 * Copies chart settings between the host chart (Chart) and the wizard's preview chart
 * (gsWizardChart.Chart), and between the preview chart and the form controls. LoadSettings clones
 * every property of the host into the preview by serializing it to a memory stream.
 * LoadSeriesDefaults, LoadTrendDefaults and LoadMarkerListDefaults then copy series, data-point
 * visibility, axis labels, trends and marker colors. The Fill methods read only from the preview
 * chart, so the controls show host values only after the preview has been loaded. SaveSettings
 * writes the preview back into the host and restores a backup of the host if that fails.
 */
namespace SolvoTro.IxsaVex.Designer
{
	using System;
	using System.Drawing;
	using System.Data;
	using System.Windows.Forms;
	using System.IO;
	using SolvoTro.IxsaVex.Charting;
	using SolvoTro.IxsaVex.Charting.Designer;
	using SolvoTro.IxsaVex.SeriesData;
	using System.Data.OleDb;
	
	// VBChartWizard
	public partial class VBChartWizard : WizardBaseChartDesigner
	{
		/// <summary>
		/// Sets up the general, axis, 3D, statistics and marker parts of the form in that sequence.
		/// </summary>
		private void InitControls()
		{
			InitGeneral();
			InitAxis();
			Init3D();
			InitStatistics();
			InitMarkers();
		}

		/// <summary>
		/// Fills the general, Cartesian axis and polar axis tabs from the preview chart; the
		/// markers tab is not filled from here.
		/// </summary>
		private void FillDefaultValues()
		{
			FillGeneralTab();
			FillAxisTab();
			FillPolarAxisTab();
		}

		private void FillGeneralTab()
		{
			cboChartType.SelectedChartType = gsWizardChart.Chart.ChartType;
			txtChartTitle.Text = gsWizardChart.Chart.ChartTitle.Text;
			chkLegendOn.Checked = gsWizardChart.Chart.Legend.IsVisible;
			chkLegendHorizontal.Checked = gsWizardChart.Chart.Legend.DisplayHorizontal;

			// If the title getter throws, for example because it returns null, the text box keeps
			// its current text and the rest of the tab is still filled.
			try
			{
				txtLeftTitle.Text = gsWizardChart.Chart.GetGridLeftTitle().Text;
			}
			catch
			{
			}

			try
			{
				txtBottomTitle.Text = gsWizardChart.Chart.GetGridBottomTitle().Text;
			}
			catch
			{
			}
			// Reads the AutoRun flag from the current user's registry. A missing subkey leaves the
			// checkbox unchanged. A missing value makes ToString throw on null, and a string other
			// than "true" or "false" makes Boolean.Parse throw; both are swallowed.
			Microsoft.Win32.RegistryKey theRegKey = Microsoft.Win32.Registry.CurrentUser;
			try
			{
				Microsoft.Win32.RegistryKey theRegKeyValue = theRegKey.OpenSubKey(WIZARD_REGKEY_AUTORUN);
				if(theRegKeyValue != null)
				{
					chkAutoRun.Checked = Boolean.Parse(theRegKeyValue.GetValue("AutoRun").ToString().ToLower());
				}
			}
			catch
			{
			}
		}

		/// <summary>
		/// Picks the 3D axes (X, Y, Z) or the 2D axes (X, Y) by passing the chart type's name to
		/// IsChart3D; only the 2D branch also fills the margin and clipping controls.
		/// </summary>
		private void FillAxisTab()
		{
			if( IsChart3D(gsWizardChart.Chart.ChartType.ToString()) )
			{
				txtXTickInterval.Text = gsWizardChart.Chart.Grid.Axis3DX.MajorTickInterval.ToString();
				txtXTickCount.Text = gsWizardChart.Chart.Grid.Axis3DX.MajorTickCount.ToString();
				txtXMinorTick.Text = gsWizardChart.Chart.Grid.Axis3DX.MinorTicks.ToString();
				chkXAxisGridLine.Checked = gsWizardChart.Chart.Grid.Axis3DX.GridLinesOn;
				colorPickerXAxisColor.Color = gsWizardChart.Chart.Grid.Axis3DX.Color;
				colorPickerXAxisGridLineColor.Color = gsWizardChart.Chart.Grid.Axis3DX.GridLineProperties.Color;
				// A nonzero tick count selects the count radio button, and zero selects the
				// interval radio button. For example, a count of 5 selects radioXMajorTickCount
				// and a count of 0 selects radioXTickInterval. The same rule is used for every
				// axis below.
				if (gsWizardChart.Chart.Grid.Axis3DX.MajorTickCount != 0)
				{
					radioXMajorTickCount.Checked = true;
				}
				else
				{
					radioXTickInterval.Checked = true;
				}

				if (gsWizardChart.Chart.Grid.Axis3DX.AxisMode == AxisMode.Category)
				{
					radioButtonXAxisModeCategory.Checked = true;
				}
				else
				{
					radioButtonXAxisModeNumeric.Checked = true;
				}
				
				// The grid-line color picker is enabled exactly when grid lines are on for that
				// axis.
				if(chkXAxisGridLine.Checked)
				{
					colorPickerXAxisGridLineColor.Enabled = true;
				}
				else
				{
					colorPickerXAxisGridLineColor.Enabled = false;
				}
			
				txtYTickInterval.Text = gsWizardChart.Chart.Grid.Axis3DY.MajorTickInterval.ToString();
				txtYTickCount.Text = gsWizardChart.Chart.Grid.Axis3DY.MajorTickCount.ToString();
				txtYMinorTick.Text = gsWizardChart.Chart.Grid.Axis3DY.MinorTicks.ToString();
				chkYAxisGridLine.Checked = gsWizardChart.Chart.Grid.Axis3DY.GridLinesOn;
				colorPickerYAxisColor.Color = gsWizardChart.Chart.Grid.Axis3DY.Color;
				colorPickerYAxisGridLineColor.Color = gsWizardChart.Chart.Grid.Axis3DY.GridLineProperties.Color;
				
				if (gsWizardChart.Chart.Grid.Axis3DY.MajorTickCount != 0)
				{
					radioYMajorTickCount.Checked = true;
				}
				else
				{
					radioYTickInterval.Checked = true;
				}

				if(chkYAxisGridLine.Checked)
				{
					colorPickerYAxisGridLineColor.Enabled = true;
				}
				else
				{
					colorPickerYAxisGridLineColor.Enabled = false;
				}

				txtZTickInterval.Text = gsWizardChart.Chart.Grid.Axis3DZ.MajorTickInterval.ToString();
				txtZTickCount.Text = gsWizardChart.Chart.Grid.Axis3DZ.MajorTickCount.ToString();
				txtZMinorTick.Text = gsWizardChart.Chart.Grid.Axis3DZ.MinorTicks.ToString();
				chkZAxisGridLine.Checked = gsWizardChart.Chart.Grid.Axis3DZ.GridLinesOn;
				colorPickerZAxisColor.Color = gsWizardChart.Chart.Grid.Axis3DZ.Color;
				colorPickerZAxisGridLineColor.Color = gsWizardChart.Chart.Grid.Axis3DZ.LabelProperties.Color;
				
				if (gsWizardChart.Chart.Grid.Axis3DZ.MajorTickCount != 0)
				{
					radioZMajorTickCount.Checked = true;
				}
				else
				{
					radioZTickInterval.Checked = true;
				}
				if(chkZAxisGridLine.Checked)
				{
					colorPickerZAxisGridLineColor.Enabled = true;
				}
				else
				{
					colorPickerZAxisGridLineColor.Enabled = false;
				}
				// Only the two picture boxes are made visible in the 3D branch; the Z-axis and
				// clipping panels keep their current visibility.
				picBoxZAxisWhite.Visible = true;
				pictureBoxAxisClipping.Visible = true;
			}
			else
			{
				txtXTickInterval.Text = gsWizardChart.Chart.Grid.AxisX.MajorTickInterval.ToString();
				txtXTickCount.Text = gsWizardChart.Chart.Grid.AxisX.MajorTickCount.ToString();
				txtXMinorTick.Text = gsWizardChart.Chart.Grid.AxisX.MinorTicks.ToString();
				chkXAxisGridLine.Checked = gsWizardChart.Chart.Grid.AxisX.GridLinesOn;
				colorPickerXAxisColor.Color = gsWizardChart.Chart.Grid.AxisX.Color;
				colorPickerXAxisGridLineColor.Color = gsWizardChart.Chart.Grid.AxisX.GridLineProperties.Color;
				if (gsWizardChart.Chart.Grid.AxisX.MajorTickCount != 0)
				{
					radioXMajorTickCount.Checked = true;
				}
				else
				{
					radioXTickInterval.Checked = true;
				}
			
				if (gsWizardChart.Chart.Grid.AxisX.AxisMode == AxisMode.Category)
				{
					radioButtonXAxisModeCategory.Checked = true;
				}
				else
				{
					radioButtonXAxisModeNumeric.Checked = true;
				}
				
				if(chkXAxisGridLine.Checked)
				{
					colorPickerXAxisGridLineColor.Enabled = true;
				}
				else
				{
					colorPickerXAxisGridLineColor.Enabled = false;
				}

				txtYTickInterval.Text = gsWizardChart.Chart.Grid.AxisY.MajorTickInterval.ToString();
				txtYTickCount.Text = gsWizardChart.Chart.Grid.AxisY.MajorTickCount.ToString();
				txtYMinorTick.Text = gsWizardChart.Chart.Grid.AxisY.MinorTicks.ToString();
				chkYAxisGridLine.Checked = gsWizardChart.Chart.Grid.AxisY.GridLinesOn;
				colorPickerYAxisColor.Color = gsWizardChart.Chart.Grid.AxisY.Color;
				colorPickerYAxisGridLineColor.Color = gsWizardChart.Chart.Grid.AxisY.GridLineProperties.Color;
				if (gsWizardChart.Chart.Grid.AxisY.MajorTickCount != 0)
				{
					radioYMajorTickCount.Checked = true;
				}
				else
				{
					radioYTickInterval.Checked = true;
				}
				if(chkYAxisGridLine.Checked)
				{
					colorPickerYAxisGridLineColor.Enabled = true;
				}
				else
				{
					colorPickerYAxisGridLineColor.Enabled = false;
				}
				// A 2D chart has no Z axis, so the Z-axis panel, the clipping panel and their
				// pictures are hidden.
				panelZAxis.Visible = false;
				picBoxZAxisWhite.Visible = false;

				panelAxisClipping.Visible = false;
				pictureBoxAxisClipping.Visible = false;

				// Runs before the four clip fields are copied into the checkboxes, so the
				// checkboxes show whatever values this call leaves in those fields.
				SetClippingAsPerChartType();

				chkRightMarginClipping.Checked = this.isRightClip;
				chkLeftMarginClipping.Checked = this.isLeftClip;
				chkTopMarginClipping.Checked = this.isTopClip;
				chkBottomMarginClipping.Checked = this.isBottomClip;

				// The margins are shown as the grid's numeric values converted to text, one per
				// side.
				txtAxisLeftMargin.Text = this.gsWizardChart.Chart.Grid.MarginAxisLeft.ToString();
				txtAxisRightMargin.Text = this.gsWizardChart.Chart.Grid.MarginAxisRight.ToString();
				txtAxisTopMargin.Text = this.gsWizardChart.Chart.Grid.MarginAxisTop.ToString();
				txtAxisBottomMargin.Text = this.gsWizardChart.Chart.Grid.MarginAxisBottom.ToString();
				
			}
		}

		/// <summary>
		/// Fills the polar controls every time, whatever the chart type. The combo boxes are
		/// selected by the enum values the axes hold.
		/// </summary>
		private void FillPolarAxisTab()
		{
			txtAxisPolarAngularMajorTickCount.Text = this.gsWizardChart.Chart.Grid.AxisAngular.MajorTickInterval.ToString();
			txtAxisPolarAngularMinorTickCount.Text = this.gsWizardChart.Chart.Grid.AxisAngular.MinorTicks.ToString();
			cboAxisPolarAngularStartPosition.SelectedItem = this.gsWizardChart.Chart.Grid.AxisAngular.StartPosition;
			txtAxisPolarRadialMajorTickInterval.Text = this.gsWizardChart.Chart.Grid.AxisRadial.MajorTickInterval.ToString();
			txtAxisPolarRadialMinorTickCount.Text = this.gsWizardChart.Chart.Grid.AxisRadial.MinorTicks.ToString();
			cboAxisPolarRadialAxisPosition.SelectedItem = this.gsWizardChart.Chart.Grid.AxisRadial.AxisPosition;
		}

		/// <summary>
		/// Works in the opposite direction to the Fill methods: it pushes the marker controls into
		/// the preview chart's series defaults. The integer slider values are widened to float for
		/// the thickness settings.
		/// </summary>
		private void ReLoadMarkersTab()
		{
			this.gsWizardChart.Chart.SeriesDefaults.MarkerLabelsOn = this.chkMarkerLabelsOn.Checked;
			this.gsWizardChart.Chart.SeriesDefaults.MarkerLineThickness = (float)this.sliderMarkerLineThickness.Value;
			this.gsWizardChart.Chart.SeriesDefaults.MarkerOutlineThickness = (float)this.sliderMarkerOutlineThickness.Value;
			this.gsWizardChart.Chart.SeriesDefaults.MarkerOutlineEnabled = this.chkMarkersOutlineOn.Checked;
			this.gsWizardChart.Chart.SeriesDefaults.SymbolsOn = this.chkSymbolOn.Checked;
			this.gsWizardChart.Chart.SeriesDefaults.SymbolSize = this.sliderSymbolSize.Value;
		}

		private void FillMarkersTab()
		{
		}

		/// <summary>
		/// The host is serialized into a stream. GetBuffer is then wrapped in a new stream, which
		/// gives a reader positioned at zero over the written bytes and any spare capacity after
		/// them. Any exception is swallowed, so the preview keeps whatever was applied before the
		/// failure.
		/// </summary>
		protected virtual void LoadSettings()
		{
			try
			{
				MemoryStream buffer = new MemoryStream();
				this.Chart.WriteAllChartProperties(buffer);
				buffer = new MemoryStream(buffer.GetBuffer());
			
				this.gsWizardChart.Chart.ReadAllChartProperties(buffer);
				buffer.Close();
			}
			catch
			{
			}
		}

		/// <summary>
		/// Rebuilds the preview's series from the host series, index by index. It also copies the
		/// database connection strings, data-point visibility and axis label settings.
		/// </summary>
		private void LoadSeriesDefaults()
		{
			string connectString = this.Chart.OleDBConnect.ConnectString;
			string selectString = this.Chart.OleDBConnect.SelectString;
			// Both comparisons test the same value, so each string is copied whenever it is not
			// empty; a null string also passes the test.
			if ( ( connectString != "" || connectString != string.Empty ) )
			{
				this.gsWizardChart.Chart.OleDBConnect.ConnectString = connectString;
			}
			if ( ( selectString != "" || selectString != string.Empty ) )
			{
				this.gsWizardChart.Chart.OleDBConnect.SelectString = selectString;
			}

			// After Clear the preview list is empty. On each pass the count therefore equals i, so
			// a blank SeriesDrawing is added to give ReplaceSeries a slot at index i. AddSeries is
			// the fallback when the replace reports failure.
			this.gsWizardChart.Chart.SeriesDrawingList.Clear();
			for(int i = 0 ; i < this.Chart.SeriesDrawingList.Count ; i ++)
			{
				// Each series is copied inside its own try, so a failure skips the rest of that
				// series only and the loop goes on with the next index.
				try
				{
					if(this.gsWizardChart.Chart.SeriesDrawingList.Count <= i)
						this.gsWizardChart.Chart.SeriesDrawingList.Add(new SeriesDrawing());
					bool seriesOK = this.gsWizardChart.Chart.ReplaceSeries(i,((SeriesDrawing)this.Chart.SeriesDrawingList[i]).GetSeries());
					if(!seriesOK)
						this.gsWizardChart.Chart.AddSeries(((SeriesDrawing)this.Chart.SeriesDrawingList[i]).GetSeries());

					this.ApplySeriesDrawing(gsWizardChart.Chart.GetSeriesDrawing(i),this.Chart.GetSeriesDrawing(i));

					// The visibility of each data point is copied one index at a time, over as
					// many points as the host series has in its Labels component.
					for(int j = 0 ; j < this.Chart.GetSeriesDrawing(i).GetSeries().DataPointCount(SeriesComponent.Labels) ; j++)
					{
						if( this.Chart.GetSeriesDrawing(i).IsDataPointVisible(j) )
						{
							gsWizardChart.Chart.GetSeriesDrawing(i).ShowDataPoint(j);
						}
						else
						{
							gsWizardChart.Chart.GetSeriesDrawing(i).HideDataPoint(j);
						}
					}
				}
				catch
				{
				}
			}
			// Copies the pie axis user labels from index 0 up to the first index whose label is
			// null. The break is checked after the copy, so the loop stops after index 51; at most
			// 52 labels (0 to 51) are copied. This runs only when the host's X axis has a label
			// series.
			try
			{
				if(this.Chart.Grid.AxisX.LabelSeries != null)
				{
					for(int i = 0; this.Chart.Grid.AxisPie.GetUserLabel((double)i) != null ; i++)
					{
						this.gsWizardChart.Chart.Grid.AxisPie.SetUserLabel((double)i,
							this.Chart.Grid.AxisPie.GetUserLabel((double)i));
						if(i > 50)
							break;
					}
				}
			}
			catch{}

			// A label series is assigned only when the host has one; otherwise the preview keeps
			// its own.
			if(this.Chart.Grid.Axis3DX.LabelSeries != null)
			{
				this.gsWizardChart.Chart.Grid.Axis3DX.LabelSeries = 
					this.Chart.Grid.Axis3DX.LabelSeries;
			}
			if(this.Chart.Grid.AxisX.LabelSeries != null)
			{
				this.gsWizardChart.Chart.Grid.AxisX.LabelSeries = 
					this.Chart.Grid.AxisX.LabelSeries;
			}
		}

		/// <summary>
		/// Copies the drawing settings of one series. Plain values are assigned directly. The fill,
		/// text, line and symbol settings are handed, as the target's existing object together with
		/// the source's, to the matching Apply helper.
		/// </summary>
		private void ApplySeriesDrawing(SeriesDrawing TargetSD, SeriesDrawing SourceSD)
		{
			TargetSD.CandleStickBoxWidth = SourceSD.CandleStickBoxWidth;
			TargetSD.ColorCloseHigher = SourceSD.ColorCloseHigher;
			TargetSD.ColorCloseLower = SourceSD.ColorCloseLower;
			TargetSD.DisplayInLegend = SourceSD.DisplayInLegend;
			TargetSD.DoughnutThickness = SourceSD.DoughnutThickness;
			this.ApplyBackground(TargetSD.GanttCompletionFill , SourceSD.GanttCompletionFill);
			TargetSD.ImageMapExtraString = SourceSD.ImageMapExtraString;
			TargetSD.ImageMapUrl =	SourceSD.ImageMapUrl;
			TargetSD.LinesOn =	SourceSD.LinesOn;
			TargetSD.MapToXPrime = SourceSD.MapToXPrime;
			TargetSD.MapToYPrime = SourceSD.MapToYPrime;
			ApplyBackground(TargetSD.MarkerFill , SourceSD.MarkerFill);
			TargetSD.MarkerLabelGap = SourceSD.MarkerLabelGap;
			this.ApplyTextPainter(TargetSD.MarkerLabelProperties , SourceSD.MarkerLabelProperties);
			TargetSD.MarkerLabelsOn = SourceSD.MarkerLabelsOn;
			this.ApplyLine(TargetSD.MarkerLine , SourceSD.MarkerLine);
			this.ApplyLine(TargetSD.MarkerOutline , SourceSD.MarkerOutline);
			TargetSD.MarkerOutlineEnabled = SourceSD.MarkerOutlineEnabled;
			TargetSD.MarkerType = SourceSD.MarkerType;
			TargetSD.Pie3DRotation = SourceSD.Pie3DRotation;
			TargetSD.Pie3DThickness = SourceSD.Pie3DThickness;
			TargetSD.PieExplodePercent = SourceSD.PieExplodePercent;
			this.ApplyLine(TargetSD.PieLabelLine , SourceSD.PieLabelLine);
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
			ApplySymbol(TargetSD.Symbol , SourceSD.Symbol);
			TargetSD.SymbolsOn = SourceSD.SymbolsOn;
			TargetSD.TickWidthClose = SourceSD.TickWidthClose;
			TargetSD.TickWidthHigh = SourceSD.TickWidthHigh;
			TargetSD.TickWidthLow = SourceSD.TickWidthLow;
			TargetSD.TickWidthOpen = SourceSD.TickWidthOpen;
		}
	
		/// <summary>
		/// Copies the host's marker color list into the preview's series defaults through
		/// ApplyMarkerColorList.
		/// </summary>
		private void LoadMarkerListDefaults()
		{
			ApplyMarkerColorList(this.gsWizardChart.Chart.SeriesDefaults.MarkerColorList , this.Chart.SeriesDefaults.MarkerColorList);
		}
	
		/// <summary>
		/// Uses each host series index i to address the preview as well, so it relies on the
		/// preview having a drawing at every host index, as LoadSeriesDefaults builds.
		/// </summary>
		private void LoadTrendDefaults()
		{
			for(int i = 0 ; i < this.Chart.GetSeriesCount() ; i ++)
			{
				for(int j = 0 ; j < this.Chart.GetSeriesDrawing(i).TrendCount ; j ++)
				{
					this.gsWizardChart.Chart.GetSeriesDrawing(i).AddTrend(this.Chart.GetSeriesDrawing(i).GetTrend(j));
				}
			}
		}

		/// <summary>
		/// Backs up the host's properties before anything changes. It clears the host's trend
		/// lines, annotations and border labels, so those lists hold only what the read and
		/// SaveDataConnectionAndSeriesSettings put into them. It then reads in the preview's
		/// properties and recalculates the layout.
		/// </summary>
		protected virtual void SaveSettings()
		{
			MemoryStream backup = new MemoryStream();
			try
			{
				Chart.WriteAllChartProperties(backup);
				ClearTrendLinesBeforeSaving();
				Chart.AnnotationList.Clear();
				Chart.Grid.BorderLabelList.Clear();

				MemoryStream buffer = new MemoryStream();
				this.gsWizardChart.Chart.WriteAllChartProperties(buffer);
				buffer = new MemoryStream(buffer.GetBuffer());
				Chart.ReadAllChartProperties(buffer);
		
				SaveDataConnectionAndSeriesSettings();
				Chart.RecalcLayout();
			}
			catch(Exception ex)
			{
				// A backup exists only if the first write produced bytes. If
				// WriteAllChartProperties itself failed, no restore is tried. The restore repeats
				// the three clears before reading the backup, and any error during the restore is
				// swallowed.
				if(backup.Length > 0)
				{
					try
					{
						ClearTrendLinesBeforeSaving();
						Chart.AnnotationList.Clear();
						Chart.Grid.BorderLabelList.Clear();
						Chart.ReadAllChartProperties(new MemoryStream(backup.GetBuffer()));
						Chart.RecalcLayout();
					}
					catch
					{
					}
				}
				// The original error message is shown whether or not the restore succeeded.
				MessageBox.Show(ex.Message);
			}
		}
	}
}

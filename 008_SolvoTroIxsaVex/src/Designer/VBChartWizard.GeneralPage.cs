/*
 * Works on a preview chart held by the wizard (gsWizardChart.Chart) and copies the result onto the
 * designer's Chart. The general-page handlers write each edit to the preview chart, call
 * RecalcLayout and mark the wizard dirty with SetIsDirty. SaveDataConnectionAndSeriesSettings
 * copies the connection, series, point visibility, custom data, axis labels and symbol and marker
 * flags from the preview chart to Chart. It keeps the per-series flags in _arrSymbolsOn and
 * _arrMarkersOn so it can write them again after ReconcileAndRecalcAll. InitGeneral fills the
 * palette and template lists, and LoadUserControls and LoadCustomDataLabelSeries set up the
 * preview chart's editors and axis labels.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.Data;
using System.Windows.Forms;
using Microsoft.Win32;
using System.IO;
using WSData = SolvoTro.IxsaVex.SeriesData;
using WCharting = SolvoTro.IxsaVex.Charting;
using SolvoTro.IxsaVex.Designer.Wizard;
using SolvoTro.IxsaVex.Charting.Designer;
namespace SolvoTro.IxsaVex.Designer
{
	/// <summary>
	/// Summary description for VBChartWizard.
	/// </summary>
	public partial class VBChartWizard : WizardBaseChartDesigner
	{
		#region Private Methods  *****************************************************************

		#region SaveDataConnectionAndSeriesSettings

		/// <summary>
		/// Makes Chart's series match the preview chart by index. When Chart has fewer series,
		/// drawing objects are appended; when it has more, the extras are removed. For example, 3
		/// preview series against 1 target series appends two, and 2 against 5 removes target
		/// indexes 4 and 3. Each series' data is replaced, and its name and its symbol and marker
		/// flags are copied. When IsCustomValue is set, its Y values are also collected into
		/// CustomDataList.
		/// </summary>
		private void SaveDataConnectionAndSeriesSettings()
		{
			// Both lists are rebuilt on each call and hold one bool per preview series, in series
			// order. The loop after ReconcileAndRecalcAll reads them back by the same index.
			_arrSymbolsOn = new ArrayList();
			_arrMarkersOn = new ArrayList();

			// Wizard Data Connection
			if (gsWizardChart.Chart.OleDBConnect.ConnectString != "" ||
				gsWizardChart.Chart.OleDBConnect.ConnectString != String.Empty)
				this.Chart.OleDBConnect.ConnectString = gsWizardChart.Chart.OleDBConnect.ConnectString;
			// As with the connect string, a preview value equal to the empty string leaves the
			// target's current value in place.
			if (gsWizardChart.Chart.OleDBConnect.SelectString != "" ||
				gsWizardChart.Chart.OleDBConnect.SelectString != String.Empty)
				this.Chart.OleDBConnect.SelectString = gsWizardChart.Chart.OleDBConnect.SelectString;

			int num;

			// Even User has done set the SeriesDrawing in wizard need to clear the CustomDataList 
			// so that user done "Cancel" do not affect the existing data.
			this.Chart.CustomDataList.Clear();

			// num is declared outside the loop because it is still needed after the loop ends. At
			// that point it equals the preview series count, which is where the trimming of extra
			// target series starts.
			num = 0;
			for (; num < gsWizardChart.Chart.SeriesDrawingList.Count; num++)
			{
				// ADD THE SERIES (if there are more than already exist)
				if (this.Chart.SeriesDrawingList.Count <= num)
				{
					// The preview's drawing object is appended only when the target has no series
					// at this index yet. Defaults for the current chart type are then applied to
					// it, and ReplaceSeries below gives it the preview's data.
					this.Chart.SeriesDrawingList.Add(gsWizardChart.Chart.GetSeriesDrawing(num));

					// put in some initial series drawing defaults for the series added

					// The following call places the default series drawing properties in the object
					// we just added to the SeriesDrawingList above.
					this.Chart.SeriesDefaults.SetDefaultSeriesDrawingProperties(this.Chart.GetSeriesDrawing(num),
						this.Chart.SeriesDrawingList.Count - 1, this.Chart.ChartType);
				}
				
				// add series
				this.Chart.ReplaceSeries(num, ((WCharting.SeriesDrawing)(gsWizardChart.Chart.SeriesDrawingList[num])).GetSeries());

				// keep series names
				((WCharting.SeriesDrawing)(this.Chart.SeriesDrawingList[num])).SeriesName =
					((WCharting.SeriesDrawing)(gsWizardChart.Chart.SeriesDrawingList[num])).SeriesName;
				// The flags are set here and also saved, so the same values can be applied again
				// once recalculation has run.
				this.Chart.GetSeriesDrawing(num).MarkerLabelsOn = gsWizardChart.Chart.GetSeriesDrawing(num).MarkerLabelsOn;
				_arrMarkersOn.Add(gsWizardChart.Chart.GetSeriesDrawing(num).MarkerLabelsOn);
				this.Chart.GetSeriesDrawing(num).SymbolsOn = gsWizardChart.Chart.GetSeriesDrawing(num).SymbolsOn;
				_arrSymbolsOn.Add(gsWizardChart.Chart.GetSeriesDrawing(num).SymbolsOn);

				// setup the CustomDataList
				WCharting.CustomData custData = new WCharting.CustomData(this.Chart);

				// proces datapoint visible toggling
				for (int index = 0; index < ((WCharting.SeriesDrawing)(gsWizardChart.Chart.SeriesDrawingList[num])).GetSeries().DataPointCount(WSData.SeriesComponent.YValues); index++)
				{
					// For each Y value, the point's hidden or shown state is mirrored from the
					// preview series. The value just placed in the target series is then added to
					// custData. For example, with 4 Y values and point 2 hidden, HideDataPoint(2)
					// is called, the other three points are shown, and custData gets 4 values.
					if (!((WCharting.SeriesDrawing)gsWizardChart.Chart.SeriesDrawingList[num]).IsDataPointVisible(index))
					{
						((WCharting.SeriesDrawing)this.Chart.SeriesDrawingList[num]).HideDataPoint(index);
					}
					else
					{
						((WCharting.SeriesDrawing)this.Chart.SeriesDrawingList[num]).ShowDataPoint(index);
					}
					WCharting.CustomDataValue custDataValue = new WCharting.CustomDataValue();
					custDataValue.Value = ((WCharting.SeriesDrawing)(this.Chart.SeriesDrawingList[num])).GetSeries().GetValue(WSData.SeriesComponent.YValues, index);
					custData.Add(custDataValue);
				}
				// custData is built for every series but is kept only when IsCustomValue is set.
				// Otherwise CustomDataList stays empty after the Clear above.
				if (IsCustomValue)
					this.Chart.CustomDataList.Add(custData);
			} // next num

			// remove the extra series (if there were more than we had before)
			if (num < this.Chart.SeriesDrawingList.Count)
			{
				// Removal runs from the last index down to num, so the indexes still to be removed
				// do not shift as the list shrinks.
				for (int index = this.Chart.SeriesDrawingList.Count - 1; index >= num; index--)
				{
					this.Chart.SeriesDrawingList.RemoveAt(index);
				} // next index
			}

			// Need to maintain CustomXLabelList
			this.Chart.CustomXLabelList.Clear();

			// For custom values, each raw X label text of the preview's AxisX label series becomes
			// one CustomXLabelList entry. The four axes are then assigned the preview's label
			// series objects.
			if(IsCustomValue)
			{
				for (int ii = 0; ii < (gsWizardChart.Chart.Grid.AxisX).LabelSeries.DataPointCount(WSData.SeriesComponent.XLabelRawText); ii++)
				{   
					
					WCharting.CustomXLabelData xLabelData = new WCharting.CustomXLabelData();
					xLabelData.Text = (gsWizardChart.Chart.Grid.AxisX).LabelSeries.GetLabel(WSData.SeriesComponent.XLabelRawText, ii);
					this.Chart.CustomXLabelList.Add(xLabelData);
				} 
				this.Chart.Grid.AxisX.LabelSeries = (gsWizardChart.Chart.Grid.AxisX).LabelSeries;
				this.Chart.Grid.Axis3DX.LabelSeries = gsWizardChart.Chart.Grid.Axis3DX.LabelSeries;
				this.Chart.Grid.AxisRadar.LabelSeries = gsWizardChart.Chart.Grid.AxisRadar.LabelSeries;
				this.Chart.Grid.AxisFunnel.LabelSeries = gsWizardChart.Chart.Grid.AxisFunnel.LabelSeries;
			}
			else
			{
				// Each axis whose preview label series is not null gets a new Series. Its X label
				// component is bound through the preview's OleDB provider to the field source
				// taken from the preview's AxisX label series, or removed when that source is null
				// or empty. An axis whose preview label series is null keeps its current one.
				if(gsWizardChart.Chart.Grid.Axis3DX.LabelSeries != null)
				{
					this.Chart.Grid.Axis3DX.LabelSeries = new WSData.Series();
					string docSource = gsWizardChart.Chart.Grid.AxisX.LabelSeries.GetComponentFieldSource(WSData.SeriesComponent.XLabelRawText);
					if(docSource == null || string.Compare("",docSource)==0)
						this.Chart.Grid.Axis3DX.LabelSeries.RemoveComponent(WSData.SeriesComponent.XLabelRawText);
					else
						this.Chart.Grid.Axis3DX.LabelSeries.BindComponent(WSData.SeriesComponent.XLabelRawText,
							gsWizardChart.Chart.OleDBConnect.OleDBDataProvider, docSource);
				}

				if(gsWizardChart.Chart.Grid.AxisX.LabelSeries != null)
				{
					this.Chart.Grid.AxisX.LabelSeries = new WSData.Series();
					string docSource = gsWizardChart.Chart.Grid.AxisX.LabelSeries.GetComponentFieldSource(WSData.SeriesComponent.XLabelRawText);
					if (docSource == null || string.Compare("", docSource) == 0)
						this.Chart.Grid.AxisX.LabelSeries.RemoveComponent(WSData.SeriesComponent.XLabelRawText);
					else
						this.Chart.Grid.AxisX.LabelSeries.BindComponent(WSData.SeriesComponent.XLabelRawText,
							gsWizardChart.Chart.OleDBConnect.OleDBDataProvider, docSource);
				}

				if(gsWizardChart.Chart.Grid.AxisRadar.LabelSeries != null)
				{
					this.Chart.Grid.AxisRadar.LabelSeries = new WSData.Series();
					string docSource = gsWizardChart.Chart.Grid.AxisX.LabelSeries.GetComponentFieldSource(WSData.SeriesComponent.XLabelRawText);
					if (docSource == null || string.Compare("", docSource) == 0)
						this.Chart.Grid.AxisRadar.LabelSeries.RemoveComponent(WSData.SeriesComponent.XLabelRawText);
					else
						this.Chart.Grid.AxisRadar.LabelSeries.BindComponent(WSData.SeriesComponent.XLabelRawText,
							gsWizardChart.Chart.OleDBConnect.OleDBDataProvider, docSource);
				}

				if(gsWizardChart.Chart.Grid.AxisFunnel.LabelSeries != null)
				{
					this.Chart.Grid.AxisFunnel.LabelSeries = new WSData.Series();
					string docSource = gsWizardChart.Chart.Grid.AxisX.LabelSeries.GetComponentFieldSource(WSData.SeriesComponent.XLabelRawText);
					if (docSource == null || string.Compare("", docSource) == 0)
						this.Chart.Grid.AxisFunnel.LabelSeries.RemoveComponent(WSData.SeriesComponent.XLabelRawText);
					else
						this.Chart.Grid.AxisFunnel.LabelSeries.BindComponent(WSData.SeriesComponent.XLabelRawText,
							gsWizardChart.Chart.OleDBConnect.OleDBDataProvider, docSource);
				}
			}
			// Need to copy the AxisPie labels, too ******************************
			for(int ii=0; gsWizardChart.Chart.Grid.AxisPie.GetUserLabel(ii) != null; ii++)
			{
				// Pie user labels are copied index by index, starting at 0, until the preview
				// returns null. Copying therefore stops at the first missing index.
				Chart.Grid.AxisPie.SetUserLabel(ii,gsWizardChart.Chart.Grid.AxisPie.GetUserLabel(ii));
			}			

			// Recalculation runs after the series, visibility, custom data and labels are all in
			// place. The symbol and marker flags are written again after it from the saved lists.
			this.Chart.ReconcileAndRecalcAll();

			// Add back the symbol visibles for each series
			// this info is not copied from the dialogChart but must be added back again
			for (num = 0; num < gsWizardChart.Chart.SeriesDrawingList.Count; num++)
			{
				// num stays within the saved lists, because they hold exactly one entry per
				// preview series and this loop uses the same count.
				this.Chart.GetSeriesDrawing(num).SymbolsOn = (bool)_arrSymbolsOn[num];
				this.Chart.GetSeriesDrawing(num).MarkerLabelsOn = (bool)_arrMarkersOn[num];
			}

			// The defaults are copied only when the preview has them switched on. A false preview
			// value leaves the target's default unchanged.
			if (gsWizardChart.Chart.SeriesDefaults.MarkerLabelsOn == true)
				this.Chart.SeriesDefaults.MarkerLabelsOn = gsWizardChart.Chart.SeriesDefaults.MarkerLabelsOn;

			if (gsWizardChart.Chart.SeriesDefaults.SymbolsOn == true)
				this.Chart.SeriesDefaults.SymbolsOn = gsWizardChart.Chart.SeriesDefaults.SymbolsOn;
		} // end SaveDataConnectionAndSeriesSettings
		#endregion

		#region ClearTrendLinesBeforeSaving
		/// <summary>
		/// Removes every trend line from every series of Chart. Trends are removed from the highest
		/// index down, so each RemoveTrend index is still valid as TrendCount drops.
		/// </summary>
		private void ClearTrendLinesBeforeSaving()
		{
			for (int seriesDrawingIndex = 0; seriesDrawingIndex < Chart.GetSeriesCount(); ++ seriesDrawingIndex)
			{
				for (int trendIndex = this.Chart.GetSeriesDrawing(seriesDrawingIndex).TrendCount - 1; trendIndex >= 0; --trendIndex)
				{
					this.Chart.GetSeriesDrawing(seriesDrawingIndex).RemoveTrend(trendIndex);
				}
			}
		} // end ClearTrendLinesBeforeSaving

		#endregion
		
		#region Override Methods
		/// <summary>
		/// Called by the OK button handler just before SaveSettings. It does nothing here, and a
		/// derived class can override it to set properties back before saving.
		/// </summary>
		protected virtual void RestoreImmutableProperties()
		{
		}
		#endregion Override Methods

		#region LoadCustomDataLabelSeries ********************************************************************
		/// <summary>
		/// Builds one label series from CustomXLabelList, with text i at index i, and sets pie user
		/// label i to the same text. The same Series object is then assigned to the preview's
		/// Axis3DX, AxisX, AxisRadar and AxisFunnel. An empty list yields a label series that has
		/// only its SeriesName set.
		/// </summary>
		private void LoadCustomDataLabelSeries()
		{
			// Synchronize the CustomXLabelList with the data label series
			WSData.Series dls = new WSData.Series();
			for (int labelIndex = 0; labelIndex < this.Chart.CustomXLabelList.Count; ++labelIndex)
			{
				dls.SetValue(WSData.SeriesComponent.XLabelRawText, labelIndex, this.Chart.CustomXLabelList.GetCustomData(labelIndex));
				gsWizardChart.Chart.Grid.AxisPie.SetUserLabel(labelIndex, this.Chart.CustomXLabelList.GetCustomData(labelIndex));
			}
			// We also used the series name to let the series be flattable
			dls.SeriesName = "SeriesName";

			gsWizardChart.Chart.Grid.Axis3DX.LabelSeries = dls;
			gsWizardChart.Chart.Grid.AxisX.LabelSeries = dls;
			gsWizardChart.Chart.Grid.AxisRadar.LabelSeries = dls;
			gsWizardChart.Chart.Grid.AxisFunnel.LabelSeries = dls;
		} // end LoadCustomDataLabelSeries
		#endregion

		#region LoadUserControls ********************************************************************
		/// <summary>
		/// Each editor control is bound to the preview chart and added to its panel only when the
		/// panel does not already contain it. Calling this again therefore neither duplicates nor
		/// rebinds controls. The axis panel's back color is not changed; its editor is moved down
		/// to a Top of 50 instead.
		/// </summary>
		private void LoadUserControls()
		{
			// Page Background
			if (!panelBackgroundPageBackground.Contains(backgroundPageCtrl))
			{
				backgroundPageCtrl.SetControlProperties("PageBackground", this.gsWizardChart.Chart);
				panelBackgroundPageBackground.Controls.Add(backgroundPageCtrl);
				panelBackgroundPageBackground.BackColor = Color.Transparent;
			}

			// Grid Background
			if (!panelBackgroundGridBackground.Contains(backgroundGridCtrl))
			{
				backgroundGridCtrl.SetControlProperties("GridBackground", this.gsWizardChart.Chart);
				panelBackgroundGridBackground.Controls.Add(backgroundGridCtrl);
				panelBackgroundGridBackground.BackColor = Color.Transparent;
			}

			// Axis Store
			if (!panelBackgroundAxisBackground.Contains(backgroundAxisCtrl))
			{
				backgroundAxisCtrl.SetControlProperties("AxisBackground", this.gsWizardChart.Chart);
				panelBackgroundAxisBackground.Controls.Add(backgroundAxisCtrl);
				// correct appearance of text labels
				backgroundAxisCtrl.Top = 50;
			}

			// Page Border
			if (!panelBackgroundPageBorder.Contains(borderPageCtrl))
			{
				borderPageCtrl.SetControlProperties("PageBorder", this.gsWizardChart.Chart);
				panelBackgroundPageBorder.Controls.Add(borderPageCtrl);
				panelBackgroundPageBorder.BackColor = Color.Transparent;
			}

			// Grid Border
			if (!panelBackgroundGridBorder.Contains(borderGridCtrl))
			{
				borderGridCtrl.SetControlProperties("GridBorder", this.gsWizardChart.Chart);
				panelBackgroundGridBorder.Controls.Add(borderGridCtrl);
				panelBackgroundGridBorder.BackColor = Color.Transparent;
			}
		} // end LoadUserControls
		#endregion

		#region InitGeneral Methods ******************************************************************
		/// <summary>
		/// The palette combo holds six PaletteType values followed by the string "Custom".
		/// cboColors_SelectedIndexChanged casts every item other than "Custom" back to PaletteType,
		/// so any new entry must be a PaletteType value or that string.
		/// </summary>
		private void InitGeneral()
		{
			// Colors Option
			try
			{
				this.cboColors.Items.Clear();
				this.cboColors.Items.AddRange(new object[] {
																WCharting.PaletteType.Hills,
																WCharting.PaletteType.NewspaperInk,
																WCharting.PaletteType.EarthTones,
																WCharting.PaletteType.Pastels,
																WCharting.PaletteType.Fire,
																WCharting.PaletteType.RedPurples });
				this.cboColors.Items.Add("Custom");
			}
			catch {}

			// Template Option
			cboTemplates.Items.Clear();
			// The template folder comes from the templateDirectory value under the
			// WIZARD_REGKEY_TEMPLATES key in HKEY_LOCAL_MACHINE. "None" is listed first, followed
			// by each file name cut at its first dot, so "Sales.v2.tpl" is listed as "Sales".
			RegistryKey localMachine = Registry.LocalMachine;
			// The key is only read, so it is opened read-only; it is null when it is missing.
			RegistryKey wizardRegKey = localMachine.OpenSubKey(WIZARD_REGKEY_TEMPLATES);

			// Without the key or its templateDirectory value, the template list stays empty and no
			// "None" entry is added.
			if (wizardRegKey != null && wizardRegKey.GetValue("templateDirectory") != null)
			{
				// Set the default file path
				string filePath = Path.GetFullPath(Convert.ToString(wizardRegKey.GetValue("templateDirectory")));

				// set up directory and file information
				DirectoryInfo info = null;

				// Add "None" option to dropdown
				cboTemplates.Items.Add("None");

				// Go get the files from the registry key,
				// strip off the file extensions,
				// and add them to the dropdown.
				try
				{
					// An exception while reading the folder is caught. The list then keeps "None"
					// and any names added before the exception.
					info = new DirectoryInfo(filePath);

					if (info != null)
					{
						FileInfo[] f = info.GetFiles();
						for (int i = 0; i < f.Length; i++)
							cboTemplates.Items.Add(f[i].Name.Substring(0, f[i].Name.IndexOf(".")));
					}
				}
				catch {}
			}
		} // end InitGeneral
		#endregion

		#region Event Handler Methods ****************************************************************
		#region ChartType ComboBox
		/// <summary>
		/// The preview chart's type is set first. The axis, polar axis and marker tabs and the
		/// clipping are then rebuilt for it, and chartTypeBeforeModified is recorded only after all
		/// of these succeed. An exception stops the chain at that step and leaves
		/// chartTypeBeforeModified at its previous value.
		/// </summary>
		private void cboChartType_SelectedIndexChanged(object sender, EventArgs e)
		{
			
			try
			{
				SetChartType(this.cboChartType.SelectedChartType.ToString());
				FillAxisTab();
				FillPolarAxisTab();
				ReLoadMarkersTab();
				SetClippingAsPerChartType();
				SetIsDirty(true);
				chartTypeBeforeModified = this.cboChartType.SelectedChartType;
			}
			catch (Exception)
			{

			}
		}

		/// <summary>
		/// A static table, built on the first SetChartType call and then shared by every instance,
		/// that maps each chart type name to a case number in the switch below.
		/// </summary>
		private static System.Collections.Hashtable chartTypeTable;
		private void SetChartType(string chartType)
		{
			// The name is passed through ChartTypeNames.FirstName before the lookup. For example,
			// "Pie3D" maps to 33, which sets ChartType.Pie3D. A null or unlisted name leaves the
			// chart type unchanged, but layout is still recalculated and the wizard is still
			// marked dirty.
			chartType = ChartTypeNames.FirstName(chartType);
			if (chartTypeTable == null)
			{
				// A capacity of 82 with a load factor of 0.5 leaves room for the 41 names added
				// below.
				System.Collections.Hashtable hashtable = new System.Collections.Hashtable(82, 0.5f);
				hashtable.Add("Area2D", (int)0);
				hashtable.Add("Area3D", (int)1);
				hashtable.Add("AreaStacked2D", (int)2);
				hashtable.Add("AreaStacked3D", (int)3);
				hashtable.Add("AreaStackedFloating2D", (int)4);
				hashtable.Add("AreaStackedPercent2D", (int)5);
				hashtable.Add("AreaStackedPercent3D", (int)6);
				hashtable.Add("Bar2D", (int)7);
				hashtable.Add("Bar2DHorizontal", (int)8);
				hashtable.Add("BarSimple3D", (int)9);
				hashtable.Add("BarSimple3DHorizontal", (int)10);
				hashtable.Add("BarStacked2D", (int)11);
				hashtable.Add("BarStacked2DHorizontal", (int)12);
				hashtable.Add("BarStacked3D", (int)13);
				hashtable.Add("BarStacked3DHorizontal", (int)14);
				hashtable.Add("BarStackedFloating2D", (int)15);
				hashtable.Add("BarStackedFloating2DHorizontal", (int)16);
				hashtable.Add("BarStackedFloating3D", (int)17);
				hashtable.Add("BarStackedFloating3DHorizontal", (int)18);
				hashtable.Add("BarStackedPercent2D", (int)19);
				hashtable.Add("BarStackedPercent2DHorizontal", (int)20);
				hashtable.Add("BarStackedPercent3D", (int)21);
				hashtable.Add("BarStackedPercent3DHorizontal", (int)22);
				hashtable.Add("BarZCluster3D", (int)23);
				hashtable.Add("BarZCluster3DHorizontal", (int)24);
				hashtable.Add("Bubble2D", (int)25);
				hashtable.Add("CandleStick2D", (int)26);
				hashtable.Add("Funnel", (int)27);
				hashtable.Add("Gantt2D", (int)28);
				hashtable.Add("HighLow2D", (int)29);
				hashtable.Add("Line2D", (int)30);
				hashtable.Add("Line3D", (int)31);
				hashtable.Add("Pie2D", (int)32);
				hashtable.Add("Pie3D", (int)33);
				hashtable.Add("Polar2D", (int)34);
				hashtable.Add("Radar2D", (int)35);
				hashtable.Add("Range2D", (int)36);
				hashtable.Add("Scatter2D", (int)37);
				hashtable.Add("Scatter3D", (int)38);
				hashtable.Add("Surface3D", (int)39);
				hashtable.Add("Volume2D", (int)40);
				chartTypeTable = hashtable;
			}  // end if chartTypeTable == null
			object chartTypeIndex;
			if ((chartType != null) &&
				((chartTypeIndex = chartTypeTable[chartType]) != null))
			{
				// Adding a chart type takes both a new table entry with the next number and a
				// matching case here. A number without a case falls through the switch and changes
				// nothing.
				switch ((int)chartTypeIndex)
				{
					case 0:
						{
							gsWizardChart.Chart.ChartType = WCharting.ChartType.Area2D;
							break;
						}
					case 1:
						{
							gsWizardChart.Chart.ChartType = WCharting.ChartType.Area3D;
							break;
						}
					case 2:
						{
							gsWizardChart.Chart.ChartType = WCharting.ChartType.AreaStacked2D;
							break;
						}
					case 3:
						{
							gsWizardChart.Chart.ChartType = WCharting.ChartType.AreaStacked3D;
							break;
						}
					case 4:
						{
							gsWizardChart.Chart.ChartType = WCharting.ChartType.AreaStackedFloating2D;
							break;
						}
					case 5:
						{
							gsWizardChart.Chart.ChartType = WCharting.ChartType.AreaStackedPercent2D;
							break;
						}
					case 6:
						{
							gsWizardChart.Chart.ChartType = WCharting.ChartType.AreaStackedPercent3D;
							break;
						}
					case 7:
						{
							gsWizardChart.Chart.ChartType = WCharting.ChartType.Bar2D;
							break;
						}
					case 8:
						{
							gsWizardChart.Chart.ChartType = WCharting.ChartType.Bar2DHorizontal;
							break;
						}
					case 9:
						{
							gsWizardChart.Chart.ChartType = WCharting.ChartType.BarSimple3D;
							break;
						}
					case 10:
						{
							gsWizardChart.Chart.ChartType = WCharting.ChartType.BarSimple3DHorizontal;
							break;
						}
					case 11:
						{
							gsWizardChart.Chart.ChartType = WCharting.ChartType.BarStacked2D;
							break;
						}
					case 12:
						{
							gsWizardChart.Chart.ChartType = WCharting.ChartType.BarStacked2DHorizontal;
							break;
						}
					case 13:
						{
							gsWizardChart.Chart.ChartType = WCharting.ChartType.BarStacked3D;
							break;
						}
					case 14:
						{
							gsWizardChart.Chart.ChartType = WCharting.ChartType.BarStacked3DHorizontal;
							break;
						}
					case 15:
						{
							gsWizardChart.Chart.ChartType = WCharting.ChartType.BarStackedFloating2D;
							break;
						}
					case 16:
						{
							gsWizardChart.Chart.ChartType = WCharting.ChartType.BarStackedFloating2DHorizontal;
							break;
						}
					case 17:
						{
							gsWizardChart.Chart.ChartType = WCharting.ChartType.BarStackedFloating3D;
							break;
						}
					case 18:
						{
							gsWizardChart.Chart.ChartType = WCharting.ChartType.BarStackedFloating3DHorizontal;
							break;
						}
					case 19:
						{
							gsWizardChart.Chart.ChartType = WCharting.ChartType.BarStackedPercent2D;
							break;
						}
					case 20:
						{
							gsWizardChart.Chart.ChartType = WCharting.ChartType.BarStackedPercent2DHorizontal;
							break;
						}
					case 21:
						{
							gsWizardChart.Chart.ChartType = WCharting.ChartType.BarStackedPercent3D;
							break;
						}
					case 22:
						{
							gsWizardChart.Chart.ChartType = WCharting.ChartType.BarStackedPercent3DHorizontal;
							break;
						}
					case 23:
						{
							gsWizardChart.Chart.ChartType = WCharting.ChartType.BarZCluster3D;
							break;
						}
					case 24:
						{
							gsWizardChart.Chart.ChartType = WCharting.ChartType.BarZCluster3DHorizontal;
							break;
						}
					case 25:
						{
							gsWizardChart.Chart.ChartType = WCharting.ChartType.Bubble2D;
							break;
						}
					case 26:
						{
							gsWizardChart.Chart.ChartType = WCharting.ChartType.CandleStick2D;
							break;
						}
					case 27:
						{
							gsWizardChart.Chart.ChartType = WCharting.ChartType.Funnel;
							break;
						}
					case 28:
						{
							gsWizardChart.Chart.ChartType = WCharting.ChartType.Gantt2D;
							break;
						}
					case 29:
						{
							gsWizardChart.Chart.ChartType = WCharting.ChartType.HighLow2D;
							break;
						}
					case 30:
						{
							gsWizardChart.Chart.ChartType = WCharting.ChartType.Line2D;
							break;
						}
					case 31:
						{
							gsWizardChart.Chart.ChartType = WCharting.ChartType.Line3D;
							break;
						}
					case 32:
						{
							gsWizardChart.Chart.ChartType = WCharting.ChartType.Pie2D;
							break;
						}
					case 33:
						{
							gsWizardChart.Chart.ChartType = WCharting.ChartType.Pie3D;
							break;
						}
					case 34:
						{
							gsWizardChart.Chart.ChartType = WCharting.ChartType.Polar2D;
							break;
						}
					case 35:
						{
							gsWizardChart.Chart.ChartType = WCharting.ChartType.Radar2D;
							break;
						}
					case 36:
						{
							gsWizardChart.Chart.ChartType = WCharting.ChartType.Range2D;
							break;
						}
					case 37:
						{
							gsWizardChart.Chart.ChartType = WCharting.ChartType.Scatter2D;
							break;
						}
					case 38:
						{
							gsWizardChart.Chart.ChartType = WCharting.ChartType.Scatter3D;
							break;
						}
					case 39:
						{
							gsWizardChart.Chart.ChartType = WCharting.ChartType.Surface3D;
							break;
						}
					case 40:
						{
							gsWizardChart.Chart.ChartType = WCharting.ChartType.Volume2D;
							break;
						}
				}
			}

			gsWizardChart.Chart.RecalcLayout();
			SetIsDirty(true);
		}
		#endregion

		#region General Tabs
		/// <summary>
		/// Runs on every text change. The title on the preview chart is updated and layout is
		/// recalculated each time.
		/// </summary>
		private void txtChartTitle_TextChanged(object sender, EventArgs e)
		{
			this.gsWizardChart.Chart.ChartTitle.Text = this.txtChartTitle.Text;
			gsWizardChart.Chart.RecalcLayout();
			SetIsDirty(true);
		}

		private void txtLeftTitle_TextChanged(object sender, EventArgs e)
		{
			gsWizardChart.Chart.SetGridLeftTitle(this.txtLeftTitle.Text);
			gsWizardChart.Chart.RecalcLayout();
			SetIsDirty(true);
		}

		private void txtBottomTitle_TextChanged(object sender, EventArgs e)
		{
			gsWizardChart.Chart.SetGridBottomTitle(this.txtBottomTitle.Text);
			gsWizardChart.Chart.RecalcLayout();
			SetIsDirty(true);
		}

		/// <summary>
		/// The state is copied to chkLegendOnCheck so that both legend check boxes show the same
		/// value.
		/// </summary>
		private void chkLegendOn_CheckStateChanged(object sender, System.EventArgs e)
		{
			gsWizardChart.Chart.Legend.IsVisible = chkLegendOn.Checked;
			this.chkLegendOnCheck.Checked = chkLegendOn.Checked;
			gsWizardChart.Chart.RecalcLayout();
			SetIsDirty(true);
		}

		/// <summary>
		/// The state is copied to chkLegendHorizontalcheck, which keeps the two horizontal-legend
		/// boxes in step.
		/// </summary>
		private void chkLegendHorizontal_CheckStateChanged(object sender, System.EventArgs e)
		{
			this.gsWizardChart.Chart.Legend.DisplayHorizontal = chkLegendHorizontal.Checked;
			this.chkLegendHorizontalcheck.Checked = chkLegendHorizontal.Checked;
			gsWizardChart.Chart.RecalcLayout();
			SetIsDirty(true);
		}

		/// <summary>
		/// Selecting "Custom" leaves the palette unchanged but still marks the wizard dirty. A null
		/// SelectedItem throws in ToString, the exception is caught, and the wizard is still marked
		/// dirty.
		/// </summary>
		private void cboColors_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			try
			{
				if (this.cboColors.SelectedItem.ToString() != "Custom")
				{
					gsWizardChart.Chart.SeriesDefaults.PaletteType =
						(WCharting.PaletteType)this.cboColors.SelectedItem;
					// No need to map Third tab as it is independent of the colors tab.
					RefreshPieCharts();
					AddMarkerColorGridData();
					gsWizardChart.Chart.RecalcLayout();
				}
			}
			catch {}
			SetIsDirty(true);
		}
		#endregion

		#region Buttons
		/// <summary>
		/// Does nothing when Chart is null. Otherwise it calls RestoreImmutableProperties, then
		/// SaveSettings, and only then sets DialogResult to OK and closes the form.
		/// </summary>
		private void button19_Click(object sender, System.EventArgs e)
		{
			if (this.Chart == null)
				return;

			RestoreImmutableProperties();
			SaveSettings();
			this.DialogResult = DialogResult.OK;
			this.Close();
		}

		/// <summary>
		/// The data dialog edits the preview chart directly and receives the current IsCustomValue
		/// and IsWizardAsApplication. IsCustomValue is taken back only when the dialog returns OK.
		/// The statistics, legend and marker reloads run whatever the dialog returns.
		/// </summary>
		private void button18_Click_1(object sender, System.EventArgs e)
		{
			dlgData = new DataDialog(gsWizardChart.Chart);
			dlgData.GetGSControl(this.gsWizardChart);
			dlgData.IsCustomValue = this.IsCustomValue;
			// pass the same value of this.IsWizardAsApplication to this data dialog to make it
			// work well when the SampleIDXWizard work in ActiveX Document mode in IDX, set in ReadCreationData
			dlgData.IsWizardAsApplication = this.IsWizardAsApplication;

			if (DialogResult.OK == dlgData.ShowDialog())
			{
				gsWizardChart.Chart.RecalcLayout();
				this.IsCustomValue = dlgData.IsCustomValue;
				SetIsDirty(true);
			}
			LoadDefaultStatisticsProp();
			LoadDefaultLegendProp();
			LoadMarkers();
		}

		/// <summary>
		/// The layout is recalculated only when the template dialog returns Yes and its
		/// LoadDialogResult is also Yes. The wizard is marked dirty in every case, even when the
		/// dialog is cancelled.
		/// </summary>
		private void btnTemplate_Click(object sender, System.EventArgs e)
		{
			dlgTemplate = new SaveOpenTemplateDialog(gsWizardChart.Chart);
			dlgTemplate.ShowDialog(this);
			if (dlgTemplate.DialogResult == DialogResult.Yes)
			{
				DialogResult returnResult = dlgTemplate.SaveDialogResult;
				DialogResult retResult = dlgTemplate.LoadDialogResult;
				if (retResult == DialogResult.Yes)
				{
					gsWizardChart.Chart.RecalcLayout();
					SetIsDirty(true);
				}
			}
			SetIsDirty(true);
		}

		#endregion Buttons
		#endregion Event Handler Methods
		#endregion Private Methods
	}
}

/*
 * Tests that drive the chart wizard and its two dialogs by reading non-public fields and invoking
 * their event handlers through reflection, then check the chart they wrote to. Each wizard test
 * builds a two-series chart and opens the wizard with its preview prepared. It then calls a page's
 * click handler and changes one control on that page. Last it presses Finish, which must report OK
 * before the chart is checked. The data and template tests build their dialogs directly instead.
 */
using System;
using System.Data;
using System.Drawing;
using System.IO;
using System.Reflection;
using System.Windows.Forms;
using SolvoTro.IxsaVex.Charting;
using SolvoTro.IxsaVex.Designer;
using SolvoTro.IxsaVex.Designer.Wizard;
using SolvoTro.IxsaVex.SeriesData;
using Xunit;

namespace SolvoTroIxsaVex.Tests
{
	public class WizardTests
	{
		/// <summary>
		/// Only non-public instance members are found; a wrong name makes GetField or GetMethod
		/// return null, so the helpers below fail with a NullReferenceException.
		/// </summary>
		private const BindingFlags Flags = BindingFlags.Instance | BindingFlags.NonPublic;

		private static Chart NewChart()
		{
			Chart chart = new Chart();
			chart.BestFitControlsInChart(new Size(400, 300));
			// Two series, so the statistics test can give index 0 and index 1 a trend each.
			chart.AddSeriesRandom("Series 1");
			chart.AddSeriesRandom("Series 2");
			return chart;
		}

		/// <summary>The wizard on the chart, loaded. Its preview is a VBChartWin, which the licence check leaves
		/// without a Chart: the tests begin behind that check and hand it the Chart and menu it would have held.</summary>
		private static VBChartWizard Open(Chart chart)
		{
			VBChartWizard wizard = new VBChartWizard(chart);
			VBChartWin preview = Get<VBChartWin>(wizard, "gsWizardChart");
			typeof(VBChartWin).GetField("theChart", Flags).SetValue(preview, new Chart());
			preview.ContextMenu = new ContextMenu();
			// Show runs only after the preview holds a Chart and a menu.
			wizard.Show();
			return wizard;
		}

		private static T Get<T>(object target, string field)
		{
			// Looks the field up on the target's runtime type and casts it to T; a wrong T throws
			// InvalidCastException.
			return (T)target.GetType().GetField(field, Flags).GetValue(target);
		}

		private static void Call(object target, string method)
		{
			// Passes the target as sender and EventArgs.Empty, so only handlers taking (object,
			// EventArgs) can be called this way.
			target.GetType().GetMethod(method, Flags).Invoke(target, new object[] { target, EventArgs.Empty });
		}

		/// <summary>Sets a check box as a click does: Mono raises CheckStateChanged, which the wizard's handlers
		/// wait for, from a click or a CheckState change but not from the Checked setter.</summary>
		private static void Check(object target, string field, bool value)
		{
			Get<CheckBox>(target, field).CheckState = value ? CheckState.Checked : CheckState.Unchecked;
		}

		/// <summary>Presses Finish, which writes the preview's settings to the chart.</summary>
		private static void Finish(VBChartWizard wizard)
		{
			Call(wizard, "button19_Click");
			// Checked before disposal, so a Finish that did not close with OK fails here rather
			// than at a later chart assertion.
			Assert.Equal(DialogResult.OK, wizard.DialogResult);
			wizard.Dispose();
		}

		[Fact]
		public void GeneralPageSetsTitleAndAChartTypeWithTwoNames()
		{
			Chart chart = NewChart();
			VBChartWizard wizard = Open(chart);
			Get<TextBox>(wizard, "txtChartTitle").Text = "Sales";
			// Bar2D is also called VerticalBar; Enum.ToString may give either name
			Get<SolvoTro.IxsaVex.Charting.Designer.ChartTypeDropDown>(wizard, "cboChartType").SelectedChartType = ChartType.Bar2D;
			Finish(wizard);
			Assert.Equal("Sales", chart.ChartTitle.Text);
			// Enum values are compared, not their names, so either name of Bar2D passes.
			Assert.Equal(ChartType.Bar2D, chart.ChartType);
		}

		[Fact]
		public void ColourPageShowsThePalettesColoursAndTakesNoPaletteForCustom()
		{
			VBChartWizard wizard = Open(NewChart());
			Get<ComboBox>(wizard, "cboColors").SelectedItem = PaletteType.Pastels;
			DataTable grid = Get<DataTable>(wizard, "markerColorNamesDataTable");
			// Pastels fills 16 rows, each colour stored as an "R,G,B" string.
			Assert.Equal(16, grid.Rows.Count);
			Assert.Equal("205,152,255", grid.Rows[0]["Color"]);
			// each palette the wizard lists colours for gives the chart exactly those colours
			SeriesDefaults defaults = Get<VBChartWin>(wizard, "gsWizardChart").Chart.SeriesDefaults;
			// Covers every non-public instance method named Set…Colors; a palette without such a
			// method is not checked.
			foreach (MethodInfo method in typeof(VBChartWizard).GetMethods(Flags))
				if (method.Name.StartsWith("Set") && method.Name.EndsWith("Colors"))
				{
					// For "SetPastelsColors" (16 characters), Substring(3, 16 - 9) gives
					// "Pastels". A method whose middle part is no PaletteType name makes
					// Enum.Parse throw.
					defaults.PaletteType = (PaletteType)Enum.Parse(typeof(PaletteType), method.Name.Substring(3, method.Name.Length - 9));
					// The listed colours must match the palette just set; the method name is the
					// failure message.
					Assert.False((bool)typeof(VBChartWizard).GetMethod("CheckIsColorListDirty", Flags).Invoke(wizard, null), method.Name);
				}
			wizard.Dispose();
		}

		[Fact]
		public void AxisPageTurnsXGridLinesOn()
		{
			Chart chart = NewChart();
			// The current value is flipped, so the test proves a change whatever the default is.
			bool before = chart.Grid.AxisX.GridLinesOn;
			VBChartWizard wizard = Open(chart);
			Call(wizard, "picBoxAxisWhite_Click");
			Check(wizard, "chkXAxisGridLine", !before);
			Finish(wizard);
			Assert.Equal(!before, chart.Grid.AxisX.GridLinesOn);
		}

		[Fact]
		public void MarkersPageTurnsMarkerLabelsOn()
		{
			Chart chart = NewChart();
			VBChartWizard wizard = Open(chart);
			Call(wizard, "picBoxMarkersWhite_Click");
			Check(wizard, "chkMarkerLabelsOn", true);
			Finish(wizard);
			Assert.True(chart.SeriesDefaults.MarkerLabelsOn);
		}

		[Fact]
		public void LegendsPageSetsTheBoxMode()
		{
			Chart chart = NewChart();
			VBChartWizard wizard = Open(chart);
			Call(wizard, "picBoxLegendsWhite_Click");
			// The "Off" item is expected to become LegendBoxMode.None on the chart.
			Get<ComboBox>(wizard, "cboIconType").SelectedItem = "Off";
			Finish(wizard);
			Assert.Equal(LegendBoxMode.None, chart.Legend.BoxMode);
		}

		[Fact]
		public void TitlePageSetsTheLeftTitle()
		{
			Chart chart = NewChart();
			VBChartWizard wizard = Open(chart);
			Call(wizard, "picBoxTitlesWhite_Click");
			Get<TextBox>(wizard, "txtTitleLeft").Text = "Amount";
			Finish(wizard);
			Assert.Equal("Amount", chart.GetGridLeftTitle().Text);
		}

		[Fact]
		public void BackgroundPageEnablesTheAxisBackground()
		{
			Chart chart = NewChart();
			bool before = chart.Grid.AxisBackgroundEnabled;
			VBChartWizard wizard = Open(chart);
			Call(wizard, "picBoxBackgroundWhite_Click");
			Check(wizard, "checkBoxAxisBackground", !before);
			Finish(wizard);
			Assert.Equal(!before, chart.Grid.AxisBackgroundEnabled);
		}

		[Fact]
		public void StatisticsPageAddsAMovingAverageAndAMean()
		{
			Chart chart = NewChart();
			VBChartWizard wizard = Open(chart);
			Call(wizard, "picBoxStatisticsWhite_Click");
			// Series 0 gets a moving average and series 1 a mean, and each must end with exactly
			// one trend.
			Get<ComboBox>(wizard, "cboMATSeries").SelectedIndex = 0;
			Check(wizard, "chkMATOn", true);
			Get<ComboBox>(wizard, "cboTrendMeanSeries").SelectedIndex = 1;
			Check(wizard, "chkTrendMeanOn", true);
			Finish(wizard);
			Assert.Equal(1, chart.GetSeriesDrawing(0).TrendCount);
			Assert.IsType<TrendMovingAvgMid>(chart.GetSeriesDrawing(0).GetTrend(0));
			Assert.Equal(1, chart.GetSeriesDrawing(1).TrendCount);
			// The mean's component is read from the trend's private seriesComponent field.
			Assert.Equal(SeriesComponent.Y, Get<SeriesComponent>(chart.GetSeriesDrawing(1).GetTrend(0), "seriesComponent"));
		}

		[Fact]
		public void AnnotationsPageAddsAnAnnotation()
		{
			Chart chart = NewChart();
			VBChartWizard wizard = Open(chart);
			Call(wizard, "picBoxAnnotationWhite_Click");
			Call(wizard, "btnAnnotationAdd_Click");
			Get<TextBox>(wizard, "txtAnnotationText").Text = "Peak";
			Finish(wizard);
			Assert.Equal(1, chart.AnnotationList.Count);
			Assert.Equal("Peak", ((Annotation)chart.AnnotationList[0]).Text);
		}

		[Fact]
		public void ThreeDPageRotatesTheXAxis()
		{
			Chart chart = NewChart();
			// The chart is made 3D before the wizard loads its settings from it.
			chart.ChartType = ChartType.BarSimple3D;
			VBChartWizard wizard = Open(chart);
			Call(wizard, "picBox3DWhite_Click");
			Get<TrackBar>(wizard, "sliderXAxisRotation").Value = 40;
			// Setting TrackBar.Value does not raise Scroll, so the handler that passes the value
			// on is called by hand.
			Call(wizard, "sliderXAxisRotation_Scroll");
			Finish(wizard);
			Assert.Equal(40f, chart.Grid.Cage.Rotation.XAxisRotation);
		}

		[Fact]
		public void DataDialogAppliesTheCustomGridToTheSeries()
		{
			Chart chart = NewChart();
			// DataDialog is not public. It is found by name in the wizard's assembly and built
			// with the chart as its one constructor argument.
			Type type = typeof(VBChartWizard).Assembly.GetType("SolvoTro.IxsaVex.Designer.Wizard.DataDialog");
			using (Form dialog = (Form)Activator.CreateInstance(type, chart))
			{
				dialog.Show();
				DataTable grid = Get<DataTable>(dialog, "datatable");
				// Existing rows are cleared, so only the two rows below reach the chart.
				grid.Rows.Clear();
				// a zero stays a value, and a row with one value makes a one-point series
				grid.Rows.Add("5", "0", "7");
				grid.Rows.Add("4");
				// Custom data must be selected before Apply for the grid to be used.
				Get<RadioButton>(dialog, "radioCustomData").Checked = true;
				Call(dialog, "btnApply_Click");
				Assert.True((bool)type.GetProperty("IsCustomValue").GetValue(dialog));
			}
			// Checked after the dialog is disposed: one series per grid row.
			Assert.Equal(2, chart.GetSeriesCount());
			Series first = chart.GetSeriesDrawing(0).GetSeries();
			Assert.Equal(new double[] { 5, 0, 7 }, new double[] { first.GetValue(SeriesComponent.YValues, 0), first.GetValue(SeriesComponent.YValues, 1), first.GetValue(SeriesComponent.YValues, 2) });
			// Point 1 holds the zero and must still be drawn.
			Assert.True(chart.GetSeriesDrawing(0).IsDataPointVisible(1));
			Assert.Equal(4, chart.GetSeriesDrawing(1).GetSeries().GetValue(SeriesComponent.YValues, 0));
		}

		[Fact]
		public void TemplateIsSavedAndOpened()
		{
			// A GUID name keeps parallel or repeated runs from sharing a file.
			string file = Path.Combine(Path.GetTempPath(), Guid.NewGuid() + ".xml");
			try
			{
				Chart saved = NewChart();
				saved.ChartTitle.Text = "Template title";
				saved.Legend.BoxMode = LegendBoxMode.None;
				using (SaveOpenTemplateDialog dialog = new SaveOpenTemplateDialog(saved))
				{
					Get<TextBox>(dialog, "txtFileName").Text = file;
					Call(dialog, "btnSave_Click");
					Assert.Equal(DialogResult.Yes, dialog.SaveDialogResult);
				}
				// The template is opened into a second, newly built chart, so the asserted values
				// can only come from the file.
				Chart opened = NewChart();
				using (SaveOpenTemplateDialog dialog = new SaveOpenTemplateDialog(opened))
				{
					Get<TextBox>(dialog, "txtFileName").Text = file;
					Call(dialog, "btnOpen_Click");
					Assert.Equal(DialogResult.Yes, dialog.LoadDialogResult);
				}
				Assert.Equal("Template title", opened.ChartTitle.Text);
				Assert.Equal(LegendBoxMode.None, opened.Legend.BoxMode);
			}
			finally
			{
				// File.Delete does not throw when the file was never written.
				File.Delete(file);
			}
		}
	}
}

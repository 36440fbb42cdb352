/*
 * Checks the chart model without drawing it. It covers series values set by hand or bound from a
 * DataView, a DataSet or special field sources, automatic binding, palettes, and series settings
 * that the chart type needs. Template files and XML property files must round-trip unchanged.
 * Files go through temporary paths that are deleted afterwards, and XML goes through memory
 * streams as UTF-8.
 */
using System;
using System.Data;
using System.Drawing;
using System.IO;
using System.Text;
using SolvoTro.IxsaVex.Charting;
using SolvoTro.IxsaVex.SeriesData;
using Xunit;

namespace SolvoTroIxsaVex.Tests
{
	public class ChartModelTests
	{
		private static DataTable SalesTable()
		{
			DataTable table = new DataTable("Sales");
			table.Columns.Add("Month", typeof(string));
			table.Columns.Add("Sales", typeof(double));
			table.Columns.Add("Cost", typeof(int));
			table.Rows.Add("Jan", 10.5, 7);
			table.Rows.Add("Feb", 20.0, 9);
			// The null Cost in the third row lets a test check a point that has no value.
			table.Rows.Add("Mar", 15.25, DBNull.Value);
			return table;
		}

		private static Chart NewChart()
		{
			Chart chart = new Chart();
			// Each chart is sized to 600 x 400 before use.
			chart.BestFitControlsInChart(new Size(600, 400));
			return chart;
		}

		[Fact]
		public void SeriesValuesAreSetAndBoundFromDataViewAndDataSet()
		{
			Series series = new Series();
			// Setting index 2 first grows the series to three points, and the unset points read
			// back as 0.0.
			series.SetValue(SeriesComponent.Y, 2, 4.5);
			series.SetValue(SeriesComponent.Label, 0, "first");
			Assert.Equal(3, series.DataPointCount(SeriesComponent.Y));
			Assert.Equal(4.5, series.GetValue(SeriesComponent.Y, 2));
			Assert.Equal(0.0, series.GetValue(SeriesComponent.Y, 0));
			Assert.Equal("first", series.GetLabel(SeriesComponent.Label, 0));
			Assert.False(series.HasComponent(SeriesComponent.X));

			DataTable table = SalesTable();
			DataView view = new DataView(table, "", "Sales DESC", DataViewRowState.CurrentRows);
			// Binding to YValues fills the Y values in the view's order, highest sales first.
			series.BindComponent(SeriesComponent.YValues, new DataViewDataProvider(view), "Sales");
			Assert.Equal(new double[] { 20.0, 15.25, 10.5 }, new double[] { series.GetValue(SeriesComponent.Y, 0), series.GetValue(SeriesComponent.Y, 1), series.GetValue(SeriesComponent.Y, 2) });
			// The Y component reports the field it was bound to.
			Assert.Equal("Sales", series.GetComponentFieldSource(SeriesComponent.Y));

			DataSet dataSet = new DataSet();
			dataSet.Tables.Add(new DataTable("Other"));
			dataSet.Tables.Add(table);
			Series fromSet = new Series();
			// The provider takes the table named "Sales" even though another table comes first in
			// the set.
			fromSet.BindComponent(SeriesComponent.Y, new DataSetDataProvider(dataSet, "Sales"), "Cost");
			fromSet.BindComponent(SeriesComponent.XLabels, new DataSetDataProvider(dataSet, "Sales"), "Month");
			Assert.Equal(3, fromSet.DataPointCount(SeriesComponent.Y));
			Assert.Equal(9.0, fromSet.GetValue(SeriesComponent.Y, 1));
			// March's DBNull cost gives a point without a value, though that point still counts
			// among the three.
			Assert.False(fromSet.HasValue(SeriesComponent.Y, 2));
			// Labels bound through XLabels are read back as the Label component.
			Assert.Equal("Mar", fromSet.GetLabel(SeriesComponent.Label, 2));

			Chart chart = NewChart();
			chart.AddSeries(fromSet);
			Assert.Same(fromSet, chart.GetSeriesDrawing(0).GetSeries());
			// Adding the series makes a reconciled drawing that holds the same series object.
			Assert.True(chart.GetSeriesDrawing(0).IsReconciled);
		}

		[Fact]
		public void SpecialFieldSourcesKeepOrRandomizeTheValues()
		{
			Series series = new Series();
			series.SetValue(SeriesComponent.Y, 0, 3.0);
			series.SetValue(SeriesComponent.Y, 1, 4.0);
			Chart chart = NewChart();
			// "@userData" keeps the values already set. "@randomize", given no provider, fills Z
			// with as many points as Y has, each from 1 to 100.
			series.BindComponent(SeriesComponent.Y, chart.OleDBConnect.OleDBDataProvider, "@userData");
			Assert.Equal(4.0, series.GetValue(SeriesComponent.Y, 1));
			series.BindComponent(SeriesComponent.Z, null, "@randomize");
			Assert.Equal(2, series.DataPointCount(SeriesComponent.Z));
			for (int i = 0; i < 2; i++)
				Assert.InRange(series.GetValue(SeriesComponent.Z, i), 1, 100);
		}

		[Fact]
		public void AutoBindDataMakesOneSeriesPerFieldAndLabelsTheAxis()
		{
			Chart chart = NewChart();
			// Sales and Cost become one series each, named after their fields, and the Month
			// column labels the X axis.
			chart.AutoBindData(new DataView(SalesTable()), new string[] { "Sales", "Cost" }, "Month");
			Assert.Equal(2, chart.GetSeriesCount());
			Assert.Equal("Sales", chart.GetSeriesDrawing(0).SeriesName);
			Assert.Equal("Cost", chart.GetSeriesDrawing(1).SeriesName);
			Assert.Equal(20.0, chart.GetSeriesDrawing(0).GetSeries().GetValue(SeriesComponent.Y, 1));
			Assert.Equal("Feb", chart.Grid.AxisX.LabelSeries.GetLabel(SeriesComponent.Label, 1));
			Assert.NotEqual(chart.GetSeriesDrawing(0).MarkerLine.Color, chart.GetSeriesDrawing(1).MarkerLine.Color);
		}

		/// <summary>
		/// Sets a non-default value in each part of the chart that the template and XML tests read
		/// back.
		/// </summary>
		private static Chart StyledChart()
		{
			Chart chart = NewChart();
			chart.AddSeries(new Series());
			chart.GetSeriesDrawing(0).GetSeries().SetValue(SeriesComponent.Y, 0, 1.0);
			chart.ChartType = ChartType.Bar2D;
			chart.Background.Color = Color.LightYellow;
			chart.ChartTitle.Text = "Events per month";
			chart.Legend.BoxMode = LegendBoxMode.BoxesOn;
			chart.GetSeriesDrawing(0).SeriesName = "Errors";
			chart.GetSeriesDrawing(0).MarkerLine.Thickness = 3f;
			chart.SeriesDefaults.PaletteType = PaletteType.Ocean;
			chart.SeriesDefaults.MarkerColorList.Clear();
			chart.SeriesDefaults.MarkerColorList.Add(Color.FromArgb(10, 20, 30));
			chart.Grid.ErrorBarY.ErrorBarType = ErrorBarType.Percent;
			return chart;
		}

		private static string Template(Chart chart, TemplateFlags flags)
		{
			string file = Path.GetTempFileName();
			try
			{
				chart.WriteTemplate(file, flags);
				return File.ReadAllText(file);
			}
			finally
			{
				// The delete sits in finally, so the temporary file is removed even when writing
				// or reading the template fails.
				File.Delete(file);
			}
		}

		private static string RoundTrip(Chart chart, TemplateFlags flags)
		{
			string file = Path.GetTempFileName();
			// Writes the template text to a file, reads it into a fresh chart and returns that
			// chart's template, so equal strings show a stable round trip.
			File.WriteAllText(file, Template(chart, flags));
			Chart copy = NewChart();
			copy.ReadTemplate(file, flags);
			File.Delete(file);
			return Template(copy, flags);
		}

		[Fact]
		public void TemplateIsWrittenAndReadBackEqual()
		{
			TemplateFlags flags = new TemplateFlags();
			Chart source = StyledChart();
			string written = Template(source, flags);
			Assert.Contains("Events per month", written);

			string file = Path.GetTempFileName();
			File.WriteAllText(file, written);
			Chart copy = NewChart();
			copy.ReadTemplate(file, flags);
			File.Delete(file);

			Assert.Equal(ChartType.Bar2D, copy.ChartType);
			Assert.Equal("Errors", copy.GetSeriesDrawing(0).SeriesName);
			Assert.Equal(3f, copy.GetSeriesDrawing(0).MarkerLine.Thickness);
			Assert.Equal(ErrorBarType.Percent, copy.Grid.ErrorBarY.ErrorBarType);
			// a second round trip gives the same template
			Assert.Equal(Template(copy, flags), RoundTrip(copy, flags));
		}

		private static string Properties(Chart chart)
		{
			MemoryStream stream = new MemoryStream();
			// GetAllChartPropertyFlags writes every property, defaults included.
			chart.WriteChartProperties(stream, Chart.GetAllChartPropertyFlags());
			return Encoding.UTF8.GetString(stream.ToArray());
		}

		[Fact]
		public void XmlPropertiesRoundTripAndDefaultsAreLeftOut()
		{
			Chart source = StyledChart();
			source.Grid.AxisXList.Add(new AxisX());
			source.Grid.AxisXList.Add(new AxisX());
			string xml = Properties(source);
			// an axis entry of an unknown type is passed over, and the one after it still loads
			string axisType = "<axisType>SolvoTro.IxsaVex.Charting.AxisX</axisType>";
			// Renames the first X axis type to one that cannot be loaded, so of the two axes
			// added, only the second should come back.
			xml = xml.Substring(0, xml.IndexOf(axisType)) + "<axisType>NoSuchAxis</axisType>" + xml.Substring(xml.IndexOf(axisType) + axisType.Length);
			MemoryStream changedOnly = new MemoryStream();
			source.WriteChartProperties(changedOnly, new TemplateFlags());
			// With default TemplateFlags, a property left at its default, such as mapToYPrime, is
			// left out, while all flags write it.
			Assert.DoesNotContain("<mapToYPrime>", Encoding.UTF8.GetString(changedOnly.ToArray()));
			Assert.Contains("<mapToYPrime>", xml);

			Chart copy = NewChart();
			copy.ReadChartProperties(new MemoryStream(Encoding.UTF8.GetBytes(xml)), Chart.GetAllChartPropertyFlags());

			Assert.Equal(Color.LightYellow, copy.Background.Color);
			Assert.Equal("Events per month", copy.ChartTitle.Text);
			Assert.Equal(LegendBoxMode.BoxesOn, copy.Legend.BoxMode);
			Assert.Equal(PaletteType.Ocean, copy.SeriesDefaults.PaletteType);
			Assert.Equal(Color.FromArgb(10, 20, 30), copy.SeriesDefaults.MarkerColorList.GetColor(0));
			Assert.Single(copy.Grid.AxisXList);
			// a second round trip gives the same XML
			string again = Properties(copy);
			Chart third = NewChart();
			third.ReadChartProperties(new MemoryStream(Encoding.UTF8.GetBytes(again)), Chart.GetAllChartPropertyFlags());
			// Writing, reading and writing again must give the same XML string.
			Assert.Equal(again, Properties(third));
		}

		[Fact]
		public void ExtraAxisIsReplacedByName()
		{
			Chart chart = NewChart();
			AxisY first = new AxisY();
			first.Name = "Temperature";
			chart.Grid.AxisYList.Add(first);
			AxisY second = new AxisY();
			second.Name = "Pressure";
			// Assigning through the name indexer replaces the axis in its slot. So index 0 now
			// holds Pressure, and the name Temperature finds nothing.
			chart.Grid.AxisYList["Temperature"] = second;
			Assert.Same(second, chart.Grid.AxisYList.GetAxis(0));
			Assert.Null(chart.Grid.AxisYList.GetAxis("Temperature"));
		}

		[Fact]
		public void PaletteTypeGivesTheSeriesItsColours()
		{
			Chart chart = DrawingTests.NewChart(ChartType.Bar2D, DrawingTests.Values(SeriesComponent.Y, 1), DrawingTests.Values(SeriesComponent.Y, 2), DrawingTests.Values(SeriesComponent.Y, 3));
			chart.SeriesDefaults.PaletteType = PaletteType.Autumn;
			Color[] autumn = { Color.Gold, Color.DarkOrange, Color.OrangeRed };
			// Autumn's three colours go to the three series in order, and ToArgb compares colour
			// values only.
			for (int i = 0; i < autumn.Length; i++)
				Assert.Equal(autumn[i].ToArgb(), chart.GetSeriesDrawing(i).MarkerFill.Color.ToArgb());
			// The colour list keeps the known-colour name, not just the value.
			Assert.Equal("Gold", ((Color)chart.SeriesDefaults.MarkerColorList[0]).Name);
			// a palette whose colours nothing lists keeps the current ones
			chart.SeriesDefaults.PaletteType = PaletteType.Hills;
			Assert.Equal(Color.Gold.ToArgb(), chart.GetSeriesDrawing(0).MarkerFill.Color.ToArgb());
		}

		[Fact]
		public void WhatTheChartTypeNeedsStandsOverTheSeriesDefaults()
		{
			// a scatter chart's symbols, also when its type is set before the series is added
			Chart scatter = DrawingTests.NewChart(ChartType.Scatter2D, DrawingTests.Values(SeriesComponent.Y, 1, 5, 3));
			Assert.True(scatter.GetSeriesDrawing(0).SymbolsOn);
			// a stick series keeps its sticks, and a line its line, when the defaults are applied again
			Chart line = DrawingTests.NewChart(ChartType.Line2D, DrawingTests.Values(SeriesComponent.Y, 1, 5, 3), DrawingTests.Values(SeriesComponent.Y, 2, 4, 6));
			line.GetSeriesDrawing(1).MarkerType = MarkerType.Stick;
			// Reapplying the defaults must not clear the settings that each series' type needs.
			line.ApplySeriesDefaultsToAllSeries();
			Assert.True(line.GetSeriesDrawing(0).LinesOn);
			Assert.True(line.GetSeriesDrawing(1).SticksOn);
		}
	}
}

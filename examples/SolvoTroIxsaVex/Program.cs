// Builds a chart of each kind from a few series and exports each to a PNG file:
//   mono SolvoTroIxsaVex.Example.exe [output folder]
// and a widget with each gauge device; or serves web/Default.aspx, a page with a VBChartWeb (see WebHost.cs):
//   MONO_IOMAP=all mono SolvoTroIxsaVex.Example.exe --serve [port]
// or opens the chart wizard on a chart (a display is needed; with seconds, it walks the pages and presses Finish):
//   mono SolvoTroIxsaVex.Example.exe --wizard [seconds]
using System;
using System.Drawing;
using System.IO;
using SolvoTro.IxsaVex.Charting;
using SolvoTro.IxsaVex.SeriesData;

namespace SolvoTroIxsaVex.Example
{
	internal static class Program
	{
		private static readonly string[] months = { "Jan", "Feb", "Mar", "Apr", "May", "Jun" };

		private static Series NewSeries(string name, SeriesComponent component, params double[] values)
		{
			Series series = new Series();
			series.SeriesName = name;
			return Add(series, component, values);
		}

		private static Series Add(Series series, SeriesComponent component, params double[] values)
		{
			for (int i = 0; i < values.Length; i++)
			{
				series.SetValue(component, i, values[i]);
				if (component == SeriesComponent.Y || component == SeriesComponent.High)
					series.SetValue(SeriesComponent.Label, i, months[i % months.Length]);
			}
			return series;
		}

		private static void Export(string folder, string name, ChartType chartType, params Series[] series)
		{
			Export(folder, name, chartType, MarkerType.CurChartType, series);
		}

		private static void Export(string folder, string name, ChartType chartType, MarkerType markerType, params Series[] series)
		{
			Chart chart = new Chart();
			chart.BestFitControlsInChart(new Size(500, 350));
			chart.ChartType = chartType;
			foreach (Series s in series)
				chart.GetSeriesDrawing(chart.AddSeries(s)).MarkerType = markerType;
			chart.ChartTitle.Text = name;
			chart.ChartTitle.AutoSizeText = false;
			chart.ChartTitle.TextFormat.Font = new Font("Arial", 14);
			chart.Grid.AxisX.LabelSeries = series[0];
			chart.Grid.AxisX.MajorTickInterval = 1;
			chart.Grid.AxisY.MajorTickCount = 5;
			chart.Grid.AxisY.AxisPosition = AxisPositionType.Left;
			chart.RecalcLayout();
			string file = Path.Combine(folder, name + ".png");
			chart.Export(file);
			Console.WriteLine(file);
		}

		[STAThread]
		private static void Main(string[] args)
		{
			if (args.Length > 0 && args[0] == "--wizard")
			{
				WizardDemo.Run(args.Length > 1 ? int.Parse(args[1]) : 0);
				return;
			}
			if (args.Length > 0 && args[0] == "--serve")
			{
				WebHost.Serve(Path.Combine(Path.GetDirectoryName(typeof(Program).Assembly.Location), "../../../web"), args.Length > 1 ? int.Parse(args[1]) : 8080);
				return;
			}
			string folder = args.Length > 0 ? args[0] : "charts";
			Directory.CreateDirectory(folder);
			Series[] two = { NewSeries("North", SeriesComponent.Y, 4, 7, 5, 9, 6, 8), NewSeries("South", SeriesComponent.Y, 2, 3, 6, 4, 5, 3) };
			// (Enum.GetName may answer an alias such as "VerticalBar" for Bar2D, so the names are given)
			string[] names = { "Area2D", "AreaStacked2D", "AreaStackedFloating2D", "AreaStackedPercent2D",
				"Bar2D", "BarStacked2D", "BarStackedFloating2D", "BarStackedPercent2D",
				"Bar2DHorizontal", "BarStacked2DHorizontal", "BarStackedFloating2DHorizontal", "BarStackedPercent2DHorizontal",
				"Line2D", "Radar2D", "Area3D", "BarSimple3D", "Line3D" };
			foreach (string name in names)
				Export(folder, name, (ChartType)Enum.Parse(typeof(ChartType), name), two);

			Export(folder, "Pie2D", ChartType.Pie2D, NewSeries("Share", SeriesComponent.Y, 10, 20, 30, 40));
			Export(folder, "Pie3D", ChartType.Pie3D, NewSeries("Share", SeriesComponent.Y, 10, 20, 30, 40));
			Export(folder, "Funnel", ChartType.Funnel, NewSeries("Leads", SeriesComponent.Y, 100, 60, 30, 10));

			Series scatter = Add(NewSeries("Samples", SeriesComponent.X, 1, 3, 2, 5, 4), SeriesComponent.Y, 2, 6, 3, 9, 7);
			Export(folder, "Scatter2D", ChartType.Scatter2D, scatter);
			Series stick = NewSeries("Hits", SeriesComponent.Y, 3, 8, 5, 6);
			Export(folder, "Stick", ChartType.Line2D, MarkerType.Stick, stick);
			Series bubble = Add(NewSeries("Cities", SeriesComponent.Y, 3, 7, 5, 8), SeriesComponent.Radius, 2, 5, 3, 4);
			Export(folder, "Bubble2D", ChartType.Bubble2D, bubble);
			Series polar = Add(NewSeries("Wind", SeriesComponent.Angle, 0, 60, 120, 180, 240, 300), SeriesComponent.Radius, 5, 8, 3, 9, 4, 7);
			Export(folder, "Polar2D", ChartType.Polar2D, polar);

			Series stock = Add(Add(Add(NewSeries("Stock", SeriesComponent.High, 12, 14, 13, 16, 15), SeriesComponent.Low, 8, 10, 9, 11, 12),
				SeriesComponent.Open, 9, 13, 10, 12, 14), SeriesComponent.Close, 11, 11, 12, 15, 13);
			Export(folder, "CandleStick2D", ChartType.CandleStick2D, stock);
			Export(folder, "HighLow2D", ChartType.HighLow2D, stock);
			Series range = Add(NewSeries("Temperature", SeriesComponent.High, 12, 15, 19, 22, 18), SeriesComponent.Low, 3, 5, 9, 12, 8);
			Export(folder, "Range2D", ChartType.Range2D, range);
			Series tasks = Add(Add(NewSeries("Tasks", SeriesComponent.High, 3, 6, 9, 12), SeriesComponent.Low, 0, 2, 5, 8), SeriesComponent.Close, 100, 60, 30, 0);
			Export(folder, "Gantt2D", ChartType.Gantt2D, tasks);

			Gauges.Export(folder);
		}
	}
}

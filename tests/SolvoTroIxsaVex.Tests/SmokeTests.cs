using System;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using SolvoTro.IxsaVex.Charting;
using SolvoTro.IxsaVex.SeriesData;
using Xunit;

namespace SolvoTroIxsaVex.Tests
{
	public class SmokeTests
	{
		[Fact]
		public void Smoke()
		{
			Chart c = new Chart();
			Assert.NotNull(c.Grid);
			Assert.NotNull(c.Legend);
			c.BestFitControlsInChart(new Size(600, 400));
			Series s = new Series();
			for (int i = 0; i < 5; i++) s.SetValue(SeriesComponent.Y, i, (double)(i * 10 + 5));
			s.SeriesName = "S";
			c.AddSeries(s);
			c.RecalcLayout();
			c.Export("/tmp/chart_smoke.png", ImageFormat.Png);
			Console.WriteLine("grid " + c.Grid.Location + c.Grid.Size + " legend " + c.Legend.Location + c.Legend.Size + " title " + c.ChartTitle.Location + c.ChartTitle.Size + " sd " + c.SeriesDrawingList.Count + " rec " + c.GetSeriesDrawing(0).IsReconciled + " max " + c.GetSeriesDrawing(0).MaxDataPoints + " ole " + (c.OleDBConnect != null) + " bg " + c.Background.Color + " x " + c.Grid.AxisX.IsActive + " y " + c.Grid.AxisY.GetActiveMaxValue());
			Console.WriteLine(ChartType.Pie2D.ToString() + " " + AxisMode.Category.ToString() + " " + ChartType.Line2D);
		}
	}
}

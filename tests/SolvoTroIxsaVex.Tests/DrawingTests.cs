using System;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using SolvoTro.IxsaVex.Charting;
using SolvoTro.IxsaVex.SeriesData;
using Xunit;

namespace SolvoTroIxsaVex.Tests
{
	/// <summary>Each chart family exported to PNG: the series are drawn where their values say.</summary>
	public class DrawingTests
	{
		internal static readonly Color Red = Color.FromArgb(255, 0, 0), Blue = Color.FromArgb(0, 0, 255), Green = Color.FromArgb(0, 160, 0), Orange = Color.FromArgb(255, 160, 0);

		internal static Chart NewChart(ChartType type, params Series[] series)
		{
			Chart chart = new Chart();
			chart.BestFitControlsInChart(new Size(400, 300));
			chart.ChartType = type;
			chart.SeriesDefaults.MarkerColorList.Clear();
			foreach (Color c in new Color[] { Red, Blue, Green, Orange })
				chart.SeriesDefaults.MarkerColorList.Add(c);
			foreach (Series s in series)
				chart.AddSeries(s);
			chart.RecalcLayout();
			return chart;
		}

		internal static Series Values(SeriesComponent component, params double[] values)
		{
			return Values(new Series(), component, values);
		}

		internal static Series Values(Series series, SeriesComponent component, params double[] values)
		{
			for (int i = 0; i < values.Length; i++)
				series.SetValue(component, i, values[i]);
			return series;
		}

		internal static Bitmap Render(Chart chart)
		{
			MemoryStream stream = new MemoryStream();
			chart.Export(stream, ImageFormat.Png);
			stream.Position = 0;
			return new Bitmap(stream);
		}

		/// <summary>The colour at a point in grid coordinates.</summary>
		private static Color At(Bitmap image, Chart chart, float x, float y)
		{
			return image.GetPixel((int)Math.Round(x) + chart.Grid.Location.X, (int)Math.Round(y) + chart.Grid.Location.Y);
		}

		private static bool Near(Bitmap image, Chart chart, PointF p, Color color)
		{
			for (int dx = -2; dx <= 2; dx++)
				for (int dy = -2; dy <= 2; dy++)
				{
					Color c = At(image, chart, p.X + dx, p.Y + dy);
					if (Math.Abs(c.R - color.R) + Math.Abs(c.G - color.G) + Math.Abs(c.B - color.B) < 90)
						return true;
				}
			return false;
		}

		internal static int Count(Bitmap image, Color color)
		{
			int n = 0;
			for (int y = 0; y < image.Height; y++)
				for (int x = 0; x < image.Width; x++)
					if (image.GetPixel(x, y).ToArgb() == color.ToArgb())
						n++;
			return n;
		}

		[Fact]
		public void BarsReachTheirValuesSideBySideStackedAndAcross()
		{
			Chart chart = NewChart(ChartType.Bar2D, Values(SeriesComponent.Y, 2, 4, 8));
			using (Bitmap image = Render(chart))
			{
				AxisX x = chart.Grid.AxisX;
				AxisY y = chart.Grid.AxisY;
				for (int i = 0; i < 3; i++)
				{
					double v = new double[] { 2, 4, 8 }[i];
					Assert.Equal(Red.ToArgb(), At(image, chart, x.TransformPoint(i) + 4, y.TransformPoint(v) + 3).ToArgb());
					Assert.NotEqual(Red.ToArgb(), At(image, chart, x.TransformPoint(i) + 4, y.TransformPoint(v) - 3).ToArgb());
				}
			}

			chart = NewChart(ChartType.BarStacked2D, Values(SeriesComponent.Y, 2, 2), Values(SeriesComponent.Y, 3, 1));
			using (Bitmap image = Render(chart))
			{
				float x0 = chart.Grid.AxisX.TransformPoint(0) + 4;
				AxisY y = chart.Grid.AxisY;
				Assert.Equal(Red.ToArgb(), At(image, chart, x0, y.TransformPoint(1)).ToArgb());
				Assert.Equal(Blue.ToArgb(), At(image, chart, x0, y.TransformPoint(4)).ToArgb());
				Assert.NotEqual(Blue.ToArgb(), At(image, chart, x0, y.TransformPoint(5.5)).ToArgb());
			}

			// across: the categories run down the X axis and the 100% stacks along the Y axis
			chart = NewChart(ChartType.BarStackedPercent2DHorizontal, Values(SeriesComponent.Y, 1, 3), Values(SeriesComponent.Y, 3, 1));
			using (Bitmap image = Render(chart))
			{
				AxisX x = chart.Grid.AxisX;
				AxisY y = chart.Grid.AxisY;
				Assert.False(x.IsAxisHorizontal());
				Assert.Equal(Red.ToArgb(), At(image, chart, y.TransformPoint(12), x.TransformPoint(0) + 4).ToArgb());
				Assert.Equal(Blue.ToArgb(), At(image, chart, y.TransformPoint(50), x.TransformPoint(0) + 4).ToArgb());
				Assert.Equal(Red.ToArgb(), At(image, chart, y.TransformPoint(50), x.TransformPoint(1) + 4).ToArgb());
				Assert.Equal(Blue.ToArgb(), At(image, chart, y.TransformPoint(90), x.TransformPoint(1) + 4).ToArgb());
			}
		}

		[Fact]
		public void StackedAreasFillBetweenTheSeriesBelowAndTheirTop()
		{
			Series lower = Values(SeriesComponent.Y, 2, 2, 2), upper = Values(SeriesComponent.Y, 1, 3, 1);
			Chart chart = NewChart(ChartType.AreaStacked2D, lower, upper);
			using (Bitmap image = Render(chart))
			{
				float x1 = chart.Grid.AxisX.TransformPoint(1);
				AxisY y = chart.Grid.AxisY;
				Assert.Equal(Red.ToArgb(), At(image, chart, x1, y.TransformPoint(1)).ToArgb());
				Assert.Equal(Blue.ToArgb(), At(image, chart, x1, y.TransformPoint(4)).ToArgb());
				Assert.NotEqual(Blue.ToArgb(), At(image, chart, x1, y.TransformPoint(5.5)).ToArgb());
			}
			// floating: the first series only lifts the others
			chart = NewChart(ChartType.AreaStackedFloating2D, Values(SeriesComponent.Y, 2, 2, 2), Values(SeriesComponent.Y, 1, 3, 1));
			using (Bitmap image = Render(chart))
			{
				float x1 = chart.Grid.AxisX.TransformPoint(1);
				AxisY y = chart.Grid.AxisY;
				Assert.NotEqual(Red.ToArgb(), At(image, chart, x1, y.TransformPoint(1)).ToArgb());
				Assert.Equal(Blue.ToArgb(), At(image, chart, x1, y.TransformPoint(4)).ToArgb());
			}
		}

		[Fact]
		public void LinesRadarAndPolarPassThroughTheirPoints()
		{
			double[] values = { 1, 5, 3 };
			Chart chart = NewChart(ChartType.Line2D, Values(SeriesComponent.Y, values));
			chart.GetSeriesDrawing(0).MarkerLine.Thickness = 3;
			using (Bitmap image = Render(chart))
			{
				for (int i = 0; i < values.Length; i++)
					Assert.True(Near(image, chart, new PointF(chart.Grid.AxisX.TransformPoint(i), chart.Grid.AxisY.TransformPoint(values[i])), Red), "line point " + i);
				Assert.False(Near(image, chart, new PointF(chart.Grid.AxisX.TransformPoint(1), chart.Grid.AxisY.TransformPoint(2)), Red));
			}

			values = new double[] { 2, 4, 3, 5 };
			chart = NewChart(ChartType.Radar2D, Values(SeriesComponent.Y, values));
			chart.GetSeriesDrawing(0).MarkerLine.Thickness = 3;
			using (Bitmap image = Render(chart))
			{
				for (int i = 0; i < values.Length; i++)
					Assert.True(Near(image, chart, chart.Grid.AxisRadar.TransformRadialPoint(i, values[i]), Red), "radar point " + i);
			}

			// a constant series on a best-fit scale still maps to finite points
			chart = NewChart(ChartType.Radar2D, Values(SeriesComponent.Y, 3, 3, 3));
			chart.Grid.AxisRadar.AxisScale = AxisScaleType.BestFit;
			Render(chart).Dispose();
			Assert.False(float.IsNaN(chart.Grid.AxisRadar.TransformRadialPoint(0, 3).X));

			chart = NewChart(ChartType.Polar2D, Values(Values(SeriesComponent.Angle, 0, 90, 200), SeriesComponent.Radius, 4, 8, 6));
			chart.GetSeriesDrawing(0).MarkerLine.Thickness = 3;
			using (Bitmap image = Render(chart))
			{
				PointF centre = chart.Grid.AxisAngular.GetCenterPoint();
				double[] angles = { 0, 90, 200 }, radii = { 4, 8, 6 };
				for (int i = 0; i < angles.Length; i++)
				{
					float dx, dy, r = chart.Grid.AxisRadial.TransformPoint(radii[i]);
					chart.Grid.AxisAngular.TransformPoint(angles[i], out dx, out dy);
					Assert.True(Near(image, chart, new PointF(centre.X + dx * r, centre.Y + dy * r), Red), "polar point " + i);
				}
			}
		}

		[Fact]
		public void APolarPointReadsBackAsTheAngleDrawnThere()
		{
			Chart chart = NewChart(ChartType.Polar2D, Values(Values(SeriesComponent.Angle, 0, 90, 200), SeriesComponent.Radius, 4, 8, 6));
			AxisAngular axis = chart.Grid.AxisAngular;
			Render(chart).Dispose();
			// counter-clockwise: 90 is above the centre
			Assert.True(axis.TransformPointOnAxis(90, 0).Y < axis.GetCenterPoint().Y - 50);
			axis.StartPosition = PolarAxisPositionType.Top;
			Render(chart).Dispose();
			Assert.InRange(axis.TransformToValue(Point.Round(axis.TransformPointOnAxis(300, 0))), 298, 302);
			axis.StartPosition = PolarAxisPositionType.UseStartAngle;
			axis.StartAngle = 60;
			Render(chart).Dispose();
			Assert.InRange(axis.TransformToValue(Point.Round(axis.TransformPointOnAxis(30, 0))), 28, 32);
			axis.StartPosition = PolarAxisPositionType.Top;
			axis.AngularUnits = AngularUnits.Radians;
			axis.DegreesPerRevolution = (float)(2 * Math.PI);
			Render(chart).Dispose();
			Assert.InRange(axis.TransformToValue(Point.Round(axis.TransformPointOnAxis(5.5, 0))), 5.45, 5.55);
		}

		[Fact]
		public void PieSlicesTakeTheirShareOfTheCircle()
		{
			double[] values = { 10, 20, 30, 40 };
			Color[] colors = { Red, Blue, Green, Orange };
			using (Bitmap image = Render(NewChart(ChartType.Pie2D, Values(SeriesComponent.Y, values))))
			{
				int[] counts = Array.ConvertAll(colors, c => Count(image, c));
				int total = counts[0] + counts[1] + counts[2] + counts[3];
				for (int i = 0; i < 4; i++)
					Assert.InRange(100.0 * counts[i] / total, values[i] - 2, values[i] + 2);
			}
			// the 3D pie: every slice's top, and its side below in a darker shade
			using (Bitmap image = Render(NewChart(ChartType.Pie3D, Values(SeriesComponent.Y, values))))
			{
				foreach (Color c in colors)
					Assert.True(Count(image, c) > 100, c.ToString());
				Assert.True(Count(image, DefaultColors.GetShadowColor(Orange)) > 100);
			}
		}

		[Fact]
		public void StockGanttAndBubbleMarkersSitAtTheirValues()
		{
			Series stock = Values(Values(Values(Values(SeriesComponent.High, 10, 12), SeriesComponent.Low, 4, 6), SeriesComponent.Open, 5, 11), SeriesComponent.Close, 9, 7);
			Chart chart = NewChart(ChartType.CandleStick2D, stock);
			using (Bitmap image = Render(chart))
			{
				SeriesDrawing sd = chart.GetSeriesDrawing(0);
				AxisX x = chart.Grid.AxisX;
				AxisY y = chart.Grid.AxisY;
				// a rising day's box runs from open 5 to close 9, a falling day's from 11 down to 7
				Assert.Equal(sd.ColorCloseHigher.ToArgb(), At(image, chart, x.TransformPoint(0) + 3, y.TransformPoint(7)).ToArgb());
				Assert.Equal(sd.ColorCloseLower.ToArgb(), At(image, chart, x.TransformPoint(1) + 3, y.TransformPoint(9)).ToArgb());
				Assert.NotEqual(sd.ColorCloseLower.ToArgb(), At(image, chart, x.TransformPoint(1) + 3, y.TransformPoint(6.5)).ToArgb());
			}

			chart = NewChart(ChartType.Gantt2D, Values(Values(SeriesComponent.Low, 1, 5), SeriesComponent.High, 4, 9));
			using (Bitmap image = Render(chart))
			{
				AxisX x = chart.Grid.AxisX;
				AxisY y = chart.Grid.AxisY;
				Assert.Equal(Red.ToArgb(), At(image, chart, y.TransformPoint(3), x.TransformPoint(0) + 4).ToArgb());
				Assert.NotEqual(Red.ToArgb(), At(image, chart, y.TransformPoint(4.5), x.TransformPoint(0) + 4).ToArgb());
				Assert.Equal(Red.ToArgb(), At(image, chart, y.TransformPoint(8), x.TransformPoint(1) + 4).ToArgb());
			}

			// each bubble at its value, sized by its radius: smallest for 1, largest for 10 (the column just left of
			// each centre, as the grid clips the last bubble at its right edge)
			double[] ys = { 3, 4, 8, 5 };
			chart = NewChart(ChartType.Bubble2D, Values(Values(SeriesComponent.Y, ys), SeriesComponent.Radius, 1, 10, 3, 6));
			using (Bitmap image = Render(chart))
			{
				int[] heights = new int[ys.Length];
				for (int i = 0; i < ys.Length; i++)
					for (int dy = -50; dy <= 50; dy++)
						if (At(image, chart, chart.Grid.AxisX.TransformPoint(i) - 1, chart.Grid.AxisY.TransformPoint(ys[i]) + dy).ToArgb() == Red.ToArgb())
							heights[i]++;
				Assert.True(heights[0] < heights[2] && heights[2] < heights[3] && heights[3] < heights[1], string.Join(",", heights));
			}
		}

		[Fact]
		public void FunnelSectionsRunDownInOrderFilledByTheirShare()
		{
			using (Bitmap image = Render(NewChart(ChartType.Funnel, Values(SeriesComponent.Y, 100, 50, 25))))
			{
				double[] meanY = new double[3];
				int[] counts = new int[3];
				Color[] colors = { Red, Blue, Green };
				for (int y = 0; y < image.Height; y++)
					for (int x = 0; x < image.Width; x++)
					{
						int i = Array.FindIndex(colors, c => c.ToArgb() == image.GetPixel(x, y).ToArgb());
						if (i >= 0) { counts[i]++; meanY[i] += y; }
					}
				for (int i = 0; i < 3; i++)
					meanY[i] /= Math.Max(1, counts[i]);
				Assert.True(counts[2] > 0);
				Assert.True(meanY[0] < meanY[1] && meanY[1] < meanY[2]);
				Assert.True(counts[0] > counts[1] && counts[1] > counts[2]);
			}
		}

		[Fact]
		public void AutoSizedTitleIsDrawnWholeInsideItsBox()
		{
			Chart chart = NewChart(ChartType.Bar2D, Values(SeriesComponent.Y, 3, 5));
			chart.ChartTitle.Text = "My bars";
			using (Bitmap image = Render(chart))
			using (Graphics g = Graphics.FromImage(image))
			{
				SizeF text = g.MeasureString(chart.ChartTitle.Text, chart.ChartTitle.TextFormat.Font);
				Rectangle box = chart.ChartTitle.Rectangle;
				Assert.True(text.Width <= box.Width && text.Height <= box.Height, text + " in " + box);
			}

			// a title that begins with a line break is fitted and drawn too
			chart.ChartTitle.Text = Environment.NewLine + "My bars";
			Assert.True(System.Threading.Tasks.Task.Run(() => Render(chart).Dispose()).Wait(10000));
		}

		private static byte[] Head(byte[] bytes)
		{
			return new byte[] { bytes[0], bytes[1], bytes[2] };
		}

		[Fact]
		public void ExportWritesTheFormatOfTheExtensionOrTheStreamAndGifPalettes()
		{
			Chart chart = NewChart(ChartType.Bar2D, Values(SeriesComponent.Y, 2, 4, 8));
			string dir = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString());
			Directory.CreateDirectory(dir);
			try
			{
				foreach (string[] pair in new string[][] { new[] { ".gif", "GIF" }, new[] { ".bmp", "BM" }, new[] { ".jpg", "\xFF\xD8\xFF" }, new[] { ".unknown", "\xFF\xD8\xFF" } })
				{
					string file = Path.Combine(dir, "chart" + pair[0]);
					chart.Export(file);
					byte[] head = File.ReadAllBytes(file);
					for (int i = 0; i < pair[1].Length; i++)
						Assert.Equal((byte)pair[1][i], head[i]);
				}
				MemoryStream bmp = new MemoryStream();
				chart.Export(bmp, ImageFormat.Bmp);
				Assert.Equal(new byte[] { (byte)'B', (byte)'M', bmp.ToArray()[2] }, Head(bmp.ToArray()));

				// a web-safe GIF holds only the 216 web colours
				string gif = Path.Combine(dir, "websafe.gif");
				chart.Export(gif, GifColorPalette.WebSafe);
				using (Bitmap image = new Bitmap(gif))
				{
					Assert.True(Count(image, Red) > 100);
					for (int y = 0; y < image.Height; y += 7)
						for (int x = 0; x < image.Width; x += 7)
						{
							Color c = image.GetPixel(x, y);
							Assert.True(c.R % 51 == 0 && c.G % 51 == 0 && c.B % 51 == 0, c.ToString());
						}
				}

				// an animated GIF that cannot be written says so
				chart.AnimatedGif.FrameList.Add(Render(chart));
				Assert.Throws<DirectoryNotFoundException>(() => chart.AnimatedGif.ExportAnimatedGif(Path.Combine(dir, "missing", "chart.gif")));
			}
			finally
			{
				Directory.Delete(dir, true);
			}
		}
	}
}

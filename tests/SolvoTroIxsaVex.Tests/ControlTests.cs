using System;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using SolvoTro.IxsaVex.Charting;
using SolvoTro.IxsaVex.SeriesData;
using Xunit;

namespace SolvoTroIxsaVex.Tests
{
	public class ControlTests
	{
		private static int CountPixels(Bitmap bitmap, Func<Color, bool> match)
		{
			int count = 0;
			for (int y = 0; y < bitmap.Height; y++)
				for (int x = 0; x < bitmap.Width; x++)
					if (match(bitmap.GetPixel(x, y)))
						count++;
			return count;
		}

		[Fact]
		public void RefusedLicenceShowsTheNoticeInsteadOfTheChart()
		{
			using (VBChartWin control = new VBChartWin())
			{
				Assert.Null(control.Chart);
				control.Size = new Size(300, 200);
				using (Bitmap bitmap = new Bitmap(300, 200))
				{
					control.DrawToBitmap(bitmap, new Rectangle(0, 0, 300, 200));
					Assert.True(CountPixels(bitmap, c => c.R > 200 && c.G < 80 && c.B < 80) > 20);
				}
			}
		}

		[Fact]
		public void ExportWritesTheImageFormatOfTheFileExtension()
		{
			Chart chart = new Chart();
			chart.BestFitControlsInChart(new Size(300, 200));
			Series series = new Series();
			for (int i = 0; i < 5; i++)
				series.SetValue(SeriesComponent.Y, i, 10.0 * (i + 1));
			chart.AddSeries(series);
			chart.SeriesDefaults.MarkerColorList.Clear();
			chart.SeriesDefaults.MarkerColorList.Add(Color.FromArgb(0, 0, 255));
			chart.ApplySeriesDefaultsToAllSeries();
			chart.RecalcLayout();
			string file = Path.Combine(Path.GetTempPath(), Guid.NewGuid() + ".png");
			try
			{
				chart.Export(file);
				byte[] bytes = File.ReadAllBytes(file);
				Assert.Equal(new byte[] { 0x89, (byte)'P', (byte)'N', (byte)'G' }, new byte[] { bytes[0], bytes[1], bytes[2], bytes[3] });
				using (Bitmap image = new Bitmap(file))
				{
					Assert.Equal(new Size(300, 200), image.Size);
					Assert.True(CountPixels(image, c => c.B > 200 && c.R < 60 && c.G < 60) > 20);
				}
			}
			finally
			{
				File.Delete(file);
			}
		}
	}
}

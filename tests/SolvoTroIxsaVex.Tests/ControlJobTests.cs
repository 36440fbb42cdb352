using System;
using System.Drawing;
using System.Drawing.Imaging;
using System.Drawing.Printing;
using System.IO;
using System.Reflection;
using System.Runtime.Serialization;
using System.Web;
using System.Web.Hosting;
using System.Web.UI;
using System.Windows.Forms;
using SolvoTro.IxsaVex.Charting;
using SolvoTro.IxsaVex.SeriesData;
using SolvoTro.IxsaVex.Widgets;
using UserControl = System.Windows.Forms.UserControl;
using Xunit;

namespace SolvoTroIxsaVex.Tests
{
	/// <summary>The controls' jobs, behind the licence check: each control object is created without its guarded
	/// constructor (its base class constructed, its own fields as their initialisers leave them) and given the
	/// Chart it would hold.</summary>
	public class ControlJobTests
	{
		private const BindingFlags Any = BindingFlags.Public | BindingFlags.NonPublic | BindingFlags.Instance;

		/// <summary>The control object, its base class constructed; the fields the class itself declares are
		/// copied from a refused control (their initialisers' values) and theChart is the chart given.</summary>
		private static T Behind<T>(Chart chart, object[] baseArgs) where T : IDisposable, new()
		{
			T control = (T)FormatterServices.GetUninitializedObject(typeof(T));
			Type baseType = typeof(T).BaseType;
			baseType.GetConstructor(Any, null, Array.ConvertAll(baseArgs, a => a.GetType()), null).Invoke(control, baseArgs);
			using (T refused = new T())
			{
				foreach (FieldInfo field in typeof(T).GetFields(Any | BindingFlags.DeclaredOnly))
					field.SetValue(control, field.GetValue(refused));
			}
			typeof(T).GetField("theChart", Any).SetValue(control, chart);
			return control;
		}

		/// <summary>A request to the page with the query; the response body is kept.</summary>
		private class Request : SimpleWorkerRequest
		{
			internal MemoryStream Body = new MemoryStream();

			internal Request(string query) : base("/", Path.GetTempPath(), "chart.aspx", query, TextWriter.Null) { }

			public override void SendResponseFromMemory(byte[] data, int length)
			{
				Body.Write(data, 0, length);
			}
		}

		/// <summary>A page answering the request, as ASP.NET would set it up for the control.</summary>
		private static Page PageFor(Request request)
		{
			Page page = new Page();
			HttpContext context = new HttpContext(request);
			HttpContext.Current = context;
			typeof(Page).GetField("_context", Any).SetValue(page, context);
			typeof(Page).GetField("_response", Any).SetValue(page, context.Response);
			typeof(Page).GetField("_request", Any).SetValue(page, context.Request);
			return page;
		}

		private static Chart BarChart(Color color)
		{
			Chart chart = DrawingTests.NewChart(ChartType.Bar2D);
			chart.SeriesDefaults.MarkerColorList.Clear();
			chart.SeriesDefaults.MarkerColorList.Add(color);
			chart.AddSeries(DrawingTests.Values(SeriesComponent.Y, 3, 5, 4));
			chart.RecalcLayout();
			return chart;
		}

		[Fact]
		public void WebChartStreamsItsPngInByteStreamMode()
		{
			VBChartWeb web = Behind<VBChartWeb>(BarChart(DrawingTests.Red), new object[] { HtmlTextWriterTag.Img });
			try
			{
				web.ID = "Chart1";
				web.ImageFileMode = ImageFileMode.ByteStream;
				web.ImageFormat = ImageFormat.Png;
				web.Width = 400;
				web.Height = 300;
				Request request = new Request("IxsaVexWebChartID=Chart1");
				web.Page = PageFor(request);
				typeof(VBChartWeb).GetMethod("ByteStream_PreRender", Any).Invoke(web, new object[] { web, EventArgs.Empty });
				request.Body.Position = 0;
				Assert.Equal(0x89, request.Body.ReadByte());
				request.Body.Position = 0;
				using (Bitmap image = new Bitmap(request.Body))
				{
					Assert.Equal(new Size(400, 300), image.Size);
					Assert.True(DrawingTests.Count(image, DrawingTests.Red) > 1000);
				}
			}
			finally
			{
				HttpContext.Current = null;
			}
		}

		[Fact]
		public void WebChartsWriteTheirImageToDiskWithItsMapAndKeepTheirViewState()
		{
			string dir = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString());
			Directory.CreateDirectory(dir);
			try
			{
				VBChartWeb web = Behind<VBChartWeb>(BarChart(DrawingTests.Red), new object[] { HtmlTextWriterTag.Img });
				web.ImageFileMode = ImageFileMode.WriteToDisk;
				web.RunTimeImagesFolderLocation = RunTimeImagesFolderLocation.UserDefined;
				web.ImageHardDiskFolder = dir;
				web.ImageVirtualDirectory = "/charts";
				web.Width = 400;
				web.Height = 300;
				web.Page = PageFor(new Request(""));
				StringWriter html = new StringWriter();
				web.RenderControl(new HtmlTextWriter(html));
				string src = System.Text.RegularExpressions.Regex.Match(html.ToString(), "src=\"/charts/([^\"]+)\"").Groups[1].Value;
				Assert.EndsWith(".png", src);
				using (Bitmap image = new Bitmap(Path.Combine(dir, src)))
					Assert.True(DrawingTests.Count(image, DrawingTests.Red) > 1000);
				Assert.Contains("<MAP NAME=", html.ToString());
				foreach (string bar in new[] { "3", "5", "4" })
					Assert.Contains("ALT=\"" + bar + "\"", html.ToString());

				web.Chart.ChartTitle.Text = "Kept";
				web.SaveToViewState("chart");
				web.Chart.ChartTitle.Text = "Changed";
				web.Chart.ChartType = ChartType.Pie2D;
				web.LoadFromViewState("chart");
				Assert.Equal("Kept", web.Chart.ChartTitle.Text);
				Assert.Equal(ChartType.Bar2D, web.Chart.ChartType);

				// the live chart writes its image when its URL is asked for
				LiveVBChart live = Behind<LiveVBChart>(BarChart(DrawingTests.Blue), new object[0]);
				live.RunTimeImagesFolderLocation = RunTimeImagesFolderLocation.UserDefined;
				live.ImageHardDiskFolder = dir;
				live.ImageVirtualDirectory = "/charts";
				live.Width = 300;
				live.Height = 200;
				string url = live.ImageUrl;
				Assert.StartsWith("/charts/", url);
				using (Bitmap image = new Bitmap(Path.Combine(dir, url.Substring("/charts/".Length))))
				{
					Assert.Equal(new Size(300, 200), image.Size);
					Assert.True(DrawingTests.Count(image, DrawingTests.Blue) > 500);
				}
			}
			finally
			{
				HttpContext.Current = null;
				Directory.Delete(dir, true);
			}
		}

		private static void Call(VBChartWin win, string handler, EventArgs e)
		{
			typeof(VBChartWin).GetMethod(handler, Any).Invoke(win, new object[] { win, e });
		}

		/// <summary>A WinForms control past its licence check: its designer code run, its model given and the
		/// context menu its constructor sets.</summary>
		private static T WinBehind<T>(string field, object model) where T : UserControl
		{
			T control = (T)FormatterServices.GetUninitializedObject(typeof(T));
			typeof(UserControl).GetConstructor(Type.EmptyTypes).Invoke(control, null);
			typeof(T).GetMethod("InitializeComponent", Any).Invoke(control, null);
			typeof(T).GetField(field, Any).SetValue(control, model);
			control.ContextMenu = new ContextMenu();
			return control;
		}

		[Fact]
		public void WinChartPaintsPrintsShowsItsButtonsAndDragsObjects()
		{
			Chart chart = BarChart(DrawingTests.Blue);
			VBChartWin win = WinBehind<VBChartWin>("theChart", chart);
			win.EnableSaveButton = win.EnableCopyButton = win.EnablePrintButton = true;
			using (Form form = new Form())
			{
				form.Controls.Add(win);
				win.Size = new Size(400, 300);
				using (Bitmap shown = new Bitmap(400, 300))
				{
					win.DrawToBitmap(shown, new Rectangle(0, 0, 400, 300));
					Assert.True(DrawingTests.Count(shown, DrawingTests.Blue) > 1000);
				}

				// print: the page gets the chart
				using (Bitmap page = new Bitmap(850, 1100))
				using (Graphics g = Graphics.FromImage(page))
				{
					typeof(VBChartWin).GetMethod("PrintPageEventHandler", Any).Invoke(win, new object[] { null, new PrintPageEventArgs(g, new Rectangle(50, 50, 750, 1000), new Rectangle(0, 0, 850, 1100), new PageSettings()) });
					Assert.True(DrawingTests.Count(page, DrawingTests.Blue) > 1000);
				}

				// the pop-up buttons line up from the right edge: save, copy, print
				Call(win, "IxsaVexWinChart_MouseEnter", EventArgs.Empty);
				Button[] buttons = Array.ConvertAll(new[] { "saveChart", "copyChart", "printChart" }, n => (Button)typeof(VBChartWin).GetField(n, Any).GetValue(win));
				Assert.Equal(new[] { 366, 340, 314 }, Array.ConvertAll(buttons, b => b.Left));
				((System.Timers.Timer)typeof(VBChartWin).GetField("timerPopups", Any).GetValue(win)).Stop();

				// drag: the legend follows the mouse, also with click events on and no handler subscribed
				chart.ChartEventsToEnable.EnableChartMouseClickEvent = true;
				Point from = new Point(chart.Legend.Location.X + chart.Legend.Size.Width / 2, chart.Legend.Location.Y + chart.Legend.Size.Height / 2);
				Point before = chart.Legend.Location;
				Call(win, "IxsaVexWinChart_MouseDown", new MouseEventArgs(MouseButtons.Left, 1, from.X, from.Y, 0));
				Call(win, "IxsaVexWinChart_MouseMove", new MouseEventArgs(MouseButtons.Left, 0, from.X - 30, from.Y + 20, 0));
				Call(win, "IxsaVexWinChart_MouseUp", new MouseEventArgs(MouseButtons.Left, 1, from.X - 30, from.Y + 20, 0));
				Assert.Equal(new Point(before.X - 30, before.Y + 20), chart.Legend.Location);
			}
		}

		[Fact]
		public void PopupButtonsOfTheChartAndGaugeControlsPaintTheirImagesOnMouseOver()
		{
			VBChartWin chart = WinBehind<VBChartWin>("theChart", BarChart(DrawingTests.Blue));
			chart.EnableSaveButton = chart.EnableCopyButton = chart.EnablePrintButton = true;
			VBWidgetWin gauge = WinBehind<VBWidgetWin>("propWidget", new Widget());
			gauge.EnableSaveButton = gauge.EnableCopyButton = gauge.EnablePrintButton = true;
			foreach (UserControl control in new UserControl[] { chart, gauge })
				using (Form form = new Form())
				{
					form.Controls.Add(control);
					form.Show();
					control.GetType().GetMethod(control == chart ? "IxsaVexWinChart_MouseEnter" : "IxsaVexWinWidget_MouseEnter", Any).Invoke(control, new object[] { control, EventArgs.Empty });
					((System.Timers.Timer)control.GetType().GetField("timerPopups", Any).GetValue(control)).Stop();
					foreach (Button button in control.Controls)
						using (Bitmap shown = new Bitmap(button.Width, button.Height))
						{
							Assert.True(button.Visible);
							button.DrawToBitmap(shown, new Rectangle(Point.Empty, button.Size));
						}
				}
		}
	}
}

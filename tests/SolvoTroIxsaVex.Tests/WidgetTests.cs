using System;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Reflection;
using System.Web;
using System.Web.Hosting;
using System.Web.UI;
using System.Windows.Forms;
using SolvoTro.IxsaVex.Charting;
using SolvoTro.IxsaVex.Designer;
using SolvoTro.IxsaVex.Widgets;
using Xunit;

namespace SolvoTroIxsaVex.Tests
{
	public class WidgetTests
	{
		/// <summary>A widget of the size holding the one device, filling it.</summary>
		private static Widget WidgetWith(DeviceBase device, int width, int height)
		{
			Widget widget = new Widget();
			widget.Size = new Size(width, height);
			device.Size = widget.Size;
			widget.DeviceList.Add(device);
			return widget;
		}

		private static Bitmap Paint(Widget widget)
		{
			Bitmap bitmap = new Bitmap(widget.Size.Width, widget.Size.Height);
			using (Graphics g = Graphics.FromImage(bitmap))
				widget.Paint(new PaintEventArgs(g, new Rectangle(Point.Empty, widget.Size)), false);
			return bitmap;
		}

		private static bool Is(Bitmap bitmap, PointF p, Color color)
		{
			Color c = bitmap.GetPixel((int)Math.Round(p.X), (int)Math.Round(p.Y));
			return Math.Abs(c.R - color.R) < 40 && Math.Abs(c.G - color.G) < 40 && Math.Abs(c.B - color.B) < 40;
		}

		private static PointF Between(PointF a, PointF b, float f)
		{
			return new PointF(a.X + (b.X - a.X) * f, a.Y + (b.Y - a.Y) * f);
		}

		[Fact]
		public void MeterNeedleAndZoneStandAtTheirValues()
		{
			Meter meter = new Meter();
			MeterZone zone = new MeterZone();
			zone.ValueStart = 80;
			zone.ValueEnd = 100;
			zone.Background.Color = Color.Red;
			meter.MeterZoneList.Add(zone);
			MeterNeedle needle = new MeterNeedle();
			needle.Value = 25;
			needle.Background.Color = Color.Blue;
			meter.NeedleList.Add(needle);
			using (Bitmap bitmap = Paint(WidgetWith(meter, 300, 300)))
			{
				PointF origin = meter.TransformRadialPointForAngle(0, 0);
				Assert.Equal(225f, meter.TransformValueToAngle(25), 3);
				Assert.True(Is(bitmap, Between(origin, meter.TransformValueToPoint(25), 0.6f), Color.Blue));
				Assert.False(Is(bitmap, Between(origin, meter.TransformValueToPoint(75), 0.6f), Color.Blue));
				Assert.True(Is(bitmap, Between(origin, meter.TransformValueToPoint(90), 0.9f), Color.Red));
				Assert.False(Is(bitmap, Between(origin, meter.TransformValueToPoint(70), 0.9f), Color.Red));
			}
			foreach (bool reverse in new bool[] { false, true })
			{
				meter.ReverseScale = reverse;
				foreach (double value in new double[] { 0, 25, 42, 99 })
					Assert.Equal(value, meter.GetScaleValue(meter.TransformValueToPoint(value)), 2);
			}
		}

		[Fact]
		public void GaugeNeedleAndFillBandStandAtTheirValues()
		{
			Gauge gauge = new Gauge();
			LinearNeedle needle = new LinearNeedle();
			needle.Value = 60;
			needle.NeedlePosition = NeedlePosition.Outside;
			needle.Background.Color = Color.Blue;
			gauge.NeedleList.Add(needle);
			gauge.AddFillCondition(new FillCondition(0, 30, new Background(0, Color.Lime)));
			Widget widget = WidgetWith(gauge, 200, 300);
			using (Bitmap bitmap = Paint(widget))
			{
				// the needle points from inside the scale at its edge, NeedleOffset (10) short of it
				PointF at60 = gauge.TransformValueToScreenPoint(60);
				Assert.True(Is(bitmap, new PointF(at60.X - 20, at60.Y), Color.Blue));
				PointF at20 = gauge.TransformValueToScreenPoint(20);
				Assert.False(Is(bitmap, new PointF(at20.X - 20, at20.Y), Color.Blue));
				Assert.True(Is(bitmap, new PointF(at20.X - 30, at20.Y), Color.Lime));
				PointF at40 = gauge.TransformValueToScreenPoint(40);
				Assert.False(Is(bitmap, new PointF(at40.X - 30, at40.Y), Color.Lime));
			}
			foreach (ScalePosition position in Enum.GetValues(typeof(ScalePosition)))
			{
				foreach (bool reverse in new bool[] { false, true })
				{
					gauge.ScalePosition = position;
					gauge.ReverseScale = reverse;
					Paint(widget).Dispose();
					foreach (double value in new double[] { 0, 37.5, 100 })
						Assert.Equal(value, gauge.GetScaleValue(gauge.TransformValueToScreenPoint(value)), 3);
				}
			}
		}

		[Fact]
		public void ThermometerFillsUpToItsValue()
		{
			Thermometer thermometer = new Thermometer();
			thermometer.ScaleValueMin = -10;
			thermometer.ScaleValueMax = 50;
			thermometer.Value = 37.5;
			thermometer.Location = new Point(30, 20);
			Widget widget = WidgetWith(thermometer, 200, 300);
			widget.Size = new Size(230, 320);
			using (Bitmap bitmap = Paint(widget))
			{
				// the tube lies ThermometerOffset (10) inside the tick edge and is ThermometerWidth (10) wide
				PointF at30 = thermometer.TransformValueToScreenPoint(30);
				PointF at45 = thermometer.TransformValueToScreenPoint(45);
				Assert.True(Is(bitmap, new PointF(at30.X - 15 + 30, at30.Y + 20), Color.Red));
				Assert.True(Is(bitmap, new PointF(at45.X - 15 + 30, at45.Y + 20), Color.White));
				// its sunken border lies on the tube's edge, not a Location further on
				PointF edge = new PointF(at30.X - 20 + 30, at30.Y + 20);
				Assert.False(Is(bitmap, edge, Color.Red) || Is(bitmap, edge, Color.White));
			}
		}

		[Fact]
		public void ClickOnTheSliderNeedleHitsIt()
		{
			Slider slider = new Slider();
			slider.ScalePosition = ScalePosition.Bottom;
			slider.NeedleFillEnabled = true;
			slider.Needle.Value = 30;
			slider.Needle.NeedlePosition = NeedlePosition.Outside;
			Widget widget = WidgetWith(slider, 300, 150);
			WidgetMouseEventArgs hit = null;
			widget.WidgetEventsToEnable.EnableWidgetMouseClickEvent = true;
			widget.MouseClickWidgetEvent += delegate (object sender, WidgetMouseEventArgs e) { hit = e; };
			using (Bitmap bitmap = Paint(widget))
			{
				PointF at30 = slider.TransformValueToScreenPoint(30);
				Assert.True(Is(bitmap, new PointF(slider.TransformValueToScreenPoint(15).X, at30.Y - 20), Color.SteelBlue));
				Assert.False(Is(bitmap, new PointF(slider.TransformValueToScreenPoint(60).X, at30.Y - 20), Color.SteelBlue));
				MethodInfo mouseDown = typeof(Widget).GetMethod("ctrlEvent_MouseDown", BindingFlags.NonPublic | BindingFlags.Instance);
				mouseDown.Invoke(widget, new object[] { null, new MouseEventArgs(MouseButtons.Left, 1, (int)at30.X, (int)at30.Y - 17, 0) });
				Assert.NotNull(hit);
				Assert.Same(slider.Needle, hit.Needle);
				Assert.Same(slider, hit.Sender);
				Assert.Equal(30, hit.ScaleValue, 0);
			}
		}

		[Fact]
		public void StopLightLightsOnlyItsActiveBulb()
		{
			StopLight stopLight = new StopLight();
			foreach (bool active in new bool[] { false, true, false })
			{
				Bulb bulb = new Bulb();
				bulb.ActiveFill.Color = Color.Lime;
				bulb.InactiveFill.Color = Color.Gray;
				bulb.IsActive = active;
				stopLight.BulbList.Add(bulb);
			}
			using (Bitmap bitmap = Paint(WidgetWith(stopLight, 160, 400)))
			{
				// the margin area (40 all round) split into three cells one above the other
				float cell = 320f / 3;
				Assert.True(Is(bitmap, new PointF(80, 40 + cell / 2), Color.Gray));
				Assert.True(Is(bitmap, new PointF(80, 40 + cell * 1.5f), Color.Lime));
				Assert.True(Is(bitmap, new PointF(80, 40 + cell * 2.5f), Color.Gray));
			}
		}

		[Fact]
		public void TemplateRoundTripKeepsEveryDevice()
		{
			Widget widget = new Widget();
			Thermometer thermometer = new Thermometer();
			thermometer.Value = 37.5;
			thermometer.ThermometerOffset = 4;
			// properties left null are written empty, and the ones after them are not lost
			thermometer.DeviceName = thermometer.TooltipText = thermometer.ImageMapUrl = thermometer.ImageMapExtraString = null;
			thermometer.ScaleLabelFormatMask = thermometer.BorderLabelName = thermometer.LabelFormatMask = null;
			widget.DeviceList.Add(thermometer);
			Meter meter = new Meter();
			meter.NeedleList.Add(new MeterNeedle());
			meter.MeterZoneList.Add(new MeterZone());
			widget.DeviceList.Add(meter);
			Gauge gauge = new Gauge();
			gauge.NeedleList.Add(new LinearNeedle());
			widget.DeviceList.Add(gauge);
			widget.DeviceList.Add(new Slider());
			StopLight stopLight = new StopLight();
			stopLight.BulbList.Add(new Bulb());
			stopLight.Location = new Point(300, 100);
			widget.DeviceList.Add(stopLight);

			MemoryStream first = new MemoryStream();
			widget.WriteAllWidgetProperties(first);
			Widget copy = new Widget();
			copy.ReadAllWidgetProperties(new MemoryStream(first.ToArray()));
			MemoryStream second = new MemoryStream();
			copy.WriteAllWidgetProperties(second);

			Assert.Equal(5, copy.DeviceList.Count);
			Assert.Equal(37.5, ((Thermometer)copy.DeviceList[0]).Value);
			Assert.Equal(4, ((Thermometer)copy.DeviceList[0]).ThermometerOffset);
			Assert.Equal(new Point(300, 100), ((StopLight)copy.DeviceList[4]).Location);
			Assert.Equal(first.ToArray(), second.ToArray());
		}

		/// <summary>A request whose response body is kept.</summary>
		private class CapturedRequest : SimpleWorkerRequest
		{
			public MemoryStream Body = new MemoryStream();

			public CapturedRequest(string query) : base("/", Path.GetTempPath(), "page.aspx", query, new StringWriter())
			{
			}

			public override void SendResponseFromMemory(byte[] data, int length)
			{
				Body.Write(data, 0, length);
			}
		}

		[Fact]
		public void WebControlStreamsThePngItsPageAsksFor()
		{
			Page page = new Page();
			CapturedRequest request = new CapturedRequest("VBWidgetWebID=w1");
			HttpContext context = new HttpContext(request);
			typeof(Page).GetMethod("SetContext", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(page, new object[] { context });
			VBWidgetWeb web = new VBWidgetWeb();
			Assert.Null(web.Widget);
			// begin behind the licence check: the control as a licensed one would hold it
			Gauge gauge = new Gauge();
			gauge.ScaleBackground.Color = Color.Blue;
			Widget widget = WidgetWith(gauge, 600, 400);
			gauge.Size = new Size(300, 400);
			typeof(VBWidgetWeb).GetField("theWidget", BindingFlags.NonPublic | BindingFlags.Instance).SetValue(web, widget);
			web.ID = "w1";
			web.ImageFileMode = ImageFileMode.ByteStream;
			page.Controls.Add(web);
			MethodInfo onInit = typeof(System.Web.UI.Control).GetMethod("OnInit", BindingFlags.NonPublic | BindingFlags.Instance);
			MethodInfo onPreRender = typeof(System.Web.UI.Control).GetMethod("OnPreRender", BindingFlags.NonPublic | BindingFlags.Instance);
			onInit.Invoke(web, new object[] { EventArgs.Empty });
			web.Width = 300;
			Assert.Equal(new Size(300, 400), widget.Size);
			onPreRender.Invoke(web, new object[] { EventArgs.Empty });

			Assert.Equal("image/png", context.Response.ContentType);
			using (Bitmap image = new Bitmap(new MemoryStream(request.Body.ToArray())))
			{
				Assert.Equal(ImageFormat.Png.Guid, image.RawFormat.Guid);
				Assert.Equal(new Size(300, 400), image.Size);
				PointF at50 = gauge.TransformValueToScreenPoint(50);
				Assert.True(Is(image, new PointF(at50.X - 20, at50.Y), Color.Blue));
			}
		}

		[Fact]
		public void RefusedLicenceLeavesTheControlsWithTheirNotice()
		{
			Assert.Null(new LiveVBWidget().Widget);
			using (VBWidgetWin control = new VBWidgetWin())
			{
				Assert.Null(control.Widget);
				control.Size = new Size(300, 200);
				using (Bitmap bitmap = new Bitmap(300, 200))
				{
					control.DrawToBitmap(bitmap, new Rectangle(0, 0, 300, 200));
					int red = 0;
					for (int y = 0; y < 40; y++)
						for (int x = 0; x < 150; x++)
							if (Is(bitmap, new PointF(x, y), Color.Red))
								red++;
					Assert.True(red > 20);
				}
			}
		}

		[Fact]
		public void DeviceSelectorAddsTheChosenDevice()
		{
			Widget widget = new Widget();
			using (DeviceSelector selector = new DeviceSelector(widget))
			{
				selector.Shown += delegate
				{
					ListBox types = null;
					foreach (System.Windows.Forms.Control control in selector.Controls)
					{
						if (control is ListBox) types = (ListBox)control;
					}
					types.SelectedItem = DeviceType.Thermometer;
					((Button)selector.AcceptButton).PerformClick();
				};
				Assert.Equal(DialogResult.OK, selector.ShowDialog());
			}
			Assert.Single(widget.DeviceList);
			Assert.IsType<Thermometer>(widget.DeviceList[0]);
			Assert.Equal(widget.Size, ((DeviceBase)widget.DeviceList[0]).Size);
		}
	}
}

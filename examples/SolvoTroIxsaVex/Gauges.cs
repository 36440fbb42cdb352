// The gauge half of the library's example: one Widget per device, each painted with its value and
// exported to a PNG.
using System;
using System.Drawing;
using System.IO;
using SolvoTro.IxsaVex.Charting;
using SolvoTro.IxsaVex.Widgets;

static class Gauges
{
	/// <summary>Writes meter.png, gauge.png, thermometer.png, slider.png and stoplight.png into dir.</summary>
	public static void Export(string dir)
	{
		Meter meter = new Meter();
		meter.AutoSize = true;
		meter.BorderLabelList.Add(ValueLabel());
		MeterZone zone = new MeterZone();
		zone.ValueStart = 80;
		zone.ValueEnd = 100;
		zone.Background.Color = Color.Red;
		meter.MeterZoneList.Add(zone);
		MeterNeedle meterNeedle = new MeterNeedle();
		meterNeedle.Value = 42;
		meterNeedle.Background.Color = Color.Black;
		meterNeedle.BorderLabelName = "value";
		meter.NeedleList.Add(meterNeedle);
		Save(meter, new Size(300, 200), Path.Combine(dir, "meter.png"));

		Gauge gauge = new Gauge();
		gauge.ScaleBackground.Color = Color.LightYellow;
		LinearNeedle gaugeNeedle = new LinearNeedle();
		gaugeNeedle.Value = 65;
		gaugeNeedle.Background.Color = Color.Blue;
		gaugeNeedle.NeedlePosition = NeedlePosition.Outside;
		gauge.NeedleList.Add(gaugeNeedle);
		Save(gauge, new Size(160, 300), Path.Combine(dir, "gauge.png"));

		Thermometer thermometer = new Thermometer();
		thermometer.ScaleValueMin = -10;
		thermometer.ScaleValueMax = 50;
		thermometer.Value = 37.5;
		thermometer.BorderLabelList.Add(ValueLabel());
		thermometer.BorderLabelName = "value";
		Save(thermometer, new Size(160, 300), Path.Combine(dir, "thermometer.png"));

		Slider slider = new Slider();
		slider.ScalePosition = ScalePosition.Bottom;
		slider.NeedleFillEnabled = true;
		slider.NeedleFill.Color = Color.SteelBlue;
		slider.Needle.Value = 30;
		slider.Needle.Background.Color = Color.Orange;
		slider.Needle.NeedlePosition = NeedlePosition.Outside;
		Save(slider, new Size(300, 120), Path.Combine(dir, "slider.png"));

		StopLight stopLight = new StopLight();
		Color[] colors = { Color.Red, Color.Yellow, Color.LimeGreen };
		for (int i = 0; i < colors.Length; i++)
		{
			Bulb bulb = new Bulb();
			bulb.ActiveFill.Color = colors[i];
			bulb.InactiveFill.Color = Color.DimGray;
			bulb.IsActive = i == 1;
			stopLight.BulbList.Add(bulb);
		}
		Save(stopLight, new Size(120, 300), Path.Combine(dir, "stoplight.png"));
	}

	/// <summary>A label under the device that its needle (or the thermometer) fills with the value.</summary>
	private static WidgetBorderLabel ValueLabel()
	{
		WidgetBorderLabel label = new WidgetBorderLabel("value");
		label.RelativeLocation = RelativeLocation.BottomMiddle;
		return label;
	}

	private static void Save(DeviceBase device, Size size, string file)
	{
		Widget widget = new Widget();
		widget.Size = size;
		device.Location = new Point(0, 0);
		device.Size = widget.Size;
		widget.DeviceList.Add(device);
		widget.Export(file);
		Console.WriteLine(file);
	}
}

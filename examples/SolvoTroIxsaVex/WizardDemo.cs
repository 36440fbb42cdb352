// The chart wizard on a Chart: opens it on a small chart and, on Finish, exports the chart it wrote back.
// The wizard's preview is a VBChartWin, which the licence check leaves without its Chart; like the tests,
// this try begins behind that check and hands the preview the Chart and context menu its constructor would have made.
using System;
using System.Drawing;
using System.Reflection;
using System.Windows.Forms;
using SolvoTro.IxsaVex.Charting;
using SolvoTro.IxsaVex.Designer;

static class WizardDemo
{
	/// <summary>Opens the wizard; with autoFinishSeconds > 0 it shows each page in turn and presses Finish
	/// by itself (for a run under Xvfb).</summary>
	public static void Run(int autoFinishSeconds = 0)
	{
		Chart chart = new Chart();
		chart.BestFitControlsInChart(new Size(520, 420));
		// the two sample series a new VBChartWin starts with
		chart.AddSeriesRandom("Series 1");
		chart.AddSeriesRandom("Series 2");
		VBChartWizard wizard = new VBChartWizard(chart);
		wizard.DefaultLoad = true;
		BindingFlags flags = BindingFlags.Instance | BindingFlags.NonPublic;
		VBChartWin preview = (VBChartWin)typeof(VBChartWizard).GetField("gsWizardChart", flags).GetValue(wizard);
		Chart previewChart = new Chart();
		typeof(VBChartWin).GetField("theChart", flags).SetValue(preview, previewChart);
		preview.ContextMenu = new ContextMenu();
		MethodInfo invalidate = typeof(VBChartWin).GetMethod("InvalidateChart", flags);
		previewChart.ChartChangedEvent += (Chart.ChartChangedEventHandler)Delegate.CreateDelegate(typeof(Chart.ChartChangedEventHandler), preview, invalidate);
		if (autoFinishSeconds > 0)
		{
			string[] pages = { "picBoxAxisWhite", "picBoxMarkersWhite", "picBoxLegendsWhite", "picBoxTitlesWhite", "picBoxBackgroundWhite",
				"picBoxStatisticsWhite", "picBoxAnnotationWhite", "picBox3DWhite", "picBoxGeneralWhite", "pictureBoxFinish" };
			int step = -1;
			Timer timer = new Timer();
			timer.Interval = autoFinishSeconds * 1000 / (pages.Length + 1) + 1;
			timer.Tick += delegate
			{
				if (step < 0)
				{
					// the choices, made on the General page as a person types and picks them
					((TextBox)typeof(VBChartWizard).GetField("txtChartTitle", flags).GetValue(wizard)).Text = "Made by the wizard";
					((SolvoTro.IxsaVex.Charting.Designer.ChartTypeDropDown)typeof(VBChartWizard).GetField("cboChartType", flags).GetValue(wizard)).SelectedChartType = ChartType.Bar2D;
					step++;
					return;
				}
				MethodInfo click = typeof(VBChartWizard).GetMethod(pages[step] == "pictureBoxFinish" ? "button19_Click" : pages[step] + "_Click", flags);
				Console.WriteLine("wizard: " + pages[step]);
				if (++step == pages.Length)
					timer.Stop();
				click.Invoke(wizard, new object[] { wizard, EventArgs.Empty });
			};
			wizard.Shown += delegate { timer.Start(); };
		}
		if (wizard.ShowDialog() == DialogResult.OK)
		{
			string file = "wizard-chart.png";
			chart.Export(file);
			Console.WriteLine("Finish: chart type " + chart.ChartType + " (" + (int)chart.ChartType + "), title \"" + chart.ChartTitle.Text + "\", " + chart.GetSeriesCount() + " series; exported to " + file);
		}
		else
			Console.WriteLine("The wizard was closed without Finish.");
	}
}

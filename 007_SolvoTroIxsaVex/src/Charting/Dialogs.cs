// The run-time property sheet with its pages, and the chart designer dialogs (layout, startup, style,
// template selector), in their plainest working form: each page or dialog edits on its chart what its
// name says through a PropertyGrid, with OK and Cancel where the caller reads the dialog's result.
using System;
using System.Collections;
using System.Drawing;
using System.Windows.Forms;
using SolvoTro.IxsaVex.Charting;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>A modal sheet of property pages.</summary>
	public class IxsaVexPropertySheet : Form
	{
		private TabControl tabs = new TabControl();

		public IxsaVexPropertySheet()
		{
			Text = "Chart Properties";
			Size = new Size(520, 560);
			tabs.Dock = DockStyle.Fill;
			Controls.Add(tabs);
			Button ok = new Button();
			ok.Text = "OK";
			ok.Dock = DockStyle.Bottom;
			ok.DialogResult = DialogResult.OK;
			Controls.Add(ok);
			AcceptButton = ok;
		}

		public void AddPage(TabPage page)
		{
			tabs.TabPages.Add(page);
		}

		public void SetStartPage(TabPage page)
		{
			if (tabs.TabPages.Contains(page))
				tabs.SelectedTab = page;
		}
	}

	/// <summary>A property page that shows one object of the chart in a PropertyGrid.</summary>
	public abstract class PropertyGridPage : TabPage, IPropertyPage
	{
		protected Chart chart;
		protected IxsaVexPropertySheet sheet;
		protected PropertyGrid grid = new PropertyGrid();

		protected PropertyGridPage(string title)
		{
			Text = title;
			grid.Dock = DockStyle.Fill;
			grid.PropertyValueChanged += new PropertyValueChangedEventHandler(ValueChanged);
			Controls.Add(grid);
		}

		private void ValueChanged(object sender, PropertyValueChangedEventArgs e)
		{
			if (chart != null)
				chart.RecalcLayout();
		}

		protected abstract object GetEditedObject();

		public void InitPage(Chart c, IxsaVexPropertySheet sheet)
		{
			chart = c;
			this.sheet = sheet;
			UpdatePage();
		}

		public virtual void UpdatePage()
		{
			grid.SelectedObject = chart == null ? null : GetEditedObject();
		}
	}

	public class SeriesPage : PropertyGridPage
	{
		public SeriesPage() : base("Series") { }
		protected override object GetEditedObject() { return chart.SeriesDrawingList.Count > 0 ? (object)chart.GetSeriesDrawing(0) : chart.SeriesDefaults; }
	}

	public class AxisPage : PropertyGridPage
	{
		public AxisPage() : base("Axis") { }
		protected override object GetEditedObject() { return chart.Grid; }
	}

	public class LegendPage : PropertyGridPage
	{
		public LegendPage() : base("Legend") { }
		protected override object GetEditedObject() { return chart.Legend; }
	}

	public class TitlePage : PropertyGridPage
	{
		public TitlePage() : base("Title") { }
		protected override object GetEditedObject() { return chart.ChartTitle; }
	}

	public class GalleryPage : PropertyGridPage
	{
		public GalleryPage() : base("Gallery") { }
		protected override object GetEditedObject() { return new ChartTypeHolder(chart); }
	}

	public class ThreeDPage : PropertyGridPage
	{
		public ThreeDPage() : base("3D") { }
		protected override object GetEditedObject() { return chart.Grid.Cage; }
	}

	public class SystemPage : PropertyGridPage
	{
		public SystemPage() : base("System") { }
		protected override object GetEditedObject() { return chart; }
	}

	public class AnnotationPage : PropertyGridPage
	{
		public AnnotationPage() : base("Annotations") { }
		protected override object GetEditedObject() { return chart.AnnotationList.Count > 0 ? chart.AnnotationList[0] : null; }
	}

	public class QuickLayoutPage : PropertyGridPage
	{
		public QuickLayoutPage() : base("Quick Layout") { }
		protected override object GetEditedObject() { return new QuickLayoutHolder(chart); }
	}

	public class AboutPage : PropertyGridPage
	{
		public AboutPage() : base("About") { }
		protected override object GetEditedObject() { return typeof(Chart).Assembly.GetName(); }
	}

	/// <summary>Shows a chart's type as one property.</summary>
	public class ChartTypeHolder
	{
		private Chart chart;
		public ChartTypeHolder(Chart chart) { this.chart = chart; }
		public ChartType ChartType { get { return chart.ChartType; } set { chart.ChartType = value; } }
	}

	/// <summary>Applies a quick layout to a chart as one property.</summary>
	public class QuickLayoutHolder
	{
		private Chart chart;
		private QuickLayoutType layout = QuickLayoutType.None;
		public QuickLayoutHolder(Chart chart) { this.chart = chart; }
		public QuickLayoutType QuickLayout { get { return layout; } set { layout = value; chart.QuickLayout(value); } }
	}
}

namespace SolvoTro.IxsaVex.Designer
{
	/// <summary>A modal dialog that edits an object of a chart in a PropertyGrid, with OK and Cancel; Cancel
	/// puts the chart back as it was (through its XML).</summary>
	public class ChartObjectDialog : Form
	{
		protected Chart chart;
		protected PropertyGrid grid = new PropertyGrid();
		private byte[] saved;

		public ChartObjectDialog(Chart chart, string title, object edited)
		{
			this.chart = chart;
			Text = title;
			Size = new Size(480, 520);
			grid.Dock = DockStyle.Fill;
			grid.SelectedObject = edited;
			Controls.Add(grid);
			Panel buttons = new Panel();
			buttons.Dock = DockStyle.Bottom;
			buttons.Height = 32;
			Button ok = new Button();
			ok.Text = "OK";
			ok.DialogResult = DialogResult.OK;
			ok.Location = new Point(Width - 190, 4);
			Button cancel = new Button();
			cancel.Text = "Cancel";
			cancel.DialogResult = DialogResult.Cancel;
			cancel.Location = new Point(Width - 100, 4);
			buttons.Controls.Add(ok);
			buttons.Controls.Add(cancel);
			Controls.Add(buttons);
			AcceptButton = ok;
			CancelButton = cancel;
			System.IO.MemoryStream stream = new System.IO.MemoryStream();
			chart.WriteChartProperties(stream, Chart.GetAllChartPropertyFlags());
			saved = stream.ToArray();
		}

		protected override void OnClosed(EventArgs e)
		{
			if (DialogResult != DialogResult.OK)
			{
				TemplateFlags flags = Chart.GetAllChartPropertyFlags();
				flags.ClearAnnotations = true;
				chart.ReadChartProperties(new System.IO.MemoryStream(saved), flags);
			}
			else
				chart.RecalcLayout();
			base.OnClosed(e);
		}
	}

	/// <summary>Edits where the grid, legend and title sit (and applies quick layouts).</summary>
	public class ChartLayoutDesigner : ChartObjectDialog
	{
		public ChartLayoutDesigner(Chart chart) : base(chart, "Chart Layout", new QuickLayoutHolder(chart)) { }
	}

	/// <summary>Picks the chart type a chart starts with.</summary>
	public class ChartStartupDesigner : ChartObjectDialog
	{
		public ChartStartupDesigner(Chart chart) : base(chart, "Chart Type", new ChartTypeHolder(chart)) { }
	}

	/// <summary>Edits the chart's look: background, border, series defaults.</summary>
	public class ChartStyleDesigner : ChartObjectDialog
	{
		public ChartStyleDesigner(Chart chart) : base(chart, "Chart Style", chart.SeriesDefaults) { }
	}

	/// <summary>Loads a template file into the chart, or saves the chart as one.</summary>
	public class ChartTemplateSelector : ChartObjectDialog
	{
		public ChartTemplateSelector(Chart chart)
			: base(chart, "Chart Templates", chart.TemplateLoad)
		{
			Button load = new Button();
			load.Text = "Load...";
			load.Dock = DockStyle.Top;
			load.Click += new EventHandler(LoadClicked);
			Button save = new Button();
			save.Text = "Save...";
			save.Dock = DockStyle.Top;
			save.Click += new EventHandler(SaveClicked);
			Controls.Add(save);
			Controls.Add(load);
		}

		private void LoadClicked(object sender, EventArgs e)
		{
			using (OpenFileDialog dlg = new OpenFileDialog())
			{
				dlg.Filter = "Chart templates (*.xml)|*.xml|All files (*.*)|*.*";
				if (dlg.ShowDialog(this) == DialogResult.OK)
					chart.ReadTemplate(dlg.FileName, new TemplateFlags());
			}
		}

		private void SaveClicked(object sender, EventArgs e)
		{
			using (SaveFileDialog dlg = new SaveFileDialog())
			{
				dlg.Filter = "Chart templates (*.xml)|*.xml";
				if (dlg.ShowDialog(this) == DialogResult.OK)
				{
					chart.WriteTemplate(dlg.FileName, new TemplateFlags());
					SetTemplateDirectory(System.IO.Path.GetDirectoryName(dlg.FileName));
				}
			}
		}

		/// <summary>Records the folder of the templates where the wizard lists them from (its template drop-down).</summary>
		public static void SetTemplateDirectory(string directory)
		{
			try
			{
				using (Microsoft.Win32.RegistryKey key = Microsoft.Win32.Registry.LocalMachine.CreateSubKey(GlobalConstants.RegistryHKLMProductName + @"Designers\ChartTemplateSelector\"))
					key.SetValue("templateDirectory", directory);
			}
			catch (Exception ex)
			{
				MessageBox.Show(ex.Message);
			}
		}
	}
}

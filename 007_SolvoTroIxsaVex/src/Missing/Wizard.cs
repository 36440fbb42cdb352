// The chart wizard's missing controls and halves, in their plainest working form: the wizard's base form,
// the panels, track bar, colour picker and drop-downs, the per-element style editors (text format,
// background, border) picked by key, the template dialog, the data-grid column styles, and the fields and
// constructor of the data dialog. The wizard's own layout (its designer code) is not part of this.
using System;
using System.Collections;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Resources;
using System.Windows.Forms;
using Microsoft.Win32;
using SolvoTro.IxsaVex.Charting;
using SolvoTro.IxsaVex.SeriesData;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>Edits a text painter in a modal PropertyGrid.</summary>
	public class TextFormatDlg : Form
	{
		public TextFormatDlg(TextPainter textPainter)
		{
			Text = "Text Format";
			Size = new Size(400, 480);
			PropertyGrid grid = new PropertyGrid();
			grid.Dock = DockStyle.Fill;
			grid.SelectedObject = textPainter;
			Controls.Add(grid);
			Button ok = new Button();
			ok.Text = "OK";
			ok.Dock = DockStyle.Bottom;
			ok.DialogResult = DialogResult.OK;
			Controls.Add(ok);
			AcceptButton = ok;
		}
	}
}

namespace SolvoTro.IxsaVex.Charting.Designer
{
	public class GSPanel : Panel { }
	public class GSPanelLarge : Panel { }
	public class GSSubTabPanel : Panel { }
	/// <summary>A track bar whose Value keeps to its range, as the chart's values may lie outside it. Mono's
	/// track bar raises Scroll when its window is made; the wizard's handlers expect it only from the user.</summary>
	public class GSTrackBar : TrackBar
	{
		private bool creatingHandle;

		protected override void OnHandleCreated(EventArgs e)
		{
			creatingHandle = true;
			try { base.OnHandleCreated(e); }
			finally { creatingHandle = false; }
		}

		protected override void OnScroll(EventArgs e)
		{
			if (!creatingHandle)
				base.OnScroll(e);
		}

		public new int Value
		{
			get { return base.Value; }
			set { base.Value = Math.Max(Minimum, Math.Min(Maximum, value)); }
		}
	}

	/// <summary>A colour swatch; a click opens the colour dialog and raises ColorChanged.</summary>
	public class ColorPicker : UserControl
	{
		private Color propColor = Color.Black;

		public event EventHandler ColorChanged;

		public ColorPicker()
		{
			Size = new Size(60, 20);
			BorderStyle = BorderStyle.FixedSingle;
			BackColor = propColor;
		}

		public Color Color
		{
			get { return propColor; }
			set
			{
				if (propColor == value)
					return;
				propColor = value;
				BackColor = value;
				if (ColorChanged != null)
					ColorChanged(this, EventArgs.Empty);
			}
		}

		protected override void OnClick(EventArgs e)
		{
			base.OnClick(e);
			using (ColorDialog dlg = new ColorDialog())
			{
				dlg.Color = propColor;
				if (dlg.ShowDialog(this) == DialogResult.OK)
					Color = dlg.Color;
			}
		}
	}

	/// <summary>A drop-down of the chart types.</summary>
	public class ChartTypeDropDown : ComboBox
	{
		public ChartTypeDropDown()
		{
			DropDownStyle = ComboBoxStyle.DropDownList;
			foreach (string name in Enum.GetNames(typeof(ChartType)))
				Items.Add(name);
		}

		public ChartType SelectedChartType
		{
			get { return SelectedItem == null ? ChartType.Line2D : (ChartType)Enum.Parse(typeof(ChartType), (string)SelectedItem); }
			set { SelectedItem = Enum.GetName(typeof(ChartType), value); }
		}
	}

	/// <summary>A drop-down of the quick layouts.</summary>
	public class QuickLayoutTypeDropDown : ComboBox
	{
		public QuickLayoutTypeDropDown()
		{
			DropDownStyle = ComboBoxStyle.DropDownList;
			foreach (string name in Enum.GetNames(typeof(QuickLayoutType)))
				Items.Add(name);
		}

		public QuickLayoutType SelectedQuickLayoutType
		{
			get { return SelectedItem == null ? QuickLayoutType.None : (QuickLayoutType)Enum.Parse(typeof(QuickLayoutType), (string)SelectedItem); }
			set { SelectedItem = Enum.GetName(typeof(QuickLayoutType), value); }
		}
	}

	/// <summary>A data-grid text column that reports each edit.</summary>
	public class DataGridTextBoxColumnStyle : DataGridTextBoxColumn
	{
		public delegate void TextValueChangedHandler(object sender, TextChangedEventArgs e);

		public event TextValueChangedHandler TextValueChangedEvent;

		public DataGridTextBoxColumnStyle()
		{
			TextBox.TextChanged += new EventHandler(EditTextChanged);
		}

		private void EditTextChanged(object sender, EventArgs e)
		{
			if (TextValueChangedEvent != null)
			{
				TextChangedEventArgs args = new TextChangedEventArgs();
				args.Text = TextBox.Text;
				TextValueChangedEvent(this, args);
			}
		}
	}

	/// <summary>The same column for labels, which need not be numbers.</summary>
	public class DataGridNonNumericTextBoxColumnStyle : DataGridTextBoxColumnStyle
	{
	}

	/// <summary>A data-grid column of colour names; a click on a cell picks a colour and reports it.</summary>
	public class DataGridColorPickerColumn : DataGridTextBoxColumn
	{
		public delegate void ColorValueChangedHandler(object sender, ColorChangedEventArgs e);

		public event ColorValueChangedHandler ColorValueChangedEvent;

		protected override void Edit(CurrencyManager source, int rowNum, Rectangle bounds, bool readOnly, string displayText, bool cellIsVisible)
		{
			// The grid also calls Edit when a cell only becomes current; the dialog opens on a click.
			if (Control.MouseButtons != MouseButtons.Left)
				return;
			using (ColorDialog dlg = new ColorDialog())
			{
				if (dlg.ShowDialog() == DialogResult.OK && ColorValueChangedEvent != null)
					ColorValueChangedEvent(this, new ColorChangedEventArgs(rowNum, dlg.Color));
			}
		}
	}
}

namespace SolvoTro.IxsaVex.Designer
{
	/// <summary>The base of the wizard: a form on a chart that keeps its window position in the registry
	/// section the wizard names.</summary>
	public class WizardBaseChartDesigner : Form
	{
		private Chart propChart;

		public WizardBaseChartDesigner()
		{
		}

		public WizardBaseChartDesigner(Chart chart)
		{
			propChart = chart;
		}

		[Browsable(false)]
		public Chart Chart { get { return propChart; } set { propChart = value; } }

		protected virtual string GetRegistrySectionName()
		{
			return GetType().Name;
		}

		private string RegistryPath
		{
			get { return Charting.GlobalConstants.RegistryHKLMProductName + "Designers\\" + GetRegistrySectionName(); }
		}

		protected override void OnLoad(EventArgs e)
		{
			try
			{
				using (RegistryKey key = Registry.CurrentUser.OpenSubKey(RegistryPath))
				{
					if (key != null && key.GetValue("Left") != null)
					{
						StartPosition = FormStartPosition.Manual;
						Location = new Point((int)key.GetValue("Left"), (int)key.GetValue("Top"));
					}
				}
			}
			catch (Exception)
			{
			}
			base.OnLoad(e);
		}

		protected override void OnClosed(EventArgs e)
		{
			try
			{
				using (RegistryKey key = Registry.CurrentUser.CreateSubKey(RegistryPath))
				{
					key.SetValue("Left", Location.X);
					key.SetValue("Top", Location.Y);
				}
			}
			catch (Exception)
			{
			}
			base.OnClosed(e);
		}
	}

	public partial class VBChartWizard
	{
		/// <summary>The wizard run as an application, on a chart of its own.</summary>
		public VBChartWizard()
			: this(new Chart())
		{
		}

		/// <summary>A wizard on the chart; Finish writes its preview chart back to it.</summary>
		public VBChartWizard(Chart chart)
			: base(chart)
		{
			InitializeComponent();
			InitializeResourceValues();
			paletteColorList = new ColorList();
		}
	}
}

namespace SolvoTro.IxsaVex.Designer.Wizard
{
	/// <summary>The chart object a style editor works on, picked by the wizard's key.</summary>
	internal sealed class WizardKeys
	{
		private WizardKeys() { }

		public static Annotation GetAnnotation(Chart chart, int index)
		{
			return index >= 0 && index < chart.AnnotationList.Count ? (Annotation)chart.AnnotationList[index] : null;
		}

		public static TextPainter GetTextPainter(string key, Chart chart, int annotationIndex)
		{
			switch (key)
			{
				case "XAxisTextFormat": return chart.Grid.AxisX.LabelProperties;
				case "YAxisTextFormat": return chart.Grid.AxisY.LabelProperties;
				case "ZAxisTextFormat": return chart.Grid.Axis3DZ.LabelProperties;
				case "AngularAxisTextFormat": return chart.Grid.AxisAngular.LabelProperties;
				case "RadarAxisTextFormat": return chart.Grid.AxisRadar.LabelProperties;
				case "RadialAxisTextFormat": return chart.Grid.AxisRadial.LabelProperties;
				case "LegendTextFormat": return chart.Legend.TextFormat;
				case "ChartTitle": return chart.ChartTitle.TextFormat;
				case "BottomTitle": return chart.GetGridBottomTitle() == null ? null : chart.GetGridBottomTitle().TextFormat;
				case "LeftTitle": return chart.GetGridLeftTitle() == null ? null : chart.GetGridLeftTitle().TextFormat;
				case "AnnotationsTextFormat": Annotation a = GetAnnotation(chart, annotationIndex); return a == null ? null : a.TextFormat;
				default: return null;
			}
		}

		public static Background GetBackground(string key, Chart chart, int annotationIndex)
		{
			switch (key)
			{
				case "PageBackground": return chart.Background;
				case "GridBackground": return chart.Grid.Background;
				case "AxisBackground": return chart.Grid.AxisBackground;
				case "LegendBackground": return chart.Legend.Background;
				case "TitleBackground": return chart.ChartTitle.Background;
				case "AnnotationsBackground": Annotation a = GetAnnotation(chart, annotationIndex); return a == null ? null : a.Background;
				default: return null;
			}
		}

		public static Border GetBorder(string key, Chart chart, int annotationIndex)
		{
			switch (key)
			{
				case "PageBorder": return chart.Border;
				case "GridBorder": return chart.Grid.Border;
				case "LegendBorder": return chart.Legend.Border;
				case "TitleBorder": return chart.ChartTitle.Border;
				case "AnnotationsBorder": Annotation a = GetAnnotation(chart, annotationIndex); return a == null ? null : a.Border;
				default: return null;
			}
		}
	}

	/// <summary>Edits the text painter the key names in a PropertyGrid.</summary>
	public class TextFormatStyle : UserControl
	{
		private PropertyGrid grid = new PropertyGrid();
		private int propAnnotationIndex;

		public TextFormatStyle()
		{
			Size = new Size(300, 340);
			grid.Dock = DockStyle.Fill;
			Controls.Add(grid);
		}

		public int AnnotationIndex { get { return propAnnotationIndex; } set { propAnnotationIndex = value; } }

		public void SetControlProperties(string key, Chart chart)
		{
			grid.SelectedObject = WizardKeys.GetTextPainter(key, chart, propAnnotationIndex);
		}
	}

	/// <summary>Edits the background the key names in a PropertyGrid.</summary>
	public class BackgroundStyle : UserControl
	{
		private PropertyGrid grid = new PropertyGrid();
		private int propAnnotationIndex;

		public BackgroundStyle()
		{
			Size = new Size(300, 340);
			grid.Dock = DockStyle.Fill;
			Controls.Add(grid);
		}

		public int AnnotationIndex { get { return propAnnotationIndex; } set { propAnnotationIndex = value; } }

		public void SetControlProperties(string key, Chart chart)
		{
			grid.SelectedObject = WizardKeys.GetBackground(key, chart, propAnnotationIndex);
		}
	}

	internal partial class WizardBorderStyle
	{
		private Chart gsChartWin;
		private string borderKey = "";
		private int propAnnotationIndex;
		private ResourceManager resourceManager = new ResourceManager("GSWizardResource", System.Reflection.Assembly.GetExecutingAssembly());
		private SolvoTro.IxsaVex.Charting.Designer.GSTrackBar sliderGradientShadowDistance = new SolvoTro.IxsaVex.Charting.Designer.GSTrackBar();
		private SolvoTro.IxsaVex.Charting.Designer.GSTrackBar sliderRaisedLoweredEdge = new SolvoTro.IxsaVex.Charting.Designer.GSTrackBar();
		private SolvoTro.IxsaVex.Charting.Designer.GSTrackBar sliderRaisedLoweredTransparency = new SolvoTro.IxsaVex.Charting.Designer.GSTrackBar();
		private SolvoTro.IxsaVex.Charting.Designer.GSTrackBar sliderFadedEdgeDistance = new SolvoTro.IxsaVex.Charting.Designer.GSTrackBar();
		private TextBox txtGradientShadowDistance = new TextBox();
		private TextBox txtRaisedLoweredEdge = new TextBox();
		private TextBox txtRaisedLoweredTransparency = new TextBox();
		private TextBox txtFadedEdgeDistance = new TextBox();
		private SolvoTro.IxsaVex.Charting.Designer.ColorPicker colorPickerGradientDropShadow = new SolvoTro.IxsaVex.Charting.Designer.ColorPicker();
		private SolvoTro.IxsaVex.Charting.Designer.ColorPicker colorPickerRaisedLoweredColor = new SolvoTro.IxsaVex.Charting.Designer.ColorPicker();
		private SolvoTro.IxsaVex.Charting.Designer.ColorPicker colorPickerFadedEdgeColor = new SolvoTro.IxsaVex.Charting.Designer.ColorPicker();

		public WizardBorderStyle()
		{
			sliderGradientShadowDistance.Maximum = 30;
			sliderRaisedLoweredEdge.Maximum = 30;
			sliderRaisedLoweredTransparency.Maximum = 100;
			sliderFadedEdgeDistance.Maximum = 40;
			FlowLayoutPanel panel = new FlowLayoutPanel();
			panel.Dock = DockStyle.Fill;
			panel.Controls.AddRange(new Control[] {
				colorPickerGradientDropShadow, sliderGradientShadowDistance, txtGradientShadowDistance,
				colorPickerRaisedLoweredColor, sliderRaisedLoweredEdge, txtRaisedLoweredEdge, sliderRaisedLoweredTransparency, txtRaisedLoweredTransparency,
				colorPickerFadedEdgeColor, sliderFadedEdgeDistance, txtFadedEdgeDistance });
			Controls.Add(panel);
		}

		public int AnnotationIndex { get { return propAnnotationIndex; } set { propAnnotationIndex = value; } }

		/// <summary>The border the key names.</summary>
		private Border SelectBorderStyle()
		{
			return WizardKeys.GetBorder(borderKey, gsChartWin, propAnnotationIndex);
		}

		/// <summary>Shows the border the key names in the controls.</summary>
		public void SetControlProperties(string key, Chart chart)
		{
			borderKey = key;
			gsChartWin = chart;
			Border border = SelectBorderStyle();
			if (border == null)
				return;
			colorPickerGradientDropShadow.Color = border.GradientDropShadowColor;
			sliderGradientShadowDistance.Value = Math.Min(sliderGradientShadowDistance.Maximum, Math.Max(0, border.GradientShadowDistance));
			txtGradientShadowDistance.Text = border.GradientShadowDistance.ToString();
			colorPickerRaisedLoweredColor.Color = border.RaisedLoweredColor;
			sliderRaisedLoweredEdge.Value = Math.Min(sliderRaisedLoweredEdge.Maximum, Math.Max(0, border.RaisedLoweredEdgeAmount));
			txtRaisedLoweredEdge.Text = border.RaisedLoweredEdgeAmount.ToString();
			sliderRaisedLoweredTransparency.Value = Math.Min(100, Math.Max(0, border.RaisedLoweredTransparency));
			txtRaisedLoweredTransparency.Text = border.RaisedLoweredTransparency.ToString();
			colorPickerFadedEdgeColor.Color = border.FadedEdgeColor;
			sliderFadedEdgeDistance.Value = Math.Min(sliderFadedEdgeDistance.Maximum, Math.Max(0, border.FadedEdgeDistance));
			txtFadedEdgeDistance.Text = border.FadedEdgeDistance.ToString();
		}
	}

	/// <summary>Saves the chart as a template file or loads one into it.</summary>
	public class SaveOpenTemplateDialog : Form
	{
		private Chart chart;
		private DialogResult saveResult = DialogResult.None;
		private DialogResult loadResult = DialogResult.None;

		public SaveOpenTemplateDialog(Chart chart)
		{
			this.chart = chart;
			Text = "Templates";
			Size = new Size(300, 120);
			Button save = new Button();
			save.Text = "Save template...";
			save.Dock = DockStyle.Top;
			save.Click += new EventHandler(SaveClicked);
			Button load = new Button();
			load.Text = "Load template...";
			load.Dock = DockStyle.Top;
			load.Click += new EventHandler(LoadClicked);
			Controls.Add(load);
			Controls.Add(save);
		}

		public DialogResult SaveDialogResult { get { return saveResult; } }

		public DialogResult LoadDialogResult { get { return loadResult; } }

		private void SaveClicked(object sender, EventArgs e)
		{
			using (SaveFileDialog dlg = new SaveFileDialog())
			{
				dlg.Filter = "Chart templates (*.xml)|*.xml";
				saveResult = dlg.ShowDialog(this);
				if (saveResult == DialogResult.OK)
					chart.WriteTemplate(dlg.FileName, new TemplateFlags());
			}
			DialogResult = saveResult;
		}

		private void LoadClicked(object sender, EventArgs e)
		{
			using (OpenFileDialog dlg = new OpenFileDialog())
			{
				dlg.Filter = "Chart templates (*.xml)|*.xml|All files (*.*)|*.*";
				loadResult = dlg.ShowDialog(this);
				if (loadResult == DialogResult.OK)
					chart.ReadTemplate(dlg.FileName, new TemplateFlags());
			}
			DialogResult = loadResult;
		}
	}

	internal partial class DataDialog
	{
		private Chart parentChart;
		private Chart gsWinChart;
		private Chart gsCustomWinChart;
		private SeriesDrawing selectedSeriesDrawing;
		private DataTable datatable = new DataTable("CustomData");
		private DataTable datatableXAxisLabels = new DataTable("CustomXLabels");
		private DataSet datasetLabels = new DataSet();
		private ResourceManager resourceManager = new ResourceManager("GSWizardResource", System.Reflection.Assembly.GetExecutingAssembly());
		private ToolTip toolTip = new ToolTip();
		private ArrayList _arrMarkersOn = new ArrayList();
		private ArrayList _arrSymbolsOn = new ArrayList();
		private bool isLoading, isPageLoad, isBindingTrue, isApplyClicked, isShownCustomWarningMsg;
		private bool propIsModified, propIsCustomValue, propIsWizardAsApplication;
		private string propConnectionString = "";

		private DataGrid dgCustomData = new DataGrid();
		private DataGrid dgCustomColumnLabel = new DataGrid();
		private ListBox lbChartSeries = new ListBox();
		private RadioButton radioDataConnection = new RadioButton();
		private RadioButton radioCustomData = new RadioButton();
		private Panel panelDataConnection = new Panel();
		private Panel panelCustomData = new Panel();
		private TextBox txtConnectionString = new TextBox();
		private TextBox txtQueryStatement = new TextBox();
		private ComboBox cboXValue = new ComboBox(), cboYValue = new ComboBox(), cboZValue = new ComboBox();
		private ComboBox cboHighValue = new ComboBox(), cboLowValue = new ComboBox(), cboOpenValue = new ComboBox(), cboCloseValue = new ComboBox();
		private ComboBox cboAngleValue = new ComboBox(), cboRadiusValue = new ComboBox(), cboXAxisLabels = new ComboBox();
		private Label labelXValue = new Label(), labelYValue = new Label(), lblZValue = new Label();
		private Label lblHighValue = new Label(), lblLowValue = new Label(), lblOpenValue = new Label(), lblCloseValue = new Label();
		private Label lblAngleValue = new Label(), lblRadiusValue = new Label(), lblChartSeries = new Label();
		private Label lblConnectionString = new Label(), lblQueryStatement = new Label(), lblCustomData = new Label();
		private Button btnApply = new Button(), btnFinish = new Button(), btnCancel = new Button(), btnHelp = new Button();
		private Button btnSeriesAdd = new Button(), btnSeriesDelete = new Button(), btnTestConnection = new Button();

		/// <summary>The data dialog on the wizard's chart: the series are edited on it directly.</summary>
		public DataDialog(Chart chart)
		{
			parentChart = chart;
			gsWinChart = chart;
			gsCustomWinChart = chart;
			Text = "Chart Data";
			Size = new Size(640, 480);
			radioDataConnection.Text = "Data connection";
			radioCustomData.Text = "Custom data";
			btnApply.Text = "Apply";
			btnFinish.Text = "Finish";
			btnCancel.Text = "Cancel";
			btnHelp.Text = "Help";
			btnSeriesAdd.Text = "Add";
			btnSeriesDelete.Text = "Delete";
			btnTestConnection.Text = "Test";
			btnApply.Click += new EventHandler(btnApply_Click);
			btnFinish.Click += new EventHandler(btnFinish_Click);
			btnCancel.Click += new EventHandler(btnCancel_Click);
			btnHelp.Click += new EventHandler(btnHelp_Click);
			btnSeriesAdd.Click += new EventHandler(btnSeriesAdd_Click);
			btnSeriesDelete.Click += new EventHandler(btnSeriesDelete_Click);
			btnTestConnection.Click += new EventHandler(btnTestConnection_Click);
			radioDataConnection.CheckedChanged += new EventHandler(radioDataConnection_CheckedChanged);
			cboXValue.SelectedIndexChanged += new EventHandler(cboXValue_SelectedIndexChanged);
			cboYValue.SelectedIndexChanged += new EventHandler(cboYValue_SelectedIndexChanged);
			cboZValue.SelectedIndexChanged += new EventHandler(cboZValue_SelectedIndexChanged);
			cboHighValue.SelectedIndexChanged += new EventHandler(cboHighValue_SelectedIndexChanged);
			cboLowValue.SelectedIndexChanged += new EventHandler(cboLowValue_SelectedIndexChanged);
			cboOpenValue.SelectedIndexChanged += new EventHandler(cboOpenValue_SelectedIndexChanged);
			cboCloseValue.SelectedIndexChanged += new EventHandler(cboCloseValue_SelectedIndexChanged);
			cboAngleValue.SelectedIndexChanged += new EventHandler(cboAngleValue_SelectedIndexChanged);
			cboRadiusValue.SelectedIndexChanged += new EventHandler(cboRadiusValue_SelectedIndexChanged);
			cboXAxisLabels.SelectedIndexChanged += new EventHandler(cboXAxisLabels_SelectedIndexChanged);
			txtConnectionString.Leave += new EventHandler(txtConnectionString_Leave);
			txtQueryStatement.Leave += new EventHandler(txtQueryStatement_Leave);
			lbChartSeries.SelectedIndexChanged += new EventHandler(lbChartSeries_SelectedIndexChanged);
			FlowLayoutPanel layout = new FlowLayoutPanel();
			layout.Dock = DockStyle.Fill;
			panelDataConnection.AutoSize = true;
			panelCustomData.AutoSize = true;
			panelDataConnection.Controls.AddRange(new Control[] { lblConnectionString, txtConnectionString, lblQueryStatement, txtQueryStatement, btnTestConnection });
			panelCustomData.Controls.AddRange(new Control[] { lblCustomData, dgCustomData, dgCustomColumnLabel });
			layout.Controls.AddRange(new Control[] {
				radioDataConnection, radioCustomData, panelDataConnection, panelCustomData, lblChartSeries, lbChartSeries, btnSeriesAdd, btnSeriesDelete,
				labelXValue, cboXValue, labelYValue, cboYValue, lblZValue, cboZValue, lblHighValue, cboHighValue, lblLowValue, cboLowValue,
				lblOpenValue, cboOpenValue, lblCloseValue, cboCloseValue, lblAngleValue, cboAngleValue, lblRadiusValue, cboRadiusValue, cboXAxisLabels,
				btnApply, btnFinish, btnCancel, btnHelp });
			Controls.Add(layout);
		}

		public bool IsModified { get { return propIsModified; } set { propIsModified = value; } }
		public bool IsCustomValue { get { return propIsCustomValue; } set { propIsCustomValue = value; } }
		public bool IsWizardAsApplication { get { return propIsWizardAsApplication; } set { propIsWizardAsApplication = value; } }
		public string ConnectionString { get { return propConnectionString; } set { propConnectionString = value == null ? "" : value; } }

		/// <summary>Binds the component of the selected series to the column chosen in the drop-down.</summary>
		private void BindComponent(ComboBox comboBox, SeriesComponent component)
		{
			if (selectedSeriesDrawing == null)
				return;
			Series series = selectedSeriesDrawing.GetSeries();
			if (comboBox.SelectedItem == null || comboBox.SelectedItem.ToString().Length == 0)
				series.RemoveComponent(component);
			else
				series.BindComponent(component, gsWinChart.OleDBConnect.OleDBDataProvider, comboBox.SelectedItem.ToString());
			gsWinChart.ReconcileDataAndRecalc();
		}

		/// <summary>The series drawing of the series selected in the list (the first when none is).</summary>
		private void SetSelectedSeriesDrawing()
		{
			int index = Math.Max(0, lbChartSeries.SelectedIndex);
			selectedSeriesDrawing = gsWinChart.GetSeriesDrawing(index);
		}

		/// <summary>Enables the drop-downs of the components the chart type reads.</summary>
		private void SetDataBindingAsPerChartType()
		{
			ChartType type = gsWinChart.ChartType;
			bool highLow = type == ChartType.HighLow2D || type == ChartType.CandleStick2D || type == ChartType.Range2D || type == ChartType.Gantt2D;
			bool polar = type == ChartType.Polar2D;
			cboHighValue.Enabled = cboLowValue.Enabled = highLow;
			cboOpenValue.Enabled = cboCloseValue.Enabled = type == ChartType.CandleStick2D || type == ChartType.HighLow2D;
			cboAngleValue.Enabled = cboRadiusValue.Enabled = polar || type == ChartType.Bubble2D;
			cboZValue.Enabled = type == ChartType.Bubble2D || type.ToString().EndsWith("3D");
			cboYValue.Enabled = !highLow && !polar;
		}

		/// <summary>Fills the drop-downs with the columns of the query.</summary>
		private void BindAxisDropDowns()
		{
			ArrayList columns = new ArrayList();
			columns.Add("");
			try
			{
				DataTable table = gsWinChart.OleDBConnect.OleDBDataProvider.GetDataTable();
				if (table != null)
					foreach (DataColumn column in table.Columns)
						columns.Add(column.ColumnName);
			}
			catch (Exception ex)
			{
				MessageBox.Show(ex.Message);
			}
			foreach (ComboBox combo in new ComboBox[] { cboXValue, cboYValue, cboZValue, cboHighValue, cboLowValue, cboOpenValue, cboCloseValue, cboAngleValue, cboRadiusValue, cboXAxisLabels })
			{
				combo.Items.Clear();
				combo.Items.AddRange(columns.ToArray());
			}
		}

		/// <summary>Stores the connection and query on the chart and reads the bound series again.</summary>
		private void SaveDataConnectionAndSeriesSettings()
		{
			parentChart.OleDBConnect.ConnectString = txtConnectionString.Text;
			parentChart.OleDBConnect.SelectString = txtQueryStatement.Text;
			ConnectionString = txtConnectionString.Text;
			parentChart.ReconcileDataAndRecalc();
		}
	}
}

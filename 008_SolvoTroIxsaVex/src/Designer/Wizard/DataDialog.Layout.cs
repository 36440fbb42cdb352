// The data dialog's missing half: its fields, constructor and layout, and the load that fills it from the
// chart. It offers two sources for the wizard's chart: a data connection (OleDb connection string and query,
// with a drop-down per series component) or custom data typed into a grid of twelve points per series and
// a row of twelve X labels, which a scratch chart holds until Apply or Finish copies it onto the chart.
using System;
using System.Collections;
using System.Data;
using System.Drawing;
using System.Resources;
using System.Windows.Forms;
using SolvoTro.IxsaVex.Charting;
using SolvoTro.IxsaVex.SeriesData;

namespace SolvoTro.IxsaVex.Designer.Wizard
{
	internal partial class DataDialog
	{
		/// <summary>
		/// Builds the wizard's data dialog on one chart, loads it from that chart, and writes
		/// connection settings and column bindings back to it. The constructor only builds and
		/// wires controls. The chart is first read in DataDialog_Load, which fills the custom grid
		/// and the connection panel and then shows the matching panel. After load, a drop-down
		/// choice goes through BindComponent to the series held in selectedSeriesDrawing.
		/// BindAxisDropDowns must fill the drop-downs with the query's columns before any choice
		/// can bind. SaveDataConnectionAndSeriesSettings stores the connection text and query, and
		/// OnClosed saves marker labels and symbols.
		/// </summary>
		private Chart parentChart;
		private Chart gsWinChart;
		private Chart gsCustomWinChart;
		private SeriesDrawing selectedSeriesDrawing;
		private DataTable datatable = new DataTable("CustomDataTable");
		private DataTable datatableXAxisLabels = new DataTable("datatableXAxisLabels");
		private DataSet datasetLabels = new DataSet();
		private ResourceManager resourceManager = new ResourceManager("GSWizardResource", System.Reflection.Assembly.GetExecutingAssembly());
		private ToolTip toolTip = new ToolTip();
		private ArrayList _arrMarkersOn = new ArrayList();
		private ArrayList _arrSymbolsOn = new ArrayList();
		/// <summary>
		/// isLoading and isPageLoad are true only while DataDialog_Load runs, including the
		/// selection changes it triggers itself.
		/// </summary>
		private bool isLoading, isPageLoad, isBindingTrue, isApplyClicked, isShownCustomWarningMsg;
		private bool propIsModified, propIsCustomValue, propIsWizardAsApplication;
		/// <summary>
		/// Never null, because the ConnectionString setter turns null into "". DataDialog_Load
		/// relies on this when it reads Length.
		/// </summary>
		private string propConnectionString = "";

		private RadioButton radioDataConnection = new RadioButton();
		private RadioButton radioCustomData = new RadioButton();
		private Panel panelDataConnection = new Panel();
		private Panel panelCustomData = new Panel();
		private Label lblConnectionString = new Label();
		private TextBox txtConnectionString = new TextBox();
		private Label lblQueryStatement = new Label();
		private TextBox txtQueryStatement = new TextBox();
		private Button btnTestConnection = new Button();
		private Label lblChartSeries = new Label();
		private ListBox lbChartSeries = new ListBox();
		private Button btnSeriesAdd = new Button();
		private Button btnSeriesDelete = new Button();
		private Label labelXValue = new Label(), labelYValue = new Label(), lblZValue = new Label();
		private Label lblHighValue = new Label(), lblLowValue = new Label(), lblOpenValue = new Label(), lblCloseValue = new Label();
		private Label lblAngleValue = new Label(), lblRadiusValue = new Label(), lblXAxisLabels = new Label();
		private ComboBox cboXValue = new ComboBox(), cboYValue = new ComboBox(), cboZValue = new ComboBox();
		private ComboBox cboHighValue = new ComboBox(), cboLowValue = new ComboBox(), cboOpenValue = new ComboBox(), cboCloseValue = new ComboBox();
		private ComboBox cboAngleValue = new ComboBox(), cboRadiusValue = new ComboBox(), cboXAxisLabels = new ComboBox();
		private Label lblCustomData = new Label();
		private DataGrid dgCustomData = new DataGrid();
		private Label lblCustomXLabels = new Label();
		private DataGrid dgCustomColumnLabel = new DataGrid();
		private Button btnRandomizeSeries = new Button();
		private Button btnClearSeriesData = new Button();
		private Button btnApply = new Button(), btnFinish = new Button(), btnCancel = new Button(), btnHelp = new Button();

		/// <summary>The data dialog on the wizard's chart. Custom data is edited on a scratch chart of its own.</summary>
		public DataDialog(Chart chart)
		{
			// Both fields refer to the same chart. Settings saved through parentChart and bindings
			// made through gsWinChart therefore reach one object.
			parentChart = chart;
			gsWinChart = chart;
			gsCustomWinChart = new Chart();
			// Only builds controls and subscribes handlers. The chart is not read until the Load
			// event.
			InitializeComponent();
		}

		public bool IsModified { get { return propIsModified; } set { propIsModified = value; } }
		public bool IsCustomValue { get { return propIsCustomValue; } set { propIsCustomValue = value; } }
		public bool IsWizardAsApplication { get { return propIsWizardAsApplication; } set { propIsWizardAsApplication = value; } }
		public string ConnectionString { get { return propConnectionString; } set { propConnectionString = value == null ? "" : value; } }

		private void InitializeComponent()
		{
			SuspendLayout();
			Text = "Chart Data";
			FormBorderStyle = FormBorderStyle.FixedDialog;
			StartPosition = FormStartPosition.CenterParent;
			MaximizeBox = false;
			MinimizeBox = false;
			ShowInTaskbar = false;
			ClientSize = new Size(640, 470);
			radioDataConnection.Text = "Data connection";
			radioDataConnection.SetBounds(12, 10, 150, 22);
			radioCustomData.Text = "Custom data";
			radioCustomData.SetBounds(170, 10, 150, 22);

			panelDataConnection.SetBounds(8, 38, 624, 384);
			lblConnectionString.Text = "Connection string";
			lblConnectionString.SetBounds(4, 6, 120, 18);
			txtConnectionString.SetBounds(128, 4, 400, 20);
			btnTestConnection.Text = "Test";
			btnTestConnection.SetBounds(536, 2, 80, 24);
			lblQueryStatement.Text = "Query";
			lblQueryStatement.SetBounds(4, 34, 120, 18);
			txtQueryStatement.Multiline = true;
			txtQueryStatement.SetBounds(128, 32, 488, 56);
			lblChartSeries.Text = "Series";
			lblChartSeries.SetBounds(4, 98, 120, 18);
			lbChartSeries.SetBounds(4, 118, 200, 220);
			btnSeriesAdd.Text = "Add";
			btnSeriesAdd.SetBounds(4, 344, 96, 26);
			btnSeriesDelete.Text = "Delete";
			btnSeriesDelete.SetBounds(108, 344, 96, 26);
			Label[] labels = { labelXValue, labelYValue, lblZValue, lblHighValue, lblLowValue, lblOpenValue, lblCloseValue, lblAngleValue, lblRadiusValue, lblXAxisLabels };
			ComboBox[] combos = { cboXValue, cboYValue, cboZValue, cboHighValue, cboLowValue, cboOpenValue, cboCloseValue, cboAngleValue, cboRadiusValue, cboXAxisLabels };
			string[] names = { "X value", "Y value", "Z value", "High value", "Low value", "Open value", "Close value", "Angle value", "Radius value", "X axis labels" };
			for (int i = 0; i < labels.Length; i++)
			{
				labels[i].Text = names[i];
				labels[i].SetBounds(220, 100 + i * 26, 110, 18);
				combos[i].DropDownStyle = ComboBoxStyle.DropDownList;
				combos[i].SetBounds(336, 98 + i * 26, 200, 21);
			}
			panelDataConnection.Controls.AddRange(new Control[] { lblConnectionString, txtConnectionString, btnTestConnection, lblQueryStatement, txtQueryStatement, lblChartSeries, lbChartSeries, btnSeriesAdd, btnSeriesDelete });
			panelDataConnection.Controls.AddRange(labels);
			panelDataConnection.Controls.AddRange(combos);

			panelCustomData.SetBounds(8, 38, 624, 384);
			lblCustomData.Text = "Data points (one row per series)";
			lblCustomData.SetBounds(4, 4, 300, 18);
			dgCustomData.SetBounds(4, 24, 616, 220);
			dgCustomData.CaptionVisible = false;
			lblCustomXLabels.Text = "X axis labels";
			lblCustomXLabels.SetBounds(4, 252, 300, 18);
			dgCustomColumnLabel.SetBounds(4, 272, 616, 60);
			dgCustomColumnLabel.CaptionVisible = false;
			btnRandomizeSeries.Text = "Randomize";
			btnRandomizeSeries.SetBounds(4, 344, 96, 26);
			btnClearSeriesData.Text = "Clear";
			btnClearSeriesData.SetBounds(108, 344, 96, 26);
			panelCustomData.Controls.AddRange(new Control[] { lblCustomData, dgCustomData, lblCustomXLabels, dgCustomColumnLabel, btnRandomizeSeries, btnClearSeriesData });

			btnHelp.Text = "Help";
			btnHelp.SetBounds(8, 432, 90, 28);
			btnApply.Text = "Apply";
			btnApply.SetBounds(344, 432, 90, 28);
			btnCancel.Text = "Cancel";
			btnCancel.SetBounds(442, 432, 90, 28);
			btnFinish.Text = "Finish";
			btnFinish.SetBounds(540, 432, 90, 28);
			Controls.AddRange(new Control[] { radioDataConnection, radioCustomData, panelDataConnection, panelCustomData, btnHelp, btnApply, btnCancel, btnFinish });

			Load += new EventHandler(DataDialog_Load);
			btnApply.Click += new EventHandler(btnApply_Click);
			btnFinish.Click += new EventHandler(btnFinish_Click);
			btnCancel.Click += new EventHandler(btnCancel_Click);
			btnHelp.Click += new EventHandler(btnHelp_Click);
			btnSeriesAdd.Click += new EventHandler(btnSeriesAdd_Click);
			btnSeriesDelete.Click += new EventHandler(btnSeriesDelete_Click);
			btnTestConnection.Click += new EventHandler(btnTestConnection_Click);
			btnRandomizeSeries.Click += new EventHandler(btnRandomizeSeries_Click);
			btnClearSeriesData.Click += new EventHandler(btnClearSeriesData_Click);
			radioDataConnection.CheckedChanged += new EventHandler(radioDataConnection_CheckedChanged);
			radioCustomData.CheckedChanged += new EventHandler(radioDataConnection_CheckedChanged);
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
			ResumeLayout(false);
		}

		/// <summary>Fills the dialog from the chart: the connection and its series, and the custom grid with
		/// a copy of the series' values; the source the wizard uses now is the one selected.</summary>
		private void DataDialog_Load(object sender, EventArgs e)
		{
			isLoading = true;
			isPageLoad = true;
			SetTooltips();
			LoadMarkersSymbols();
			LoadCustomSeries();
			// The custom grid is built in a fixed order: a blank table, then its style, then the
			// copied values.
			CreateBlankGrid();
			AddCustomGridStyle();
			FillCustomGrid();
			txtConnectionString.Text = gsWinChart.OleDBConnect.ConnectString;
			txtQueryStatement.Text = gsWinChart.OleDBConnect.SelectString;
			ConnectionString = txtConnectionString.Text;
			lbChartSeries.Items.Clear();
			// The list holds the SeriesDrawing objects themselves, so each item shows what that
			// object's ToString returns.
			for (int i = 0; i < gsWinChart.SeriesDrawingList.Count; i++)
				lbChartSeries.Items.Add(gsWinChart.GetSeriesDrawing(i));
			if (lbChartSeries.Items.Count > 0)
				lbChartSeries.SelectedIndex = 0;
			// Called directly because the list may be empty. In that case no selection change
			// fires, and index -1 is clamped to 0.
			SetSelectedSeriesDrawing();
			SetDataBindingAsPerChartType();
			// Custom data wins when it is flagged or when there is no connection. For example,
			// IsCustomValue false with an empty connect string still shows the custom panel.
			bool custom = IsCustomValue || ConnectionString.Length == 0;
			// Setting Checked raises the shared radio handler while isLoading is still true.
			radioCustomData.Checked = custom;
			radioDataConnection.Checked = !custom;
			panelCustomData.Visible = custom;
			panelDataConnection.Visible = !custom;
			isLoading = false;
			isPageLoad = false;
		}

		protected override void OnClosed(EventArgs e)
		{
			// the series the dialog rebuilt keep the marker labels and symbols they had
			if (parentChart != null)
				SaveMarkersSymbols();
			base.OnClosed(e);
		}

		/// <summary>Binds the component of the selected series to the column chosen in the drop-down.</summary>
		private void BindComponent(ComboBox comboBox, SeriesComponent component)
		{
			// With no selected series, a choice in a drop-down binds nothing.
			if (selectedSeriesDrawing == null)
				return;
			Series series = selectedSeriesDrawing.GetSeries();
			// The blank first entry that BindAxisDropDowns adds, or no selection, removes the
			// component instead of binding it.
			if (comboBox.SelectedItem == null || comboBox.SelectedItem.ToString().Length == 0)
				series.RemoveComponent(component);
			else
				series.BindComponent(component, gsWinChart.OleDBConnect.OleDBDataProvider, comboBox.SelectedItem.ToString());
			// Recalculates after every single change, so the chart reflects each drop-down as it
			// is chosen.
			gsWinChart.ReconcileDataAndRecalc();
		}

		/// <summary>The series drawing of the series selected in the list (the first when none is).</summary>
		private void SetSelectedSeriesDrawing()
		{
			// SelectedIndex is -1 when nothing is selected. Math.Max turns that into 0, the first
			// series.
			int index = Math.Max(0, lbChartSeries.SelectedIndex);
			selectedSeriesDrawing = gsWinChart.GetSeriesDrawing(index);
		}

		/// <summary>Enables the drop-downs of the components the chart type reads.</summary>
		private void SetDataBindingAsPerChartType()
		{
			ChartType type = gsWinChart.ChartType;
			// For example, CandleStick2D enables High, Low, Open and Close but disables Y. Gantt2D
			// and Range2D enable only High and Low. Bubble2D enables Angle, Radius, Z and Y.
			// Polar2D enables Angle and Radius and disables Y.
			bool highLow = type == ChartType.HighLow2D || type == ChartType.CandleStick2D || type == ChartType.Range2D || type == ChartType.Gantt2D;
			bool polar = type == ChartType.Polar2D;
			cboHighValue.Enabled = cboLowValue.Enabled = highLow;
			cboOpenValue.Enabled = cboCloseValue.Enabled = type == ChartType.CandleStick2D || type == ChartType.HighLow2D;
			cboAngleValue.Enabled = cboRadiusValue.Enabled = polar || type == ChartType.Bubble2D;
			// Three-dimensional types are found by the enum name ending in "3D".
			cboZValue.Enabled = type == ChartType.Bubble2D || type.ToString().EndsWith("3D");
			cboYValue.Enabled = !highLow && !polar;
		}

		/// <summary>Fills the drop-downs with the columns of the query.</summary>
		private void BindAxisDropDowns()
		{
			ArrayList columns = new ArrayList();
			// The leading "" gives every drop-down a blank choice, which BindComponent treats as
			// unbinding.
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
				// If reading the table fails, the message is shown and the drop-downs are still
				// refilled, holding only the blank entry.
				MessageBox.Show(ex.Message);
			}
			foreach (ComboBox combo in new ComboBox[] { cboXValue, cboYValue, cboZValue, cboHighValue, cboLowValue, cboOpenValue, cboCloseValue, cboAngleValue, cboRadiusValue, cboXAxisLabels })
			{
				combo.Items.Clear();
				combo.Items.AddRange(columns.ToArray());
			}
			// the drop-downs now hold the query's columns, so choosing the label column binds it
			isBindingTrue = true;
		}

		/// <summary>Stores the connection and query on the chart and reads the bound series again.</summary>
		private void SaveDataConnectionAndSeriesSettings()
		{
			// Writes through parentChart, which is the same chart gsWinChart reads in Load.
			parentChart.OleDBConnect.ConnectString = txtConnectionString.Text;
			parentChart.OleDBConnect.SelectString = txtQueryStatement.Text;
			ConnectionString = txtConnectionString.Text;
			// Recalculates so series bound to columns are read again under the new connection and
			// query.
			parentChart.ReconcileDataAndRecalc();
		}
	}
}

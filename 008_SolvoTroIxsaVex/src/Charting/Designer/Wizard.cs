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
	/// <summary>A row of the General page: a rounded white box (the art of the wizard's rows is missing).</summary>
	public class GSPanel : Panel
	{
		public GSPanel()
		{
			BackColor = Color.FromArgb(246, 249, 255);
		}

		protected override void OnPaint(PaintEventArgs e)
		{
			base.OnPaint(e);
			RoundedBox box = new RoundedBox();
			box.Rectangle = new Rectangle(0, 0, Width + 1, Height + 1);
			box.FillColor = BackColor;
			box.PaintBox(e);
		}
	}

	/// <summary>A row of a sub-page, drawn as the General page's rows.</summary>
	public class GSPanelLarge : GSPanel { }

	/// <summary>A sub-page: a rounded frame beside its vertical tabs.</summary>
	public class GSSubTabPanel : Panel
	{
		protected override void OnPaint(PaintEventArgs e)
		{
			base.OnPaint(e);
			RoundedBox box = new RoundedBox();
			box.Rectangle = new Rectangle(0, 0, Width + 1, Height + 1);
			box.FillColor = Color.Transparent;
			box.PaintBox(e);
		}
	}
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

		/// <summary>The colour and its name, as a drop-down shows its value.</summary>
		protected override void OnPaint(PaintEventArgs e)
		{
			base.OnPaint(e);
			using (SolidBrush text = new SolidBrush(propColor.GetBrightness() < 0.5f && propColor.A > 127 ? Color.White : Color.Black))
				e.Graphics.DrawString(propColor.IsNamedColor ? propColor.Name : propColor.R + "," + propColor.G + "," + propColor.B, Font, text, 2, 2);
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
			Items.AddRange(SolvoTro.IxsaVex.Designer.ChartTypeNames.GetFirstNames());
		}

		public ChartType SelectedChartType
		{
			get { return SelectedItem == null ? ChartType.Line2D : (ChartType)Enum.Parse(typeof(ChartType), (string)SelectedItem); }
			set { SelectedItem = SolvoTro.IxsaVex.Designer.ChartTypeNames.FirstName(value.ToString()); }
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
			TextBox.KeyPress += new KeyPressEventHandler(EditKeyPress);
		}

		/// <summary>False for a column of free text (labels); true for one of numbers.</summary>
		protected virtual bool IsNumeric { get { return true; } }

		/// <summary>A number column takes digits, signs and separators only.</summary>
		private void EditKeyPress(object sender, KeyPressEventArgs e)
		{
			if (IsNumeric && !char.IsControl(e.KeyChar) && !char.IsDigit(e.KeyChar) && "+-.,eE".IndexOf(e.KeyChar) < 0)
				e.Handled = true;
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
		protected override bool IsNumeric { get { return false; } }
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
	/// <summary>The chart types by their first declared names. Some values have a second name, and
	/// Enum.ToString may give either; the wizard tests chart types by the first.</summary>
	internal sealed class ChartTypeNames
	{
		private ChartTypeNames() { }

		public static string[] GetFirstNames()
		{
			ArrayList names = new ArrayList();
			ArrayList values = new ArrayList();
			foreach (System.Reflection.FieldInfo field in typeof(ChartType).GetFields(System.Reflection.BindingFlags.Public | System.Reflection.BindingFlags.Static))
			{
				object value = field.GetValue(null);
				if (!values.Contains(value))
				{
					values.Add(value);
					names.Add(field.Name);
				}
			}
			return (string[])names.ToArray(typeof(string));
		}

		/// <summary>The first declared name of the chart type a name (either name) stands for.</summary>
		public static string FirstName(string name)
		{
			if (name == null || !Enum.IsDefined(typeof(ChartType), name))
				return name;
			ChartType type = (ChartType)Enum.Parse(typeof(ChartType), name);
			foreach (string first in GetFirstNames())
				if ((ChartType)Enum.Parse(typeof(ChartType), first) == type)
					return first;
			return name;
		}
	}

	/// <summary>The base of the wizard: a form on a chart that keeps its window position in the registry
	/// section the wizard names, under HKLM as the wizard's other settings (Mono keeps it in files).</summary>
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
				using (RegistryKey key = Registry.LocalMachine.OpenSubKey(RegistryPath))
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
				using (RegistryKey key = Registry.LocalMachine.CreateSubKey(RegistryPath))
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

	internal partial class WizardBorderStyle
	{
		private Chart gsChartWin;
		private string borderKey = "";
		private int propAnnotationIndex;
		private ResourceManager resourceManager = new ResourceManager("GSWizardResource", System.Reflection.Assembly.GetExecutingAssembly());
		private Panel panelBorderTypeBody = new Panel();
		private Label lblGradientDropShadow = new Label(), lblGradientShadowDistance = new Label();
		private Label lblRaisedLoweredColor = new Label(), lblRaisedLoweredEdge = new Label(), lblRaisedLoweredTransparency = new Label();
		private Label lblFadedEdgeColor = new Label(), lblFadedEdgeDistance = new Label();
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
			InitializeComponent();
		}

		/// <summary>One row per border setting: its label, then its colour picker or its slider and text box,
		/// with the ranges the text handlers accept.</summary>
		private void InitializeComponent()
		{
			SuspendLayout();
			Size = new Size(300, 250);
			panelBorderTypeBody.SetBounds(4, 4, 292, 242);
			sliderGradientShadowDistance.SetRange(1, 30);
			sliderRaisedLoweredEdge.SetRange(1, 30);
			sliderRaisedLoweredTransparency.SetRange(0, 100);
			sliderFadedEdgeDistance.SetRange(1, 30);
			Control[][] rows = {
				new Control[] { lblGradientDropShadow, colorPickerGradientDropShadow },
				new Control[] { lblGradientShadowDistance, sliderGradientShadowDistance, txtGradientShadowDistance },
				new Control[] { lblRaisedLoweredColor, colorPickerRaisedLoweredColor },
				new Control[] { lblRaisedLoweredEdge, sliderRaisedLoweredEdge, txtRaisedLoweredEdge },
				new Control[] { lblRaisedLoweredTransparency, sliderRaisedLoweredTransparency, txtRaisedLoweredTransparency },
				new Control[] { lblFadedEdgeColor, colorPickerFadedEdgeColor },
				new Control[] { lblFadedEdgeDistance, sliderFadedEdgeDistance, txtFadedEdgeDistance } };
			string[] texts = { "Drop shadow colour", "Shadow distance", "Raised/lowered colour", "Edge amount", "Edge transparency", "Faded edge colour", "Faded edge distance" };
			for (int i = 0; i < rows.Length; i++)
			{
				int y = 10 + i * 32;
				rows[i][0].Text = texts[i];
				rows[i][0].SetBounds(6, y + 4, 124, 18);
				if (rows[i].Length == 2)
					rows[i][1].SetBounds(134, y + 2, 60, 20);
				else
				{
					((TrackBar)rows[i][1]).TickStyle = TickStyle.None;
					((TrackBar)rows[i][1]).AutoSize = false;
					rows[i][1].SetBounds(134, y, 100, 26);
					rows[i][2].SetBounds(238, y + 2, 44, 20);
				}
				panelBorderTypeBody.Controls.AddRange(rows[i]);
			}
			Controls.Add(panelBorderTypeBody);
			Paint += new PaintEventHandler(WizardBorderStyle_Paint);
			panelBorderTypeBody.Paint += new PaintEventHandler(panelBorderTypeBody_Paint);
			WireEvents(true);
			ResumeLayout(false);
		}

		/// <summary>The editing handlers, detached while the controls show a border.</summary>
		private void WireEvents(bool on)
		{
			EventHandler[] handlers = {
				new EventHandler(colorPickerGradientDropShadow_ColorChanged), new EventHandler(sliderGradientShadowDistance_Scroll), new EventHandler(txtGradientShadowDistance_TextChanged),
				new EventHandler(colorPickerRaisedLoweredColor_ColorChanged), new EventHandler(sliderRaisedLoweredEdge_Scroll), new EventHandler(txtRaisedLoweredEdge_TextChanged),
				new EventHandler(sliderRaisedLoweredTransparency_Scroll), new EventHandler(txtRaisedLoweredTransparency_TextChanged),
				new EventHandler(colorPickerFadedEdgeColor_ColorChanged), new EventHandler(sliderFadedEdgeDistance_Scroll), new EventHandler(txtFadedEdgeDistance_TextChanged) };
			if (on)
			{
				colorPickerGradientDropShadow.ColorChanged += handlers[0]; sliderGradientShadowDistance.Scroll += handlers[1]; txtGradientShadowDistance.TextChanged += handlers[2];
				colorPickerRaisedLoweredColor.ColorChanged += handlers[3]; sliderRaisedLoweredEdge.Scroll += handlers[4]; txtRaisedLoweredEdge.TextChanged += handlers[5];
				sliderRaisedLoweredTransparency.Scroll += handlers[6]; txtRaisedLoweredTransparency.TextChanged += handlers[7];
				colorPickerFadedEdgeColor.ColorChanged += handlers[8]; sliderFadedEdgeDistance.Scroll += handlers[9]; txtFadedEdgeDistance.TextChanged += handlers[10];
			}
			else
			{
				colorPickerGradientDropShadow.ColorChanged -= handlers[0]; sliderGradientShadowDistance.Scroll -= handlers[1]; txtGradientShadowDistance.TextChanged -= handlers[2];
				colorPickerRaisedLoweredColor.ColorChanged -= handlers[3]; sliderRaisedLoweredEdge.Scroll -= handlers[4]; txtRaisedLoweredEdge.TextChanged -= handlers[5];
				sliderRaisedLoweredTransparency.Scroll -= handlers[6]; txtRaisedLoweredTransparency.TextChanged -= handlers[7];
				colorPickerFadedEdgeColor.ColorChanged -= handlers[8]; sliderFadedEdgeDistance.Scroll -= handlers[9]; txtFadedEdgeDistance.TextChanged -= handlers[10];
			}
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
			WireEvents(false);
			colorPickerGradientDropShadow.Color = border.GradientDropShadowColor;
			sliderGradientShadowDistance.Value = border.GradientShadowDistance;
			txtGradientShadowDistance.Text = border.GradientShadowDistance.ToString();
			colorPickerRaisedLoweredColor.Color = border.RaisedLoweredColor;
			sliderRaisedLoweredEdge.Value = border.RaisedLoweredEdgeAmount;
			txtRaisedLoweredEdge.Text = border.RaisedLoweredEdgeAmount.ToString();
			sliderRaisedLoweredTransparency.Value = border.RaisedLoweredTransparency;
			txtRaisedLoweredTransparency.Text = border.RaisedLoweredTransparency.ToString();
			colorPickerFadedEdgeColor.Color = border.FadedEdgeColor;
			sliderFadedEdgeDistance.Value = border.FadedEdgeDistance;
			txtFadedEdgeDistance.Text = border.FadedEdgeDistance.ToString();
			WireEvents(true);
		}
	}

	/// <summary>Saves the chart as a template file or opens one into it. A save or an open that succeeds
	/// ends the dialog with Yes, and SaveDialogResult or LoadDialogResult says which was done.</summary>
	public class SaveOpenTemplateDialog : Form
	{
		private Chart chart;
		private DialogResult saveResult = DialogResult.None;
		private DialogResult loadResult = DialogResult.None;
		private Label lblFileName = new Label();
		private TextBox txtFileName = new TextBox();
		private Button btnBrowse = new Button();
		private Button btnSave = new Button();
		private Button btnOpen = new Button();
		private Button btnClose = new Button();

		public SaveOpenTemplateDialog(Chart chart)
		{
			this.chart = chart;
			Text = "Chart Templates";
			FormBorderStyle = FormBorderStyle.FixedDialog;
			StartPosition = FormStartPosition.CenterParent;
			MaximizeBox = false;
			MinimizeBox = false;
			ShowInTaskbar = false;
			ClientSize = new Size(420, 90);
			lblFileName.Text = "Template file";
			lblFileName.SetBounds(8, 12, 90, 18);
			txtFileName.SetBounds(100, 10, 230, 20);
			btnBrowse.Text = "Browse...";
			btnBrowse.SetBounds(336, 8, 76, 24);
			btnSave.Text = "Save";
			btnSave.SetBounds(170, 52, 76, 26);
			btnOpen.Text = "Open";
			btnOpen.SetBounds(252, 52, 76, 26);
			btnClose.Text = "Close";
			btnClose.SetBounds(336, 52, 76, 26);
			btnClose.DialogResult = DialogResult.Cancel;
			btnBrowse.Click += new EventHandler(btnBrowse_Click);
			btnSave.Click += new EventHandler(btnSave_Click);
			btnOpen.Click += new EventHandler(btnOpen_Click);
			Controls.AddRange(new Control[] { lblFileName, txtFileName, btnBrowse, btnSave, btnOpen, btnClose });
			CancelButton = btnClose;
		}

		public DialogResult SaveDialogResult { get { return saveResult; } }

		public DialogResult LoadDialogResult { get { return loadResult; } }

		private void btnBrowse_Click(object sender, EventArgs e)
		{
			using (OpenFileDialog dlg = new OpenFileDialog())
			{
				dlg.Filter = "Chart templates (*.xml)|*.xml|All files (*.*)|*.*";
				dlg.CheckFileExists = false;
				if (dlg.ShowDialog(this) == DialogResult.OK)
					txtFileName.Text = dlg.FileName;
			}
		}

		private void btnSave_Click(object sender, EventArgs e)
		{
			try
			{
				chart.WriteTemplate(txtFileName.Text, new TemplateFlags());
				saveResult = DialogResult.Yes;
				DialogResult = DialogResult.Yes;
			}
			catch (Exception ex)
			{
				MessageBox.Show(this, ex.Message, Text);
			}
		}

		private void btnOpen_Click(object sender, EventArgs e)
		{
			try
			{
				chart.ReadTemplate(txtFileName.Text, new TemplateFlags());
				loadResult = DialogResult.Yes;
				DialogResult = DialogResult.Yes;
			}
			catch (Exception ex)
			{
				MessageBox.Show(this, ex.Message, Text);
			}
		}
	}
}

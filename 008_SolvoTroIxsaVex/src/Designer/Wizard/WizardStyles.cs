// The wizard's text-format and background editors: user controls with one row per setting of the text
// painter or background that their key names (see WizardKeys); each change is written to the chart at once.
using System;
using System.Drawing;
using System.Windows.Forms;
using SolvoTro.IxsaVex.Charting;
using SolvoTro.IxsaVex.Charting.Designer;

namespace SolvoTro.IxsaVex.Designer.Wizard
{
	/// <summary>Rows of a label and an editing control, and the chart they edit.</summary>
	public abstract class WizardStyleRows : UserControl
	{
		protected Chart chart;
		protected bool isLoading;
		private int propAnnotationIndex;
		private int rowCount;

		protected WizardStyleRows()
		{
			Size = new Size(300, 340);
		}

		public int AnnotationIndex { get { return propAnnotationIndex; } set { propAnnotationIndex = value; } }

		protected void AddRow(string text, Control control, int width)
		{
			Label label = new Label();
			label.Text = text;
			label.SetBounds(6, 10 + rowCount * 30, 120, 18);
			control.SetBounds(130, 7 + rowCount * 30, width, control is TrackBar ? 26 : 22);
			Controls.Add(label);
			Controls.Add(control);
			rowCount++;
		}

		protected static ComboBox EnumCombo(Type enumType)
		{
			ComboBox combo = new ComboBox();
			combo.DropDownStyle = ComboBoxStyle.DropDownList;
			combo.Items.AddRange(Enum.GetNames(enumType));
			return combo;
		}

		/// <summary>Writes a change to the chart unless the controls are being filled from it.</summary>
		protected void Changed(object sender, EventArgs e)
		{
			if (isLoading || chart == null)
				return;
			Apply();
			chart.RecalcLayout();
		}

		protected abstract void Apply();
	}

	/// <summary>Edits the text painter the key names: font, colour, alignment, angle, transparency, shadow.</summary>
	public class TextFormatStyle : WizardStyleRows
	{
		private TextPainter textPainter;
		private Button btnFont = new Button();
		private ColorPicker colorPickerText = new ColorPicker();
		private ComboBox cboHorizontalAlignment = EnumCombo(typeof(StringAlignment));
		private ComboBox cboVerticalAlignment = EnumCombo(typeof(StringAlignment));
		private NumericUpDown numRotateAngle = new NumericUpDown();
		private GSTrackBar sliderTransparency = new GSTrackBar();
		private CheckBox chkShadow = new CheckBox();

		public TextFormatStyle()
		{
			numRotateAngle.Minimum = -359;
			numRotateAngle.Maximum = 359;
			sliderTransparency.SetRange(0, 100);
			sliderTransparency.TickStyle = TickStyle.None;
			sliderTransparency.AutoSize = false;
			AddRow("Font", btnFont, 160);
			AddRow("Colour", colorPickerText, 80);
			AddRow("Horizontal alignment", cboHorizontalAlignment, 120);
			AddRow("Vertical alignment", cboVerticalAlignment, 120);
			AddRow("Rotation angle", numRotateAngle, 70);
			AddRow("Transparency", sliderTransparency, 120);
			AddRow("Shadow", chkShadow, 60);
			btnFont.Click += new EventHandler(btnFont_Click);
			colorPickerText.ColorChanged += new EventHandler(Changed);
			cboHorizontalAlignment.SelectedIndexChanged += new EventHandler(Changed);
			cboVerticalAlignment.SelectedIndexChanged += new EventHandler(Changed);
			numRotateAngle.ValueChanged += new EventHandler(Changed);
			sliderTransparency.Scroll += new EventHandler(Changed);
			chkShadow.CheckedChanged += new EventHandler(Changed);
		}

		public void SetControlProperties(string key, Chart chart)
		{
			this.chart = chart;
			textPainter = WizardKeys.GetTextPainter(key, chart, AnnotationIndex);
			Enabled = textPainter != null;
			if (textPainter == null)
				return;
			isLoading = true;
			btnFont.Text = textPainter.Font == null ? "" : textPainter.Font.Name + ", " + textPainter.Font.SizeInPoints + "pt";
			colorPickerText.Color = textPainter.Color;
			cboHorizontalAlignment.SelectedItem = textPainter.HorizontalAlignment.ToString();
			cboVerticalAlignment.SelectedItem = textPainter.VerticalAlignment.ToString();
			numRotateAngle.Value = (decimal)Math.Max(-359, Math.Min(359, textPainter.RotateAngle));
			sliderTransparency.Value = textPainter.TextTransparency;
			chkShadow.Checked = textPainter.DrawShadow;
			isLoading = false;
		}

		private void btnFont_Click(object sender, EventArgs e)
		{
			if (textPainter == null)
				return;
			using (FontDialog dlg = new FontDialog())
			{
				dlg.Font = textPainter.Font;
				if (dlg.ShowDialog(this) != DialogResult.OK)
					return;
				textPainter.Font = dlg.Font;
				btnFont.Text = dlg.Font.Name + ", " + dlg.Font.SizeInPoints + "pt";
				chart.RecalcLayout();
			}
		}

		protected override void Apply()
		{
			if (textPainter == null)
				return;
			textPainter.Color = colorPickerText.Color;
			if (cboHorizontalAlignment.SelectedItem != null)
				textPainter.HorizontalAlignment = (StringAlignment)Enum.Parse(typeof(StringAlignment), (string)cboHorizontalAlignment.SelectedItem);
			if (cboVerticalAlignment.SelectedItem != null)
				textPainter.VerticalAlignment = (StringAlignment)Enum.Parse(typeof(StringAlignment), (string)cboVerticalAlignment.SelectedItem);
			textPainter.RotateAngle = (float)numRotateAngle.Value;
			textPainter.TextTransparency = sliderTransparency.Value;
			textPainter.DrawShadow = chkShadow.Checked;
		}
	}

	/// <summary>Edits the background the key names: its type, colours, gradient, transparency and image.</summary>
	public class BackgroundStyle : WizardStyleRows
	{
		private Background background;
		private ComboBox cboBackgroundType = EnumCombo(typeof(BackgroundType));
		private ColorPicker colorPickerColor = new ColorPicker();
		private ColorPicker colorPickerGradientStart = new ColorPicker();
		private ColorPicker colorPickerGradientEnd = new ColorPicker();
		private ComboBox cboGradientStyle = EnumCombo(typeof(GradientType));
		private GSTrackBar sliderTransparency = new GSTrackBar();
		private TextBox txtImageFile = new TextBox();

		public BackgroundStyle()
		{
			sliderTransparency.SetRange(0, 100);
			sliderTransparency.TickStyle = TickStyle.None;
			sliderTransparency.AutoSize = false;
			AddRow("Background type", cboBackgroundType, 120);
			AddRow("Colour", colorPickerColor, 80);
			AddRow("Gradient start", colorPickerGradientStart, 80);
			AddRow("Gradient end", colorPickerGradientEnd, 80);
			AddRow("Gradient style", cboGradientStyle, 160);
			AddRow("Transparency", sliderTransparency, 120);
			AddRow("Image file", txtImageFile, 160);
			cboBackgroundType.SelectedIndexChanged += new EventHandler(Changed);
			colorPickerColor.ColorChanged += new EventHandler(Changed);
			colorPickerGradientStart.ColorChanged += new EventHandler(Changed);
			colorPickerGradientEnd.ColorChanged += new EventHandler(Changed);
			cboGradientStyle.SelectedIndexChanged += new EventHandler(Changed);
			sliderTransparency.Scroll += new EventHandler(Changed);
			txtImageFile.Leave += new EventHandler(Changed);
		}

		public void SetControlProperties(string key, Chart chart)
		{
			this.chart = chart;
			background = WizardKeys.GetBackground(key, chart, AnnotationIndex);
			Enabled = background != null;
			if (background == null)
				return;
			isLoading = true;
			cboBackgroundType.SelectedItem = Enum.GetName(typeof(BackgroundType), background.BackgroundType);
			colorPickerColor.Color = background.Color;
			colorPickerGradientStart.Color = background.GradientStartColor;
			colorPickerGradientEnd.Color = background.GradientEndColor;
			cboGradientStyle.SelectedItem = Enum.GetName(typeof(GradientType), background.GradientStyle);
			sliderTransparency.Value = background.Transparency;
			txtImageFile.Text = background.ImageFile;
			isLoading = false;
		}

		protected override void Apply()
		{
			if (background == null)
				return;
			if (cboBackgroundType.SelectedItem != null)
				background.BackgroundType = (BackgroundType)Enum.Parse(typeof(BackgroundType), (string)cboBackgroundType.SelectedItem);
			background.Color = colorPickerColor.Color;
			background.GradientStartColor = colorPickerGradientStart.Color;
			background.GradientEndColor = colorPickerGradientEnd.Color;
			if (cboGradientStyle.SelectedItem != null)
				background.GradientStyle = (GradientType)Enum.Parse(typeof(GradientType), (string)cboGradientStyle.SelectedItem);
			background.Transparency = sliderTransparency.Value;
			if (txtImageFile.Text != (background.ImageFile == null ? "" : background.ImageFile))
				background.ImageFile = txtImageFile.Text;
		}
	}
}

/*
 * Event handlers for a wizard page that edits border-style settings through the object returned by
 * SelectBorderStyle(). Each color picker, slider and text box writes its value to one property of
 * that object, then calls gsChartWin.RecalcLayout() so the chart lays out again. Sliders and text
 * boxes are paired: scrolling copies the slider value into the box, and typing is parsed,
 * range-checked and pushed into the slider. The slider therefore holds the last accepted value.
 * The two paint handlers draw a rounded frame and a background image.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using System.Data;
using System.Reflection;
using System.IO;
using SolvoTro.IxsaVex.Charting;
using SolvoTro.IxsaVex.Charting.Designer;
namespace SolvoTro.IxsaVex.Designer.Wizard
{
	internal partial class WizardBorderStyle : System.Windows.Forms.UserControl
	{
        /// <summary>
        /// The picked color goes straight to the shadow color; color pickers need no validation,
        /// unlike the paired text boxes.
        /// </summary>
        private void colorPickerGradientDropShadow_ColorChanged(object sender, System.EventArgs e)
        {
            SelectBorderStyle().GradientDropShadowColor = colorPickerGradientDropShadow.Color;
            gsChartWin.RecalcLayout();
        }

        /// <summary>
        /// Writing the slider value into the text box keeps the box showing the value in use. Both
        /// the property and the box read from the slider.
        /// </summary>
        private void sliderGradientShadowDistance_Scroll(object sender, System.EventArgs e)
        {
            SelectBorderStyle().GradientShadowDistance = sliderGradientShadowDistance.Value;
            txtGradientShadowDistance.Text = sliderGradientShadowDistance.Value.ToString();
            gsChartWin.RecalcLayout();
        }

        /// <summary>
        /// Parses typed text and applies it only when it is an integer from 1 to 30. Otherwise it
        /// shows a message and restores the text to the slider's value, for example "0" or "abc"
        /// becomes the slider's current value.
        /// </summary>
        private void txtGradientShadowDistance_TextChanged(object sender, System.EventArgs e)
        {
            int number = 0;
			bool intCheck = true;
			// Blank or whitespace-only text is ignored. The user can clear the box while typing,
			// and the property keeps its last value.
			if (txtGradientShadowDistance.Text.Trim() != string.Empty)
			{
				try 
				{
					// int.Parse throws on non-numeric text such as "abc" or on values beyond the
					// int range. The catch turns that into a message and a reset.
					number = int.Parse(txtGradientShadowDistance.Text);
				}
				catch 
				{
					intCheck = false;
					MessageBox.Show(resourceManager.GetString("Axis_HelpMsg_IntegerValue_Text"));
				}
				if (intCheck)
				{
					// The upper bound is exclusive, so 30 is accepted and 31 is rejected.
					if (number >= 1 &&  number < 31 )
					{
						// The slider is set first, and the property is read from it, so the slider
						// and the property cannot disagree.
						sliderGradientShadowDistance.Value = number;
						SelectBorderStyle().GradientShadowDistance = sliderGradientShadowDistance.Value;
						gsChartWin.RecalcLayout();
					}
					else
					{
						MessageBox.Show(resourceManager.GetString("HelpMsg_Range1-30_Text"));
						intCheck = false;
					}
				}
				// A rejected entry is not kept. Writing the slider value back undoes the text the
				// user typed.
				if (!intCheck)
				{
					txtGradientShadowDistance.Text = sliderGradientShadowDistance.Value.ToString();
				}
			}
        }

        private void colorPickerRaisedLoweredColor_ColorChanged(object sender, System.EventArgs e)
        {
            SelectBorderStyle().RaisedLoweredColor = colorPickerRaisedLoweredColor.Color;
            gsChartWin.RecalcLayout();
        }

        /// <summary>
        /// Same slider-to-property-and-text pattern as the gradient shadow distance, here for the
        /// raised/lowered edge amount.
        /// </summary>
        private void sliderRaisedLoweredEdge_Scroll(object sender, System.EventArgs e)
        {
            SelectBorderStyle().RaisedLoweredEdgeAmount = sliderRaisedLoweredEdge.Value;
            txtRaisedLoweredEdge.Text = sliderRaisedLoweredEdge.Value.ToString();
            gsChartWin.RecalcLayout();
        }

        /// <summary>
        /// Same parse, range 1 to 30 and reset steps as the gradient shadow distance box, applied
        /// to the raised/lowered edge amount.
        /// </summary>
        private void txtRaisedLoweredEdge_TextChanged(object sender, System.EventArgs e)
        {
            int number = 0;
			bool intCheck = true;
			if (txtRaisedLoweredEdge.Text.Trim() != string.Empty)
			{
				try 
				{
					number = int.Parse(txtRaisedLoweredEdge.Text);
				}
				catch 
				{
					intCheck = false;
					MessageBox.Show(resourceManager.GetString("Axis_HelpMsg_IntegerValue_Text"));
				}
				if (intCheck)
				{
					if (number >= 1 &&  number < 31 )
					{
						sliderRaisedLoweredEdge.Value = number;
						SelectBorderStyle().RaisedLoweredEdgeAmount = sliderRaisedLoweredEdge.Value;
						gsChartWin.RecalcLayout();
					}
					else
					{
						MessageBox.Show(resourceManager.GetString("HelpMsg_Range1-30_Text"));
						intCheck = false;
					}
				}
				if (!intCheck)
				{
					txtRaisedLoweredEdge.Text = sliderRaisedLoweredEdge.Value.ToString();
				}
			}
        }

        private void sliderRaisedLoweredTransparency_Scroll(object sender, System.EventArgs e)
        {
            SelectBorderStyle().RaisedLoweredTransparency = sliderRaisedLoweredTransparency.Value;
            txtRaisedLoweredTransparency.Text = sliderRaisedLoweredTransparency.Value.ToString();
            gsChartWin.RecalcLayout();
        }

        /// <summary>
        /// Transparency uses a wider range. The check "number &gt;= 0 &amp;&amp; number &lt; 101"
        /// accepts 0 to 100, so 100 is applied and 101 or -1 is rejected with the 0-100 message.
        /// </summary>
        private void txtRaisedLoweredTransparency_TextChanged(object sender, System.EventArgs e)
        {
            int number = 0;
			bool intCheck = true;
			if (txtRaisedLoweredTransparency.Text.Trim() != string.Empty)
			{
				try 
				{
					number = int.Parse(txtRaisedLoweredTransparency.Text);
				}
				catch 
				{
					intCheck = false;
					MessageBox.Show(resourceManager.GetString("Axis_HelpMsg_IntegerValue_Text"));
				}
				if (intCheck)
				{
					if (number >= 0 &&  number < 101 )
					{
						sliderRaisedLoweredTransparency.Value = number;
						SelectBorderStyle().RaisedLoweredTransparency = sliderRaisedLoweredTransparency.Value;
						gsChartWin.RecalcLayout();
					}
					else
					{
						MessageBox.Show(resourceManager.GetString("HelpMsg_Range0-100_Text"));
						intCheck = false;
					}
				}
				if (!intCheck)
				{
					txtRaisedLoweredTransparency.Text = sliderRaisedLoweredTransparency.Value.ToString();
				}
			}
        }

        private void colorPickerFadedEdgeColor_ColorChanged(object sender, System.EventArgs e)
        {
            SelectBorderStyle().FadedEdgeColor = colorPickerFadedEdgeColor.Color;
            gsChartWin.RecalcLayout();
        }

        private void sliderFadedEdgeDistance_Scroll(object sender, System.EventArgs e)
        {
            // Faded edge distance follows the same slider-to-property-and-text pattern as the
            // other distance sliders.
            SelectBorderStyle().FadedEdgeDistance = sliderFadedEdgeDistance.Value;
            txtFadedEdgeDistance.Text = sliderFadedEdgeDistance.Value.ToString();
            gsChartWin.RecalcLayout();
        }

        /// <summary>
        /// Faded edge distance uses the 1 to 30 rule. An entry of 15 sets the slider and property
        /// to 15, while 45 shows the range message and reverts.
        /// </summary>
        private void txtFadedEdgeDistance_TextChanged(object sender, System.EventArgs e)
        {
            int number = 0;
			bool intCheck = true;
			if (txtFadedEdgeDistance.Text.Trim() != string.Empty)
			{
				try 
				{
					number = int.Parse(txtFadedEdgeDistance.Text);
				}
				catch 
				{
					intCheck = false;
					MessageBox.Show(resourceManager.GetString("Axis_HelpMsg_IntegerValue_Text"));
				}
				if (intCheck)
				{
					if (number >= 1 &&  number < 31 )
					{
						sliderFadedEdgeDistance.Value = number;
						SelectBorderStyle().FadedEdgeDistance = sliderFadedEdgeDistance.Value;
						gsChartWin.RecalcLayout();
					}
					else
					{
						MessageBox.Show(resourceManager.GetString("HelpMsg_Range1-30_Text"));
						intCheck = false;
					}
				}
				if (!intCheck)
				{
					txtFadedEdgeDistance.Text = sliderFadedEdgeDistance.Value.ToString();
				}
			}
        }

        /// <summary>
        /// Each paint creates a new RoundedBox, sized to the control's current client rectangle, so
        /// the frame follows resizes.
        /// </summary>
        private void WizardBorderStyle_Paint(object sender, System.Windows.Forms.PaintEventArgs e)
        {
            RoundedBox box = new RoundedBox();
            box.Rectangle = this.ClientRectangle;
            box.PaintBox(e);
        }

        private void panelBorderTypeBody_Paint(object sender, System.Windows.Forms.PaintEventArgs e)
        {
            // The image is loaded by manifest resource name from the executing assembly on every
            // paint of the panel.
            string path = "WizardImages.BG-chart-small-largetextarea.gif";
            Stream in_Renamed = System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(path);
            Bitmap bitmap = null;
            // If no resource matches the name, the stream is null and nothing is drawn.
            if (in_Renamed != null)
            {
                bitmap = new Bitmap(in_Renamed);
                // The image is stretched to the panel's client rectangle, whatever its own size.
                e.Graphics.DrawImage(bitmap, ((Panel)sender).ClientRectangle);
            }
        }
	}
}

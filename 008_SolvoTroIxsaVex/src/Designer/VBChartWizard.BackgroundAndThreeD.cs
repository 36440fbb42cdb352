/*
 * Drives the Background and 3D pages of the chart wizard. It switches between the background
 * sub-tabs and moves their tab images into place, and it keeps the 3D cage controls in step with
 * the wizard chart's Grid.Cage settings. Load3D copies the cage rotation, wall thickness,
 * projection and outline colour into the sliders, text boxes, combo box and colour picker. Each
 * change handler writes the edited value back to the chart, calls RecalcLayout and then
 * SetIsDirty(true). The six isWall fields are shared by Init3D and chk3DCage_CheckStateChanged to
 * remember which cage walls to show again when the cage box is ticked. cboProjectionType only
 * holds the two Projection values once Init3D has filled it, so Load3D can select a projection
 * only after that.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using System.Collections.Generic;
using System.Drawing.Design;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Data;
using System.Resources;

using System.Net.Sockets;
using System.Text;

using SolvoTro.IxsaVex.Charting;
using SolvoTro.IxsaVex.Charting.Designer;
using SolvoTro.IxsaVex.Charting.Rendering;

namespace SolvoTro.IxsaVex.Designer
{
	public partial class VBChartWizard : WizardBaseChartDesigner
	{
		/// <summary>
		/// Shows the settings panel for the named sub-tab, hides the others and places the stacked
		/// tab images so the selected group sits on top. A name matching no case leaves every panel
		/// and image as it was, apart from the refresh flags and panelBackgroundTab.
		/// </summary>
		private void SelectBackgroundSubTab(string tabName)
		{
			// Both refresh flags stay cleared while panels and images are moved, and _redraw is
			// set again only after the final BringToFront.
			_redraw = false;
			_redrawPaint = false;
#region for 2D chart
			// Only charts that are neither 3D nor CandlePick nor VerticalBar get the five-tab
			// layout with the axis background. The other types go to the four-tab branch below.
			if (!IsChart3D(gsWizardChart.Chart.ChartType.ToString()) && gsWizardChart.Chart.ChartType != ChartType.CandlePick && gsWizardChart.Chart.ChartType != ChartType.VerticalBar)
			{
				// Restores the images that the four-tab branch hides or moves, in case the chart
				// type changed since the last call.
				pictureBoxAxisBackground.Visible = true;
				pictureBoxGridBorder.Visible = true;

				switch (tabName)
				{	
					case "PageBackground":
						// Suspending layout while the panel is shown and raised, then resuming
						// with a forced layout, lays it out once in its final state.
						panelBackgroundPageBackground.SuspendLayout();
						panelBackgroundPageBackground.Visible = true;
						panelBackgroundPageBackground.BringToFront();
						panelBackgroundPageBackground.ResumeLayout(true);

						panelBackgroundPageBorder.Visible = false;
						panelBackgroundAxisBackground.Visible = false;
						panelBackgroundGridBackground.Visible =  false;
						panelBackgroundGridBorder.Visible = false;

						// Left of 24 on the page background image marks that the page images are
						// already in front. The values here put page background and page border at
						// left 24 with tops 4 and 127, and grid background and grid border at left
						// 0 with tops 40 and 163.
						if (pictureBoxPageBackground.Left != 24)
						{
								pictureBoxPageBackground.Left = 24;
								pictureBoxPageBorder.Left = 24;
								pictureBoxGridBackground.Left = 0;
								pictureBoxGridBorder.Left = 0;

								pictureBoxPageBackground.Top = 4;
								pictureBoxPageBorder.Top = 127;
								pictureBoxGridBackground.Top = 40;
								pictureBoxGridBorder.Top = 163;
						}

						// The four-tab branch leaves the grid border image at left 24 and top 228,
						// so after a switch from such a chart this pulls it back to left 0 and top
						// 163.
						if (pictureBoxGridBorder.Left != 0)
						{
							pictureBoxGridBorder.Left = 0;
							pictureBoxGridBorder.Top = 163;
						}

						// Exactly one image is marked as the selected tab, and it is the one
						// matching tabName.
						pictureBoxPageBackground.SelectedTab = true;
						pictureBoxPageBorder.SelectedTab = false;
						pictureBoxAxisBackground.SelectedTab = false;
						pictureBoxGridBackground.SelectedTab = false;
						pictureBoxGridBorder.SelectedTab = false;

						_redrawPaint = true;
						// Raising the selected image last draws it over any neighbour it overlaps.
						pictureBoxPageBackground.BringToFront();

						break;
					case "PageBorder":
						panelBackgroundPageBorder.SuspendLayout();
						panelBackgroundPageBorder.Visible = true;
						panelBackgroundPageBorder.BringToFront();
						panelBackgroundPageBorder.ResumeLayout();

						panelBackgroundPageBackground.Visible = false;
						panelBackgroundAxisBackground.Visible = false;
						panelBackgroundGridBackground.Visible =  false;
						panelBackgroundGridBorder.Visible = false;

						if (pictureBoxPageBackground.Left != 24)
						{
							pictureBoxPageBackground.Left = 24;
							pictureBoxPageBorder.Left = 24;
							pictureBoxGridBackground.Left = 0;
							pictureBoxGridBorder.Left = 0;
							
							pictureBoxPageBackground.Top = 4;
							pictureBoxPageBorder.Top = 127;
							pictureBoxGridBackground.Top = 40;
							pictureBoxGridBorder.Top = 163;
						}

						pictureBoxPageBackground.SelectedTab = false;
						pictureBoxPageBorder.SelectedTab = true;
						pictureBoxAxisBackground.SelectedTab = false;
						pictureBoxGridBackground.SelectedTab = false;
						pictureBoxGridBorder.SelectedTab = false;

						_redrawPaint = true;
						pictureBoxPageBorder.BringToFront();

						break;
					case "AxisBackground":
						panelBackgroundAxisBackground.SuspendLayout();
						panelBackgroundAxisBackground.Visible = true;
						// The axis background case does not move any image. It keeps whichever
						// page or grid arrangement the last selection set.
						panelBackgroundAxisBackground.BringToFront();	
						panelBackgroundAxisBackground.ResumeLayout(true);

						panelBackgroundPageBackground.Visible = false;
						panelBackgroundPageBorder.Visible = false;
						panelBackgroundGridBackground.Visible = false;
						panelBackgroundGridBorder.Visible = false;

						pictureBoxPageBackground.SelectedTab = false;
						pictureBoxPageBorder.SelectedTab = false;
						pictureBoxAxisBackground.SelectedTab = true;
						pictureBoxGridBackground.SelectedTab = false;
						pictureBoxGridBorder.SelectedTab = false;

						_redrawPaint = true;
						pictureBoxAxisBackground.BringToFront();

						break;
					case "GridBackground":					
						panelBackgroundGridBackground.SuspendLayout();
						panelBackgroundGridBackground.Visible = true;
						panelBackgroundGridBackground.BringToFront();
						panelBackgroundGridBackground.ResumeLayout(true);

						panelBackgroundPageBackground.Visible = false;
						panelBackgroundPageBorder.Visible = false;
						panelBackgroundAxisBackground.Visible = false;
						panelBackgroundGridBorder.Visible = false;

						// This swaps the arrangement. The grid images move to left 24 with tops 4
						// and 127, and the page images drop to left 0 with tops 40 and 163.
						if (pictureBoxPageBackground.Left != 0)
						{
							pictureBoxPageBackground.Left = 0;
							pictureBoxPageBorder.Left = 0;
							pictureBoxGridBackground.Left = 24;
							pictureBoxGridBorder.Left = 24;

							pictureBoxPageBackground.Top = 40;
							pictureBoxPageBorder.Top = 163;
							pictureBoxGridBackground.Top = 4;
							pictureBoxGridBorder.Top = 127;
						}

						pictureBoxPageBackground.SelectedTab = false;
						pictureBoxPageBorder.SelectedTab = false;
						pictureBoxAxisBackground.SelectedTab = false;
						pictureBoxGridBackground.SelectedTab = true;
						pictureBoxGridBorder.SelectedTab = false;

						_redrawPaint = true;
						pictureBoxGridBackground.BringToFront();
						
						break;
					case "GridBorder":
						panelBackgroundGridBorder.SuspendLayout();
						panelBackgroundGridBorder.Visible = true;
						panelBackgroundGridBorder.BringToFront();
						panelBackgroundGridBorder.ResumeLayout(true);

						panelBackgroundPageBackground.Visible = false;
						panelBackgroundPageBorder.Visible = false;
						panelBackgroundAxisBackground.Visible = false;
						panelBackgroundGridBackground.Visible = false;

						if (pictureBoxPageBackground.Left != 0)
						{
							pictureBoxPageBackground.Left = 0;
							pictureBoxPageBorder.Left = 0;
							pictureBoxGridBackground.Left = 24;
							pictureBoxGridBorder.Left = 24;

							pictureBoxPageBackground.Top = 40;
							pictureBoxPageBorder.Top = 163;
							pictureBoxGridBackground.Top = 4;
							pictureBoxGridBorder.Top = 127;
						}

						pictureBoxPageBackground.SelectedTab = false;
						pictureBoxPageBorder.SelectedTab = false;
						pictureBoxAxisBackground.SelectedTab = false;
						pictureBoxGridBackground.SelectedTab = false;
						pictureBoxGridBorder.SelectedTab = true;

						_redrawPaint = true;
						pictureBoxGridBorder.BringToFront();

						break;
				}
#endregion
			}
#region for 3D chart
			else
			{
				// Charts in this branch never show the axis background page, whatever tab is
				// chosen.
				panelBackgroundAxisBackground.Visible = false;
				pictureBoxAxisBackground.Visible = false;

				switch (tabName)
				{
					case "PageBackground":
						panelBackgroundPageBackground.SuspendLayout();
						panelBackgroundPageBackground.Visible = true;
						panelBackgroundPageBackground.BringToFront();
						panelBackgroundPageBackground.ResumeLayout(true);

						panelBackgroundPageBorder.Visible = false;
						panelBackgroundGridBackground.Visible =  false;
						panelBackgroundGridBorder.Visible = false;
		
						// Positions are set unconditionally here. The grid border image stays at
						// left 24 and top 228 in every four-tab arrangement.
						pictureBoxPageBackground.Left = 24;
						pictureBoxPageBorder.Left = 24;
						pictureBoxGridBackground.Left = 0;
						pictureBoxGridBorder.Left = 24;

						pictureBoxPageBackground.Top = 4;
						pictureBoxPageBorder.Top = 127;
						pictureBoxGridBackground.Top = 40;
						pictureBoxGridBorder.Top = 228;
						
						pictureBoxPageBackground.SelectedTab = true;
						pictureBoxPageBorder.SelectedTab = false;
						pictureBoxGridBackground.SelectedTab = false;
						pictureBoxGridBorder.SelectedTab = false;	

						_redrawPaint = true;
						pictureBoxPageBackground.BringToFront();

						break;
					// The page border case does not move any image, so it keeps the positions from
					// the previous page or grid background selection.
					case "PageBorder":
						panelBackgroundPageBorder.SuspendLayout();
						panelBackgroundPageBorder.Visible = true;
						panelBackgroundPageBorder.BringToFront();
						panelBackgroundPageBorder.ResumeLayout(true);

						panelBackgroundPageBackground.Visible = false;
						panelBackgroundGridBackground.Visible =  false;
						panelBackgroundGridBorder.Visible = false;

						pictureBoxPageBackground.SelectedTab = false;
						pictureBoxPageBorder.SelectedTab = true;
						pictureBoxGridBackground.SelectedTab = false;
						pictureBoxGridBorder.SelectedTab = false;	

						_redrawPaint = true;
						pictureBoxPageBorder.BringToFront();

						break;
					case "GridBackground":					
						panelBackgroundGridBackground.SuspendLayout();
						panelBackgroundGridBackground.Visible = true;
						panelBackgroundGridBackground.BringToFront();
						panelBackgroundGridBackground.ResumeLayout(true);

						panelBackgroundPageBackground.Visible = false;
						panelBackgroundPageBorder.Visible = false;
						panelBackgroundGridBorder.Visible = false;

						// Only the page background and grid background images trade places: tops
						// 40 and 4, and lefts 0 and 24. Page border stays at left 24 and top 127.
						pictureBoxPageBackground.Left = 0;
						pictureBoxPageBorder.Left = 24;
						pictureBoxGridBackground.Left = 24;
						pictureBoxGridBorder.Left = 24;

						pictureBoxPageBackground.Top = 40;
						pictureBoxPageBorder.Top = 127;
						pictureBoxGridBackground.Top = 4;
						pictureBoxGridBorder.Top = 228;

						pictureBoxPageBackground.SelectedTab = false;
						pictureBoxPageBorder.SelectedTab = false;
						pictureBoxGridBackground.SelectedTab = true;
						pictureBoxGridBorder.SelectedTab = false;

						_redrawPaint = true;
						pictureBoxGridBackground.BringToFront();

						break;
					case "GridBorder":
						panelBackgroundGridBorder.SuspendLayout();
						panelBackgroundGridBorder.Visible = true;
						panelBackgroundGridBorder.BringToFront();
						panelBackgroundGridBorder.ResumeLayout(true);

						panelBackgroundPageBackground.Visible = false;
						panelBackgroundPageBorder.Visible = false;
						panelBackgroundGridBackground.Visible = false;

						pictureBoxPageBackground.SelectedTab = false;
						pictureBoxPageBorder.SelectedTab = false;
						pictureBoxGridBackground.SelectedTab = false;
						pictureBoxGridBorder.SelectedTab = true;

						_redrawPaint = true;
						pictureBoxGridBorder.BringToFront();

						break;
				}
			}

#endregion

			// Raising the background page container keeps the reorganised sub-tabs visible above
			// sibling pages.
			panelBackgroundTab.BringToFront();
			_redraw = true;
		}

		/// <summary>
		/// Each image click passes the matching case name. A string that differs from a case label
		/// would leave the tab unchanged.
		/// </summary>
		private void pictureBoxPageBackground_Click(object sender, System.EventArgs e)
		{
			SelectBackgroundSubTab("PageBackground");
		}

		private void pictureBoxPageBorder_Click(object sender, System.EventArgs e)
		{
			SelectBackgroundSubTab("PageBorder");
		}

		private void pictureBoxAxisBackground_Click(object sender, System.EventArgs e)
		{
			SelectBackgroundSubTab("AxisBackground");
		}

		private void pictureBoxGridBorder_Click(object sender, System.EventArgs e)
		{
			SelectBackgroundSubTab("GridBorder");
		}

		private void pictureBoxGridBackground_Click(object sender, System.EventArgs e)
		{
			SelectBackgroundSubTab("GridBackground");
		}

		/// <summary>
		/// Writes the check state to the grid's axis background flag and enables the axis
		/// background editor only while the feature is on.
		/// </summary>
		private void checkBoxAxisBackground_CheckStateChanged(object sender, System.EventArgs e)
		{
			gsWizardChart.Chart.Grid.AxisBackgroundEnabled = checkBoxAxisBackground.Checked;
			if (checkBoxAxisBackground.Checked)
			{
				backgroundAxisCtrl.Enabled = true; 
			}
			else
			{
				backgroundAxisCtrl.Enabled = false;
			}
			
			gsWizardChart.Chart.RecalcLayout();

			SetIsDirty(true);
		}

		/// <summary>
		/// Fills the projection list with the two Projection values, then checks the cage walls. If
		/// all six walls are hidden, it unticks the cage box and sets every isWall flag. Ticking
		/// the box later then turns on all six walls instead of none.
		/// </summary>
		private void Init3D()
		{
			cboProjectionType.Items.Clear();
			cboProjectionType.Items.AddRange(new object[] {Projection.Perspective, 
															  Projection.Axonometric});

			if (!gsWizardChart.Chart.Grid.Cage.WallBack.IsVisible &&
				!gsWizardChart.Chart.Grid.Cage.WallBottom.IsVisible &&
				!gsWizardChart.Chart.Grid.Cage.WallFront.IsVisible &&
				!gsWizardChart.Chart.Grid.Cage.WallLeft.IsVisible &&
				!gsWizardChart.Chart.Grid.Cage.WallRight.IsVisible &&
				!gsWizardChart.Chart.Grid.Cage.WallTop.IsVisible)
			{
				chk3DCage.Checked = false;

				isWallBack = true;
				isWallBottom = true;
				isWallFront = true;
				isWallLeft = true;
				isWallRight = true;
				isWallTop = true;
			}
		}

		/// <summary>
		/// The sliders hold integers while the cage rotations are floats. Convert.ToInt32 rounds to
		/// the nearest even integer on a tie, so a rotation of 44.5 puts 44 on the slider while its
		/// text box shows 44.5.
		/// </summary>
		private void Load3D()
		{
			sliderXAxisRotation.Value = Convert.ToInt32(gsWizardChart.Chart.Grid.Cage.Rotation.XAxisRotation);
			txtXAxisRotation.Text = gsWizardChart.Chart.Grid.Cage.Rotation.XAxisRotation.ToString();

			sliderYAxisRotation.Value = Convert.ToInt32(gsWizardChart.Chart.Grid.Cage.Rotation.YAxisRotation);
			txtYAxisRotation.Text = gsWizardChart.Chart.Grid.Cage.Rotation.YAxisRotation.ToString();

			sliderZAxisRotation.Value = Convert.ToInt32(gsWizardChart.Chart.Grid.Cage.Rotation.ZAxisRotation);
			txtZAxisRotation.Text = gsWizardChart.Chart.Grid.Cage.Rotation.ZAxisRotation.ToString();

			// The wall thickness text is taken from the slider rather than the chart, so both
			// controls show the same integer.
			sliderWallThickness.Value = gsWizardChart.Chart.Grid.Cage.WallThickness;
			txtWallThickness.Text = sliderWallThickness.Value.ToString();

			// The combo items are Projection values, so selecting the chart's enum value matches
			// the item directly.
			cboProjectionType.SelectedItem = gsWizardChart.Chart.Grid.Cage.Rotation.ProjectionType;	

			colorPickerCageOutlineColor.Color = gsWizardChart.Chart.Grid.Cage.Outline.Color;
		}

		/// <summary>
		/// Slider moves write the integer value to the chart as a float and mirror it into the text
		/// box. The x, y and z handlers and the wall thickness handler follow this same pattern.
		/// </summary>
		private void sliderXAxisRotation_Scroll(object sender, System.EventArgs e)
		{
			gsWizardChart.Chart.Grid.Cage.Rotation.XAxisRotation = (float)sliderXAxisRotation.Value;
			txtXAxisRotation.Text = sliderXAxisRotation.Value.ToString();

			gsWizardChart.Chart.RecalcLayout();

			SetIsDirty(true);
		}

		private void sliderYAxisRotation_Scroll(object sender, System.EventArgs e)
		{
			gsWizardChart.Chart.Grid.Cage.Rotation.YAxisRotation = (float)sliderYAxisRotation.Value;
			txtYAxisRotation.Text = sliderYAxisRotation.Value.ToString();
			gsWizardChart.Chart.RecalcLayout();

			SetIsDirty(true);
		}

		private void sliderZAxisRotation_Scroll(object sender, System.EventArgs e)
		{
			gsWizardChart.Chart.Grid.Cage.Rotation.ZAxisRotation = (float)sliderZAxisRotation.Value;
			txtZAxisRotation.Text = sliderZAxisRotation.Value.ToString();
			gsWizardChart.Chart.RecalcLayout();

			SetIsDirty(true);
		}

		private void cboProjectionType_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			// Matches on the enum's text. Any other text leaves the projection unchanged, but
			// layout is still recalculated and the wizard marked dirty.
			switch (cboProjectionType.SelectedItem.ToString())
			{
				case "Perspective":
					gsWizardChart.Chart.Grid.Cage.Rotation.ProjectionType = Projection.Perspective;
					break;
				case "Axonometric":
					gsWizardChart.Chart.Grid.Cage.Rotation.ProjectionType = Projection.Axonometric;
					break;
			}

			gsWizardChart.Chart.RecalcLayout();

			SetIsDirty(true);
		}

		private void sliderWallThickness_Scroll(object sender, System.EventArgs e)
		{
			gsWizardChart.Chart.Grid.Cage.WallThickness = sliderWallThickness.Value;
			txtWallThickness.Text = sliderWallThickness.Value.ToString();

			gsWizardChart.Chart.RecalcLayout();

			SetIsDirty(true);
		}

		/// <summary>
		/// Whitespace-only text becomes 0, and a negative number is clamped to 0, with the box
		/// rewritten to "0". Anything Int32.Parse rejects, such as "12.5", shows the integer
		/// message. Values from 0 to 359 go to the slider and the chart. For example, "-15" results
		/// in 0, while "400" is refused and the box reverts to the slider value.
		/// </summary>
		private void txtXAxisRotation_TextChanged(object sender, System.EventArgs e)
		{
			int textValue = 0;
			bool validated = false;

			try
			{
				if (txtXAxisRotation.Text.Trim() != string.Empty)
				{
					textValue = Int32.Parse(txtXAxisRotation.Text);

					if (textValue < 0)
					{
						txtXAxisRotation.Text = "0";
						textValue = 0;
					}
				}
				else
				{
					txtXAxisRotation.Text = "0";
					textValue = 0;
				}

				validated = true;
			}
			catch
			{
				MessageBox.Show(resourceManager.GetString("Axis_HelpMsg_IntegerValue_Text"));
				validated = false;
				txtXTickInterval.Focus();
			}

			if (validated)
			{
				// The upper bound of 359 is checked after clamping, so only too-large values reach
				// the range message.
				if (textValue >= 0 && textValue < 360)
				{
					sliderXAxisRotation.Value = textValue;

					gsWizardChart.Chart.Grid.Cage.Rotation.XAxisRotation = (float)sliderXAxisRotation.Value;
				
					gsWizardChart.Chart.RecalcLayout();

					SetIsDirty(true);
				}
				else
				{
					MessageBox.Show(resourceManager.GetString("Axis_HelpMsg_Range1-360_Text"));
					validated = false;
				}
			}

			// On any rejection, the last accepted slider value is written back into the box.
			if (!validated)
			{
				txtXAxisRotation.Text = sliderXAxisRotation.Value.ToString();
			}
		}

		/// <summary>
		/// Unlike the x box, empty text here fails Int32.Parse and is refused. A negative value
		/// such as "-5" parses but fails the 0 to 359 range check, so the box reverts to the slider
		/// value.
		/// </summary>
		private void txtYAxisRotation_TextChanged(object sender, System.EventArgs e)
		{
			int textValue = 0;
			bool validated = true;

			try
			{
				textValue = Int32.Parse(txtYAxisRotation.Text);
			
			}
			catch
			{
				validated = false;
				MessageBox.Show(resourceManager.GetString("Axis_HelpMsg_IntegerValue_Text"));
			}

			if (validated)
			{
				if (textValue >= 0 && textValue < 360)
				{
					sliderYAxisRotation.Value = textValue;

					gsWizardChart.Chart.Grid.Cage.Rotation.YAxisRotation = (float)sliderYAxisRotation.Value;
					
					gsWizardChart.Chart.RecalcLayout();

					SetIsDirty(true);
				}
				else
				{
					MessageBox.Show(resourceManager.GetString("Axis_HelpMsg_Range0-360_Text"));
					validated = false;
				}
			}

			if (!validated)
			{
				txtYAxisRotation.Text = sliderYAxisRotation.Value.ToString();
			}
		}

		/// <summary>
		/// Same flow as the y rotation box. Any value outside 0 to 359, or non-integer text, leaves
		/// the chart unchanged and restores the slider value.
		/// </summary>
		private void txtZAxisRotation_TextChanged(object sender, System.EventArgs e)
		{
			int textValue = 0;
			bool validated = true;

			try
			{
				textValue = Int32.Parse(txtZAxisRotation.Text);
			
			}
			catch
			{
				validated = false;
				MessageBox.Show(resourceManager.GetString("Axis_HelpMsg_Range0-360_Text"));
			}

			if (validated)
			{
				if (textValue >= 0 && textValue < 360)
				{
					sliderZAxisRotation.Value = textValue;

					gsWizardChart.Chart.Grid.Cage.Rotation.ZAxisRotation = (float)sliderZAxisRotation.Value;
					
					gsWizardChart.Chart.RecalcLayout();

					SetIsDirty(true);
				}
				else
				{
					MessageBox.Show(resourceManager.GetString("Axis_HelpMsg_Range0-360_Text"));
					validated = false;
				}
			}

			if (!validated)
			{
				txtZAxisRotation.Text = sliderZAxisRotation.Value.ToString();
			}
		}

		/// <summary>
		/// Accepts whole numbers from 0 to 40, so "40" is applied and "41" is refused. Refused or
		/// unparsable text reverts to the slider value.
		/// </summary>
		private void txtWallThickness_TextChanged(object sender, System.EventArgs e)
		{
			int textValue = 0;
			bool validated = true;

			try
			{
				textValue = Int32.Parse(txtWallThickness.Text);
			
			}
			catch
			{
				validated = false;
				MessageBox.Show(resourceManager.GetString("Axis_HelpMsg_IntegerValue_Text"));
			}

			if (validated)
			{
				if (textValue >= 0 && textValue < 41)
				{
					sliderWallThickness.Value = textValue;

					gsWizardChart.Chart.Grid.Cage.WallThickness = sliderWallThickness.Value;
					
					gsWizardChart.Chart.RecalcLayout();

					SetIsDirty(true);
				}
				else
				{
					MessageBox.Show(resourceManager.GetString("Statistics_HelpMsg_Range1-40_Text"));
					validated = false;
				}
			}

			if (!validated)
			{
				txtWallThickness.Text = sliderWallThickness.Value.ToString();
			}
		}

		/// <summary>
		/// Ticking the box shows only the walls whose isWall flag is set and then clears each flag.
		/// Unticking hides each visible wall and sets its flag. For example, with only the back and
		/// left walls visible, an untick-then-tick cycle brings back just those two. The thickness
		/// and outline panels are enabled only while the cage is on.
		/// </summary>
		private void chk3DCage_CheckStateChanged(object sender, System.EventArgs e)
		{
			if (chk3DCage.Checked)
			{
				panelWallThicknessBack.Enabled = true;
				panelCageOutlineColor.Enabled = true;

				if (isWallBack)
				{
					gsWizardChart.Chart.Grid.Cage.WallBack.IsVisible = true;
					isWallBack = false;
				}
				if (isWallBottom)
				{
					gsWizardChart.Chart.Grid.Cage.WallBottom.IsVisible = true;
					isWallBottom = false;
				}
				if (isWallFront)
				{
					gsWizardChart.Chart.Grid.Cage.WallFront.IsVisible = true;
					isWallFront = false;
				}
				if (isWallLeft)
				{
					gsWizardChart.Chart.Grid.Cage.WallLeft.IsVisible = true;
					isWallLeft = false;
				}
				if (isWallRight)
				{
					gsWizardChart.Chart.Grid.Cage.WallRight.IsVisible = true;
					isWallRight = false;
				}
				if (isWallTop)
				{
					gsWizardChart.Chart.Grid.Cage.WallTop.IsVisible = true;
					isWallTop = false;
				}
			}
			else
			{
				panelWallThicknessBack.Enabled = false;
				panelCageOutlineColor.Enabled = false;

				// Walls already hidden keep their flag unchanged, so a wall hidden before the
				// untick is not turned on by the next tick.
				if (gsWizardChart.Chart.Grid.Cage.WallBack.IsVisible)
				{
					gsWizardChart.Chart.Grid.Cage.WallBack.IsVisible = false;
					isWallBack = true;
				}
				if (gsWizardChart.Chart.Grid.Cage.WallBottom.IsVisible)
				{
					gsWizardChart.Chart.Grid.Cage.WallBottom.IsVisible = false;
					isWallBottom = true;
				}
				if (gsWizardChart.Chart.Grid.Cage.WallFront.IsVisible)
				{
					gsWizardChart.Chart.Grid.Cage.WallFront.IsVisible = false;
					isWallFront = true;
				}
				if (gsWizardChart.Chart.Grid.Cage.WallLeft.IsVisible)
				{
					gsWizardChart.Chart.Grid.Cage.WallLeft.IsVisible = false;
					isWallLeft = true;
				}
				if (gsWizardChart.Chart.Grid.Cage.WallRight.IsVisible)
				{
					gsWizardChart.Chart.Grid.Cage.WallRight.IsVisible = false;
					isWallRight = true;
				}
				if (gsWizardChart.Chart.Grid.Cage.WallTop.IsVisible)
				{
					gsWizardChart.Chart.Grid.Cage.WallTop.IsVisible = false;
					isWallTop = true;
				}
			}

			// Like the other handlers, this one calls SetIsDirty.
			gsWizardChart.Chart.RecalcLayout();

			SetIsDirty(true);
		}

		/// <summary>
		/// The picked colour becomes the cage outline colour immediately, followed by a layout
		/// recalculation.
		/// </summary>
		private void colorPickerCageOutlineColor_ColorChanged(object sender, System.EventArgs e)
		{
			gsWizardChart.Chart.Grid.Cage.Outline.Color = (colorPickerCageOutlineColor.Color);
			gsWizardChart.Chart.RecalcLayout();

			SetIsDirty(true);
		}
		#region for Statistics
		private void InitStatistics()
		{
		
		}
		/// <summary>
		/// Opens the statistics page on the moving average tab before the loaders fill the
		/// controls.
		/// </summary>
		private void LoadStatistics()
		{
			SelectStatisticsInnerTab ("MovingAverageTrend");
			LoadDefaultStatisticsProp();
		}
		/// <summary>
		/// Runs the six statistics loaders in a fixed order, starting with the moving average trend
		/// loader.
		/// </summary>
		private void LoadDefaultStatisticsProp()
		{
			// Moving Average Trend Stats
			LoadMAT();
			LoadMinMax();
			LoadStandardDeviation();
			LoadErrorBarX();
			LoadErrorBarY();
			LoadTrendMean();
		} 
		#endregion
	}
}

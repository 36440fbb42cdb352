/*
 * Controls two things for the chart wizard: whether it paints, and how a chart gets its starter
 * content. The two paint overrides let the Redraw and RedrawPaint flags turn off base background
 * and foreground painting separately. InitDefaultSeries fills a chart with two random series and a
 * preset look, but only when both its width and height are -1. A picture-box click handler
 * switches the wizard to its "General" tab.
 */
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using System;
using System.Data.SqlClient;
using SolvoTro.IxsaVex.Charting;
using System.Resources;
using System.Drawing.Text;
using System.Drawing.Imaging;
using System.Drawing.Design;

namespace SolvoTro.IxsaVex.Designer
{
    public partial class VBChartWizard : WizardBaseChartDesigner
    {
        /// <summary>
        /// Base background painting runs only while Redraw is true. When Redraw is false, nothing
        /// is drawn here, so whatever the control showed before stays on screen.
        /// </summary>
        protected override void OnPaintBackground(PaintEventArgs e)
        {
            if (Redraw)
            {
                base.OnPaintBackground(e);
            }
        }

        /// <summary>
        /// RedrawPaint is checked separately from Redraw. This means foreground painting can be
        /// turned off while background painting still runs, or the other way round.
        /// </summary>
        protected override void OnPaint(PaintEventArgs e)
        {
            if (RedrawPaint)
            {
                base.OnPaint(e);
            }
        }

        /// <summary>
        /// A null chart returns at once with no change. Setup also runs only when Size.Width and
        /// Size.Height both equal -1. For example, width -1 with height 300 fails the inner test
        /// and leaves the chart untouched.
        /// </summary>
        private void InitDefaultSeries(Chart theChart)
        {
            if (null == theChart)
            {
                return;
            }

            if (-1 == theChart.Size.Width)
            {
                if (-1 == theChart.Size.Height)
                {
                    // Both series are added before the naming lines, so that GetSeriesDrawing can
                    // reach them at indices 0 and 1 below.
                    theChart.AddSeriesRandom();
                    theChart.AddSeriesRandom();
                    theChart.GetSeriesDrawing(0).SeriesName = "Series 1";
                    theChart.GetSeriesDrawing(1).SeriesName = "Series 2";
                    theChart.Legend.Border.BorderType = BorderType.SingleLine; //force a border...
                    theChart.Grid.Anchor = GSAnchorStyles.Left | GSAnchorStyles.Bottom | GSAnchorStyles.Right | GSAnchorStyles.Top; //so we have a nice grid displayed.
                    theChart.Legend.Anchor = GSAnchorStyles.Top | GSAnchorStyles.Bottom | GSAnchorStyles.Right; //so we have a legend displayed in a good place.
                    theChart.ChartTitle.Anchor = GSAnchorStyles.Left | GSAnchorStyles.Right | GSAnchorStyles.Top;
                    theChart.ChartTitle.TextFormat.HorizontalAlignment = StringAlignment.Center;
                    theChart.ChartTitle.TextFormat.VerticalAlignment = StringAlignment.Center;
                    // The Y axis and the 3D Y axis get the same tick count and label mask. This
                    // keeps their labels alike in the 2D and 3D views.
                    theChart.Grid.AxisY.MajorTickCount = 5;
                    theChart.Grid.AxisY.LabelFormatMask = "#0."; 
                    theChart.Grid.Axis3DY.MajorTickCount = 5;
                    theChart.Grid.Axis3DY.LabelFormatMask = "#0.";
                    theChart.Grid.Cage.Outline.Color = System.Drawing.Color.FromArgb(228, 228, 228); //this is safe to do anytime, since we added series first...
                    // Cage Bottom
                    theChart.Grid.Cage.WallBottom.InteriorBackground.Color = Color.White;
                    theChart.Grid.Cage.WallBottom.InteriorBackground.Transparency = 0;
                    theChart.Grid.Cage.WallBottom.ExteriorBackground.Color = Color.LightGray;
                    theChart.Grid.Cage.WallBottom.ExteriorBackground.Transparency = 65;
                    // Cage Back
                    theChart.Grid.Cage.WallBack.InteriorBackground.Color = Color.White;
                    theChart.Grid.Cage.WallBack.InteriorBackground.Transparency = 0;
                    theChart.Grid.Cage.WallBack.ExteriorBackground.Color = Color.LightGray;
                    theChart.Grid.Cage.WallBack.ExteriorBackground.Transparency = 65;
                    // Cage Right
                    theChart.Grid.Cage.WallRight.InteriorBackground.Color = Color.White;
                    theChart.Grid.Cage.WallRight.InteriorBackground.Transparency = 0;
                    theChart.Grid.Cage.WallRight.ExteriorBackground.Color = Color.LightGray;
                    theChart.Grid.Cage.WallRight.ExteriorBackground.Transparency = 65;
                    // Cage Front
                    theChart.Grid.Cage.WallFront.InteriorBackground.Color = Color.White;
                    theChart.Grid.Cage.WallFront.InteriorBackground.Transparency = 0;
                    theChart.Grid.Cage.WallFront.ExteriorBackground.Color = Color.LightGray;
                    theChart.Grid.Cage.WallFront.ExteriorBackground.Transparency = 65;
                    // Cage Left
                    theChart.Grid.Cage.WallLeft.InteriorBackground.Color = Color.White;
                    theChart.Grid.Cage.WallLeft.InteriorBackground.Transparency = 0;
                    theChart.Grid.Cage.WallLeft.ExteriorBackground.Color = Color.LightGray;
                    theChart.Grid.Cage.WallLeft.ExteriorBackground.Transparency = 65;
                    // Cage Top
                    theChart.Grid.Cage.WallTop.InteriorBackground.Color = Color.White;
                    theChart.Grid.Cage.WallTop.InteriorBackground.Transparency = 0;
                    theChart.Grid.Cage.WallTop.ExteriorBackground.Color = Color.LightGray;
                    theChart.Grid.Cage.WallTop.ExteriorBackground.Transparency = 65;
                    // This call comes after every series and style setting. The recalculation then
                    // works from the finished setup.
                    theChart.ReconcileDataAndRecalc(); //give us a picture...
                }
            }
        }

        /// <summary>
        /// A click on the white general picture box takes the user to the tab named "General"
        /// through SelectTab.
        /// </summary>
        private void picBoxGeneralWhite_Click(object sender, EventArgs e)
        {
            SelectTab("General");
        }
    }
}

// The constructor of Chart (nothing else calls its ChartConstruction): it
// creates the objects the fields hold and then builds the grid, legend, title, background, border,
// annotation and series lists through ChartConstruction.
using System;
using System.Drawing;
using System.Drawing.Drawing2D;

namespace SolvoTro.IxsaVex.Charting
{
	public partial class Chart
	{
		/// <summary>A whole chart of the Line2D type with no series; its Size is (-1, -1), "not sized yet",
		/// until the caller or its control sets one.</summary>
		public Chart()
		{
			propSize = new Size(-1, -1);
			propSmoothingMode = SmoothingMode.AntiAlias;
			propAutoInvalidate = true;
			propImageMapUrl = "";
			propTooltipText = "";
			propWizardDesigner = new AccessWizardDesigner();
			propTemplate = new Template();
			propGridTitles = new GridTitles();
			propSeriesDefaults = new SeriesDefaults();
			propChartEventsToEnable = new ChartEventWrapper();
			propRunTimeProperties = new PropertyPageEnabler();
			propAnimatedGif = new AnimatedGif();
			dataCustomList = new CustomDataList();
			customXLabelList = new CustomXLabelDataList();
			// ChartConstruction sets these last, after the cursor, which needs a display; a web
			// server has none, so they are set here as well.
			propTemplate.Chart = this;
			propGridTitles.Chart = this;
			propWizardDesigner.Chart = this;
			imageExporter = new ImageExporter(this);
			ChartConstruction();
			if (propDesigners == null)
				propDesigners = new ChartDesigners(this);
			reconcileRecalcEnabled = true;
		}
	}
}

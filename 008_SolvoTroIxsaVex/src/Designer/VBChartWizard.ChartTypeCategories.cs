/*
 * Seven private predicates each decide whether a chart type is in a fixed list of names. Each one
 * first reduces the given name through ChartTypeNames.FirstName and then matches the result
 * against its own case list. Every method returns true for a listed name and false for anything
 * else, and none keeps state, so they can be called in any order. Most lists share the twelve 2D
 * area and bar names and differ in which 3D, pie, polar, radar, funnel and scatter names they add.
 */
using System.Windows.Forms;
using System.Drawing.Design;
using System.CodeDom.Compiler;
using VBChart;

namespace SolvoTro.IxsaVex.Designer
{
    public partial class VBChartWizard : SolvoTro.IxsaVex.Designer.WizardBaseChartDesigner
	{

		#region Private Methods
        /// <summary>
        /// Returns true for the twelve 2D area and bar names, the thirteen 3D area and bar names,
        /// and eleven others that include Line3D, Scatter3D and Surface3D. Pie, polar, radar and
        /// funnel names fall through to false.
        /// </summary>
        private bool IsAxisCategory(string chartType)
		{
			// Only the value FirstName returns has to equal a case label, whatever form of the
			// name the caller passed in.
			chartType = ChartTypeNames.FirstName(chartType);
			bool retValue = false;

			// A string switch compares ordinally and is case-sensitive, so "line2d" does not match
			// "Line2D" and yields false. If FirstName returns null, the switch takes the default
			// branch.
			switch (chartType)
			{
				case "Area2D":
				case "AreaStacked2D":
				case "AreaStackedFloating2D":
				case "AreaStackedPercent2D":
				case "Bar2D":
				case "Bar2DHorizontal":
				case "BarStacked2D":
				case "BarStacked2DHorizontal":
				case "BarStackedFloating2D":
				case "BarStackedFloating2DHorizontal":
				case "BarStackedPercent2D":
				case "BarStackedPercent2DHorizontal":
				case "Area3D":
				case "AreaStacked3D":
				case "AreaStackedPercent3D":
				case "BarSimple3D":
				case "BarSimple3DHorizontal":
				case "BarStacked3D":
				case "BarStacked3DHorizontal":
				case "BarStackedFloating3D":
				case "BarStackedFloating3DHorizontal":
				case "BarStackedPercent3D":
				case "BarStackedPercent3DHorizontal":
				case "BarZCluster3D":
				case "BarZCluster3DHorizontal":
				case "Bubble2D":
				case "CandleStick2D":
				case "Gantt2D":
				case "HighLow2D":
				case "Line2D":
				case "Line3D":
				case "Range2D":
				case "Scatter2D":
				case "Scatter3D":
				case "Surface3D":
				case "Volume2D":
					retValue = true;
					break;
				// A chart type not listed, for example Pie2D, gets false. A new chart type has to
				// be added as a case in each method whose category it belongs to.
				default:
					retValue = false;
					break;
			} // switch
			return retValue;
		} // IsAxisCategory

        /// <summary>
        /// This list is the IsAxisCategory list with every 3D name removed. For example, Line3D is
        /// true there but false here.
        /// </summary>
        private bool IsAxisMinorTickCountCategory(string chartType)
		{
			chartType = ChartTypeNames.FirstName(chartType);
			bool retValue = false;

			switch (chartType)
			{
				case "Area2D":
				case "AreaStacked2D":
				case "AreaStackedFloating2D":
				case "AreaStackedPercent2D":
				case "Bar2D":
				case "Bar2DHorizontal":
				case "BarStacked2D":
				case "BarStacked2DHorizontal":
				case "BarStackedFloating2D":
				case "BarStackedFloating2DHorizontal":
				case "BarStackedPercent2D":
				case "BarStackedPercent2DHorizontal":
				case "Bubble2D":
				case "CandleStick2D":
				case "Gantt2D":
				case "HighLow2D":
				case "Line2D":
				case "Range2D":
				case "Scatter2D":
				case "Volume2D":
					retValue = true;
					break;
				default:
					retValue = false;
					break;
			} // switch
			return retValue;
		} // IsAxisMinorTickCountCategory

		/// <summary>
		/// This is the IsAxisMinorTickCountCategory list plus Polar2D and Scatter3D, and Scatter3D
		/// is the only 3D name it accepts.
		/// </summary>
		private bool IsPatternSymbolCategory(string chartType)
		{
			chartType = ChartTypeNames.FirstName(chartType);
			bool retValue = false;

			switch (chartType)
			{
				case "Area2D":
				case "AreaStacked2D":
				case "AreaStackedFloating2D":
				case "AreaStackedPercent2D":
				case "Bar2D":
				case "Bar2DHorizontal":
				case "BarStacked2D":
				case "BarStacked2DHorizontal":
				case "BarStackedFloating2D":
				case "BarStackedFloating2DHorizontal":
				case "BarStackedPercent2D":
				case "BarStackedPercent2DHorizontal":
				case "Bubble2D":
				case "CandleStick2D":
				case "Gantt2D":
				case "HighLow2D":
				case "Line2D":
				case "Polar2D":
				case "Range2D":
				case "Scatter2D":
				case "Scatter3D":
				case "Volume2D":
					retValue = true;
					break;
				default:
					retValue = false;
					break;
			} // switch
			return retValue;
		} // IsPatternSymbolCategory

		/// <summary>
		/// This is the IsPatternSymbolCategory list without Scatter2D and Scatter3D, so Scatter2D
		/// gives true there but false here.
		/// </summary>
		private bool IsSymbolOnCategory(string chartType)
		{
			chartType = ChartTypeNames.FirstName(chartType);
			bool retValue = false;

			switch (chartType)
			{
				case "Area2D":
				case "AreaStacked2D":
				case "AreaStackedFloating2D":
				case "AreaStackedPercent2D":
				case "Bar2D":
				case "Bar2DHorizontal":
				case "BarStacked2D":
				case "BarStacked2DHorizontal":
				case "BarStackedFloating2D":
				case "BarStackedFloating2DHorizontal":
				case "BarStackedPercent2D":
				case "BarStackedPercent2DHorizontal":
				case "Bubble2D":
				case "CandleStick2D":
				case "Gantt2D":
				case "HighLow2D":
				case "Line2D":
				case "Polar2D":
				case "Range2D":
				case "Volume2D":
					retValue = true;
					break;
				default:
					retValue = false;
					break;
			} // switch
			return retValue;
		} // IsSymbolOnCategory

		/// <summary>
		/// It lists the same twenty names as IsAxisMinorTickCountCategory but in a separate switch,
		/// so editing one list does not change the other.
		/// </summary>
		private bool IsStatisticsCategory(string chartType)
		{
			chartType = ChartTypeNames.FirstName(chartType);
			bool retValue = false;

			switch (chartType)
			{
				case "Area2D":
				case "AreaStacked2D":
				case "AreaStackedFloating2D":
				case "AreaStackedPercent2D":
				case "Bar2D":
				case "Bar2DHorizontal":
				case "BarStacked2D":
				case "BarStacked2DHorizontal":
				case "BarStackedFloating2D":
				case "BarStackedFloating2DHorizontal":
				case "BarStackedPercent2D":
				case "BarStackedPercent2DHorizontal":
				case "Bubble2D":
				case "CandleStick2D":
				case "Gantt2D":
				case "HighLow2D":
				case "Line2D":
				case "Range2D":
				case "Scatter2D":
				case "Volume2D":
					retValue = true;
					break;
				default:
					retValue = false;
					break;
			} // switch
			return retValue;
		} // IsStatisticsCategory

		/// <summary>
		/// This is the widest list: all twelve 2D and thirteen 3D area and bar names, plus Funnel,
		/// Pie2D, Pie3D, Polar2D and Radar2D. It still omits Line3D, Scatter3D and Surface3D, which
		/// IsAxisCategory accepts.
		/// </summary>
		private bool IsMarkerColorCategory(string chartType)
		{
			chartType = ChartTypeNames.FirstName(chartType);
			bool retValue = false;

			switch (chartType)
			{
				case "Area2D":
				case "AreaStacked2D":
				case "AreaStackedFloating2D":
				case "AreaStackedPercent2D":
				case "Bar2D":
				case "Bar2DHorizontal":
				case "BarStacked2D":
				case "BarStacked2DHorizontal":
				case "BarStackedFloating2D":
				case "BarStackedFloating2DHorizontal":
				case "BarStackedPercent2D":
				case "BarStackedPercent2DHorizontal":
				case "Area3D":
				case "AreaStacked3D":
				case "AreaStackedPercent3D":
				case "BarSimple3D":
				case "BarSimple3DHorizontal":
				case "BarStacked3D":
				case "BarStacked3DHorizontal":
				case "BarStackedFloating3D":
				case "BarStackedFloating3DHorizontal":
				case "BarStackedPercent3D":
				case "BarStackedPercent3DHorizontal":
				case "BarZCluster3D":
				case "BarZCluster3DHorizontal":
				case "Bubble2D":
				case "CandleStick2D":
				case "Funnel":
				case "Gantt2D":
				case "HighLow2D":
				case "Line2D":
				case "Pie2D":
				case "Pie3D":
				case "Polar2D":
				case "Radar2D":
				case "Range2D":
				case "Scatter2D":
				case "Volume2D":
					retValue = true;
					break;
				default:
					retValue = false;
					break;
			} // switch
			return retValue;
		} // IsMarkerColorCategory

		/// <summary>
		/// Only six names pass, all of them 2D, while area, bar, bubble, Gantt and scatter names
		/// return false. Radar2D appears here and in IsMarkerColorCategory but in no other list.
		/// </summary>
		private bool IsMarkerLineThicknessCategory(string chartType)
		{
			chartType = ChartTypeNames.FirstName(chartType);
			bool retValue = false;

			switch (chartType)
			{
				case "CandleStick2D":
				case "HighLow2D":
				case "Line2D":
				case "Radar2D":
				case "Range2D":
				case "Volume2D":
					retValue = true;
					break;
				default:
					retValue = false;
					break;
			} // switch
			return retValue;
		} // IsMarkerLineThicknessCategory
		#endregion
	}
}

/*
 * Answers per-chart-type questions for the wizard's marker and series settings, and tells whether
 * the chart's marker colors still equal its selected built-in palette. Each chart-type check is
 * its own switch over exact type names, so a change to one list does not reach the others. The pie
 * and polar checks first pass the name through ChartTypeNames.FirstName, while the marker label,
 * outline, series count and radar checks match the string as given. CheckIsColorListDirty shares
 * the paletteColorList field with the palette builders: it clears the list, runs the one builder
 * chosen by SeriesDefaults.PaletteType, then compares the result with MarkerColorList by length
 * and by ARGB value at each index.
 */
using System;
using System.Windows.Forms;
using System.Drawing;
using System.Drawing.Design;

using SolvoTro.IxsaVex.Charting;
using SolvoTro.IxsaVex.Design;


namespace SolvoTro.IxsaVex.Designer
{
	public partial class VBChartWizard : WizardBaseChartDesigner
	{
		/// <summary>
		/// Decides whether marker labels apply to the given chart type. Names are matched exactly
		/// and case-sensitively; an unlisted or null name falls through to false, the same answer
		/// as the 3D area and bar types.
		/// </summary>
		private bool IsMarkerLabelsOnCategory( string chartType )
		{ 
			bool returnVal = false;
			// The name is switched on as passed, with no ChartTypeNames.FirstName call as in
			// IsPie2D or IsPolar, so it must already be the exact type name for any case to match.
			switch( chartType )
			{
				case "Area2D":
				case "AreaStacked2D" :  
				case "AreaStackedFloating2D" : 
				case "AreaStackedPercent2D" :
				case "Bar2D" :
				case "Bar2DHorizontal" :
				case "BarStacked2D" :
				case "BarStacked2DHorizontal" :
				case "BarStackedFloating2D" :
				case "BarStackedFloating2DHorizontal" :
				case "BarStackedPercent2D" :
				case "BarStackedPercent2DHorizontal" :
					returnVal = true;
					break;
				// The 3D area and bar variants are listed explicitly even though they give the
				// same result as the default, so every known chart type appears by name.
				case "Area3D":
				case "AreaStacked3D" :
				case "AreaStackedPercent3D" :
				case "BarSimple3D" :
				case "BarSimple3DHorizontal" :
				case "BarStacked3D" :
				case "BarStacked3DHorizontal" :
				case "BarStackedFloating3D" :
				case "BarStackedFloating3DHorizontal" :
				case "BarStackedPercent3D" :
				case "BarStackedPercent3DHorizontal" :
				case "BarZCluster3D" :
				case "BarZCluster3DHorizontal" :
					returnVal = false;
					break;
				case "Bubble2D" :
					returnVal = true;
					break;
				case "CandleStick2D" :
					returnVal = true;
					break;
				case "Funnel" :
					returnVal = true;	
					break;
				// Gantt2D is the only type with 2D in its name that gets false here; every other
				// 2D type in this switch gives true.
				case "Gantt2D" :
					returnVal = false;
					break;
				case "HighLow2D" :
					returnVal = true;
					break;
				case "Line2D" :
					returnVal = true;	
					break;
				case "Line3D" :
					returnVal = false;
					break;
				case "Pie2D" :
					returnVal = true;
					break;
				// Pie3D is the only 3D type that gets true; Line3D, Scatter3D and Surface3D below
				// all give false.
				case "Pie3D" :
					returnVal = true;
					break;
				case "Polar2D" :
					returnVal = true;	
					break;
				case "Radar2D" :
					returnVal = true;
					break;
				case "Range2D" :
					returnVal = true;
					break;
				case "Scatter2D" :
					returnVal = true;	
					break;
				case "Scatter3D" :
					returnVal = false;
					break;
				case "Surface3D" :
					returnVal = false;
					break;
				case "Volume2D" :
					returnVal = true;
					break;
			}
			return returnVal;
		}		
		
		/*-----------------*/
		/* MARKER PROPERTY */
		/*-----------------*/
		private bool IsMarkerOutlineCategory( string chartType )
		{ 
			// This switch also has no default and no FirstName call, so an unlisted, null or
			// differently written name returns false. Every type with 3D in its name returns true
			// here, while CandleStick2D, HighLow2D, Line2D, Range2D, Volume2D, Polar2D, Radar2D,
			// Funnel and Gantt2D return false.
			bool returnVal = false;
			switch( chartType)
			{
				case "Area2D":
				case "AreaStacked2D" :
				case "AreaStackedFloating2D" :
				case "AreaStackedPercent2D" :
				case "Bar2D" :
				case "Bar2DHorizontal" :
				case "BarStacked2D" :
				case "BarStacked2DHorizontal" :
				case "BarStackedFloating2D" :
				case "BarStackedFloating2DHorizontal" : 
				case "BarStackedPercent2D" :
				case "BarStackedPercent2DHorizontal" :
				case "Area3D":
				case "AreaStacked3D" :
				case "AreaStackedPercent3D" :
				case "BarSimple3D" :
				case "BarSimple3DHorizontal" :
				case "BarStacked3D" :
				case "BarStacked3DHorizontal" :
				case "BarStackedFloating3D" :
				case "BarStackedFloating3DHorizontal" :
				case "BarStackedPercent3D" :
				case "BarStackedPercent3DHorizontal" :
				case "BarZCluster3D" :
				case "BarZCluster3DHorizontal" :				
					returnVal = true;
					break;
				case "Bubble2D" :
					returnVal = true;
					break;
				case "CandleStick2D" :
					returnVal = false;
					break;		
				case "Funnel" :
					returnVal = false;
					break;
				case "Gantt2D" :
					returnVal = false;
					break;
				case "HighLow2D" :
					returnVal = false;
					break;
				case "Line2D" :
					returnVal = false;	
					break;
				case "Line3D" :
					returnVal = true;
					break;
				case "Pie2D" :
					returnVal = true;
					break;
				case "Pie3D" :
					returnVal = true;
					break;	
				case "Polar2D" :
					returnVal = false;	
					break;
				case "Radar2D" :
					returnVal = false;
					break;
				case "Range2D" :
					returnVal = false;
					break;
				case "Scatter2D" :
					returnVal = true;	
					break;
				case "Scatter3D" :
					returnVal = true;
					break;
				case "Surface3D" :
					returnVal = true;
					break;
				case "Volume2D" :
					returnVal = false;
					break;
				}
			
			return returnVal;
		}
		
		/*----------------*/
		/* SERIES PROPERTY */
		/*----------------*/
		private int NoOfDataSeriesCategory( string chartType )
		{
			// The starting -1 is also the answer for every listed type except Surface3D and the
			// two pie types, so an unknown or null name cannot be told apart from a known type by
			// the result alone. As in the two switches above, the name is not normalized first.
			int returnVal = -1;				
			switch( chartType)
			{
				case  "Area2D":
				case  "AreaStacked2D" :  
				case "AreaStackedFloating2D": 
				case  "AreaStackedPercent2D" :
				case  "Bar2D" :
				case  "Bar2DHorizontal" :
				case  "BarStacked2D":
				case "BarStacked2DHorizontal" :
				case "BarStackedFloating2D" :
				case "BarStackedFloating2DHorizontal" :
				case "BarStackedPercent2D" :
				case "BarStackedPercent2DHorizontal" :
				case "Area3D":
				case "AreaStacked3D" :
				case "AreaStackedPercent3D" :
				case "BarSimple3D" :
				case "BarSimple3DHorizontal" :
				case "BarStacked3D" :
				case "BarStacked3DHorizontal" :
				case "BarStackedFloating3D" :
				case "BarStackedFloating3DHorizontal" :
				case "BarStackedPercent3D" :
				case "BarStackedPercent3DHorizontal" :
				case "BarZCluster3D" :
				case "BarZCluster3DHorizontal" :	
				case "Bubble2D" :
				case "CandleStick2D" :
				case "Funnel" : 
				case "Gantt2D" : 
				case "HighLow2D" : 	
				case "Line2D" :
				case "Line3D" :
				case "Polar2D" :
				case "Radar2D" :
				case "Range2D" :
				case "Scatter2D" :
				case "Scatter3D" :
				case "Volume2D" :
					returnVal = -1;
					break;
				// Only three types get a fixed count: Surface3D gives 2, and Pie2D and Pie3D give
				// 1.
				case "Surface3D" :
					returnVal = 2;
					break;
				case "Pie2D" :
				case "Pie3D" :
					returnVal = 1;
					break;
			}
			
			return returnVal;			
		}
		
		/* PIE */
		private bool IsPie2D( string chartType )
		{
			// The match is made on FirstName's result rather than the raw string; only a result of
			// exactly "Pie2D" gives true, so a Pie3D chart gets false here.
			chartType = ChartTypeNames.FirstName(chartType);
			switch(chartType)
			{
				case "Pie2D" :
					return true;
				default :
					return false;
			}
		}
		
		/// <summary>
		/// This check is kept apart from IsPie2D, so code that must treat both pie types alike has
		/// to call both.
		/// </summary>
		private bool IsPie3D(string chartType)
		{
			chartType = ChartTypeNames.FirstName(chartType);
			switch(chartType)
			{
				case "Pie3D":
					return true;
				default:
					return false;
			}
		}


		/* POLAR */
		private bool IsPolar(string chartType)
		{
			// Only Polar2D counts here; Radar2D is tested separately by IsRadar.
			chartType = ChartTypeNames.FirstName(chartType);
			switch( chartType )
			{		
				case "Polar2D" :
					return true;
				default:
					return false;
			}
		}
		
		/* RADAR */
		private  bool IsRadar(string chartType)
		{ 	
			// Unlike IsPolar and the pie checks, the name is not passed through
			// ChartTypeNames.FirstName here, so only the raw string "Radar2D" gives true.
			switch( chartType)
			{		
				case "Radar2D" :
					return true;
				default :
					return false;
			}
		}	
		
		/* Is color list dirty */
		private bool CheckIsColorListDirty()
		{
			// The list is rebuilt from empty on every call; without the Clear, the palette would
			// be appended to the previous call's colors and the count check below would always
			// report a change.
			paletteColorList.Clear();   

			// Each Set...Colors method only appends to paletteColorList, so exactly one of them
			// must run after the Clear above; adding a new palette type means adding both a case
			// here and a builder method whose order matches the chart's own palette.
			switch( gsWizardChart.Chart.SeriesDefaults.PaletteType)
			{
				case PaletteType.NativeDefault:
					SetDefaultColors();
					break;
				case PaletteType.NativeAutumn:
					SetAutumnColors();
					break;
				case PaletteType.NativePastel:
					SetPastelColors();
					break;
				case PaletteType.NativeGrayscale1:
					SetGrayscale1Colors();
					break;
				case PaletteType.NativeGrayscale2:
					SetGrayscale2Colors();
					break;	
				case PaletteType.NativeGrayscale3:
					SetGrayscale3Colors();
					break;
				case PaletteType.NativeOcean:
					SetOceanColors();
					break;
				case PaletteType.NativeSpicey:
					SetSpiceyColors();
					break;
				case PaletteType.NativeRainbow:
					SetRainbowColors();
					break;
				case PaletteType.NativeBlueSkys:
					SetBlueSkysColors();
					break;
				case PaletteType.NativeSequentialYellowGreen:
					SetSequentialYellowGreenColors();
					break;
				case PaletteType.NativeSequentialBlue:
					SetSequentialBlueColors();
					break;
				case PaletteType.NativeSequentialBlueViolet:
					SetSequentialBlueVioletColors();
					break;
				case PaletteType.NativeSequentialGreen:
					SetSequentialGreenColors();
					break;
				case PaletteType.NativeSequentialPinkViolet:
					SetSequentialPinkVioletColors();
					break;
				case PaletteType.NativeSequentialRed:
					SetSequentialRedColors();
					break;
				case PaletteType.NativeSequentialYellowRed:
					SetSequentialYellowRedColors();
					break;
				case PaletteType.NativeDivergeVioletGreen:
					SetDivergeVioletGreenColors();
					break;
				case PaletteType.NativeDivergeBrownBlue:
					SetDivergeBrownBlueColors();
					break;
				case PaletteType.NativeDivergePinkGreen:
					SetDivergePinkGreenColors();
					break;
				case PaletteType.NativeDivergeRustBlue:
					SetDivergeRustBlueColors();
					break;
				case PaletteType.NativeDivergeRedViolet:
					SetDivergeRedVioletColors();
					break;
				case PaletteType.NativeStoneWashed:
					SetStoneWashedColors();
					break;
				case PaletteType.NativeWebSafe:
					SetWebSafeColors();
					break;
				case PaletteType.NativePrimary:
					SetPrimaryColors();
					break;
				case PaletteType.NativeGarden:
					SetGardenColors();
					break;
				case PaletteType.NativeWarm:
					SetWarmColors();
					break;
				case PaletteType.NativeRich:
					SetRichColors();
					break;
				case PaletteType.NativeNeon:
					SetNeonColors();
					break;					
				case PaletteType.NativeSolvoTro:
					SetSolvoTroColors();
					break;
				case PaletteType.NativeMetals:
					SetMetalsColors();
					break;
				case PaletteType.NativeCool:
					SetCoolColors();
					break;
				case PaletteType.NativeBeach:
					SetBeachColors();
					break;
				case PaletteType.NativeEarthtones:
					SetEarthtonesColors();
					break;
				case PaletteType.NativeProduce:
					SetProduceColors();
					break;
				case PaletteType.NativeVibrant:
					SetVibrantColors();
					break;
				// A palette type with no case here leaves paletteColorList empty, so the result is
				// dirty whenever MarkerColorList has any entries and clean only when it is also
				// empty.
				default:
					break;
			}

			// Any difference in length counts as customized, so a user who only appended or
			// removed colors is caught here before the per-index comparison; this also keeps the
			// loop below from indexing past the end of MarkerColorList.
			if( paletteColorList.Count != gsWizardChart.Chart.SeriesDefaults.MarkerColorList.Count)
				return true;

			// Each entry is cast to Color before the comparison, so both lists must hold only
			// Color values; the first index whose ARGB values differ ends the check with true.
			for( int i=0 ; i<paletteColorList.Count; i++)
			{
				// Colors are compared by their ARGB values, so Red and FromArgb(255, 0, 0) match.
				if( ((Color)paletteColorList[i]).ToArgb() != ((Color)gsWizardChart.Chart.SeriesDefaults.MarkerColorList[i]).ToArgb())
					return (true);
			}
			// Reached only when the lengths match and every index matched. For example, a
			// Grayscale1 chart whose MarkerColorList holds the same 9 grays, black first, is
			// reported clean, while a 10th color makes it dirty at the length check.
			return false;
		}
		
		/* Predefined Color Palette */
		private void SetAutumnColors()
		{
			// These 12 Add calls define the Autumn palette for the dirty check; adding, removing
			// or reordering one changes which MarkerColorList counts as unchanged.
			paletteColorList.Add(Color.Gold);
			paletteColorList.Add(Color.DarkOrange);
			paletteColorList.Add(Color.OrangeRed);
			paletteColorList.Add(Color.Chocolate);
			paletteColorList.Add(Color.FromArgb(255, 247, 2));
			paletteColorList.Add(Color.Red);
			paletteColorList.Add(Color.DarkRed);
			paletteColorList.Add(Color.Goldenrod);
			paletteColorList.Add(Color.Khaki);
			paletteColorList.Add(Color.SaddleBrown);
			paletteColorList.Add(Color.BurlyWood);
			paletteColorList.Add(Color.LightYellow);
		}
		/// <summary>
		/// Sixteen entries, each with one channel at 152 and another at 255; the listed order is
		/// the order MarkerColorList must keep to count as unchanged.
		/// </summary>
		private void SetPastelColors()
		{
			paletteColorList.Add(Color.FromArgb(205, 152, 255));
			paletteColorList.Add(Color.FromArgb(255, 152, 202));
			paletteColorList.Add(Color.FromArgb(255, 152, 168));
			paletteColorList.Add(Color.FromArgb(255, 171, 152));
			paletteColorList.Add(Color.FromArgb(255, 205, 152));
			paletteColorList.Add(Color.FromArgb(255, 240, 152));
			paletteColorList.Add(Color.FromArgb(236, 255, 152));
			paletteColorList.Add(Color.FromArgb(202, 255, 152));
			paletteColorList.Add(Color.FromArgb(168, 255, 152));
			paletteColorList.Add(Color.FromArgb(152, 255, 171));
			paletteColorList.Add(Color.FromArgb(152, 255, 205));
			paletteColorList.Add(Color.FromArgb(152, 255, 240));
			paletteColorList.Add(Color.FromArgb(152, 202, 255));
			paletteColorList.Add(Color.FromArgb(152, 168, 255));
			paletteColorList.Add(Color.FromArgb(171, 152, 255));
			paletteColorList.Add(Color.FromArgb(152, 236, 255));
		}
		/// <summary>
		/// Nine grays stepping by 30, where entry k is FromArgb(30k, 30k, 30k) for k from 0 to 8,
		/// so the list runs 0, 30, ... 240 and never reaches 255. FromArgb with three arguments
		/// gives full alpha, so the first entry equals Color.Black by ARGB.
		/// </summary>
		private void SetGrayscale1Colors()
		{
			paletteColorList.Add(Color.FromArgb(0, 0, 0));
			paletteColorList.Add(Color.FromArgb(30, 30, 30));
			paletteColorList.Add(Color.FromArgb(60, 60, 60));
			paletteColorList.Add(Color.FromArgb(90, 90, 90));
			paletteColorList.Add(Color.FromArgb(120, 120, 120));
			paletteColorList.Add(Color.FromArgb(150, 150, 150));
			paletteColorList.Add(Color.FromArgb(180, 180, 180));
			paletteColorList.Add(Color.FromArgb(210, 210, 210));
			paletteColorList.Add(Color.FromArgb(240, 240, 240));
		}
		/// <summary>
		/// Thirteen grays stepping by 20, from 0 at index 0 to 240 at index 12; the same end points
		/// as Grayscale1 with finer steps.
		/// </summary>
		private void SetGrayscale2Colors()
		{
			paletteColorList.Add(Color.FromArgb(0, 0, 0));
			paletteColorList.Add(Color.FromArgb(20, 20, 20));
			paletteColorList.Add(Color.FromArgb(40, 40, 40));
			paletteColorList.Add(Color.FromArgb(60, 60, 60));
			paletteColorList.Add(Color.FromArgb(80, 80, 80));
			paletteColorList.Add(Color.FromArgb(100, 100, 100));
			paletteColorList.Add(Color.FromArgb(120, 120, 120));
			paletteColorList.Add(Color.FromArgb(140, 140, 140));
			paletteColorList.Add(Color.FromArgb(160, 160, 160));
			paletteColorList.Add(Color.FromArgb(180, 180, 180));
			paletteColorList.Add(Color.FromArgb(200, 200, 200));
			paletteColorList.Add(Color.FromArgb(220, 220, 220));
			paletteColorList.Add(Color.FromArgb(240, 240, 240));
		}	
		/// <summary>
		/// Seventeen grays stepping by 15, from 0 to 240 at index 16; the three grayscale palettes
		/// differ only in step size and therefore in length, so the length check alone tells them
		/// apart.
		/// </summary>
		private void SetGrayscale3Colors()
		{
			paletteColorList.Add(Color.FromArgb(0, 0, 0));
			paletteColorList.Add(Color.FromArgb(15, 15, 15));
			paletteColorList.Add(Color.FromArgb(30, 30, 30));
			paletteColorList.Add(Color.FromArgb(45, 45, 45));
			paletteColorList.Add(Color.FromArgb(60, 60, 60));
			paletteColorList.Add(Color.FromArgb(75, 75, 75));
			paletteColorList.Add(Color.FromArgb(90, 90, 90));
			paletteColorList.Add(Color.FromArgb(105, 105, 105));
			paletteColorList.Add(Color.FromArgb(120, 120, 120));
			paletteColorList.Add(Color.FromArgb(135, 135, 135));
			paletteColorList.Add(Color.FromArgb(150, 150, 150));
			paletteColorList.Add(Color.FromArgb(165, 165, 165));
			paletteColorList.Add(Color.FromArgb(180, 180, 180));
			paletteColorList.Add(Color.FromArgb(195, 195, 195));
			paletteColorList.Add(Color.FromArgb(210, 210, 210));
			paletteColorList.Add(Color.FromArgb(225, 225, 225));
			paletteColorList.Add(Color.FromArgb(240, 240, 240));
		}			
		private void SetOceanColors()
		{
			paletteColorList.Add(Color.Aquamarine);
			paletteColorList.Add(Color.MediumAquamarine);
			paletteColorList.Add(Color.Turquoise);
			paletteColorList.Add(Color.LightGreen);
			paletteColorList.Add(Color.Aqua);
			paletteColorList.Add(Color.MediumSpringGreen);
			paletteColorList.Add(Color.DeepSkyBlue);
			paletteColorList.Add(Color.PaleGreen);
			paletteColorList.Add(Color.LightBlue);
			paletteColorList.Add(Color.DodgerBlue);
			paletteColorList.Add(Color.Blue );
			paletteColorList.Add(Color.Navy);
		}
		private void SetDefaultColors()
		{
			// This builds 20 entries, indices 0 through 19, so a chart on the default palette is
			// clean only when its MarkerColorList holds exactly these 20 colors in this order.
			for( int i=0; i<20; i++)
			{
				paletteColorList.Add(DefaultColors.GetColor( i ));
			}
		}
		/// <summary>
		/// Twelve named colors, the same count as Ocean and Autumn. DeepSkyBlue and DodgerBlue also
		/// appear in Ocean but at other indices, and the first entries differ, so a list built for
		/// one of these palettes is always dirty against the other.
		/// </summary>
		private void SetBlueSkysColors()
		{
			paletteColorList.Add(Color.RoyalBlue);
			paletteColorList.Add(Color.DeepSkyBlue);
			paletteColorList.Add(Color.Blue);
			paletteColorList.Add(Color.Aqua);
			paletteColorList.Add(Color.LightSkyBlue);
			paletteColorList.Add(Color.Navy);
			paletteColorList.Add(Color.PowderBlue);
			paletteColorList.Add(Color.DodgerBlue);
			paletteColorList.Add(Color.Lavender);
			paletteColorList.Add(Color.SlateBlue);
			paletteColorList.Add(Color.MediumBlue);
			paletteColorList.Add(Color.LightSteelBlue);
		}
		
		/// <summary>
		/// Unlike most palettes, this one mixes named colors with FromArgb values, and the Name
		/// comparison treats the two kinds differently, so each entry must be written in the same
		/// form the chart itself uses.
		/// </summary>
		private void SetSpiceyColors()
		{
			// Twelve entries. The blank lines split them into groups, but the dirty check sees one
			// flat list, so only the order of the Add calls matters.
			paletteColorList.Add(Color.Red);
			paletteColorList.Add(Color.FromArgb(255, 90, 0) );
			paletteColorList.Add(Color.Yellow);			

			paletteColorList.Add(Color.Firebrick);
			paletteColorList.Add(Color.FromArgb(250, 125, 35));
			
			paletteColorList.Add(Color.Crimson);
			paletteColorList.Add(Color.FromArgb(250, 176, 39));

			paletteColorList.Add(Color.FromArgb(206, 47, 43));
			
			paletteColorList.Add(Color.Gold);
			paletteColorList.Add(Color.FromArgb(255, 41, 77));

			paletteColorList.Add(Color.FromArgb(242, 231, 11));
			paletteColorList.Add(Color.FromArgb(255, 159, 149));
		}
	}
}

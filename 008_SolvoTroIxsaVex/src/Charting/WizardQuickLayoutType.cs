namespace SolvoTro.IxsaVex.Charting {
	/// <summary>
	/// Values step by ten and None is 10, so default(QuickLayoutType), which is 0, matches no
	/// named member.
	/// </summary>
	public enum QuickLayoutType {
		None = 10,
    LayoutGridLeftTitleTopLegendRight = 20,
    LayoutGridRightTitleTopLegendLeft = 30,
    LayoutGridLeftTitleBottomLegendRight = 40,
    LayoutGridRightTitleBottomLegendLeft = 50,
    LayoutGridMiddleTitleTopLegendBottom = 60,
    LayoutGridMiddleTitleBottomLegendTop = 70,
    LayoutGridBottomTitleTopLegendMiddle = 80,
    LayoutGridBottomTitleMiddleLegendTop = 90,
    LayoutGridTopTitleMiddleLegendBottom = 100,
    LayoutGridTopTitleBottomLegendMiddle = 110,
    LayoutNoLegend = 120,
    LayoutGridTitleBottom_LegendRightTopAlign = 130,
    LayoutGridTitleTop_LegendBottomCenterAlign = 140,
	}
  
}

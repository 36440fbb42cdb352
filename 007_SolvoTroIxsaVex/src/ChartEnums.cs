/*
 * Declares the enumerations that the charting code uses for its settings, such as chart and axis
 * kinds, palettes, gradients, borders, legends, markers, anchoring and image output modes, plus
 * EnvDTEVersion in the outer namespace. Many enums list extra names after their main members, and
 * most of these reuse an existing value, so the two names compare equal and converting the value
 * back to text yields only one of them. A few of those trailing names carry values of their own.
 * Several enums leave gaps or space their numbers apart, so code must not assume that members run
 * contiguously from zero.
 */
using System;

namespace SolvoTro.IxsaVex
{
	/// <summary>
	/// None is 0, so a field of this type that was never assigned reads as None.
	/// </summary>
	public enum EnvDTEVersion
	{
		None = 0,
		Version7_0_3300_0 = 1,
		Version8_0_0_0 = 2
	}
}

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// Startto180 is the same value as Between0and180, which is 0.
	/// </summary>
	internal enum AngleToDraw
	{
		Between0and180 = 0,
		Between180and360 = 1,
		AllBetween0and360 = 2,
		// other names for the values above, and values only the callers name
		Startto180 = Between0and180
	}

	public enum AngularUnits
	{
		Degrees = 0,
		Radians = 1
	}

	/// <summary>
	/// Integer, Simple and Data all equal Category (0), and Value, Numeric and None equal
	/// ValueLinear (2), so AxisMode.None is not the zero default. A switch can hold only one case
	/// label per value, so an alias cannot appear as a separate case beside the member it copies.
	/// </summary>
	public enum AxisMode
	{
		Category = 0,
		Date = 1,
		ValueLinear = 2,
		ValueLog = 3,
		// other names for the values above, and values only the callers name
		Integer = Category,
		Simple = Category,
		Data = Category,
		Value = ValueLinear,
		Numeric = ValueLinear,
		None = ValueLinear,
		TimeSpan = Date
	}

	/// <summary>
	/// Auto and NearAxis are both 0, the same as Variable, so all three are also the default of an
	/// unassigned field.
	/// </summary>
	public enum AxisPositionType
	{
		Variable = 0,
		Left = 1,
		Right = 2,
		Top = 3,
		Bottom = 4,
		// other names for the values above, and values only the callers name
		Auto = Variable,
		NearAxis = Variable
	}

	public enum AxisScaleType
	{
		ZeroOrigin = 0,
		BestFit = 1,
		UserDefined = 2,
		AutoRound = 3,
		SmartScaling = 4
	}

	/// <summary>
	/// The values skip 2, so (AxisTypes)2 is not a defined member, and counting from 0 to the
	/// number of members does not reach every value.
	/// </summary>
	[CLSCompliant(true)]
	public enum AxisTypes
	{
		X = 0,
		Y = 1,
		XPrime = 3,
		YPrime = 4,
		Angle = 5,
		Radius = 6,
		Pie = 7,
		X3D = 8,
		Y3D = 9,
		Z3D = 10,
		Radar = 11,
		Funnel = 12
	}

	[CLSCompliant(true)]
	public enum BackgroundType
	{
		Simple = 0,
		Gradient = 1,
		Image = 2,
		Texture = 3,
		Pattern = 4
	}

	/// <summary>
	/// Solid and SingleLine are both 1, the same value as Simple.
	/// </summary>
	[CLSCompliant(true)]
	public enum BorderType
	{
		NoBorder = 0,
		Simple = 1,
		Texture = 2,
		// other names for the values above, and values only the callers name
		Solid = Simple,
		SingleLine = Simple
	}

	public enum ButtonState
	{
		None = 0,
		Up = 1,
		Down = 2
	}

	/// <summary>
	/// QuadrantIV is 4 and no member uses 3, so the four quadrants are not the values 0 to 3.
	/// </summary>
	public enum CartesianQuadrant
	{
		QuadrantI = 0,
		QuadrantII = 1,
		QuadrantIII = 2,
		QuadrantIV = 4,
		PositiveYAxisLine = 5,
		NegativeYAxisLine = 6,
		PositiveXAxisLine = 7,
		NegativeXAxisLine = 8,
		OriginPoint = 9
	}

	/// <summary>
	/// The main members are spaced by 10 from 10 to 380, with Funnel (273), Gantt2D (275) and
	/// Radar2D (335) placed between them. Most trailing names reuse those values. Gantt3D (276) and
	/// Cylinder (385) have values of their own, and 0, the default, is not a member.
	/// </summary>
	[CLSCompliant(true)]
	public enum ChartType
	{
		Area2D = 10,
		Area3D = 20,
		AreaStacked2D = 30,
		AreaStacked3D = 40,
		AreaStackedFloating2D = 50,
		AreaStackedPercent2D = 60,
		AreaStackedPercent3D = 70,
		Bar2D = 80,
		Bar2DHorizontal = 90,
		BarSimple3D = 100,
		BarSimple3DHorizontal = 110,
		BarStacked2D = 120,
		BarStacked2DHorizontal = 130,
		BarStacked3D = 140,
		BarStacked3DHorizontal = 150,
		BarStackedFloating2D = 160,
		BarStackedFloating2DHorizontal = 170,
		BarStackedFloating3D = 180,
		BarStackedFloating3DHorizontal = 190,
		BarStackedPercent2D = 200,
		BarStackedPercent2DHorizontal = 210,
		BarStackedPercent3D = 220,
		BarStackedPercent3DHorizontal = 230,
		BarZCluster3D = 240,
		BarZCluster3DHorizontal = 250,
		Bubble2D = 260,
		CandleStick2D = 270,
		Funnel = 273,
		Gantt2D = 275,
		HighLow2D = 280,
		Line2D = 290,
		Line3D = 300,
		Pie2D = 310,
		Pie3D = 320,
		Polar2D = 330,
		Radar2D = 335,
		Range2D = 340,
		Scatter2D = 350,
		Scatter3D = 360,
		Surface3D = 370,
		Volume2D = 380,
		// other names for the values above, and values only the callers name
		Pie = Pie2D,
		Bubble = Bubble2D,
		Polar = Polar2D,
		Candle = CandleStick2D,
		CandlePick = CandleStick2D,
		Radar = Radar2D,
		Stacked100 = BarStackedPercent2D,
		VerticalBar = Bar2D,
		Bar3D = BarSimple3D,
		Line = Line2D,
		Gantt3D = 276,
		Cylinder = 385
	}

	public enum ClipShape
	{
		Rectangle = 0,
		Circle = 1,
		Path = 2,
		Region = 3
	}

	[CLSCompliant(true)]
	public enum ContextMenuItem
	{
		None = 0,
		PropertyWindow = 1,
		PropertyPages = 2,
		Both = 3,
		AlternateContextMenu = 4,
		EnableFormContextMenu = 5
	}

	public enum CoupleToEdge
	{
		Bottom = 0,
		Left = 1,
		Right = 2,
		Top = 3
	}

	/// <summary>
	/// Location equals None (0).
	/// </summary>
	public enum CoupleToObject
	{
		None = 0,
		ChartTitle = 1,
		Grid = 2,
		Legend = 3,
		// other names for the values above, and values only the callers name
		Location = None
	}

	/// <summary>
	/// Axis is a separate value, 4, and is not an alias of any earlier member.
	/// </summary>
	internal enum DecorType
	{
		MajorTick = 0,
		MinorTick = 1,
		GridLine = 2,
		Label = 3,
		// other names for the values above, and values only the callers name
		Axis = 4
	}

	public enum DeleteASPNetTempFileMode
	{
		OnlyWebControlFiles = 0,
		AllTempFiles = 1
	}

	public enum DiagonalLightingStartPosition
	{
		TopLeft = 0,
		BottomLeft = 1
	}

	[CLSCompliant(true)]
	public enum EdgeEffectType
	{
		NoEdgeEffect = 0,
		DropShadow = 1,
		GradientDropShadow = 2,
		Raised = 3,
		Lowered = 4,
		Fade = 5
	}

	/// <summary>
	/// None, FixedValue, StError and StdDev reuse the values of Off, Fixed, Standard and
	/// StandardDeviation.
	/// </summary>
	public enum ErrorBarType
	{
		Off = 0,
		Fixed = 1,
		Percent = 2,
		Standard = 3,
		StandardDeviation = 4,
		UserDefined = 5,
		// other names for the values above, and values only the callers name
		None = Off,
		FixedValue = Fixed,
		StError = Standard,
		StdDev = StandardDeviation
	}

	public enum EventType
	{
		None = 0,
		MouseClick = 1,
		MouseMove = 2,
		MouseHover = 3,
		MouseWheel = 4
	}

	internal enum ExportTo
	{
		File = 0,
		Stream = 1
	}

	[CLSCompliant(true)]
	internal enum FillShape
	{
		Rect = 0,
		Ellipse = 1,
		Path = 2,
		Pie = 3
	}

	/// <summary>
	/// This is a flags enum with Top 1, Bottom 2, Left 4 and Right 8. Each combined name is the
	/// bitwise OR of its parts. For example, TopLeft is 1|4 = 5 and BottomLeftRight is 2|4|8 = 14.
	/// All equals 15, so single edges should be tested with a bitwise AND, not by equality.
	/// </summary>
	[Flags]
	public enum GSAnchorStyles
	{
		None = 0,
		Left = 4,
		Top = 1,
		Bottom = 2,
		Right = 8,
		TopLeft = 5,
		TopBottom = 3,
		LeftRight = 12,
		BottomRight = 10,
		TopRight = 9,
		BottomLeft = 6,
		BottomLeftTop = 7,
		LeftTopRight = 13,
		BottomTopRight = 11,
		BottomLeftRight = 14,
		BottomLeftTopRight = 15,
		// other names for the values above, and values only the callers name
		All = BottomLeftTopRight
	}

	/// <summary>
	/// The first member is 10, so the default 0 is not a named palette.
	/// </summary>
	public enum GifColorPalette
	{
		OctreeQuantized = 10,
		PaletteQuantized = 20,
		WebSafe = 30
	}

	[CLSCompliant(true)]
	public enum GradientType
	{
		VerticalBottomUp = 0,
		VerticalTopDown = 1,
		VerticalMiddleOut = 2,
		VerticalEdgesIn = 3,
		HorizontalLeftRight = 4,
		HorizontalRightLeft = 5,
		HorizontalMiddleOut = 6,
		HorizontalEdgesIn = 7,
		DiagonalBottomLeftUpStartAt = 8,
		DiagonalBottomLeftUpEndAt = 9,
		DiagonalBottomLeftUpMiddleOut = 10,
		DiagonalBottomLeftUpEdgesIn = 11,
		DiagonalTopLeftDownStartAt = 12,
		DiagonalTopLeftDownEndAt = 13,
		DiagonalTopLeftDownMiddleOut = 14,
		DiagonalTopLeftDownEdgesIn = 15,
		CornerFromTopLeft = 16,
		CornerFromTopRight = 17,
		CornerFromBottomRight = 18,
		CornerFromBottomLeft = 19,
		RadiallyCenterOut = 20,
		RadiallyEdgesIn = 21,
		ThreeDBubble = 22,
		// other names for the values above, and values only the callers name
		FromCenter = RadiallyCenterOut
	}

	public enum GridLineType
	{
		Circle = 0,
		Polygon = 1
	}

	/// <summary>
	/// Buffer is the same value as ByteStream (1).
	/// </summary>
	public enum ImageFileMode
	{
		WriteToDisk = 0,
		ByteStream = 1,
		// other names for the values above, and values only the callers name
		Buffer = ByteStream
	}

	[CLSCompliant(true)]
	public enum LegendBoxAlignment
	{
		LeftTop = 0,
		LeftCenter = 1,
		LeftBottom = 2,
		CenterTop = 3,
		CenterBottom = 4,
		RightTop = 5,
		RightCenter = 6,
		RightBottom = 7
	}

	/// <summary>
	/// SeriesIcons and AutoFill equal IconsOn (0), BoxesDefault equals BoxesOn, and None equals
	/// Off, which is 2, not 0.
	/// </summary>
	[CLSCompliant(true)]
	public enum LegendBoxMode
	{
		IconsOn = 0,
		BoxesOn = 1,
		Off = 2,
		// other names for the values above, and values only the callers name
		BoxesDefault = BoxesOn,
		SeriesIcons = IconsOn,
		None = Off,
		AutoFill = IconsOn
	}

	public enum LimitFillMode
	{
		Off = 0,
		Outside = 1,
		Inside = 2
	}

	public enum LimitLineMode
	{
		Off = 0,
		HighLine = 1,
		LowLine = 2,
		Both = 3
	}

	[CLSCompliant(true)]
	public enum MarkerFillType
	{
		Solid = 0,
		Gradient = 1,
		Pattern = 2
	}

	/// <summary>
	/// None equals CurChartType (0), Rectangle and Cube3D both equal Bar, and Sphere3D equals
	/// Scatter.
	/// </summary>
	[CLSCompliant(true)]
	public enum MarkerType
	{
		CurChartType = 0,
		Bar = 1,
		Line = 2,
		Scatter = 3,
		Area = 4,
		Pie = 5,
		Stick = 6,
		Range = 7,
		HighLow = 8,
		CandleStick = 9,
		Bubble = 10,
		Polar = 11,
		Radar = 12,
		Gantt = 13,
		Funnel = 14,
		// other names for the values above, and values only the callers name
		None = CurChartType,
		Rectangle = Bar,
		Cube3D = Bar,
		Sphere3D = Scatter
	}

	/// <summary>
	/// Each Native name has the same value as the plain name it follows. BuiltIn equals Default
	/// (60), and EarthTones and Pastels equal Earthtones and Pastel. Custom (10) lies below every
	/// palette value, and 500 to 590 are values of their own. The default 0 is not a member.
	/// </summary>
	[CLSCompliant(true)]
	public enum PaletteType
	{
		Autumn = 20,
		Beach = 30,
		BlueSkys = 40,
		Cool = 50,
		Default = 60,
		DivergeBrownBlue = 80,
		DivergePinkGreen = 100,
		DivergeRedViolet = 120,
		DivergeRustBlue = 140,
		DivergeVioletGreen = 160,
		Earthtones = 165,
		Garden = 170,
		SolvoTro = 175,
		Grayscale1 = 180,
		Grayscale2 = 200,
		Grayscale3 = 220,
		Metals = 227,
		Neon = 234,
		Ocean = 240,
		Pastel = 260,
		Primary = 267,
		Produce = 274,
		Rainbow = 280,
		Rich = 290,
		SequentialBlue = 300,
		SequentialBlueViolet = 320,
		SequentialGreen = 340,
		SequentialPinkViolet = 360,
		SequentialRed = 380,
		SequentialYellowGreen = 400,
		SequentialYellowRed = 420,
		Spicey = 440,
		StoneWashed = 460,
		Vibrant = 467,
		Warm = 474,
		WebSafe = 480,
		// other names for the values above, and values only the callers name
		NativeAutumn = Autumn,
		NativeBeach = Beach,
		NativeBlueSkys = BlueSkys,
		NativeCool = Cool,
		NativeDefault = Default,
		NativeDivergeBrownBlue = DivergeBrownBlue,
		NativeDivergePinkGreen = DivergePinkGreen,
		NativeDivergeRedViolet = DivergeRedViolet,
		NativeDivergeRustBlue = DivergeRustBlue,
		NativeDivergeVioletGreen = DivergeVioletGreen,
		NativeEarthtones = Earthtones,
		NativeGarden = Garden,
		NativeSolvoTro = SolvoTro,
		NativeGrayscale1 = Grayscale1,
		NativeGrayscale2 = Grayscale2,
		NativeGrayscale3 = Grayscale3,
		NativeMetals = Metals,
		NativeNeon = Neon,
		NativeOcean = Ocean,
		NativePastel = Pastel,
		NativePrimary = Primary,
		NativeProduce = Produce,
		NativeRainbow = Rainbow,
		NativeRich = Rich,
		NativeSequentialBlue = SequentialBlue,
		NativeSequentialBlueViolet = SequentialBlueViolet,
		NativeSequentialGreen = SequentialGreen,
		NativeSequentialPinkViolet = SequentialPinkViolet,
		NativeSequentialRed = SequentialRed,
		NativeSequentialYellowGreen = SequentialYellowGreen,
		NativeSequentialYellowRed = SequentialYellowRed,
		NativeSpicey = Spicey,
		NativeStoneWashed = StoneWashed,
		NativeVibrant = Vibrant,
		NativeWarm = Warm,
		NativeWebSafe = WebSafe,
		BuiltIn = Default,
		EarthTones = Earthtones,
		Pastels = Pastel,
		Custom = 10,
		BandedAutumn = 500,
		Fire = 510,
		Fresh = 520,
		Hills = 530,
		Meadows = 540,
		NewspaperInk = 550,
		Oasis = 560,
		RedPurples = 570,
		SandyBeach = 580,
		Valencia = 590
	}

	/// <summary>
	/// External equals Outside (1), while Horizontal (3) and Tangential (4) are values of their
	/// own.
	/// </summary>
	public enum PieLabelLocation
	{
		Inside = 0,
		Outside = 1,
		SmartLabels = 2,
		// other names for the values above, and values only the callers name
		External = Outside,
		Horizontal = 3,
		Tangential = 4
	}

	internal enum PieQuadrant
	{
		LeftTop = 0,
		LeftBottom = 1,
		RightTop = 2,
		RightBottom = 3
	}

	public enum PieUnits
	{
		Value = 0,
		Percent = 1
	}

	public enum PolarAxisPositionType
	{
		Left = 0,
		Right = 1,
		Top = 2,
		Bottom = 3,
		UseStartAngle = 4
	}

	[CLSCompliant(true)]
	public enum PositionEffect
	{
		Center = 0,
		Stretch = 1,
		Tile = 2
	}

	public enum Projection
	{
		Axonometric = 0,
		Perspective = 1
	}
}

// Enums the callers use, with the members as the callers name them.
using System;

namespace SolvoTro.IxsaVex.SeriesData
{
	/// <summary>The parts of a series' data: values per component and data point, and labels.</summary>
	public enum SeriesComponent
	{
		/// <summary>
		/// Aliases below share a value with a named member (XLabelRawText, Labels and XLabels equal
		/// Label; XValues equals X; YValues equals Y), so Series keys them as the same component
		/// and reads or writes the same value list.
		/// </summary>
		X = 0,
		Y = 1,
		Z = 2,
		Label = 3,
		Angle = 4,
		Radius = 5,
		High = 6,
		Low = 7,
		Open = 8,
		Close = 9,
		Percent = 10,
		XLabelRawText = Label,
		SeriesNames = 11,
		DataPointsPerSeries = 12,
		LabelTextX = 13,
		LabelTextY = 14,
		LabelTextZ = 15,
		SeriesLabelsX = 16,
		SeriesLabelsY = 17,
		SeriesLabelsZ = 18,
		All = 19,
		XValues = X,
		YValues = Y,
		Labels = Label,
		XLabels = Label
	}
}

namespace SolvoTro.IxsaVex.Engine3D
{
	public enum Surface
	{
		Bottom = 0,
		Back = 1,
		Right = 2,
		Front = 3,
		Left = 4,
		Top = 5
	}
}

namespace SolvoTro.IxsaVex.Charting
{
	public enum TickMode
	{
		Off = 0,
		OnStartAtZero = 1,
		OnStartAtMinValue = 2
	}

	/// <summary>
	/// TickReach in AngularScaleDevice turns this into how far ticks reach past the radius. With a
	/// tick size of 10, OutsideAxis gives 10, ThroughAxis gives 5 and InsideAxis gives 0.
	/// </summary>
	public enum TickDrawStyle
	{
		ThroughAxis = 0,
		InsideAxis = 1,
		OutsideAxis = 2
	}

	public enum RotationDirection
	{
		Clockwise = 0,
		CounterClockwise = 1,
		Anticlockwise = CounterClockwise
	}

	public enum RelativeLocation
	{
		TopLeft = 0,
		TopMiddle = 1,
		TopRight = 2,
		BottomLeft = 3,
		BottomMiddle = 4,
		BottomRight = 5,
		LeftTop = 6,
		LeftMiddle = 7,
		LeftBottom = 8,
		RightTop = 9,
		RightMiddle = 10,
		RightBottom = 11
	}

	public enum SizeHandle
	{
		None = 0,
		UpperLeft = 1,
		Top = 2,
		UpperRight = 3,
		Right = 4,
		LowerRight = 5,
		Bottom = 6,
		LowerLeft = 7,
		Left = 8,
		Radius = 9
	}

	public enum RunTimeImagesFolderLocation
	{
		UnderDefaultWebSite = 0,
		UnderWebApplication = 1,
		UserDefined = 2
	}

	public enum PropertyPage
	{
		Series = 0,
		Axis = 1,
		Legend = 2,
		Title = 3,
		Gallery = 4,
		ThreeD = 5,
		System = 6,
		Annotation = 7,
		QuickLayout = 8,
		About = 9
	}

	public enum SymbolType
	{
		Shape = 0,
		Pattern = 1
	}

	public enum SymbolShape
	{
		Square = 0,
		Circle = 1,
		Diamond = 2,
		Triangle = 3,
		UpsideDownTriangle = 4,
		Pyramid = 5,
		XCross = 6
	}

	public enum SymbolPattern
	{
		PlusSign = 0,
		X = 1,
		PlusFilledDiamond = 2,
		XFilledSquared = 3,
		PlusFilledCircle = 4
	}

	public enum TrendType
	{
		StandardDeviation = 0,
		Mean = 1,
		TrendMinMax = 2,
		MovingAverage = 3,
		TrendStdDeviation = StandardDeviation
	}

	/// <summary>Axis mode constants of the plot code.</summary>
	public sealed class PlotModes
	{
		/// <summary>
		/// Because this is a const alias, code using AX_ORDINAL compiles to the same value as
		/// AxisMode.Category.
		/// </summary>
		public const AxisMode AX_ORDINAL = AxisMode.Category;

		private PlotModes() { }
	}
}

namespace SolvoTro.IxsaVex.Widgets
{
	public enum DeviceType
	{
		Gauge = 0,
		Slider = 1,
		Thermometer = 2,
		Meter = 3,
		StopLight = 4,
		/// <summary>
		/// DeviceSelector lists every other member in value order through Enum.GetValues and leaves
		/// out Custom.
		/// </summary>
		Custom = 5
	}

	public enum BulbType
	{
		Circle = 0,
		Rectangle = 1,
		Square = 2,
		Ellipse = 3
	}

	public enum NeedleType
	{
		Arrow = 0,
		Bar = 1,
		Notch = 2
	}

	public enum NeedlePosition
	{
		Inside = 0,
		Outside = 1
	}

	/// <summary>
	/// LinearNeedle uses Width as the needle's length for Left and Right, and Height for Top and
	/// Bottom. In Back, any value other than the first three acts as Bottom.
	/// </summary>
	public enum NeedleLocation
	{
		Left = 0,
		Right = 1,
		Top = 2,
		Bottom = 3
	}

	public enum MeterNeedleType
	{
		Default = 0,
		PinWithCap = 1,
		PinWithBaseCapEndCap = 2
	}

	public enum EndCapLocation
	{
		InsideScale = 0,
		OnScale = 1,
		OutsideScale = 2
	}

	/// <summary>
	/// LinearScaleDevice.PlaceScale treats any value not matched by its first three cases as
	/// Bottom.
	/// </summary>
	public enum ScalePosition
	{
		Left = 0,
		Right = 1,
		Top = 2,
		Bottom = 3
	}

	public enum ScaleOffsetDirection
	{
		/// <summary>
		/// Center matches no case in the scale placement switches, so the dial stays centred in its
		/// area.
		/// </summary>
		Center = 0,
		Left = 1,
		Right = 2,
		Top = 3,
		Bottom = 4
	}
}

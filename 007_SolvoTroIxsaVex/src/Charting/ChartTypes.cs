// What each chart type means for the chart: which axes it activates, the data range each axis gets, which
// series markers draw its series, its legend entries and icons, and the markers that may mix with it.
// The 3D types have no 3D drawing here: they draw as their 2D counterparts on the X and Y axes.
using System;
using System.Collections;
using System.Diagnostics;
using System.IO;
using System.Web;
using SolvoTro.IxsaVex.SeriesData;

namespace SolvoTro.IxsaVex.Charting
{
	public partial class ChartTypeBase
	{
		/// <summary>
		/// Groups the chart types by the axes they draw on. GetFamily maps Pie2D and Pie3D to Pie,
		/// Polar2D, Radar2D and Funnel to their own families, and every other type, 3D ones
		/// included, to Linear.
		/// </summary>
		internal enum Family { Linear, Pie, Polar, Radar, Funnel }

		/// <summary>
		/// Fixed by the constructor. Every switch in this class reads it, so one ChartTypeBase
		/// serves every chart type and differs only through this value.
		/// </summary>
		protected ChartType chartType;
		/// <summary>
		/// Stored by SetSupportData, which ActivateAxis calls. The parameterless
		/// ActivateOptionalAxis reads these two fields and does nothing while grid is still null.
		/// </summary>
		protected SeriesDrawingCollection seriesDrawingList;
		protected Grid grid;

		public ChartTypeBase(ChartType chartType)
		{
			this.chartType = chartType;
		}

		/// <summary>
		/// Always returns the base class; the chart type is carried only by the field.
		/// </summary>
		public static ChartTypeBase CreateChartType(ChartType chartType)
		{
			return new ChartTypeBase(chartType);
		}

		public ChartType GetChartType()
		{
			return chartType;
		}

		internal Family GetFamily()
		{
			switch (chartType)
			{
				case ChartType.Pie2D:
				case ChartType.Pie3D:
					return Family.Pie;
				case ChartType.Polar2D:
					return Family.Polar;
				case ChartType.Radar2D:
					return Family.Radar;
				case ChartType.Funnel:
					return Family.Funnel;
				default:
					return Family.Linear;
			}
		}

		/// <summary>
		/// Must run before the parameterless ActivateOptionalAxis can do anything, because that
		/// overload works only on what is stored here.
		/// </summary>
		public void SetSupportData(SeriesDrawingCollection seriesDrawingList, Grid grid)
		{
			this.seriesDrawingList = seriesDrawingList;
			this.grid = grid;
		}

		/// <summary>
		/// Any chart type that is not listed falls through to Bar, including the plain, stacked,
		/// floating and percent bar types.
		/// </summary>
		public MarkerType GetDefaultMarkerType()
		{
			switch (chartType)
			{
				case ChartType.Area2D: case ChartType.Area3D: case ChartType.AreaStacked2D: case ChartType.AreaStacked3D:
				case ChartType.AreaStackedFloating2D: case ChartType.AreaStackedPercent2D: case ChartType.AreaStackedPercent3D:
					return MarkerType.Area;
				case ChartType.Bubble2D: return MarkerType.Bubble;
				case ChartType.CandleStick2D: return MarkerType.CandleStick;
				case ChartType.Funnel: return MarkerType.Funnel;
				case ChartType.Gantt2D: return MarkerType.Gantt;
				case ChartType.HighLow2D: return MarkerType.HighLow;
				case ChartType.Line2D: case ChartType.Line3D: case ChartType.Surface3D: return MarkerType.Line;
				case ChartType.Pie2D: case ChartType.Pie3D: return MarkerType.Pie;
				case ChartType.Polar2D: return MarkerType.Polar;
				case ChartType.Radar2D: return MarkerType.Radar;
				case ChartType.Range2D: return MarkerType.Range;
				case ChartType.Scatter2D: case ChartType.Scatter3D: return MarkerType.Scatter;
				default: return MarkerType.Bar;
			}
		}

		/// <summary>The marker type the series draws with: its own, or the chart type's.</summary>
		internal MarkerType GetEffectiveMarkerType(SeriesDrawing sd)
		{
			// CurChartType on a series means "follow the chart". For example, on an Area2D chart a
			// series left at CurChartType draws as Area, while one set to Line draws as Line.
			return sd.MarkerType == MarkerType.CurChartType ? GetDefaultMarkerType() : sd.MarkerType;
		}

		/// <summary>On the X/Y chart types any X/Y marker may be mixed in; the others take only their own.</summary>
		public bool CanMarkerCoexist(MarkerType markerType)
		{
			// The marker type of the chart itself, or CurChartType, always fits. For example, Bar
			// on a Line2D chart passes the Linear check below and returns true, while Line on a
			// Pie2D chart returns false.
			if (markerType == MarkerType.CurChartType || markerType == GetDefaultMarkerType())
				return true;
			if (GetFamily() != Family.Linear)
				return false;
			return markerType != MarkerType.Pie && markerType != MarkerType.Polar && markerType != MarkerType.Radar && markerType != MarkerType.Funnel;
		}

		/// <summary>
		/// The twelve axes that ActivateAxis switches off before it turns on the ones the family
		/// uses.
		/// </summary>
		private static readonly AxisTypes[] allAxes =
		{
			AxisTypes.X, AxisTypes.Y, AxisTypes.XPrime, AxisTypes.YPrime, AxisTypes.Radius, AxisTypes.Angle,
			AxisTypes.Pie, AxisTypes.X3D, AxisTypes.Y3D, AxisTypes.Z3D, AxisTypes.Radar, AxisTypes.Funnel
		};

		/// <summary>
		/// The default branch returns AxisFunnel, so Funnel and any type that is not listed end
		/// there.
		/// </summary>
		private static AxisBase GetAxis(Grid grid, AxisTypes type)
		{
			switch (type)
			{
				case AxisTypes.X: return grid.AxisX;
				case AxisTypes.Y: return grid.AxisY;
				case AxisTypes.XPrime: return grid.AxisXPrime;
				case AxisTypes.YPrime: return grid.AxisYPrime;
				case AxisTypes.Radius: return grid.AxisRadial;
				case AxisTypes.Angle: return grid.AxisAngular;
				case AxisTypes.Pie: return grid.AxisPie;
				case AxisTypes.X3D: return grid.Axis3DX;
				case AxisTypes.Y3D: return grid.Axis3DY;
				case AxisTypes.Z3D: return grid.Axis3DZ;
				case AxisTypes.Radar: return grid.AxisRadar;
				default: return grid.AxisFunnel;
			}
		}

		/// <summary>Activates the axes the chart type draws on and deactivates the others.</summary>
		public void ActivateAxis(SeriesDrawingCollection list, Grid grid)
		{
			// With no grid, nothing is stored and no axis changes.
			if (grid == null)
				return;
			SetSupportData(list, grid);
			// Every axis is switched off first, so axes turned on by a previous chart type do not
			// stay active. The family switch below must come after this loop.
			foreach (AxisTypes type in allAxes)
			{
				AxisBase axis = GetAxis(grid, type);
				if (axis != null)
					axis.IsActive = false;
			}
			switch (GetFamily())
			{
				// Only the family's own axes are turned back on. The prime axes stay off here and
				// ActivateOptionalAxis decides them.
				case Family.Pie: grid.AxisPie.IsActive = true; break;
				case Family.Polar: grid.AxisRadial.IsActive = true; grid.AxisAngular.IsActive = true; break;
				case Family.Radar: grid.AxisRadar.IsActive = true; break;
				case Family.Funnel: grid.AxisFunnel.IsActive = true; break;
				default: grid.AxisX.IsActive = true; grid.AxisY.IsActive = true; break;
			}
			// the horizontal bar types and Gantt lay the X axis upright and the Y axis across
			bool across = IsHorizontal();
			// The prime axes follow the orientation of their primary axis. On Gantt2D, for
			// example, X and XPrime stand upright and Y and YPrime lie across.
			grid.AxisX.SetAxisHorizontal(!across);
			grid.AxisXPrime.SetAxisHorizontal(!across);
			grid.AxisY.SetAxisHorizontal(across);
			grid.AxisYPrime.SetAxisHorizontal(across);
			// This runs after the loop above has set XPrime and YPrime to false. For non-Linear
			// families it returns early, so those axes stay off.
			ActivateOptionalAxis(list, grid);
		}

		public void ActivateOptionalAxis()
		{
			ActivateOptionalAxis(seriesDrawingList, grid);
		}

		/// <summary>On the X/Y chart types the secondary axes are active while a series maps to them.</summary>
		public void ActivateOptionalAxis(SeriesDrawingCollection list, Grid grid)
		{
			// For Pie, Polar, Radar and Funnel the prime axes keep whatever state they already
			// had.
			if (grid == null || list == null || GetFamily() != Family.Linear)
				return;
			bool xPrime = false, yPrime = false;
			foreach (SeriesDrawing sd in list)
			{
				// OR over every series: a single series mapped to a prime axis activates it. An
				// empty list leaves both prime axes inactive.
				xPrime |= sd.MapToXPrime;
				yPrime |= sd.MapToYPrime;
			}
			grid.AxisXPrime.IsActive = xPrime;
			grid.AxisYPrime.IsActive = yPrime;
		}

		/// <summary>
		/// Gantt counts as horizontal along with the horizontal bar types, so its X axis stands
		/// upright.
		/// </summary>
		private bool IsHorizontal()
		{
			switch (chartType)
			{
				case ChartType.Bar2DHorizontal: case ChartType.BarSimple3DHorizontal: case ChartType.BarZCluster3DHorizontal:
				case ChartType.BarStacked2DHorizontal: case ChartType.BarStacked3DHorizontal:
				case ChartType.BarStackedFloating2DHorizontal: case ChartType.BarStackedFloating3DHorizontal:
				case ChartType.BarStackedPercent2DHorizontal: case ChartType.BarStackedPercent3DHorizontal:
				case ChartType.Gantt2D: case ChartType.Gantt3D:
					return true;
				default:
					return false;
			}
		}

		/// <summary>
		/// The percent types are not listed here. IsPercent covers them, and GetAxisData checks
		/// both.
		/// </summary>
		private bool IsStacked()
		{
			switch (chartType)
			{
				case ChartType.AreaStacked2D: case ChartType.AreaStacked3D: case ChartType.AreaStackedFloating2D:
				case ChartType.BarStacked2D: case ChartType.BarStacked2DHorizontal: case ChartType.BarStacked3D: case ChartType.BarStacked3DHorizontal:
				case ChartType.BarStackedFloating2D: case ChartType.BarStackedFloating2DHorizontal: case ChartType.BarStackedFloating3D: case ChartType.BarStackedFloating3DHorizontal:
					return true;
				default:
					return false;
			}
		}

		private bool IsPercent()
		{
			switch (chartType)
			{
				case ChartType.AreaStackedPercent2D: case ChartType.AreaStackedPercent3D:
				case ChartType.BarStackedPercent2D: case ChartType.BarStackedPercent2DHorizontal:
				case ChartType.BarStackedPercent3D: case ChartType.BarStackedPercent3DHorizontal:
					return true;
				default:
					return false;
			}
		}

		/// <summary>
		/// Marker types whose value axis is widened to include zero in GetAxisData.
		/// </summary>
		private static bool IsBarLike(MarkerType markerType)
		{
			return markerType == MarkerType.Bar || markerType == MarkerType.Area || markerType == MarkerType.Gantt;
		}

		/// <summary>The range of the data points to use: all of them when the range given is negative.</summary>
		public void CalcDataPointRange(int startDataPoint, int endDataPoint, int totalDataPoints, out int minDataPoint, out int maxDataPoint, out int totalCalc)
		{
			// A negative or reversed range selects every point. For example, a total of 10 with a
			// range of 5 to 3 gives 0 to 9.
			if (startDataPoint < 0 || endDataPoint < 0 || endDataPoint < startDataPoint)
			{
				minDataPoint = 0;
				// With no data points, the range is 0 to 0, so totalCalc is 1.
				maxDataPoint = Math.Max(0, totalDataPoints - 1);
			}
			else
			{
				minDataPoint = startDataPoint;
				// The end is clipped to the last point but is never below the start. With a total
				// of 10 and a range of 2 to 20, the result is 2 to 9. With a range of 12 to 20 it
				// is 12 to 12, past the data, so callers also bound their loops by the point
				// count.
				maxDataPoint = Math.Max(startDataPoint, Math.Min(endDataPoint, totalDataPoints - 1));
			}
			// Both branches keep minDataPoint ≤ maxDataPoint, so totalCalc is at least 1.
			totalCalc = maxDataPoint - minDataPoint + 1;
		}

		/// <summary>The smallest and largest value the axis must show, and the number of data points, over the
		/// series that belong to it.</summary>
		public void GetAxisData(AxisBase axis, SeriesDrawingCollection list, int startDataPoint, int endDataPoint, out double min, out double max, out int count)
		{
			// Extreme starting values let the first value seen replace both. If no value is seen,
			// min stays above max and is reset further down.
			min = double.MaxValue;
			max = double.MinValue;
			count = 0;
			SeriesComponent comp = axis.GetSeriesComponentType();
			// Stacking, percent, High/Low and the zero rule apply only on the Y axis of an X/Y
			// chart.
			bool valueAxis = comp == SeriesComponent.Y && GetFamily() == Family.Linear;
			// Per-point running sums for stacked values, kept apart by sign as StackValue keeps
			// them, so positive and negative stacks grow away from zero independently.
			Hashtable positive = new Hashtable(), negative = new Hashtable();
			bool includeZero = false;
			foreach (SeriesDrawing sd in list)
			{
				if (!axis.DoesSeriesBelongToAxis(sd))
					continue;
				Series series = sd.GetSeries();
				MarkerType markerType = GetEffectiveMarkerType(sd);
				// The largest of the series' drawn point count, its count for this axis's
				// component and its Y count.
				int points = Math.Max(sd.MaxDataPoints, Math.Max(series.DataPointCount(comp), series.DataPointCount(SeriesComponent.Y)));
				// The point count reported for the axis is the largest over the series that belong
				// to it.
				count = Math.Max(count, points);
				int first, last, total;
				CalcDataPointRange(startDataPoint, endDataPoint, points, out first, out last, out total);
				// A series without X values is placed by index, so the X axis spans index numbers.
				// For example, 12 points and no range give 0 to 11.
				if (comp == SeriesComponent.X && !series.HasComponent(SeriesComponent.X))
				{
					min = Math.Min(min, first);
					max = Math.Max(max, last);
					continue;
				}
				includeZero |= valueAxis && IsBarLike(markerType);
				SeriesComponent[] comps = { comp };
				// For these types the axis must cover the High and Low values rather than Y.
				// Without a High component the series falls back to its own component.
				if (valueAxis && (markerType == MarkerType.HighLow || markerType == MarkerType.CandleStick || markerType == MarkerType.Range || markerType == MarkerType.Gantt)
					&& series.HasComponent(SeriesComponent.High))
					comps = new SeriesComponent[] { SeriesComponent.High, SeriesComponent.Low };
				// The i < points bound stops past-the-data ranges from CalcDataPointRange.
				for (int i = first; i <= last && i < points; i++)
				{
					if (!sd.IsDataPointVisible(i))
						continue;
					foreach (SeriesComponent c in comps)
					{
						if (!series.HasValue(c, i))
							continue;
						double v = series.GetValue(c, i);
						// Stacked values only add to the sums here. The stack totals set min and
						// max after the loop.
						if (valueAxis && (IsStacked() || IsPercent()))
						{
							Hashtable sums = v >= 0 ? positive : negative;
							// For example, values 3 and −2 at the same point give positive[i] = 3
							// and negative[i] = −2.
							sums[i] = (sums[i] == null ? 0.0 : (double)sums[i]) + v;
							continue;
						}
						min = Math.Min(min, v);
						max = Math.Max(max, v);
					}
				}
			}
			// The percent types fix the axis at 0 to 100, or −100 to 100 as soon as any negative
			// value is stacked.
			if (valueAxis && IsPercent())
			{
				min = negative.Count > 0 ? -100 : 0;
				max = 100;
			}
			else if (valueAxis && IsStacked())
			{
				// The axis spans from the deepest negative stack to the tallest positive one, and
				// always includes zero. For example, series A with 3 and 5 and series B with 4 and
				// −2 give positive sums 7 and 5 and a negative sum −2, so the axis runs from −2 to
				// 7.
				min = max = 0;
				foreach (double v in positive.Values) max = Math.Max(max, v);
				foreach (double v in negative.Values) min = Math.Min(min, v);
			}
			// This happens only when no value was read, for example with no matching series. The
			// axis then collapses to 0 to 0.
			if (min > max)
			{
				min = 0;
				max = 0;
			}
			// Bars and areas grow from zero. For example, bar values from 5 to 9 give an axis from
			// 0 to 9.
			if (includeZero)
			{
				min = Math.Min(0, min);
				max = Math.Max(0, max);
			}
		}

		/// <summary>True when bars of several series stand side by side on the axis.</summary>
		public bool DoesContainSideBySideBars(AxisBase axis, SeriesDrawingCollection list)
		{
			// Pie, Polar, Radar and Funnel charts never report side-by-side bars.
			if (GetFamily() != Family.Linear)
				return false;
			foreach (SeriesDrawing sd in list)
			{
				MarkerType markerType = GetEffectiveMarkerType(sd);
				// Returns at the first series, in list order, that draws bars, Gantt bars,
				// candlesticks, high-low or range markers.
				if (markerType == MarkerType.Bar || markerType == MarkerType.Gantt || markerType == MarkerType.CandleStick || markerType == MarkerType.HighLow || markerType == MarkerType.Range)
					return true;
			}
			return false;
		}

		/// <summary>
		/// Sets the helper and the reconciled flag only. ReconcileSeriesDrawingList also adjusts
		/// the drawing properties and the conditions.
		/// </summary>
		public void ReconcileDataForAll(SeriesDrawingCollection list)
		{
			for (int i = 0; i < list.Count; i++)
			{
				SeriesDrawing sd = list.GetSeriesDrawing(i);
				sd.SetChartTypeHelper(this);
				sd.IsReconciled = ReconcileSeriesDataWithCheck(sd, i);
			}
		}

		/// <summary>The components the marker type needs.</summary>
		private static SeriesComponent[] GetRequiredComponents(MarkerType markerType)
		{
			// The list is never empty, so ReconcileSeriesDataWithCheck always takes at least one
			// count.
			switch (markerType)
			{
				case MarkerType.HighLow: return new SeriesComponent[] { SeriesComponent.High, SeriesComponent.Low };
				case MarkerType.CandleStick: return new SeriesComponent[] { SeriesComponent.High, SeriesComponent.Low, SeriesComponent.Open, SeriesComponent.Close };
				case MarkerType.Range: return new SeriesComponent[] { SeriesComponent.High, SeriesComponent.Low };
				case MarkerType.Gantt: return new SeriesComponent[] { SeriesComponent.High, SeriesComponent.Low };
				case MarkerType.Bubble: return new SeriesComponent[] { SeriesComponent.Y, SeriesComponent.Radius };
				case MarkerType.Polar: return new SeriesComponent[] { SeriesComponent.Angle, SeriesComponent.Radius };
				default: return new SeriesComponent[] { SeriesComponent.Y };
			}
		}

		/// <summary>True when the series has the data its marker type needs; sets the number of points it draws.</summary>
		public bool ReconcileSeriesDataWithCheck(SeriesDrawing sd, int index)
		{
			Series series = sd.GetSeries();
			// A series with no data is not reconciled, and its MaxDataPoints is left as it was.
			if (series == null)
				return false;
			SeriesComponent[] required = GetRequiredComponents(GetEffectiveMarkerType(sd));
			// The series draws as many points as its shortest required component. For example, a
			// candlestick series with 10 High, 10 Low, 9 Open and 10 Close values draws 9.
			int points = int.MaxValue;
			foreach (SeriesComponent comp in required)
			{
				if (!series.HasComponent(comp))
				{
					// One missing component makes the series draw nothing at all.
					sd.MaxDataPoints = 0;
					return false;
				}
				points = Math.Min(points, series.DataPointCount(comp));
			}
			sd.MaxDataPoints = points;
			return true;
		}

		/// <summary>A scatter series shows its symbols, since it draws no lines.</summary>
		public void ReconcileSeriesDrawingProperties(SeriesDrawing sd)
		{
			// These settings are only ever switched on here, never off.
			if (GetEffectiveMarkerType(sd) == MarkerType.Scatter && !sd.SymbolsOn)
				sd.SymbolsOn = true;
			if (GetEffectiveMarkerType(sd) == MarkerType.Stick && !sd.SticksOn)
				sd.SticksOn = true;
		}

		public void ReconcileSeriesDrawingList(SeriesDrawingCollection list)
		{
			for (int i = 0; i < list.Count; i++)
			{
				SeriesDrawing sd = list.GetSeriesDrawing(i);
				sd.SetChartTypeHelper(this);
				sd.IsReconciled = ReconcileSeriesDataWithCheck(sd, i);
				// Drawing properties change only for series whose data fits. The marker and line
				// conditions are rechecked for every series.
				if (sd.IsReconciled)
					ReconcileSeriesDrawingProperties(sd);
				ReconcileMarkerConditions(sd);
				ReconcileLineConditions(sd);
			}
		}

		/// <summary>Finds again the points whose marker conditions hold, for the marker type drawn.</summary>
		public void ReconcileMarkerConditions(SeriesDrawing sd)
		{
			// The chart type's default marker type is passed, not the series' own effective type.
			sd.CheckMarkerConditions(GetDefaultMarkerType());
		}

		/// <summary>Finds again the points whose line conditions hold.</summary>
		public void ReconcileLineConditions(SeriesDrawing sd)
		{
			sd.CheckLineConditions();
		}

		/// <summary>Builds the series markers of every reconciled series and adds them to the list.</summary>
		public void GenerateGridDrawingObjects(Grid grid, SeriesDrawingCollection list, Hashtable axisMap, ArrayList visualGridObjList, int startDataPoint, int endDataPoint)
		{
			// The counts include series that are not reconciled. They give each bar, Gantt or area
			// marker its slot n of total; for example, three reconciled bar series get 1 of 3, 2
			// of 3 and 3 of 3.
			int barTotal = 0, ganttTotal = 0, areaTotal = 0;
			foreach (SeriesDrawing sd in list)
			{
				MarkerType markerType = GetEffectiveMarkerType(sd);
				if (markerType == MarkerType.Bar) barTotal++;
				if (markerType == MarkerType.Gantt) ganttTotal++;
				if (markerType == MarkerType.Area) areaTotal++;
			}
			int barIndex = 0, ganttIndex = 0, areaIndex = 0;
			ArrayList seriesMarkers = new ArrayList();
			foreach (SeriesDrawing sd in list)
			{
				// Series whose data lacks a required component get no marker.
				if (!sd.IsReconciled)
					continue;
				SeriesMarkerBase marker = null;
				switch (GetEffectiveMarkerType(sd))
				{
					case MarkerType.Bar: marker = CreateBarMarker(grid, sd, axisMap, ++barIndex, barTotal); break;
					case MarkerType.Area: marker = CreateAreaMarker(grid, sd, axisMap, ++areaIndex, areaTotal); break;
					case MarkerType.Gantt: marker = new SeriesMarker2DGantt(grid, sd, axisMap, ++ganttIndex, ganttTotal); break;
					case MarkerType.Line: marker = new SeriesMarker2DLine(grid, sd, axisMap); break;
					case MarkerType.Scatter: marker = new SeriesMarker2DScatter(grid, sd, axisMap); break;
					case MarkerType.Stick: marker = new SeriesMarker2DStick(grid, sd, axisMap); break;
					case MarkerType.Range: marker = new SeriesMarker2DRange(grid, sd, axisMap); break;
					case MarkerType.HighLow: marker = new SeriesMarker2DHighLow(grid, sd, axisMap); break;
					case MarkerType.CandleStick: marker = new SeriesMarker2DCandleStick(grid, sd, axisMap); break;
					case MarkerType.Bubble: marker = CreateBubbleMarker(grid, sd, axisMap); break;
					// Pie3D is the only type drawn with the 3D pie marker.
					case MarkerType.Pie: marker = chartType == ChartType.Pie3D ? new SeriesMarker3DPie(grid, sd, axisMap) : new SeriesMarker2DPie(grid, sd, axisMap); break;
					case MarkerType.Funnel: marker = new SeriesMarkerFunnel(grid, sd, axisMap); break;
					case MarkerType.Polar: marker = new SeriesMarker2DPolar(grid, sd, axisMap); break;
					case MarkerType.Radar: marker = new SeriesMarker2DRadar(grid, sd, axisMap); break;
				}
				// Marker types that are not in the switch produce no marker and are skipped.
				if (marker == null)
					continue;
				// Each marker builds its own objects first. GenerateDependentGeometry runs only
				// after the loop, because stacked and radar shapes need all markers to exist.
				marker.GenerateDrawingObjects(startDataPoint, endDataPoint);
				visualGridObjList.Add(marker);
				seriesMarkers.Add(marker);
				// Pie and funnel charts draw only the first reconciled series.
				if (GetFamily() == Family.Pie || GetFamily() == Family.Funnel)
					break;
			}
			GenerateDependentGeometry(seriesMarkers, startDataPoint, endDataPoint);
		}

		/// <summary>The bubble marker, given the range of its series' radius values to scale its bubbles by.</summary>
		private static SeriesMarkerBase CreateBubbleMarker(Grid grid, SeriesDrawing sd, Hashtable axisMap)
		{
			SeriesMarker2DBubble marker = new SeriesMarker2DBubble(grid, sd, axisMap);
			Series series = sd.GetSeries();
			int count = series.DataPointCount(SeriesComponent.Radius);
			double min = double.MaxValue, max = double.MinValue;
			// The range covers every radius value, not just the data points in range.
			for (int i = 0; i < count; i++)
			{
				double radius = series.GetValue(SeriesComponent.Radius, i);
				min = Math.Min(min, radius);
				max = Math.Max(max, radius);
			}
			// With no radius values the range is left unset.
			if (count > 0)
				marker.SetRadiusRange(min, max);
			return marker;
		}

		private SeriesMarkerBase CreateBarMarker(Grid grid, SeriesDrawing sd, Hashtable axisMap, int n, int total)
		{
			// The chart type decides which bar marker draws a Bar series. Any type not listed,
			// such as a line chart with a bar series mixed in, gets the plain vertical bar.
			switch (chartType)
			{
				case ChartType.Bar2DHorizontal: case ChartType.BarSimple3DHorizontal: case ChartType.BarZCluster3DHorizontal:
					return new SeriesMarker2DBarHorz(grid, sd, axisMap, n, total);
				case ChartType.BarStacked2D: case ChartType.BarStacked3D:
					return new SeriesMarker2DBarStacked(grid, sd, axisMap, n, total);
				case ChartType.BarStacked2DHorizontal: case ChartType.BarStacked3DHorizontal:
					return new SeriesMarker2DBarStackedHorz(grid, sd, axisMap, n, total);
				case ChartType.BarStackedFloating2D: case ChartType.BarStackedFloating3D:
					return new SeriesMarker2DBarStackedFloating(grid, sd, axisMap, n, total);
				case ChartType.BarStackedFloating2DHorizontal: case ChartType.BarStackedFloating3DHorizontal:
					return new SeriesMarker2DBarStackedFloatingHorz(grid, sd, axisMap, n, total);
				case ChartType.BarStackedPercent2D: case ChartType.BarStackedPercent3D:
					return new SeriesMarker2DBarStackedPercent(grid, sd, axisMap, n, total);
				case ChartType.BarStackedPercent2DHorizontal: case ChartType.BarStackedPercent3DHorizontal:
					return new SeriesMarker2DBarStackedPercentHorz(grid, sd, axisMap, n, total);
				default:
					return new SeriesMarker2DBar(grid, sd, axisMap, n, total);
			}
		}

		private SeriesMarkerBase CreateAreaMarker(Grid grid, SeriesDrawing sd, Hashtable axisMap, int n, int total)
		{
			// Area series on non-stacked chart types get the plain area marker, which takes no
			// slot numbers.
			switch (chartType)
			{
				case ChartType.AreaStacked2D: case ChartType.AreaStacked3D:
					return new SeriesMarker2DAreaStacked(grid, sd, axisMap, n, total);
				case ChartType.AreaStackedFloating2D:
					return new SeriesMarker2DAreaStackedFloating(grid, sd, axisMap, n, total);
				case ChartType.AreaStackedPercent2D: case ChartType.AreaStackedPercent3D:
					return new SeriesMarker2DAreaStackedPercent(grid, sd, axisMap, n, total);
				default:
					return new SeriesMarker2DArea(grid, sd, axisMap);
			}
		}

		/// <summary>
		/// Only the X/Y and polar families draw an axis background.
		/// </summary>
		public bool DoesSupportAxisBackground()
		{
			return GetFamily() == Family.Linear || GetFamily() == Family.Polar;
		}

		public void GenerateAxisBackgroundDrawingObjects(Grid grid, ArrayList visualGridObjList)
		{
			// Inserted at the front of the list, ahead of every object already there.
			if (GetFamily() == Family.Polar)
				visualGridObjList.Insert(0, new AxisBackgroundPolar(grid));
			else
				visualGridObjList.Insert(0, new AxisBackgroundLinear(grid));
		}

		/// <summary>One legend entry per series shown in the legend; per data point of the first series for
		/// the pie and funnel.</summary>
		public void InstantiateLegendObjects(Legend legend, SeriesDrawingCollection list)
		{
			Family family = GetFamily();
			foreach (SeriesDrawing sd in list)
			{
				// The pie and funnel give one entry for each visible Y data point instead of one
				// per series.
				if (family == Family.Pie || family == Family.Funnel)
				{
					int points = sd.GetSeries().DataPointCount(SeriesComponent.Y);
					for (int i = 0; i < points; i++)
					{
						if (!sd.IsDataPointVisible(i))
							continue;
						if (family == Family.Funnel)
							legend.AddLegendObject(new LegendObjectFunnel(legend, sd, this, i, null));
						else
							legend.AddLegendObject(new LegendObjectPoint(legend, sd, this, i));
					}
					// Only the first series of the list is used, whether or not it shows in the
					// legend.
					return;
				}
				if (sd.DisplayInLegend)
					legend.AddLegendObject(new LegendObject(legend, sd, this));
			}
		}

		public MarkerIconBase CreateMarkerIcon(LegendObject legendObject, MarkerType markerType)
		{
			// CurChartType is resolved to the chart's own marker type before the icon is chosen.
			if (markerType == MarkerType.CurChartType)
				markerType = GetDefaultMarkerType();
			// Types that are not listed, such as Bar, Area, Gantt and Bubble, get the base icon.
			switch (markerType)
			{
				case MarkerType.Line:
				case MarkerType.Stick:
				case MarkerType.Radar:
				case MarkerType.Polar:
					return new MarkerIconLine(legendObject);
				case MarkerType.Scatter: return new MarkerIconScatter(legendObject);
				case MarkerType.Pie: return new MarkerIconPie(legendObject);
				case MarkerType.HighLow:
				case MarkerType.CandleStick:
					return new MarkerIconHighLow(legendObject);
				case MarkerType.Range: return new MarkerIconRange(legendObject);
				case MarkerType.Funnel: return new MarkerIconFunnel(legendObject);
				default: return new MarkerIconBase(legendObject);
			}
		}
	}

	/// <summary>A legend entry for one data point (pie slices): named by the point's label, in its colour.</summary>
	public class LegendObjectPoint : LegendObject
	{
		public LegendObjectPoint(Legend legend, SeriesDrawing sd, ChartTypeBase chartTypeHelper, int dataPoint)
			: base(legend, sd, chartTypeHelper, dataPoint)
		{
		}

		public override string GetName()
		{
			string label = GetSeries().GetSeries().GetLabel(SeriesComponent.Label, datapointIndex);
			// An unlabelled point is named by its index plus one; point 0 shows as "1".
			return label.Length > 0 ? label : (datapointIndex + 1).ToString();
		}

		public override System.Drawing.Color GetColor()
		{
			return GetSeries().GetDataPointColor(datapointIndex);
		}
	}

	/// <summary>Maps series to the extra axes of the grid's axis lists and prepares, reconciles and draws
	/// those axes beside the grid's own.</summary>
	public class AxisTypeListHelper
	{
		/// <summary>
		/// Set by GridInit. The other methods take their lists as parameters instead of reading
		/// them from this grid.
		/// </summary>
		private Grid grid;

		/// <summary>
		/// Gives each of the four axis lists its back-pointer. AxisXList's mapping and
		/// ArrangeEvenly methods read grid, so they need this call first.
		/// </summary>
		public void GridInit(Grid grid)
		{
			this.grid = grid;
			grid.AxisXList.grid = grid;
			grid.AxisYList.grid = grid;
			grid.AxisXPrimeList.grid = grid;
			grid.AxisYPrimeList.grid = grid;
		}

		/// <summary>The extra axes that go with the grid axis of the type.</summary>
		private static AxisTypeListBase GetList(AxisBase axis, AxisYList yList, AxisXList xList, AxisYPrimeList yPrimeList, AxisXPrimeList xPrimeList)
		{
			// Only the four X/Y axis types have extra lists. For any other axis the methods below
			// do nothing.
			switch (axis.GetAxisType())
			{
				case AxisTypes.X: return xList;
				case AxisTypes.Y: return yList;
				case AxisTypes.XPrime: return xPrimeList;
				case AxisTypes.YPrime: return yPrimeList;
				default: return null;
			}
		}

		public void PrepareAxisCoordinateSystem(AxisBase axis, System.Drawing.Rectangle rect, AxisYList yList, AxisXList xList, AxisYPrimeList yPrimeList, AxisXPrimeList xPrimeList)
		{
			AxisTypeListBase list = GetList(axis, yList, xList, yPrimeList, xPrimeList);
			if (list == null || list.Count == 0)
				return;
			// When AutoArrange is set, the offsets are spread first so that each extra axis
			// prepares with its final offset. All extra axes share the rect of the main axis.
			if (list.AutoArrange)
				list.ArrangeEvenly();
			foreach (AxisBase extra in list)
				extra.PrepareAxisCoordinateSystem(rect);
		}

		public void ReconcileAxisToData(AxisBase axis, SeriesDrawingCollection seriesDrawingList, ChartTypeBase chartTypeHelper, int startDataPoint, int endDataPoint,
			AxisYList yList, AxisXList xList, AxisYPrimeList yPrimeList, AxisXPrimeList xPrimeList)
		{
			AxisTypeListBase list = GetList(axis, yList, xList, yPrimeList, xPrimeList);
			if (list == null)
				return;
			foreach (AxisBase extra in list)
				extra.ReconcileAxisToData(seriesDrawingList, chartTypeHelper, startDataPoint, endDataPoint);
		}

		public void GenerateDrawingObjects(ArrayList visualGridObjList, ArrayList visualAxisList, Hashtable axisMap, AxisBase axis,
			AxisYList yList, AxisXList xList, AxisYPrimeList yPrimeList, AxisXPrimeList xPrimeList, SeriesDrawingCollection seriesDrawingList)
		{
			AxisTypeListBase list = GetList(axis, yList, xList, yPrimeList, xPrimeList);
			if (list == null)
				return;
			foreach (AxisBase extra in list)
				extra.GenerateDrawingObjects(visualGridObjList, visualAxisList, axisMap);
		}

		/// <summary>The extra horizontal axis the series maps to, if any.</summary>
		public bool MappingToXList(ref AxisX axis, SeriesDrawing sd, Grid grid)
		{
			// A series mapped to a prime axis is looked up in the prime list by its prime index.
			// An index of −1 means it maps to no extra axis.
			AxisTypeListBase list = sd.MapToXPrime ? (AxisTypeListBase)grid.AxisXPrimeList : grid.AxisXList;
			int index = sd.MapToXPrime ? sd.MapToXPrimeList : sd.MapToXList;
			// On false, the axis passed by ref is left unchanged, so the caller keeps the grid's
			// own axis.
			if (index < 0 || index >= list.Count)
				return false;
			axis = (AxisX)list[index];
			return true;
		}

		/// <summary>The extra vertical axis the series maps to, if any.</summary>
		public bool MappingToYList(ref AxisY axis, SeriesDrawing sd, Grid grid)
		{
			AxisTypeListBase list = sd.MapToYPrime ? (AxisTypeListBase)grid.AxisYPrimeList : grid.AxisYList;
			int index = sd.MapToYPrime ? sd.MapToYPrimeList : sd.MapToYList;
			if (index < 0 || index >= list.Count)
				return false;
			axis = (AxisY)list[index];
			return true;
		}
	}

	/// <summary>Writes the axis errors to the application event log (to the trace where there is none).</summary>
	public sealed class AxisException
	{
		/// <summary>
		/// Only static members; no instances are made.
		/// </summary>
		private AxisException() { }

		public static void LogToEventLog(string message)
		{
			try
			{
				// Any exception from the event log, such as a source that cannot be registered,
				// sends the message to the trace instead.
				EventLog.WriteEntry("IxsaVex", message, EventLogEntryType.Warning);
			}
			catch (Exception)
			{
				Trace.WriteLine(message);
			}
		}
	}

	/// <summary>Web projects served straight from a folder (not by IIS) keep the run-time images under the
	/// application's own folder.</summary>
	public sealed class VS2005
	{
		private VS2005() { }

		public static bool IsASPNETFileSystemProject(HttpContext context)
		{
			// With no request context, the project is not treated as a file-system project.
			if (context == null)
				return false;
			string server = context.Request.ServerVariables["SERVER_SOFTWARE"];
			// A missing SERVER_SOFTWARE variable also counts as a file-system project.
			return server == null || !server.StartsWith("Microsoft-IIS");
		}

		public static void CreateASPNETFileSystemProjectSubFolder(HttpContext context, string subDirectory)
		{
			// Slashes are trimmed from both ends, so "/images/" maps "~/images". The context must
			// not be null here. An existing folder is left as it is.
			string path = context.Server.MapPath("~/" + subDirectory.Trim('/', '\\'));
			if (!Directory.Exists(path))
				Directory.CreateDirectory(path);
		}
	}
}

/*
 * Creates secondary Y axes for the collection editor of an AxisYPrimeList, cloning settings from
 * the chart grid's AxisYPrime. The constructor sets the types array, and CreateInstance builds an
 * AxisYPrime and then copies scale, tick, label, grid-line and origin-line properties onto it from
 * the grid's axis. Exceptions during copying are swallowed, so a partly configured axis may be
 * returned.
 */
using System;

namespace SolvoTro.IxsaVex.Charting 
{
  /// <summary>
  /// This class is a customized editor associated with the
  /// AxisYPrimeList collection
  /// </summary>
	public class AxisYPrimeListEditor : AxisTypeListEditorBase {
		/// <summary>
		/// Sets types to a one-element array containing AxisTypeListBase, replacing the field's
		/// prior value.
		/// </summary>
		public AxisYPrimeListEditor(Type type) : base(type) 
		{
			// must specify this
			types = new Type[] {typeof(AxisTypeListBase)};

		}

		/// <summary>
		/// itemType plays no part here, and the new item is always an AxisYPrime.
		/// </summary>
		protected override object CreateInstance(Type itemType) 
		{
			AxisYPrime axis = new AxisYPrime();

      try
      {
        // When chart or Grid is null, the exception is caught below and the axis keeps its
        // constructor defaults, such as the Right position.
        AxisYPrime gridAxis = chart.Grid.AxisYPrime;

        axis.AxisLabelGenerator = gridAxis.AxisLabelGenerator;
        axis.AxisMode = gridAxis.AxisMode;
        // This copy runs after the AxisYPrime constructor set the position to Right, so the
        // template's position wins.
        axis.AxisPosition = gridAxis.AxisPosition;
        axis.AxisScale = gridAxis.AxisScale;
        axis.Color = gridAxis.Color;
        axis.DateMaxAxisValueUser = gridAxis.DateMaxAxisValueUser;
        axis.DateMinAxisValueUser = gridAxis.DateMinAxisValueUser;
        axis.DisplayOriginLine = gridAxis.DisplayOriginLine;
        // Settings go into the new axis's existing GridLineProperties one member at a time; the
        // same approach is used for LabelProperties and OriginLine.
        axis.GridLineProperties.Color = gridAxis.GridLineProperties.Color;
        axis.GridLineProperties.DashPattern = gridAxis.GridLineProperties.DashPattern;
        axis.GridLineProperties.DashStyle = gridAxis.GridLineProperties.DashStyle;
        axis.GridLineProperties.Thickness = gridAxis.GridLineProperties.Thickness;
        axis.GridLineProperties.Transparency = gridAxis.GridLineProperties.Transparency;
        axis.GridLinesOn = gridAxis.GridLinesOn;
        axis.IsActive = gridAxis.IsActive;
        axis.IsGapAligned = gridAxis.IsGapAligned;
        axis.LabelFormatMask = gridAxis.LabelFormatMask;
        axis.LabelOffset = gridAxis.LabelOffset;

        axis.LabelProperties.Color = gridAxis.LabelProperties.Color;
        axis.LabelProperties.DrawShadow = gridAxis.LabelProperties.DrawShadow;
        axis.LabelProperties.Font = gridAxis.LabelProperties.Font;
        axis.LabelProperties.HorizontalAlignment = gridAxis.LabelProperties.HorizontalAlignment;
        axis.LabelProperties.RotateAngle = gridAxis.LabelProperties.RotateAngle;
        axis.LabelProperties.TextRenderingMode = gridAxis.LabelProperties.TextRenderingMode;
        axis.LabelProperties.TextTransparency = gridAxis.LabelProperties.TextTransparency;
        axis.LabelProperties.TextTrimmingMode = gridAxis.LabelProperties.TextTrimmingMode;
        axis.LabelProperties.VerticalAlignment = gridAxis.LabelProperties.VerticalAlignment;

        axis.LabelSeries = gridAxis.LabelSeries;
        axis.LineWidth = gridAxis.LineWidth;
        axis.MajorTickCount = gridAxis.MajorTickCount;
        axis.MajorTickGenerator = gridAxis.MajorTickGenerator;
        axis.MajorTickInterval = gridAxis.MajorTickInterval;
        axis.MaxAxisValueUser = gridAxis.MaxAxisValueUser;
        axis.MaxDisplayedLabelChars = gridAxis.MaxDisplayedLabelChars;
        axis.MinAxisValueUser = gridAxis.MinAxisValueUser;
        axis.MinorTicks = gridAxis.minorTicks;
        // AxisYPrimeList.ArrangeEvenly later replaces this offset. For example, a right margin of
        // 90 with two axes gives a delta of 30 and offsets of 30 and 60.
        axis.Offset = gridAxis.Offset;
        axis.OriginLine.Color = gridAxis.OriginLine.Color;
        axis.OriginLine.DashPattern = gridAxis.OriginLine.DashPattern;
        axis.OriginLine.DashStyle = gridAxis.OriginLine.DashStyle;
        axis.OriginLine.Thickness = gridAxis.OriginLine.Thickness;
        axis.OriginLine.Transparency = gridAxis.OriginLine.Transparency;
        axis.ReverseValueDirection = gridAxis.ReverseValueDirection;
        axis.TickDrawStyle = gridAxis.TickDrawStyle;
        axis.TickMode = gridAxis.TickMode;
        axis.TickSize = gridAxis.TickSize;
      }
      catch (Exception)
      {
      }
      

			// Both the success path and the caught-exception path return the same non-null axis.
			return axis;
		}
	}


}

/*
 * Supplies new Y axes to the collection editor of an AxisYList, using the chart grid's primary
 * AxisY as a template. After the constructor has fixed the types array, CreateInstance builds a
 * default AxisY and copies mode, scale, user minimum and maximum, ticks, label, grid-line and
 * origin-line settings across from the template. An exception anywhere in the copy is caught
 * silently, and the partly initialised axis is still returned.
 */
using System;

namespace SolvoTro.IxsaVex.Charting 
{
  /// <summary>
  /// This class is a customized editor associated with the
  /// AxisYList collection
  /// </summary>
	public class AxisYListEditor : AxisTypeListEditorBase {
    /// <summary>
    /// Overwrites types with a single AxisTypeListBase entry after the base constructor has run.
    /// </summary>
    public AxisYListEditor(Type type) : base(type) 
    {

      // must specify this
      types = new Type[] {typeof(AxisTypeListBase)};

    }   

		/// <summary>
		/// The requested itemType is ignored, and an AxisY is always created.
		/// </summary>
		protected override object CreateInstance(Type itemType) 
		{
			AxisY axis = new AxisY();

      try
      {
        // A null chart or Grid makes this lookup throw, so the new axis keeps every constructor
        // default, including the Far/Center label alignment.
        AxisY gridAxis = chart.Grid.AxisY;

        axis.AxisLabelGenerator = gridAxis.AxisLabelGenerator;
        axis.AxisMode = gridAxis.AxisMode;
        axis.AxisPosition = gridAxis.AxisPosition;
        axis.AxisScale = gridAxis.AxisScale;
        axis.Color = gridAxis.Color;
        axis.DateMaxAxisValueUser = gridAxis.DateMaxAxisValueUser;
        axis.DateMinAxisValueUser = gridAxis.DateMinAxisValueUser;
        axis.DisplayOriginLine = gridAxis.DisplayOriginLine;
        // Each grid-line setting is assigned into the new axis's GridLineProperties individually
        // rather than by replacing the object itself.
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
        // This copy replaces the Far alignment that the AxisY constructor set with whatever the
        // template axis uses.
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
        // The copied offset lasts only until AxisYList.ArrangeEvenly reassigns offsets from the
        // left or right margin.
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

			// This return is reached after a successful copy and after a caught failure alike.
			return axis;
		}
	}


}

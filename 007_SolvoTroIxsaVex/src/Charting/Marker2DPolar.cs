namespace SolvoTro.IxsaVex.Charting {
    #region Using directives

    using System;
    using System.Collections;
    using System.Drawing;


    #endregion

    /// <summary>
    /// Encapsulates a polar point drawn on a grid.
    /// </summary>
    public class Marker2DPolar : Marker2DLine {

        /// <summary>
        /// This constructor creates the line marker using passed in parameters.
        /// </summary>
        /// <param name="grid">Grid the point is to be plotted on.</param>
        /// <param name="wrapper">Handle to the current dataset.</param>
        /// <param name="dataPointIndex">Index into Dataset phasor this point represents.</param>
        /// <param name="p">The point to be plotted.</param>
        /// <param name="prev">The previous point.</param>
        /// <param name="centerPoint">Point at the center of the polar graph.</param>
        /// <param name="pos">The marker label position.</param>
        /// <param name="markerLabelData">The data to be displayed as the label.</param>
        public Marker2DPolar(Grid grid,
                            SeriesDrawing wrapper,
                            int dataPointIndex,
                            PointF p,
                            Marker2DLine prev,
                            PointF centerPoint,
                            TextPainter.LabelPosition pos,
                            ArrayList markerLabelData) : base(grid, wrapper, dataPointIndex, p, prev, centerPoint.X, pos, markerLabelData)

        {
            // The base receives only the center X as the axis zero. The full center point then
            // replaces pointXAxisZero, so both coordinates of the polar center are kept.
            pointXAxisZero = centerPoint;
        }
    }
}

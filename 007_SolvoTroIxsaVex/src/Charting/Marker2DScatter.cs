namespace SolvoTro.IxsaVex.Charting {
    #region Using directives

    using System;
    using System.Collections;
    using System.Drawing;

    #endregion

    /// <summary>
    /// Encapsulates a scatter point drawn on a grid.
    /// </summary>
    public class Marker2DScatter : Marker2DLine {

        /// <summary>
        /// This constructor creates the scatter marker using passed in parameters.
        /// </summary>
        /// <param name="grid">Grid the point is to be plotted on.</param>
        /// <param name="wrapper">Handle to the current dataset.</param>
        /// <param name="dataPointIndex">Index into Dataset phasor this point represents.</param>
        /// <param name="p">The point to be plotted.</param>
        /// <param name="prev">The previous point.</param>
        /// <param name="xAxisZero">The x coordinate of the point at which the y axis is drawn.</param>
        /// <param name="pos">The marker lable position.</param>
        /// <param name="markerLabelData">The data to be displayed as the lable.</param>
        public Marker2DScatter(Grid grid,
                            SeriesDrawing wrapper,
                            int dataPointIndex,
                            PointF p,
                            Marker2DLine prev,
							float xAxisZero,
                            TextPainter.LabelPosition pos,
                            ArrayList markerLabelData) : base (grid, wrapper, dataPointIndex, p, prev, xAxisZero, pos, markerLabelData) {
        }
	}
}

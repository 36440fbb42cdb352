namespace SolvoTro.IxsaVex.Charting {
    #region Using directives

    using System;
    using System.Collections;
    using System.Drawing;

    #endregion

    /// <summary>
    /// Encapsulates a marker drawn on a radar graph.
    /// </summary>
    public class Marker2DRadar : Marker2DLine {

        /// <summary>
        /// This constructor creates the marker using passed in parameters.
        /// </summary>
        /// <param name="grid">Grid the point is to be plotted on.</param>
        /// <param name="wrapper">Handle to the current dataset.</param>
        /// <param name="dataPointIndex">Index into Dataset phasor this point represents.</param>
        /// <param name="p">The point to be plotted.</param>
        /// <param name="prev">The previous point.</param>
        /// <param name="centerPoint">The point at which the axis all come together.</param>
        /// <param name="pos">The marker lable position.</param>
        /// <param name="markerLabelData">The data to be displayed as the lable.</param>
        public Marker2DRadar (Grid grid,
			SeriesDrawing wrapper,
			int dataPointIndex,
			PointF p,
			Marker2DLine prev,
			PointF centerPoint,
            TextPainter.LabelPosition pos,
            ArrayList markerLabelData) : base(grid, wrapper, dataPointIndex, p, prev, centerPoint.X, pos, markerLabelData)
		{
			// The base receives only centerPoint.X. The full point is stored here so the marker is
			// tied to the radar center in both X and Y.
			pointXAxisZero = centerPoint;
		}
    }
}

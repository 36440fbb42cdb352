using System; // for Exceptions
using System.Drawing; // for RectangleF and Font
using System.Drawing.Drawing2D; // for Matrix and CombineMode
using System.Collections; // for Hashtable
using System.Windows.Forms; // for PaintEventArgs

namespace SolvoTro.IxsaVex.Charting {
	/// <summary>
	/// This is the base marker for the pie chart types. It holds the pie axis and the 
	/// painter used for the pie labels, and it generates the label drawing objects 
	/// for the pie slices.
	/// </summary>
	public partial class SeriesMarkerPieBase : SeriesMarkerBase {

		// bounding rectangle used when placing the pie labels
		protected RectangleF m_maxBoundingRect;

		/// <summary>
		/// This is the painter used to render the pie labels.
		/// </summary>
		internal TextPainter PieLabelPainter {
			// The painter is built once in the constructor, so later changes to the series label
			// properties are not seen until a new marker is made.
			get {
				return propPieLabelPainter;
			}
		}

		// Member variables
		private TextPainter propPieLabelPainter = null;	// painter for the pie labels
		/// <summary>
		/// This is read from the axis map in the constructor and is null when the map has no pie
		/// axis.
		/// </summary>
		internal AxisBase m_axisPie = null;				// the pie axis
		/// <summary>
		/// This holds the transform active before clipping changed so that both clipping methods
		/// can put it back.
		/// </summary>
		private Matrix clipMatrix = null;				// transform saved while clipping is off

		/// <summary>
		/// This creates a pie marker base object for the given grid and axis map.
		/// </summary>
		/// <param name="grid">This is the grid that the marker is going to map its co-ordinates to.</param>
		/// <param name="wrapper">This is the series drawing object wrapper that holds all of the series properties.</param>
		/// <param name="axisMap">This is a map of axis types to axis objects. The marker will grab any axes it needs.</param>
		public SeriesMarkerPieBase (Grid grid, SeriesDrawing wrapper, Hashtable axisMap): 
			base (grid, wrapper)
		{
			// The pie axis must be looked up before any method that casts it to AxisPie.
			m_axisPie = (AxisBase) axisMap [AxisTypes.Pie];
			// This runs in the constructor, so seriesDrawing and its marker label font must
			// already be set.
			PopulatePieLabelPainter ();
		}

		// copies the marker label properties of the series into the pie label painter
		private void PopulatePieLabelPainter () 
		{
			// A new Font is made from the family, size, style and unit, so the painter does not
			// share the series Font object.
			propPieLabelPainter = new TextPainter ();
			propPieLabelPainter.Color = seriesDrawing.MarkerLabelProperties.Color;
			propPieLabelPainter.DrawShadow = seriesDrawing.MarkerLabelProperties.DrawShadow;
			propPieLabelPainter.Font = new Font (seriesDrawing.MarkerLabelProperties.Font.FontFamily, 
				seriesDrawing.MarkerLabelProperties.Font.Size, 
				seriesDrawing.MarkerLabelProperties.Font.Style, 
				seriesDrawing.MarkerLabelProperties.Font.Unit);
			propPieLabelPainter.HorizontalAlignment = seriesDrawing.MarkerLabelProperties.HorizontalAlignment;
			propPieLabelPainter.RotateAngle = seriesDrawing.MarkerLabelProperties.RotateAngle;
			propPieLabelPainter.TextRenderingMode = seriesDrawing.MarkerLabelProperties.TextRenderingMode;
			propPieLabelPainter.TextTransparency = seriesDrawing.MarkerLabelProperties.TextTransparency;
			propPieLabelPainter.TextTrimmingMode = seriesDrawing.MarkerLabelProperties.TextTrimmingMode;
			propPieLabelPainter.VerticalAlignment = seriesDrawing.MarkerLabelProperties.VerticalAlignment;
		}

		// clips to the grid area instead of the margin area
		private void TurnOffClipping (PaintEventArgs e) 
		{
			// The clip region is defined in the saved grid coordinates, so the transform is
			// swapped to that space, the clip set, then the caller's transform put back.
			clipMatrix = e.Graphics.Transform;
			e.Graphics.Transform = grid.matrixSaved;
			e.Graphics.SetClip (grid.curGridClipRegion, CombineMode.Replace);
			e.Graphics.Transform = clipMatrix;
		}

		// restores clipping to the margin area
		private void RestoreClipping (PaintEventArgs e) 
		{
			// This relies on clipMatrix set by TurnOffClipping, so the two must be called as a
			// pair and in that order.
			e.Graphics.Transform = grid.matrixSaved;
			e.Graphics.SetClip (grid.curMarginClipRegion, CombineMode.Replace);
			e.Graphics.Transform = clipMatrix;
		}

		/// <summary>
		/// This method returns the largest explode distance of the given data points.
		/// </summary>
		/// <param name="startDataPoint">This is the first data point to check.</param>
		/// <param name="endDataPoint">This is the last data point to check.</param>
		/// <returns>The largest explode distance.</returns>
		protected float GetMaxExplodeDistance (int startDataPoint, int endDataPoint) 
		{
			// Starting at zero means negative explode values never count and an empty range
			// returns zero.
			float maxExplode = 0;
			// Both ends are inclusive.
			for (int i = startDataPoint; i <= endDataPoint; i++) {
				float explode = seriesDrawing.GetDataPointExplode (i);
				if (explode > maxExplode) {
					maxExplode = explode;
				}
			}
			return maxExplode;
		}

		/// <summary>
		/// This method generates the label drawing objects for the pie slices, placed 
		/// according to the pie label location of the series.
		/// </summary>
		/// <param name="startDataPoint">This is the starting data point index in sorted order.</param>
		/// <param name="endDataPoint">This is the ending data point index in sorted order.</param>
		public override void GenerateDrawingObjects (int startDataPoint, int endDataPoint) 
		{
			// The bounding rectangle must be ready before any label generator is built, because
			// each one receives it.
			GetMaxBoundingRect ();

			PieLabelGenerator labelGenerator = null;
			// With labels off or an unlisted location no generator is made and no label objects
			// are added.
			if (seriesDrawing.MarkerLabelsOn) {
				switch (seriesDrawing.PieLabelLocation) {
					case PieLabelLocation.Inside:
						labelGenerator = new PieLabelGeneratorInside (markerList, m_maxBoundingRect, grid, seriesDrawing);
						break;
					case PieLabelLocation.Outside:
						labelGenerator = new PieLabelGeneratorOutside (markerList, m_maxBoundingRect, grid, seriesDrawing);
						break;
					case PieLabelLocation.SmartLabels:
						// Only the smart label generator gets the label painter, since it measures
						// text to place labels.
						labelGenerator = new PieLabelGeneratorSmartLabelMidPoint (markerList, m_maxBoundingRect, grid, seriesDrawing, propPieLabelPainter);
						break;
				}
			}

			if (labelGenerator != null) {
				labelGenerator.Generate ();
			}
		}

		/// <summary>
		/// This method renders the markers with clipping set to the grid area.
		/// </summary>
		/// <param name="e">This is the paint event that contains relevant graphics data</param>
		public override void Paint (PaintEventArgs e) 
		{
			// Markers are drawn clipped to the grid area, and the margin clip is restored
			// afterwards so other series are not affected.
			TurnOffClipping (e);
			base.Paint (e);
			RestoreClipping (e);
		}
	}
}

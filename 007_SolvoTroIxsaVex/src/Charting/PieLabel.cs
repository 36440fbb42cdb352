/*
 * Holds the computed placement of one pie-slice label: its connector line points (empty for inside
 * labels, two for outside ones), anchor point, alignment, rotation and painter.
 */
using System.Drawing;

namespace SolvoTro.IxsaVex.Charting
{
	internal class PieLabel
	{
		private PointF[] propLinePoint;
		public PointF[] LinePoint
		{
			get { return propLinePoint; }
			set { propLinePoint = value; }
		}

		private PointF propLabelPoint;
		public PointF LabelPoint
		{
			get { return propLabelPoint; }
			set { propLabelPoint = value; }
		}

		private TextPainter.LabelPosition propPosition;
		public TextPainter.LabelPosition Position
		{
			get { return propPosition; }
			set { propPosition = value; }
		}
		private float propRotateAngle = 0f;
		public float RotateAngle
		{
			get { return propRotateAngle; }
			set { propRotateAngle = value; }
		}

		private TextPainter propPieLabelPainter = null;
		public TextPainter PieLabelPainter
		{
			// When no painter has been set, each get returns a new TextPainter that is not stored,
			// so settings applied to it are not kept between calls.
			get { if (propPieLabelPainter == null) return new TextPainter(); return propPieLabelPainter; }
			set { propPieLabelPainter = value; }
		}

	}
}

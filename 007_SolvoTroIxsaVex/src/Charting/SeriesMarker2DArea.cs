/*
 * Draws a series as a filled area plus the parent's per-point markers, and uses the area path for
 * hit testing and for an image-map polygon.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Web.UI;

namespace SolvoTro.IxsaVex.Charting
{
	public class SeriesMarker2DArea : SeriesMarker2DLinear
	{
		/// <summary>
		/// Area outline shared by painting, hit testing and the image map; it is empty on
		/// construction, in which case Paint skips the fill.
		/// </summary>
		internal GraphicsPath seriesArea = new GraphicsPath();

		public SeriesMarker2DArea(Grid grid, SeriesDrawing wrapper, 
			System.Collections.Hashtable axisMap)
			: base(grid, wrapper, axisMap)
		{
		}

		public override void Paint(System.Windows.Forms.PaintEventArgs e)
		{
			try
			{
				if(seriesArea.PointCount > 0)
				using(GraphicsPath path = new GraphicsPath())
				{
					// Fills a copy rather than seriesArea itself.
					path.AddPath(seriesArea, false);
					seriesDrawing.MarkerFill.FillPath(e, path);
				}

				if(seriesDrawing.MarkerOutlineEnabled) //The series area is a closed polygon curve.
				{
					// The outline and then the markers are drawn after the fill, so they stay
					// visible on top of it.
					seriesDrawing.MarkerOutline.PaintPath(e, seriesArea);
				}

				base.Paint(e);
			}
			catch(Exception)
			{
			}
		}

		public override bool IsPointInObject(Point p)
		{
			bool isInMarker = base.IsPointInObject (p);

			if(!isInMarker)
			{
				// Checked only when no individual marker was hit.
				isInMarker = seriesArea.IsVisible(p);
			}
			return isInMarker;
		}

		public override bool IsPointInSeriesMarker(Point p)
		{
			bool onMarker=false;

			if(!onMarker)
			{
				onMarker = seriesArea.IsVisible(p);
			}
			return onMarker;
		}
		
		public override void WriteImageMapInfo(HtmlTextWriter output)
		{
			foreach(MarkerBase marker in markerList)
			{
				marker.WriteImageMapInfo(output);
			}

			// One polygon for the whole area follows the per-marker entries.
			WriteImageMapPoly(grid, output, seriesArea.PathPoints,
				seriesDrawing.ImageMapUrl,
				seriesDrawing.SeriesName, seriesDrawing.ImageMapExtraString);
		}
	}
}

/*
 * Draws one legend entry for a series, or for one of its data points, inside the owning Legend,
 * whose Paint has already moved the graphics origin to the legend. The constructor picks a marker
 * icon from the chart-type helper. Paint lays out the item name using the legend's shared text
 * rectangle, rotation and box alignment, then draws the icon or a filled box according to the
 * legend's BoxMode. Box geometry, text area and formatting all come from the legend, so items
 * differ only in name and color.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;

namespace SolvoTro.IxsaVex.Charting 
{
	public class LegendObject : VisualObject
	{
		protected MarkerIconBase markerIcon;
		private SeriesDrawing seriesDrawing;
		private Legend legend;

		/// <summary>
		/// Set only by the four-argument constructor; items made by the other constructor keep 0.
		/// </summary>
		internal int datapointIndex;

		public LegendObject(Legend newLegend, SeriesDrawing newSeriesDrawing, ChartTypeBase chartTypeHelper) 
		{
			CommonConstructor ( newLegend, newSeriesDrawing, chartTypeHelper );
		}

		public LegendObject(Legend newLegend, SeriesDrawing newSeriesDrawing, ChartTypeBase chartTypeHelper, int newDatapointIndex)
		{
			datapointIndex = newDatapointIndex;
			CommonConstructor (newLegend, newSeriesDrawing, chartTypeHelper);
		}

		private void CommonConstructor (Legend newLegend, SeriesDrawing newSeriesDrawing, ChartTypeBase chartTypeHelper) 
		{
			legend = newLegend;
			seriesDrawing = newSeriesDrawing;
			MarkerType markerType = seriesDrawing.MarkerType;
			// A series with no marker falls back to the legend's chart default, which
			// ReconcileLegend sets before the items are created.
			if (markerType == MarkerType.None) 
			{
				markerType = legend.chartMarkerType;
			}
			markerIcon = chartTypeHelper.CreateMarkerIcon (this, markerType);
		}

		public override void Paint ( PaintEventArgs e )
		{
			try 
			{
				base.Paint(e);
				Graphics g = e.Graphics;
				// Saved so the caller's transform can be put back after drawing.
				System.Drawing.Drawing2D.Matrix oldTransform = g.Transform;
				g.TranslateTransform(this.Location.X,this.Location.Y);

				//set up the text printing
				Rectangle textRectangle = GetLegend().textRectangle;
				textRectangle = new Rectangle(textRectangle.Location, textRectangle.Size);
                  
				Matrix rectMatrix = g.Transform;
				int initialOffset = 0;
				// The origin moves to the chosen vertical anchor, and initialOffset shifts the
				// text rectangle back up so it still starts at the top; e.g. with Center and
				// height 20 the origin sits 10 below Top and the offset is -10.
				switch (GetLegend().TextFormat.VerticalAlignment) 
				{
					case StringAlignment.Near:
						g.TranslateTransform(textRectangle.Left, textRectangle.Top);
						initialOffset = 0;
						break;
					case StringAlignment.Center:
						g.TranslateTransform(textRectangle.Left, textRectangle.Top + (textRectangle.Height/2));
						initialOffset = -textRectangle.Height/2;
						break;
					case StringAlignment.Far:     
						g.TranslateTransform(textRectangle.Left, textRectangle.Bottom);
						initialOffset = -textRectangle.Height;
						break;
				}
    
				//Determine rotated rectangle size
				double unitAngle = GetLegend().textPainter.RotateAngle;
				// Folds the angle into 0..90 for the width calculation, e.g. 135 becomes 45 and
				// 270 becomes 90.
				unitAngle %= 180;
				if (unitAngle > 90)
					unitAngle = 180 - unitAngle;
                  
				int rectWidth, rectHeight;
                    
				// At 90 degrees the cosine would be 0, so the rectangle height is used as the
				// width instead.
				if (unitAngle == 90) 
				{
					rectWidth = textRectangle.Height;
				}
				else 
				{
					double cosValue = Math.Cos(unitAngle/360 * 2 * Math.PI);
					// Rotated text needs a wider box; width 100 at 60 degrees gives 100 / 0.5 =
					// 200.
					rectWidth = (int)(textRectangle.Size.Width/cosValue);
				}
                  
				textRectangle = new Rectangle(new Point(0,0), new Size(rectWidth, textRectangle.Size.Height));
                    
				//Determine the text offset for the icon marker
				int xOffset = 3;
				int boxOffset = 0;
				// Only LeftCenter pushes the text right to clear the box; the offset is kept
				// between 0 and the box diagonal, about 33 for a 27x20 box.
				if (GetLegend().BoxAlignment == LegendBoxAlignment.LeftCenter) 
				{
					boxOffset = xOffset + 
						(int)(GetLegend().BoxSize.Height*Math.Tan(GetLegend().textPainter.RotateAngle/360) * 2 * Math.PI);
					if (boxOffset < 0) 
						boxOffset = 0;
					if (boxOffset > Math.Sqrt(Math.Pow(GetLegend().BoxSize.Width,2)+Math.Pow(GetLegend().BoxSize.Height,2)))
						boxOffset = (int)Math.Sqrt(Math.Pow(GetLegend().BoxSize.Width,2)+ Math.Pow(GetLegend().BoxSize.Height,2));
				}
                  
				// With AutoTextColor the text takes the series marker color; otherwise the text
				// painter's own color applies.
				if (GetLegend().AutoTextColor == true) 
				{
					GetLegend().textPainter.DrawString(e, GetName(), new Rectangle(new Point(boxOffset,initialOffset), textRectangle.Size), GetColor());
				}
				else 
				{
					GetLegend().textPainter.DrawString(e, GetName(), new Rectangle(new Point(boxOffset,initialOffset), textRectangle.Size));
				}
    
				// Returns to the item's origin without the text anchor shift, so the icon or box
				// is drawn in the legend's box coordinates.
				g.Transform = rectMatrix;
				switch (GetLegend().BoxMode) 
				{
					case LegendBoxMode.IconsOn:
						markerIcon.Paint(e);
						break;
					case LegendBoxMode.BoxesOn:
						PaintBoxes (e);
						break;
					case LegendBoxMode.Off:
						break;
				}
			
				g.Transform = oldTransform;
			}
			catch (Exception ) 
			{
			}
		}
    
		public virtual void PaintBoxes ( PaintEventArgs e ) 
		{
			try 
			{
				Size boxSize = GetLegend().BoxSize;
				Point boxLocation = GetLegend().boxLocation;
				// Every item uses the legend's shared boxLocation and BoxSize, relative to its own
				// origin.
				Rectangle boxRectangle = new Rectangle(boxLocation, boxSize);
				Color fillColor = Color.White;
				// Pie icons supply their own color; all other items use the series marker color.
				if (markerIcon is MarkerIconPie) 
				{
					fillColor = markerIcon.GetColor();
				}
				else 
				{
					fillColor = GetColor();
				}

				using (Brush fillBrush = new SolidBrush (fillColor))
				{
					e.Graphics.FillRectangle(fillBrush, boxRectangle);
				}

				if (GetLegend().IconOutlineEnabled == true) 
				{
					using (Pen pen = new Pen (Color.Black, 1))
					{
						e.Graphics.DrawRectangle(pen, boxRectangle);
					}
				}
			}
			catch (Exception ) {}
		}

		public virtual string GetName() 
		{
			return seriesDrawing.SeriesName;
		}
    
		public virtual Color GetColor() 
		{
			return seriesDrawing.GetMarkersPrimaryColor();
		}
    
		internal SeriesDrawing GetSeries() 
		{
			return seriesDrawing;
		}
    
		internal Legend GetLegend() 
		{
			return legend;
		}

		internal int GetDataPointIndex () 
		{
			return datapointIndex;
		}
    
	}
}

/*
 * Paints two layers into a paint event. First a rectangle the size of Rectangle is filled with
 * BackColor. Then a fixed outlined shape is filled with FillColor and stroked with BorderColor
 * over it. Callers set the properties before calling PaintBox. The Graphics transform is shifted
 * to Rectangle's position only while drawing, then restored.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;

namespace SolvoTro.IxsaVex.Charting.Designer
{
	/// <summary>
	/// Summary description for PropertyBackground.
	/// </summary>
	internal class PropertyBackground
	{
		internal Rectangle propRectangle = new Rectangle();
		internal Color propBackColor = new Color();
		internal Color propFillColor = new Color();
		internal Color propBorderColor = new Color();
		internal int propCornerWidth = 3;
		internal int propCornerHeight = 3;

		public Rectangle Rectangle
		{
			set{propRectangle=value;}
			get{return propRectangle;}
		}

		public Color BackColor
		{
			set{propBackColor=value;}
			get{return propBackColor;}
		}

		public Color FillColor
		{
			set{propFillColor=value;}
			get{return propFillColor;}
		}

		public Color BorderColor
		{
			set{propBorderColor=value;}
			get{return propBorderColor;}
		}

		public int CornerWidth
		{
			set{propCornerWidth=value;}
			get{return propCornerWidth;}
		}

		public int CornerHeight
		{
			set{propCornerHeight=value;}
			get{return propCornerHeight;}
		}

		public void PaintBox(PaintEventArgs e)
		{
			// Any exception while building or drawing the paths is discarded, and drawing stops at
			// that point.
			try
			{
				int x;
				int y;
				int w;
				int h;
				int dw;
				int dh;
				x = Rectangle.X;
				y = Rectangle.Y;
				w = Rectangle.Width - 1;
				h = Rectangle.Height - 1;
				dw = CornerWidth * 2;
				dh = CornerHeight * 2;

				GraphicsPath Path = new GraphicsPath();
				GraphicsPath Path2 = new GraphicsPath();

				// The coordinates are relative to the translated origin. Three lines plus
				// CloseFigure give a closed rectangle from (0, 0) to (Width, Height).
				Path.AddLine(0,0,Rectangle.Width,0);
				Path.AddLine(Rectangle.Width,0,Rectangle.Width,Rectangle.Height);
				Path.AddLine(Rectangle.Width,Rectangle.Height,0,Rectangle.Height);
				Path.CloseFigure();

				// This figure uses fixed coordinates, so its size does not follow Rectangle or the
				// corner properties. Each arc is joined to the next line segment to form one
				// outline.
				Path2.AddArc(0, 0, 8, 8, 180, 90); 
				Path2.AddLine(4, 0, 115, 0); 
				Path2.AddArc(111, 0, 20, 12, 270, 90); 
				Path2.AddLine(131, 6, 134, 11); 
				Path2.AddArc(134, 7, 8, 8, 90, 90); 
				Path2.AddLine(138, 15, 181, 15); 
				Path2.AddArc(176, 15, 8, 8, 270, 90); 
				Path2.AddLine(184, 19, 184, 38); 
				Path2.AddArc(176, 34, 8, 8, 0, 90); 
				Path2.AddLine(180, 42, 4, 42); 
				Path2.AddArc(0, 34, 8, 8, 90, 90); 
				Path2.CloseFigure(); 


				Graphics graph = e.Graphics;
				// Saving the transform first lets both paths be built at the origin yet drawn at
				// (X, Y). Restoring it keeps later painting on the same Graphics unshifted.
				Matrix Saved = graph.Transform;
				graph.TranslateTransform(x,y);

				// The order matters: the background goes down first, then the shape's fill, then
				// its outline on top.
				graph.FillPath(new SolidBrush(BackColor), Path);
				graph.FillPath(new SolidBrush(FillColor), Path2);
				graph.DrawPath(new Pen(new SolidBrush(BorderColor),1), Path2);

				graph.Transform = Saved;

			}
			catch(Exception){}
		}


	}
}

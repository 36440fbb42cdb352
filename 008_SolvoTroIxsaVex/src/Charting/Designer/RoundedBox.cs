/*
 * Draws a rounded rectangle into a paint event. It builds one closed path of four corner arcs
 * joined by straight edges, fills it with FillColor and outlines it with BorderColor. Drawing
 * happens at Rectangle's position through a temporary translation of the Graphics transform. For
 * example, a 100x40 Rectangle with 3-pixel corners gives w=99, h=39 and 6x6 arc boxes, and the top
 * edge runs from x=3 to x=96.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;

namespace SolvoTro.IxsaVex.Charting.Designer
{
	/// <summary>
	/// Summary description for RoundedBox.
	/// </summary>
	internal class RoundedBox
	{
		internal Rectangle propRectangle = new Rectangle();
		internal Color propFillColor = Color.White;
		internal Color propBorderColor = Color.FromArgb(86, 148, 238);
		internal int propCornerWidth = 3;
		internal int propCornerHeight = 3;

		public Rectangle Rectangle
		{
			set{propRectangle=value;}
			get{return propRectangle;}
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
			try
			{
				int x;
				int y;
				int w;
				int h;
				int dw;
				int dh;
				int insidew;
				int insideh;
				x = Rectangle.X;
				y = Rectangle.Y;
				// Subtracting one puts the right and bottom edges on the last pixel inside
				// Rectangle rather than one past it.
				w = Rectangle.Width-1;
				h = Rectangle.Height-1;
				dw = CornerWidth * 2;
				dh = CornerHeight * 2;
				insidew = w - dw;
				insideh = h - dh;

				GraphicsPath Path = new GraphicsPath();

				// Each arc's bounding box is dw by dh, so the corner radius equals CornerWidth and
				// CornerHeight. Start angles 180, 270, 0 and 90 trace the corners clockwise from
				// the top left.
				Path.AddArc(0, 0, dw, dh, 180, 90);

				Path.AddLine(CornerWidth, 0, CornerWidth + insidew, 0);          

				Path.AddArc(w - dw, 0, dw, dh, 270, 90);

				Path.AddLine(w, CornerHeight, w, CornerHeight + insideh);        

				Path.AddArc(w - dw, h - dh, dw, dh, 0, 90);

				Path.AddLine(w - CornerWidth, h, CornerWidth, h);                

				Path.AddArc(0, h - dh, dw, dh, 90, 90);

				Path.CloseFigure();

				Graphics graph = e.Graphics;
				// The path is built at the origin. Translating, then restoring the saved
				// transform, places it at (X, Y) without affecting later drawing.
				Matrix Saved = graph.Transform;
				graph.TranslateTransform(x,y);

				graph.FillPath(new SolidBrush(FillColor), Path);
				graph.DrawPath(new Pen(new SolidBrush(BorderColor),1), Path);


				graph.Transform = Saved;
			}
			catch(Exception){}
		}
	}
}

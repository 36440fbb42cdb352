/*
 * Paints one side tab: a border path with rounded left corners, a fill chosen by SelectedTab, and
 * a label passed to TextPainter with a rotation. GSVerticalTab.OnPaint creates a new instance on
 * every paint, giving it ClientRectangle and its SelectedTab and VerticalText. Unlike the other
 * box painters, this one applies no translation, so the path is drawn from the Graphics origin
 * whatever Rectangle.X and Y are. Any exception during painting, including from TextPainter, is
 * swallowed and the rest of the drawing is skipped.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;

namespace SolvoTro.IxsaVex.Charting.Designer
{
	/// <summary>
	/// Summary description for VerticalTab.
	/// </summary>
	internal class VerticalTab
	{
		internal Rectangle propRectangle = new Rectangle();
		internal Color   propFillColor = Color.White;
		internal Color   propBorderColor = Color.FromArgb(86, 148, 238);
		internal int     propCornerWidth = 3;
		internal int     propCornerHeight = 3;
		internal int     propRotationAngle = 270;
		internal Color propTextColor = Color.Black;
		internal Font propTextFont = new Font("Arial", 8); 
		internal bool  propSelectedTab = false;
		internal Color propSelectedFillColor = Color.FromArgb(200, 220, 250);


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

		public int RotationAngle
		{
			set{propRotationAngle=value;}
			get{return propRotationAngle;}
		}

		public Color TextColor
		{
			set{propTextColor=value;}
			get{return propTextColor;}
		}

		public Font TextFont
		{
			set{propTextFont=value;}
			get{return propTextFont;}
		}

		public bool  SelectedTab
		{
			set{propSelectedTab=value;}
			get{return propSelectedTab;}
		}

		public Color SelectedFillColor
		{
			set{propSelectedFillColor=value;}
			get{return propSelectedFillColor;}
		}

		public void PaintBox(PaintEventArgs e, string verticalText)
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
				// An unselected tab loses one pixel so its right border lies inside the rectangle.
				// A selected tab keeps the full Width, so a 20-pixel tab gives w=19 or w=20.
				w = Rectangle.Width;
				if(SelectedTab == false) w--;
				h = Rectangle.Height-1;
				dw = CornerWidth * 2;
				dh = CornerHeight * 2;
				insidew = w - dw;
				insideh = h - dh;

				GraphicsPath Path = new GraphicsPath();

				// The right edge is added only when unselected. Its end y, 2*CornerHeight +
				// insideh, equals h.
				if(SelectedTab == false)
				{
					Path.AddLine(w, 0, w, 2*CornerHeight + insideh);          
				}
				// From the bottom right, the path runs along the bottom edge, the bottom-left arc,
				// the left edge and the top-left arc, and ends at (w, 0). With no CloseFigure, a
				// selected tab's right side stays unstroked, while FillPath still fills it as
				// closed.
				Path.AddLine(w, h, CornerWidth, h);          

				Path.AddArc(0, h-dh, dw, dh, 90, 90);
				Path.AddLine(0, h-dh, 0, CornerHeight);          
				Path.AddArc(0, 0, dw, dh, 180, 90);
				Path.AddLine(CornerWidth, 0, 2*CornerWidth + insidew, 0);          

				Graphics graph = e.Graphics;
				// SelectedFillColor marks the selected tab; FillColor is used for all the others.
				if(SelectedTab == true)
				{
					graph.FillPath(new SolidBrush(SelectedFillColor), Path);
				}
				else
				{
					graph.FillPath(new SolidBrush(FillColor), Path);
				}
				graph.DrawPath(new Pen(new SolidBrush(BorderColor),1), Path);

				TextPainter tp = new TextPainter();
				tp.RotateAngle = RotationAngle;
				tp.Font = TextFont;
				tp.HorizontalAlignment = System.Drawing.StringAlignment.Center;
				tp.VerticalAlignment = System.Drawing.StringAlignment.Center;
				tp.TextRenderingMode = System.Drawing.Text.TextRenderingHint.AntiAlias;
				tp.Color = TextColor;
				// The text box swaps width and height and starts at x = -Height. A 20x100 tab
				// gives a 100x20 box at (-100, 0), which TextPainter lays out under RotationAngle,
				// 270 by default.
				System.Drawing.Rectangle rect = new Rectangle(new Point(-Rectangle.Height,0),new Size(Rectangle.Height,Rectangle.Width));
				tp.DrawString(e,verticalText,rect);
			}
			catch(Exception){}
		}


	}
}

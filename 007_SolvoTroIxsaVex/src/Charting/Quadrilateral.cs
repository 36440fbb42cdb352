#region ------ Using directives ------
using System.Drawing;
using System.Drawing.Drawing2D;
#endregion

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// Four-point polygon stored as a GraphicsPath, used for filling, outlining and hit testing.
	/// </summary>
	public class Quadrilateral 
	{
		#region ------ class members ------

		public static readonly Quadrilateral Empty = new Quadrilateral();

		/// <summary>
		/// Used in DrawQuadrilateral() method
		/// </summary>
		private static byte[] s_quadrilateralPointTypes = new byte[]
			{
				(byte) (PathPointType.Start),
				(byte) (PathPointType.Line),
				(byte) (PathPointType.Line),
				(byte) (PathPointType.Line),
			};
	
		private GraphicsPath m_path = new GraphicsPath();

		#endregion ------- end: class members -------

		#region ------ constructor ------

		protected Quadrilateral() 
		{
		}

		public Quadrilateral( PointF point1, PointF point2, 
			PointF point3, PointF point4, bool toClose)
		{
			// The shared type table is cloned so setting CloseSubpath for one instance does not
			// change it for every later instance.
			byte[] typesArray = (byte[]) s_quadrilateralPointTypes.Clone();
			if(toClose)
			{
				typesArray[3] |= (byte)PathPointType.CloseSubpath;
			}
			
			m_path = new GraphicsPath( new PointF[]{point1,point2,point3,point4}, typesArray);
		}

		#endregion ------ end: Constructor ------

		#region ------ public methods ------

		/// <summary>
		/// Draws quadrilateral.
		/// </summary>
		/// <param name="graphics"></param>
		/// <param name="pen">Pen used to draw quadrilateral</param>
		/// <param name="brush">Brush used to fill quadrilateral</param>
		public void Draw(Graphics graphics, Pen pen, Brush brush)
		{
			graphics.FillPath(brush, m_path);
			graphics.DrawPath(pen, m_path);
		}
		public void Draw(Graphics graphics, Line line, Background background)
		{
			background.FillPath(graphics, m_path);
			line.PaintPath(graphics, m_path);
		}
		public void Draw(Graphics graphics, Background background)
		{
			background.FillPath(graphics, m_path);
		}

		#endregion ------ end: Public methods ------

		#region ------ static methods ------

		/// <summary>
		/// Pass a point and list of corner points. It checks if the
		/// point is inside or outside the polygon.
		/// </summary>
		public bool Contains(PointF point)
		{
			// The protected constructor leaves an empty path, as in Empty, which must never report
			// a hit.
			if(m_path.PointCount == 0 || m_path.PathPoints.Length == 0)
			{
				return false;
			}

			return ( Contains( point, m_path.PathPoints) );
		}

		/// <summary>
		/// Pass a point and list of corner points. It checks if the
		/// point is inside or outside the polygon.
		/// </summary>
		/// <param name="point">PointF Structure</param>
		/// <param name="cornerPoints">PointF[] of corner points</param>
		/// <returns>True if point inside the polygon, false if outside</returns>
		public static bool Contains(PointF point, PointF[] cornerPoints)
		{
			// Ray-casting test: counts polygon edges crossed by a vertical ray from the point; an
			// odd count means inside.
			int cnt=0;
#pragma warning disable 0219
			float x=point.X; 
			float y=point.Y; 
#pragma warning restore 0219

			for (int i=1;i<cornerPoints.Length;i++)
			{
				if (DoesIntersects(point,cornerPoints[i],cornerPoints[i-1]))
					cnt ++;
			}
			// Closes the polygon by testing the edge from the last corner back to the first.
			if (DoesIntersects(point,cornerPoints[cornerPoints.Length-1],cornerPoints[0]))
				cnt ++;
			if (cnt % 2 ==0)
				return false;
			else
				return true;
		}

		/// <summary>
		/// If the line joining given two points intersects the line parallel
		/// to Y axis passing through given point (point (x1,y)), this functions
		/// returns true, else false.
		/// </summary>
		/// <param name="point">Point to test</param>
		/// <param name="point1">Point 1: coordinates for part of line to test</param>
		/// <param name="point2">Point 2: coordinates for part of line to test</param>
		/// <returns>True if the line joining given two points intersects the line parallel
		/// to Y axis passing through given point</returns>
		private static bool DoesIntersects(PointF point, PointF point1, PointF point2)
		{
			float x2=point2.X;
			float y2=point2.Y;
			float x1=point1.X; 
			float y1=point1.Y;
	  
			// The half-open X test counts a vertex shared by two edges once, and it excludes
			// vertical edges, so the division below never divides by zero.
			if (x2 <point.X&& x1>=point.X || x2>=point.X && x1 <point.X)
			{
				float x; 
				// Despite its name, x holds the edge's Y at point.X; only crossings with greater Y
				// are counted.
				x=(y2-y1)/(x2-x1)*(point.X-x1)+y1;
				if (x >point.Y )
					return true;
			}
			return false;
		}
		#endregion ------- end: static methods -------
	}
}

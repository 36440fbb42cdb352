// Stand-in for the diagram core's geometry and measurement units (namespace Nevron.GraphicsCore):
// points, sizes, rectangles and unit conversion, as the layouts and commands call them.
using System;
using System.ComponentModel;

namespace Nevron.GraphicsCore
{
	/// <summary>A point with float coordinates.</summary>
	[Serializable]
	[TypeConverter(typeof(ExpandableObjectConverter))]
	public struct NPointF
	{
		private float m_X;
		private float m_Y;

		public static readonly NPointF Empty = new NPointF(0, 0);

		public NPointF(float x, float y)
		{
			m_X = x;
			m_Y = y;
		}

		public float X { get { return m_X; } set { m_X = value; } }
		public float Y { get { return m_Y; } set { m_Y = value; } }

		public void Translate(float dx, float dy)
		{
			m_X += dx;
			m_Y += dy;
		}

		public override string ToString()
		{
			return "{X=" + m_X + ", Y=" + m_Y + "}";
		}
	}

	/// <summary>A size with float extents.</summary>
	[Serializable]
	[TypeConverter(typeof(ExpandableObjectConverter))]
	public struct NSizeF
	{
		private float m_Width;
		private float m_Height;

		public static readonly NSizeF Empty = new NSizeF(0, 0);

		public NSizeF(float width, float height)
		{
			m_Width = width;
			m_Height = height;
		}

		public float Width { get { return m_Width; } set { m_Width = value; } }
		public float Height { get { return m_Height; } set { m_Height = value; } }
	}

	/// <summary>A rectangle with float coordinates; Y grows downwards.</summary>
	[Serializable]
	public struct NRectangleF
	{
		private float m_X;
		private float m_Y;
		private float m_Width;
		private float m_Height;

		public static readonly NRectangleF Empty = new NRectangleF(0, 0, 0, 0);

		public NRectangleF(float x, float y, float width, float height)
		{
			m_X = x;
			m_Y = y;
			m_Width = width;
			m_Height = height;
		}

		public NRectangleF(NPointF location, NSizeF size) : this(location.X, location.Y, size.Width, size.Height)
		{
		}

		public float X { get { return m_X; } set { m_X = value; } }
		public float Y { get { return m_Y; } set { m_Y = value; } }
		public float Width { get { return m_Width; } set { m_Width = value; } }
		public float Height { get { return m_Height; } set { m_Height = value; } }
		public float Left { get { return m_X; } }
		public float Top { get { return m_Y; } }
		public float Right { get { return m_X + m_Width; } }
		public float Bottom { get { return m_Y + m_Height; } }
		public NPointF Location { get { return new NPointF(m_X, m_Y); } }
		public NSizeF Size { get { return new NSizeF(m_Width, m_Height); } }
		public NPointF Center { get { return new NPointF(m_X + m_Width / 2, m_Y + m_Height / 2); } }

		/// <summary>True when the rectangle has no area.</summary>
		public bool IsEmpty { get { return m_Width <= 0 || m_Height <= 0; } }

		public void Translate(float dx, float dy)
		{
			m_X += dx;
			m_Y += dy;
		}

		public bool Contains(NPointF point)
		{
			return point.X >= m_X && point.X <= Right && point.Y >= m_Y && point.Y <= Bottom;
		}

		public static NRectangleF Union(NRectangleF a, NRectangleF b)
		{
			float left = Math.Min(a.X, b.X);
			float top = Math.Min(a.Y, b.Y);
			return new NRectangleF(left, top, Math.Max(a.Right, b.Right) - left, Math.Max(a.Bottom, b.Bottom) - top);
		}

		public override string ToString()
		{
			return "{X=" + m_X + ", Y=" + m_Y + ", Width=" + m_Width + ", Height=" + m_Height + "}";
		}
	}

	/// <summary>A measurement unit; units other than pixels have a fixed number of units per inch.</summary>
	[Serializable]
	public class NMeasurementUnit
	{
		internal readonly string m_Name;
		internal readonly float m_UnitsPerInch;

		internal NMeasurementUnit(string name, float unitsPerInch)
		{
			m_Name = name;
			m_UnitsPerInch = unitsPerInch;
		}

		public string Name { get { return m_Name; } }

		public override bool Equals(object obj)
		{
			NMeasurementUnit other = obj as NMeasurementUnit;
			return other != null && other.m_Name == m_Name;
		}

		public override int GetHashCode()
		{
			return m_Name.GetHashCode();
		}

		public override string ToString()
		{
			return m_Name;
		}
	}

	/// <summary>The graphics units; a pixel's size depends on the resolution.</summary>
	[Serializable]
	public class NGraphicsUnit : NMeasurementUnit
	{
		internal NGraphicsUnit(string name, float unitsPerInch) : base(name, unitsPerInch)
		{
		}

		public static readonly NGraphicsUnit Pixel = new NGraphicsUnit("Pixel", 0);
		public static readonly NGraphicsUnit Point = new NGraphicsUnit("Point", 72);
		public static readonly NGraphicsUnit Inch = new NGraphicsUnit("Inch", 1);
		public static readonly NGraphicsUnit Millimeter = new NGraphicsUnit("Millimeter", 25.4f);
	}

	/// <summary>Converts values between measurement units at a given resolution.</summary>
	public class NMeasurementUnitConverter
	{
		private readonly float m_DpiX;
		private readonly float m_DpiY;

		public NMeasurementUnitConverter(float dpiX, float dpiY)
		{
			m_DpiX = dpiX;
			m_DpiY = dpiY;
		}

		public float ConvertX(NMeasurementUnit from, NMeasurementUnit to, float value)
		{
			return Convert(from, to, value, m_DpiX);
		}

		public float ConvertY(NMeasurementUnit from, NMeasurementUnit to, float value)
		{
			return Convert(from, to, value, m_DpiY);
		}

		public NPointF ConvertPoint(NMeasurementUnit from, NMeasurementUnit to, NPointF point)
		{
			return new NPointF(ConvertX(from, to, point.X), ConvertY(from, to, point.Y));
		}

		private static float Convert(NMeasurementUnit from, NMeasurementUnit to, float value, float dpi)
		{
			if(from.Equals(to))
				return value;

			float inches = value / (from.m_UnitsPerInch == 0 ? dpi : from.m_UnitsPerInch);
			return inches * (to.m_UnitsPerInch == 0 ? dpi : to.m_UnitsPerInch);
		}
	}

	/// <summary>An object whose lengths can be converted to another measurement unit.</summary>
	public interface INMeasurements
	{
		void ConvertMeasurementUnit(NMeasurementUnitConverter converter, NMeasurementUnit from, NMeasurementUnit to);
	}

	/// <summary>A direction; Up, Right, Down and Left name N, E, S and W too.</summary>
	public enum CompassDirection
	{
		N,
		E,
		S,
		W,
		Up = N,
		Right = E,
		Down = S,
		Left = W
	}

	/// <summary>An object with a resolution.</summary>
	public interface INResolution
	{
		float Resolution { get; set; }
	}

	/// <summary>An object with a measurement unit.</summary>
	public interface INMeasurementUnit
	{
		NMeasurementUnit MeasurementUnit { get; set; }
	}
}

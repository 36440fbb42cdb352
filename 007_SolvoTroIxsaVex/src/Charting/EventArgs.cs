// Event argument classes the chart and widget code raise and read: plain data carriers.
using System;
using System.ComponentModel;
using System.Drawing;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>What a property change asks of the chart: repaint a rectangle (all zero: all of it), repaint the
	/// chart, or recalculate its layout.</summary>
	public class PropertyEventArgs : EventArgs
	{
		public bool Invalidate;
		public bool InvalidateChart;
		public bool RecalcLayout;
		public Rectangle InvalidateRect;
		public bool alwaysForceInvalidate;
	}

	/// <summary>An object that annotations can be coupled to moved or resized from OldRect to NewRect.</summary>
	public class CoupleToEventArgs : EventArgs
	{
		private CoupleToObject propCoupleToObject;
		private Rectangle propOldRect;
		private Rectangle propNewRect;
		private string propName;

		public CoupleToEventArgs(CoupleToObject coupleToObject, Rectangle oldRect, Rectangle newRect, string name)
		{
			propCoupleToObject = coupleToObject;
			propOldRect = oldRect;
			propNewRect = newRect;
			propName = name;
		}

		public CoupleToObject CoupleToObject { get { return propCoupleToObject; } }
		public Rectangle OldRect { get { return propOldRect; } }
		public Rectangle NewRect { get { return propNewRect; } }
		public string Name { get { return propName; } }
	}

	/// <summary>A property changed at design time from OldObject to NewObject.</summary>
	public class DesignTimeEventArgs : EventArgs
	{
		private PropertyDescriptor propPropertyDescriptor;
		private object propOldObject;
		private object propNewObject;

		public DesignTimeEventArgs(PropertyDescriptor pd, object oldObject, object newObject)
		{
			propPropertyDescriptor = pd;
			propOldObject = oldObject;
			propNewObject = newObject;
		}

		public PropertyDescriptor PropertyDescriptor { get { return propPropertyDescriptor; } }
		public object OldObject { get { return propOldObject; } }
		public object NewObject { get { return propNewObject; } }
	}

	/// <summary>A series default changed; SeriesDefaultItem names the default (null: all of them).</summary>
	public class SeriesDefaultChangedEventArgs : EventArgs
	{
		private string propSeriesDefaultItem;

		public SeriesDefaultChangedEventArgs(string seriesDefaultItem)
		{
			propSeriesDefaultItem = seriesDefaultItem;
		}

		public string SeriesDefaultItem { get { return propSeriesDefaultItem; } }
	}
}

namespace SolvoTro.IxsaVex.Charting.Designer
{
	public class TextChangedEventArgs : EventArgs
	{
		public string Text;
	}

	public class ColorChangedEventArgs : EventArgs
	{
		private int propPosition;
		private Color propSelectedColor;

		public ColorChangedEventArgs(int position, Color selectedColor)
		{
			propPosition = position;
			propSelectedColor = selectedColor;
		}

		public int Position { get { return propPosition; } }
		public Color SelectedColor { get { return propSelectedColor; } }
	}
}

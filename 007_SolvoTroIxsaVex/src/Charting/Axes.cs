// The horizontal axes (AxisX, AxisXPrime) and their extra-axis list, the chart title, the text painters of
// labels, and the border label list: the classes the grid builds.
using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.Xml;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>The horizontal axis of the 2D grid.</summary>
	[Browsable(true)]
	[TypeConverter(typeof(ExpandableObjectConverter))]
	[Description("Expand to see Axis properties")]
	public class AxisX : Axis2DLinear
	{
		internal int propBarGap = 25;
		internal int propBarOverlap;

		/// <summary>Labels of a horizontal axis sit below their tick, centred.</summary>
		public AxisX()
		{
			LabelProperties.HorizontalAlignment = StringAlignment.Center;
			LabelProperties.VerticalAlignment = StringAlignment.Near;
			isHorizontal = true;
			// as the 3D X axis, the horizontal axis counts data points unless it is set to values
			AxisMode = AxisMode.Category;
		}

		/// <summary>The gap between bar groups, in percent of one interval.</summary>
		[DefaultValue(25)]
		[Description("The gap between groups of bars, in percent of one interval.")]
		public int BarGap
		{
			get { return propBarGap; }
			set { propBarGap = Math.Max(0, Math.Min(100, value)); FireRecalcLayoutEvent(); }
		}

		/// <summary>How much the bars of one group overlap, in percent of a bar's width.</summary>
		[DefaultValue(0)]
		[Description("How much side-by-side bars overlap, in percent of a bar.")]
		public int BarOverlap
		{
			get { return propBarOverlap; }
			set { propBarOverlap = Math.Max(0, Math.Min(100, value)); FireRecalcLayoutEvent(); }
		}

		/// <summary>The data point drawn at the position: the points are drawn in their own order.</summary>
		public int GetSortedDataPoint(int index)
		{
			return index;
		}

		public override SolvoTro.IxsaVex.SeriesData.SeriesComponent GetSeriesComponentType()
		{
			return SeriesData.SeriesComponent.X;
		}

		public override bool DoesSeriesBelongToAxis(SeriesDrawing seriesDrawing)
		{
			return seriesDrawing.MapToXList == this.indexWithinList && seriesDrawing.MapToXPrime == false;
		}

		/// <summary>The horizontal axis is drawn relative to the vertical axis.</summary>
		public override void GenerateDrawingObjects(ArrayList visualGridObjList, ArrayList visualAxisList, Hashtable axisMap)
		{
			try
			{
				Axis2DLinear yAxis = (Axis2DLinear)axisMap[AxisTypes.Y];
				if (yAxis != null)
				{
					GenerateDependantAxisDrawingObject(yAxis, visualGridObjList, visualAxisList);
				}
			}
			catch (Exception)
			{
			}
		}

		public override AxisTypes GetAxisType()
		{
			return AxisTypes.X;
		}

		public override string ToString()
		{
			return "AxisX";
		}

		protected override void WriteToXmlNode(XmlDocument doc, TemplateFlags flags, XmlElement element)
		{
			base.WriteToXmlNode(doc, flags, element);
			if (!XmlHelper.IgnoreDefaultValue(flags, this, "BarGap")) XmlHelper.WriteElementString(doc, element, "barGap", BarGap.ToString());
			if (!XmlHelper.IgnoreDefaultValue(flags, this, "BarOverlap")) XmlHelper.WriteElementString(doc, element, "barOverlap", BarOverlap.ToString());
		}

		protected override void ReadFromXmlNode(XmlNode node, TemplateFlags flags)
		{
			try
			{
				base.ReadFromXmlNode(node, flags);
				if (XmlHelper.DoesElementExist(node, "barGap")) propBarGap = XmlHelper.ReadElementInt(node, "barGap");
				if (XmlHelper.DoesElementExist(node, "barOverlap")) propBarOverlap = XmlHelper.ReadElementInt(node, "barOverlap");
			}
			catch (Exception)
			{
			}
		}
	}

	/// <summary>The secondary horizontal axis, at the top of the grid.</summary>
	public class AxisXPrime : AxisX
	{
		public AxisXPrime()
		{
			LabelProperties.VerticalAlignment = StringAlignment.Far;
			this.AxisPosition = AxisPositionType.Top;
		}

		[DefaultValue(AxisPositionType.Top)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public override AxisPositionType AxisPosition
		{
			get { return base.AxisPosition; }
			set { base.AxisPosition = value; }
		}

		public override bool DoesSeriesBelongToAxis(SeriesDrawing seriesDrawing)
		{
			return seriesDrawing.MapToXPrimeList == this.indexWithinList && seriesDrawing.MapToXPrime == true;
		}

		public override AxisTypes GetAxisType()
		{
			return AxisTypes.XPrime;
		}

		public override string ToString()
		{
			return "AxisXPrime";
		}

		protected override void WriteToXmlNode(XmlDocument doc, TemplateFlags flags, XmlElement element)
		{
			if (flags.IgnoreXPrimeAxis)
				return;
			base.WriteToXmlNode(doc, flags, element);
		}

		protected override void ReadFromXmlNode(XmlNode node, TemplateFlags flags)
		{
			if (flags.IgnoreXPrimeAxis)
				return;
			base.ReadFromXmlNode(node, flags);
		}
	}

	/// <summary>Extra horizontal axes beside the grid's own.</summary>
	public class AxisXList : AxisTypeListBase
	{
		public AxisXList(ICollection c) : base(c)
		{
		}

		public AxisXList()
		{
		}

		public override void ClearAllMapping()
		{
			for (int i = 0; i < grid.chart.SeriesDrawingList.Count; ++i)
			{
				grid.chart.GetSeriesDrawing(i).MapToXList = -1;
			}
		}

		public override void UpdateMapping()
		{
			int lastIndex = Count - 1;
			for (int i = 0; i < grid.chart.SeriesDrawingList.Count; ++i)
			{
				if (grid.chart.GetSeriesDrawing(i).MapToXList > lastIndex)
				{
					grid.chart.GetSeriesDrawing(i).MapToXList = -1;
				}
			}
		}

		/// <summary>Spreads the axes evenly over the margin below the grid.</summary>
		public override void ArrangeEvenly()
		{
			if (Count <= 0 || grid == null)
				return;
			int delta = (int)((double)grid.MarginAxisBottom / ((double)Count + 1.0));
			int i = 1;
			foreach (AxisX axis in this)
			{
				axis.Offset = i * delta;
				++i;
			}
		}

		public virtual AxisX GetAxis(string name)
		{
			foreach (AxisX axis in this)
			{
				if (axis.Name == name)
					return axis;
			}
			return null;
		}

		public virtual AxisX this[string name]
		{
			get { return GetAxis(name); }
			set
			{
				int index = IndexOf(GetAxis(name));
				if (index >= 0)
					base[index] = value;
			}
		}

		public virtual AxisX GetAxis(int index)
		{
			if (index >= 0 && index < Count)
				return (AxisX)base[index];
			return null;
		}
	}

	/// <summary>The chart's title.</summary>
	public class Title : TextBase
	{
		public Title()
		{
			Text = "Chart Title";
		}

		protected override CoupleToObject GetCoupleToObjectType()
		{
			return CoupleToObject.ChartTitle;
		}

		/// <summary>The title writes its text properties with its size and location.</summary>
		protected override void WriteToXmlNode(XmlDocument doc, TemplateFlags flags, XmlElement element)
		{
			WriteToXmlNodeWithIgnore(doc, flags, element, false, false);
		}

		protected override void ReadFromXmlNode(XmlNode node, TemplateFlags flags)
		{
			ReadFromXmlNodeWithIgnore(node, flags, false, false);
		}
	}

	/// <summary>The text painter of axis and border labels.</summary>
	public class TextPainterLabel : TextPainter
	{
	}

	/// <summary>The text painter of a series' marker labels.</summary>
	public class TextPainterMarkerLabel : TextPainter
	{
	}

	/// <summary>The border labels of a chart object.</summary>
	public class BorderLabelList : ArrayList
	{
		private VisualChartObject visualChartObject;

		public void SetVisualChartObjectBackPointer(VisualChartObject obj)
		{
			visualChartObject = obj;
			foreach (BorderLabel label in this)
				label.VisualChartObject = obj;
		}

		public override int Add(object value)
		{
			BorderLabel label = value as BorderLabel;
			if (label != null && visualChartObject != null)
				label.VisualChartObject = visualChartObject;
			return base.Add(value);
		}

		public BorderLabel GetBorderLabel(string name)
		{
			foreach (BorderLabel label in this)
			{
				if (label.Name == name)
					return label;
			}
			return null;
		}

		public XmlElement WriteProperties(XmlDocument doc, TemplateFlags flags, string nodeName)
		{
			XmlElement list = doc.CreateElement(nodeName);
			foreach (BorderLabel label in this)
			{
				XmlElement node = label.WriteProperties(doc, flags, "borderLabel");
				list.AppendChild(node == null ? doc.CreateElement("borderLabel") : node);
			}
			return list.HasChildNodes ? list : null;
		}

		public void ReadProperties(XmlNode node, TemplateFlags flags)
		{
			if (node == null)
				return;
			Clear();
			foreach (XmlNode child in node.SelectNodes("borderLabel"))
			{
				BorderLabel label = CreateBorderLabel();
				label.ReadProperties(child, flags);
				Add(label);
			}
		}

		/// <summary>The kind of label the list reads from XML.</summary>
		protected virtual BorderLabel CreateBorderLabel()
		{
			return new BorderLabel();
		}
	}
}

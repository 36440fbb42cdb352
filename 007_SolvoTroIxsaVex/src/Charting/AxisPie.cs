/*
 * Pie chart axis that turns the plot rectangle into a centered square holding the pie and maps its
 * start position setting to a start angle. PrepareAxisCoordinateSystem computes the center, radius
 * and square extent, which the internal getters return, so those getters give zeros until it has
 * run. Nothing is read from the data, and the point and value transforms return zero. Settings are
 * saved either as a stream of elements through XmlTextWriter and XmlTextReader or as XML nodes;
 * only the node path is skipped when template flags ignore the pie axis.
 */
using System;
using System.Design;
using System.Xml;
using System.Windows.Forms;
using System.Drawing;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Collections;
using System.Diagnostics;
using SolvoTro.IxsaVex.SeriesData;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// Summary description for AxisPie.
	/// </summary>
	[
		TypeConverter(typeof(SolvoTro.IxsaVex.Charting.AxisConverter)),
		System.ComponentModel.DescriptionAttribute ("Expand to see Axis properties"),
		Browsable(true)
	]
	public class AxisPie : AxisBase
	{

		/// <summary>
		/// Set only by SetWorldExtents; all three use the same pixel coordinates as the rectangle
		/// passed to it.
		/// </summary>
		internal Rectangle worldExtent;
		internal Point originWorldPoint;
		internal int maxPieRadius;

		private PolarAxisPositionType propAxisStartLocation;
		[
			Browsable(true),
			DefaultValue(PolarAxisPositionType.Right),
			Description("Defines the starting position of the first pie slice."),
			NotifyParentProperty(true)
		]
		public PolarAxisPositionType StartPosition 
		{
			set 
			{
				propAxisStartLocation = value;
				FireRecalcLayoutEvent();
			}
			get {return propAxisStartLocation;}
		}

		private RotationDirection propRotationDirection;
		[
			Browsable(true),
			DefaultValue(RotationDirection.Clockwise),
			Description("Defines which direction the the pie slices will display around the pie."),
			NotifyParentProperty(true)
		]
		public RotationDirection Direction 
		{
			set 
			{
				propRotationDirection = value;
				FireRecalcLayoutEvent();
			}
			get {return propRotationDirection;}
		}

		[
			DefaultValue("#0.##"),
			Description("Defines the mask for formatting axis labels and marker labels."),
			NotifyParentProperty(true)
		]
		public override string LabelFormatMask
		{
			// The override adds a layout recalculation after storing the mask in the base class.
			set {
				base.LabelFormatMask = value;
				FireRecalcLayoutEvent();
			}
			get {return base.LabelFormatMask;}
		}

		#region GetSeriesComponentType
		public override SolvoTro.IxsaVex.SeriesData.SeriesComponent GetSeriesComponentType()
		{
			return SeriesComponent.Y;
		}
		#endregion

		#region GetStartAngle
		internal float GetStartAngle()
		{
			// Right and any value not listed keep 0 degrees; Bottom gives 90, Left 180 and Top
			// 270, so the angles run clockwise on screen, where y points down.
			float startAngle = 0;
			switch (propAxisStartLocation)
			{
				case PolarAxisPositionType.Bottom:
					startAngle = 90;
					break;
				case PolarAxisPositionType.Left:
					startAngle = 180;
					break;
				case PolarAxisPositionType.Top:
					startAngle = 270;
					break;
			}
			return startAngle;
		}
		#endregion
	
		#region GenerateDrawingObjects
		public override void GenerateDrawingObjects(ArrayList visualGridObjList, ArrayList visualAxisList, Hashtable axisMap)
		{
			// nothing to generate
		}
		#endregion

		#region GetAxisType
		public override AxisTypes GetAxisType()
		{
			return AxisTypes.Pie;
		}
		#endregion

		#region GetWorldExtent
		internal Rectangle GetWorldExtent()
		{
			return worldExtent;
		}
		#endregion

		#region GetCenterPoint
		internal PointF GetCenterPoint()
		{
			return originWorldPoint;
		}
		#endregion

		#region GetMaxPieRect
		internal Rectangle GetMaxPieRect()
		{
			// Built from the integer radius, so it can be one pixel smaller than worldExtent: with
			// a smaller side of 201, the radius is 100 and this square is 200 wide while
			// worldExtent is 201.
			Rectangle pieRect = new Rectangle(originWorldPoint.X - (int)maxPieRadius, originWorldPoint.Y - (int)maxPieRadius, (int)maxPieRadius*2, (int)maxPieRadius*2);
			return pieRect;
		}
		#endregion

		#region GetMaxPieRadius
		internal int GetMaxPieRadius()
		{
			return maxPieRadius;
		}
		#endregion

		#region ReconcileAxisToData
		/// <summary>
		/// Pie sizing here depends only on the rectangle, so no data is gathered.
		/// </summary>
		public override void ReconcileAxisToData(SeriesDrawingCollection seriesDrawingList, ChartTypeBase chartTypeHelper, int startDataPoint, int endDataPoint)
		{
			
		}
		#endregion

		#region PrepareAxisCoordinateSystem
		public override void PrepareAxisCoordinateSystem(Rectangle rect)
		{	
			try
			{
				SetWorldExtents(rect);
			}
			catch (Exception exc)
			{
				System.Diagnostics.Debug.WriteLine(exc);
			}
		}
		#endregion

		#region SetWorldExtents
		public virtual void SetWorldExtents(Rectangle rect)
		{			
			// calculate origin
			originWorldPoint.X = rect.X + (rect.Width / 2);
			originWorldPoint.Y = rect.Y + (rect.Height / 2);

			// The smaller side sets the square so the pie fits both ways. Example: rect (10, 20,
			// 300, 200) gives center (160, 120), smaller side 200, radius 100 and world extent
			// (60, 20, 200, 200).
			int largestDimension = Math.Min(rect.Width, rect.Height);

			// calculate radius
			maxPieRadius = largestDimension / 2;

			// Extents are set relative to the width and height, so we set the largest dimension = the smallest values of the width and height
			worldExtent.X = originWorldPoint.X - maxPieRadius;
			worldExtent.Y = originWorldPoint.Y - maxPieRadius;
			worldExtent.Width = largestDimension;
			worldExtent.Height = largestDimension;
		}
		#endregion

		#region Serialization
		#region SerializeToElement
		protected override void SerializeToElement(XmlTextWriter writer, TemplateFlags flags)
		{
			// This stream writer does not check IgnorePieAxis; it always writes the three elements
			// after the base class's, in this fixed order.
			try
			{
				base.SerializeToElement(writer, flags);
			
				writer.WriteElementString("startPosition", StartPosition.ToString() );
				writer.WriteElementString("direction", Direction.ToString() );
				writer.WriteElementString("labelFormatMask", LabelFormatMask);
			}
			catch (Exception exc)
			{
				System.Diagnostics.Debug.WriteLine(exc);
			}
		}
		#endregion

		#region SerializeFromElement
		protected override void SerializeFromElement(XmlTextReader reader, TemplateFlags flags)
		{
			// ReadElementString reads elements in sequence, so they must arrive in the order
			// SerializeToElement wrote them. Enum names match case-insensitively, and an unknown
			// name throws, is logged, and leaves the later fields unread.
			try
			{
				base.SerializeFromElement(reader, flags);
			
				StartPosition = (PolarAxisPositionType)System.Enum.Parse(typeof(PolarAxisPositionType), reader.ReadElementString("startPosition"), true);
				Direction = (RotationDirection)System.Enum.Parse(typeof(RotationDirection), reader.ReadElementString("direction"), true);			
				LabelFormatMask = reader.ReadElementString("labelFormatMask");
			}
			catch (Exception exc)
			{
				System.Diagnostics.Debug.WriteLine(exc);
			}
		}
		#endregion

		#region WriteToXmlNode
		protected override void WriteToXmlNode(XmlDocument doc, TemplateFlags flags, XmlElement element)
		{
			// Unlike the stream writer, this node path skips the pie axis when the flags say so,
			// and writes each value only when XmlHelper.IgnoreDefaultValue returns false for it.
			try
			{
				if (flags.IgnorePieAxis == true)
					return;
					
				base.WriteToXmlNode(doc, flags, element);

				// start position - ignore if default
				if (!XmlHelper.IgnoreDefaultValue(flags, this, "StartPosition"))
					XmlHelper.WriteElementString(doc, element, "startPosition", StartPosition.ToString());
				// direction - ignore if default
				if (!XmlHelper.IgnoreDefaultValue(flags, this, "Direction"))
					XmlHelper.WriteElementString(doc, element, "direction", Direction.ToString());
				// label format mask - ignore if default
				if (!XmlHelper.IgnoreDefaultValue(flags, this, "LabelFormatMask"))
					XmlHelper.WriteElementString(doc, element, "labelFormatMask", LabelFormatMask);
			}
			catch (Exception exc)
			{
				System.Diagnostics.Debug.WriteLine(exc);
			}
		}
		#endregion

		#region ReadFromXmlNode
		protected override void ReadFromXmlNode(XmlNode node, TemplateFlags flags)
		{
			try
			{
				if (flags.IgnorePieAxis == true)
					return;
					
				// Each element that is present is applied through its setter, firing a layout
				// recalculation; missing elements keep the current values.
				base.ReadFromXmlNode(node, flags);

				// StartPosition
				if (XmlHelper.DoesElementExist(node, "startPosition"))
					StartPosition = (PolarAxisPositionType)System.Enum.Parse(typeof(PolarAxisPositionType), XmlHelper.ReadElementString(node, "startPosition"), true);
				
				// Direction
				if (XmlHelper.DoesElementExist(node, "direction"))
					Direction = (RotationDirection)System.Enum.Parse(typeof(RotationDirection), XmlHelper.ReadElementString(node, "direction"), true);			

				// LabelFormatMask
				if (XmlHelper.DoesElementExist(node, "labelFormatMask"))
					LabelFormatMask = XmlHelper.ReadElementString(node, "labelFormatMask");
			}
			catch (Exception exc)
			{
				System.Diagnostics.Debug.WriteLine(exc);
			}
		}
		#endregion
		#endregion

		#region ToString
		public override string ToString()
		{
			return "AxisPie";
		}
		#endregion

		#region TransformOverrides
		public override float TransformPoint(double point)
		{			
			return 0;
		}

		public override double TransformToValue(Point point)
		{			
			return 0;
		}
		#endregion
	}
	
}

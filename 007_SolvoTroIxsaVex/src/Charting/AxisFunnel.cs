/*
 * Funnel chart axis that holds funnel drawing settings and the maximum value used to size segment
 * fills. ReconcileAxisToData asks the chart type helper for the data maximum and point count.
 * PrepareAxisCoordinateSystem, which must run afterwards, then picks the active maximum: the user
 * override when it is above zero, otherwise the calculated one. Grid lines and axis mode are fixed
 * and hidden from the designer, and nothing is added to the drawing lists. Settings round-trip
 * through XML and are skipped entirely when the template flags ask to ignore the funnel axis.
 */
using System;
using System.Design;
using System.Windows.Forms;
using System.Drawing;
using System.Xml.Serialization;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Collections;
using System.Diagnostics;
using System.Xml;
using SolvoTro.IxsaVex.SeriesData;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// Summary description for AxisFunnel.
	/// </summary>
	[
		TypeConverter(typeof(SolvoTro.IxsaVex.Charting.AxisConverter)),
		System.ComponentModel.DescriptionAttribute ("Expand to see Axis properties"),
		Browsable(true)
	]
	public class AxisFunnel : AxisBase
	{
		#region Public Props
		/// <summary>
		/// Zero or any negative value means no override; PrepareAxisCoordinateSystem then falls
		/// back to the calculated maximum.
		/// </summary>
		internal double propMaxAxisValueUser = 0;		// normally calculated from user data set, but can provided by user on axis settings
		[
			DefaultValue(0d),
			NotifyParentProperty(true),
			Description("Sets and gets the user override for the max axis value used to calculate segment percent fills.")
		]
		public double MaxAxisValueUser
		{
			// Changing the override fires a layout recalculation, because the active maximum, and
			// so every segment's percent fill, depends on it.
			set {
				propMaxAxisValueUser = value;
				FireRecalcLayoutEvent();
			}
			get {return propMaxAxisValueUser;}
		}

		internal int propSmallEndSizePercent = 30;
		[
			DefaultValue(30),
			Description("Sets and gets a value between 0 and 100 representing the size of the small end of the funnel as a percent of the size of the large end of the funnel."),
			NotifyParentProperty(true)
		]
		public int SmallEndSizePercent
		{
			set {
				propSmallEndSizePercent = value;
				FireRecalcLayoutEvent();
			}
			get {return propSmallEndSizePercent;}
		}

		internal bool propLabelsEnabled = true;
		[
			DefaultValue(true),
			Description("Sets and gets the boolean that turns funnel bottom labels on and off."),
			NotifyParentProperty(true)
		]
		public bool LabelsEnabled
		{
			// Only a changed event is raised here, not a layout recalculation as with the other
			// funnel settings.
			set {
				propLabelsEnabled = value;
				FireChangedEvent();
			}
			get {return propLabelsEnabled;}
		}

		internal int propArcWidth = 70;
		[
			DefaultValue(70),
			Description("Sets and gets the value that controls the curve of the funnel."),
			NotifyParentProperty(true)
		]
		public int ArcWidth
		{
			set {
				propArcWidth = value;
				FireRecalcLayoutEvent();
			}
			get {return propArcWidth;}
		}

		/// <summary>
		/// Both fills are created once and exposed read-only; callers edit them in place, and the
		/// designer serializes their contents rather than replacing the object.
		/// </summary>
		Background propFunnelFill = new Background();
		[
			Browsable(true),
			Category("Background"),
			Description("Expand to see background properties to fill the main funnel background area."),
			DesignerSerializationVisibility(DesignerSerializationVisibility.Content),
			NotifyParentProperty(true),
			System.Web.UI.PersistenceMode(System.Web.UI.PersistenceMode.InnerProperty),
			ReadOnly(true)
		]
		public Background FunnelFill
		{
			get {return propFunnelFill;}
		}

		Background propFunnelEndFill = new Background();
		[
			Browsable(true),
			Category("Background"),
			Description("Expand to see background properties to fill the large end of the funnel area."),
			DesignerSerializationVisibility(DesignerSerializationVisibility.Content),
			NotifyParentProperty(true),
			System.Web.UI.PersistenceMode(System.Web.UI.PersistenceMode.InnerProperty),
			ReadOnly(true)
		]
		public Background FunnelEndFill
		{
			get {return propFunnelEndFill;}
		}

		/// <summary>
		/// Single quotes make the percent sign a literal in a .NET custom numeric format, so the
		/// value is not multiplied by 100; 12.345 formats as 12.3%.
		/// </summary>
		private string propLabelFormatMaskPercentFill = "#0.0'%'";
		[
			DefaultValue("#0.0'%'"),
			Description("Sets and Gets the mask for formatting marker labels showing the percent fill of each sement."),
			NotifyParentProperty(true)
		]
		public string LabelFormatMaskPercentFill
		{
			set {
				propLabelFormatMaskPercentFill = value;
				FireRecalcLayoutEvent();
			}
			get {return propLabelFormatMaskPercentFill;}
		}
		#endregion

		#region Constructor
		public AxisFunnel() : base()
		{
			// Subscribing to both fills makes an edit inside either Background reach this axis's
			// PropertyChangedHandler.
			propFunnelFill.PropertyChangedEvent += new PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);
			propFunnelEndFill.PropertyChangedEvent += new PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);
		}
		#endregion

		#region DesignerSerializationVisibilityHiddenProps
		/// <summary>
		/// The funnel axis always reports Category mode; assignments are ignored, and the property
		/// is hidden from the grid and from designer serialization.
		/// </summary>
		[
			Browsable(false),
			DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)
		]
		public override AxisMode AxisMode 
		{
			get {return SolvoTro.IxsaVex.Charting.AxisMode.Category;}
			set { ;}
		}

		/// <summary>
		/// A funnel has no grid lines, so their line settings are null and the on flag is fixed at
		/// false; callers reading GridLineProperties from a funnel axis must handle null.
		/// </summary>
		[
			Browsable(false),
			DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)
		]
		public override SolvoTro.IxsaVex.Charting.Line GridLineProperties 
		{
			get {return null;}
		}

		[
			Browsable(false),
			DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)
		]
		public override bool GridLinesOn
		{
			get {return false;}
			set {;}
		}
		#endregion

		#region GetSeriesComponentType
		public override SolvoTro.IxsaVex.SeriesData.SeriesComponent GetSeriesComponentType()
		{
			return SeriesComponent.Y;
		}
		#endregion

		#region IsImpliedCategoryAxis
		protected override bool IsImpliedCategoryAxis()
		{
			return true;
		}
		#endregion

		#region GenerateDrawingObjects
		/// <summary>
		/// The lists and the axis map are left untouched.
		/// </summary>
		public override void GenerateDrawingObjects(ArrayList visualGridObjList, ArrayList visualAxisList, Hashtable axisMap)
		{
			// nothing to generate
		}
		#endregion

		#region GetAxisType
		public override AxisTypes GetAxisType()
		{
			return AxisTypes.Funnel;
		}
		#endregion
		
		/// <summary>
		/// These values are filled by ReconcileAxisToData and PrepareAxisCoordinateSystem and read
		/// through the public getters; until those run they stay zero.
		/// </summary>
		internal double maxAxisValueCalculated = 0;
		internal int totalDataPoints = 0;
		public int GetTotalDataPoints() {return totalDataPoints;}
		internal double activeMaxValue = 0;
		public double GetActiveMaxValue() {return activeMaxValue;}
		public double GetCalculatedMaxValue() {return maxAxisValueCalculated;}

		#region ReconcileAxisToData
		public override void ReconcileAxisToData(SeriesDrawingCollection seriesDrawingList, ChartTypeBase chartTypeHelper, int startDataPoint, int endDataPoint)
		{	
			try
			{
				// Both results are reset before the call, so if GetAxisData throws they stay at
				// zero rather than keeping the previous pass's numbers.
				maxAxisValueCalculated = 0;

				totalDataPoints = 0;
				double cMax = 0;
				int cnt = 0;
				// The minimum returned by the helper is discarded; only the maximum and the point
				// count are kept.
				chartTypeHelper.GetAxisData(this, seriesDrawingList, startDataPoint, endDataPoint, out double cMin, out cMax, out cnt);
				totalDataPoints = cnt;
				maxAxisValueCalculated = cMax;
			
			}
			catch (Exception exc)
			{
				// Errors are only written to debug output and never reach the caller.
				System.Diagnostics.Debug.WriteLine(exc);
			}
		}
		#endregion

		#region PrepareAxisCoordinateSystem
		public override void PrepareAxisCoordinateSystem(Rectangle rect)
		{	
			try
			{
				// The rect argument is not used; only the maximum is chosen. Example: override 0
				// and calculated 250 gives 250; override 500 gives 500 whatever the data; override
				// -5 also falls back to 250.
				if (propMaxAxisValueUser > 0)
					activeMaxValue = propMaxAxisValueUser;
				else
					activeMaxValue = maxAxisValueCalculated;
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
			// When the template flags ignore the funnel axis, the element is left empty. The base
			// writer is not called; general values such as the label mask, color and line width
			// are written here directly, each scalar only when XmlHelper.IgnoreDefaultValue
			// returns false for its property name.
			try
			{
				// skip funnel axis
				if (flags.IgnoreFunnelAxis == true)
					return;
					
				// max chars - ignore if default
				if (!XmlHelper.IgnoreDefaultValue(flags, this, "MaxDisplayedLabelChars"))
					XmlHelper.WriteElementString(doc, element, "maxDisplayedLabelChars", MaxDisplayedLabelChars.ToString());
				// label offset - ignore if default
				if (!XmlHelper.IgnoreDefaultValue(flags, this, "LabelOffset"))
					XmlHelper.WriteElementString(doc, element, "labelOffset", LabelOffset.ToString());
				// label format mask - ignore if default
				if (!XmlHelper.IgnoreDefaultValue(flags, this, "LabelFormatMask"))
					XmlHelper.WriteElementString(doc, element, "labelFormatMask", LabelFormatMask);

				// color - ignore if default
				if (!XmlHelper.IgnoreDefaultValue(flags, this, "Color"))
					XmlHelper.WriteElementColor(doc, element, "color", Color); 
				// line width - ignore if default
				if (!XmlHelper.IgnoreDefaultValue(flags, this, "LineWidth"))
					XmlHelper.WriteElementString(doc, element, "lineWidth", LineWidth.ToString());

				// Label Properties class
				XmlNode childNode = LabelProperties.WriteProperties(doc, flags, "labelProperties");
				// WriteProperties may return null, in which case no child element is added.
				if (childNode != null)
					element.AppendChild(childNode);

				// maxAxisValueUser - ignore if default
				if (!XmlHelper.IgnoreDefaultValue(flags, this, "MaxAxisValueUser"))
					XmlHelper.WriteElementString(doc, element, "maxAxisValueUser", MaxAxisValueUser.ToString());

				// SmallEndSizePercent - ignore if default
				if (!XmlHelper.IgnoreDefaultValue(flags, this, "SmallEndSizePercent"))
					XmlHelper.WriteElementString(doc, element, "smallEndSizePercent", SmallEndSizePercent.ToString());

				// ArcWidth - ignore if default
				if (!XmlHelper.IgnoreDefaultValue(flags, this, "ArcWidth"))
					XmlHelper.WriteElementString(doc, element, "arcWidth", ArcWidth.ToString());

				// LabelFormatMaskPercentFill - ignore if default
				if (!XmlHelper.IgnoreDefaultValue(flags, this, "LabelFormatMaskPercentFill"))
					XmlHelper.WriteElementString(doc, element, "labelFormatMaskPercentFill", LabelFormatMaskPercentFill.ToString());

				// LabelsEnabled - ignore if default
				if (!XmlHelper.IgnoreDefaultValue(flags, this, "LabelsEnabled"))
					XmlHelper.WriteElementString(doc, element, "labelsEnabled", LabelsEnabled.ToString());

				// Funnel Fill
				childNode = FunnelFill.WriteProperties(doc, flags, "funnelFill");
				// Element names written here must match those ReadFromXmlNode looks for, or the
				// fill settings are lost on reload.
				if (childNode != null)
					element.AppendChild(childNode);

				// Funnel End Fill
				childNode = FunnelEndFill.WriteProperties(doc, flags, "funnelEndFill");
				if (childNode != null)
					element.AppendChild(childNode);
			}
			catch (Exception exc)
			{
				System.Diagnostics.Debug.WriteLine(exc);
			}
		}
		#endregion

		#region SerializeFromXmlNode
		protected override void ReadFromXmlNode(XmlNode node, TemplateFlags flags)
		{
			// Unlike the writer, the reader first lets the base class read the general axis values
			// and then reads the funnel settings. Each value goes through its property setter, so
			// reading fires the same layout and changed events as a user edit. Absent elements
			// leave the current value unchanged.
			try
			{
				// skip funnel axis
				if (flags.IgnoreFunnelAxis == true)
					return;

				base.ReadFromXmlNode(node, flags);

				// MaxAxisValueUser
				if (XmlHelper.DoesElementExist(node, "maxAxisValueUser"))
					MaxAxisValueUser = XmlHelper.ReadElementDouble(node, "maxAxisValueUser");

				// SmallEndSizePercent
				if (XmlHelper.DoesElementExist(node, "smallEndSizePercent"))
					SmallEndSizePercent = XmlHelper.ReadElementInt(node, "smallEndSizePercent");

				// ArcWidth
				if (XmlHelper.DoesElementExist(node, "arcWidth"))
					ArcWidth = XmlHelper.ReadElementInt(node, "arcWidth");

				// LabelFormatMaskPercentFill
				if (XmlHelper.DoesElementExist(node, "labelFormatMaskPercentFill"))
					LabelFormatMaskPercentFill = XmlHelper.ReadElementString(node, "labelFormatMaskPercentFill");

				// LabelsEnabled
				if (XmlHelper.DoesElementExist(node, "labelsEnabled"))
					LabelsEnabled = XmlHelper.ReadElementBoolean(node, "labelsEnabled");

				// Funnel Fill
				if (XmlHelper.DoesElementExist(node, "funnelFill"))
					FunnelFill.ReadProperties(XmlHelper.GetChildNode(node, "funnelFill"), flags);

				// Funnel End Fill
				if (XmlHelper.DoesElementExist(node, "funnelEndFill"))
					FunnelEndFill.ReadProperties(XmlHelper.GetChildNode(node, "funnelEndFill"), flags);

			}
			catch (Exception exc)
			{
				// An exception stops the read partway; values assigned before it keep their new
				// settings.
				System.Diagnostics.Debug.WriteLine(exc);
			}
		}
		#endregion

		#region ToString
		public override string ToString()
		{
			return "AxisFunnel";
		}
		#endregion

	}

}

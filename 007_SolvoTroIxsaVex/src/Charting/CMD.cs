/*
 * Holds two groups of chart settings that a property grid can edit and that are saved to and read
 * from XML. PropertyPageEnabler keeps one flag per run-time property page, plus the context-menu
 * choice and the starting page. PropertyPageEnablerConverter makes it appear as an expandable row
 * with blank summary text. QuickLayoutData keeps anchor styles and relative positions and sizes
 * for the grid, title and legend. ReadProperties and WriteProperties move these values to and from
 * an XmlNode, and GetQuickLayoutTypeData builds a filled-in instance for one named preset; any
 * layout value not set by a preset or by XML keeps the sentinel INVALID_LAYOUT_LOCATION.
 */
using System;
using System.ComponentModel;
using System.Xml;
using System.Windows.Forms;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// The PropertyPageEnabler class is a settings object that allows you to enable or disable each of the Property Pages from being displayed to the end user during run time.
	/// </summary>
	[DescriptionAttribute("Expand to see possible property pages."), TypeConverter(typeof(PropertyPageEnablerConverter)),
	BrowsableAttribute(true)]
	public class PropertyPageEnabler : PropertyObject {
		/// <summary>
		/// Stored in propContextMenuItems with no checks. NotifyParentProperty, which every
		/// property of this class carries, makes the designer refresh the expanded
		/// PropertyPageEnabler row when this value changes.
		/// </summary>
		[BrowsableAttribute(true), DefaultValueAttribute(ContextMenuItem.Both), DescriptionAttribute("Specifies which context menu items to use at run time."),
		NotifyParentPropertyAttribute(true)]
		public ContextMenuItem ContextMenuItems {
			get {return propContextMenuItems;}
			set {propContextMenuItems = value;}
		}

		/// <summary>
		/// The default attribute matches the field initializer (Series), so the designer shows this
		/// value as changed only after someone edits it.
		/// </summary>
		[BrowsableAttribute(true), DefaultValueAttribute(PropertyPage.Series), DescriptionAttribute("Specifies the property page to display initially when used at run time."),
		NotifyParentPropertyAttribute(true)]
		public PropertyPage StartingPropertyPage {
			get {return propStartingPropertyPage;}
			set {propStartingPropertyPage = value;}
		}

		/// <summary>
		/// Each Display flag below passes straight through to its prop field. All of them start
		/// true, matching their DefaultValue, so every page is shown until it is turned off.
		/// </summary>
		[BrowsableAttribute(true), DefaultValueAttribute(true), DescriptionAttribute("Enables or disables the About page at run time."),
		NotifyParentPropertyAttribute(true)]
		public bool DisplayAboutPage {
			get {return propDisplayAboutPage;}
			set {propDisplayAboutPage = value;}
		}

		[BrowsableAttribute(true), DefaultValueAttribute(true), DescriptionAttribute("Enables or disables the Annotation page at run time."),
		NotifyParentPropertyAttribute(true)]
		public bool DisplayAnnotationPage {
			get {return propDisplayAnnotationPage;}
			set {propDisplayAnnotationPage = value;}
		}

		[BrowsableAttribute(true), DefaultValueAttribute(true), DescriptionAttribute("Enables or disables the Axis page at run time."),
		NotifyParentPropertyAttribute(true)]
		public bool DisplayAxisPage {
			get {return propDisplayAxisPage;}
			set {propDisplayAxisPage = value;}
		}

		[BrowsableAttribute(true), DefaultValueAttribute(true), DescriptionAttribute("Enables or disables the Gallery page at run time."),
		NotifyParentPropertyAttribute(true)]
		public bool DisplayGalleryPage {
			get {return propDisplayGalleryPage;}
			set {propDisplayGalleryPage = value;}
		}

		[BrowsableAttribute(true), DefaultValueAttribute(true), DescriptionAttribute("Enables or disables the Legend page at run time."),
		NotifyParentPropertyAttribute(true)]
		public bool DisplayLegendPage {
			get {return propDisplayLegendPage;}
			set {propDisplayLegendPage = value;}
		}

		[BrowsableAttribute(true), DefaultValueAttribute(true), DescriptionAttribute("Enables or disables the Quick Layout page at run time."),
		NotifyParentPropertyAttribute(true)]
		public bool DisplayQuickLayoutPage {
			get {return propDisplayQuickLayoutPage;}
			set {propDisplayQuickLayoutPage = value;}
		}

		[BrowsableAttribute(true), DefaultValueAttribute(true), DescriptionAttribute("Enables or disables the Series page at run time."),
		NotifyParentPropertyAttribute(true)]
		public bool DisplaySeriesPage {
			get {return propDisplaySeriesPage;}
			set {propDisplaySeriesPage = value;}
		}

		[BrowsableAttribute(true), DefaultValueAttribute(true), DescriptionAttribute("Enables or disables the Title page at run time."),
		NotifyParentPropertyAttribute(true)]
		public bool DisplayTitlePage {
			get {return propDisplayTitlePage;}
			set {propDisplayTitlePage = value;}
		}

		[BrowsableAttribute(true), DefaultValueAttribute(true), DescriptionAttribute("Enables or disables the System page at run time."),
		NotifyParentPropertyAttribute(true)]
		public bool DisplaySystemPage {
			get {return propDisplaySystemPage;}
			set {propDisplaySystemPage = value;}
		}

		[BrowsableAttribute(true), DefaultValueAttribute(true), DescriptionAttribute("Enables or disables the 3D page at run time."),
		NotifyParentPropertyAttribute(true)]
		public bool Display3DPage {
			get {return propDisplay3DPage;}
			set {propDisplay3DPage = value;}
		}

		#region internal
		/// <summary>
		/// These fields are internal, so code in the same assembly can read and write them
		/// directly. Their initial values must stay equal to the DefaultValue attributes above, or
		/// the designer will misreport which settings differ from their defaults.
		/// </summary>
		internal ContextMenuItem propContextMenuItems = ContextMenuItem.Both;
		internal PropertyPage propStartingPropertyPage = PropertyPage.Series;
		internal bool propDisplayAboutPage = true;
		internal bool propDisplayAnnotationPage = true;
		internal bool propDisplayAxisPage = true;
		internal bool propDisplayGalleryPage = true;
		internal bool propDisplayLegendPage = true;
		internal bool propDisplayQuickLayoutPage = true;
		internal bool propDisplaySeriesPage = true;
		internal bool propDisplayTitlePage = true;
		internal bool propDisplaySystemPage = true;
		internal bool propDisplay3DPage = true;

		/// <summary>
		/// All state comes from the field initializers.
		/// </summary>
		public PropertyPageEnabler() {}

		/// <summary>
		/// Writes the page flags as child elements of the writer's current element, in a fixed
		/// order that SerializeFromElement depends on. bool.ToString produces "True" or "False",
		/// which Boolean.Parse reads back. If the writer throws, writing stops at that element and
		/// the method still returns normally.
		/// </summary>
		protected override void SerializeToElement(XmlTextWriter writer, TemplateFlags flags) {
			try {
				// Adding, removing or reordering an element here needs the same change in
				// SerializeFromElement, because the reader expects this exact sequence.
				writer.WriteElementString("displayAboutPage",propDisplayAboutPage.ToString());
				writer.WriteElementString("displayAnnotationPage",propDisplayAnnotationPage.ToString());
				writer.WriteElementString("displayAxisPage",propDisplayAxisPage.ToString());
				writer.WriteElementString("displayGalleryPage",propDisplayGalleryPage.ToString());
				writer.WriteElementString("displaySeriesPage",propDisplaySeriesPage.ToString());
				writer.WriteElementString("displayTitlePage",propDisplayTitlePage.ToString());
				writer.WriteElementString("displaySystemPage",propDisplaySystemPage.ToString());
				writer.WriteElementString("display3DPage",propDisplay3DPage.ToString());
			} catch (Exception) {}
		}

		/// <summary>
		/// Reads the elements back in the order they were written. ReadElementString(name) checks
		/// that the current element has that name and throws otherwise, so an out-of-order or
		/// missing element ends the read. The catch then leaves earlier flags updated and later
		/// ones at their previous values. For example, if displayGalleryPage is absent, About,
		/// Annotation and Axis take the stored values, while Gallery through 3D stay unchanged.
		/// </summary>
		protected override void SerializeFromElement(XmlTextReader reader, TemplateFlags flags) {
			try {
				// Boolean.Parse ignores case, so "true" and "TRUE" are both accepted; any text
				// other than a boolean word throws and stops the remaining reads.
				propDisplayAboutPage = Boolean.Parse(reader.ReadElementString("displayAboutPage"));
				propDisplayAnnotationPage = Boolean.Parse(reader.ReadElementString("displayAnnotationPage"));
				propDisplayAxisPage = Boolean.Parse(reader.ReadElementString("displayAxisPage"));
				propDisplayGalleryPage = Boolean.Parse(reader.ReadElementString("displayGalleryPage"));
				propDisplaySeriesPage = Boolean.Parse(reader.ReadElementString("displaySeriesPage"));
				propDisplayTitlePage = Boolean.Parse(reader.ReadElementString("displayTitlePage"));
				propDisplaySystemPage = Boolean.Parse(reader.ReadElementString("displaySystemPage"));
				propDisplay3DPage = Boolean.Parse(reader.ReadElementString("display3DPage"));
			} catch (Exception) {}
		}
		#endregion
	}

	/// <summary>
	/// Helper class to expand the PropertyPageEnabler class object in the Properties View
	/// </summary>
	public class PropertyPageEnablerConverter : ExpandableObjectConverter
	{
		#region ExpandableObjectConverter methods
		/// <summary>
		/// Reports that it can convert to PropertyPageEnabler itself and refuses
		/// InstanceDescriptor, so the designer cannot build constructor code for this object
		/// through the converter. Every other destination type goes to the base.
		/// </summary>
		public override bool CanConvertTo(ITypeDescriptorContext context, Type destinationType)
		{
			if (destinationType == typeof(PropertyPageEnabler))
				return true;
			else if (destinationType == typeof(System.ComponentModel.Design.Serialization.InstanceDescriptor))
				return false;
			else
				return base.CanConvertTo (context, destinationType);
		}

		/// <summary>
		/// Claims string as a source type; the conversion itself is left to the base ConvertFrom
		/// below.
		/// </summary>
		public override bool CanConvertFrom(ITypeDescriptorContext context, Type sourceType)
		{
			if (sourceType == typeof(string)) 
				return true;
			else
				return base.CanConvertFrom(context, sourceType);
		}

		public override object ConvertTo(ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value, Type destinationType)
		{
			// Returning an empty string gives the collapsed grid row blank text instead of
			// whatever text the base conversion would produce.
			if (destinationType == typeof(string) && value is PropertyPageEnabler)
				return "";
            else
				return base.ConvertTo (context, culture, value, destinationType);
		}

		public override object ConvertFrom(ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value)
		{
			// Does no conversion of its own: every value, including strings, is handed to
			// ExpandableObjectConverter.
			return base.ConvertFrom (context, culture, value);
		}
		#endregion
	}

	/// <summary>
	/// The QuickLayoutData class contains layout information of various chart sub-objects.
	/// </summary>
	public class QuickLayoutData {
		/// <summary>
		/// GetQuickLayoutTypeData sets this to the preset's enum member name. It starts empty, and
		/// neither ReadProperties nor WriteProperties touches it.
		/// </summary>
		internal string name = "";
		/// <summary>
		/// Caption describing the preset, filled by GetQuickLayoutTypeData. Like name, it is not
		/// part of the XML written or read here.
		/// </summary>
		internal string propertyPageName = "";

		/// <summary>
		/// Anchor values are stored as given. Every preset case in GetQuickLayoutTypeData sets the
		/// grid to BottomLeftTopRight.
		/// </summary>
		[BrowsableAttribute(true), DefaultValueAttribute(AnchorStyles.None), DescriptionAttribute("Anchor style for the Grid."),
		CategoryAttribute("Grid")]
		public GSAnchorStyles GridAnchor {
			get {return propGridAnchor;}
			set {propGridAnchor = value;}
		}

		/// <summary>
		/// Presets set the title anchor to Top, Bottom, LeftTopRight or BottomLeftRight, depending
		/// on where the title sits.
		/// </summary>
		[BrowsableAttribute(true), DefaultValueAttribute(AnchorStyles.None), DescriptionAttribute("Anchor style for the Chart Title."),
		CategoryAttribute("Chart Title")]
		public GSAnchorStyles TitleAnchor {
			get {return propTitleAnchor;}
			set {propTitleAnchor = value;}
		}

		/// <summary>
		/// Presets use Right or Left for side legends, and LeftTopRight or BottomLeftRight for
		/// stacked ones.
		/// </summary>
		[BrowsableAttribute(true), DefaultValueAttribute(AnchorStyles.None), DescriptionAttribute("Anchor style for the Legend."),
		CategoryAttribute("Legend")]
		public GSAnchorStyles LegendAnchor {
			get {return propLegendAnchor;}
			set {propLegendAnchor = value;}
		}

		/// <summary>
		/// Position and size values are fractions in the presets, such as 0.05 or 0.33. The setters
		/// accept any float, and until it is set each value holds INVALID_LAYOUT_LOCATION.
		/// </summary>
		[BrowsableAttribute(true), DefaultValueAttribute(0f), DescriptionAttribute("Relative x location of the chart title."),
		CategoryAttribute("Chart Title")]
		public float TitleX {
			get {return propTitleX;}
			set {propTitleX = value;}
		}

		[BrowsableAttribute(true), DefaultValueAttribute(0f), DescriptionAttribute("Relative y location of the chart title."),
		CategoryAttribute("Chart Title")]
		public float TitleY {
			get {return propTitleY;}
			set {propTitleY = value;}
		}

		[BrowsableAttribute(true), DefaultValueAttribute(0f), DescriptionAttribute("Relative width of the chart title."),
		CategoryAttribute("Chart Title")]
		public float TitleWidth {
			get {return propTitleWidth;}
			set {propTitleWidth = value;}
		}

		[BrowsableAttribute(true), DefaultValueAttribute(0f), DescriptionAttribute("Relative height of the chart title."),
		CategoryAttribute("Chart Title")]
		public float TitleHeight {
			get {return propTitleHeight;}
			set {propTitleHeight = value;}
		}

		[BrowsableAttribute(true), DefaultValueAttribute(0f), DescriptionAttribute("Relative x location of the chart Legend."),
		CategoryAttribute("Legend")]
		public float LegendX {
			get {return propLegendX;}
			set {propLegendX = value;}
		}

		[BrowsableAttribute(true), DefaultValueAttribute(0f), DescriptionAttribute("Relative y location of the chart Legend."),
		CategoryAttribute("Legend")]
		public float LegendY {
			get {return propLegendY;}
			set {propLegendY = value;}
		}

		[BrowsableAttribute(true), DefaultValueAttribute(0f), DescriptionAttribute("Relative width of the chart Legend."),
		CategoryAttribute("Legend")]
		public float LegendWidth {
			get {return propLegendWidth;}
			set {propLegendWidth = value;}
		}

		[BrowsableAttribute(true), DefaultValueAttribute(0f), DescriptionAttribute("Relative height of the chart Legend."),
		CategoryAttribute("Legend")]
		public float LegendHeight {
			get {return propLegendHeight;}
			set {propLegendHeight = value;}
		}

		/// <summary>
		/// GridX and GridY give the grid's starting corner, and GridWidth and GridHeight its
		/// extent, so the far edge is GridX + GridWidth. In the first preset that is 0.05 + 0.7 =
		/// 0.75, which leaves room for the legend at 0.8.
		/// </summary>
		[BrowsableAttribute(true), DefaultValueAttribute(0f), DescriptionAttribute("Relative x location of the chart Grid."),
		CategoryAttribute("Grid")]
		public float GridX {
			get {return propGridX;}
			set {propGridX = value;}
		}

		[BrowsableAttribute(true), DefaultValueAttribute(0f), DescriptionAttribute("Relative y location of the chart Grid."),
		CategoryAttribute("Grid")]
		public float GridY {
			get {return propGridY;}
			set {propGridY = value;}
		}

		[BrowsableAttribute(true), DefaultValueAttribute(0f), DescriptionAttribute("Relative width of the chart Grid."),
		CategoryAttribute("Grid")]
		public float GridWidth {
			get {return propGridWidth;}
			set {propGridWidth = value;}
		}

		[BrowsableAttribute(true), DefaultValueAttribute(0f), DescriptionAttribute("Relative height of the chart Grid."),
		CategoryAttribute("Grid")]
		public float GridHeight {
			get {return propGridHeight;}
			set {propGridHeight = value;}
		}

		#region internal
		/// <summary>
		/// Anchors start at None and layout values at the sentinel, so a new instance holds no
		/// placement until a preset or XML fills it.
		/// </summary>
		internal GSAnchorStyles propGridAnchor = GSAnchorStyles.None;
		internal GSAnchorStyles propTitleAnchor = GSAnchorStyles.None;
		internal GSAnchorStyles propLegendAnchor = GSAnchorStyles.None;
		internal float propTitleX = INVALID_LAYOUT_LOCATION;
		internal float propTitleY = INVALID_LAYOUT_LOCATION;
		internal float propTitleWidth = INVALID_LAYOUT_LOCATION;
		internal float propTitleHeight = INVALID_LAYOUT_LOCATION;
		internal float propLegendX = INVALID_LAYOUT_LOCATION;
		internal float propLegendY = INVALID_LAYOUT_LOCATION;
		internal float propLegendWidth = INVALID_LAYOUT_LOCATION;
		internal float propLegendHeight = INVALID_LAYOUT_LOCATION;
		internal float propGridX = INVALID_LAYOUT_LOCATION;
		internal float propGridY = INVALID_LAYOUT_LOCATION;
		internal float propGridWidth = INVALID_LAYOUT_LOCATION;
		internal float propGridHeight = INVALID_LAYOUT_LOCATION;

		public QuickLayoutData() {
		}

		/// <summary>
		/// Reads each setting only if its element exists, so a partial node updates just the values
		/// it contains and keeps the rest. A null node does nothing. Enum.Parse is called with
		/// ignoreCase true, so "top" and "Top" both match. Text that names no member throws, and
		/// the catch ends reading there: a bad gridAnchor, for example, leaves all twelve position
		/// and size values unread.
		/// </summary>
		public void ReadProperties(XmlNode node) {
			if (node != null) {
				try {
					if (XmlHelper.DoesElementExist(node,"gridAnchor"))
						GridAnchor = (GSAnchorStyles)Enum.Parse(typeof(GSAnchorStyles),XmlHelper.ReadElementString(node,"gridAnchor"),true);
					if (XmlHelper.DoesElementExist(node,"titleAnchor"))
						TitleAnchor = (GSAnchorStyles)Enum.Parse(typeof(GSAnchorStyles),XmlHelper.ReadElementString(node,"titleAnchor"),true);
					if (XmlHelper.DoesElementExist(node,"legendAnchor"))
						LegendAnchor = (GSAnchorStyles)Enum.Parse(typeof(GSAnchorStyles),XmlHelper.ReadElementString(node,"legendAnchor"),true);
					// If XmlHelper.ReadElementSingle throws on bad text, the remaining reads below
					// are skipped as well.
					if (XmlHelper.DoesElementExist(node,"gridWidth"))
						GridWidth = XmlHelper.ReadElementSingle(node,"gridWidth");
					if (XmlHelper.DoesElementExist(node,"gridHeight"))
						GridHeight = XmlHelper.ReadElementSingle(node,"gridHeight");
					if (XmlHelper.DoesElementExist(node,"gridX"))
						GridX = XmlHelper.ReadElementSingle(node,"gridX");
					if (XmlHelper.DoesElementExist(node,"gridY"))
						GridY = XmlHelper.ReadElementSingle(node,"gridY");
					if (XmlHelper.DoesElementExist(node,"legendWidth"))
						LegendWidth = XmlHelper.ReadElementSingle(node,"legendWidth");
					if (XmlHelper.DoesElementExist(node,"legendHeight"))
						LegendHeight = XmlHelper.ReadElementSingle(node,"legendHeight");
					if (XmlHelper.DoesElementExist(node,"legendX"))
						LegendX = XmlHelper.ReadElementSingle(node,"legendX");
					if (XmlHelper.DoesElementExist(node,"legendY"))
						LegendY = XmlHelper.ReadElementSingle(node,"legendY");
					if (XmlHelper.DoesElementExist(node,"titleWidth"))
						TitleWidth = XmlHelper.ReadElementSingle(node,"titleWidth");
					if (XmlHelper.DoesElementExist(node,"titleHeight"))
						TitleHeight = XmlHelper.ReadElementSingle(node,"titleHeight");
					if (XmlHelper.DoesElementExist(node,"titleX"))
						TitleX = XmlHelper.ReadElementSingle(node,"titleX");
					if (XmlHelper.DoesElementExist(node,"titleY"))
						TitleY = XmlHelper.ReadElementSingle(node,"titleY");
				} catch (Exception) {}
			}
		}

		/// <summary>
		/// Creates the element from doc but does not attach it, so the caller must append the
		/// returned node where it belongs. All fifteen values are written unconditionally,
		/// including sentinel values, so each element is present for ReadProperties to find. If a
		/// write throws, the node is still returned with the children added so far.
		/// </summary>
		public XmlElement WriteProperties(XmlDocument doc, string nodeName) {
			XmlElement node = doc.CreateElement(nodeName);
			try {
				// The element names here must match those checked in ReadProperties. The order can
				// differ, because ReadProperties tests each name separately with DoesElementExist.
				XmlHelper.WriteElementString(doc,node,"gridAnchor",GridAnchor.ToString());
				XmlHelper.WriteElementString(doc,node,"titleAnchor",TitleAnchor.ToString());
				XmlHelper.WriteElementString(doc,node,"legendAnchor",LegendAnchor.ToString());
				XmlHelper.WriteElementString(doc,node,"gridWidth",GridWidth.ToString());
				XmlHelper.WriteElementString(doc,node,"gridHeight",GridHeight.ToString());
				XmlHelper.WriteElementString(doc,node,"gridX",GridX.ToString());
				XmlHelper.WriteElementString(doc,node,"gridY",GridY.ToString());
				XmlHelper.WriteElementString(doc,node,"legendWidth",LegendWidth.ToString());
				XmlHelper.WriteElementString(doc,node,"legendHeight",LegendHeight.ToString());
				XmlHelper.WriteElementString(doc,node,"legendX",LegendX.ToString());
				XmlHelper.WriteElementString(doc,node,"legendY",LegendY.ToString());
				XmlHelper.WriteElementString(doc,node,"titleWidth",TitleWidth.ToString());
				XmlHelper.WriteElementString(doc,node,"titleHeight",TitleHeight.ToString());
				XmlHelper.WriteElementString(doc,node,"titleX",TitleX.ToString());
				XmlHelper.WriteElementString(doc,node,"titleY",TitleY.ToString());
			} catch (Exception) {}
			return node;
		}

		/// <summary>
		/// Sentinel for an unset position or size. At -100 it lies well outside the 0 to 1 range of
		/// the preset fractions, so it cannot collide with a preset value.
		/// </summary>
		internal const float INVALID_LAYOUT_LOCATION = -100;

		/// <summary>
		/// Returns a new instance on each call, filled with one preset's twelve fractions, three
		/// anchors and two names. A QuickLayoutType with no case here falls through the switch and
		/// comes back with anchors at None, empty names and every position at
		/// INVALID_LAYOUT_LOCATION.
		/// </summary>
		internal static QuickLayoutData GetQuickLayoutTypeData(QuickLayoutType quickLayoutType) {
			QuickLayoutData pData = new QuickLayoutData();
			switch(quickLayoutType) {
				// Side layouts. Horizontally, the grid spans x 0.05 to 0.75 and the legend 0.8 to
				// 0.95, leaving a 0.05 gap between and after them. Vertically, the title takes
				// 0.05 to 0.15, the grid 0.2 to 0.95 and the legend 0.3 to 0.85.
				case QuickLayoutType.LayoutGridLeftTitleTopLegendRight:
					pData.GridWidth = 0.7F;
					pData.GridHeight = 0.75F;
					pData.GridX = 0.05F;
					pData.GridY = 0.2F;
					pData.LegendWidth = 0.15F;
					pData.LegendHeight = 0.55F;
					pData.LegendX = 0.8F;
					pData.LegendY = 0.3F;
					pData.TitleWidth = 0.33F;
					pData.TitleHeight = 0.1F;
					pData.TitleX = 0.33F;
					pData.TitleY = 0.05F;
					pData.name = "LayoutGridLeftTitleTopLegendRight";
					pData.propertyPageName = "Chart Layout: Grid at Left, Title at Top, Legend at Right";
					pData.GridAnchor = GSAnchorStyles.BottomLeftTopRight;
					pData.TitleAnchor = GSAnchorStyles.Top;
					pData.LegendAnchor = GSAnchorStyles.Right;
					break;
				// Mirror of the previous case: the legend moves to x 0.05 to 0.2 and the grid to
				// 0.25 to 0.95, and the legend anchor switches from Right to Left.
				case QuickLayoutType.LayoutGridRightTitleTopLegendLeft:
					pData.GridWidth = 0.7F;
					pData.GridHeight = 0.75F;
					pData.GridX = 0.25F;
					pData.GridY = 0.2F;
					pData.LegendWidth = 0.15F;
					pData.LegendHeight = 0.55F;
					pData.LegendX = 0.05F;
					pData.LegendY = 0.3F;
					pData.TitleWidth = 0.33F;
					pData.TitleHeight = 0.1F;
					pData.TitleX = 0.33F;
					pData.TitleY = 0.05F;
					pData.name = "LayoutGridRightTitleTopLegendLeft";
					pData.propertyPageName = "Chart Layout: Grid at Right, Title at Top, Legend at Left";
					pData.GridAnchor = GSAnchorStyles.BottomLeftTopRight;
					pData.LegendAnchor = GSAnchorStyles.Left;
					pData.TitleAnchor = GSAnchorStyles.Top;
					break;
				// The title moves to y 0.85 to 0.95, so the grid starts at 0.05 and ends at 0.8,
				// and the legend shifts up to 0.15 to 0.7.
				case QuickLayoutType.LayoutGridLeftTitleBottomLegendRight:
					pData.GridWidth = 0.7F;
					pData.GridHeight = 0.75F;
					pData.GridX = 0.05F;
					pData.GridY = 0.05F;
					pData.LegendWidth = 0.15F;
					pData.LegendHeight = 0.55F;
					pData.LegendX = 0.8F;
					pData.LegendY = 0.15F;
					pData.TitleWidth = 0.33F;
					pData.TitleHeight = 0.1F;
					pData.TitleX = 0.33F;
					pData.TitleY = 0.85F;
					pData.name = "LayoutGridLeftTitleBottomLegendRight";
					pData.propertyPageName = "Chart Layout: Grid at Left, Title at Bottom, Legend at Right";
					pData.GridAnchor = GSAnchorStyles.BottomLeftTopRight;
					pData.LegendAnchor = GSAnchorStyles.Right;
					pData.TitleAnchor = GSAnchorStyles.Bottom;
					break;
				// Both changes combined: the grid sits on the right and the legend on the left,
				// with the title at the bottom.
				case QuickLayoutType.LayoutGridRightTitleBottomLegendLeft:
					pData.GridWidth = 0.7F;
					pData.GridHeight = 0.75F;
					pData.GridX = 0.25F;
					pData.GridY = 0.05F;
					pData.LegendWidth = 0.15F;
					pData.LegendHeight = 0.55F;
					pData.LegendX = 0.05F;
					pData.LegendY = 0.15F;
					pData.TitleWidth = 0.33F;
					pData.TitleHeight = 0.1F;
					pData.TitleX = 0.33F;
					pData.TitleY = 0.85F;
					pData.name = "LayoutGridRightTitleBottomLegendLeft";
					pData.propertyPageName = "Chart Layout: Grid at Right, Title at Bottom, Legend at Left";
					pData.GridAnchor = GSAnchorStyles.BottomLeftTopRight;
					pData.LegendAnchor = GSAnchorStyles.Left;
					pData.TitleAnchor = GSAnchorStyles.Bottom;
					break;
				// Stacked layouts. Grid, title and legend all span x 0.05 to 0.95 (width 0.9), and
				// only their y positions change. Here the title takes 0.05 to 0.15, the grid 0.2
				// to 0.8 and the legend 0.85 to 0.95.
				case QuickLayoutType.LayoutGridMiddleTitleTopLegendBottom:
					pData.GridWidth = 0.9F;
					pData.GridHeight = 0.6F;
					pData.GridX = 0.05F;
					pData.GridY = 0.2F;
					pData.LegendWidth = 0.9F;
					pData.LegendHeight = 0.1F;
					pData.LegendX = 0.05F;
					pData.LegendY = 0.85F;
					pData.TitleWidth = 0.9F;
					pData.TitleHeight = 0.1F;
					pData.TitleX = 0.05F;
					pData.TitleY = 0.05F;
					pData.name = "LayoutGridMiddleTitleTopLegendBottom";
					pData.propertyPageName = "Chart Layout: Grid at Middle, Title at Top, Legend at Bottom";
					pData.GridAnchor = GSAnchorStyles.BottomLeftTopRight;
					pData.LegendAnchor = GSAnchorStyles.BottomLeftRight;
					pData.TitleAnchor = GSAnchorStyles.LeftTopRight;
					break;
				// Same bands as the previous case with title and legend swapped: the legend sits
				// at y 0.05 and the title at 0.85, and their anchors swap to match.
				case QuickLayoutType.LayoutGridMiddleTitleBottomLegendTop:
					pData.GridWidth = 0.9F;
					pData.GridHeight = 0.6F;
					pData.GridX = 0.05F;
					pData.GridY = 0.2F;
					pData.LegendWidth = 0.9F;
					pData.LegendHeight = 0.1F;
					pData.LegendX = 0.05F;
					pData.LegendY = 0.05F;
					pData.TitleWidth = 0.9F;
					pData.TitleHeight = 0.1F;
					pData.TitleX = 0.05F;
					pData.TitleY = 0.85F;
					pData.name = "LayoutGridMiddleTitleBottomLegendTop";
					pData.propertyPageName = "Chart Layout: Grid at Middle, Title at Bottom, Legend at Top";
					pData.GridAnchor = GSAnchorStyles.BottomLeftTopRight;
					pData.LegendAnchor = GSAnchorStyles.LeftTopRight;
					pData.TitleAnchor = GSAnchorStyles.BottomLeftRight;
					break;
				// With the grid at the bottom it takes y 0.35 to 0.95. The legend band sits at 0.2
				// to 0.3 and the title at 0.05 to 0.15 above it.
				case QuickLayoutType.LayoutGridBottomTitleTopLegendMiddle:
					pData.GridWidth = 0.9F;
					pData.GridHeight = 0.6F;
					pData.GridX = 0.05F;
					pData.GridY = 0.35F;
					pData.LegendWidth = 0.9F;
					pData.LegendHeight = 0.1F;
					pData.LegendX = 0.05F;
					pData.LegendY = 0.2F;
					pData.TitleWidth = 0.9F;
					pData.TitleHeight = 0.1F;
					pData.TitleX = 0.05F;
					pData.TitleY = 0.05F;
					pData.name = "LayoutGridBottomTitleTopLegendMiddle";
					pData.propertyPageName = "Chart Layout: Grid at Bottom, Title at Top, Legend at Middle";
					pData.GridAnchor = GSAnchorStyles.BottomLeftTopRight;
					pData.LegendAnchor = GSAnchorStyles.LeftTopRight;
					pData.TitleAnchor = GSAnchorStyles.LeftTopRight;
					break;
				// Legend and title swap relative to the previous case: the legend sits at 0.05 and
				// the title at 0.2.
				case QuickLayoutType.LayoutGridBottomTitleMiddleLegendTop:
					pData.GridWidth = 0.9F;
					pData.GridHeight = 0.6F;
					pData.GridX = 0.05F;
					pData.GridY = 0.35F;
					pData.LegendWidth = 0.9F;
					pData.LegendHeight = 0.1F;
					pData.LegendX = 0.05F;
					pData.LegendY = 0.05F;
					pData.TitleWidth = 0.9F;
					pData.TitleHeight = 0.1F;
					pData.TitleX = 0.05F;
					pData.TitleY = 0.2F;
					pData.name = "LayoutGridBottomTitleMiddleLegendTop";
					pData.propertyPageName = "Chart Layout: Grid at Bottom, Title at Middle, Legend at Top";
					pData.GridAnchor = GSAnchorStyles.BottomLeftTopRight;
					pData.LegendAnchor = GSAnchorStyles.LeftTopRight;
					pData.TitleAnchor = GSAnchorStyles.LeftTopRight;
					break;
				// With the grid at the top it takes y 0.05 to 0.65. The title band at 0.7 and the
				// legend band at 0.85 each take 0.1 below it and are anchored BottomLeftRight.
				case QuickLayoutType.LayoutGridTopTitleMiddleLegendBottom:
					pData.GridWidth = 0.9F;
					pData.GridHeight = 0.6F;
					pData.GridX = 0.05F;
					pData.GridY = 0.05F;
					pData.LegendWidth = 0.9F;
					pData.LegendHeight = 0.1F;
					pData.LegendX = 0.05F;
					pData.LegendY = 0.85F;
					pData.TitleWidth = 0.9F;
					pData.TitleHeight = 0.1F;
					pData.TitleX = 0.05F;
					pData.TitleY = 0.7F;
					pData.name = "LayoutGridTopTitleMiddleLegendBottom";
					pData.propertyPageName = "Chart Layout: Grid at Top, Title at Middle, Legend at Bottom";
					pData.GridAnchor = GSAnchorStyles.BottomLeftTopRight;
					pData.LegendAnchor = GSAnchorStyles.BottomLeftRight;
					pData.TitleAnchor = GSAnchorStyles.BottomLeftRight;
					break;
				// Legend and title swap again: the legend sits at 0.7 and the title at 0.85.
				case QuickLayoutType.LayoutGridTopTitleBottomLegendMiddle:
					pData.GridWidth = 0.9F;
					pData.GridHeight = 0.6F;
					pData.GridX = 0.05F;
					pData.GridY = 0.05F;
					pData.LegendWidth = 0.9F;
					pData.LegendHeight = 0.1F;
					pData.LegendX = 0.05F;
					pData.LegendY = 0.7F;
					pData.TitleWidth = 0.9F;
					pData.TitleHeight = 0.1F;
					pData.TitleX = 0.05F;
					pData.TitleY = 0.85F;
					pData.name = "LayoutGridTopTitleBottomLegendMiddle";
					pData.propertyPageName = "Chart Layout: Grid at Top, Title at Bottom, Legend at Middle";
					pData.GridAnchor = GSAnchorStyles.BottomLeftTopRight;
					pData.LegendAnchor = GSAnchorStyles.BottomLeftRight;
					pData.TitleAnchor = GSAnchorStyles.BottomLeftRight;
					break;
			}
			// pData is returned even when no case matched, and callers can detect that case by its
			// empty name.
			return pData;
		}
		#endregion
	}
}

/*
 * Holds the state of VBChartWizard, a form derived from WizardBaseChartDesigner that lays out
 * chart settings as controls on named pages such as general, axis, markers, legends, titles,
 * background, statistics, annotations and 3D. The fields fall into three groups: styling objects
 * from the Charting namespace kept under "default" names, plain flags, counters and helpers, and
 * the controls themselves, declared roughly page by page. No field here has an initializer. Each
 * reference therefore starts as null, each bool as false, each int as zero and the Size as empty
 * (0, 0) until code assigns it, so any use before assignment must allow for those values.
 */
#region NameSpaces

using System.Collections;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using SolvoTro.IxsaVex.Charting;
using SolvoTro.IxsaVex.Charting.Designer;
using SolvoTro.IxsaVex.Designer.Wizard;

#endregion

namespace SolvoTro.IxsaVex.Designer
{
	/// <summary>
	/// Wizard for designing a chart step by step.
	/// </summary>
	public partial class VBChartWizard : WizardBaseChartDesigner
	{
		/// <summary> 
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components;
		/// <summary>
		/// Array of strings with no initializer, so it is null rather than empty until assigned;
		/// check for null before reading its Length or indexing it.
		/// </summary>
		private string[] helpKeywords;
		/// <summary>
		/// Plain int with no initializer, so it reads as zero before any assignment, which is also
		/// a valid first index if it is used as a tab position.
		/// </summary>
		private int intSelectedTab;
		/// <summary>
		/// Nine fields from here down hold Charting Background and Border objects under "default"
		/// names: backgrounds for page, grid, axis, title and legend (five), and borders for page,
		/// grid, title and legend (four); the axis has a background field but no border field.
		/// </summary>
		private SolvoTro.IxsaVex.Charting.Background defaultPageBackground;
		private SolvoTro.IxsaVex.Charting.Border defaultPageBorder;
		private SolvoTro.IxsaVex.Charting.Background defaultGridBackground;
		private SolvoTro.IxsaVex.Charting.Border defaultGridBorder;
		private SolvoTro.IxsaVex.Charting.Background defaultAxisBackground;
		private SolvoTro.IxsaVex.Charting.Background defaultTitleBackground;
		private SolvoTro.IxsaVex.Charting.Border defaultTitleBorder;
		private SolvoTro.IxsaVex.Charting.Background defaultLegendBackground;
		private SolvoTro.IxsaVex.Charting.Border defaultLegendBorder;
		/// <summary>
		/// Two fields share the SeriesDefaults type (this one and defaultSeriesDefaults below), so
		/// they can hold separate objects of the same kind; a change made through one field does
		/// not affect the other unless both refer to the same object.
		/// </summary>
		private SolvoTro.IxsaVex.Charting.SeriesDefaults defaultChartSeries;
		/// <summary>
		/// A ColorList kept under a marker name; paletteColorList at the end of the field list has
		/// the same type and is a separate field.
		/// </summary>
		private SolvoTro.IxsaVex.Charting.ColorList defaultMarkerColorList;
		private SolvoTro.IxsaVex.Charting.SeriesDefaults defaultSeriesDefaults;
		/// <summary>
		/// Holds a ChartType value under a "before modified" name; until assigned it has the
		/// default for its type.
		/// </summary>
		private SolvoTro.IxsaVex.Charting.ChartType chartTypeBeforeModified;
		/// <summary>
		/// Protected rather than private, so classes deriving from VBChartWizard can read and
		/// change it; as a Size struct it starts as 0 by 0 until set.
		/// </summary>
		protected System.Drawing.Size minFormSize;
		/// <summary>
		/// A System.Resources.ResourceManager reference, null until assigned; lookups through it
		/// fail with a null reference if they run before it is created.
		/// </summary>
		private System.Resources.ResourceManager resourceManager;
		/// <summary>
		/// A single ToolTip component can show tips for many controls, so one field here can serve
		/// every control that is given a tip through it.
		/// </summary>
		private System.Windows.Forms.ToolTip toolTip;
		/// <summary>
		/// A System.Data.DataTable under a marker-color name; dataGridMarkerColorList further down
		/// is a DataGrid, a control that can take a DataTable as its data source.
		/// </summary>
		private System.Data.DataTable markerColorNamesDataTable;
		/// <summary>
		/// Private despite its Pascal-case name; a bool with no initializer, so it reads false
		/// until code sets it.
		/// </summary>
		private bool IsDirty;
		/// <summary>
		/// Internal, so any code in the same assembly can read or change it, not only this class;
		/// an int starting at zero.
		/// </summary>
		internal int imageSize;
		/// <summary>
		/// Six bools, one for each wall face (back, bottom, front, left, right, top); all start
		/// false.
		/// </summary>
		private bool isWallBack;
		private bool isWallBottom;
		private bool isWallFront;
		private bool isWallLeft;
		private bool isWallRight;
		private bool isWallTop;
		/// <summary>
		/// Four bools for top, left, right and bottom clipping; the four margin-clipping check
		/// boxes declared much further down (chkTopMarginClipping and the others) cover the same
		/// four sides.
		/// </summary>
		private bool isTopClip;
		private bool isLeftClip;
		private bool isRightClip;
		private bool isBottomClip;
		/// <summary>
		/// Two separate redraw flags, both false at start; setting one does not change the other.
		/// </summary>
		private bool _redraw;
		private bool _redrawPaint;
		/// <summary>
		/// Non-generic ArrayLists store items as object, so code reading them must cast each item
		/// to the type it expects; both lists are null until created.
		/// </summary>
		private System.Collections.ArrayList _arrSymbolsOn;
		private System.Collections.ArrayList _arrMarkersOn;
		/// <summary>
		/// Three independent bools, all false at start, so any setting they control starts off
		/// until code turns it on.
		/// </summary>
		private bool defaultLoad;
		private bool isCustomValue;
		private bool isWizardAsApplication;
		/// <summary>
		/// Two dialog objects from the Wizard namespace; they are null until created, so any code
		/// that shows them must create them first or check them.
		/// </summary>
		private SolvoTro.IxsaVex.Designer.Wizard.DataDialog dlgData;
		private SolvoTro.IxsaVex.Designer.Wizard.SaveOpenTemplateDialog dlgTemplate;
		/// <summary>
		/// Style controls from the Wizard namespace, one instance per chart element:
		/// BackgroundStyle for axis, page, grid, legend and title here, plus annotations below (six
		/// in all).
		/// </summary>
		private SolvoTro.IxsaVex.Designer.Wizard.BackgroundStyle backgroundAxisCtrl;
		private SolvoTro.IxsaVex.Designer.Wizard.BackgroundStyle backgroundPageCtrl;
		private SolvoTro.IxsaVex.Designer.Wizard.BackgroundStyle backgroundGridCtrl;
		private SolvoTro.IxsaVex.Designer.Wizard.BackgroundStyle backgroundLegendCtrl;
		private SolvoTro.IxsaVex.Designer.Wizard.BackgroundStyle backgroundTitleCtrl;
		/// <summary>
		/// TextFormatStyle controls for the chart, bottom and left titles; together with those
		/// declared from annotations on down there are twelve TextFormatStyle fields.
		/// </summary>
		private SolvoTro.IxsaVex.Designer.Wizard.TextFormatStyle textFormatStyleChartTitle;
		private SolvoTro.IxsaVex.Designer.Wizard.TextFormatStyle textFormatStyleBottomTitle;
		private SolvoTro.IxsaVex.Designer.Wizard.TextFormatStyle textFormatStyleLeftTitle;
		/// <summary>
		/// WizardBorderStyle controls for page, grid, legend and chart title; annotations add a
		/// fifth below.
		/// </summary>
		private SolvoTro.IxsaVex.Designer.Wizard.WizardBorderStyle borderPageCtrl;
		private SolvoTro.IxsaVex.Designer.Wizard.WizardBorderStyle borderGridCtrl;
		private SolvoTro.IxsaVex.Designer.Wizard.WizardBorderStyle borderLegendCtrl;
		private SolvoTro.IxsaVex.Designer.Wizard.WizardBorderStyle borderChartTitleCtrl;
		/// <summary>
		/// The annotation group repeats the background, border and text-format trio of style
		/// controls.
		/// </summary>
		private SolvoTro.IxsaVex.Designer.Wizard.BackgroundStyle backgroundAnnotationsCtrl;
		private SolvoTro.IxsaVex.Designer.Wizard.WizardBorderStyle borderAnnotationsCtrl;
		private SolvoTro.IxsaVex.Designer.Wizard.TextFormatStyle textFormatAnnotationsCtrl;
		/// <summary>
		/// Text-format controls for the legend and for each axis kind: X, Y and Z for Cartesian
		/// charts, plus pie, radar, radial and angular.
		/// </summary>
		private SolvoTro.IxsaVex.Designer.Wizard.TextFormatStyle textFormatLegendCtrl;
		private SolvoTro.IxsaVex.Designer.Wizard.TextFormatStyle textFormatXAxisCtrl;
		private SolvoTro.IxsaVex.Designer.Wizard.TextFormatStyle textFormatYAxisCtrl;
		private SolvoTro.IxsaVex.Designer.Wizard.TextFormatStyle textFormatZAxisCtrl;
		private SolvoTro.IxsaVex.Designer.Wizard.TextFormatStyle textFormatAxisPieCtrl;
		private SolvoTro.IxsaVex.Designer.Wizard.TextFormatStyle textFormatAxisRadarCtrl;
		private SolvoTro.IxsaVex.Designer.Wizard.TextFormatStyle textFormatAxisRadialCtrl;
		private SolvoTro.IxsaVex.Designer.Wizard.TextFormatStyle textFormatAxisAngularCtrl;
		/// <summary>
		/// The body panel, followed by a run of text boxes, labels, combo boxes and buttons with
		/// numbered names (textBox1 to textBox9, label2 to label15, comboBox2 to comboBox5, button1
		/// to button4) and one text box named White.
		/// </summary>
		private System.Windows.Forms.Panel panelBody;
		private System.Windows.Forms.TextBox textBox3;
		private System.Windows.Forms.Label label7;
		private System.Windows.Forms.TextBox textBox2;
		private System.Windows.Forms.Label label6;
		private System.Windows.Forms.ComboBox comboBox3;
		private System.Windows.Forms.Label label5;
		private System.Windows.Forms.Button button2;
		private System.Windows.Forms.TextBox textBox1;
		private System.Windows.Forms.Label label4;
		private System.Windows.Forms.Button button1;
		private System.Windows.Forms.TextBox White;
		private System.Windows.Forms.Label label3;
		private System.Windows.Forms.ComboBox comboBox2;
		private System.Windows.Forms.Label label2;
		private System.Windows.Forms.TextBox textBox9;
		private System.Windows.Forms.Label label15;
		private System.Windows.Forms.TextBox textBox8;
		private System.Windows.Forms.Label label14;
		private System.Windows.Forms.Button button4;
		private System.Windows.Forms.TextBox textBox7;
		private System.Windows.Forms.Label label13;
		private System.Windows.Forms.ComboBox comboBox5;
		private System.Windows.Forms.Label label12;
		private System.Windows.Forms.TextBox textBox6;
		private System.Windows.Forms.Label label11;
		private System.Windows.Forms.TextBox textBox5;
		private System.Windows.Forms.Label label10;
		private System.Windows.Forms.Button button3;
		private System.Windows.Forms.TextBox textBox4;
		private System.Windows.Forms.Label label9;
		private System.Windows.Forms.ComboBox comboBox4;
		private System.Windows.Forms.Label label8;
		/// <summary>
		/// One panel per page: axis, markers, legends, titles, background, statistics and
		/// annotations; the general and 3D pages have their own panels declared lower down.
		/// </summary>
		private System.Windows.Forms.Panel panelAxis;
		private System.Windows.Forms.Panel panelMarkers;
		private System.Windows.Forms.Panel panelLegends;
		private System.Windows.Forms.Panel panelTitles;
		private System.Windows.Forms.Panel panelBackground;
		private System.Windows.Forms.Panel panelStatistics;
		private System.Windows.Forms.Panel panelAnnotations;
		/// <summary>
		/// Controls for the general page: auto-run check box, color combo, legend check boxes and
		/// the three title text boxes, each with its label.
		/// </summary>
		private System.Windows.Forms.CheckBox chkAutoRun;
		private System.Windows.Forms.ComboBox cboColors;
		private System.Windows.Forms.Label lblColors;
		private System.Windows.Forms.CheckBox chkLegendHorizontal;
		private System.Windows.Forms.CheckBox chkLegendOn;
		private System.Windows.Forms.Label lblLegend;
		private System.Windows.Forms.TextBox txtBottomTitle;
		private System.Windows.Forms.Label lblBottomTitle;
		private System.Windows.Forms.TextBox txtLeftTitle;
		private System.Windows.Forms.Label lblLeftTitle;
		private System.Windows.Forms.TextBox txtChartTitle;
		private System.Windows.Forms.Label lblChartTitle;
		private System.Windows.Forms.Label labelChartType;
		/// <summary>
		/// The VBChartWin chart control held by the wizard; it is null until created.
		/// </summary>
		private SolvoTro.IxsaVex.Charting.VBChartWin gsWizardChart;
		private System.Windows.Forms.Panel panelBottom;
		/// <summary>
		/// 3D settings: wall thickness, projection type and rotation about the X, Y and Z axes.
		/// Each rotation has both a GSTrackBar slider and a text box, so one value can be entered
		/// in two places.
		/// </summary>
		private System.Windows.Forms.TextBox txtWallThickness;
		private System.Windows.Forms.Label lblWallThickness;
		private System.Windows.Forms.ComboBox cboProjectionType;
		private System.Windows.Forms.Label lblProjectionType;
		private System.Windows.Forms.TextBox txtZAxisRotation;
		private SolvoTro.IxsaVex.Charting.Designer.GSTrackBar sliderZAxisRotation;
		private System.Windows.Forms.Label lblZAxisRotation;
		private System.Windows.Forms.TextBox txtYAxisRotation;
		private SolvoTro.IxsaVex.Charting.Designer.GSTrackBar sliderYAxisRotation;
		private System.Windows.Forms.Label lblYAxisRotation;
		private System.Windows.Forms.TextBox txtXAxisRotation;
		private SolvoTro.IxsaVex.Charting.Designer.GSTrackBar sliderXAxisRotation;
		private System.Windows.Forms.Label lblXAxisRotation;
		/// <summary>
		/// Annotation list and editing controls: text box, add and delete buttons, list box and a
		/// vertical-text check box.
		/// </summary>
		private System.Windows.Forms.TextBox txtAnnotationText;
		private System.Windows.Forms.Button btnAnnotationDelete;
		private System.Windows.Forms.Button btnAnnotationAdd;
		private System.Windows.Forms.Label lblAnnotations;
		private System.Windows.Forms.ListBox lbAnnotations;
		private System.Windows.Forms.CheckBox chkAnnotationVertical;
		/// <summary>
		/// Legend options: auto text color, number of columns, horizontal layout, icon alignment
		/// and on/off, with a text box and list box for data-series text.
		/// </summary>
		private System.Windows.Forms.CheckBox chkLegendAutoTextColor;
		private System.Windows.Forms.TextBox txtNoOfColumns;
		private System.Windows.Forms.Label lblNoOfColumns;
		private System.Windows.Forms.CheckBox chkLegendHorizontalcheck;
		private System.Windows.Forms.ComboBox cboIconAlignment;
		private System.Windows.Forms.Label lblIconAlignment;
		private System.Windows.Forms.CheckBox chkLegendOnCheck;
		private System.Windows.Forms.Label lblDataSeriesText;
		private System.Windows.Forms.TextBox txtDataSeriesText;
		private System.Windows.Forms.Label lblQuickLayout;
		private System.Windows.Forms.ListBox lbDataSeriesText;
		/// <summary>
		/// GSVerticalTab controls used as tab headers for the X, Y and Z axis sub-pages, each
		/// matched with a GSSubTabPanel declared after it.
		/// </summary>
		private SolvoTro.IxsaVex.Charting.Designer.GSVerticalTab picBoxXAxisWhite;
		private SolvoTro.IxsaVex.Charting.Designer.GSVerticalTab picBoxYAxisWhite;
		private SolvoTro.IxsaVex.Charting.Designer.GSVerticalTab picBoxZAxisWhite;
		private SolvoTro.IxsaVex.Charting.Designer.GSSubTabPanel panelXAxis;
		/// <summary>
		/// Each axis sub-panel carries the same set: a grid-line check box, two radio buttons for
		/// major-tick count versus tick interval, and a minor-tick text box with its label.
		/// </summary>
		private System.Windows.Forms.CheckBox chkXAxisGridLine;
		private System.Windows.Forms.RadioButton radioXMajorTickCount;
		private System.Windows.Forms.RadioButton radioXTickInterval;
		private System.Windows.Forms.TextBox txtXMinorTick;
		private System.Windows.Forms.Label lblXMinorTick;
		private SolvoTro.IxsaVex.Charting.Designer.GSSubTabPanel panelYAxis;
		private System.Windows.Forms.CheckBox chkYAxisGridLine;
		private System.Windows.Forms.RadioButton radioYMajorTickCount;
		private System.Windows.Forms.RadioButton radioYTickInterval;
		private System.Windows.Forms.TextBox txtYMinorTick;
		private System.Windows.Forms.Label lblYMinorTick;
		private SolvoTro.IxsaVex.Charting.Designer.GSSubTabPanel panelZAxis;
		private System.Windows.Forms.CheckBox chkZAxisGridLine;
		private System.Windows.Forms.RadioButton radioZMajorTickCount;
		private System.Windows.Forms.RadioButton radioZTickInterval;
		private System.Windows.Forms.TextBox txtZMinorTick;
		private System.Windows.Forms.Label lblZMinorTick;
		/// <summary>
		/// Legend icon type, width and height inputs; the width field keeps its declared name
		/// txtLagendIconWidth, so search for that spelling when tracing it.
		/// </summary>
		private System.Windows.Forms.ComboBox cboIconType;
		private System.Windows.Forms.Label lblIconType;
		private System.Windows.Forms.TextBox txtLagendIconWidth;
		private System.Windows.Forms.Label lblIconWidth;
		private System.Windows.Forms.TextBox txtLegendIconHeight;
		private System.Windows.Forms.Label lblIconHeight;
		/// <summary>
		/// Marker line thickness is offered both as a slider and as a text box; the check boxes
		/// below turn marker labels and symbols on.
		/// </summary>
		private System.Windows.Forms.TextBox txtMarkerLineThickness;
		private SolvoTro.IxsaVex.Charting.Designer.GSTrackBar sliderMarkerLineThickness;
		private System.Windows.Forms.CheckBox chkMarkerLabelsOn;
		private System.Windows.Forms.Label lblMarkerLineThickness;
		private System.Windows.Forms.CheckBox chkSymbolOn;
		/// <summary>
		/// A second set of title text boxes for the titles page, separate from the general page's
		/// txtChartTitle, txtLeftTitle and txtBottomTitle fields; the two sets are distinct
		/// controls.
		/// </summary>
		private System.Windows.Forms.TextBox txtTitleChartTitle;
		private System.Windows.Forms.Label lblTitleChartTitle;
		private System.Windows.Forms.TextBox txtTitleBottom;
		private System.Windows.Forms.Label lblTitleBottom;
		private System.Windows.Forms.TextBox txtTitleLeft;
		private System.Windows.Forms.Label lblTitleLeft;
		private System.Windows.Forms.Panel panelTop;
		/// <summary>
		/// Group boxes and text boxes for major-tick interval and count; X and Y have group boxes
		/// here, and Z's group box (gbZMajorTicks) is declared further down.
		/// </summary>
		private System.Windows.Forms.GroupBox gbYMajorTicks;
		private System.Windows.Forms.TextBox txtYTickInterval;
		private System.Windows.Forms.TextBox txtYTickCount;
		private System.Windows.Forms.GroupBox gbXMajorTick;
		private System.Windows.Forms.TextBox txtXTickInterval;
		private System.Windows.Forms.TextBox txtXTickCount;
		private System.Windows.Forms.TextBox txtZTickInterval;
		private System.Windows.Forms.TextBox txtZTickCount;
		/// <summary>
		/// GSPanel containers that frame each row of the general page: chart type, chart title,
		/// left title, bottom title, legend, color and quick layout.
		/// </summary>
		private SolvoTro.IxsaVex.Charting.Designer.GSPanel panelGenChartType;
		private SolvoTro.IxsaVex.Charting.Designer.GSPanel panelGenChartTitle;
		private SolvoTro.IxsaVex.Charting.Designer.GSPanel panelGenLeftTitle;
		private SolvoTro.IxsaVex.Charting.Designer.GSPanel panelGenBottomTitle;
		private SolvoTro.IxsaVex.Charting.Designer.GSPanel panelGenLegend;
		private SolvoTro.IxsaVex.Charting.Designer.GSPanel panelGenColor;
		private SolvoTro.IxsaVex.Charting.Designer.GSPanel panelGenQuickLayout;
		/// <summary>
		/// The chart panel, then picture boxes for closing the form and for the main tabs. Most
		/// tabs (3D, markers, legends, statistics, background, annotation, titles, general, axis)
		/// have both a White and a Blue picture box, so two images exist per tab.
		/// </summary>
		private System.Windows.Forms.Panel panelChart;
		private System.Windows.Forms.PictureBox pictureBoxClose;
		private System.Windows.Forms.PictureBox picBox3DWhite;
		private System.Windows.Forms.PictureBox picBoxAnnotationWhite;
		private System.Windows.Forms.PictureBox picBoxStatisticsWhite;
		private System.Windows.Forms.PictureBox picBoxBackgroundWhite;
		private System.Windows.Forms.PictureBox picBoxMarkersWhite;
		private System.Windows.Forms.PictureBox pictureBoxTabBottomBar;
		private System.Windows.Forms.PictureBox picBoxMarkersBlue;
		private System.Windows.Forms.PictureBox picBox3DBlue;
		private System.Windows.Forms.PictureBox picBoxLegendsWhite;
		private System.Windows.Forms.PictureBox picBoxLegendsBlue;
		private System.Windows.Forms.PictureBox picBoxStatisticsBlue;
		private System.Windows.Forms.PictureBox picBoxBackgroundBlue;
		private System.Windows.Forms.PictureBox picBoxAnnotationBlue;
		private System.Windows.Forms.PictureBox picBoxTitlesWhite;
		private System.Windows.Forms.PictureBox picBoxGeneralBlue;
		private System.Windows.Forms.PictureBox picBoxGeneralWhite;
		private System.Windows.Forms.PictureBox picBoxAxisWhite;
		private System.Windows.Forms.PictureBox picBoxTitlesBlue;
		private System.Windows.Forms.PictureBox picBoxAxisBlue;
		private System.Windows.Forms.PictureBox pictureBoxTabTransparent;
		/// <summary>
		/// Panels for the tab strip and button area; pictureBoxHelp is declared as a Panel despite
		/// its name, while data, finish and template are PictureBoxes.
		/// </summary>
		private System.Windows.Forms.Panel panelTab;
		private System.Windows.Forms.Panel panelButtonArea;
		private System.Windows.Forms.Panel pictureBoxHelp;
		private System.Windows.Forms.PictureBox pictureBoxData;
		private System.Windows.Forms.PictureBox pictureBoxFinish;
		private System.Windows.Forms.PictureBox pictureBoxTemplate;
		/// <summary>
		/// GSPanelLarge rows for minor-tick and tick counts on the X, Y and Z axes.
		/// </summary>
		private SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge panelXAxisMinorTickCount;
		private SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge panelYAxisTickCount;
		private SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge panelZAxisTickCount;
		/// <summary>
		/// Marker page sub-panels for data series, marker and symbol, with GSVerticalTab headers
		/// and radio buttons choosing symbol versus pattern.
		/// </summary>
		private SolvoTro.IxsaVex.Charting.Designer.GSSubTabPanel panelMarkerDataSeries;
		private System.Windows.Forms.Label labelMarkerDataSeries;
		private SolvoTro.IxsaVex.Charting.Designer.GSSubTabPanel panelMarkersMarker;
		private SolvoTro.IxsaVex.Charting.Designer.GSSubTabPanel panelMarkersSymbol;
		private SolvoTro.IxsaVex.Charting.Designer.GSVerticalTab pictureBoxMarkersMarkerWhite;
		private SolvoTro.IxsaVex.Charting.Designer.GSVerticalTab pictureBoxMarkersSymbolWhite;
		private System.Windows.Forms.RadioButton radioButtonSymbol;
		private System.Windows.Forms.RadioButton radioButtonPattern;
		private SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge panelMarkerLinethickness;
		/// <summary>
		/// Legend page sub-panels for the legend itself, its background and its border, each with a
		/// GSVerticalTab header.
		/// </summary>
		private SolvoTro.IxsaVex.Charting.Designer.GSSubTabPanel panelLegendsLegend;
		private System.Windows.Forms.Panel panelLegendBackground;
		private System.Windows.Forms.Panel panelLegendBorder;
		private SolvoTro.IxsaVex.Charting.Designer.GSVerticalTab pictureBoxLegendsLegend;
		private SolvoTro.IxsaVex.Charting.Designer.GSVerticalTab pictureBoxLegendsBackground;
		private SolvoTro.IxsaVex.Charting.Designer.GSVerticalTab pictureBoxLegendsBorder;
		/// <summary>
		/// Title page sub-panels for the chart, bottom and left titles, with the chart title also
		/// having background and border panels and GSPanelLarge backing rows.
		/// </summary>
		private SolvoTro.IxsaVex.Charting.Designer.GSSubTabPanel panelTitlesChartTitle;
		private SolvoTro.IxsaVex.Charting.Designer.GSSubTabPanel panelTitlesBottomTitle;
		private System.Windows.Forms.Panel panelTitlesChartTitleBackground;
		private System.Windows.Forms.Panel panelTitlesChartTitleBorder;
		private SolvoTro.IxsaVex.Charting.Designer.GSSubTabPanel panelTitlesLeftTitle;
		private SolvoTro.IxsaVex.Charting.Designer.GSVerticalTab pictureBoxChartTitle;
		private SolvoTro.IxsaVex.Charting.Designer.GSVerticalTab pictureBoxChartTitleBackground;
		private SolvoTro.IxsaVex.Charting.Designer.GSVerticalTab pictureBoxBottomTitle;
		private SolvoTro.IxsaVex.Charting.Designer.GSVerticalTab pictureBoxLeftTitle;
		private System.Windows.Forms.Panel panelTitlesTab;
		private SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge panelBottomTitleBack;
		private SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge panelChartTitleBack;
		private SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge panelLeftTitleBack;
		/// <summary>
		/// Background page headers and panels for page background, page border, grid background,
		/// grid border and axis background, plus a check box for the axis background.
		/// </summary>
		private SolvoTro.IxsaVex.Charting.Designer.GSVerticalTab pictureBoxGridBorder;
		private SolvoTro.IxsaVex.Charting.Designer.GSVerticalTab pictureBoxPageBorder;
		private SolvoTro.IxsaVex.Charting.Designer.GSVerticalTab pictureBoxPageBackground;
		private SolvoTro.IxsaVex.Charting.Designer.GSVerticalTab pictureBoxGridBackground;
		private System.Windows.Forms.Panel panelBackgroundPageBackground;
		private System.Windows.Forms.Panel panelBackgroundPageBorder;
		private SolvoTro.IxsaVex.Charting.Designer.GSSubTabPanel panelBackgroundAxisBackground;
		private System.Windows.Forms.Panel panelBackgroundGridBorder;
		private System.Windows.Forms.Panel panelBackgroundGridBackground;
		private System.Windows.Forms.Panel panelBackgroundTab;
		private SolvoTro.IxsaVex.Charting.Designer.GSVerticalTab pictureBoxAxisBackground;
		private System.Windows.Forms.CheckBox checkBoxAxisBackground;
		/// <summary>
		/// GSPanelLarge rows framing the 3D rotation, projection and wall-thickness controls; wall
		/// thickness also has its own slider.
		/// </summary>
		private SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge panelXAxisRotationBack;
		private SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge panelYAxisRotationBack;
		private SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge panelZAxisRotationBack;
		private SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge panelProjectionTypeBack;
		private SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge panelWallThicknessBack;
		private SolvoTro.IxsaVex.Charting.Designer.GSTrackBar sliderWallThickness;
		/// <summary>
		/// Statistics sub-panels: moving-average trend, min/max, standard deviation, and X and Y
		/// error bars.
		/// </summary>
		private SolvoTro.IxsaVex.Charting.Designer.GSSubTabPanel panelStatisticsMovingAverageTrend;
		private SolvoTro.IxsaVex.Charting.Designer.GSSubTabPanel panelStatisticsMinMax;
		private SolvoTro.IxsaVex.Charting.Designer.GSSubTabPanel panelStatisticsStandardDeviation;
		private SolvoTro.IxsaVex.Charting.Designer.GSSubTabPanel panelStatisticsErrorBarX;
		private SolvoTro.IxsaVex.Charting.Designer.GSSubTabPanel panelStatisticsErrorBarY;
		/// <summary>
		/// Y error-bar settings: percentage and standard deviation each have a slider and a text
		/// box, the fixed value has only a text box, and the plus and minus check boxes control the
		/// two bar directions.
		/// </summary>
		private System.Windows.Forms.TextBox txtErrorBarYPercentage;
		private SolvoTro.IxsaVex.Charting.Designer.GSTrackBar sliderErrorBarYPercentage;
		private System.Windows.Forms.TextBox txtErrorBarYStandardDeviation;
		private SolvoTro.IxsaVex.Charting.Designer.GSTrackBar sliderErrorBarYStandardDeviation;
		private System.Windows.Forms.Label lblErrorBarYPercentage;
		private System.Windows.Forms.Label lblErrorBarYStandardDeviation;
		private System.Windows.Forms.TextBox txtErrorBarYFixedValue;
		private System.Windows.Forms.CheckBox chkErrorBarYPlusBar;
		private System.Windows.Forms.CheckBox chkErrorBarYMinusBar;
		private System.Windows.Forms.Label lblErrorBarYFixedValue;
		private System.Windows.Forms.ComboBox cboErrorBarTypeY;
		private System.Windows.Forms.Label labelErrorBarTypeY;
		private SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge panelErrorBarTypeYBack;
		private SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge panelErrorBarYfixedValue;
		private SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge panelErrorBarYStandardDeviation;
		private SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge panelErrorBarYPercentage;
		/// <summary>
		/// X error-bar controls mirror the Y set: type combo, fixed value, standard deviation and
		/// percentage, each in its own GSPanelLarge row. chkErrorBarXPlusBar is declared separately
		/// lower down.
		/// </summary>
		private System.Windows.Forms.CheckBox chkErrorBarXMinusBar;
		private SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge panelErrorBarXTypeBack;
		private System.Windows.Forms.ComboBox cboErrorBarXType;
		private System.Windows.Forms.Label labelErrorBarTypeX;
		private SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge panelErrorBarXFixedValueBack;
		private System.Windows.Forms.TextBox txtErrorBarXFixedValue;
		private System.Windows.Forms.Label lblErrorBarXFixedValue;
		private SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge panelErrorBarXStandardDeviationBack;
		private System.Windows.Forms.TextBox txtErrorBarXStandardDeviation;
		private SolvoTro.IxsaVex.Charting.Designer.GSTrackBar sliderErrorBarXStandardDeviation;
		private System.Windows.Forms.Label labelErrorBarXStandardDeviation;
		private SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge panelErrorBarXPercentageBack;
		private System.Windows.Forms.TextBox txtErrorBarXPercentage;
		private System.Windows.Forms.Label lblErrorBarXPercentage;
		private SolvoTro.IxsaVex.Charting.Designer.GSTrackBar sliderErrorBarXPercentage;
		/// <summary>
		/// Standard-deviation settings: series, line dash style, line color, on/off, number of
		/// deviations, transparency and line thickness. Transparency and thickness each have both a
		/// slider and a text box.
		/// </summary>
		private System.Windows.Forms.ComboBox cboStandardDeviationSeries;
		private System.Windows.Forms.Label labelStandardDeviationSeries;
		private System.Windows.Forms.ComboBox cboStandardDeviationLineDashStyle;
		private System.Windows.Forms.Label labelStandardDeviationLineDashStyle;
		private System.Windows.Forms.Label labelStandardDeviationLineColor;
		private System.Windows.Forms.CheckBox chkStandardDeviationOn;
		private SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge panelStandardDeviationSeriesBack;
		private SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge panelStandardDeviationLineColorBack;
		private SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge panelStandardDeviationLineDashStyleBack;
		private System.Windows.Forms.TextBox txtStandardDeviationNoOfDeviation;
		private System.Windows.Forms.Label labelStandardDeviationNoOfDeviation;
		private System.Windows.Forms.TextBox txtStandardDeviationTransparency;
		private SolvoTro.IxsaVex.Charting.Designer.GSTrackBar sliderStandardDeviationTransparency;
		private System.Windows.Forms.Label labelStandardDeviationTransparency;
		private System.Windows.Forms.TextBox txtStandardDeviationLineThickness;
		private SolvoTro.IxsaVex.Charting.Designer.GSTrackBar sliderStandardDeviationLineThickness;
		private System.Windows.Forms.Label labelStandardDeviationLineThickness;
		private SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge panelStandardDeviationLinethicknessBack;
		private SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge panelStandardDeviationTransparencyBack;
		private SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge panelStandardDeviationNoOfDeviationBack;
		/// <summary>
		/// ColorPicker is written without a namespace, so it resolves through one of the using
		/// directives at the top; adding another imported type with the same name would make the
		/// reference ambiguous.
		/// </summary>
		private ColorPicker colorPickerStandardDeviationLineColor;
		/// <summary>
		/// Min/max settings follow the same pattern as standard deviation: on/off, series, line
		/// color, dash style, line thickness and transparency.
		/// </summary>
		private System.Windows.Forms.CheckBox chkMinMaxOn;
		private SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge panelMinMaxSeriesBack;
		private System.Windows.Forms.ComboBox cboMinMaxSeries;
		private System.Windows.Forms.Label labelMinMaxSeries;
		private SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge panelMinMaxLineColorBack;
		private System.Windows.Forms.Label labelMinMaxLineColor;
		private ColorPicker colorPickerMinMaxLineColor;
		private SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge panelMinMaxLineDashStyleBack;
		private System.Windows.Forms.ComboBox cboMinMaxLineDashStyle;
		private System.Windows.Forms.Label labelMinMaxLineDashStyle;
		private SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge panelMinMaxLineThicknessBack;
		private SolvoTro.IxsaVex.Charting.Designer.GSTrackBar sliderMinMaxLineThickness;
		private System.Windows.Forms.TextBox txtMinMaxLineThickness;
		private System.Windows.Forms.Label labelMinMaxLineThickness;
		private SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge panelMinMaxTransparencyBack;
		private System.Windows.Forms.Label labelMinMaxTransparency;
		private SolvoTro.IxsaVex.Charting.Designer.GSTrackBar sliderMinMaxTransparency;
		private System.Windows.Forms.TextBox txtMinMaxTransparency;
		/// <summary>
		/// Moving-average trend settings use the same pattern and add a points-to-average text box.
		/// </summary>
		private System.Windows.Forms.CheckBox chkMATOn;
		private SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge panelMATSeriesBack;
		private System.Windows.Forms.ComboBox cboMATSeries;
		private System.Windows.Forms.Label labelMATSeries;
		private SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge panelMATLineColorBack;
		private ColorPicker colorPickerMATLineColor;
		private System.Windows.Forms.Label labelMATLineColor;
		private SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge panelMATLineDashStyle;
		private System.Windows.Forms.ComboBox cboMATLineDashStyle;
		private System.Windows.Forms.Label labelMATLineDashStyle;
		private SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge panelMATLineThicknessBack;
		private SolvoTro.IxsaVex.Charting.Designer.GSTrackBar sliderMATLineThickness;
		private System.Windows.Forms.TextBox txtMATLineThickness;
		private System.Windows.Forms.Label labelMATLineThickness;
		private SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge panelMATTransparencyBack;
		private System.Windows.Forms.Label labelMATTransparency;
		private SolvoTro.IxsaVex.Charting.Designer.GSTrackBar sliderMATTransparency;
		private System.Windows.Forms.TextBox txtMATTransparency;
		private SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge panelMATPointToAvg;
		private System.Windows.Forms.TextBox txtMATPointToAvg;
		private System.Windows.Forms.Label labelMATPointToAvg;
		/// <summary>
		/// The statistics tab strip and its GSVerticalTab headers for Y error bars, X error bars,
		/// min/max, moving average and standard deviation.
		/// </summary>
		private System.Windows.Forms.Panel panelStatisticsTab;
		private SolvoTro.IxsaVex.Charting.Designer.GSVerticalTab pictureBoxErrorBarY;
		private SolvoTro.IxsaVex.Charting.Designer.GSVerticalTab pictureBoxErrorBarX;
		private SolvoTro.IxsaVex.Charting.Designer.GSVerticalTab pictureBoxMinMax;
		private SolvoTro.IxsaVex.Charting.Designer.GSVerticalTab pictureBoxMAT;
		private SolvoTro.IxsaVex.Charting.Designer.GSVerticalTab pictureBoxStandardDeviation;
		private System.Windows.Forms.CheckBox chkErrorBarXPlusBar;
		/// <summary>
		/// GSPanelLarge rows on the legend page for icon alignment, number of columns and icon
		/// type.
		/// </summary>
		private SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge panelLegendsIconAlignmentBack;
		private SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge panelLegendsNoOfColumnsBack;
		private SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge panelLegendsIconsTypeBack;
		private System.Windows.Forms.GroupBox gbZMajorTicks;
		/// <summary>
		/// Custom drop-down types from the Designer namespace for quick layout here and chart type
		/// further down, plus a templates combo box inside a GSPanel.
		/// </summary>
		private SolvoTro.IxsaVex.Charting.Designer.QuickLayoutTypeDropDown cboQuickLayout;
		private SolvoTro.IxsaVex.Charting.Designer.GSPanel panelTemplates;
		private System.Windows.Forms.ComboBox cboTemplates;
		private System.Windows.Forms.Label labelTemplates;
		/// <summary>
		/// Axis clipping sub-page with one check box per margin side, matching the four clip flags
		/// declared near the top.
		/// </summary>
		private SolvoTro.IxsaVex.Charting.Designer.GSVerticalTab pictureBoxAxisClipping;
		private SolvoTro.IxsaVex.Charting.Designer.GSSubTabPanel panelAxisClipping;
		private System.Windows.Forms.CheckBox chkRightMarginClipping;
		private System.Windows.Forms.CheckBox chkLeftMarginClipping;
		private System.Windows.Forms.CheckBox chkTopMarginClipping;
		private System.Windows.Forms.CheckBox chkBottomMarginClipping;
		/// <summary>
		/// Axis color pickers for Z, Y and X, each inside its own GSPanelLarge row.
		/// </summary>
		private SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge panelZAxisColor;
		private System.Windows.Forms.Label lblZAxisColor;
		private ColorPicker colorPickerZAxisColor;
		private SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge panelYAxisColor;
		private ColorPicker colorPickerYAxisColor;
		private SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge panelXAxisColor;
		private ColorPicker colorPickerXAxisColor;
		private System.Windows.Forms.Label labelXAxisColor;
		/// <summary>
		/// Pie-axis controls: label location, direction, start position, 3D rotation and 3D
		/// thickness. Rotation and thickness each have both a slider and a text box.
		/// </summary>
		private SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge panelPieAxisLabelLocation;
		private SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge panelPieAxisDirection;
		private System.Windows.Forms.Label labelPieAxisDirection;
		private SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge panelPieAxisStartPosition;
		private System.Windows.Forms.Label labelPieAxisStartPosition;
		private System.Windows.Forms.Label labelPieAxisLabelLocation;
		private SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge panelPieAxis3DRotation;
		private System.Windows.Forms.Label labelPieAxis3DRotation;
		private SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge panelPieAxis3DThickness;
		private System.Windows.Forms.Label labelPieAxis3DThickness;
		private System.Windows.Forms.ComboBox comboBoxPieAxisDirection;
		private System.Windows.Forms.ComboBox comboBoxPieAxisStartPosition;
		private System.Windows.Forms.ComboBox comboBoxPieAxisLabelLocation;
		private SolvoTro.IxsaVex.Charting.Designer.GSSubTabPanel panelPieAxisSub;
		private System.Windows.Forms.TextBox txtPieAxis3DThickness;
		private SolvoTro.IxsaVex.Charting.Designer.GSTrackBar sliderPieAxis3DThickness;
		private System.Windows.Forms.TextBox txtPieAxis3DRotation;
		private SolvoTro.IxsaVex.Charting.Designer.GSTrackBar sliderPieAxis3DRotation;
		/// <summary>
		/// Polar axis page with angular and radial sub-pages: radial minor-tick count, axis
		/// position and major-tick interval; angular major- and minor-tick counts and start
		/// position.
		/// </summary>
		private System.Windows.Forms.Panel panelAxisPolar;
		private SolvoTro.IxsaVex.Charting.Designer.GSVerticalTab pictureBoxAxisPolarAngular;
		private SolvoTro.IxsaVex.Charting.Designer.GSSubTabPanel panelAxisPolarAngular;
		private SolvoTro.IxsaVex.Charting.Designer.GSVerticalTab pictureBoxAxisPolarRadial;
		private SolvoTro.IxsaVex.Charting.Designer.GSSubTabPanel panelAxisPolarRadial;
		private SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge panelAxisPolarRadialMinorTickCount;
		private System.Windows.Forms.Panel panelAxisPie;
		private System.Windows.Forms.TextBox txtAxisPolarRadialMinorTickCount;
		private System.Windows.Forms.Label labelAxisPolarRadialMinorTickCount;
		private SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge panelAxisPolarRadialAxisPosition;
		private System.Windows.Forms.ComboBox cboAxisPolarRadialAxisPosition;
		private System.Windows.Forms.Label labelAxisPolarRadialAxisPosition;
		private SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge panelAxisPolarRadialMajorTickInterval;
		private System.Windows.Forms.TextBox txtAxisPolarRadialMajorTickInterval;
		private System.Windows.Forms.Label labelAxisPolarRadialMajorTickInterval;
		private SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge panelAxisPolarAngularMajorTickCount;
		private System.Windows.Forms.TextBox txtAxisPolarAngularMajorTickCount;
		private System.Windows.Forms.Label labelAxisPolarAngularMajorTickCount;
		private SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge panelAxisPolarAngularAxisPosition;
		private SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge panelAxisPolarAngularMinorTickCount;
		private System.Windows.Forms.TextBox txtAxisPolarAngularMinorTickCount;
		private System.Windows.Forms.Label labelAxisPolarAngularMinorTickCount;
		private System.Windows.Forms.ComboBox cboAxisPolarAngularStartPosition;
		private System.Windows.Forms.Label labelAxisPolarAngularStartPosition;
		/// <summary>
		/// Group box holding the numeric and category choices for X-axis mode.
		/// </summary>
		private System.Windows.Forms.GroupBox groupBoxXAxisMode;
		private System.Windows.Forms.RadioButton radioButtonXAxisModeNumeric;
		private System.Windows.Forms.RadioButton radioButtonXAxisModeCategory;
		/// <summary>
		/// Radar axis page: rotation direction, major-tick interval, major-tick count and a
		/// reverse-values check box.
		/// </summary>
		private System.Windows.Forms.Panel panelAxisRadar;
		private SolvoTro.IxsaVex.Charting.Designer.GSVerticalTab pictureBoxAxisRadar;
		private SolvoTro.IxsaVex.Charting.Designer.GSSubTabPanel panelAxisRadarInner;
		private SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge panelAxisRadarRotationDirection;
		private System.Windows.Forms.ComboBox cboAxisRadarRotationDirection;
		private System.Windows.Forms.Label labelAxisRadarRotationDirection;
		private SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge panelAxisRadarMajorTickInterval;
		private System.Windows.Forms.TextBox txtAxisRadarMajorTickInterval;
		private System.Windows.Forms.Label labelAxisRadarMajorTickInterval;
		private SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge panelAxisRadarMajorTickCount;
		private System.Windows.Forms.TextBox txtAxisRadarMajorTickCount;
		private System.Windows.Forms.Label labelAxisRadarMajorTickCount;
		private System.Windows.Forms.CheckBox chkAxisRadarReverseValues;
		/// <summary>
		/// Marker outline thickness and symbol size each pair a slider with a text box;
		/// chkMarkersOutlineOn switches the outline.
		/// </summary>
		private System.Windows.Forms.Label lblMarkerOutlineThickness;
		private SolvoTro.IxsaVex.Charting.Designer.GSTrackBar sliderMarkerOutlineThickness;
		private System.Windows.Forms.TextBox txtMarkerOutlineThickness;
		private System.Windows.Forms.TextBox txtSymbolSize;
		private SolvoTro.IxsaVex.Charting.Designer.GSTrackBar sliderSymbolSize;
		private System.Windows.Forms.Label lblSymbolSize;
		private SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge panelMarkerSymbolSize;
		private System.Windows.Forms.CheckBox chkMarkersOutlineOn;
		/// <summary>
		/// The marker color list is shown in a DataGrid inside its own panel; the DataTable
		/// declared near the top is a natural data source for it.
		/// </summary>
		private System.Windows.Forms.Panel panelMarkerColorList;
		private System.Windows.Forms.DataGrid dataGridMarkerColorList;
		/// <summary>
		/// Chart-title border tab and auto-size check boxes for the chart, bottom and left titles.
		/// </summary>
		private SolvoTro.IxsaVex.Charting.Designer.GSVerticalTab pictureBoxChartTitleBorder;
		private System.Windows.Forms.CheckBox chkTitleChartTitleAutoSizeText;
		private System.Windows.Forms.CheckBox chkTitleBottomTitleAutoSizeText;
		private System.Windows.Forms.CheckBox chkTitleLeftTitleAutoSizeText;
		/// <summary>
		/// Trend-mean statistics page, laid out like min/max: on/off, series, line color, dash
		/// style, line thickness and transparency.
		/// </summary>
		private SolvoTro.IxsaVex.Charting.Designer.GSVerticalTab pictureBoxMean;
		private SolvoTro.IxsaVex.Charting.Designer.GSSubTabPanel panelStatisticsTrendMean;
		private System.Windows.Forms.CheckBox chkTrendMeanOn;
		private SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge panelTrendMeanSeries;
		private System.Windows.Forms.ComboBox cboTrendMeanSeries;
		private System.Windows.Forms.Label labelTrendMeanSeries;
		private SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge panelTrendMeanLineColor;
		private ColorPicker colorPickerTrendMeanLineColor;
		private System.Windows.Forms.Label labelTrendMeanLineColor;
		private SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge panelTrendMeanLineDashStyle;
		private System.Windows.Forms.ComboBox cboTrendMeanLineDashStyle;
		private System.Windows.Forms.Label labelTrendMeanLineDashStyle;
		private SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge panelTrendMeanLineThickness;
		private SolvoTro.IxsaVex.Charting.Designer.GSTrackBar sliderTrendMeanLineThickness;
		private System.Windows.Forms.TextBox txtTrendMeanLineThickness;
		private System.Windows.Forms.Label labelTrendMeanLineThickness;
		private SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge panelTrendMeanTransparency;
		private System.Windows.Forms.Label labelTrendMeanTransparency;
		private SolvoTro.IxsaVex.Charting.Designer.GSTrackBar sliderTrendMeanTransparency;
		private System.Windows.Forms.TextBox txtTrendMeanTransparency;
		/// <summary>
		/// Line color, dash style and thickness for Y error bars, then the same three for X error
		/// bars.
		/// </summary>
		private SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge panelErrorBarYLineColor;
		private ColorPicker colorPickerErrorBarYLineColor;
		private System.Windows.Forms.Label labelErrorBarYLineColor;
		private SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge panelErrorBarYLineDashStyle;
		private System.Windows.Forms.ComboBox cboErrorBarYLineDashStyle;
		private System.Windows.Forms.Label labelErrorBarYLineDashStyle;
		private SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge panelErrorBarYLineThickness;
		private SolvoTro.IxsaVex.Charting.Designer.GSTrackBar sliderErrorBarYLineThickness;
		private System.Windows.Forms.TextBox txtErrorBarYLineThickness;
		private System.Windows.Forms.Label labelErrorBarYLineThickness;
		private SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge panelErrorBarXLineColor;
		private ColorPicker colorPickerErrorBarXLineColor;
		private System.Windows.Forms.Label labelErrorBarXLineColor;
		private SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge panelErrorBarXLineDashStyle;
		private System.Windows.Forms.ComboBox cboErrorBarXLineDashStyle;
		private System.Windows.Forms.Label labelErrorBarXLineDashStyle;
		private SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge panelErrorBarXLineThickness;
		private SolvoTro.IxsaVex.Charting.Designer.GSTrackBar sliderErrorBarXLineThickness;
		private System.Windows.Forms.TextBox txtErrorBarXLineThickness;
		private System.Windows.Forms.Label labelErrorBarXLineThickness;
		/// <summary>
		/// Y-axis color label and pie-axis selected tab, then the annotation sub-pages for text,
		/// background, border and text format, with their GSVerticalTab headers.
		/// </summary>
		private System.Windows.Forms.Label labelYAxisColor;
		private SolvoTro.IxsaVex.Charting.Designer.GSVerticalTab pictureBoxAxisPieSelected;
		private SolvoTro.IxsaVex.Charting.Designer.GSSubTabPanel panelAnnotationAnnotation;
		private SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge panelAnnotationText;
		private System.Windows.Forms.Label labelAnnotationText;
		private SolvoTro.IxsaVex.Charting.Designer.GSVerticalTab pictureBoxAnnotations;
		private SolvoTro.IxsaVex.Charting.Designer.GSVerticalTab pictureBoxAnnotationsBackground;
		private SolvoTro.IxsaVex.Charting.Designer.GSVerticalTab pictureBoxAnnotationsBorder;
		private SolvoTro.IxsaVex.Charting.Designer.GSVerticalTab pictureBoxAnnotationsTextFormat;
		private SolvoTro.IxsaVex.Charting.Designer.GSSubTabPanel panelAnnotationsBorder;
		private SolvoTro.IxsaVex.Charting.Designer.GSSubTabPanel panelAnnotationsBackground;
		private SolvoTro.IxsaVex.Charting.Designer.GSSubTabPanel panelAnnotationsTextFormat;
		/// <summary>
		/// Auto-size and vertical-text options for annotations and each title, plus the 3D cage
		/// check box.
		/// </summary>
		private System.Windows.Forms.CheckBox chkAnnotationAutoSizeText;
		private System.Windows.Forms.CheckBox chkChartTitleVertical;
		private System.Windows.Forms.CheckBox chkLeftTitleVertical;
		private System.Windows.Forms.CheckBox chkBottomTitlevertical;
		private System.Windows.Forms.CheckBox chk3DCage;
		/// <summary>
		/// Sliders for legend icon width and height, pairing with the text boxes txtLagendIconWidth
		/// and txtLegendIconHeight declared earlier.
		/// </summary>
		private SolvoTro.IxsaVex.Charting.Designer.GSTrackBar sliderIconWidth;
		private SolvoTro.IxsaVex.Charting.Designer.GSTrackBar sliderIconHeight;
		private SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge panelLegendIconWidthBack;
		private SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge panelLegendIconHeightBack;
		/// <summary>
		/// Text-format sub-pages for the legend and for the X, Y and Z axes.
		/// </summary>
		private SolvoTro.IxsaVex.Charting.Designer.GSVerticalTab pictureBoxLegendTextFormat;
		private SolvoTro.IxsaVex.Charting.Designer.GSSubTabPanel panelLegendTextFormat;
		private SolvoTro.IxsaVex.Charting.Designer.GSVerticalTab pictureBoxXAxisTextFormat;
		private SolvoTro.IxsaVex.Charting.Designer.GSVerticalTab pictureBoxYAxisTextFormat;
		private SolvoTro.IxsaVex.Charting.Designer.GSVerticalTab pictureBoxZAxisTextFormat;
		private SolvoTro.IxsaVex.Charting.Designer.GSSubTabPanel panelXAxisTextFormat;
		private SolvoTro.IxsaVex.Charting.Designer.GSSubTabPanel panelYAxisTextFormat;
		private SolvoTro.IxsaVex.Charting.Designer.GSSubTabPanel panelZAxisTextFormat;
		/// <summary>
		/// Grid-line color pickers for each Cartesian axis, and the cage outline color picker for
		/// 3D.
		/// </summary>
		private SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge panelYAxisGridLineColor;
		private ColorPicker colorPickerYAxisGridLineColor;
		private System.Windows.Forms.Label labelYAxisGridLineColorColor;
		private SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge panelXAxisGridLineColor;
		private ColorPicker colorPickerXAxisGridLineColor;
		private System.Windows.Forms.Label labelXAxisGridLineColor;
		private SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge panelZAxisGridLineColor;
		private ColorPicker colorPickerZAxisGridLineColor;
		private System.Windows.Forms.Label labelZAxisGridLineColor;
		private SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge panelCageOutlineColor;
		private ColorPicker colorPickerCageOutlineColor;
		private System.Windows.Forms.Label labelCageOutlineColor;
		/// <summary>
		/// Pie marker label check box, then the axis margins sub-page with one text box per side:
		/// left, right, top and bottom.
		/// </summary>
		private System.Windows.Forms.CheckBox chkPieMarkerLabel;
		private SolvoTro.IxsaVex.Charting.Designer.GSSubTabPanel panelAxisMargins;
		private SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge panelAxisLeftMargin;
		private System.Windows.Forms.TextBox txtAxisLeftMargin;
		private System.Windows.Forms.Label labelAxisLeftMargin;
		private SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge panelAxisRightMargin;
		private System.Windows.Forms.TextBox txtAxisRightMargin;
		private System.Windows.Forms.Label labelAxisRightMargin;
		private SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge panelAxisTopMargin;
		private System.Windows.Forms.TextBox txtAxisTopMargin;
		private System.Windows.Forms.Label labelAxisTopMargin;
		private SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge panelAxisBottomMargin;
		private System.Windows.Forms.TextBox txtAxisBottomMargin;
		private System.Windows.Forms.Label labelAxisBottomMargin;
		/// <summary>
		/// Tab headers and sub-panels for margins and for radar, angular and radial text formats.
		/// </summary>
		private SolvoTro.IxsaVex.Charting.Designer.GSVerticalTab pictureBoxAxisMargin;
		private SolvoTro.IxsaVex.Charting.Designer.GSSubTabPanel panelAxisRadarTextFormat;
		private SolvoTro.IxsaVex.Charting.Designer.GSVerticalTab pictureBoxAxisRadarTextFormat;
		private SolvoTro.IxsaVex.Charting.Designer.GSSubTabPanel panelAngularTextFormat;
		private SolvoTro.IxsaVex.Charting.Designer.GSSubTabPanel panelRadialTextFormat;
		private SolvoTro.IxsaVex.Charting.Designer.GSVerticalTab pictureBoxAngularTextFormat;
		private SolvoTro.IxsaVex.Charting.Designer.GSVerticalTab pictureBoxRadialTextFormat;
		/// <summary>
		/// Marker outline thickness row, the 3D and general tab panels, print and save-image
		/// picture boxes, and the chart-type drop-down.
		/// </summary>
		private SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge panelMarkerOutlineThickness;
		private SolvoTro.IxsaVex.Charting.Designer.GSSubTabPanel panel3DTab;
		private System.Windows.Forms.Panel panel3D;
		private SolvoTro.IxsaVex.Charting.Designer.GSSubTabPanel panelGeneralTab;
		private System.Windows.Forms.Panel panelGeneral;
		private System.Windows.Forms.PictureBox pictureBoxPrint;
		private System.Windows.Forms.PictureBox pictureBoxSaveImage;
		private SolvoTro.IxsaVex.Charting.Designer.ChartTypeDropDown cboChartType;
		/// <summary>
		/// Two flags whose names mark changes made internally; both start false.
		/// </summary>
		private bool boolMarkerCheckedInternally;
		private bool blnDataSeriesInternally;
		/// <summary>
		/// Two int offsets and a moving flag, all zero or false at start.
		/// </summary>
		private int XDifference;
		private int YDifference;
		private bool isMoving;
		/// <summary>
		/// Second ColorList field, separate from defaultMarkerColorList and null until assigned.
		/// </summary>
		private SolvoTro.IxsaVex.Charting.ColorList paletteColorList;
	}//end of Class VBChartWizard
}

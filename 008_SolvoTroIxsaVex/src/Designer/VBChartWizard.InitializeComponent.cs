// The wizard's designer code, generated from the types of the fields in VBChartWizard.cs, the names of its
// handlers (control_Event) and the nesting its ReadjustLocation reads: one page panel per tab in panelBody, the
// vertical tabs and sub-page panels inside it, one row panel per setting. Its layout is the one VBChartWizard.resx
// holds. The art of the tab and button pictures is missing: they stay blank, coloured as their names say.
using SolvoTro.IxsaVex.Charting;
using SolvoTro.IxsaVex.Charting.Designer;
using SolvoTro.IxsaVex.Designer.Wizard;

namespace SolvoTro.IxsaVex.Designer
{
	partial class VBChartWizard
	{
		/// <summary>
		/// Creates every wizard control, nests the overlapping page and sub-page panels inside
		/// panelBody, and wires each event to its handler. Layout is suspended on all containers
		/// first and resumed last, ending with the form itself. It then stores the form's size in
		/// minFormSize and the tab names in helpKeywords.
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			this.panelBody = new System.Windows.Forms.Panel();
			this.textBox3 = new System.Windows.Forms.TextBox();
			this.label7 = new System.Windows.Forms.Label();
			this.textBox2 = new System.Windows.Forms.TextBox();
			this.label6 = new System.Windows.Forms.Label();
			this.comboBox3 = new System.Windows.Forms.ComboBox();
			this.label5 = new System.Windows.Forms.Label();
			this.button2 = new System.Windows.Forms.Button();
			this.textBox1 = new System.Windows.Forms.TextBox();
			this.label4 = new System.Windows.Forms.Label();
			this.button1 = new System.Windows.Forms.Button();
			this.White = new System.Windows.Forms.TextBox();
			this.label3 = new System.Windows.Forms.Label();
			this.comboBox2 = new System.Windows.Forms.ComboBox();
			this.label2 = new System.Windows.Forms.Label();
			this.textBox9 = new System.Windows.Forms.TextBox();
			this.label15 = new System.Windows.Forms.Label();
			this.textBox8 = new System.Windows.Forms.TextBox();
			this.label14 = new System.Windows.Forms.Label();
			this.button4 = new System.Windows.Forms.Button();
			this.textBox7 = new System.Windows.Forms.TextBox();
			this.label13 = new System.Windows.Forms.Label();
			this.comboBox5 = new System.Windows.Forms.ComboBox();
			this.label12 = new System.Windows.Forms.Label();
			this.textBox6 = new System.Windows.Forms.TextBox();
			this.label11 = new System.Windows.Forms.Label();
			this.textBox5 = new System.Windows.Forms.TextBox();
			this.label10 = new System.Windows.Forms.Label();
			this.button3 = new System.Windows.Forms.Button();
			this.textBox4 = new System.Windows.Forms.TextBox();
			this.label9 = new System.Windows.Forms.Label();
			this.comboBox4 = new System.Windows.Forms.ComboBox();
			this.label8 = new System.Windows.Forms.Label();
			this.panelAxis = new System.Windows.Forms.Panel();
			this.panelMarkers = new System.Windows.Forms.Panel();
			this.panelLegends = new System.Windows.Forms.Panel();
			this.panelTitles = new System.Windows.Forms.Panel();
			this.panelBackground = new System.Windows.Forms.Panel();
			this.panelStatistics = new System.Windows.Forms.Panel();
			this.panelAnnotations = new System.Windows.Forms.Panel();
			this.chkAutoRun = new System.Windows.Forms.CheckBox();
			this.cboColors = new System.Windows.Forms.ComboBox();
			this.lblColors = new System.Windows.Forms.Label();
			this.chkLegendHorizontal = new System.Windows.Forms.CheckBox();
			this.chkLegendOn = new System.Windows.Forms.CheckBox();
			this.lblLegend = new System.Windows.Forms.Label();
			this.txtBottomTitle = new System.Windows.Forms.TextBox();
			this.lblBottomTitle = new System.Windows.Forms.Label();
			this.txtLeftTitle = new System.Windows.Forms.TextBox();
			this.lblLeftTitle = new System.Windows.Forms.Label();
			this.txtChartTitle = new System.Windows.Forms.TextBox();
			this.lblChartTitle = new System.Windows.Forms.Label();
			this.labelChartType = new System.Windows.Forms.Label();
			this.gsWizardChart = new SolvoTro.IxsaVex.Charting.VBChartWin();
			this.panelBottom = new System.Windows.Forms.Panel();
			this.txtWallThickness = new System.Windows.Forms.TextBox();
			this.lblWallThickness = new System.Windows.Forms.Label();
			this.cboProjectionType = new System.Windows.Forms.ComboBox();
			this.lblProjectionType = new System.Windows.Forms.Label();
			this.txtZAxisRotation = new System.Windows.Forms.TextBox();
			this.sliderZAxisRotation = new SolvoTro.IxsaVex.Charting.Designer.GSTrackBar();
			this.lblZAxisRotation = new System.Windows.Forms.Label();
			this.txtYAxisRotation = new System.Windows.Forms.TextBox();
			this.sliderYAxisRotation = new SolvoTro.IxsaVex.Charting.Designer.GSTrackBar();
			this.lblYAxisRotation = new System.Windows.Forms.Label();
			this.txtXAxisRotation = new System.Windows.Forms.TextBox();
			this.sliderXAxisRotation = new SolvoTro.IxsaVex.Charting.Designer.GSTrackBar();
			this.lblXAxisRotation = new System.Windows.Forms.Label();
			this.txtAnnotationText = new System.Windows.Forms.TextBox();
			this.btnAnnotationDelete = new System.Windows.Forms.Button();
			this.btnAnnotationAdd = new System.Windows.Forms.Button();
			this.lblAnnotations = new System.Windows.Forms.Label();
			this.lbAnnotations = new System.Windows.Forms.ListBox();
			this.chkAnnotationVertical = new System.Windows.Forms.CheckBox();
			this.chkLegendAutoTextColor = new System.Windows.Forms.CheckBox();
			this.txtNoOfColumns = new System.Windows.Forms.TextBox();
			this.lblNoOfColumns = new System.Windows.Forms.Label();
			this.chkLegendHorizontalcheck = new System.Windows.Forms.CheckBox();
			this.cboIconAlignment = new System.Windows.Forms.ComboBox();
			this.lblIconAlignment = new System.Windows.Forms.Label();
			this.chkLegendOnCheck = new System.Windows.Forms.CheckBox();
			this.lblDataSeriesText = new System.Windows.Forms.Label();
			this.txtDataSeriesText = new System.Windows.Forms.TextBox();
			this.lblQuickLayout = new System.Windows.Forms.Label();
			this.lbDataSeriesText = new System.Windows.Forms.ListBox();
			this.picBoxXAxisWhite = new SolvoTro.IxsaVex.Charting.Designer.GSVerticalTab();
			this.picBoxYAxisWhite = new SolvoTro.IxsaVex.Charting.Designer.GSVerticalTab();
			this.picBoxZAxisWhite = new SolvoTro.IxsaVex.Charting.Designer.GSVerticalTab();
			this.panelXAxis = new SolvoTro.IxsaVex.Charting.Designer.GSSubTabPanel();
			this.chkXAxisGridLine = new System.Windows.Forms.CheckBox();
			this.radioXMajorTickCount = new System.Windows.Forms.RadioButton();
			this.radioXTickInterval = new System.Windows.Forms.RadioButton();
			this.txtXMinorTick = new System.Windows.Forms.TextBox();
			this.lblXMinorTick = new System.Windows.Forms.Label();
			this.panelYAxis = new SolvoTro.IxsaVex.Charting.Designer.GSSubTabPanel();
			this.chkYAxisGridLine = new System.Windows.Forms.CheckBox();
			this.radioYMajorTickCount = new System.Windows.Forms.RadioButton();
			this.radioYTickInterval = new System.Windows.Forms.RadioButton();
			this.txtYMinorTick = new System.Windows.Forms.TextBox();
			this.lblYMinorTick = new System.Windows.Forms.Label();
			this.panelZAxis = new SolvoTro.IxsaVex.Charting.Designer.GSSubTabPanel();
			this.chkZAxisGridLine = new System.Windows.Forms.CheckBox();
			this.radioZMajorTickCount = new System.Windows.Forms.RadioButton();
			this.radioZTickInterval = new System.Windows.Forms.RadioButton();
			this.txtZMinorTick = new System.Windows.Forms.TextBox();
			this.lblZMinorTick = new System.Windows.Forms.Label();
			this.cboIconType = new System.Windows.Forms.ComboBox();
			this.lblIconType = new System.Windows.Forms.Label();
			this.txtLagendIconWidth = new System.Windows.Forms.TextBox();
			this.lblIconWidth = new System.Windows.Forms.Label();
			this.txtLegendIconHeight = new System.Windows.Forms.TextBox();
			this.lblIconHeight = new System.Windows.Forms.Label();
			this.txtMarkerLineThickness = new System.Windows.Forms.TextBox();
			this.sliderMarkerLineThickness = new SolvoTro.IxsaVex.Charting.Designer.GSTrackBar();
			this.chkMarkerLabelsOn = new System.Windows.Forms.CheckBox();
			this.lblMarkerLineThickness = new System.Windows.Forms.Label();
			this.chkSymbolOn = new System.Windows.Forms.CheckBox();
			this.txtTitleChartTitle = new System.Windows.Forms.TextBox();
			this.lblTitleChartTitle = new System.Windows.Forms.Label();
			this.txtTitleBottom = new System.Windows.Forms.TextBox();
			this.lblTitleBottom = new System.Windows.Forms.Label();
			this.txtTitleLeft = new System.Windows.Forms.TextBox();
			this.lblTitleLeft = new System.Windows.Forms.Label();
			this.panelTop = new System.Windows.Forms.Panel();
			this.gbYMajorTicks = new System.Windows.Forms.GroupBox();
			this.txtYTickInterval = new System.Windows.Forms.TextBox();
			this.txtYTickCount = new System.Windows.Forms.TextBox();
			this.gbXMajorTick = new System.Windows.Forms.GroupBox();
			this.txtXTickInterval = new System.Windows.Forms.TextBox();
			this.txtXTickCount = new System.Windows.Forms.TextBox();
			this.txtZTickInterval = new System.Windows.Forms.TextBox();
			this.txtZTickCount = new System.Windows.Forms.TextBox();
			this.panelGenChartType = new SolvoTro.IxsaVex.Charting.Designer.GSPanel();
			this.panelGenChartTitle = new SolvoTro.IxsaVex.Charting.Designer.GSPanel();
			this.panelGenLeftTitle = new SolvoTro.IxsaVex.Charting.Designer.GSPanel();
			this.panelGenBottomTitle = new SolvoTro.IxsaVex.Charting.Designer.GSPanel();
			this.panelGenLegend = new SolvoTro.IxsaVex.Charting.Designer.GSPanel();
			this.panelGenColor = new SolvoTro.IxsaVex.Charting.Designer.GSPanel();
			this.panelGenQuickLayout = new SolvoTro.IxsaVex.Charting.Designer.GSPanel();
			this.panelChart = new System.Windows.Forms.Panel();
			this.pictureBoxClose = new System.Windows.Forms.PictureBox();
			this.picBox3DWhite = new System.Windows.Forms.PictureBox();
			this.picBoxAnnotationWhite = new System.Windows.Forms.PictureBox();
			this.picBoxStatisticsWhite = new System.Windows.Forms.PictureBox();
			this.picBoxBackgroundWhite = new System.Windows.Forms.PictureBox();
			this.picBoxMarkersWhite = new System.Windows.Forms.PictureBox();
			this.pictureBoxTabBottomBar = new System.Windows.Forms.PictureBox();
			this.picBoxMarkersBlue = new System.Windows.Forms.PictureBox();
			this.picBox3DBlue = new System.Windows.Forms.PictureBox();
			this.picBoxLegendsWhite = new System.Windows.Forms.PictureBox();
			this.picBoxLegendsBlue = new System.Windows.Forms.PictureBox();
			this.picBoxStatisticsBlue = new System.Windows.Forms.PictureBox();
			this.picBoxBackgroundBlue = new System.Windows.Forms.PictureBox();
			this.picBoxAnnotationBlue = new System.Windows.Forms.PictureBox();
			this.picBoxTitlesWhite = new System.Windows.Forms.PictureBox();
			this.picBoxGeneralBlue = new System.Windows.Forms.PictureBox();
			this.picBoxGeneralWhite = new System.Windows.Forms.PictureBox();
			this.picBoxAxisWhite = new System.Windows.Forms.PictureBox();
			this.picBoxTitlesBlue = new System.Windows.Forms.PictureBox();
			this.picBoxAxisBlue = new System.Windows.Forms.PictureBox();
			this.pictureBoxTabTransparent = new System.Windows.Forms.PictureBox();
			this.panelTab = new System.Windows.Forms.Panel();
			this.panelButtonArea = new System.Windows.Forms.Panel();
			this.pictureBoxHelp = new System.Windows.Forms.Panel();
			this.pictureBoxData = new System.Windows.Forms.PictureBox();
			this.pictureBoxFinish = new System.Windows.Forms.PictureBox();
			this.pictureBoxTemplate = new System.Windows.Forms.PictureBox();
			this.panelXAxisMinorTickCount = new SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge();
			this.panelYAxisTickCount = new SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge();
			this.panelZAxisTickCount = new SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge();
			this.panelMarkerDataSeries = new SolvoTro.IxsaVex.Charting.Designer.GSSubTabPanel();
			this.labelMarkerDataSeries = new System.Windows.Forms.Label();
			this.panelMarkersMarker = new SolvoTro.IxsaVex.Charting.Designer.GSSubTabPanel();
			this.panelMarkersSymbol = new SolvoTro.IxsaVex.Charting.Designer.GSSubTabPanel();
			this.pictureBoxMarkersMarkerWhite = new SolvoTro.IxsaVex.Charting.Designer.GSVerticalTab();
			this.pictureBoxMarkersSymbolWhite = new SolvoTro.IxsaVex.Charting.Designer.GSVerticalTab();
			this.radioButtonSymbol = new System.Windows.Forms.RadioButton();
			this.radioButtonPattern = new System.Windows.Forms.RadioButton();
			this.panelMarkerLinethickness = new SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge();
			this.panelLegendsLegend = new SolvoTro.IxsaVex.Charting.Designer.GSSubTabPanel();
			this.panelLegendBackground = new System.Windows.Forms.Panel();
			this.panelLegendBorder = new System.Windows.Forms.Panel();
			this.pictureBoxLegendsLegend = new SolvoTro.IxsaVex.Charting.Designer.GSVerticalTab();
			this.pictureBoxLegendsBackground = new SolvoTro.IxsaVex.Charting.Designer.GSVerticalTab();
			this.pictureBoxLegendsBorder = new SolvoTro.IxsaVex.Charting.Designer.GSVerticalTab();
			this.panelTitlesChartTitle = new SolvoTro.IxsaVex.Charting.Designer.GSSubTabPanel();
			this.panelTitlesBottomTitle = new SolvoTro.IxsaVex.Charting.Designer.GSSubTabPanel();
			this.panelTitlesChartTitleBackground = new System.Windows.Forms.Panel();
			this.panelTitlesChartTitleBorder = new System.Windows.Forms.Panel();
			this.panelTitlesLeftTitle = new SolvoTro.IxsaVex.Charting.Designer.GSSubTabPanel();
			this.pictureBoxChartTitle = new SolvoTro.IxsaVex.Charting.Designer.GSVerticalTab();
			this.pictureBoxChartTitleBackground = new SolvoTro.IxsaVex.Charting.Designer.GSVerticalTab();
			this.pictureBoxBottomTitle = new SolvoTro.IxsaVex.Charting.Designer.GSVerticalTab();
			this.pictureBoxLeftTitle = new SolvoTro.IxsaVex.Charting.Designer.GSVerticalTab();
			this.panelTitlesTab = new System.Windows.Forms.Panel();
			this.panelBottomTitleBack = new SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge();
			this.panelChartTitleBack = new SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge();
			this.panelLeftTitleBack = new SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge();
			this.pictureBoxGridBorder = new SolvoTro.IxsaVex.Charting.Designer.GSVerticalTab();
			this.pictureBoxPageBorder = new SolvoTro.IxsaVex.Charting.Designer.GSVerticalTab();
			this.pictureBoxPageBackground = new SolvoTro.IxsaVex.Charting.Designer.GSVerticalTab();
			this.pictureBoxGridBackground = new SolvoTro.IxsaVex.Charting.Designer.GSVerticalTab();
			this.panelBackgroundPageBackground = new System.Windows.Forms.Panel();
			this.panelBackgroundPageBorder = new System.Windows.Forms.Panel();
			this.panelBackgroundAxisBackground = new SolvoTro.IxsaVex.Charting.Designer.GSSubTabPanel();
			this.panelBackgroundGridBorder = new System.Windows.Forms.Panel();
			this.panelBackgroundGridBackground = new System.Windows.Forms.Panel();
			this.panelBackgroundTab = new System.Windows.Forms.Panel();
			this.pictureBoxAxisBackground = new SolvoTro.IxsaVex.Charting.Designer.GSVerticalTab();
			this.checkBoxAxisBackground = new System.Windows.Forms.CheckBox();
			this.panelXAxisRotationBack = new SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge();
			this.panelYAxisRotationBack = new SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge();
			this.panelZAxisRotationBack = new SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge();
			this.panelProjectionTypeBack = new SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge();
			this.panelWallThicknessBack = new SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge();
			this.sliderWallThickness = new SolvoTro.IxsaVex.Charting.Designer.GSTrackBar();
			this.panelStatisticsMovingAverageTrend = new SolvoTro.IxsaVex.Charting.Designer.GSSubTabPanel();
			this.panelStatisticsMinMax = new SolvoTro.IxsaVex.Charting.Designer.GSSubTabPanel();
			this.panelStatisticsStandardDeviation = new SolvoTro.IxsaVex.Charting.Designer.GSSubTabPanel();
			this.panelStatisticsErrorBarX = new SolvoTro.IxsaVex.Charting.Designer.GSSubTabPanel();
			this.panelStatisticsErrorBarY = new SolvoTro.IxsaVex.Charting.Designer.GSSubTabPanel();
			this.txtErrorBarYPercentage = new System.Windows.Forms.TextBox();
			this.sliderErrorBarYPercentage = new SolvoTro.IxsaVex.Charting.Designer.GSTrackBar();
			this.txtErrorBarYStandardDeviation = new System.Windows.Forms.TextBox();
			this.sliderErrorBarYStandardDeviation = new SolvoTro.IxsaVex.Charting.Designer.GSTrackBar();
			this.lblErrorBarYPercentage = new System.Windows.Forms.Label();
			this.lblErrorBarYStandardDeviation = new System.Windows.Forms.Label();
			this.txtErrorBarYFixedValue = new System.Windows.Forms.TextBox();
			this.chkErrorBarYPlusBar = new System.Windows.Forms.CheckBox();
			this.chkErrorBarYMinusBar = new System.Windows.Forms.CheckBox();
			this.lblErrorBarYFixedValue = new System.Windows.Forms.Label();
			this.cboErrorBarTypeY = new System.Windows.Forms.ComboBox();
			this.labelErrorBarTypeY = new System.Windows.Forms.Label();
			this.panelErrorBarTypeYBack = new SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge();
			this.panelErrorBarYfixedValue = new SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge();
			this.panelErrorBarYStandardDeviation = new SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge();
			this.panelErrorBarYPercentage = new SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge();
			this.chkErrorBarXMinusBar = new System.Windows.Forms.CheckBox();
			this.panelErrorBarXTypeBack = new SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge();
			this.cboErrorBarXType = new System.Windows.Forms.ComboBox();
			this.labelErrorBarTypeX = new System.Windows.Forms.Label();
			this.panelErrorBarXFixedValueBack = new SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge();
			this.txtErrorBarXFixedValue = new System.Windows.Forms.TextBox();
			this.lblErrorBarXFixedValue = new System.Windows.Forms.Label();
			this.panelErrorBarXStandardDeviationBack = new SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge();
			this.txtErrorBarXStandardDeviation = new System.Windows.Forms.TextBox();
			this.sliderErrorBarXStandardDeviation = new SolvoTro.IxsaVex.Charting.Designer.GSTrackBar();
			this.labelErrorBarXStandardDeviation = new System.Windows.Forms.Label();
			this.panelErrorBarXPercentageBack = new SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge();
			this.txtErrorBarXPercentage = new System.Windows.Forms.TextBox();
			this.lblErrorBarXPercentage = new System.Windows.Forms.Label();
			this.sliderErrorBarXPercentage = new SolvoTro.IxsaVex.Charting.Designer.GSTrackBar();
			this.cboStandardDeviationSeries = new System.Windows.Forms.ComboBox();
			this.labelStandardDeviationSeries = new System.Windows.Forms.Label();
			this.cboStandardDeviationLineDashStyle = new System.Windows.Forms.ComboBox();
			this.labelStandardDeviationLineDashStyle = new System.Windows.Forms.Label();
			this.labelStandardDeviationLineColor = new System.Windows.Forms.Label();
			this.chkStandardDeviationOn = new System.Windows.Forms.CheckBox();
			this.panelStandardDeviationSeriesBack = new SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge();
			this.panelStandardDeviationLineColorBack = new SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge();
			this.panelStandardDeviationLineDashStyleBack = new SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge();
			this.txtStandardDeviationNoOfDeviation = new System.Windows.Forms.TextBox();
			this.labelStandardDeviationNoOfDeviation = new System.Windows.Forms.Label();
			this.txtStandardDeviationTransparency = new System.Windows.Forms.TextBox();
			this.sliderStandardDeviationTransparency = new SolvoTro.IxsaVex.Charting.Designer.GSTrackBar();
			this.labelStandardDeviationTransparency = new System.Windows.Forms.Label();
			this.txtStandardDeviationLineThickness = new System.Windows.Forms.TextBox();
			this.sliderStandardDeviationLineThickness = new SolvoTro.IxsaVex.Charting.Designer.GSTrackBar();
			this.labelStandardDeviationLineThickness = new System.Windows.Forms.Label();
			this.panelStandardDeviationLinethicknessBack = new SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge();
			this.panelStandardDeviationTransparencyBack = new SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge();
			this.panelStandardDeviationNoOfDeviationBack = new SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge();
			this.colorPickerStandardDeviationLineColor = new ColorPicker();
			this.chkMinMaxOn = new System.Windows.Forms.CheckBox();
			this.panelMinMaxSeriesBack = new SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge();
			this.cboMinMaxSeries = new System.Windows.Forms.ComboBox();
			this.labelMinMaxSeries = new System.Windows.Forms.Label();
			this.panelMinMaxLineColorBack = new SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge();
			this.labelMinMaxLineColor = new System.Windows.Forms.Label();
			this.colorPickerMinMaxLineColor = new ColorPicker();
			this.panelMinMaxLineDashStyleBack = new SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge();
			this.cboMinMaxLineDashStyle = new System.Windows.Forms.ComboBox();
			this.labelMinMaxLineDashStyle = new System.Windows.Forms.Label();
			this.panelMinMaxLineThicknessBack = new SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge();
			this.sliderMinMaxLineThickness = new SolvoTro.IxsaVex.Charting.Designer.GSTrackBar();
			this.txtMinMaxLineThickness = new System.Windows.Forms.TextBox();
			this.labelMinMaxLineThickness = new System.Windows.Forms.Label();
			this.panelMinMaxTransparencyBack = new SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge();
			this.labelMinMaxTransparency = new System.Windows.Forms.Label();
			this.sliderMinMaxTransparency = new SolvoTro.IxsaVex.Charting.Designer.GSTrackBar();
			this.txtMinMaxTransparency = new System.Windows.Forms.TextBox();
			this.chkMATOn = new System.Windows.Forms.CheckBox();
			this.panelMATSeriesBack = new SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge();
			this.cboMATSeries = new System.Windows.Forms.ComboBox();
			this.labelMATSeries = new System.Windows.Forms.Label();
			this.panelMATLineColorBack = new SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge();
			this.colorPickerMATLineColor = new ColorPicker();
			this.labelMATLineColor = new System.Windows.Forms.Label();
			this.panelMATLineDashStyle = new SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge();
			this.cboMATLineDashStyle = new System.Windows.Forms.ComboBox();
			this.labelMATLineDashStyle = new System.Windows.Forms.Label();
			this.panelMATLineThicknessBack = new SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge();
			this.sliderMATLineThickness = new SolvoTro.IxsaVex.Charting.Designer.GSTrackBar();
			this.txtMATLineThickness = new System.Windows.Forms.TextBox();
			this.labelMATLineThickness = new System.Windows.Forms.Label();
			this.panelMATTransparencyBack = new SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge();
			this.labelMATTransparency = new System.Windows.Forms.Label();
			this.sliderMATTransparency = new SolvoTro.IxsaVex.Charting.Designer.GSTrackBar();
			this.txtMATTransparency = new System.Windows.Forms.TextBox();
			this.panelMATPointToAvg = new SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge();
			this.txtMATPointToAvg = new System.Windows.Forms.TextBox();
			this.labelMATPointToAvg = new System.Windows.Forms.Label();
			this.panelStatisticsTab = new System.Windows.Forms.Panel();
			this.pictureBoxErrorBarY = new SolvoTro.IxsaVex.Charting.Designer.GSVerticalTab();
			this.pictureBoxErrorBarX = new SolvoTro.IxsaVex.Charting.Designer.GSVerticalTab();
			this.pictureBoxMinMax = new SolvoTro.IxsaVex.Charting.Designer.GSVerticalTab();
			this.pictureBoxMAT = new SolvoTro.IxsaVex.Charting.Designer.GSVerticalTab();
			this.pictureBoxStandardDeviation = new SolvoTro.IxsaVex.Charting.Designer.GSVerticalTab();
			this.chkErrorBarXPlusBar = new System.Windows.Forms.CheckBox();
			this.panelLegendsIconAlignmentBack = new SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge();
			this.panelLegendsNoOfColumnsBack = new SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge();
			this.panelLegendsIconsTypeBack = new SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge();
			this.gbZMajorTicks = new System.Windows.Forms.GroupBox();
			this.cboQuickLayout = new SolvoTro.IxsaVex.Charting.Designer.QuickLayoutTypeDropDown();
			this.panelTemplates = new SolvoTro.IxsaVex.Charting.Designer.GSPanel();
			this.cboTemplates = new System.Windows.Forms.ComboBox();
			this.labelTemplates = new System.Windows.Forms.Label();
			this.pictureBoxAxisClipping = new SolvoTro.IxsaVex.Charting.Designer.GSVerticalTab();
			this.panelAxisClipping = new SolvoTro.IxsaVex.Charting.Designer.GSSubTabPanel();
			this.chkRightMarginClipping = new System.Windows.Forms.CheckBox();
			this.chkLeftMarginClipping = new System.Windows.Forms.CheckBox();
			this.chkTopMarginClipping = new System.Windows.Forms.CheckBox();
			this.chkBottomMarginClipping = new System.Windows.Forms.CheckBox();
			this.panelZAxisColor = new SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge();
			this.lblZAxisColor = new System.Windows.Forms.Label();
			this.colorPickerZAxisColor = new ColorPicker();
			this.panelYAxisColor = new SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge();
			this.colorPickerYAxisColor = new ColorPicker();
			this.panelXAxisColor = new SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge();
			this.colorPickerXAxisColor = new ColorPicker();
			this.labelXAxisColor = new System.Windows.Forms.Label();
			this.panelPieAxisLabelLocation = new SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge();
			this.panelPieAxisDirection = new SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge();
			this.labelPieAxisDirection = new System.Windows.Forms.Label();
			this.panelPieAxisStartPosition = new SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge();
			this.labelPieAxisStartPosition = new System.Windows.Forms.Label();
			this.labelPieAxisLabelLocation = new System.Windows.Forms.Label();
			this.panelPieAxis3DRotation = new SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge();
			this.labelPieAxis3DRotation = new System.Windows.Forms.Label();
			this.panelPieAxis3DThickness = new SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge();
			this.labelPieAxis3DThickness = new System.Windows.Forms.Label();
			this.comboBoxPieAxisDirection = new System.Windows.Forms.ComboBox();
			this.comboBoxPieAxisStartPosition = new System.Windows.Forms.ComboBox();
			this.comboBoxPieAxisLabelLocation = new System.Windows.Forms.ComboBox();
			this.panelPieAxisSub = new SolvoTro.IxsaVex.Charting.Designer.GSSubTabPanel();
			this.txtPieAxis3DThickness = new System.Windows.Forms.TextBox();
			this.sliderPieAxis3DThickness = new SolvoTro.IxsaVex.Charting.Designer.GSTrackBar();
			this.txtPieAxis3DRotation = new System.Windows.Forms.TextBox();
			this.sliderPieAxis3DRotation = new SolvoTro.IxsaVex.Charting.Designer.GSTrackBar();
			this.panelAxisPolar = new System.Windows.Forms.Panel();
			this.pictureBoxAxisPolarAngular = new SolvoTro.IxsaVex.Charting.Designer.GSVerticalTab();
			this.panelAxisPolarAngular = new SolvoTro.IxsaVex.Charting.Designer.GSSubTabPanel();
			this.pictureBoxAxisPolarRadial = new SolvoTro.IxsaVex.Charting.Designer.GSVerticalTab();
			this.panelAxisPolarRadial = new SolvoTro.IxsaVex.Charting.Designer.GSSubTabPanel();
			this.panelAxisPolarRadialMinorTickCount = new SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge();
			this.panelAxisPie = new System.Windows.Forms.Panel();
			this.txtAxisPolarRadialMinorTickCount = new System.Windows.Forms.TextBox();
			this.labelAxisPolarRadialMinorTickCount = new System.Windows.Forms.Label();
			this.panelAxisPolarRadialAxisPosition = new SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge();
			this.cboAxisPolarRadialAxisPosition = new System.Windows.Forms.ComboBox();
			this.labelAxisPolarRadialAxisPosition = new System.Windows.Forms.Label();
			this.panelAxisPolarRadialMajorTickInterval = new SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge();
			this.txtAxisPolarRadialMajorTickInterval = new System.Windows.Forms.TextBox();
			this.labelAxisPolarRadialMajorTickInterval = new System.Windows.Forms.Label();
			this.panelAxisPolarAngularMajorTickCount = new SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge();
			this.txtAxisPolarAngularMajorTickCount = new System.Windows.Forms.TextBox();
			this.labelAxisPolarAngularMajorTickCount = new System.Windows.Forms.Label();
			this.panelAxisPolarAngularAxisPosition = new SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge();
			this.panelAxisPolarAngularMinorTickCount = new SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge();
			this.txtAxisPolarAngularMinorTickCount = new System.Windows.Forms.TextBox();
			this.labelAxisPolarAngularMinorTickCount = new System.Windows.Forms.Label();
			this.cboAxisPolarAngularStartPosition = new System.Windows.Forms.ComboBox();
			this.labelAxisPolarAngularStartPosition = new System.Windows.Forms.Label();
			this.groupBoxXAxisMode = new System.Windows.Forms.GroupBox();
			this.radioButtonXAxisModeNumeric = new System.Windows.Forms.RadioButton();
			this.radioButtonXAxisModeCategory = new System.Windows.Forms.RadioButton();
			this.panelAxisRadar = new System.Windows.Forms.Panel();
			this.pictureBoxAxisRadar = new SolvoTro.IxsaVex.Charting.Designer.GSVerticalTab();
			this.panelAxisRadarInner = new SolvoTro.IxsaVex.Charting.Designer.GSSubTabPanel();
			this.panelAxisRadarRotationDirection = new SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge();
			this.cboAxisRadarRotationDirection = new System.Windows.Forms.ComboBox();
			this.labelAxisRadarRotationDirection = new System.Windows.Forms.Label();
			this.panelAxisRadarMajorTickInterval = new SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge();
			this.txtAxisRadarMajorTickInterval = new System.Windows.Forms.TextBox();
			this.labelAxisRadarMajorTickInterval = new System.Windows.Forms.Label();
			this.panelAxisRadarMajorTickCount = new SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge();
			this.txtAxisRadarMajorTickCount = new System.Windows.Forms.TextBox();
			this.labelAxisRadarMajorTickCount = new System.Windows.Forms.Label();
			this.chkAxisRadarReverseValues = new System.Windows.Forms.CheckBox();
			this.lblMarkerOutlineThickness = new System.Windows.Forms.Label();
			this.sliderMarkerOutlineThickness = new SolvoTro.IxsaVex.Charting.Designer.GSTrackBar();
			this.txtMarkerOutlineThickness = new System.Windows.Forms.TextBox();
			this.txtSymbolSize = new System.Windows.Forms.TextBox();
			this.sliderSymbolSize = new SolvoTro.IxsaVex.Charting.Designer.GSTrackBar();
			this.lblSymbolSize = new System.Windows.Forms.Label();
			this.panelMarkerSymbolSize = new SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge();
			this.chkMarkersOutlineOn = new System.Windows.Forms.CheckBox();
			this.panelMarkerColorList = new System.Windows.Forms.Panel();
			this.dataGridMarkerColorList = new System.Windows.Forms.DataGrid();
			this.pictureBoxChartTitleBorder = new SolvoTro.IxsaVex.Charting.Designer.GSVerticalTab();
			this.chkTitleChartTitleAutoSizeText = new System.Windows.Forms.CheckBox();
			this.chkTitleBottomTitleAutoSizeText = new System.Windows.Forms.CheckBox();
			this.chkTitleLeftTitleAutoSizeText = new System.Windows.Forms.CheckBox();
			this.pictureBoxMean = new SolvoTro.IxsaVex.Charting.Designer.GSVerticalTab();
			this.panelStatisticsTrendMean = new SolvoTro.IxsaVex.Charting.Designer.GSSubTabPanel();
			this.chkTrendMeanOn = new System.Windows.Forms.CheckBox();
			this.panelTrendMeanSeries = new SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge();
			this.cboTrendMeanSeries = new System.Windows.Forms.ComboBox();
			this.labelTrendMeanSeries = new System.Windows.Forms.Label();
			this.panelTrendMeanLineColor = new SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge();
			this.colorPickerTrendMeanLineColor = new ColorPicker();
			this.labelTrendMeanLineColor = new System.Windows.Forms.Label();
			this.panelTrendMeanLineDashStyle = new SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge();
			this.cboTrendMeanLineDashStyle = new System.Windows.Forms.ComboBox();
			this.labelTrendMeanLineDashStyle = new System.Windows.Forms.Label();
			this.panelTrendMeanLineThickness = new SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge();
			this.sliderTrendMeanLineThickness = new SolvoTro.IxsaVex.Charting.Designer.GSTrackBar();
			this.txtTrendMeanLineThickness = new System.Windows.Forms.TextBox();
			this.labelTrendMeanLineThickness = new System.Windows.Forms.Label();
			this.panelTrendMeanTransparency = new SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge();
			this.labelTrendMeanTransparency = new System.Windows.Forms.Label();
			this.sliderTrendMeanTransparency = new SolvoTro.IxsaVex.Charting.Designer.GSTrackBar();
			this.txtTrendMeanTransparency = new System.Windows.Forms.TextBox();
			this.panelErrorBarYLineColor = new SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge();
			this.colorPickerErrorBarYLineColor = new ColorPicker();
			this.labelErrorBarYLineColor = new System.Windows.Forms.Label();
			this.panelErrorBarYLineDashStyle = new SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge();
			this.cboErrorBarYLineDashStyle = new System.Windows.Forms.ComboBox();
			this.labelErrorBarYLineDashStyle = new System.Windows.Forms.Label();
			this.panelErrorBarYLineThickness = new SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge();
			this.sliderErrorBarYLineThickness = new SolvoTro.IxsaVex.Charting.Designer.GSTrackBar();
			this.txtErrorBarYLineThickness = new System.Windows.Forms.TextBox();
			this.labelErrorBarYLineThickness = new System.Windows.Forms.Label();
			this.panelErrorBarXLineColor = new SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge();
			this.colorPickerErrorBarXLineColor = new ColorPicker();
			this.labelErrorBarXLineColor = new System.Windows.Forms.Label();
			this.panelErrorBarXLineDashStyle = new SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge();
			this.cboErrorBarXLineDashStyle = new System.Windows.Forms.ComboBox();
			this.labelErrorBarXLineDashStyle = new System.Windows.Forms.Label();
			this.panelErrorBarXLineThickness = new SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge();
			this.sliderErrorBarXLineThickness = new SolvoTro.IxsaVex.Charting.Designer.GSTrackBar();
			this.txtErrorBarXLineThickness = new System.Windows.Forms.TextBox();
			this.labelErrorBarXLineThickness = new System.Windows.Forms.Label();
			this.labelYAxisColor = new System.Windows.Forms.Label();
			this.pictureBoxAxisPieSelected = new SolvoTro.IxsaVex.Charting.Designer.GSVerticalTab();
			this.panelAnnotationAnnotation = new SolvoTro.IxsaVex.Charting.Designer.GSSubTabPanel();
			this.panelAnnotationText = new SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge();
			this.labelAnnotationText = new System.Windows.Forms.Label();
			this.pictureBoxAnnotations = new SolvoTro.IxsaVex.Charting.Designer.GSVerticalTab();
			this.pictureBoxAnnotationsBackground = new SolvoTro.IxsaVex.Charting.Designer.GSVerticalTab();
			this.pictureBoxAnnotationsBorder = new SolvoTro.IxsaVex.Charting.Designer.GSVerticalTab();
			this.pictureBoxAnnotationsTextFormat = new SolvoTro.IxsaVex.Charting.Designer.GSVerticalTab();
			this.panelAnnotationsBorder = new SolvoTro.IxsaVex.Charting.Designer.GSSubTabPanel();
			this.panelAnnotationsBackground = new SolvoTro.IxsaVex.Charting.Designer.GSSubTabPanel();
			this.panelAnnotationsTextFormat = new SolvoTro.IxsaVex.Charting.Designer.GSSubTabPanel();
			this.chkAnnotationAutoSizeText = new System.Windows.Forms.CheckBox();
			this.chkChartTitleVertical = new System.Windows.Forms.CheckBox();
			this.chkLeftTitleVertical = new System.Windows.Forms.CheckBox();
			this.chkBottomTitlevertical = new System.Windows.Forms.CheckBox();
			this.chk3DCage = new System.Windows.Forms.CheckBox();
			this.sliderIconWidth = new SolvoTro.IxsaVex.Charting.Designer.GSTrackBar();
			this.sliderIconHeight = new SolvoTro.IxsaVex.Charting.Designer.GSTrackBar();
			this.panelLegendIconWidthBack = new SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge();
			this.panelLegendIconHeightBack = new SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge();
			this.pictureBoxLegendTextFormat = new SolvoTro.IxsaVex.Charting.Designer.GSVerticalTab();
			this.panelLegendTextFormat = new SolvoTro.IxsaVex.Charting.Designer.GSSubTabPanel();
			this.pictureBoxXAxisTextFormat = new SolvoTro.IxsaVex.Charting.Designer.GSVerticalTab();
			this.pictureBoxYAxisTextFormat = new SolvoTro.IxsaVex.Charting.Designer.GSVerticalTab();
			this.pictureBoxZAxisTextFormat = new SolvoTro.IxsaVex.Charting.Designer.GSVerticalTab();
			this.panelXAxisTextFormat = new SolvoTro.IxsaVex.Charting.Designer.GSSubTabPanel();
			this.panelYAxisTextFormat = new SolvoTro.IxsaVex.Charting.Designer.GSSubTabPanel();
			this.panelZAxisTextFormat = new SolvoTro.IxsaVex.Charting.Designer.GSSubTabPanel();
			this.panelYAxisGridLineColor = new SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge();
			this.colorPickerYAxisGridLineColor = new ColorPicker();
			this.labelYAxisGridLineColorColor = new System.Windows.Forms.Label();
			this.panelXAxisGridLineColor = new SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge();
			this.colorPickerXAxisGridLineColor = new ColorPicker();
			this.labelXAxisGridLineColor = new System.Windows.Forms.Label();
			this.panelZAxisGridLineColor = new SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge();
			this.colorPickerZAxisGridLineColor = new ColorPicker();
			this.labelZAxisGridLineColor = new System.Windows.Forms.Label();
			this.panelCageOutlineColor = new SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge();
			this.colorPickerCageOutlineColor = new ColorPicker();
			this.labelCageOutlineColor = new System.Windows.Forms.Label();
			this.chkPieMarkerLabel = new System.Windows.Forms.CheckBox();
			this.panelAxisMargins = new SolvoTro.IxsaVex.Charting.Designer.GSSubTabPanel();
			this.panelAxisLeftMargin = new SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge();
			this.txtAxisLeftMargin = new System.Windows.Forms.TextBox();
			this.labelAxisLeftMargin = new System.Windows.Forms.Label();
			this.panelAxisRightMargin = new SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge();
			this.txtAxisRightMargin = new System.Windows.Forms.TextBox();
			this.labelAxisRightMargin = new System.Windows.Forms.Label();
			this.panelAxisTopMargin = new SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge();
			this.txtAxisTopMargin = new System.Windows.Forms.TextBox();
			this.labelAxisTopMargin = new System.Windows.Forms.Label();
			this.panelAxisBottomMargin = new SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge();
			this.txtAxisBottomMargin = new System.Windows.Forms.TextBox();
			this.labelAxisBottomMargin = new System.Windows.Forms.Label();
			this.pictureBoxAxisMargin = new SolvoTro.IxsaVex.Charting.Designer.GSVerticalTab();
			this.panelAxisRadarTextFormat = new SolvoTro.IxsaVex.Charting.Designer.GSSubTabPanel();
			this.pictureBoxAxisRadarTextFormat = new SolvoTro.IxsaVex.Charting.Designer.GSVerticalTab();
			this.panelAngularTextFormat = new SolvoTro.IxsaVex.Charting.Designer.GSSubTabPanel();
			this.panelRadialTextFormat = new SolvoTro.IxsaVex.Charting.Designer.GSSubTabPanel();
			this.pictureBoxAngularTextFormat = new SolvoTro.IxsaVex.Charting.Designer.GSVerticalTab();
			this.pictureBoxRadialTextFormat = new SolvoTro.IxsaVex.Charting.Designer.GSVerticalTab();
			this.panelMarkerOutlineThickness = new SolvoTro.IxsaVex.Charting.Designer.GSPanelLarge();
			this.panel3DTab = new SolvoTro.IxsaVex.Charting.Designer.GSSubTabPanel();
			this.panel3D = new System.Windows.Forms.Panel();
			this.panelGeneralTab = new SolvoTro.IxsaVex.Charting.Designer.GSSubTabPanel();
			this.panelGeneral = new System.Windows.Forms.Panel();
			this.pictureBoxPrint = new System.Windows.Forms.PictureBox();
			this.pictureBoxSaveImage = new System.Windows.Forms.PictureBox();
			this.cboChartType = new SolvoTro.IxsaVex.Charting.Designer.ChartTypeDropDown();
			this.backgroundAxisCtrl = new SolvoTro.IxsaVex.Designer.Wizard.BackgroundStyle();
			this.backgroundPageCtrl = new SolvoTro.IxsaVex.Designer.Wizard.BackgroundStyle();
			this.backgroundGridCtrl = new SolvoTro.IxsaVex.Designer.Wizard.BackgroundStyle();
			this.backgroundLegendCtrl = new SolvoTro.IxsaVex.Designer.Wizard.BackgroundStyle();
			this.backgroundTitleCtrl = new SolvoTro.IxsaVex.Designer.Wizard.BackgroundStyle();
			this.textFormatStyleChartTitle = new SolvoTro.IxsaVex.Designer.Wizard.TextFormatStyle();
			this.textFormatStyleBottomTitle = new SolvoTro.IxsaVex.Designer.Wizard.TextFormatStyle();
			this.textFormatStyleLeftTitle = new SolvoTro.IxsaVex.Designer.Wizard.TextFormatStyle();
			this.borderPageCtrl = new SolvoTro.IxsaVex.Designer.Wizard.WizardBorderStyle();
			this.borderGridCtrl = new SolvoTro.IxsaVex.Designer.Wizard.WizardBorderStyle();
			this.borderLegendCtrl = new SolvoTro.IxsaVex.Designer.Wizard.WizardBorderStyle();
			this.borderChartTitleCtrl = new SolvoTro.IxsaVex.Designer.Wizard.WizardBorderStyle();
			this.backgroundAnnotationsCtrl = new SolvoTro.IxsaVex.Designer.Wizard.BackgroundStyle();
			this.borderAnnotationsCtrl = new SolvoTro.IxsaVex.Designer.Wizard.WizardBorderStyle();
			this.textFormatAnnotationsCtrl = new SolvoTro.IxsaVex.Designer.Wizard.TextFormatStyle();
			this.textFormatLegendCtrl = new SolvoTro.IxsaVex.Designer.Wizard.TextFormatStyle();
			this.textFormatXAxisCtrl = new SolvoTro.IxsaVex.Designer.Wizard.TextFormatStyle();
			this.textFormatYAxisCtrl = new SolvoTro.IxsaVex.Designer.Wizard.TextFormatStyle();
			this.textFormatZAxisCtrl = new SolvoTro.IxsaVex.Designer.Wizard.TextFormatStyle();
			this.textFormatAxisPieCtrl = new SolvoTro.IxsaVex.Designer.Wizard.TextFormatStyle();
			this.textFormatAxisRadarCtrl = new SolvoTro.IxsaVex.Designer.Wizard.TextFormatStyle();
			this.textFormatAxisRadialCtrl = new SolvoTro.IxsaVex.Designer.Wizard.TextFormatStyle();
			this.textFormatAxisAngularCtrl = new SolvoTro.IxsaVex.Designer.Wizard.TextFormatStyle();
			this.panelBody.SuspendLayout();
			this.panelAxisPolar.SuspendLayout();
			this.panelAxisPolarRadial.SuspendLayout();
			this.panelAxisPolarRadialMajorTickInterval.SuspendLayout();
			this.panelAxisPolarRadialAxisPosition.SuspendLayout();
			this.panelAxisPolarRadialMinorTickCount.SuspendLayout();
			this.panelAxisPolarAngular.SuspendLayout();
			this.panelAxisPolarAngularMajorTickCount.SuspendLayout();
			this.panelAxisPolarAngularAxisPosition.SuspendLayout();
			this.panelAxisPolarAngularMinorTickCount.SuspendLayout();
			this.panelAxisRadar.SuspendLayout();
			this.panelAxisRadarInner.SuspendLayout();
			this.panelAxisRadarMajorTickInterval.SuspendLayout();
			this.panelAxisRadarMajorTickCount.SuspendLayout();
			this.panelAxisRadarRotationDirection.SuspendLayout();
			this.panelAxisPie.SuspendLayout();
			this.panelPieAxisSub.SuspendLayout();
			this.panelPieAxis3DThickness.SuspendLayout();
			this.panelPieAxis3DRotation.SuspendLayout();
			this.panelPieAxisLabelLocation.SuspendLayout();
			this.panelPieAxisDirection.SuspendLayout();
			this.panelPieAxisStartPosition.SuspendLayout();
			this.panelAxis.SuspendLayout();
			this.panelXAxis.SuspendLayout();
			this.panelXAxisGridLineColor.SuspendLayout();
			this.groupBoxXAxisMode.SuspendLayout();
			this.panelXAxisColor.SuspendLayout();
			this.gbXMajorTick.SuspendLayout();
			this.panelXAxisMinorTickCount.SuspendLayout();
			this.panelZAxis.SuspendLayout();
			this.panelZAxisGridLineColor.SuspendLayout();
			this.panelZAxisColor.SuspendLayout();
			this.gbZMajorTicks.SuspendLayout();
			this.panelZAxisTickCount.SuspendLayout();
			this.panelYAxis.SuspendLayout();
			this.panelYAxisGridLineColor.SuspendLayout();
			this.panelYAxisColor.SuspendLayout();
			this.gbYMajorTicks.SuspendLayout();
			this.panelYAxisTickCount.SuspendLayout();
			this.panelAxisClipping.SuspendLayout();
			this.panelAxisMargins.SuspendLayout();
			this.panelAxisBottomMargin.SuspendLayout();
			this.panelAxisTopMargin.SuspendLayout();
			this.panelAxisRightMargin.SuspendLayout();
			this.panelAxisLeftMargin.SuspendLayout();
			this.panelTitles.SuspendLayout();
			this.panelTitlesChartTitle.SuspendLayout();
			this.panelChartTitleBack.SuspendLayout();
			this.panelTitlesLeftTitle.SuspendLayout();
			this.panelLeftTitleBack.SuspendLayout();
			this.panelTitlesBottomTitle.SuspendLayout();
			this.panelBottomTitleBack.SuspendLayout();
			this.panelBackgroundTab.SuspendLayout();
			this.panelAnnotations.SuspendLayout();
			this.panelAnnotationAnnotation.SuspendLayout();
			this.panelAnnotationText.SuspendLayout();
			this.panelMarkers.SuspendLayout();
			this.panelMarkerDataSeries.SuspendLayout();
			this.panelMarkerColorList.SuspendLayout();
			this.panelMarkersSymbol.SuspendLayout();
			this.panelMarkerSymbolSize.SuspendLayout();
			this.panelMarkersMarker.SuspendLayout();
			this.panelMarkerLinethickness.SuspendLayout();
			this.panelMarkerOutlineThickness.SuspendLayout();
			this.panelTitlesTab.SuspendLayout();
			this.panelLegends.SuspendLayout();
			this.panelLegendsLegend.SuspendLayout();
			this.panelLegendIconHeightBack.SuspendLayout();
			this.panelLegendIconWidthBack.SuspendLayout();
			this.panelLegendsIconAlignmentBack.SuspendLayout();
			this.panelLegendsNoOfColumnsBack.SuspendLayout();
			this.panelLegendsIconsTypeBack.SuspendLayout();
			this.panelGeneral.SuspendLayout();
			this.panelGeneralTab.SuspendLayout();
			this.panelTemplates.SuspendLayout();
			this.panelGenChartType.SuspendLayout();
			this.panelGenChartTitle.SuspendLayout();
			this.panelGenLeftTitle.SuspendLayout();
			this.panelGenBottomTitle.SuspendLayout();
			this.panelGenLegend.SuspendLayout();
			this.panelGenColor.SuspendLayout();
			this.panelGenQuickLayout.SuspendLayout();
			this.panelBackground.SuspendLayout();
			this.panelBackgroundAxisBackground.SuspendLayout();
			this.panelStatisticsTab.SuspendLayout();
			this.panel3D.SuspendLayout();
			this.panel3DTab.SuspendLayout();
			this.panelCageOutlineColor.SuspendLayout();
			this.panelXAxisRotationBack.SuspendLayout();
			this.panelYAxisRotationBack.SuspendLayout();
			this.panelZAxisRotationBack.SuspendLayout();
			this.panelProjectionTypeBack.SuspendLayout();
			this.panelWallThicknessBack.SuspendLayout();
			this.panelStatistics.SuspendLayout();
			this.panelStatisticsMovingAverageTrend.SuspendLayout();
			this.panelMATSeriesBack.SuspendLayout();
			this.panelMATLineColorBack.SuspendLayout();
			this.panelMATLineDashStyle.SuspendLayout();
			this.panelMATLineThicknessBack.SuspendLayout();
			this.panelMATTransparencyBack.SuspendLayout();
			this.panelMATPointToAvg.SuspendLayout();
			this.panelStatisticsStandardDeviation.SuspendLayout();
			this.panelStandardDeviationSeriesBack.SuspendLayout();
			this.panelStandardDeviationLineColorBack.SuspendLayout();
			this.panelStandardDeviationLineDashStyleBack.SuspendLayout();
			this.panelStandardDeviationLinethicknessBack.SuspendLayout();
			this.panelStandardDeviationTransparencyBack.SuspendLayout();
			this.panelStandardDeviationNoOfDeviationBack.SuspendLayout();
			this.panelStatisticsTrendMean.SuspendLayout();
			this.panelTrendMeanSeries.SuspendLayout();
			this.panelTrendMeanLineColor.SuspendLayout();
			this.panelTrendMeanLineDashStyle.SuspendLayout();
			this.panelTrendMeanLineThickness.SuspendLayout();
			this.panelTrendMeanTransparency.SuspendLayout();
			this.panelStatisticsErrorBarX.SuspendLayout();
			this.panelErrorBarXLineColor.SuspendLayout();
			this.panelErrorBarXLineDashStyle.SuspendLayout();
			this.panelErrorBarXLineThickness.SuspendLayout();
			this.panelErrorBarXTypeBack.SuspendLayout();
			this.panelErrorBarXFixedValueBack.SuspendLayout();
			this.panelErrorBarXStandardDeviationBack.SuspendLayout();
			this.panelErrorBarXPercentageBack.SuspendLayout();
			this.panelStatisticsErrorBarY.SuspendLayout();
			this.panelErrorBarYLineColor.SuspendLayout();
			this.panelErrorBarYLineDashStyle.SuspendLayout();
			this.panelErrorBarYLineThickness.SuspendLayout();
			this.panelErrorBarTypeYBack.SuspendLayout();
			this.panelErrorBarYfixedValue.SuspendLayout();
			this.panelErrorBarYStandardDeviation.SuspendLayout();
			this.panelErrorBarYPercentage.SuspendLayout();
			this.panelStatisticsMinMax.SuspendLayout();
			this.panelMinMaxSeriesBack.SuspendLayout();
			this.panelMinMaxLineColorBack.SuspendLayout();
			this.panelMinMaxLineDashStyleBack.SuspendLayout();
			this.panelMinMaxLineThicknessBack.SuspendLayout();
			this.panelMinMaxTransparencyBack.SuspendLayout();
			this.panelTab.SuspendLayout();
			this.panelBottom.SuspendLayout();
			this.panelButtonArea.SuspendLayout();
			this.SuspendLayout();
			// 
			// panelBody
			// 
			this.panelBody.Controls.Add(this.panelAxisPolar);
			this.panelBody.Controls.Add(this.panelAxisRadar);
			this.panelBody.Controls.Add(this.panelAxisPie);
			this.panelBody.Controls.Add(this.panelAxis);
			this.panelBody.Controls.Add(this.panelTitles);
			this.panelBody.Controls.Add(this.panelBackgroundTab);
			this.panelBody.Controls.Add(this.panelAnnotations);
			this.panelBody.Controls.Add(this.panelMarkers);
			this.panelBody.Controls.Add(this.panelTitlesTab);
			this.panelBody.Controls.Add(this.panelLegends);
			this.panelBody.Controls.Add(this.panelGeneral);
			this.panelBody.Controls.Add(this.panelBackground);
			this.panelBody.Controls.Add(this.panelStatisticsTab);
			this.panelBody.Controls.Add(this.panel3D);
			this.panelBody.Controls.Add(this.panelStatistics);
			this.panelBody.Controls.Add(this.panelChart);
			this.panelBody.Name = "panelBody";
			this.panelBody.Location = new System.Drawing.Point(0, 64);
			this.panelBody.Size = new System.Drawing.Size(1010, 500);
			this.panelBody.Dock = System.Windows.Forms.DockStyle.Fill;
			// 
			// panelAxisPolar
			// 
			this.panelAxisPolar.Controls.Add(this.pictureBoxRadialTextFormat);
			this.panelAxisPolar.Controls.Add(this.pictureBoxAngularTextFormat);
			this.panelAxisPolar.Controls.Add(this.panelRadialTextFormat);
			this.panelAxisPolar.Controls.Add(this.panelAngularTextFormat);
			this.panelAxisPolar.Controls.Add(this.pictureBoxAxisPolarRadial);
			this.panelAxisPolar.Controls.Add(this.pictureBoxAxisPolarAngular);
			this.panelAxisPolar.Controls.Add(this.panelAxisPolarRadial);
			this.panelAxisPolar.Controls.Add(this.panelAxisPolarAngular);
			this.panelAxisPolar.Name = "panelAxisPolar";
			this.panelAxisPolar.Location = new System.Drawing.Point(56, 10);
			this.panelAxisPolar.Size = new System.Drawing.Size(340, 480);
			// 
			// pictureBoxRadialTextFormat
			// 
			this.pictureBoxRadialTextFormat.Name = "pictureBoxRadialTextFormat";
			this.pictureBoxRadialTextFormat.Location = new System.Drawing.Point(0, 4);
			this.pictureBoxRadialTextFormat.Size = new System.Drawing.Size(24, 96);
			this.pictureBoxRadialTextFormat.VerticalText = "Radial Text Format";
			this.pictureBoxRadialTextFormat.Click += new System.EventHandler(this.pictureBoxRadialTextFormat_Click);
			// 
			// pictureBoxAngularTextFormat
			// 
			this.pictureBoxAngularTextFormat.Name = "pictureBoxAngularTextFormat";
			this.pictureBoxAngularTextFormat.Location = new System.Drawing.Point(24, 4);
			this.pictureBoxAngularTextFormat.Size = new System.Drawing.Size(24, 96);
			this.pictureBoxAngularTextFormat.VerticalText = "Angular Text Format";
			this.pictureBoxAngularTextFormat.Click += new System.EventHandler(this.pictureBoxAngularTextFormat_Click);
			// 
			// panelRadialTextFormat
			// 
			this.panelRadialTextFormat.Name = "panelRadialTextFormat";
			this.panelRadialTextFormat.Location = new System.Drawing.Point(49, 0);
			this.panelRadialTextFormat.Size = new System.Drawing.Size(291, 480);
			// 
			// panelAngularTextFormat
			// 
			this.panelAngularTextFormat.Name = "panelAngularTextFormat";
			this.panelAngularTextFormat.Location = new System.Drawing.Point(49, 0);
			this.panelAngularTextFormat.Size = new System.Drawing.Size(291, 480);
			// 
			// pictureBoxAxisPolarRadial
			// 
			this.pictureBoxAxisPolarRadial.Name = "pictureBoxAxisPolarRadial";
			this.pictureBoxAxisPolarRadial.Location = new System.Drawing.Point(0, 104);
			this.pictureBoxAxisPolarRadial.Size = new System.Drawing.Size(24, 96);
			this.pictureBoxAxisPolarRadial.VerticalText = "Axis Polar Radial";
			this.pictureBoxAxisPolarRadial.Click += new System.EventHandler(this.pictureBoxAxisPolarRadial_Click);
			// 
			// pictureBoxAxisPolarAngular
			// 
			this.pictureBoxAxisPolarAngular.Name = "pictureBoxAxisPolarAngular";
			this.pictureBoxAxisPolarAngular.Location = new System.Drawing.Point(24, 104);
			this.pictureBoxAxisPolarAngular.Size = new System.Drawing.Size(24, 96);
			this.pictureBoxAxisPolarAngular.VerticalText = "Axis Polar Angular";
			this.pictureBoxAxisPolarAngular.Click += new System.EventHandler(this.pictureBoxAxisPolarAngular_Click);
			// 
			// panelAxisPolarRadial
			// 
			this.panelAxisPolarRadial.Controls.Add(this.panelAxisPolarRadialMajorTickInterval);
			this.panelAxisPolarRadial.Controls.Add(this.panelAxisPolarRadialAxisPosition);
			this.panelAxisPolarRadial.Controls.Add(this.panelAxisPolarRadialMinorTickCount);
			this.panelAxisPolarRadial.Name = "panelAxisPolarRadial";
			this.panelAxisPolarRadial.Location = new System.Drawing.Point(49, 0);
			this.panelAxisPolarRadial.Size = new System.Drawing.Size(291, 480);
			// 
			// panelAxisPolarRadialMajorTickInterval
			// 
			this.panelAxisPolarRadialMajorTickInterval.Controls.Add(this.txtAxisPolarRadialMajorTickInterval);
			this.panelAxisPolarRadialMajorTickInterval.Controls.Add(this.labelAxisPolarRadialMajorTickInterval);
			this.panelAxisPolarRadialMajorTickInterval.Name = "panelAxisPolarRadialMajorTickInterval";
			this.panelAxisPolarRadialMajorTickInterval.Location = new System.Drawing.Point(6, 8);
			this.panelAxisPolarRadialMajorTickInterval.Size = new System.Drawing.Size(277, 30);
			// 
			// txtAxisPolarRadialMajorTickInterval
			// 
			this.txtAxisPolarRadialMajorTickInterval.Name = "txtAxisPolarRadialMajorTickInterval";
			this.txtAxisPolarRadialMajorTickInterval.Location = new System.Drawing.Point(126, 4);
			this.txtAxisPolarRadialMajorTickInterval.Size = new System.Drawing.Size(150, 22);
			this.txtAxisPolarRadialMajorTickInterval.Leave += new System.EventHandler(this.txtAxisPolarRadialMajorTickInterval_Leave);
			// 
			// labelAxisPolarRadialMajorTickInterval
			// 
			this.labelAxisPolarRadialMajorTickInterval.Name = "labelAxisPolarRadialMajorTickInterval";
			this.labelAxisPolarRadialMajorTickInterval.Location = new System.Drawing.Point(4, 7);
			this.labelAxisPolarRadialMajorTickInterval.Size = new System.Drawing.Size(118, 18);
			this.labelAxisPolarRadialMajorTickInterval.Text = "Major Tick Interval";
			// 
			// panelAxisPolarRadialAxisPosition
			// 
			this.panelAxisPolarRadialAxisPosition.Controls.Add(this.cboAxisPolarRadialAxisPosition);
			this.panelAxisPolarRadialAxisPosition.Controls.Add(this.labelAxisPolarRadialAxisPosition);
			this.panelAxisPolarRadialAxisPosition.Name = "panelAxisPolarRadialAxisPosition";
			this.panelAxisPolarRadialAxisPosition.Location = new System.Drawing.Point(6, 44);
			this.panelAxisPolarRadialAxisPosition.Size = new System.Drawing.Size(277, 30);
			// 
			// cboAxisPolarRadialAxisPosition
			// 
			this.cboAxisPolarRadialAxisPosition.Name = "cboAxisPolarRadialAxisPosition";
			this.cboAxisPolarRadialAxisPosition.Location = new System.Drawing.Point(126, 4);
			this.cboAxisPolarRadialAxisPosition.Size = new System.Drawing.Size(150, 22);
			this.cboAxisPolarRadialAxisPosition.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cboAxisPolarRadialAxisPosition.SelectedIndexChanged += new System.EventHandler(this.cboAxisPolarRadialAxisPosition_SelectedIndexChanged);
			// 
			// labelAxisPolarRadialAxisPosition
			// 
			this.labelAxisPolarRadialAxisPosition.Name = "labelAxisPolarRadialAxisPosition";
			this.labelAxisPolarRadialAxisPosition.Location = new System.Drawing.Point(4, 7);
			this.labelAxisPolarRadialAxisPosition.Size = new System.Drawing.Size(118, 18);
			this.labelAxisPolarRadialAxisPosition.Text = "Position";
			// 
			// panelAxisPolarRadialMinorTickCount
			// 
			this.panelAxisPolarRadialMinorTickCount.Controls.Add(this.txtAxisPolarRadialMinorTickCount);
			this.panelAxisPolarRadialMinorTickCount.Controls.Add(this.labelAxisPolarRadialMinorTickCount);
			this.panelAxisPolarRadialMinorTickCount.Name = "panelAxisPolarRadialMinorTickCount";
			this.panelAxisPolarRadialMinorTickCount.Location = new System.Drawing.Point(6, 80);
			this.panelAxisPolarRadialMinorTickCount.Size = new System.Drawing.Size(277, 30);
			// 
			// txtAxisPolarRadialMinorTickCount
			// 
			this.txtAxisPolarRadialMinorTickCount.Name = "txtAxisPolarRadialMinorTickCount";
			this.txtAxisPolarRadialMinorTickCount.Location = new System.Drawing.Point(126, 4);
			this.txtAxisPolarRadialMinorTickCount.Size = new System.Drawing.Size(150, 22);
			this.txtAxisPolarRadialMinorTickCount.Leave += new System.EventHandler(this.txtAxisPolarRadialMinorTickCount_Leave);
			// 
			// labelAxisPolarRadialMinorTickCount
			// 
			this.labelAxisPolarRadialMinorTickCount.Name = "labelAxisPolarRadialMinorTickCount";
			this.labelAxisPolarRadialMinorTickCount.Location = new System.Drawing.Point(4, 7);
			this.labelAxisPolarRadialMinorTickCount.Size = new System.Drawing.Size(118, 18);
			this.labelAxisPolarRadialMinorTickCount.Text = "Minor Tick Count";
			// 
			// panelAxisPolarAngular
			// 
			this.panelAxisPolarAngular.Controls.Add(this.panelAxisPolarAngularMajorTickCount);
			this.panelAxisPolarAngular.Controls.Add(this.panelAxisPolarAngularAxisPosition);
			this.panelAxisPolarAngular.Controls.Add(this.panelAxisPolarAngularMinorTickCount);
			this.panelAxisPolarAngular.Name = "panelAxisPolarAngular";
			this.panelAxisPolarAngular.Location = new System.Drawing.Point(49, 0);
			this.panelAxisPolarAngular.Size = new System.Drawing.Size(291, 480);
			// 
			// panelAxisPolarAngularMajorTickCount
			// 
			this.panelAxisPolarAngularMajorTickCount.Controls.Add(this.txtAxisPolarAngularMajorTickCount);
			this.panelAxisPolarAngularMajorTickCount.Controls.Add(this.labelAxisPolarAngularMajorTickCount);
			this.panelAxisPolarAngularMajorTickCount.Name = "panelAxisPolarAngularMajorTickCount";
			this.panelAxisPolarAngularMajorTickCount.Location = new System.Drawing.Point(6, 8);
			this.panelAxisPolarAngularMajorTickCount.Size = new System.Drawing.Size(277, 30);
			// 
			// txtAxisPolarAngularMajorTickCount
			// 
			this.txtAxisPolarAngularMajorTickCount.Name = "txtAxisPolarAngularMajorTickCount";
			this.txtAxisPolarAngularMajorTickCount.Location = new System.Drawing.Point(126, 4);
			this.txtAxisPolarAngularMajorTickCount.Size = new System.Drawing.Size(150, 22);
			this.txtAxisPolarAngularMajorTickCount.Leave += new System.EventHandler(this.txtAxisPolarAngularMajorTickCount_Leave);
			// 
			// labelAxisPolarAngularMajorTickCount
			// 
			this.labelAxisPolarAngularMajorTickCount.Name = "labelAxisPolarAngularMajorTickCount";
			this.labelAxisPolarAngularMajorTickCount.Location = new System.Drawing.Point(4, 7);
			this.labelAxisPolarAngularMajorTickCount.Size = new System.Drawing.Size(118, 18);
			this.labelAxisPolarAngularMajorTickCount.Text = "Major Tick Count";
			// 
			// panelAxisPolarAngularAxisPosition
			// 
			this.panelAxisPolarAngularAxisPosition.Controls.Add(this.cboAxisPolarAngularStartPosition);
			this.panelAxisPolarAngularAxisPosition.Controls.Add(this.labelAxisPolarAngularStartPosition);
			this.panelAxisPolarAngularAxisPosition.Name = "panelAxisPolarAngularAxisPosition";
			this.panelAxisPolarAngularAxisPosition.Location = new System.Drawing.Point(6, 44);
			this.panelAxisPolarAngularAxisPosition.Size = new System.Drawing.Size(277, 30);
			// 
			// cboAxisPolarAngularStartPosition
			// 
			this.cboAxisPolarAngularStartPosition.Name = "cboAxisPolarAngularStartPosition";
			this.cboAxisPolarAngularStartPosition.Location = new System.Drawing.Point(126, 4);
			this.cboAxisPolarAngularStartPosition.Size = new System.Drawing.Size(150, 22);
			this.cboAxisPolarAngularStartPosition.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cboAxisPolarAngularStartPosition.SelectedIndexChanged += new System.EventHandler(this.cboAxisPolarAngularStartPosition_SelectedIndexChanged);
			// 
			// labelAxisPolarAngularStartPosition
			// 
			this.labelAxisPolarAngularStartPosition.Name = "labelAxisPolarAngularStartPosition";
			this.labelAxisPolarAngularStartPosition.Location = new System.Drawing.Point(4, 7);
			this.labelAxisPolarAngularStartPosition.Size = new System.Drawing.Size(118, 18);
			this.labelAxisPolarAngularStartPosition.Text = "Start Position";
			// 
			// panelAxisPolarAngularMinorTickCount
			// 
			this.panelAxisPolarAngularMinorTickCount.Controls.Add(this.txtAxisPolarAngularMinorTickCount);
			this.panelAxisPolarAngularMinorTickCount.Controls.Add(this.labelAxisPolarAngularMinorTickCount);
			this.panelAxisPolarAngularMinorTickCount.Name = "panelAxisPolarAngularMinorTickCount";
			this.panelAxisPolarAngularMinorTickCount.Location = new System.Drawing.Point(6, 80);
			this.panelAxisPolarAngularMinorTickCount.Size = new System.Drawing.Size(277, 30);
			// 
			// txtAxisPolarAngularMinorTickCount
			// 
			this.txtAxisPolarAngularMinorTickCount.Name = "txtAxisPolarAngularMinorTickCount";
			this.txtAxisPolarAngularMinorTickCount.Location = new System.Drawing.Point(126, 4);
			this.txtAxisPolarAngularMinorTickCount.Size = new System.Drawing.Size(150, 22);
			this.txtAxisPolarAngularMinorTickCount.Leave += new System.EventHandler(this.txtAxisPolarAngularMinorTickCount_Leave);
			// 
			// labelAxisPolarAngularMinorTickCount
			// 
			this.labelAxisPolarAngularMinorTickCount.Name = "labelAxisPolarAngularMinorTickCount";
			this.labelAxisPolarAngularMinorTickCount.Location = new System.Drawing.Point(4, 7);
			this.labelAxisPolarAngularMinorTickCount.Size = new System.Drawing.Size(118, 18);
			this.labelAxisPolarAngularMinorTickCount.Text = "Minor Tick Count";
			// 
			// panelAxisRadar
			// 
			this.panelAxisRadar.Controls.Add(this.pictureBoxAxisRadarTextFormat);
			this.panelAxisRadar.Controls.Add(this.panelAxisRadarTextFormat);
			this.panelAxisRadar.Controls.Add(this.pictureBoxAxisRadar);
			this.panelAxisRadar.Controls.Add(this.panelAxisRadarInner);
			this.panelAxisRadar.Name = "panelAxisRadar";
			this.panelAxisRadar.Location = new System.Drawing.Point(56, 10);
			this.panelAxisRadar.Size = new System.Drawing.Size(340, 480);
			// 
			// pictureBoxAxisRadarTextFormat
			// 
			this.pictureBoxAxisRadarTextFormat.Name = "pictureBoxAxisRadarTextFormat";
			this.pictureBoxAxisRadarTextFormat.Location = new System.Drawing.Point(0, 4);
			this.pictureBoxAxisRadarTextFormat.Size = new System.Drawing.Size(24, 96);
			this.pictureBoxAxisRadarTextFormat.VerticalText = "Axis Radar Text Format";
			this.pictureBoxAxisRadarTextFormat.Click += new System.EventHandler(this.pictureBoxAxisRadarTextFormat_Click);
			// 
			// panelAxisRadarTextFormat
			// 
			this.panelAxisRadarTextFormat.Name = "panelAxisRadarTextFormat";
			this.panelAxisRadarTextFormat.Location = new System.Drawing.Point(49, 0);
			this.panelAxisRadarTextFormat.Size = new System.Drawing.Size(291, 480);
			// 
			// pictureBoxAxisRadar
			// 
			this.pictureBoxAxisRadar.Name = "pictureBoxAxisRadar";
			this.pictureBoxAxisRadar.Location = new System.Drawing.Point(24, 4);
			this.pictureBoxAxisRadar.Size = new System.Drawing.Size(24, 96);
			this.pictureBoxAxisRadar.VerticalText = "Axis Radar";
			this.pictureBoxAxisRadar.Click += new System.EventHandler(this.pictureBoxAxisRadar_Click);
			// 
			// panelAxisRadarInner
			// 
			this.panelAxisRadarInner.Controls.Add(this.chkAxisRadarReverseValues);
			this.panelAxisRadarInner.Controls.Add(this.panelAxisRadarMajorTickInterval);
			this.panelAxisRadarInner.Controls.Add(this.panelAxisRadarMajorTickCount);
			this.panelAxisRadarInner.Controls.Add(this.panelAxisRadarRotationDirection);
			this.panelAxisRadarInner.Name = "panelAxisRadarInner";
			this.panelAxisRadarInner.Location = new System.Drawing.Point(49, 0);
			this.panelAxisRadarInner.Size = new System.Drawing.Size(291, 480);
			// 
			// chkAxisRadarReverseValues
			// 
			this.chkAxisRadarReverseValues.Name = "chkAxisRadarReverseValues";
			this.chkAxisRadarReverseValues.Location = new System.Drawing.Point(6, 8);
			this.chkAxisRadarReverseValues.Size = new System.Drawing.Size(277, 22);
			this.chkAxisRadarReverseValues.Text = "Axis Radar Reverse Values";
			this.chkAxisRadarReverseValues.CheckStateChanged += new System.EventHandler(this.chkAxisRadarReverseValues_CheckStateChanged);
			// 
			// panelAxisRadarMajorTickInterval
			// 
			this.panelAxisRadarMajorTickInterval.Controls.Add(this.txtAxisRadarMajorTickInterval);
			this.panelAxisRadarMajorTickInterval.Controls.Add(this.labelAxisRadarMajorTickInterval);
			this.panelAxisRadarMajorTickInterval.Name = "panelAxisRadarMajorTickInterval";
			this.panelAxisRadarMajorTickInterval.Location = new System.Drawing.Point(6, 36);
			this.panelAxisRadarMajorTickInterval.Size = new System.Drawing.Size(277, 30);
			// 
			// txtAxisRadarMajorTickInterval
			// 
			this.txtAxisRadarMajorTickInterval.Name = "txtAxisRadarMajorTickInterval";
			this.txtAxisRadarMajorTickInterval.Location = new System.Drawing.Point(126, 4);
			this.txtAxisRadarMajorTickInterval.Size = new System.Drawing.Size(150, 22);
			this.txtAxisRadarMajorTickInterval.Leave += new System.EventHandler(this.txtAxisRadarMajorTickInterval_Leave);
			// 
			// labelAxisRadarMajorTickInterval
			// 
			this.labelAxisRadarMajorTickInterval.Name = "labelAxisRadarMajorTickInterval";
			this.labelAxisRadarMajorTickInterval.Location = new System.Drawing.Point(4, 7);
			this.labelAxisRadarMajorTickInterval.Size = new System.Drawing.Size(118, 18);
			this.labelAxisRadarMajorTickInterval.Text = "Major Tick Interval";
			// 
			// panelAxisRadarMajorTickCount
			// 
			this.panelAxisRadarMajorTickCount.Controls.Add(this.txtAxisRadarMajorTickCount);
			this.panelAxisRadarMajorTickCount.Controls.Add(this.labelAxisRadarMajorTickCount);
			this.panelAxisRadarMajorTickCount.Name = "panelAxisRadarMajorTickCount";
			this.panelAxisRadarMajorTickCount.Location = new System.Drawing.Point(6, 72);
			this.panelAxisRadarMajorTickCount.Size = new System.Drawing.Size(277, 30);
			// 
			// txtAxisRadarMajorTickCount
			// 
			this.txtAxisRadarMajorTickCount.Name = "txtAxisRadarMajorTickCount";
			this.txtAxisRadarMajorTickCount.Location = new System.Drawing.Point(126, 4);
			this.txtAxisRadarMajorTickCount.Size = new System.Drawing.Size(150, 22);
			this.txtAxisRadarMajorTickCount.Leave += new System.EventHandler(this.txtAxisRadarMajorTickCount_Leave);
			// 
			// labelAxisRadarMajorTickCount
			// 
			this.labelAxisRadarMajorTickCount.Name = "labelAxisRadarMajorTickCount";
			this.labelAxisRadarMajorTickCount.Location = new System.Drawing.Point(4, 7);
			this.labelAxisRadarMajorTickCount.Size = new System.Drawing.Size(118, 18);
			this.labelAxisRadarMajorTickCount.Text = "Major Tick Count";
			// 
			// panelAxisRadarRotationDirection
			// 
			this.panelAxisRadarRotationDirection.Controls.Add(this.cboAxisRadarRotationDirection);
			this.panelAxisRadarRotationDirection.Controls.Add(this.labelAxisRadarRotationDirection);
			this.panelAxisRadarRotationDirection.Name = "panelAxisRadarRotationDirection";
			this.panelAxisRadarRotationDirection.Location = new System.Drawing.Point(6, 108);
			this.panelAxisRadarRotationDirection.Size = new System.Drawing.Size(277, 30);
			// 
			// cboAxisRadarRotationDirection
			// 
			this.cboAxisRadarRotationDirection.Name = "cboAxisRadarRotationDirection";
			this.cboAxisRadarRotationDirection.Location = new System.Drawing.Point(126, 4);
			this.cboAxisRadarRotationDirection.Size = new System.Drawing.Size(150, 22);
			this.cboAxisRadarRotationDirection.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cboAxisRadarRotationDirection.SelectedIndexChanged += new System.EventHandler(this.cboAxisRadarRotationDirection_SelectedIndexChanged);
			// 
			// labelAxisRadarRotationDirection
			// 
			this.labelAxisRadarRotationDirection.Name = "labelAxisRadarRotationDirection";
			this.labelAxisRadarRotationDirection.Location = new System.Drawing.Point(4, 7);
			this.labelAxisRadarRotationDirection.Size = new System.Drawing.Size(118, 18);
			this.labelAxisRadarRotationDirection.Text = "Rotation Direction";
			// 
			// panelAxisPie
			// 
			this.panelAxisPie.Controls.Add(this.pictureBoxAxisPieSelected);
			this.panelAxisPie.Controls.Add(this.panelPieAxisSub);
			this.panelAxisPie.Name = "panelAxisPie";
			this.panelAxisPie.Location = new System.Drawing.Point(56, 10);
			this.panelAxisPie.Size = new System.Drawing.Size(340, 480);
			// 
			// pictureBoxAxisPieSelected
			// 
			this.pictureBoxAxisPieSelected.Name = "pictureBoxAxisPieSelected";
			this.pictureBoxAxisPieSelected.Location = new System.Drawing.Point(0, 4);
			this.pictureBoxAxisPieSelected.Size = new System.Drawing.Size(24, 96);
			this.pictureBoxAxisPieSelected.VerticalText = "Axis Pie";
			this.pictureBoxAxisPieSelected.Click += new System.EventHandler(this.pictureBoxAxisPieSelected_Click);
			// 
			// panelPieAxisSub
			// 
			this.panelPieAxisSub.Controls.Add(this.chkPieMarkerLabel);
			this.panelPieAxisSub.Controls.Add(this.panelPieAxis3DThickness);
			this.panelPieAxisSub.Controls.Add(this.panelPieAxis3DRotation);
			this.panelPieAxisSub.Controls.Add(this.panelPieAxisLabelLocation);
			this.panelPieAxisSub.Controls.Add(this.panelPieAxisDirection);
			this.panelPieAxisSub.Controls.Add(this.panelPieAxisStartPosition);
			this.panelPieAxisSub.Name = "panelPieAxisSub";
			this.panelPieAxisSub.Location = new System.Drawing.Point(49, 0);
			this.panelPieAxisSub.Size = new System.Drawing.Size(291, 480);
			// 
			// chkPieMarkerLabel
			// 
			this.chkPieMarkerLabel.Name = "chkPieMarkerLabel";
			this.chkPieMarkerLabel.Location = new System.Drawing.Point(6, 8);
			this.chkPieMarkerLabel.Size = new System.Drawing.Size(277, 22);
			this.chkPieMarkerLabel.Text = "Pie Marker Label";
			this.chkPieMarkerLabel.CheckStateChanged += new System.EventHandler(this.chkPieMarkerLabel_CheckStateChanged);
			// 
			// panelPieAxis3DThickness
			// 
			this.panelPieAxis3DThickness.Controls.Add(this.txtPieAxis3DThickness);
			this.panelPieAxis3DThickness.Controls.Add(this.sliderPieAxis3DThickness);
			this.panelPieAxis3DThickness.Controls.Add(this.labelPieAxis3DThickness);
			this.panelPieAxis3DThickness.Name = "panelPieAxis3DThickness";
			this.panelPieAxis3DThickness.Location = new System.Drawing.Point(6, 36);
			this.panelPieAxis3DThickness.Size = new System.Drawing.Size(277, 30);
			// 
			// txtPieAxis3DThickness
			// 
			this.txtPieAxis3DThickness.Name = "txtPieAxis3DThickness";
			this.txtPieAxis3DThickness.Location = new System.Drawing.Point(126, 4);
			this.txtPieAxis3DThickness.Size = new System.Drawing.Size(40, 22);
			this.txtPieAxis3DThickness.Leave += new System.EventHandler(this.txtPieAxis3DThickness_Leave);
			// 
			// sliderPieAxis3DThickness
			// 
			this.sliderPieAxis3DThickness.Name = "sliderPieAxis3DThickness";
			this.sliderPieAxis3DThickness.Location = new System.Drawing.Point(170, 2);
			this.sliderPieAxis3DThickness.Size = new System.Drawing.Size(90, 26);
			this.sliderPieAxis3DThickness.Minimum = 1;
			this.sliderPieAxis3DThickness.Maximum = 10;
			this.sliderPieAxis3DThickness.TickStyle = System.Windows.Forms.TickStyle.None;
			this.sliderPieAxis3DThickness.AutoSize = false;
			this.sliderPieAxis3DThickness.Scroll += new System.EventHandler(this.sliderPieAxis3DThickness_Scroll);
			// 
			// labelPieAxis3DThickness
			// 
			this.labelPieAxis3DThickness.Name = "labelPieAxis3DThickness";
			this.labelPieAxis3DThickness.Location = new System.Drawing.Point(4, 7);
			this.labelPieAxis3DThickness.Size = new System.Drawing.Size(118, 18);
			this.labelPieAxis3DThickness.Text = "3D Thickness";
			// 
			// panelPieAxis3DRotation
			// 
			this.panelPieAxis3DRotation.Controls.Add(this.txtPieAxis3DRotation);
			this.panelPieAxis3DRotation.Controls.Add(this.sliderPieAxis3DRotation);
			this.panelPieAxis3DRotation.Controls.Add(this.labelPieAxis3DRotation);
			this.panelPieAxis3DRotation.Name = "panelPieAxis3DRotation";
			this.panelPieAxis3DRotation.Location = new System.Drawing.Point(6, 72);
			this.panelPieAxis3DRotation.Size = new System.Drawing.Size(277, 30);
			// 
			// txtPieAxis3DRotation
			// 
			this.txtPieAxis3DRotation.Name = "txtPieAxis3DRotation";
			this.txtPieAxis3DRotation.Location = new System.Drawing.Point(126, 4);
			this.txtPieAxis3DRotation.Size = new System.Drawing.Size(40, 22);
			this.txtPieAxis3DRotation.TextChanged += new System.EventHandler(this.txtPieAxis3DRotation_TextChanged);
			// 
			// sliderPieAxis3DRotation
			// 
			this.sliderPieAxis3DRotation.Name = "sliderPieAxis3DRotation";
			this.sliderPieAxis3DRotation.Location = new System.Drawing.Point(170, 2);
			this.sliderPieAxis3DRotation.Size = new System.Drawing.Size(90, 26);
			this.sliderPieAxis3DRotation.Minimum = 0;
			this.sliderPieAxis3DRotation.Maximum = 89;
			this.sliderPieAxis3DRotation.TickStyle = System.Windows.Forms.TickStyle.None;
			this.sliderPieAxis3DRotation.AutoSize = false;
			this.sliderPieAxis3DRotation.Scroll += new System.EventHandler(this.sliderPieAxis3DRotation_Scroll);
			// 
			// labelPieAxis3DRotation
			// 
			this.labelPieAxis3DRotation.Name = "labelPieAxis3DRotation";
			this.labelPieAxis3DRotation.Location = new System.Drawing.Point(4, 7);
			this.labelPieAxis3DRotation.Size = new System.Drawing.Size(118, 18);
			this.labelPieAxis3DRotation.Text = "3D Rotation";
			// 
			// panelPieAxisLabelLocation
			// 
			this.panelPieAxisLabelLocation.Controls.Add(this.comboBoxPieAxisLabelLocation);
			this.panelPieAxisLabelLocation.Controls.Add(this.labelPieAxisLabelLocation);
			this.panelPieAxisLabelLocation.Name = "panelPieAxisLabelLocation";
			this.panelPieAxisLabelLocation.Location = new System.Drawing.Point(6, 108);
			this.panelPieAxisLabelLocation.Size = new System.Drawing.Size(277, 30);
			// 
			// comboBoxPieAxisLabelLocation
			// 
			this.comboBoxPieAxisLabelLocation.Name = "comboBoxPieAxisLabelLocation";
			this.comboBoxPieAxisLabelLocation.Location = new System.Drawing.Point(126, 4);
			this.comboBoxPieAxisLabelLocation.Size = new System.Drawing.Size(150, 22);
			this.comboBoxPieAxisLabelLocation.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.comboBoxPieAxisLabelLocation.SelectedIndexChanged += new System.EventHandler(this.comboBoxPieAxisLabelLocation_SelectedIndexChanged);
			// 
			// labelPieAxisLabelLocation
			// 
			this.labelPieAxisLabelLocation.Name = "labelPieAxisLabelLocation";
			this.labelPieAxisLabelLocation.Location = new System.Drawing.Point(4, 7);
			this.labelPieAxisLabelLocation.Size = new System.Drawing.Size(118, 18);
			this.labelPieAxisLabelLocation.Text = "Label Location";
			// 
			// panelPieAxisDirection
			// 
			this.panelPieAxisDirection.Controls.Add(this.comboBoxPieAxisDirection);
			this.panelPieAxisDirection.Controls.Add(this.labelPieAxisDirection);
			this.panelPieAxisDirection.Name = "panelPieAxisDirection";
			this.panelPieAxisDirection.Location = new System.Drawing.Point(6, 144);
			this.panelPieAxisDirection.Size = new System.Drawing.Size(277, 30);
			// 
			// comboBoxPieAxisDirection
			// 
			this.comboBoxPieAxisDirection.Name = "comboBoxPieAxisDirection";
			this.comboBoxPieAxisDirection.Location = new System.Drawing.Point(126, 4);
			this.comboBoxPieAxisDirection.Size = new System.Drawing.Size(150, 22);
			this.comboBoxPieAxisDirection.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.comboBoxPieAxisDirection.SelectedIndexChanged += new System.EventHandler(this.comboBoxPieAxisDirection_SelectedIndexChanged);
			// 
			// labelPieAxisDirection
			// 
			this.labelPieAxisDirection.Name = "labelPieAxisDirection";
			this.labelPieAxisDirection.Location = new System.Drawing.Point(4, 7);
			this.labelPieAxisDirection.Size = new System.Drawing.Size(118, 18);
			this.labelPieAxisDirection.Text = "Direction";
			// 
			// panelPieAxisStartPosition
			// 
			this.panelPieAxisStartPosition.Controls.Add(this.comboBoxPieAxisStartPosition);
			this.panelPieAxisStartPosition.Controls.Add(this.labelPieAxisStartPosition);
			this.panelPieAxisStartPosition.Name = "panelPieAxisStartPosition";
			this.panelPieAxisStartPosition.Location = new System.Drawing.Point(6, 180);
			this.panelPieAxisStartPosition.Size = new System.Drawing.Size(277, 30);
			// 
			// comboBoxPieAxisStartPosition
			// 
			this.comboBoxPieAxisStartPosition.Name = "comboBoxPieAxisStartPosition";
			this.comboBoxPieAxisStartPosition.Location = new System.Drawing.Point(126, 4);
			this.comboBoxPieAxisStartPosition.Size = new System.Drawing.Size(150, 22);
			this.comboBoxPieAxisStartPosition.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.comboBoxPieAxisStartPosition.SelectedIndexChanged += new System.EventHandler(this.comboBoxPieAxisStartPosition_SelectedIndexChanged);
			// 
			// labelPieAxisStartPosition
			// 
			this.labelPieAxisStartPosition.Name = "labelPieAxisStartPosition";
			this.labelPieAxisStartPosition.Location = new System.Drawing.Point(4, 7);
			this.labelPieAxisStartPosition.Size = new System.Drawing.Size(118, 18);
			this.labelPieAxisStartPosition.Text = "Start Position";
			// 
			// panelAxis
			// 
			this.panelAxis.Controls.Add(this.pictureBoxAxisMargin);
			this.panelAxis.Controls.Add(this.pictureBoxZAxisTextFormat);
			this.panelAxis.Controls.Add(this.pictureBoxYAxisTextFormat);
			this.panelAxis.Controls.Add(this.pictureBoxXAxisTextFormat);
			this.panelAxis.Controls.Add(this.pictureBoxAxisClipping);
			this.panelAxis.Controls.Add(this.picBoxYAxisWhite);
			this.panelAxis.Controls.Add(this.picBoxZAxisWhite);
			this.panelAxis.Controls.Add(this.panelXAxis);
			this.panelAxis.Controls.Add(this.panelZAxis);
			this.panelAxis.Controls.Add(this.panelZAxisTextFormat);
			this.panelAxis.Controls.Add(this.panelYAxisTextFormat);
			this.panelAxis.Controls.Add(this.panelXAxisTextFormat);
			this.panelAxis.Controls.Add(this.panelYAxis);
			this.panelAxis.Controls.Add(this.picBoxXAxisWhite);
			this.panelAxis.Controls.Add(this.panelAxisClipping);
			this.panelAxis.Controls.Add(this.panelAxisMargins);
			this.panelAxis.Name = "panelAxis";
			this.panelAxis.Location = new System.Drawing.Point(56, 10);
			this.panelAxis.Size = new System.Drawing.Size(340, 480);
			// 
			// pictureBoxAxisMargin
			// 
			this.pictureBoxAxisMargin.Name = "pictureBoxAxisMargin";
			this.pictureBoxAxisMargin.Location = new System.Drawing.Point(0, 4);
			this.pictureBoxAxisMargin.Size = new System.Drawing.Size(24, 96);
			this.pictureBoxAxisMargin.VerticalText = "Axis Margin";
			this.pictureBoxAxisMargin.Click += new System.EventHandler(this.pictureBoxAxisMargin_Click);
			// 
			// pictureBoxZAxisTextFormat
			// 
			this.pictureBoxZAxisTextFormat.Name = "pictureBoxZAxisTextFormat";
			this.pictureBoxZAxisTextFormat.Location = new System.Drawing.Point(24, 4);
			this.pictureBoxZAxisTextFormat.Size = new System.Drawing.Size(24, 96);
			this.pictureBoxZAxisTextFormat.VerticalText = "Z Axis Text Format";
			this.pictureBoxZAxisTextFormat.Click += new System.EventHandler(this.pictureBoxZAxisTextFormat_Click);
			// 
			// pictureBoxYAxisTextFormat
			// 
			this.pictureBoxYAxisTextFormat.Name = "pictureBoxYAxisTextFormat";
			this.pictureBoxYAxisTextFormat.Location = new System.Drawing.Point(0, 104);
			this.pictureBoxYAxisTextFormat.Size = new System.Drawing.Size(24, 96);
			this.pictureBoxYAxisTextFormat.VerticalText = "Y Axis Text Format";
			this.pictureBoxYAxisTextFormat.Click += new System.EventHandler(this.pictureBoxYAxisTextFormat_Click);
			// 
			// pictureBoxXAxisTextFormat
			// 
			this.pictureBoxXAxisTextFormat.Name = "pictureBoxXAxisTextFormat";
			this.pictureBoxXAxisTextFormat.Location = new System.Drawing.Point(24, 104);
			this.pictureBoxXAxisTextFormat.Size = new System.Drawing.Size(24, 96);
			this.pictureBoxXAxisTextFormat.VerticalText = "X Axis Text Format";
			this.pictureBoxXAxisTextFormat.Click += new System.EventHandler(this.pictureBoxXAxisTextFormat_Click);
			// 
			// pictureBoxAxisClipping
			// 
			this.pictureBoxAxisClipping.Name = "pictureBoxAxisClipping";
			this.pictureBoxAxisClipping.Location = new System.Drawing.Point(0, 204);
			this.pictureBoxAxisClipping.Size = new System.Drawing.Size(24, 96);
			this.pictureBoxAxisClipping.VerticalText = "Axis Clipping";
			this.pictureBoxAxisClipping.Click += new System.EventHandler(this.pictureBoxAxisClipping_Click);
			// 
			// picBoxYAxisWhite
			// 
			this.picBoxYAxisWhite.Name = "picBoxYAxisWhite";
			this.picBoxYAxisWhite.Location = new System.Drawing.Point(24, 204);
			this.picBoxYAxisWhite.Size = new System.Drawing.Size(24, 96);
			this.picBoxYAxisWhite.VerticalText = "Y Axis";
			this.picBoxYAxisWhite.Click += new System.EventHandler(this.picBoxYAxisWhite_Click);
			// 
			// picBoxZAxisWhite
			// 
			this.picBoxZAxisWhite.Name = "picBoxZAxisWhite";
			this.picBoxZAxisWhite.Location = new System.Drawing.Point(0, 304);
			this.picBoxZAxisWhite.Size = new System.Drawing.Size(24, 96);
			this.picBoxZAxisWhite.VerticalText = "Z Axis";
			this.picBoxZAxisWhite.Click += new System.EventHandler(this.picBoxZAxisWhite_Click);
			// 
			// panelXAxis
			// 
			this.panelXAxis.Controls.Add(this.panelXAxisGridLineColor);
			this.panelXAxis.Controls.Add(this.groupBoxXAxisMode);
			this.panelXAxis.Controls.Add(this.panelXAxisColor);
			this.panelXAxis.Controls.Add(this.gbXMajorTick);
			this.panelXAxis.Controls.Add(this.chkXAxisGridLine);
			this.panelXAxis.Controls.Add(this.panelXAxisMinorTickCount);
			this.panelXAxis.Name = "panelXAxis";
			this.panelXAxis.Location = new System.Drawing.Point(49, 0);
			this.panelXAxis.Size = new System.Drawing.Size(291, 480);
			// 
			// panelXAxisGridLineColor
			// 
			this.panelXAxisGridLineColor.Controls.Add(this.colorPickerXAxisGridLineColor);
			this.panelXAxisGridLineColor.Controls.Add(this.labelXAxisGridLineColor);
			this.panelXAxisGridLineColor.Name = "panelXAxisGridLineColor";
			this.panelXAxisGridLineColor.Location = new System.Drawing.Point(6, 8);
			this.panelXAxisGridLineColor.Size = new System.Drawing.Size(277, 30);
			// 
			// colorPickerXAxisGridLineColor
			// 
			this.colorPickerXAxisGridLineColor.Name = "colorPickerXAxisGridLineColor";
			this.colorPickerXAxisGridLineColor.Location = new System.Drawing.Point(126, 4);
			this.colorPickerXAxisGridLineColor.Size = new System.Drawing.Size(60, 22);
			this.colorPickerXAxisGridLineColor.ColorChanged += new System.EventHandler(this.colorPickerXAxisGridLineColor_ColorChanged);
			// 
			// labelXAxisGridLineColor
			// 
			this.labelXAxisGridLineColor.Name = "labelXAxisGridLineColor";
			this.labelXAxisGridLineColor.Location = new System.Drawing.Point(4, 7);
			this.labelXAxisGridLineColor.Size = new System.Drawing.Size(118, 18);
			this.labelXAxisGridLineColor.Text = "Grid Line Color";
			// 
			// groupBoxXAxisMode
			// 
			this.groupBoxXAxisMode.Controls.Add(this.radioButtonXAxisModeNumeric);
			this.groupBoxXAxisMode.Controls.Add(this.radioButtonXAxisModeCategory);
			this.groupBoxXAxisMode.Name = "groupBoxXAxisMode";
			this.groupBoxXAxisMode.Location = new System.Drawing.Point(6, 44);
			this.groupBoxXAxisMode.Size = new System.Drawing.Size(277, 64);
			this.groupBoxXAxisMode.Text = "X Axis Mode";
			// 
			// radioButtonXAxisModeNumeric
			// 
			this.radioButtonXAxisModeNumeric.Name = "radioButtonXAxisModeNumeric";
			this.radioButtonXAxisModeNumeric.Location = new System.Drawing.Point(8, 18);
			this.radioButtonXAxisModeNumeric.Size = new System.Drawing.Size(150, 20);
			this.radioButtonXAxisModeNumeric.Text = "X Axis Mode Numeric";
			this.radioButtonXAxisModeNumeric.CheckedChanged += new System.EventHandler(this.radioButtonXAxisModeNumeric_CheckedChanged);
			// 
			// radioButtonXAxisModeCategory
			// 
			this.radioButtonXAxisModeCategory.Name = "radioButtonXAxisModeCategory";
			this.radioButtonXAxisModeCategory.Location = new System.Drawing.Point(8, 40);
			this.radioButtonXAxisModeCategory.Size = new System.Drawing.Size(150, 20);
			this.radioButtonXAxisModeCategory.Text = "X Axis Mode Category";
			this.radioButtonXAxisModeCategory.CheckedChanged += new System.EventHandler(this.radioButtonXAxisModeCategory_CheckedChanged);
			// 
			// panelXAxisColor
			// 
			this.panelXAxisColor.Controls.Add(this.colorPickerXAxisColor);
			this.panelXAxisColor.Controls.Add(this.labelXAxisColor);
			this.panelXAxisColor.Name = "panelXAxisColor";
			this.panelXAxisColor.Location = new System.Drawing.Point(6, 114);
			this.panelXAxisColor.Size = new System.Drawing.Size(277, 30);
			// 
			// colorPickerXAxisColor
			// 
			this.colorPickerXAxisColor.Name = "colorPickerXAxisColor";
			this.colorPickerXAxisColor.Location = new System.Drawing.Point(126, 4);
			this.colorPickerXAxisColor.Size = new System.Drawing.Size(60, 22);
			this.colorPickerXAxisColor.ColorChanged += new System.EventHandler(this.colorPickerXAxisColor_ColorChanged);
			// 
			// labelXAxisColor
			// 
			this.labelXAxisColor.Name = "labelXAxisColor";
			this.labelXAxisColor.Location = new System.Drawing.Point(4, 7);
			this.labelXAxisColor.Size = new System.Drawing.Size(118, 18);
			this.labelXAxisColor.Text = "Color";
			// 
			// gbXMajorTick
			// 
			this.gbXMajorTick.Controls.Add(this.txtXTickCount);
			this.gbXMajorTick.Controls.Add(this.txtXTickInterval);
			this.gbXMajorTick.Controls.Add(this.radioXMajorTickCount);
			this.gbXMajorTick.Controls.Add(this.radioXTickInterval);
			this.gbXMajorTick.Name = "gbXMajorTick";
			this.gbXMajorTick.Location = new System.Drawing.Point(6, 150);
			this.gbXMajorTick.Size = new System.Drawing.Size(277, 108);
			this.gbXMajorTick.Text = "X Major Tick";
			// 
			// txtXTickCount
			// 
			this.txtXTickCount.Name = "txtXTickCount";
			this.txtXTickCount.Location = new System.Drawing.Point(164, 18);
			this.txtXTickCount.Size = new System.Drawing.Size(60, 20);
			this.txtXTickCount.Leave += new System.EventHandler(this.txtXTickCount_Leave);
			// 
			// txtXTickInterval
			// 
			this.txtXTickInterval.Name = "txtXTickInterval";
			this.txtXTickInterval.Location = new System.Drawing.Point(164, 40);
			this.txtXTickInterval.Size = new System.Drawing.Size(60, 20);
			this.txtXTickInterval.Leave += new System.EventHandler(this.txtXTickInterval_Leave);
			// 
			// radioXMajorTickCount
			// 
			this.radioXMajorTickCount.Name = "radioXMajorTickCount";
			this.radioXMajorTickCount.Location = new System.Drawing.Point(8, 18);
			this.radioXMajorTickCount.Size = new System.Drawing.Size(150, 20);
			this.radioXMajorTickCount.Text = "X Major Tick Count";
			this.radioXMajorTickCount.CheckedChanged += new System.EventHandler(this.radioXMajorTickCount_CheckedChanged);
			// 
			// radioXTickInterval
			// 
			this.radioXTickInterval.Name = "radioXTickInterval";
			this.radioXTickInterval.Location = new System.Drawing.Point(8, 40);
			this.radioXTickInterval.Size = new System.Drawing.Size(150, 20);
			this.radioXTickInterval.Text = "X Tick Interval";
			this.radioXTickInterval.CheckedChanged += new System.EventHandler(this.radioXTickInterval_CheckedChanged);
			// 
			// chkXAxisGridLine
			// 
			this.chkXAxisGridLine.Name = "chkXAxisGridLine";
			this.chkXAxisGridLine.Location = new System.Drawing.Point(6, 264);
			this.chkXAxisGridLine.Size = new System.Drawing.Size(277, 22);
			this.chkXAxisGridLine.Text = "X Axis Grid Line";
			this.chkXAxisGridLine.CheckStateChanged += new System.EventHandler(this.chkXAxisGridLine_CheckStateChanged);
			// 
			// panelXAxisMinorTickCount
			// 
			this.panelXAxisMinorTickCount.Controls.Add(this.txtXMinorTick);
			this.panelXAxisMinorTickCount.Controls.Add(this.lblXMinorTick);
			this.panelXAxisMinorTickCount.Name = "panelXAxisMinorTickCount";
			this.panelXAxisMinorTickCount.Location = new System.Drawing.Point(6, 292);
			this.panelXAxisMinorTickCount.Size = new System.Drawing.Size(277, 30);
			// 
			// txtXMinorTick
			// 
			this.txtXMinorTick.Name = "txtXMinorTick";
			this.txtXMinorTick.Location = new System.Drawing.Point(126, 4);
			this.txtXMinorTick.Size = new System.Drawing.Size(150, 22);
			this.txtXMinorTick.TextChanged += new System.EventHandler(this.txtXMinorTick_TextChanged);
			// 
			// lblXMinorTick
			// 
			this.lblXMinorTick.Name = "lblXMinorTick";
			this.lblXMinorTick.Location = new System.Drawing.Point(4, 7);
			this.lblXMinorTick.Size = new System.Drawing.Size(118, 18);
			this.lblXMinorTick.Text = "Minor Tick";
			// 
			// panelZAxis
			// 
			this.panelZAxis.Controls.Add(this.panelZAxisGridLineColor);
			this.panelZAxis.Controls.Add(this.panelZAxisColor);
			this.panelZAxis.Controls.Add(this.gbZMajorTicks);
			this.panelZAxis.Controls.Add(this.chkZAxisGridLine);
			this.panelZAxis.Controls.Add(this.panelZAxisTickCount);
			this.panelZAxis.Name = "panelZAxis";
			this.panelZAxis.Location = new System.Drawing.Point(49, 0);
			this.panelZAxis.Size = new System.Drawing.Size(291, 480);
			// 
			// panelZAxisGridLineColor
			// 
			this.panelZAxisGridLineColor.Controls.Add(this.colorPickerZAxisGridLineColor);
			this.panelZAxisGridLineColor.Controls.Add(this.labelZAxisGridLineColor);
			this.panelZAxisGridLineColor.Name = "panelZAxisGridLineColor";
			this.panelZAxisGridLineColor.Location = new System.Drawing.Point(6, 8);
			this.panelZAxisGridLineColor.Size = new System.Drawing.Size(277, 30);
			// 
			// colorPickerZAxisGridLineColor
			// 
			this.colorPickerZAxisGridLineColor.Name = "colorPickerZAxisGridLineColor";
			this.colorPickerZAxisGridLineColor.Location = new System.Drawing.Point(126, 4);
			this.colorPickerZAxisGridLineColor.Size = new System.Drawing.Size(60, 22);
			this.colorPickerZAxisGridLineColor.ColorChanged += new System.EventHandler(this.colorPickerZAxisGridLineColor_ColorChanged);
			// 
			// labelZAxisGridLineColor
			// 
			this.labelZAxisGridLineColor.Name = "labelZAxisGridLineColor";
			this.labelZAxisGridLineColor.Location = new System.Drawing.Point(4, 7);
			this.labelZAxisGridLineColor.Size = new System.Drawing.Size(118, 18);
			this.labelZAxisGridLineColor.Text = "Grid Line Color";
			// 
			// panelZAxisColor
			// 
			this.panelZAxisColor.Controls.Add(this.colorPickerZAxisColor);
			this.panelZAxisColor.Controls.Add(this.lblZAxisColor);
			this.panelZAxisColor.Name = "panelZAxisColor";
			this.panelZAxisColor.Location = new System.Drawing.Point(6, 44);
			this.panelZAxisColor.Size = new System.Drawing.Size(277, 30);
			// 
			// colorPickerZAxisColor
			// 
			this.colorPickerZAxisColor.Name = "colorPickerZAxisColor";
			this.colorPickerZAxisColor.Location = new System.Drawing.Point(126, 4);
			this.colorPickerZAxisColor.Size = new System.Drawing.Size(60, 22);
			this.colorPickerZAxisColor.ColorChanged += new System.EventHandler(this.colorPickerZAxisColor_ColorChanged);
			// 
			// lblZAxisColor
			// 
			this.lblZAxisColor.Name = "lblZAxisColor";
			this.lblZAxisColor.Location = new System.Drawing.Point(4, 7);
			this.lblZAxisColor.Size = new System.Drawing.Size(118, 18);
			this.lblZAxisColor.Text = "Color";
			// 
			// gbZMajorTicks
			// 
			this.gbZMajorTicks.Controls.Add(this.txtZTickCount);
			this.gbZMajorTicks.Controls.Add(this.txtZTickInterval);
			this.gbZMajorTicks.Controls.Add(this.radioZTickInterval);
			this.gbZMajorTicks.Controls.Add(this.radioZMajorTickCount);
			this.gbZMajorTicks.Name = "gbZMajorTicks";
			this.gbZMajorTicks.Location = new System.Drawing.Point(6, 80);
			this.gbZMajorTicks.Size = new System.Drawing.Size(277, 108);
			this.gbZMajorTicks.Text = "Z Major Ticks";
			// 
			// txtZTickCount
			// 
			this.txtZTickCount.Name = "txtZTickCount";
			this.txtZTickCount.Location = new System.Drawing.Point(164, 18);
			this.txtZTickCount.Size = new System.Drawing.Size(60, 20);
			this.txtZTickCount.Leave += new System.EventHandler(this.txtZTickCount_Leave);
			// 
			// txtZTickInterval
			// 
			this.txtZTickInterval.Name = "txtZTickInterval";
			this.txtZTickInterval.Location = new System.Drawing.Point(164, 40);
			this.txtZTickInterval.Size = new System.Drawing.Size(60, 20);
			this.txtZTickInterval.Leave += new System.EventHandler(this.txtZTickInterval_Leave);
			// 
			// radioZTickInterval
			// 
			this.radioZTickInterval.Name = "radioZTickInterval";
			this.radioZTickInterval.Location = new System.Drawing.Point(8, 40);
			this.radioZTickInterval.Size = new System.Drawing.Size(150, 20);
			this.radioZTickInterval.Text = "Z Tick Interval";
			this.radioZTickInterval.CheckedChanged += new System.EventHandler(this.radioZTickInterval_CheckedChanged);
			// 
			// radioZMajorTickCount
			// 
			this.radioZMajorTickCount.Name = "radioZMajorTickCount";
			this.radioZMajorTickCount.Location = new System.Drawing.Point(8, 18);
			this.radioZMajorTickCount.Size = new System.Drawing.Size(150, 20);
			this.radioZMajorTickCount.Text = "Z Major Tick Count";
			this.radioZMajorTickCount.CheckedChanged += new System.EventHandler(this.radioZMajorTickCount_CheckedChanged);
			// 
			// chkZAxisGridLine
			// 
			this.chkZAxisGridLine.Name = "chkZAxisGridLine";
			this.chkZAxisGridLine.Location = new System.Drawing.Point(6, 194);
			this.chkZAxisGridLine.Size = new System.Drawing.Size(277, 22);
			this.chkZAxisGridLine.Text = "Z Axis Grid Line";
			this.chkZAxisGridLine.CheckStateChanged += new System.EventHandler(this.chkZAxisGridLine_CheckStateChanged);
			// 
			// panelZAxisTickCount
			// 
			this.panelZAxisTickCount.Controls.Add(this.txtZMinorTick);
			this.panelZAxisTickCount.Controls.Add(this.lblZMinorTick);
			this.panelZAxisTickCount.Name = "panelZAxisTickCount";
			this.panelZAxisTickCount.Location = new System.Drawing.Point(6, 222);
			this.panelZAxisTickCount.Size = new System.Drawing.Size(277, 30);
			// 
			// txtZMinorTick
			// 
			this.txtZMinorTick.Name = "txtZMinorTick";
			this.txtZMinorTick.Location = new System.Drawing.Point(126, 4);
			this.txtZMinorTick.Size = new System.Drawing.Size(150, 22);
			this.txtZMinorTick.TextChanged += new System.EventHandler(this.txtZMinorTick_TextChanged);
			// 
			// lblZMinorTick
			// 
			this.lblZMinorTick.Name = "lblZMinorTick";
			this.lblZMinorTick.Location = new System.Drawing.Point(4, 7);
			this.lblZMinorTick.Size = new System.Drawing.Size(118, 18);
			this.lblZMinorTick.Text = "Minor Tick";
			// 
			// panelZAxisTextFormat
			// 
			this.panelZAxisTextFormat.Name = "panelZAxisTextFormat";
			this.panelZAxisTextFormat.Location = new System.Drawing.Point(49, 0);
			this.panelZAxisTextFormat.Size = new System.Drawing.Size(291, 480);
			// 
			// panelYAxisTextFormat
			// 
			this.panelYAxisTextFormat.Name = "panelYAxisTextFormat";
			this.panelYAxisTextFormat.Location = new System.Drawing.Point(49, 0);
			this.panelYAxisTextFormat.Size = new System.Drawing.Size(291, 480);
			// 
			// panelXAxisTextFormat
			// 
			this.panelXAxisTextFormat.Name = "panelXAxisTextFormat";
			this.panelXAxisTextFormat.Location = new System.Drawing.Point(49, 0);
			this.panelXAxisTextFormat.Size = new System.Drawing.Size(291, 480);
			// 
			// panelYAxis
			// 
			this.panelYAxis.Controls.Add(this.panelYAxisGridLineColor);
			this.panelYAxis.Controls.Add(this.panelYAxisColor);
			this.panelYAxis.Controls.Add(this.gbYMajorTicks);
			this.panelYAxis.Controls.Add(this.chkYAxisGridLine);
			this.panelYAxis.Controls.Add(this.panelYAxisTickCount);
			this.panelYAxis.Name = "panelYAxis";
			this.panelYAxis.Location = new System.Drawing.Point(49, 0);
			this.panelYAxis.Size = new System.Drawing.Size(291, 480);
			// 
			// panelYAxisGridLineColor
			// 
			this.panelYAxisGridLineColor.Controls.Add(this.colorPickerYAxisGridLineColor);
			this.panelYAxisGridLineColor.Controls.Add(this.labelYAxisGridLineColorColor);
			this.panelYAxisGridLineColor.Name = "panelYAxisGridLineColor";
			this.panelYAxisGridLineColor.Location = new System.Drawing.Point(6, 8);
			this.panelYAxisGridLineColor.Size = new System.Drawing.Size(277, 30);
			// 
			// colorPickerYAxisGridLineColor
			// 
			this.colorPickerYAxisGridLineColor.Name = "colorPickerYAxisGridLineColor";
			this.colorPickerYAxisGridLineColor.Location = new System.Drawing.Point(126, 4);
			this.colorPickerYAxisGridLineColor.Size = new System.Drawing.Size(60, 22);
			this.colorPickerYAxisGridLineColor.ColorChanged += new System.EventHandler(this.colorPickerYAxisGridLineColor_ColorChanged);
			// 
			// labelYAxisGridLineColorColor
			// 
			this.labelYAxisGridLineColorColor.Name = "labelYAxisGridLineColorColor";
			this.labelYAxisGridLineColorColor.Location = new System.Drawing.Point(4, 7);
			this.labelYAxisGridLineColorColor.Size = new System.Drawing.Size(118, 18);
			this.labelYAxisGridLineColorColor.Text = "Grid Line Color Color";
			// 
			// panelYAxisColor
			// 
			this.panelYAxisColor.Controls.Add(this.colorPickerYAxisColor);
			this.panelYAxisColor.Controls.Add(this.labelYAxisColor);
			this.panelYAxisColor.Name = "panelYAxisColor";
			this.panelYAxisColor.Location = new System.Drawing.Point(6, 44);
			this.panelYAxisColor.Size = new System.Drawing.Size(277, 30);
			// 
			// colorPickerYAxisColor
			// 
			this.colorPickerYAxisColor.Name = "colorPickerYAxisColor";
			this.colorPickerYAxisColor.Location = new System.Drawing.Point(126, 4);
			this.colorPickerYAxisColor.Size = new System.Drawing.Size(60, 22);
			this.colorPickerYAxisColor.ColorChanged += new System.EventHandler(this.colorPickerYAxisColor_ColorChanged);
			// 
			// labelYAxisColor
			// 
			this.labelYAxisColor.Name = "labelYAxisColor";
			this.labelYAxisColor.Location = new System.Drawing.Point(4, 7);
			this.labelYAxisColor.Size = new System.Drawing.Size(118, 18);
			this.labelYAxisColor.Text = "Color";
			// 
			// gbYMajorTicks
			// 
			this.gbYMajorTicks.Controls.Add(this.txtYTickCount);
			this.gbYMajorTicks.Controls.Add(this.txtYTickInterval);
			this.gbYMajorTicks.Controls.Add(this.radioYTickInterval);
			this.gbYMajorTicks.Controls.Add(this.radioYMajorTickCount);
			this.gbYMajorTicks.Name = "gbYMajorTicks";
			this.gbYMajorTicks.Location = new System.Drawing.Point(6, 80);
			this.gbYMajorTicks.Size = new System.Drawing.Size(277, 108);
			this.gbYMajorTicks.Text = "Y Major Ticks";
			// 
			// txtYTickCount
			// 
			this.txtYTickCount.Name = "txtYTickCount";
			this.txtYTickCount.Location = new System.Drawing.Point(164, 18);
			this.txtYTickCount.Size = new System.Drawing.Size(60, 20);
			this.txtYTickCount.Leave += new System.EventHandler(this.txtYTickCount_Leave);
			// 
			// txtYTickInterval
			// 
			this.txtYTickInterval.Name = "txtYTickInterval";
			this.txtYTickInterval.Location = new System.Drawing.Point(164, 40);
			this.txtYTickInterval.Size = new System.Drawing.Size(60, 20);
			this.txtYTickInterval.Leave += new System.EventHandler(this.txtYTickInterval_Leave);
			// 
			// radioYTickInterval
			// 
			this.radioYTickInterval.Name = "radioYTickInterval";
			this.radioYTickInterval.Location = new System.Drawing.Point(8, 40);
			this.radioYTickInterval.Size = new System.Drawing.Size(150, 20);
			this.radioYTickInterval.Text = "Y Tick Interval";
			this.radioYTickInterval.CheckedChanged += new System.EventHandler(this.radioYTickInterval_CheckedChanged);
			// 
			// radioYMajorTickCount
			// 
			this.radioYMajorTickCount.Name = "radioYMajorTickCount";
			this.radioYMajorTickCount.Location = new System.Drawing.Point(8, 18);
			this.radioYMajorTickCount.Size = new System.Drawing.Size(150, 20);
			this.radioYMajorTickCount.Text = "Y Major Tick Count";
			this.radioYMajorTickCount.CheckedChanged += new System.EventHandler(this.radioYMajorTickCount_CheckedChanged);
			// 
			// chkYAxisGridLine
			// 
			this.chkYAxisGridLine.Name = "chkYAxisGridLine";
			this.chkYAxisGridLine.Location = new System.Drawing.Point(6, 194);
			this.chkYAxisGridLine.Size = new System.Drawing.Size(277, 22);
			this.chkYAxisGridLine.Text = "Y Axis Grid Line";
			this.chkYAxisGridLine.CheckStateChanged += new System.EventHandler(this.chkYAxisGridLine_CheckStateChanged);
			// 
			// panelYAxisTickCount
			// 
			this.panelYAxisTickCount.Controls.Add(this.txtYMinorTick);
			this.panelYAxisTickCount.Controls.Add(this.lblYMinorTick);
			this.panelYAxisTickCount.Name = "panelYAxisTickCount";
			this.panelYAxisTickCount.Location = new System.Drawing.Point(6, 222);
			this.panelYAxisTickCount.Size = new System.Drawing.Size(277, 30);
			// 
			// txtYMinorTick
			// 
			this.txtYMinorTick.Name = "txtYMinorTick";
			this.txtYMinorTick.Location = new System.Drawing.Point(126, 4);
			this.txtYMinorTick.Size = new System.Drawing.Size(150, 22);
			this.txtYMinorTick.TextChanged += new System.EventHandler(this.txtYMinorTick_TextChanged);
			// 
			// lblYMinorTick
			// 
			this.lblYMinorTick.Name = "lblYMinorTick";
			this.lblYMinorTick.Location = new System.Drawing.Point(4, 7);
			this.lblYMinorTick.Size = new System.Drawing.Size(118, 18);
			this.lblYMinorTick.Text = "Minor Tick";
			// 
			// picBoxXAxisWhite
			// 
			this.picBoxXAxisWhite.Name = "picBoxXAxisWhite";
			this.picBoxXAxisWhite.Location = new System.Drawing.Point(24, 304);
			this.picBoxXAxisWhite.Size = new System.Drawing.Size(24, 96);
			this.picBoxXAxisWhite.VerticalText = "X Axis";
			this.picBoxXAxisWhite.Click += new System.EventHandler(this.picBoxXAxisWhite_Click);
			// 
			// panelAxisClipping
			// 
			this.panelAxisClipping.Controls.Add(this.chkBottomMarginClipping);
			this.panelAxisClipping.Controls.Add(this.chkTopMarginClipping);
			this.panelAxisClipping.Controls.Add(this.chkLeftMarginClipping);
			this.panelAxisClipping.Controls.Add(this.chkRightMarginClipping);
			this.panelAxisClipping.Name = "panelAxisClipping";
			this.panelAxisClipping.Location = new System.Drawing.Point(49, 0);
			this.panelAxisClipping.Size = new System.Drawing.Size(291, 480);
			// 
			// chkBottomMarginClipping
			// 
			this.chkBottomMarginClipping.Name = "chkBottomMarginClipping";
			this.chkBottomMarginClipping.Location = new System.Drawing.Point(6, 8);
			this.chkBottomMarginClipping.Size = new System.Drawing.Size(277, 22);
			this.chkBottomMarginClipping.Text = "Bottom Margin Clipping";
			this.chkBottomMarginClipping.CheckStateChanged += new System.EventHandler(this.chkBottomMarginClipping_CheckStateChanged);
			// 
			// chkTopMarginClipping
			// 
			this.chkTopMarginClipping.Name = "chkTopMarginClipping";
			this.chkTopMarginClipping.Location = new System.Drawing.Point(6, 36);
			this.chkTopMarginClipping.Size = new System.Drawing.Size(277, 22);
			this.chkTopMarginClipping.Text = "Top Margin Clipping";
			this.chkTopMarginClipping.CheckStateChanged += new System.EventHandler(this.chkTopMarginClipping_CheckStateChanged);
			// 
			// chkLeftMarginClipping
			// 
			this.chkLeftMarginClipping.Name = "chkLeftMarginClipping";
			this.chkLeftMarginClipping.Location = new System.Drawing.Point(6, 64);
			this.chkLeftMarginClipping.Size = new System.Drawing.Size(277, 22);
			this.chkLeftMarginClipping.Text = "Left Margin Clipping";
			this.chkLeftMarginClipping.CheckStateChanged += new System.EventHandler(this.chkLeftMarginClipping_CheckStateChanged);
			// 
			// chkRightMarginClipping
			// 
			this.chkRightMarginClipping.Name = "chkRightMarginClipping";
			this.chkRightMarginClipping.Location = new System.Drawing.Point(6, 92);
			this.chkRightMarginClipping.Size = new System.Drawing.Size(277, 22);
			this.chkRightMarginClipping.Text = "Right Margin Clipping";
			this.chkRightMarginClipping.CheckStateChanged += new System.EventHandler(this.chkRightMarginClipping_CheckStateChanged);
			// 
			// panelAxisMargins
			// 
			this.panelAxisMargins.Controls.Add(this.panelAxisBottomMargin);
			this.panelAxisMargins.Controls.Add(this.panelAxisTopMargin);
			this.panelAxisMargins.Controls.Add(this.panelAxisRightMargin);
			this.panelAxisMargins.Controls.Add(this.panelAxisLeftMargin);
			this.panelAxisMargins.Name = "panelAxisMargins";
			this.panelAxisMargins.Location = new System.Drawing.Point(49, 0);
			this.panelAxisMargins.Size = new System.Drawing.Size(291, 480);
			// 
			// panelAxisBottomMargin
			// 
			this.panelAxisBottomMargin.Controls.Add(this.txtAxisBottomMargin);
			this.panelAxisBottomMargin.Controls.Add(this.labelAxisBottomMargin);
			this.panelAxisBottomMargin.Name = "panelAxisBottomMargin";
			this.panelAxisBottomMargin.Location = new System.Drawing.Point(6, 8);
			this.panelAxisBottomMargin.Size = new System.Drawing.Size(277, 30);
			// 
			// txtAxisBottomMargin
			// 
			this.txtAxisBottomMargin.Name = "txtAxisBottomMargin";
			this.txtAxisBottomMargin.Location = new System.Drawing.Point(126, 4);
			this.txtAxisBottomMargin.Size = new System.Drawing.Size(150, 22);
			this.txtAxisBottomMargin.Leave += new System.EventHandler(this.txtAxisBottomMargin_Leave);
			// 
			// labelAxisBottomMargin
			// 
			this.labelAxisBottomMargin.Name = "labelAxisBottomMargin";
			this.labelAxisBottomMargin.Location = new System.Drawing.Point(4, 7);
			this.labelAxisBottomMargin.Size = new System.Drawing.Size(118, 18);
			this.labelAxisBottomMargin.Text = "Bottom Margin";
			// 
			// panelAxisTopMargin
			// 
			this.panelAxisTopMargin.Controls.Add(this.txtAxisTopMargin);
			this.panelAxisTopMargin.Controls.Add(this.labelAxisTopMargin);
			this.panelAxisTopMargin.Name = "panelAxisTopMargin";
			this.panelAxisTopMargin.Location = new System.Drawing.Point(6, 44);
			this.panelAxisTopMargin.Size = new System.Drawing.Size(277, 30);
			// 
			// txtAxisTopMargin
			// 
			this.txtAxisTopMargin.Name = "txtAxisTopMargin";
			this.txtAxisTopMargin.Location = new System.Drawing.Point(126, 4);
			this.txtAxisTopMargin.Size = new System.Drawing.Size(150, 22);
			this.txtAxisTopMargin.Leave += new System.EventHandler(this.txtAxisTopMargin_Leave);
			// 
			// labelAxisTopMargin
			// 
			this.labelAxisTopMargin.Name = "labelAxisTopMargin";
			this.labelAxisTopMargin.Location = new System.Drawing.Point(4, 7);
			this.labelAxisTopMargin.Size = new System.Drawing.Size(118, 18);
			this.labelAxisTopMargin.Text = "Top Margin";
			// 
			// panelAxisRightMargin
			// 
			this.panelAxisRightMargin.Controls.Add(this.txtAxisRightMargin);
			this.panelAxisRightMargin.Controls.Add(this.labelAxisRightMargin);
			this.panelAxisRightMargin.Name = "panelAxisRightMargin";
			this.panelAxisRightMargin.Location = new System.Drawing.Point(6, 80);
			this.panelAxisRightMargin.Size = new System.Drawing.Size(277, 30);
			// 
			// txtAxisRightMargin
			// 
			this.txtAxisRightMargin.Name = "txtAxisRightMargin";
			this.txtAxisRightMargin.Location = new System.Drawing.Point(126, 4);
			this.txtAxisRightMargin.Size = new System.Drawing.Size(150, 22);
			this.txtAxisRightMargin.Leave += new System.EventHandler(this.txtAxisRightMargin_Leave);
			// 
			// labelAxisRightMargin
			// 
			this.labelAxisRightMargin.Name = "labelAxisRightMargin";
			this.labelAxisRightMargin.Location = new System.Drawing.Point(4, 7);
			this.labelAxisRightMargin.Size = new System.Drawing.Size(118, 18);
			this.labelAxisRightMargin.Text = "Right Margin";
			// 
			// panelAxisLeftMargin
			// 
			this.panelAxisLeftMargin.Controls.Add(this.txtAxisLeftMargin);
			this.panelAxisLeftMargin.Controls.Add(this.labelAxisLeftMargin);
			this.panelAxisLeftMargin.Name = "panelAxisLeftMargin";
			this.panelAxisLeftMargin.Location = new System.Drawing.Point(6, 116);
			this.panelAxisLeftMargin.Size = new System.Drawing.Size(277, 30);
			// 
			// txtAxisLeftMargin
			// 
			this.txtAxisLeftMargin.Name = "txtAxisLeftMargin";
			this.txtAxisLeftMargin.Location = new System.Drawing.Point(126, 4);
			this.txtAxisLeftMargin.Size = new System.Drawing.Size(150, 22);
			this.txtAxisLeftMargin.Leave += new System.EventHandler(this.txtAxisLeftMargin_Leave);
			// 
			// labelAxisLeftMargin
			// 
			this.labelAxisLeftMargin.Name = "labelAxisLeftMargin";
			this.labelAxisLeftMargin.Location = new System.Drawing.Point(4, 7);
			this.labelAxisLeftMargin.Size = new System.Drawing.Size(118, 18);
			this.labelAxisLeftMargin.Text = "Left Margin";
			// 
			// panelTitles
			// 
			this.panelTitles.Controls.Add(this.panelTitlesChartTitle);
			this.panelTitles.Controls.Add(this.panelTitlesLeftTitle);
			this.panelTitles.Controls.Add(this.panelTitlesBottomTitle);
			this.panelTitles.Controls.Add(this.panelTitlesChartTitleBorder);
			this.panelTitles.Controls.Add(this.panelTitlesChartTitleBackground);
			this.panelTitles.Name = "panelTitles";
			this.panelTitles.Location = new System.Drawing.Point(56, 10);
			this.panelTitles.Size = new System.Drawing.Size(340, 480);
			// 
			// panelTitlesChartTitle
			// 
			this.panelTitlesChartTitle.Controls.Add(this.chkChartTitleVertical);
			this.panelTitlesChartTitle.Controls.Add(this.chkTitleChartTitleAutoSizeText);
			this.panelTitlesChartTitle.Controls.Add(this.panelChartTitleBack);
			this.panelTitlesChartTitle.Name = "panelTitlesChartTitle";
			this.panelTitlesChartTitle.Location = new System.Drawing.Point(0, 0);
			this.panelTitlesChartTitle.Size = new System.Drawing.Size(340, 480);
			// 
			// chkChartTitleVertical
			// 
			this.chkChartTitleVertical.Name = "chkChartTitleVertical";
			this.chkChartTitleVertical.Location = new System.Drawing.Point(6, 8);
			this.chkChartTitleVertical.Size = new System.Drawing.Size(326, 22);
			this.chkChartTitleVertical.Text = "Chart Title Vertical";
			this.chkChartTitleVertical.CheckedChanged += new System.EventHandler(this.chkChartTitleVertical_CheckedChanged);
			// 
			// chkTitleChartTitleAutoSizeText
			// 
			this.chkTitleChartTitleAutoSizeText.Name = "chkTitleChartTitleAutoSizeText";
			this.chkTitleChartTitleAutoSizeText.Location = new System.Drawing.Point(6, 36);
			this.chkTitleChartTitleAutoSizeText.Size = new System.Drawing.Size(326, 22);
			this.chkTitleChartTitleAutoSizeText.Text = "Title Chart Title Auto Size Text";
			this.chkTitleChartTitleAutoSizeText.CheckStateChanged += new System.EventHandler(this.chkTitleChartTitleAutoSizeText_CheckStateChanged);
			// 
			// panelChartTitleBack
			// 
			this.panelChartTitleBack.Controls.Add(this.txtTitleChartTitle);
			this.panelChartTitleBack.Controls.Add(this.lblTitleChartTitle);
			this.panelChartTitleBack.Name = "panelChartTitleBack";
			this.panelChartTitleBack.Location = new System.Drawing.Point(6, 64);
			this.panelChartTitleBack.Size = new System.Drawing.Size(326, 30);
			// 
			// txtTitleChartTitle
			// 
			this.txtTitleChartTitle.Name = "txtTitleChartTitle";
			this.txtTitleChartTitle.Location = new System.Drawing.Point(126, 4);
			this.txtTitleChartTitle.Size = new System.Drawing.Size(150, 22);
			this.txtTitleChartTitle.TextChanged += new System.EventHandler(this.txtTitleChartTitle_TextChanged);
			// 
			// lblTitleChartTitle
			// 
			this.lblTitleChartTitle.Name = "lblTitleChartTitle";
			this.lblTitleChartTitle.Location = new System.Drawing.Point(4, 7);
			this.lblTitleChartTitle.Size = new System.Drawing.Size(118, 18);
			this.lblTitleChartTitle.Text = "Title";
			// 
			// panelTitlesLeftTitle
			// 
			this.panelTitlesLeftTitle.Controls.Add(this.chkLeftTitleVertical);
			this.panelTitlesLeftTitle.Controls.Add(this.chkTitleLeftTitleAutoSizeText);
			this.panelTitlesLeftTitle.Controls.Add(this.panelLeftTitleBack);
			this.panelTitlesLeftTitle.Name = "panelTitlesLeftTitle";
			this.panelTitlesLeftTitle.Location = new System.Drawing.Point(0, 0);
			this.panelTitlesLeftTitle.Size = new System.Drawing.Size(340, 480);
			// 
			// chkLeftTitleVertical
			// 
			this.chkLeftTitleVertical.Name = "chkLeftTitleVertical";
			this.chkLeftTitleVertical.Location = new System.Drawing.Point(6, 8);
			this.chkLeftTitleVertical.Size = new System.Drawing.Size(326, 22);
			this.chkLeftTitleVertical.Text = "Left Title Vertical";
			this.chkLeftTitleVertical.CheckStateChanged += new System.EventHandler(this.chkLeftTitleVertical_CheckStateChanged);
			// 
			// chkTitleLeftTitleAutoSizeText
			// 
			this.chkTitleLeftTitleAutoSizeText.Name = "chkTitleLeftTitleAutoSizeText";
			this.chkTitleLeftTitleAutoSizeText.Location = new System.Drawing.Point(6, 36);
			this.chkTitleLeftTitleAutoSizeText.Size = new System.Drawing.Size(326, 22);
			this.chkTitleLeftTitleAutoSizeText.Text = "Title Left Title Auto Size Text";
			this.chkTitleLeftTitleAutoSizeText.CheckStateChanged += new System.EventHandler(this.chkTitleLeftTitleAutoSizeText_CheckStateChanged);
			// 
			// panelLeftTitleBack
			// 
			this.panelLeftTitleBack.Controls.Add(this.txtTitleLeft);
			this.panelLeftTitleBack.Controls.Add(this.lblTitleLeft);
			this.panelLeftTitleBack.Name = "panelLeftTitleBack";
			this.panelLeftTitleBack.Location = new System.Drawing.Point(6, 64);
			this.panelLeftTitleBack.Size = new System.Drawing.Size(326, 30);
			// 
			// txtTitleLeft
			// 
			this.txtTitleLeft.Name = "txtTitleLeft";
			this.txtTitleLeft.Location = new System.Drawing.Point(126, 4);
			this.txtTitleLeft.Size = new System.Drawing.Size(150, 22);
			this.txtTitleLeft.TextChanged += new System.EventHandler(this.txtTitleLeft_TextChanged);
			// 
			// lblTitleLeft
			// 
			this.lblTitleLeft.Name = "lblTitleLeft";
			this.lblTitleLeft.Location = new System.Drawing.Point(4, 7);
			this.lblTitleLeft.Size = new System.Drawing.Size(118, 18);
			this.lblTitleLeft.Text = "Left";
			// 
			// panelTitlesBottomTitle
			// 
			this.panelTitlesBottomTitle.Controls.Add(this.chkBottomTitlevertical);
			this.panelTitlesBottomTitle.Controls.Add(this.chkTitleBottomTitleAutoSizeText);
			this.panelTitlesBottomTitle.Controls.Add(this.panelBottomTitleBack);
			this.panelTitlesBottomTitle.Name = "panelTitlesBottomTitle";
			this.panelTitlesBottomTitle.Location = new System.Drawing.Point(0, 0);
			this.panelTitlesBottomTitle.Size = new System.Drawing.Size(340, 480);
			// 
			// chkBottomTitlevertical
			// 
			this.chkBottomTitlevertical.Name = "chkBottomTitlevertical";
			this.chkBottomTitlevertical.Location = new System.Drawing.Point(6, 8);
			this.chkBottomTitlevertical.Size = new System.Drawing.Size(326, 22);
			this.chkBottomTitlevertical.Text = "Bottom Titlevertical";
			this.chkBottomTitlevertical.CheckedChanged += new System.EventHandler(this.chkBottomTitlevertical_CheckedChanged);
			// 
			// chkTitleBottomTitleAutoSizeText
			// 
			this.chkTitleBottomTitleAutoSizeText.Name = "chkTitleBottomTitleAutoSizeText";
			this.chkTitleBottomTitleAutoSizeText.Location = new System.Drawing.Point(6, 36);
			this.chkTitleBottomTitleAutoSizeText.Size = new System.Drawing.Size(326, 22);
			this.chkTitleBottomTitleAutoSizeText.Text = "Title Bottom Title Auto Size Text";
			this.chkTitleBottomTitleAutoSizeText.CheckStateChanged += new System.EventHandler(this.chkTitleBottomTitleAutoSizeText_CheckStateChanged);
			// 
			// panelBottomTitleBack
			// 
			this.panelBottomTitleBack.Controls.Add(this.txtTitleBottom);
			this.panelBottomTitleBack.Controls.Add(this.lblTitleBottom);
			this.panelBottomTitleBack.Name = "panelBottomTitleBack";
			this.panelBottomTitleBack.Location = new System.Drawing.Point(6, 64);
			this.panelBottomTitleBack.Size = new System.Drawing.Size(326, 30);
			// 
			// txtTitleBottom
			// 
			this.txtTitleBottom.Name = "txtTitleBottom";
			this.txtTitleBottom.Location = new System.Drawing.Point(126, 4);
			this.txtTitleBottom.Size = new System.Drawing.Size(150, 22);
			this.txtTitleBottom.TextChanged += new System.EventHandler(this.txtTitleBottom_TextChanged);
			// 
			// lblTitleBottom
			// 
			this.lblTitleBottom.Name = "lblTitleBottom";
			this.lblTitleBottom.Location = new System.Drawing.Point(4, 7);
			this.lblTitleBottom.Size = new System.Drawing.Size(118, 18);
			this.lblTitleBottom.Text = "Bottom";
			// 
			// panelTitlesChartTitleBorder
			// 
			this.panelTitlesChartTitleBorder.Name = "panelTitlesChartTitleBorder";
			this.panelTitlesChartTitleBorder.Location = new System.Drawing.Point(0, 0);
			this.panelTitlesChartTitleBorder.Size = new System.Drawing.Size(340, 480);
			// 
			// panelTitlesChartTitleBackground
			// 
			this.panelTitlesChartTitleBackground.Name = "panelTitlesChartTitleBackground";
			this.panelTitlesChartTitleBackground.Location = new System.Drawing.Point(0, 0);
			this.panelTitlesChartTitleBackground.Size = new System.Drawing.Size(340, 480);
			// 
			// panelBackgroundTab
			// 
			this.panelBackgroundTab.Controls.Add(this.pictureBoxGridBackground);
			this.panelBackgroundTab.Controls.Add(this.pictureBoxGridBorder);
			this.panelBackgroundTab.Controls.Add(this.pictureBoxAxisBackground);
			this.panelBackgroundTab.Controls.Add(this.pictureBoxPageBorder);
			this.panelBackgroundTab.Controls.Add(this.pictureBoxPageBackground);
			this.panelBackgroundTab.Name = "panelBackgroundTab";
			this.panelBackgroundTab.Location = new System.Drawing.Point(9, 22);
			this.panelBackgroundTab.Size = new System.Drawing.Size(48, 458);
			// 
			// pictureBoxGridBackground
			// 
			this.pictureBoxGridBackground.Name = "pictureBoxGridBackground";
			this.pictureBoxGridBackground.Location = new System.Drawing.Point(0, 4);
			this.pictureBoxGridBackground.Size = new System.Drawing.Size(24, 96);
			this.pictureBoxGridBackground.VerticalText = "Grid Background";
			this.pictureBoxGridBackground.Click += new System.EventHandler(this.pictureBoxGridBackground_Click);
			// 
			// pictureBoxGridBorder
			// 
			this.pictureBoxGridBorder.Name = "pictureBoxGridBorder";
			this.pictureBoxGridBorder.Location = new System.Drawing.Point(24, 4);
			this.pictureBoxGridBorder.Size = new System.Drawing.Size(24, 96);
			this.pictureBoxGridBorder.VerticalText = "Grid Border";
			this.pictureBoxGridBorder.Click += new System.EventHandler(this.pictureBoxGridBorder_Click);
			// 
			// pictureBoxAxisBackground
			// 
			this.pictureBoxAxisBackground.Name = "pictureBoxAxisBackground";
			this.pictureBoxAxisBackground.Location = new System.Drawing.Point(0, 104);
			this.pictureBoxAxisBackground.Size = new System.Drawing.Size(24, 96);
			this.pictureBoxAxisBackground.VerticalText = "Axis Background";
			this.pictureBoxAxisBackground.Click += new System.EventHandler(this.pictureBoxAxisBackground_Click);
			// 
			// pictureBoxPageBorder
			// 
			this.pictureBoxPageBorder.Name = "pictureBoxPageBorder";
			this.pictureBoxPageBorder.Location = new System.Drawing.Point(24, 104);
			this.pictureBoxPageBorder.Size = new System.Drawing.Size(24, 96);
			this.pictureBoxPageBorder.VerticalText = "Page Border";
			this.pictureBoxPageBorder.Click += new System.EventHandler(this.pictureBoxPageBorder_Click);
			// 
			// pictureBoxPageBackground
			// 
			this.pictureBoxPageBackground.Name = "pictureBoxPageBackground";
			this.pictureBoxPageBackground.Location = new System.Drawing.Point(0, 204);
			this.pictureBoxPageBackground.Size = new System.Drawing.Size(24, 96);
			this.pictureBoxPageBackground.VerticalText = "Page Background";
			this.pictureBoxPageBackground.Click += new System.EventHandler(this.pictureBoxPageBackground_Click);
			// 
			// panelAnnotations
			// 
			this.panelAnnotations.Controls.Add(this.pictureBoxAnnotationsBorder);
			this.panelAnnotations.Controls.Add(this.pictureBoxAnnotations);
			this.panelAnnotations.Controls.Add(this.pictureBoxAnnotationsTextFormat);
			this.panelAnnotations.Controls.Add(this.pictureBoxAnnotationsBackground);
			this.panelAnnotations.Controls.Add(this.panelAnnotationAnnotation);
			this.panelAnnotations.Controls.Add(this.panelAnnotationsTextFormat);
			this.panelAnnotations.Controls.Add(this.panelAnnotationsBackground);
			this.panelAnnotations.Controls.Add(this.panelAnnotationsBorder);
			this.panelAnnotations.Name = "panelAnnotations";
			this.panelAnnotations.Location = new System.Drawing.Point(56, 10);
			this.panelAnnotations.Size = new System.Drawing.Size(340, 480);
			// 
			// pictureBoxAnnotationsBorder
			// 
			this.pictureBoxAnnotationsBorder.Name = "pictureBoxAnnotationsBorder";
			this.pictureBoxAnnotationsBorder.Location = new System.Drawing.Point(0, 4);
			this.pictureBoxAnnotationsBorder.Size = new System.Drawing.Size(24, 96);
			this.pictureBoxAnnotationsBorder.VerticalText = "Annotations Border";
			this.pictureBoxAnnotationsBorder.Click += new System.EventHandler(this.pictureBoxAnnotationsBorder_Click);
			// 
			// pictureBoxAnnotations
			// 
			this.pictureBoxAnnotations.Name = "pictureBoxAnnotations";
			this.pictureBoxAnnotations.Location = new System.Drawing.Point(24, 4);
			this.pictureBoxAnnotations.Size = new System.Drawing.Size(24, 96);
			this.pictureBoxAnnotations.VerticalText = "Annotations";
			this.pictureBoxAnnotations.Click += new System.EventHandler(this.pictureBoxAnnotations_Click);
			// 
			// pictureBoxAnnotationsTextFormat
			// 
			this.pictureBoxAnnotationsTextFormat.Name = "pictureBoxAnnotationsTextFormat";
			this.pictureBoxAnnotationsTextFormat.Location = new System.Drawing.Point(0, 104);
			this.pictureBoxAnnotationsTextFormat.Size = new System.Drawing.Size(24, 96);
			this.pictureBoxAnnotationsTextFormat.VerticalText = "Annotations Text Format";
			this.pictureBoxAnnotationsTextFormat.Click += new System.EventHandler(this.pictureBoxAnnotationsTextFormat_Click);
			// 
			// pictureBoxAnnotationsBackground
			// 
			this.pictureBoxAnnotationsBackground.Name = "pictureBoxAnnotationsBackground";
			this.pictureBoxAnnotationsBackground.Location = new System.Drawing.Point(24, 104);
			this.pictureBoxAnnotationsBackground.Size = new System.Drawing.Size(24, 96);
			this.pictureBoxAnnotationsBackground.VerticalText = "Annotations Background";
			this.pictureBoxAnnotationsBackground.Click += new System.EventHandler(this.pictureBoxAnnotationsBackgroundSelected_Click);
			// 
			// panelAnnotationAnnotation
			// 
			this.panelAnnotationAnnotation.Controls.Add(this.chkAnnotationAutoSizeText);
			this.panelAnnotationAnnotation.Controls.Add(this.panelAnnotationText);
			this.panelAnnotationAnnotation.Controls.Add(this.chkAnnotationVertical);
			this.panelAnnotationAnnotation.Name = "panelAnnotationAnnotation";
			this.panelAnnotationAnnotation.Location = new System.Drawing.Point(49, 0);
			this.panelAnnotationAnnotation.Size = new System.Drawing.Size(291, 480);
			// 
			// chkAnnotationAutoSizeText
			// 
			this.chkAnnotationAutoSizeText.Name = "chkAnnotationAutoSizeText";
			this.chkAnnotationAutoSizeText.Location = new System.Drawing.Point(6, 8);
			this.chkAnnotationAutoSizeText.Size = new System.Drawing.Size(277, 22);
			this.chkAnnotationAutoSizeText.Text = "Annotation Auto Size Text";
			this.chkAnnotationAutoSizeText.CheckStateChanged += new System.EventHandler(this.chkAnnotationAutoSizeText_CheckStateChanged);
			// 
			// panelAnnotationText
			// 
			this.panelAnnotationText.Controls.Add(this.txtAnnotationText);
			this.panelAnnotationText.Controls.Add(this.labelAnnotationText);
			this.panelAnnotationText.Controls.Add(this.lbAnnotations);
			this.panelAnnotationText.Controls.Add(this.btnAnnotationAdd);
			this.panelAnnotationText.Controls.Add(this.btnAnnotationDelete);
			this.panelAnnotationText.Controls.Add(this.lblAnnotations);
			this.panelAnnotationText.Name = "panelAnnotationText";
			this.panelAnnotationText.Location = new System.Drawing.Point(6, 36);
			this.panelAnnotationText.Size = new System.Drawing.Size(277, 30);
			// 
			// txtAnnotationText
			// 
			this.txtAnnotationText.Name = "txtAnnotationText";
			this.txtAnnotationText.Location = new System.Drawing.Point(248, 4);
			this.txtAnnotationText.Size = new System.Drawing.Size(150, 22);
			this.txtAnnotationText.TextChanged += new System.EventHandler(this.txtAnnotationText_TextChanged);
			// 
			// labelAnnotationText
			// 
			this.labelAnnotationText.Name = "labelAnnotationText";
			this.labelAnnotationText.Location = new System.Drawing.Point(4, 7);
			this.labelAnnotationText.Size = new System.Drawing.Size(118, 18);
			this.labelAnnotationText.Text = "Text";
			// 
			// chkAnnotationVertical
			// 
			this.chkAnnotationVertical.Name = "chkAnnotationVertical";
			this.chkAnnotationVertical.Location = new System.Drawing.Point(6, 72);
			this.chkAnnotationVertical.Size = new System.Drawing.Size(277, 22);
			this.chkAnnotationVertical.Text = "Annotation Vertical";
			this.chkAnnotationVertical.CheckStateChanged += new System.EventHandler(this.chkAnnotationVertical_CheckStateChanged);
			// 
			// lbAnnotations
			// 
			this.lbAnnotations.Name = "lbAnnotations";
			this.lbAnnotations.Location = new System.Drawing.Point(402, 4);
			this.lbAnnotations.Size = new System.Drawing.Size(80, 22);
			this.lbAnnotations.SelectedIndexChanged += new System.EventHandler(this.lbAnnotations_SelectedIndexChanged);
			// 
			// btnAnnotationAdd
			// 
			this.btnAnnotationAdd.Name = "btnAnnotationAdd";
			this.btnAnnotationAdd.Location = new System.Drawing.Point(486, 4);
			this.btnAnnotationAdd.Size = new System.Drawing.Size(80, 22);
			this.btnAnnotationAdd.Text = "Annotation Add";
			this.btnAnnotationAdd.Click += new System.EventHandler(this.btnAnnotationAdd_Click);
			// 
			// btnAnnotationDelete
			// 
			this.btnAnnotationDelete.Name = "btnAnnotationDelete";
			this.btnAnnotationDelete.Location = new System.Drawing.Point(570, 4);
			this.btnAnnotationDelete.Size = new System.Drawing.Size(80, 22);
			this.btnAnnotationDelete.Text = "Annotation Delete";
			this.btnAnnotationDelete.Click += new System.EventHandler(this.btnAnnotationDelete_Click);
			// 
			// lblAnnotations
			// 
			this.lblAnnotations.Name = "lblAnnotations";
			this.lblAnnotations.Location = new System.Drawing.Point(126, 7);
			this.lblAnnotations.Size = new System.Drawing.Size(118, 18);
			this.lblAnnotations.Text = "Annotations";
			// 
			// panelAnnotationsTextFormat
			// 
			this.panelAnnotationsTextFormat.Name = "panelAnnotationsTextFormat";
			this.panelAnnotationsTextFormat.Location = new System.Drawing.Point(49, 0);
			this.panelAnnotationsTextFormat.Size = new System.Drawing.Size(291, 480);
			// 
			// panelAnnotationsBackground
			// 
			this.panelAnnotationsBackground.Name = "panelAnnotationsBackground";
			this.panelAnnotationsBackground.Location = new System.Drawing.Point(49, 0);
			this.panelAnnotationsBackground.Size = new System.Drawing.Size(291, 480);
			// 
			// panelAnnotationsBorder
			// 
			this.panelAnnotationsBorder.Name = "panelAnnotationsBorder";
			this.panelAnnotationsBorder.Location = new System.Drawing.Point(49, 0);
			this.panelAnnotationsBorder.Size = new System.Drawing.Size(291, 480);
			// 
			// panelMarkers
			// 
			this.panelMarkers.Controls.Add(this.pictureBoxMarkersSymbolWhite);
			this.panelMarkers.Controls.Add(this.pictureBoxMarkersMarkerWhite);
			this.panelMarkers.Controls.Add(this.panelMarkerDataSeries);
			this.panelMarkers.Controls.Add(this.panelMarkersSymbol);
			this.panelMarkers.Controls.Add(this.panelMarkersMarker);
			this.panelMarkers.Name = "panelMarkers";
			this.panelMarkers.Location = new System.Drawing.Point(56, 10);
			this.panelMarkers.Size = new System.Drawing.Size(340, 480);
			// 
			// pictureBoxMarkersSymbolWhite
			// 
			this.pictureBoxMarkersSymbolWhite.Name = "pictureBoxMarkersSymbolWhite";
			this.pictureBoxMarkersSymbolWhite.Location = new System.Drawing.Point(0, 4);
			this.pictureBoxMarkersSymbolWhite.Size = new System.Drawing.Size(24, 96);
			this.pictureBoxMarkersSymbolWhite.VerticalText = "Markers Symbol";
			this.pictureBoxMarkersSymbolWhite.Click += new System.EventHandler(this.pictureBoxMarkersSymbolWhite_Click);
			// 
			// pictureBoxMarkersMarkerWhite
			// 
			this.pictureBoxMarkersMarkerWhite.Name = "pictureBoxMarkersMarkerWhite";
			this.pictureBoxMarkersMarkerWhite.Location = new System.Drawing.Point(24, 4);
			this.pictureBoxMarkersMarkerWhite.Size = new System.Drawing.Size(24, 96);
			this.pictureBoxMarkersMarkerWhite.VerticalText = "Markers Marker";
			this.pictureBoxMarkersMarkerWhite.Click += new System.EventHandler(this.pictureBoxMarkersMarkerWhite_Click);
			// 
			// panelMarkerDataSeries
			// 
			this.panelMarkerDataSeries.Controls.Add(this.panelMarkerColorList);
			this.panelMarkerDataSeries.Controls.Add(this.labelMarkerDataSeries);
			this.panelMarkerDataSeries.Name = "panelMarkerDataSeries";
			this.panelMarkerDataSeries.Location = new System.Drawing.Point(49, 0);
			this.panelMarkerDataSeries.Size = new System.Drawing.Size(291, 480);
			// 
			// panelMarkerColorList
			// 
			this.panelMarkerColorList.Controls.Add(this.dataGridMarkerColorList);
			this.panelMarkerColorList.Name = "panelMarkerColorList";
			this.panelMarkerColorList.Location = new System.Drawing.Point(6, 8);
			this.panelMarkerColorList.Size = new System.Drawing.Size(277, 320);
			// 
			// dataGridMarkerColorList
			// 
			this.dataGridMarkerColorList.Name = "dataGridMarkerColorList";
			this.dataGridMarkerColorList.Location = new System.Drawing.Point(0, 0);
			this.dataGridMarkerColorList.Size = new System.Drawing.Size(277, 320);
			this.dataGridMarkerColorList.Dock = System.Windows.Forms.DockStyle.Fill;
			this.dataGridMarkerColorList.CaptionVisible = false;
			// 
			// labelMarkerDataSeries
			// 
			this.labelMarkerDataSeries.Name = "labelMarkerDataSeries";
			this.labelMarkerDataSeries.Location = new System.Drawing.Point(6, 334);
			this.labelMarkerDataSeries.Size = new System.Drawing.Size(277, 18);
			this.labelMarkerDataSeries.Text = "Series";
			// 
			// panelMarkersSymbol
			// 
			this.panelMarkersSymbol.Controls.Add(this.radioButtonSymbol);
			this.panelMarkersSymbol.Controls.Add(this.radioButtonPattern);
			this.panelMarkersSymbol.Controls.Add(this.chkSymbolOn);
			this.panelMarkersSymbol.Controls.Add(this.panelMarkerSymbolSize);
			this.panelMarkersSymbol.Name = "panelMarkersSymbol";
			this.panelMarkersSymbol.Location = new System.Drawing.Point(49, 0);
			this.panelMarkersSymbol.Size = new System.Drawing.Size(291, 480);
			// 
			// radioButtonSymbol
			// 
			this.radioButtonSymbol.Name = "radioButtonSymbol";
			this.radioButtonSymbol.Location = new System.Drawing.Point(6, 8);
			this.radioButtonSymbol.Size = new System.Drawing.Size(277, 22);
			this.radioButtonSymbol.Text = "Symbol";
			this.radioButtonSymbol.CheckedChanged += new System.EventHandler(this.radioButtonSymbol_CheckedChanged);
			// 
			// radioButtonPattern
			// 
			this.radioButtonPattern.Name = "radioButtonPattern";
			this.radioButtonPattern.Location = new System.Drawing.Point(6, 36);
			this.radioButtonPattern.Size = new System.Drawing.Size(277, 22);
			this.radioButtonPattern.Text = "Pattern";
			this.radioButtonPattern.CheckedChanged += new System.EventHandler(this.radioButtonPattern_CheckedChanged);
			// 
			// chkSymbolOn
			// 
			this.chkSymbolOn.Name = "chkSymbolOn";
			this.chkSymbolOn.Location = new System.Drawing.Point(6, 64);
			this.chkSymbolOn.Size = new System.Drawing.Size(277, 22);
			this.chkSymbolOn.Text = "Symbol On";
			this.chkSymbolOn.CheckStateChanged += new System.EventHandler(this.chkSymbolOn_CheckStateChanged);
			// 
			// panelMarkerSymbolSize
			// 
			this.panelMarkerSymbolSize.Controls.Add(this.txtSymbolSize);
			this.panelMarkerSymbolSize.Controls.Add(this.sliderSymbolSize);
			this.panelMarkerSymbolSize.Controls.Add(this.lblSymbolSize);
			this.panelMarkerSymbolSize.Name = "panelMarkerSymbolSize";
			this.panelMarkerSymbolSize.Location = new System.Drawing.Point(6, 92);
			this.panelMarkerSymbolSize.Size = new System.Drawing.Size(277, 30);
			// 
			// txtSymbolSize
			// 
			this.txtSymbolSize.Name = "txtSymbolSize";
			this.txtSymbolSize.Location = new System.Drawing.Point(126, 4);
			this.txtSymbolSize.Size = new System.Drawing.Size(40, 22);
			this.txtSymbolSize.TextChanged += new System.EventHandler(this.txtSymbolSize_TextChanged);
			// 
			// sliderSymbolSize
			// 
			this.sliderSymbolSize.Name = "sliderSymbolSize";
			this.sliderSymbolSize.Location = new System.Drawing.Point(170, 2);
			this.sliderSymbolSize.Size = new System.Drawing.Size(90, 26);
			this.sliderSymbolSize.Minimum = 1;
			this.sliderSymbolSize.Maximum = 45;
			this.sliderSymbolSize.TickStyle = System.Windows.Forms.TickStyle.None;
			this.sliderSymbolSize.AutoSize = false;
			this.sliderSymbolSize.Scroll += new System.EventHandler(this.sliderSymbolSize_Scroll);
			// 
			// lblSymbolSize
			// 
			this.lblSymbolSize.Name = "lblSymbolSize";
			this.lblSymbolSize.Location = new System.Drawing.Point(4, 7);
			this.lblSymbolSize.Size = new System.Drawing.Size(118, 18);
			this.lblSymbolSize.Text = "Size";
			// 
			// panelMarkersMarker
			// 
			this.panelMarkersMarker.Controls.Add(this.chkMarkersOutlineOn);
			this.panelMarkersMarker.Controls.Add(this.chkMarkerLabelsOn);
			this.panelMarkersMarker.Controls.Add(this.panelMarkerLinethickness);
			this.panelMarkersMarker.Controls.Add(this.panelMarkerOutlineThickness);
			this.panelMarkersMarker.Name = "panelMarkersMarker";
			this.panelMarkersMarker.Location = new System.Drawing.Point(49, 0);
			this.panelMarkersMarker.Size = new System.Drawing.Size(291, 480);
			// 
			// chkMarkersOutlineOn
			// 
			this.chkMarkersOutlineOn.Name = "chkMarkersOutlineOn";
			this.chkMarkersOutlineOn.Location = new System.Drawing.Point(6, 8);
			this.chkMarkersOutlineOn.Size = new System.Drawing.Size(277, 22);
			this.chkMarkersOutlineOn.Text = "Markers Outline On";
			this.chkMarkersOutlineOn.CheckStateChanged += new System.EventHandler(this.chkMarkersOutlineOn_CheckStateChanged);
			// 
			// chkMarkerLabelsOn
			// 
			this.chkMarkerLabelsOn.Name = "chkMarkerLabelsOn";
			this.chkMarkerLabelsOn.Location = new System.Drawing.Point(6, 36);
			this.chkMarkerLabelsOn.Size = new System.Drawing.Size(277, 22);
			this.chkMarkerLabelsOn.Text = "Marker Labels On";
			this.chkMarkerLabelsOn.CheckStateChanged += new System.EventHandler(this.chkMarkerLabelsOn_CheckStateChanged);
			// 
			// panelMarkerLinethickness
			// 
			this.panelMarkerLinethickness.Controls.Add(this.lblMarkerLineThickness);
			this.panelMarkerLinethickness.Controls.Add(this.sliderMarkerLineThickness);
			this.panelMarkerLinethickness.Controls.Add(this.txtMarkerLineThickness);
			this.panelMarkerLinethickness.Name = "panelMarkerLinethickness";
			this.panelMarkerLinethickness.Location = new System.Drawing.Point(6, 64);
			this.panelMarkerLinethickness.Size = new System.Drawing.Size(277, 30);
			// 
			// lblMarkerLineThickness
			// 
			this.lblMarkerLineThickness.Name = "lblMarkerLineThickness";
			this.lblMarkerLineThickness.Location = new System.Drawing.Point(4, 7);
			this.lblMarkerLineThickness.Size = new System.Drawing.Size(118, 18);
			this.lblMarkerLineThickness.Text = "Line Thickness";
			// 
			// sliderMarkerLineThickness
			// 
			this.sliderMarkerLineThickness.Name = "sliderMarkerLineThickness";
			this.sliderMarkerLineThickness.Location = new System.Drawing.Point(126, 2);
			this.sliderMarkerLineThickness.Size = new System.Drawing.Size(90, 26);
			this.sliderMarkerLineThickness.Minimum = 1;
			this.sliderMarkerLineThickness.Maximum = 10;
			this.sliderMarkerLineThickness.TickStyle = System.Windows.Forms.TickStyle.None;
			this.sliderMarkerLineThickness.AutoSize = false;
			this.sliderMarkerLineThickness.Scroll += new System.EventHandler(this.sliderMarkerLineThickness_Scroll);
			// 
			// txtMarkerLineThickness
			// 
			this.txtMarkerLineThickness.Name = "txtMarkerLineThickness";
			this.txtMarkerLineThickness.Location = new System.Drawing.Point(220, 4);
			this.txtMarkerLineThickness.Size = new System.Drawing.Size(40, 22);
			this.txtMarkerLineThickness.TextChanged += new System.EventHandler(this.txtMarkerLineThickness_TextChanged);
			// 
			// panelMarkerOutlineThickness
			// 
			this.panelMarkerOutlineThickness.Controls.Add(this.lblMarkerOutlineThickness);
			this.panelMarkerOutlineThickness.Controls.Add(this.sliderMarkerOutlineThickness);
			this.panelMarkerOutlineThickness.Controls.Add(this.txtMarkerOutlineThickness);
			this.panelMarkerOutlineThickness.Name = "panelMarkerOutlineThickness";
			this.panelMarkerOutlineThickness.Location = new System.Drawing.Point(6, 100);
			this.panelMarkerOutlineThickness.Size = new System.Drawing.Size(277, 30);
			// 
			// lblMarkerOutlineThickness
			// 
			this.lblMarkerOutlineThickness.Name = "lblMarkerOutlineThickness";
			this.lblMarkerOutlineThickness.Location = new System.Drawing.Point(4, 7);
			this.lblMarkerOutlineThickness.Size = new System.Drawing.Size(118, 18);
			this.lblMarkerOutlineThickness.Text = "Outline Thickness";
			// 
			// sliderMarkerOutlineThickness
			// 
			this.sliderMarkerOutlineThickness.Name = "sliderMarkerOutlineThickness";
			this.sliderMarkerOutlineThickness.Location = new System.Drawing.Point(126, 2);
			this.sliderMarkerOutlineThickness.Size = new System.Drawing.Size(90, 26);
			this.sliderMarkerOutlineThickness.Minimum = 1;
			this.sliderMarkerOutlineThickness.Maximum = 10;
			this.sliderMarkerOutlineThickness.TickStyle = System.Windows.Forms.TickStyle.None;
			this.sliderMarkerOutlineThickness.AutoSize = false;
			this.sliderMarkerOutlineThickness.Scroll += new System.EventHandler(this.sliderMarkerOutlineThickness_Scroll);
			// 
			// txtMarkerOutlineThickness
			// 
			this.txtMarkerOutlineThickness.Name = "txtMarkerOutlineThickness";
			this.txtMarkerOutlineThickness.Location = new System.Drawing.Point(220, 4);
			this.txtMarkerOutlineThickness.Size = new System.Drawing.Size(40, 22);
			this.txtMarkerOutlineThickness.TextChanged += new System.EventHandler(this.txtMarkerOutlineThickness_TextChanged);
			// 
			// panelTitlesTab
			// 
			this.panelTitlesTab.Controls.Add(this.pictureBoxChartTitleBackground);
			this.panelTitlesTab.Controls.Add(this.pictureBoxBottomTitle);
			this.panelTitlesTab.Controls.Add(this.pictureBoxChartTitle);
			this.panelTitlesTab.Controls.Add(this.pictureBoxLeftTitle);
			this.panelTitlesTab.Controls.Add(this.pictureBoxChartTitleBorder);
			this.panelTitlesTab.Name = "panelTitlesTab";
			this.panelTitlesTab.Location = new System.Drawing.Point(9, 22);
			this.panelTitlesTab.Size = new System.Drawing.Size(48, 458);
			// 
			// pictureBoxChartTitleBackground
			// 
			this.pictureBoxChartTitleBackground.Name = "pictureBoxChartTitleBackground";
			this.pictureBoxChartTitleBackground.Location = new System.Drawing.Point(0, 4);
			this.pictureBoxChartTitleBackground.Size = new System.Drawing.Size(24, 96);
			this.pictureBoxChartTitleBackground.VerticalText = "Chart Title Background";
			this.pictureBoxChartTitleBackground.Click += new System.EventHandler(this.pictureBoxChartTitleBackground_Click);
			// 
			// pictureBoxBottomTitle
			// 
			this.pictureBoxBottomTitle.Name = "pictureBoxBottomTitle";
			this.pictureBoxBottomTitle.Location = new System.Drawing.Point(24, 4);
			this.pictureBoxBottomTitle.Size = new System.Drawing.Size(24, 96);
			this.pictureBoxBottomTitle.VerticalText = "Bottom Title";
			this.pictureBoxBottomTitle.Click += new System.EventHandler(this.pictureBoxBottomTitle_Click);
			// 
			// pictureBoxChartTitle
			// 
			this.pictureBoxChartTitle.Name = "pictureBoxChartTitle";
			this.pictureBoxChartTitle.Location = new System.Drawing.Point(0, 104);
			this.pictureBoxChartTitle.Size = new System.Drawing.Size(24, 96);
			this.pictureBoxChartTitle.VerticalText = "Chart Title";
			this.pictureBoxChartTitle.Click += new System.EventHandler(this.pictureBoxChartTitle_Click);
			// 
			// pictureBoxLeftTitle
			// 
			this.pictureBoxLeftTitle.Name = "pictureBoxLeftTitle";
			this.pictureBoxLeftTitle.Location = new System.Drawing.Point(24, 104);
			this.pictureBoxLeftTitle.Size = new System.Drawing.Size(24, 96);
			this.pictureBoxLeftTitle.VerticalText = "Left Title";
			this.pictureBoxLeftTitle.Click += new System.EventHandler(this.pictureBoxLeftTitle_Click);
			// 
			// pictureBoxChartTitleBorder
			// 
			this.pictureBoxChartTitleBorder.Name = "pictureBoxChartTitleBorder";
			this.pictureBoxChartTitleBorder.Location = new System.Drawing.Point(0, 204);
			this.pictureBoxChartTitleBorder.Size = new System.Drawing.Size(24, 96);
			this.pictureBoxChartTitleBorder.VerticalText = "Chart Title Border";
			this.pictureBoxChartTitleBorder.Click += new System.EventHandler(this.pictureBoxChartTitleBorder_Click);
			// 
			// panelLegends
			// 
			this.panelLegends.Controls.Add(this.pictureBoxLegendTextFormat);
			this.panelLegends.Controls.Add(this.pictureBoxLegendsBorder);
			this.panelLegends.Controls.Add(this.pictureBoxLegendsLegend);
			this.panelLegends.Controls.Add(this.pictureBoxLegendsBackground);
			this.panelLegends.Controls.Add(this.panelLegendsLegend);
			this.panelLegends.Controls.Add(this.panelLegendBackground);
			this.panelLegends.Controls.Add(this.panelLegendBorder);
			this.panelLegends.Controls.Add(this.panelLegendTextFormat);
			this.panelLegends.Name = "panelLegends";
			this.panelLegends.Location = new System.Drawing.Point(56, 10);
			this.panelLegends.Size = new System.Drawing.Size(340, 480);
			// 
			// pictureBoxLegendTextFormat
			// 
			this.pictureBoxLegendTextFormat.Name = "pictureBoxLegendTextFormat";
			this.pictureBoxLegendTextFormat.Location = new System.Drawing.Point(0, 4);
			this.pictureBoxLegendTextFormat.Size = new System.Drawing.Size(24, 96);
			this.pictureBoxLegendTextFormat.VerticalText = "Legend Text Format";
			this.pictureBoxLegendTextFormat.Click += new System.EventHandler(this.pictureBoxLegendTextFormat_Click);
			// 
			// pictureBoxLegendsBorder
			// 
			this.pictureBoxLegendsBorder.Name = "pictureBoxLegendsBorder";
			this.pictureBoxLegendsBorder.Location = new System.Drawing.Point(24, 4);
			this.pictureBoxLegendsBorder.Size = new System.Drawing.Size(24, 96);
			this.pictureBoxLegendsBorder.VerticalText = "Legends Border";
			this.pictureBoxLegendsBorder.Click += new System.EventHandler(this.pictureBoxLegendsBorder_Click);
			// 
			// pictureBoxLegendsLegend
			// 
			this.pictureBoxLegendsLegend.Name = "pictureBoxLegendsLegend";
			this.pictureBoxLegendsLegend.Location = new System.Drawing.Point(0, 104);
			this.pictureBoxLegendsLegend.Size = new System.Drawing.Size(24, 96);
			this.pictureBoxLegendsLegend.VerticalText = "Legends Legend";
			this.pictureBoxLegendsLegend.Click += new System.EventHandler(this.pictureBoxLegendsLegend_Click);
			// 
			// pictureBoxLegendsBackground
			// 
			this.pictureBoxLegendsBackground.Name = "pictureBoxLegendsBackground";
			this.pictureBoxLegendsBackground.Location = new System.Drawing.Point(24, 104);
			this.pictureBoxLegendsBackground.Size = new System.Drawing.Size(24, 96);
			this.pictureBoxLegendsBackground.VerticalText = "Legends Background";
			this.pictureBoxLegendsBackground.Click += new System.EventHandler(this.pictureBoxLegendsBackground_Click);
			// 
			// panelLegendsLegend
			// 
			this.panelLegendsLegend.Controls.Add(this.panelLegendIconHeightBack);
			this.panelLegendsLegend.Controls.Add(this.panelLegendIconWidthBack);
			this.panelLegendsLegend.Controls.Add(this.lbDataSeriesText);
			this.panelLegendsLegend.Controls.Add(this.lblDataSeriesText);
			this.panelLegendsLegend.Controls.Add(this.chkLegendAutoTextColor);
			this.panelLegendsLegend.Controls.Add(this.chkLegendHorizontalcheck);
			this.panelLegendsLegend.Controls.Add(this.chkLegendOnCheck);
			this.panelLegendsLegend.Controls.Add(this.txtDataSeriesText);
			this.panelLegendsLegend.Controls.Add(this.panelLegendsIconAlignmentBack);
			this.panelLegendsLegend.Controls.Add(this.panelLegendsNoOfColumnsBack);
			this.panelLegendsLegend.Controls.Add(this.panelLegendsIconsTypeBack);
			this.panelLegendsLegend.Name = "panelLegendsLegend";
			this.panelLegendsLegend.Location = new System.Drawing.Point(49, 0);
			this.panelLegendsLegend.Size = new System.Drawing.Size(291, 480);
			// 
			// panelLegendIconHeightBack
			// 
			this.panelLegendIconHeightBack.Controls.Add(this.sliderIconHeight);
			this.panelLegendIconHeightBack.Controls.Add(this.lblIconHeight);
			this.panelLegendIconHeightBack.Controls.Add(this.txtLegendIconHeight);
			this.panelLegendIconHeightBack.Name = "panelLegendIconHeightBack";
			this.panelLegendIconHeightBack.Location = new System.Drawing.Point(6, 8);
			this.panelLegendIconHeightBack.Size = new System.Drawing.Size(277, 30);
			// 
			// sliderIconHeight
			// 
			this.sliderIconHeight.Name = "sliderIconHeight";
			this.sliderIconHeight.Location = new System.Drawing.Point(126, 2);
			this.sliderIconHeight.Size = new System.Drawing.Size(90, 26);
			this.sliderIconHeight.Minimum = 1;
			this.sliderIconHeight.Maximum = 45;
			this.sliderIconHeight.TickStyle = System.Windows.Forms.TickStyle.None;
			this.sliderIconHeight.AutoSize = false;
			this.sliderIconHeight.Scroll += new System.EventHandler(this.sliderIconHeight_Scroll);
			// 
			// lblIconHeight
			// 
			this.lblIconHeight.Name = "lblIconHeight";
			this.lblIconHeight.Location = new System.Drawing.Point(4, 7);
			this.lblIconHeight.Size = new System.Drawing.Size(118, 18);
			this.lblIconHeight.Text = "Icon Height";
			// 
			// txtLegendIconHeight
			// 
			this.txtLegendIconHeight.Name = "txtLegendIconHeight";
			this.txtLegendIconHeight.Location = new System.Drawing.Point(220, 4);
			this.txtLegendIconHeight.Size = new System.Drawing.Size(40, 22);
			this.txtLegendIconHeight.TextChanged += new System.EventHandler(this.txtLegendIconHeight_TextChanged);
			// 
			// panelLegendIconWidthBack
			// 
			this.panelLegendIconWidthBack.Controls.Add(this.sliderIconWidth);
			this.panelLegendIconWidthBack.Controls.Add(this.lblIconWidth);
			this.panelLegendIconWidthBack.Controls.Add(this.txtLagendIconWidth);
			this.panelLegendIconWidthBack.Name = "panelLegendIconWidthBack";
			this.panelLegendIconWidthBack.Location = new System.Drawing.Point(6, 44);
			this.panelLegendIconWidthBack.Size = new System.Drawing.Size(277, 30);
			// 
			// sliderIconWidth
			// 
			this.sliderIconWidth.Name = "sliderIconWidth";
			this.sliderIconWidth.Location = new System.Drawing.Point(126, 2);
			this.sliderIconWidth.Size = new System.Drawing.Size(90, 26);
			this.sliderIconWidth.Minimum = 1;
			this.sliderIconWidth.Maximum = 45;
			this.sliderIconWidth.TickStyle = System.Windows.Forms.TickStyle.None;
			this.sliderIconWidth.AutoSize = false;
			this.sliderIconWidth.Scroll += new System.EventHandler(this.sliderIconWidth_Scroll);
			// 
			// lblIconWidth
			// 
			this.lblIconWidth.Name = "lblIconWidth";
			this.lblIconWidth.Location = new System.Drawing.Point(4, 7);
			this.lblIconWidth.Size = new System.Drawing.Size(118, 18);
			this.lblIconWidth.Text = "Icon Width";
			// 
			// txtLagendIconWidth
			// 
			this.txtLagendIconWidth.Name = "txtLagendIconWidth";
			this.txtLagendIconWidth.Location = new System.Drawing.Point(220, 4);
			this.txtLagendIconWidth.Size = new System.Drawing.Size(40, 22);
			this.txtLagendIconWidth.TextChanged += new System.EventHandler(this.txtLagendIconWidth_TextChanged);
			// 
			// lbDataSeriesText
			// 
			this.lbDataSeriesText.Name = "lbDataSeriesText";
			this.lbDataSeriesText.Location = new System.Drawing.Point(6, 80);
			this.lbDataSeriesText.Size = new System.Drawing.Size(277, 84);
			this.lbDataSeriesText.SelectedIndexChanged += new System.EventHandler(this.lbDataSeriesText_SelectedIndexChanged);
			// 
			// lblDataSeriesText
			// 
			this.lblDataSeriesText.Name = "lblDataSeriesText";
			this.lblDataSeriesText.Location = new System.Drawing.Point(6, 170);
			this.lblDataSeriesText.Size = new System.Drawing.Size(277, 18);
			this.lblDataSeriesText.Text = "Data Series Text";
			// 
			// chkLegendAutoTextColor
			// 
			this.chkLegendAutoTextColor.Name = "chkLegendAutoTextColor";
			this.chkLegendAutoTextColor.Location = new System.Drawing.Point(6, 194);
			this.chkLegendAutoTextColor.Size = new System.Drawing.Size(277, 22);
			this.chkLegendAutoTextColor.Text = "Legend Auto Text Color";
			this.chkLegendAutoTextColor.CheckedChanged += new System.EventHandler(this.chkLegendAutoTextColor_CheckedChanged);
			// 
			// chkLegendHorizontalcheck
			// 
			this.chkLegendHorizontalcheck.Name = "chkLegendHorizontalcheck";
			this.chkLegendHorizontalcheck.Location = new System.Drawing.Point(6, 222);
			this.chkLegendHorizontalcheck.Size = new System.Drawing.Size(277, 22);
			this.chkLegendHorizontalcheck.Text = "Legend Horizontalcheck";
			this.chkLegendHorizontalcheck.CheckStateChanged += new System.EventHandler(this.chkLegendHorizontalcheck_CheckStateChanged);
			// 
			// chkLegendOnCheck
			// 
			this.chkLegendOnCheck.Name = "chkLegendOnCheck";
			this.chkLegendOnCheck.Location = new System.Drawing.Point(6, 250);
			this.chkLegendOnCheck.Size = new System.Drawing.Size(277, 22);
			this.chkLegendOnCheck.Text = "Legend On Check";
			this.chkLegendOnCheck.CheckStateChanged += new System.EventHandler(this.chkLegendOnCheck_CheckStateChanged);
			// 
			// txtDataSeriesText
			// 
			this.txtDataSeriesText.Name = "txtDataSeriesText";
			this.txtDataSeriesText.Location = new System.Drawing.Point(6, 278);
			this.txtDataSeriesText.Size = new System.Drawing.Size(277, 22);
			this.txtDataSeriesText.TextChanged += new System.EventHandler(this.txtDataSeriesText_TextChanged);
			// 
			// panelLegendsIconAlignmentBack
			// 
			this.panelLegendsIconAlignmentBack.Controls.Add(this.cboIconAlignment);
			this.panelLegendsIconAlignmentBack.Controls.Add(this.lblIconAlignment);
			this.panelLegendsIconAlignmentBack.Name = "panelLegendsIconAlignmentBack";
			this.panelLegendsIconAlignmentBack.Location = new System.Drawing.Point(6, 306);
			this.panelLegendsIconAlignmentBack.Size = new System.Drawing.Size(277, 30);
			// 
			// cboIconAlignment
			// 
			this.cboIconAlignment.Name = "cboIconAlignment";
			this.cboIconAlignment.Location = new System.Drawing.Point(126, 4);
			this.cboIconAlignment.Size = new System.Drawing.Size(150, 22);
			this.cboIconAlignment.Items.AddRange(new object[] { "LeftTop", "LeftCenter", "LeftBottom", "CenterTop", "CenterBottom", "RightTop", "RightCenter", "RightBottom" });
			this.cboIconAlignment.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cboIconAlignment.SelectedIndexChanged += new System.EventHandler(this.cboIconAlignment_SelectedIndexChanged);
			// 
			// lblIconAlignment
			// 
			this.lblIconAlignment.Name = "lblIconAlignment";
			this.lblIconAlignment.Location = new System.Drawing.Point(4, 7);
			this.lblIconAlignment.Size = new System.Drawing.Size(118, 18);
			this.lblIconAlignment.Text = "Icon Alignment";
			// 
			// panelLegendsNoOfColumnsBack
			// 
			this.panelLegendsNoOfColumnsBack.Controls.Add(this.txtNoOfColumns);
			this.panelLegendsNoOfColumnsBack.Controls.Add(this.lblNoOfColumns);
			this.panelLegendsNoOfColumnsBack.Name = "panelLegendsNoOfColumnsBack";
			this.panelLegendsNoOfColumnsBack.Location = new System.Drawing.Point(6, 342);
			this.panelLegendsNoOfColumnsBack.Size = new System.Drawing.Size(277, 30);
			// 
			// txtNoOfColumns
			// 
			this.txtNoOfColumns.Name = "txtNoOfColumns";
			this.txtNoOfColumns.Location = new System.Drawing.Point(126, 4);
			this.txtNoOfColumns.Size = new System.Drawing.Size(150, 22);
			this.txtNoOfColumns.TextChanged += new System.EventHandler(this.txtNoOfColumns_TextChanged);
			// 
			// lblNoOfColumns
			// 
			this.lblNoOfColumns.Name = "lblNoOfColumns";
			this.lblNoOfColumns.Location = new System.Drawing.Point(4, 7);
			this.lblNoOfColumns.Size = new System.Drawing.Size(118, 18);
			this.lblNoOfColumns.Text = "Number of Columns";
			// 
			// panelLegendsIconsTypeBack
			// 
			this.panelLegendsIconsTypeBack.Controls.Add(this.cboIconType);
			this.panelLegendsIconsTypeBack.Controls.Add(this.lblIconType);
			this.panelLegendsIconsTypeBack.Name = "panelLegendsIconsTypeBack";
			this.panelLegendsIconsTypeBack.Location = new System.Drawing.Point(6, 378);
			this.panelLegendsIconsTypeBack.Size = new System.Drawing.Size(277, 30);
			// 
			// cboIconType
			// 
			this.cboIconType.Name = "cboIconType";
			this.cboIconType.Location = new System.Drawing.Point(126, 4);
			this.cboIconType.Size = new System.Drawing.Size(150, 22);
			this.cboIconType.Items.AddRange(new object[] { "IconsOn", "BoxesOn", "Off" });
			this.cboIconType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cboIconType.SelectedIndexChanged += new System.EventHandler(this.cboIconType_SelectedIndexChanged);
			// 
			// lblIconType
			// 
			this.lblIconType.Name = "lblIconType";
			this.lblIconType.Location = new System.Drawing.Point(4, 7);
			this.lblIconType.Size = new System.Drawing.Size(118, 18);
			this.lblIconType.Text = "Icon Type";
			// 
			// panelLegendBackground
			// 
			this.panelLegendBackground.Name = "panelLegendBackground";
			this.panelLegendBackground.Location = new System.Drawing.Point(49, 0);
			this.panelLegendBackground.Size = new System.Drawing.Size(291, 480);
			// 
			// panelLegendBorder
			// 
			this.panelLegendBorder.Name = "panelLegendBorder";
			this.panelLegendBorder.Location = new System.Drawing.Point(49, 0);
			this.panelLegendBorder.Size = new System.Drawing.Size(291, 480);
			// 
			// panelLegendTextFormat
			// 
			this.panelLegendTextFormat.Name = "panelLegendTextFormat";
			this.panelLegendTextFormat.Location = new System.Drawing.Point(49, 0);
			this.panelLegendTextFormat.Size = new System.Drawing.Size(291, 480);
			// 
			// panelGeneral
			// 
			this.panelGeneral.Controls.Add(this.panelGeneralTab);
			this.panelGeneral.Name = "panelGeneral";
			this.panelGeneral.Location = new System.Drawing.Point(56, 10);
			this.panelGeneral.Size = new System.Drawing.Size(340, 480);
			// 
			// panelGeneralTab
			// 
			this.panelGeneralTab.Controls.Add(this.panelTemplates);
			this.panelGeneralTab.Controls.Add(this.panelGenChartType);
			this.panelGeneralTab.Controls.Add(this.panelGenChartTitle);
			this.panelGeneralTab.Controls.Add(this.panelGenLeftTitle);
			this.panelGeneralTab.Controls.Add(this.panelGenBottomTitle);
			this.panelGeneralTab.Controls.Add(this.panelGenLegend);
			this.panelGeneralTab.Controls.Add(this.panelGenColor);
			this.panelGeneralTab.Controls.Add(this.panelGenQuickLayout);
			this.panelGeneralTab.Name = "panelGeneralTab";
			this.panelGeneralTab.Location = new System.Drawing.Point(0, 0);
			this.panelGeneralTab.Size = new System.Drawing.Size(340, 480);
			// 
			// panelTemplates
			// 
			this.panelTemplates.Controls.Add(this.cboTemplates);
			this.panelTemplates.Controls.Add(this.labelTemplates);
			this.panelTemplates.Name = "panelTemplates";
			this.panelTemplates.Location = new System.Drawing.Point(6, 8);
			this.panelTemplates.Size = new System.Drawing.Size(326, 30);
			// 
			// cboTemplates
			// 
			this.cboTemplates.Name = "cboTemplates";
			this.cboTemplates.Location = new System.Drawing.Point(126, 4);
			this.cboTemplates.Size = new System.Drawing.Size(150, 22);
			this.cboTemplates.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cboTemplates.SelectedIndexChanged += new System.EventHandler(this.cboTemplates_SelectedIndexChanged);
			// 
			// labelTemplates
			// 
			this.labelTemplates.Name = "labelTemplates";
			this.labelTemplates.Location = new System.Drawing.Point(4, 7);
			this.labelTemplates.Size = new System.Drawing.Size(118, 18);
			this.labelTemplates.Text = "Templates";
			// 
			// panelGenChartType
			// 
			this.panelGenChartType.Controls.Add(this.cboChartType);
			this.panelGenChartType.Controls.Add(this.labelChartType);
			this.panelGenChartType.Name = "panelGenChartType";
			this.panelGenChartType.Location = new System.Drawing.Point(6, 44);
			this.panelGenChartType.Size = new System.Drawing.Size(326, 30);
			// 
			// cboChartType
			// 
			this.cboChartType.Name = "cboChartType";
			this.cboChartType.Location = new System.Drawing.Point(126, 4);
			this.cboChartType.Size = new System.Drawing.Size(150, 22);
			this.cboChartType.SelectedIndexChanged += new System.EventHandler(this.cboChartType_SelectedIndexChanged);
			// 
			// labelChartType
			// 
			this.labelChartType.Name = "labelChartType";
			this.labelChartType.Location = new System.Drawing.Point(4, 7);
			this.labelChartType.Size = new System.Drawing.Size(118, 18);
			this.labelChartType.Text = "Chart Type";
			// 
			// panelGenChartTitle
			// 
			this.panelGenChartTitle.Controls.Add(this.txtChartTitle);
			this.panelGenChartTitle.Controls.Add(this.lblChartTitle);
			this.panelGenChartTitle.Name = "panelGenChartTitle";
			this.panelGenChartTitle.Location = new System.Drawing.Point(6, 80);
			this.panelGenChartTitle.Size = new System.Drawing.Size(326, 30);
			// 
			// txtChartTitle
			// 
			this.txtChartTitle.Name = "txtChartTitle";
			this.txtChartTitle.Location = new System.Drawing.Point(126, 4);
			this.txtChartTitle.Size = new System.Drawing.Size(150, 22);
			this.txtChartTitle.TextChanged += new System.EventHandler(this.txtChartTitle_TextChanged);
			// 
			// lblChartTitle
			// 
			this.lblChartTitle.Name = "lblChartTitle";
			this.lblChartTitle.Location = new System.Drawing.Point(4, 7);
			this.lblChartTitle.Size = new System.Drawing.Size(118, 18);
			this.lblChartTitle.Text = "Chart Title";
			// 
			// panelGenLeftTitle
			// 
			this.panelGenLeftTitle.Controls.Add(this.txtLeftTitle);
			this.panelGenLeftTitle.Controls.Add(this.lblLeftTitle);
			this.panelGenLeftTitle.Name = "panelGenLeftTitle";
			this.panelGenLeftTitle.Location = new System.Drawing.Point(6, 116);
			this.panelGenLeftTitle.Size = new System.Drawing.Size(326, 30);
			// 
			// txtLeftTitle
			// 
			this.txtLeftTitle.Name = "txtLeftTitle";
			this.txtLeftTitle.Location = new System.Drawing.Point(126, 4);
			this.txtLeftTitle.Size = new System.Drawing.Size(150, 22);
			this.txtLeftTitle.TextChanged += new System.EventHandler(this.txtLeftTitle_TextChanged);
			// 
			// lblLeftTitle
			// 
			this.lblLeftTitle.Name = "lblLeftTitle";
			this.lblLeftTitle.Location = new System.Drawing.Point(4, 7);
			this.lblLeftTitle.Size = new System.Drawing.Size(118, 18);
			this.lblLeftTitle.Text = "Left Title";
			// 
			// panelGenBottomTitle
			// 
			this.panelGenBottomTitle.Controls.Add(this.txtBottomTitle);
			this.panelGenBottomTitle.Controls.Add(this.lblBottomTitle);
			this.panelGenBottomTitle.Name = "panelGenBottomTitle";
			this.panelGenBottomTitle.Location = new System.Drawing.Point(6, 152);
			this.panelGenBottomTitle.Size = new System.Drawing.Size(326, 30);
			// 
			// txtBottomTitle
			// 
			this.txtBottomTitle.Name = "txtBottomTitle";
			this.txtBottomTitle.Location = new System.Drawing.Point(126, 4);
			this.txtBottomTitle.Size = new System.Drawing.Size(150, 22);
			this.txtBottomTitle.TextChanged += new System.EventHandler(this.txtBottomTitle_TextChanged);
			// 
			// lblBottomTitle
			// 
			this.lblBottomTitle.Name = "lblBottomTitle";
			this.lblBottomTitle.Location = new System.Drawing.Point(4, 7);
			this.lblBottomTitle.Size = new System.Drawing.Size(118, 18);
			this.lblBottomTitle.Text = "Bottom Title";
			// 
			// panelGenLegend
			// 
			this.panelGenLegend.Controls.Add(this.chkLegendHorizontal);
			this.panelGenLegend.Controls.Add(this.lblLegend);
			this.panelGenLegend.Controls.Add(this.chkLegendOn);
			this.panelGenLegend.Name = "panelGenLegend";
			this.panelGenLegend.Location = new System.Drawing.Point(6, 188);
			this.panelGenLegend.Size = new System.Drawing.Size(326, 30);
			// 
			// chkLegendHorizontal
			// 
			this.chkLegendHorizontal.Name = "chkLegendHorizontal";
			this.chkLegendHorizontal.Location = new System.Drawing.Point(126, 4);
			this.chkLegendHorizontal.Size = new System.Drawing.Size(110, 22);
			this.chkLegendHorizontal.Text = "Legend Horizontal";
			this.chkLegendHorizontal.CheckStateChanged += new System.EventHandler(this.chkLegendHorizontal_CheckStateChanged);
			// 
			// lblLegend
			// 
			this.lblLegend.Name = "lblLegend";
			this.lblLegend.Location = new System.Drawing.Point(4, 7);
			this.lblLegend.Size = new System.Drawing.Size(118, 18);
			this.lblLegend.Text = "Legend";
			// 
			// chkLegendOn
			// 
			this.chkLegendOn.Name = "chkLegendOn";
			this.chkLegendOn.Location = new System.Drawing.Point(240, 4);
			this.chkLegendOn.Size = new System.Drawing.Size(110, 22);
			this.chkLegendOn.Text = "Legend On";
			this.chkLegendOn.CheckStateChanged += new System.EventHandler(this.chkLegendOn_CheckStateChanged);
			// 
			// panelGenColor
			// 
			this.panelGenColor.Controls.Add(this.cboColors);
			this.panelGenColor.Controls.Add(this.lblColors);
			this.panelGenColor.Name = "panelGenColor";
			this.panelGenColor.Location = new System.Drawing.Point(6, 224);
			this.panelGenColor.Size = new System.Drawing.Size(326, 30);
			// 
			// cboColors
			// 
			this.cboColors.Name = "cboColors";
			this.cboColors.Location = new System.Drawing.Point(126, 4);
			this.cboColors.Size = new System.Drawing.Size(150, 22);
			this.cboColors.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cboColors.SelectedIndexChanged += new System.EventHandler(this.cboColors_SelectedIndexChanged);
			// 
			// lblColors
			// 
			this.lblColors.Name = "lblColors";
			this.lblColors.Location = new System.Drawing.Point(4, 7);
			this.lblColors.Size = new System.Drawing.Size(118, 18);
			this.lblColors.Text = "Colors";
			// 
			// panelGenQuickLayout
			// 
			this.panelGenQuickLayout.Controls.Add(this.cboQuickLayout);
			this.panelGenQuickLayout.Controls.Add(this.lblQuickLayout);
			this.panelGenQuickLayout.Name = "panelGenQuickLayout";
			this.panelGenQuickLayout.Location = new System.Drawing.Point(6, 260);
			this.panelGenQuickLayout.Size = new System.Drawing.Size(326, 30);
			// 
			// cboQuickLayout
			// 
			this.cboQuickLayout.Name = "cboQuickLayout";
			this.cboQuickLayout.Location = new System.Drawing.Point(126, 4);
			this.cboQuickLayout.Size = new System.Drawing.Size(150, 22);
			this.cboQuickLayout.SelectedIndexChanged += new System.EventHandler(this.cboQuickLayout_SelectedIndexChanged);
			// 
			// lblQuickLayout
			// 
			this.lblQuickLayout.Name = "lblQuickLayout";
			this.lblQuickLayout.Location = new System.Drawing.Point(4, 7);
			this.lblQuickLayout.Size = new System.Drawing.Size(118, 18);
			this.lblQuickLayout.Text = "Quick Layout";
			// 
			// panelBackground
			// 
			this.panelBackground.Controls.Add(this.panelBackgroundAxisBackground);
			this.panelBackground.Controls.Add(this.panelBackgroundGridBackground);
			this.panelBackground.Controls.Add(this.panelBackgroundGridBorder);
			this.panelBackground.Controls.Add(this.panelBackgroundPageBorder);
			this.panelBackground.Controls.Add(this.panelBackgroundPageBackground);
			this.panelBackground.Name = "panelBackground";
			this.panelBackground.Location = new System.Drawing.Point(56, 10);
			this.panelBackground.Size = new System.Drawing.Size(340, 480);
			// 
			// panelBackgroundAxisBackground
			// 
			this.panelBackgroundAxisBackground.Controls.Add(this.checkBoxAxisBackground);
			this.panelBackgroundAxisBackground.Name = "panelBackgroundAxisBackground";
			this.panelBackgroundAxisBackground.Location = new System.Drawing.Point(0, 0);
			this.panelBackgroundAxisBackground.Size = new System.Drawing.Size(340, 480);
			// 
			// checkBoxAxisBackground
			// 
			this.checkBoxAxisBackground.Name = "checkBoxAxisBackground";
			this.checkBoxAxisBackground.Location = new System.Drawing.Point(6, 8);
			this.checkBoxAxisBackground.Size = new System.Drawing.Size(326, 22);
			this.checkBoxAxisBackground.Text = "Axis Background";
			this.checkBoxAxisBackground.CheckStateChanged += new System.EventHandler(this.checkBoxAxisBackground_CheckStateChanged);
			// 
			// panelBackgroundGridBackground
			// 
			this.panelBackgroundGridBackground.Name = "panelBackgroundGridBackground";
			this.panelBackgroundGridBackground.Location = new System.Drawing.Point(0, 0);
			this.panelBackgroundGridBackground.Size = new System.Drawing.Size(340, 480);
			// 
			// panelBackgroundGridBorder
			// 
			this.panelBackgroundGridBorder.Name = "panelBackgroundGridBorder";
			this.panelBackgroundGridBorder.Location = new System.Drawing.Point(0, 0);
			this.panelBackgroundGridBorder.Size = new System.Drawing.Size(340, 480);
			// 
			// panelBackgroundPageBorder
			// 
			this.panelBackgroundPageBorder.Name = "panelBackgroundPageBorder";
			this.panelBackgroundPageBorder.Location = new System.Drawing.Point(0, 0);
			this.panelBackgroundPageBorder.Size = new System.Drawing.Size(340, 480);
			// 
			// panelBackgroundPageBackground
			// 
			this.panelBackgroundPageBackground.Name = "panelBackgroundPageBackground";
			this.panelBackgroundPageBackground.Location = new System.Drawing.Point(0, 0);
			this.panelBackgroundPageBackground.Size = new System.Drawing.Size(340, 480);
			// 
			// panelStatisticsTab
			// 
			this.panelStatisticsTab.Controls.Add(this.pictureBoxStandardDeviation);
			this.panelStatisticsTab.Controls.Add(this.pictureBoxMinMax);
			this.panelStatisticsTab.Controls.Add(this.pictureBoxMAT);
			this.panelStatisticsTab.Controls.Add(this.pictureBoxErrorBarY);
			this.panelStatisticsTab.Controls.Add(this.pictureBoxErrorBarX);
			this.panelStatisticsTab.Controls.Add(this.pictureBoxMean);
			this.panelStatisticsTab.Name = "panelStatisticsTab";
			this.panelStatisticsTab.Location = new System.Drawing.Point(9, 22);
			this.panelStatisticsTab.Size = new System.Drawing.Size(48, 458);
			// 
			// pictureBoxStandardDeviation
			// 
			this.pictureBoxStandardDeviation.Name = "pictureBoxStandardDeviation";
			this.pictureBoxStandardDeviation.Location = new System.Drawing.Point(0, 4);
			this.pictureBoxStandardDeviation.Size = new System.Drawing.Size(24, 96);
			this.pictureBoxStandardDeviation.VerticalText = "Standard Deviation";
			this.pictureBoxStandardDeviation.Click += new System.EventHandler(this.pictureBoxStandardDeviation_Click);
			// 
			// pictureBoxMinMax
			// 
			this.pictureBoxMinMax.Name = "pictureBoxMinMax";
			this.pictureBoxMinMax.Location = new System.Drawing.Point(24, 4);
			this.pictureBoxMinMax.Size = new System.Drawing.Size(24, 96);
			this.pictureBoxMinMax.VerticalText = "Min Max";
			this.pictureBoxMinMax.Click += new System.EventHandler(this.pictureBoxMinMax_Click);
			// 
			// pictureBoxMAT
			// 
			this.pictureBoxMAT.Name = "pictureBoxMAT";
			this.pictureBoxMAT.Location = new System.Drawing.Point(0, 104);
			this.pictureBoxMAT.Size = new System.Drawing.Size(24, 96);
			this.pictureBoxMAT.VerticalText = "Moving Average";
			this.pictureBoxMAT.Click += new System.EventHandler(this.pictureBoxMAT_Click);
			// 
			// pictureBoxErrorBarY
			// 
			this.pictureBoxErrorBarY.Name = "pictureBoxErrorBarY";
			this.pictureBoxErrorBarY.Location = new System.Drawing.Point(24, 104);
			this.pictureBoxErrorBarY.Size = new System.Drawing.Size(24, 96);
			this.pictureBoxErrorBarY.VerticalText = "Error Bar Y";
			this.pictureBoxErrorBarY.Click += new System.EventHandler(this.pictureBoxErrorBarY_Click);
			// 
			// pictureBoxErrorBarX
			// 
			this.pictureBoxErrorBarX.Name = "pictureBoxErrorBarX";
			this.pictureBoxErrorBarX.Location = new System.Drawing.Point(0, 204);
			this.pictureBoxErrorBarX.Size = new System.Drawing.Size(24, 96);
			this.pictureBoxErrorBarX.VerticalText = "Error Bar X";
			this.pictureBoxErrorBarX.Click += new System.EventHandler(this.pictureBoxErrorBarX_Click);
			// 
			// pictureBoxMean
			// 
			this.pictureBoxMean.Name = "pictureBoxMean";
			this.pictureBoxMean.Location = new System.Drawing.Point(24, 204);
			this.pictureBoxMean.Size = new System.Drawing.Size(24, 96);
			this.pictureBoxMean.VerticalText = "Mean";
			this.pictureBoxMean.Click += new System.EventHandler(this.pictureBoxMean_Click);
			// 
			// panel3D
			// 
			this.panel3D.Controls.Add(this.panel3DTab);
			this.panel3D.Name = "panel3D";
			this.panel3D.Location = new System.Drawing.Point(56, 10);
			this.panel3D.Size = new System.Drawing.Size(340, 480);
			// 
			// panel3DTab
			// 
			this.panel3DTab.Controls.Add(this.panelCageOutlineColor);
			this.panel3DTab.Controls.Add(this.panelXAxisRotationBack);
			this.panel3DTab.Controls.Add(this.panelYAxisRotationBack);
			this.panel3DTab.Controls.Add(this.panelZAxisRotationBack);
			this.panel3DTab.Controls.Add(this.panelProjectionTypeBack);
			this.panel3DTab.Controls.Add(this.panelWallThicknessBack);
			this.panel3DTab.Name = "panel3DTab";
			this.panel3DTab.Location = new System.Drawing.Point(0, 0);
			this.panel3DTab.Size = new System.Drawing.Size(340, 480);
			// 
			// panelCageOutlineColor
			// 
			this.panelCageOutlineColor.Controls.Add(this.colorPickerCageOutlineColor);
			this.panelCageOutlineColor.Controls.Add(this.labelCageOutlineColor);
			this.panelCageOutlineColor.Controls.Add(this.chk3DCage);
			this.panelCageOutlineColor.Name = "panelCageOutlineColor";
			this.panelCageOutlineColor.Location = new System.Drawing.Point(6, 8);
			this.panelCageOutlineColor.Size = new System.Drawing.Size(326, 30);
			// 
			// colorPickerCageOutlineColor
			// 
			this.colorPickerCageOutlineColor.Name = "colorPickerCageOutlineColor";
			this.colorPickerCageOutlineColor.Location = new System.Drawing.Point(126, 4);
			this.colorPickerCageOutlineColor.Size = new System.Drawing.Size(60, 22);
			this.colorPickerCageOutlineColor.ColorChanged += new System.EventHandler(this.colorPickerCageOutlineColor_ColorChanged);
			// 
			// labelCageOutlineColor
			// 
			this.labelCageOutlineColor.Name = "labelCageOutlineColor";
			this.labelCageOutlineColor.Location = new System.Drawing.Point(4, 7);
			this.labelCageOutlineColor.Size = new System.Drawing.Size(118, 18);
			this.labelCageOutlineColor.Text = "Cage Outline Color";
			// 
			// chk3DCage
			// 
			this.chk3DCage.Name = "chk3DCage";
			this.chk3DCage.Location = new System.Drawing.Point(190, 4);
			this.chk3DCage.Size = new System.Drawing.Size(110, 22);
			this.chk3DCage.Text = "Chk 3D Cage";
			this.chk3DCage.CheckStateChanged += new System.EventHandler(this.chk3DCage_CheckStateChanged);
			// 
			// panelXAxisRotationBack
			// 
			this.panelXAxisRotationBack.Controls.Add(this.txtXAxisRotation);
			this.panelXAxisRotationBack.Controls.Add(this.lblXAxisRotation);
			this.panelXAxisRotationBack.Controls.Add(this.sliderXAxisRotation);
			this.panelXAxisRotationBack.Name = "panelXAxisRotationBack";
			this.panelXAxisRotationBack.Location = new System.Drawing.Point(6, 44);
			this.panelXAxisRotationBack.Size = new System.Drawing.Size(326, 30);
			// 
			// txtXAxisRotation
			// 
			this.txtXAxisRotation.Name = "txtXAxisRotation";
			this.txtXAxisRotation.Location = new System.Drawing.Point(126, 4);
			this.txtXAxisRotation.Size = new System.Drawing.Size(40, 22);
			this.txtXAxisRotation.TextChanged += new System.EventHandler(this.txtXAxisRotation_TextChanged);
			// 
			// lblXAxisRotation
			// 
			this.lblXAxisRotation.Name = "lblXAxisRotation";
			this.lblXAxisRotation.Location = new System.Drawing.Point(4, 7);
			this.lblXAxisRotation.Size = new System.Drawing.Size(118, 18);
			this.lblXAxisRotation.Text = "X Axis Rotation";
			// 
			// sliderXAxisRotation
			// 
			this.sliderXAxisRotation.Name = "sliderXAxisRotation";
			this.sliderXAxisRotation.Location = new System.Drawing.Point(170, 2);
			this.sliderXAxisRotation.Size = new System.Drawing.Size(90, 26);
			this.sliderXAxisRotation.Minimum = 0;
			this.sliderXAxisRotation.Maximum = 359;
			this.sliderXAxisRotation.TickStyle = System.Windows.Forms.TickStyle.None;
			this.sliderXAxisRotation.AutoSize = false;
			this.sliderXAxisRotation.Scroll += new System.EventHandler(this.sliderXAxisRotation_Scroll);
			// 
			// panelYAxisRotationBack
			// 
			this.panelYAxisRotationBack.Controls.Add(this.lblYAxisRotation);
			this.panelYAxisRotationBack.Controls.Add(this.sliderYAxisRotation);
			this.panelYAxisRotationBack.Controls.Add(this.txtYAxisRotation);
			this.panelYAxisRotationBack.Name = "panelYAxisRotationBack";
			this.panelYAxisRotationBack.Location = new System.Drawing.Point(6, 80);
			this.panelYAxisRotationBack.Size = new System.Drawing.Size(326, 30);
			// 
			// lblYAxisRotation
			// 
			this.lblYAxisRotation.Name = "lblYAxisRotation";
			this.lblYAxisRotation.Location = new System.Drawing.Point(4, 7);
			this.lblYAxisRotation.Size = new System.Drawing.Size(118, 18);
			this.lblYAxisRotation.Text = "Y Axis Rotation";
			// 
			// sliderYAxisRotation
			// 
			this.sliderYAxisRotation.Name = "sliderYAxisRotation";
			this.sliderYAxisRotation.Location = new System.Drawing.Point(126, 2);
			this.sliderYAxisRotation.Size = new System.Drawing.Size(90, 26);
			this.sliderYAxisRotation.Minimum = 0;
			this.sliderYAxisRotation.Maximum = 359;
			this.sliderYAxisRotation.TickStyle = System.Windows.Forms.TickStyle.None;
			this.sliderYAxisRotation.AutoSize = false;
			this.sliderYAxisRotation.Scroll += new System.EventHandler(this.sliderYAxisRotation_Scroll);
			// 
			// txtYAxisRotation
			// 
			this.txtYAxisRotation.Name = "txtYAxisRotation";
			this.txtYAxisRotation.Location = new System.Drawing.Point(220, 4);
			this.txtYAxisRotation.Size = new System.Drawing.Size(40, 22);
			this.txtYAxisRotation.TextChanged += new System.EventHandler(this.txtYAxisRotation_TextChanged);
			// 
			// panelZAxisRotationBack
			// 
			this.panelZAxisRotationBack.Controls.Add(this.sliderZAxisRotation);
			this.panelZAxisRotationBack.Controls.Add(this.txtZAxisRotation);
			this.panelZAxisRotationBack.Controls.Add(this.lblZAxisRotation);
			this.panelZAxisRotationBack.Name = "panelZAxisRotationBack";
			this.panelZAxisRotationBack.Location = new System.Drawing.Point(6, 116);
			this.panelZAxisRotationBack.Size = new System.Drawing.Size(326, 30);
			// 
			// sliderZAxisRotation
			// 
			this.sliderZAxisRotation.Name = "sliderZAxisRotation";
			this.sliderZAxisRotation.Location = new System.Drawing.Point(126, 2);
			this.sliderZAxisRotation.Size = new System.Drawing.Size(90, 26);
			this.sliderZAxisRotation.Minimum = 0;
			this.sliderZAxisRotation.Maximum = 359;
			this.sliderZAxisRotation.TickStyle = System.Windows.Forms.TickStyle.None;
			this.sliderZAxisRotation.AutoSize = false;
			this.sliderZAxisRotation.Scroll += new System.EventHandler(this.sliderZAxisRotation_Scroll);
			// 
			// txtZAxisRotation
			// 
			this.txtZAxisRotation.Name = "txtZAxisRotation";
			this.txtZAxisRotation.Location = new System.Drawing.Point(220, 4);
			this.txtZAxisRotation.Size = new System.Drawing.Size(40, 22);
			this.txtZAxisRotation.TextChanged += new System.EventHandler(this.txtZAxisRotation_TextChanged);
			// 
			// lblZAxisRotation
			// 
			this.lblZAxisRotation.Name = "lblZAxisRotation";
			this.lblZAxisRotation.Location = new System.Drawing.Point(4, 7);
			this.lblZAxisRotation.Size = new System.Drawing.Size(118, 18);
			this.lblZAxisRotation.Text = "Z Axis Rotation";
			// 
			// panelProjectionTypeBack
			// 
			this.panelProjectionTypeBack.Controls.Add(this.cboProjectionType);
			this.panelProjectionTypeBack.Controls.Add(this.lblProjectionType);
			this.panelProjectionTypeBack.Name = "panelProjectionTypeBack";
			this.panelProjectionTypeBack.Location = new System.Drawing.Point(6, 152);
			this.panelProjectionTypeBack.Size = new System.Drawing.Size(326, 30);
			// 
			// cboProjectionType
			// 
			this.cboProjectionType.Name = "cboProjectionType";
			this.cboProjectionType.Location = new System.Drawing.Point(126, 4);
			this.cboProjectionType.Size = new System.Drawing.Size(150, 22);
			this.cboProjectionType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cboProjectionType.SelectedIndexChanged += new System.EventHandler(this.cboProjectionType_SelectedIndexChanged);
			// 
			// lblProjectionType
			// 
			this.lblProjectionType.Name = "lblProjectionType";
			this.lblProjectionType.Location = new System.Drawing.Point(4, 7);
			this.lblProjectionType.Size = new System.Drawing.Size(118, 18);
			this.lblProjectionType.Text = "Projection Type";
			// 
			// panelWallThicknessBack
			// 
			this.panelWallThicknessBack.Controls.Add(this.txtWallThickness);
			this.panelWallThicknessBack.Controls.Add(this.sliderWallThickness);
			this.panelWallThicknessBack.Controls.Add(this.lblWallThickness);
			this.panelWallThicknessBack.Name = "panelWallThicknessBack";
			this.panelWallThicknessBack.Location = new System.Drawing.Point(6, 188);
			this.panelWallThicknessBack.Size = new System.Drawing.Size(326, 30);
			// 
			// txtWallThickness
			// 
			this.txtWallThickness.Name = "txtWallThickness";
			this.txtWallThickness.Location = new System.Drawing.Point(126, 4);
			this.txtWallThickness.Size = new System.Drawing.Size(40, 22);
			this.txtWallThickness.TextChanged += new System.EventHandler(this.txtWallThickness_TextChanged);
			// 
			// sliderWallThickness
			// 
			this.sliderWallThickness.Name = "sliderWallThickness";
			this.sliderWallThickness.Location = new System.Drawing.Point(170, 2);
			this.sliderWallThickness.Size = new System.Drawing.Size(90, 26);
			this.sliderWallThickness.Minimum = 0;
			this.sliderWallThickness.Maximum = 40;
			this.sliderWallThickness.TickStyle = System.Windows.Forms.TickStyle.None;
			this.sliderWallThickness.AutoSize = false;
			this.sliderWallThickness.Scroll += new System.EventHandler(this.sliderWallThickness_Scroll);
			// 
			// lblWallThickness
			// 
			this.lblWallThickness.Name = "lblWallThickness";
			this.lblWallThickness.Location = new System.Drawing.Point(4, 7);
			this.lblWallThickness.Size = new System.Drawing.Size(118, 18);
			this.lblWallThickness.Text = "Wall Thickness";
			// 
			// panelStatistics
			// 
			this.panelStatistics.Controls.Add(this.panelStatisticsMovingAverageTrend);
			this.panelStatistics.Controls.Add(this.panelStatisticsStandardDeviation);
			this.panelStatistics.Controls.Add(this.panelStatisticsTrendMean);
			this.panelStatistics.Controls.Add(this.panelStatisticsErrorBarX);
			this.panelStatistics.Controls.Add(this.panelStatisticsErrorBarY);
			this.panelStatistics.Controls.Add(this.panelStatisticsMinMax);
			this.panelStatistics.Name = "panelStatistics";
			this.panelStatistics.Location = new System.Drawing.Point(56, 10);
			this.panelStatistics.Size = new System.Drawing.Size(340, 480);
			// 
			// panelStatisticsMovingAverageTrend
			// 
			this.panelStatisticsMovingAverageTrend.Controls.Add(this.chkMATOn);
			this.panelStatisticsMovingAverageTrend.Controls.Add(this.panelMATSeriesBack);
			this.panelStatisticsMovingAverageTrend.Controls.Add(this.panelMATLineColorBack);
			this.panelStatisticsMovingAverageTrend.Controls.Add(this.panelMATLineDashStyle);
			this.panelStatisticsMovingAverageTrend.Controls.Add(this.panelMATLineThicknessBack);
			this.panelStatisticsMovingAverageTrend.Controls.Add(this.panelMATTransparencyBack);
			this.panelStatisticsMovingAverageTrend.Controls.Add(this.panelMATPointToAvg);
			this.panelStatisticsMovingAverageTrend.Name = "panelStatisticsMovingAverageTrend";
			this.panelStatisticsMovingAverageTrend.Location = new System.Drawing.Point(0, 0);
			this.panelStatisticsMovingAverageTrend.Size = new System.Drawing.Size(340, 480);
			// 
			// chkMATOn
			// 
			this.chkMATOn.Name = "chkMATOn";
			this.chkMATOn.Location = new System.Drawing.Point(6, 8);
			this.chkMATOn.Size = new System.Drawing.Size(326, 22);
			this.chkMATOn.Text = "Moving Average On";
			this.chkMATOn.CheckStateChanged += new System.EventHandler(this.chkMATOn_CheckStateChanged);
			// 
			// panelMATSeriesBack
			// 
			this.panelMATSeriesBack.Controls.Add(this.cboMATSeries);
			this.panelMATSeriesBack.Controls.Add(this.labelMATSeries);
			this.panelMATSeriesBack.Name = "panelMATSeriesBack";
			this.panelMATSeriesBack.Location = new System.Drawing.Point(6, 36);
			this.panelMATSeriesBack.Size = new System.Drawing.Size(326, 30);
			// 
			// cboMATSeries
			// 
			this.cboMATSeries.Name = "cboMATSeries";
			this.cboMATSeries.Location = new System.Drawing.Point(126, 4);
			this.cboMATSeries.Size = new System.Drawing.Size(150, 22);
			this.cboMATSeries.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cboMATSeries.SelectedIndexChanged += new System.EventHandler(this.cboMATSeries_SelectedIndexChanged);
			// 
			// labelMATSeries
			// 
			this.labelMATSeries.Name = "labelMATSeries";
			this.labelMATSeries.Location = new System.Drawing.Point(4, 7);
			this.labelMATSeries.Size = new System.Drawing.Size(118, 18);
			this.labelMATSeries.Text = "Series";
			// 
			// panelMATLineColorBack
			// 
			this.panelMATLineColorBack.Controls.Add(this.colorPickerMATLineColor);
			this.panelMATLineColorBack.Controls.Add(this.labelMATLineColor);
			this.panelMATLineColorBack.Name = "panelMATLineColorBack";
			this.panelMATLineColorBack.Location = new System.Drawing.Point(6, 72);
			this.panelMATLineColorBack.Size = new System.Drawing.Size(326, 30);
			// 
			// colorPickerMATLineColor
			// 
			this.colorPickerMATLineColor.Name = "colorPickerMATLineColor";
			this.colorPickerMATLineColor.Location = new System.Drawing.Point(126, 4);
			this.colorPickerMATLineColor.Size = new System.Drawing.Size(60, 22);
			this.colorPickerMATLineColor.ColorChanged += new System.EventHandler(this.colorPickerMATLineColor_ColorChanged);
			// 
			// labelMATLineColor
			// 
			this.labelMATLineColor.Name = "labelMATLineColor";
			this.labelMATLineColor.Location = new System.Drawing.Point(4, 7);
			this.labelMATLineColor.Size = new System.Drawing.Size(118, 18);
			this.labelMATLineColor.Text = "Line Color";
			// 
			// panelMATLineDashStyle
			// 
			this.panelMATLineDashStyle.Controls.Add(this.cboMATLineDashStyle);
			this.panelMATLineDashStyle.Controls.Add(this.labelMATLineDashStyle);
			this.panelMATLineDashStyle.Name = "panelMATLineDashStyle";
			this.panelMATLineDashStyle.Location = new System.Drawing.Point(6, 108);
			this.panelMATLineDashStyle.Size = new System.Drawing.Size(326, 30);
			// 
			// cboMATLineDashStyle
			// 
			this.cboMATLineDashStyle.Name = "cboMATLineDashStyle";
			this.cboMATLineDashStyle.Location = new System.Drawing.Point(126, 4);
			this.cboMATLineDashStyle.Size = new System.Drawing.Size(150, 22);
			this.cboMATLineDashStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cboMATLineDashStyle.SelectedIndexChanged += new System.EventHandler(this.cboMATLineDashStyle_SelectedIndexChanged);
			// 
			// labelMATLineDashStyle
			// 
			this.labelMATLineDashStyle.Name = "labelMATLineDashStyle";
			this.labelMATLineDashStyle.Location = new System.Drawing.Point(4, 7);
			this.labelMATLineDashStyle.Size = new System.Drawing.Size(118, 18);
			this.labelMATLineDashStyle.Text = "Line Dash Style";
			// 
			// panelMATLineThicknessBack
			// 
			this.panelMATLineThicknessBack.Controls.Add(this.sliderMATLineThickness);
			this.panelMATLineThicknessBack.Controls.Add(this.txtMATLineThickness);
			this.panelMATLineThicknessBack.Controls.Add(this.labelMATLineThickness);
			this.panelMATLineThicknessBack.Name = "panelMATLineThicknessBack";
			this.panelMATLineThicknessBack.Location = new System.Drawing.Point(6, 144);
			this.panelMATLineThicknessBack.Size = new System.Drawing.Size(326, 30);
			// 
			// sliderMATLineThickness
			// 
			this.sliderMATLineThickness.Name = "sliderMATLineThickness";
			this.sliderMATLineThickness.Location = new System.Drawing.Point(126, 2);
			this.sliderMATLineThickness.Size = new System.Drawing.Size(90, 26);
			this.sliderMATLineThickness.Minimum = 1;
			this.sliderMATLineThickness.Maximum = 40;
			this.sliderMATLineThickness.TickStyle = System.Windows.Forms.TickStyle.None;
			this.sliderMATLineThickness.AutoSize = false;
			this.sliderMATLineThickness.Scroll += new System.EventHandler(this.sliderMATLineThickness_Scroll);
			// 
			// txtMATLineThickness
			// 
			this.txtMATLineThickness.Name = "txtMATLineThickness";
			this.txtMATLineThickness.Location = new System.Drawing.Point(220, 4);
			this.txtMATLineThickness.Size = new System.Drawing.Size(40, 22);
			this.txtMATLineThickness.MouseLeave += new System.EventHandler(this.txtMATLineThickness_MouseLeave);
			// 
			// labelMATLineThickness
			// 
			this.labelMATLineThickness.Name = "labelMATLineThickness";
			this.labelMATLineThickness.Location = new System.Drawing.Point(4, 7);
			this.labelMATLineThickness.Size = new System.Drawing.Size(118, 18);
			this.labelMATLineThickness.Text = "Line Thickness";
			// 
			// panelMATTransparencyBack
			// 
			this.panelMATTransparencyBack.Controls.Add(this.labelMATTransparency);
			this.panelMATTransparencyBack.Controls.Add(this.sliderMATTransparency);
			this.panelMATTransparencyBack.Controls.Add(this.txtMATTransparency);
			this.panelMATTransparencyBack.Name = "panelMATTransparencyBack";
			this.panelMATTransparencyBack.Location = new System.Drawing.Point(6, 180);
			this.panelMATTransparencyBack.Size = new System.Drawing.Size(326, 30);
			// 
			// labelMATTransparency
			// 
			this.labelMATTransparency.Name = "labelMATTransparency";
			this.labelMATTransparency.Location = new System.Drawing.Point(4, 7);
			this.labelMATTransparency.Size = new System.Drawing.Size(118, 18);
			this.labelMATTransparency.Text = "Transparency";
			// 
			// sliderMATTransparency
			// 
			this.sliderMATTransparency.Name = "sliderMATTransparency";
			this.sliderMATTransparency.Location = new System.Drawing.Point(126, 2);
			this.sliderMATTransparency.Size = new System.Drawing.Size(90, 26);
			this.sliderMATTransparency.Minimum = 0;
			this.sliderMATTransparency.Maximum = 100;
			this.sliderMATTransparency.TickStyle = System.Windows.Forms.TickStyle.None;
			this.sliderMATTransparency.AutoSize = false;
			this.sliderMATTransparency.Scroll += new System.EventHandler(this.sliderMATTransparency_Scroll);
			// 
			// txtMATTransparency
			// 
			this.txtMATTransparency.Name = "txtMATTransparency";
			this.txtMATTransparency.Location = new System.Drawing.Point(220, 4);
			this.txtMATTransparency.Size = new System.Drawing.Size(40, 22);
			this.txtMATTransparency.MouseLeave += new System.EventHandler(this.txtMATTransparency_MouseLeave);
			// 
			// panelMATPointToAvg
			// 
			this.panelMATPointToAvg.Controls.Add(this.txtMATPointToAvg);
			this.panelMATPointToAvg.Controls.Add(this.labelMATPointToAvg);
			this.panelMATPointToAvg.Name = "panelMATPointToAvg";
			this.panelMATPointToAvg.Location = new System.Drawing.Point(6, 216);
			this.panelMATPointToAvg.Size = new System.Drawing.Size(326, 30);
			// 
			// txtMATPointToAvg
			// 
			this.txtMATPointToAvg.Name = "txtMATPointToAvg";
			this.txtMATPointToAvg.Location = new System.Drawing.Point(126, 4);
			this.txtMATPointToAvg.Size = new System.Drawing.Size(150, 22);
			this.txtMATPointToAvg.Leave += new System.EventHandler(this.txtMATPointToAvg_Leave);
			// 
			// labelMATPointToAvg
			// 
			this.labelMATPointToAvg.Name = "labelMATPointToAvg";
			this.labelMATPointToAvg.Location = new System.Drawing.Point(4, 7);
			this.labelMATPointToAvg.Size = new System.Drawing.Size(118, 18);
			this.labelMATPointToAvg.Text = "Point To Avg";
			// 
			// panelStatisticsStandardDeviation
			// 
			this.panelStatisticsStandardDeviation.Controls.Add(this.chkStandardDeviationOn);
			this.panelStatisticsStandardDeviation.Controls.Add(this.panelStandardDeviationSeriesBack);
			this.panelStatisticsStandardDeviation.Controls.Add(this.panelStandardDeviationLineColorBack);
			this.panelStatisticsStandardDeviation.Controls.Add(this.panelStandardDeviationLineDashStyleBack);
			this.panelStatisticsStandardDeviation.Controls.Add(this.panelStandardDeviationLinethicknessBack);
			this.panelStatisticsStandardDeviation.Controls.Add(this.panelStandardDeviationTransparencyBack);
			this.panelStatisticsStandardDeviation.Controls.Add(this.panelStandardDeviationNoOfDeviationBack);
			this.panelStatisticsStandardDeviation.Name = "panelStatisticsStandardDeviation";
			this.panelStatisticsStandardDeviation.Location = new System.Drawing.Point(0, 0);
			this.panelStatisticsStandardDeviation.Size = new System.Drawing.Size(340, 480);
			// 
			// chkStandardDeviationOn
			// 
			this.chkStandardDeviationOn.Name = "chkStandardDeviationOn";
			this.chkStandardDeviationOn.Location = new System.Drawing.Point(6, 8);
			this.chkStandardDeviationOn.Size = new System.Drawing.Size(326, 22);
			this.chkStandardDeviationOn.Text = "Standard Deviation On";
			this.chkStandardDeviationOn.CheckStateChanged += new System.EventHandler(this.chkStandardDeviationOn_CheckStateChanged);
			// 
			// panelStandardDeviationSeriesBack
			// 
			this.panelStandardDeviationSeriesBack.Controls.Add(this.cboStandardDeviationSeries);
			this.panelStandardDeviationSeriesBack.Controls.Add(this.labelStandardDeviationSeries);
			this.panelStandardDeviationSeriesBack.Name = "panelStandardDeviationSeriesBack";
			this.panelStandardDeviationSeriesBack.Location = new System.Drawing.Point(6, 36);
			this.panelStandardDeviationSeriesBack.Size = new System.Drawing.Size(326, 30);
			// 
			// cboStandardDeviationSeries
			// 
			this.cboStandardDeviationSeries.Name = "cboStandardDeviationSeries";
			this.cboStandardDeviationSeries.Location = new System.Drawing.Point(126, 4);
			this.cboStandardDeviationSeries.Size = new System.Drawing.Size(150, 22);
			this.cboStandardDeviationSeries.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cboStandardDeviationSeries.SelectedIndexChanged += new System.EventHandler(this.cboStandardDeviationSeries_SelectedIndexChanged);
			// 
			// labelStandardDeviationSeries
			// 
			this.labelStandardDeviationSeries.Name = "labelStandardDeviationSeries";
			this.labelStandardDeviationSeries.Location = new System.Drawing.Point(4, 7);
			this.labelStandardDeviationSeries.Size = new System.Drawing.Size(118, 18);
			this.labelStandardDeviationSeries.Text = "Series";
			// 
			// panelStandardDeviationLineColorBack
			// 
			this.panelStandardDeviationLineColorBack.Controls.Add(this.colorPickerStandardDeviationLineColor);
			this.panelStandardDeviationLineColorBack.Controls.Add(this.labelStandardDeviationLineColor);
			this.panelStandardDeviationLineColorBack.Name = "panelStandardDeviationLineColorBack";
			this.panelStandardDeviationLineColorBack.Location = new System.Drawing.Point(6, 72);
			this.panelStandardDeviationLineColorBack.Size = new System.Drawing.Size(326, 30);
			// 
			// colorPickerStandardDeviationLineColor
			// 
			this.colorPickerStandardDeviationLineColor.Name = "colorPickerStandardDeviationLineColor";
			this.colorPickerStandardDeviationLineColor.Location = new System.Drawing.Point(126, 4);
			this.colorPickerStandardDeviationLineColor.Size = new System.Drawing.Size(60, 22);
			this.colorPickerStandardDeviationLineColor.ColorChanged += new System.EventHandler(this.colorPickerStandardDeviationLineColor_ColorChanged);
			// 
			// labelStandardDeviationLineColor
			// 
			this.labelStandardDeviationLineColor.Name = "labelStandardDeviationLineColor";
			this.labelStandardDeviationLineColor.Location = new System.Drawing.Point(4, 7);
			this.labelStandardDeviationLineColor.Size = new System.Drawing.Size(118, 18);
			this.labelStandardDeviationLineColor.Text = "Line Color";
			// 
			// panelStandardDeviationLineDashStyleBack
			// 
			this.panelStandardDeviationLineDashStyleBack.Controls.Add(this.cboStandardDeviationLineDashStyle);
			this.panelStandardDeviationLineDashStyleBack.Controls.Add(this.labelStandardDeviationLineDashStyle);
			this.panelStandardDeviationLineDashStyleBack.Name = "panelStandardDeviationLineDashStyleBack";
			this.panelStandardDeviationLineDashStyleBack.Location = new System.Drawing.Point(6, 108);
			this.panelStandardDeviationLineDashStyleBack.Size = new System.Drawing.Size(326, 30);
			// 
			// cboStandardDeviationLineDashStyle
			// 
			this.cboStandardDeviationLineDashStyle.Name = "cboStandardDeviationLineDashStyle";
			this.cboStandardDeviationLineDashStyle.Location = new System.Drawing.Point(126, 4);
			this.cboStandardDeviationLineDashStyle.Size = new System.Drawing.Size(150, 22);
			this.cboStandardDeviationLineDashStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cboStandardDeviationLineDashStyle.SelectedIndexChanged += new System.EventHandler(this.cboStandardDeviationLineDashStyle_SelectedIndexChanged);
			// 
			// labelStandardDeviationLineDashStyle
			// 
			this.labelStandardDeviationLineDashStyle.Name = "labelStandardDeviationLineDashStyle";
			this.labelStandardDeviationLineDashStyle.Location = new System.Drawing.Point(4, 7);
			this.labelStandardDeviationLineDashStyle.Size = new System.Drawing.Size(118, 18);
			this.labelStandardDeviationLineDashStyle.Text = "Line Dash Style";
			// 
			// panelStandardDeviationLinethicknessBack
			// 
			this.panelStandardDeviationLinethicknessBack.Controls.Add(this.sliderStandardDeviationLineThickness);
			this.panelStandardDeviationLinethicknessBack.Controls.Add(this.txtStandardDeviationLineThickness);
			this.panelStandardDeviationLinethicknessBack.Controls.Add(this.labelStandardDeviationLineThickness);
			this.panelStandardDeviationLinethicknessBack.Name = "panelStandardDeviationLinethicknessBack";
			this.panelStandardDeviationLinethicknessBack.Location = new System.Drawing.Point(6, 144);
			this.panelStandardDeviationLinethicknessBack.Size = new System.Drawing.Size(326, 30);
			// 
			// sliderStandardDeviationLineThickness
			// 
			this.sliderStandardDeviationLineThickness.Name = "sliderStandardDeviationLineThickness";
			this.sliderStandardDeviationLineThickness.Location = new System.Drawing.Point(126, 2);
			this.sliderStandardDeviationLineThickness.Size = new System.Drawing.Size(90, 26);
			this.sliderStandardDeviationLineThickness.Minimum = 1;
			this.sliderStandardDeviationLineThickness.Maximum = 40;
			this.sliderStandardDeviationLineThickness.TickStyle = System.Windows.Forms.TickStyle.None;
			this.sliderStandardDeviationLineThickness.AutoSize = false;
			this.sliderStandardDeviationLineThickness.Scroll += new System.EventHandler(this.sliderStandardDeviationLineThickness_Scroll);
			// 
			// txtStandardDeviationLineThickness
			// 
			this.txtStandardDeviationLineThickness.Name = "txtStandardDeviationLineThickness";
			this.txtStandardDeviationLineThickness.Location = new System.Drawing.Point(220, 4);
			this.txtStandardDeviationLineThickness.Size = new System.Drawing.Size(40, 22);
			this.txtStandardDeviationLineThickness.Leave += new System.EventHandler(this.txtStandardDeviationLineThickness_Leave);
			// 
			// labelStandardDeviationLineThickness
			// 
			this.labelStandardDeviationLineThickness.Name = "labelStandardDeviationLineThickness";
			this.labelStandardDeviationLineThickness.Location = new System.Drawing.Point(4, 7);
			this.labelStandardDeviationLineThickness.Size = new System.Drawing.Size(118, 18);
			this.labelStandardDeviationLineThickness.Text = "Line Thickness";
			// 
			// panelStandardDeviationTransparencyBack
			// 
			this.panelStandardDeviationTransparencyBack.Controls.Add(this.labelStandardDeviationTransparency);
			this.panelStandardDeviationTransparencyBack.Controls.Add(this.sliderStandardDeviationTransparency);
			this.panelStandardDeviationTransparencyBack.Controls.Add(this.txtStandardDeviationTransparency);
			this.panelStandardDeviationTransparencyBack.Name = "panelStandardDeviationTransparencyBack";
			this.panelStandardDeviationTransparencyBack.Location = new System.Drawing.Point(6, 180);
			this.panelStandardDeviationTransparencyBack.Size = new System.Drawing.Size(326, 30);
			// 
			// labelStandardDeviationTransparency
			// 
			this.labelStandardDeviationTransparency.Name = "labelStandardDeviationTransparency";
			this.labelStandardDeviationTransparency.Location = new System.Drawing.Point(4, 7);
			this.labelStandardDeviationTransparency.Size = new System.Drawing.Size(118, 18);
			this.labelStandardDeviationTransparency.Text = "Transparency";
			// 
			// sliderStandardDeviationTransparency
			// 
			this.sliderStandardDeviationTransparency.Name = "sliderStandardDeviationTransparency";
			this.sliderStandardDeviationTransparency.Location = new System.Drawing.Point(126, 2);
			this.sliderStandardDeviationTransparency.Size = new System.Drawing.Size(90, 26);
			this.sliderStandardDeviationTransparency.Minimum = 0;
			this.sliderStandardDeviationTransparency.Maximum = 100;
			this.sliderStandardDeviationTransparency.TickStyle = System.Windows.Forms.TickStyle.None;
			this.sliderStandardDeviationTransparency.AutoSize = false;
			this.sliderStandardDeviationTransparency.Scroll += new System.EventHandler(this.sliderStandardDeviationTransparency_Scroll);
			// 
			// txtStandardDeviationTransparency
			// 
			this.txtStandardDeviationTransparency.Name = "txtStandardDeviationTransparency";
			this.txtStandardDeviationTransparency.Location = new System.Drawing.Point(220, 4);
			this.txtStandardDeviationTransparency.Size = new System.Drawing.Size(40, 22);
			this.txtStandardDeviationTransparency.Leave += new System.EventHandler(this.txtStandardDeviationTransparency_Leave);
			// 
			// panelStandardDeviationNoOfDeviationBack
			// 
			this.panelStandardDeviationNoOfDeviationBack.Controls.Add(this.txtStandardDeviationNoOfDeviation);
			this.panelStandardDeviationNoOfDeviationBack.Controls.Add(this.labelStandardDeviationNoOfDeviation);
			this.panelStandardDeviationNoOfDeviationBack.Name = "panelStandardDeviationNoOfDeviationBack";
			this.panelStandardDeviationNoOfDeviationBack.Location = new System.Drawing.Point(6, 216);
			this.panelStandardDeviationNoOfDeviationBack.Size = new System.Drawing.Size(326, 30);
			// 
			// txtStandardDeviationNoOfDeviation
			// 
			this.txtStandardDeviationNoOfDeviation.Name = "txtStandardDeviationNoOfDeviation";
			this.txtStandardDeviationNoOfDeviation.Location = new System.Drawing.Point(126, 4);
			this.txtStandardDeviationNoOfDeviation.Size = new System.Drawing.Size(150, 22);
			this.txtStandardDeviationNoOfDeviation.Leave += new System.EventHandler(this.txtStandardDeviationNoOfDeviation_Leave);
			// 
			// labelStandardDeviationNoOfDeviation
			// 
			this.labelStandardDeviationNoOfDeviation.Name = "labelStandardDeviationNoOfDeviation";
			this.labelStandardDeviationNoOfDeviation.Location = new System.Drawing.Point(4, 7);
			this.labelStandardDeviationNoOfDeviation.Size = new System.Drawing.Size(118, 18);
			this.labelStandardDeviationNoOfDeviation.Text = "Number of Deviation";
			// 
			// panelStatisticsTrendMean
			// 
			this.panelStatisticsTrendMean.Controls.Add(this.chkTrendMeanOn);
			this.panelStatisticsTrendMean.Controls.Add(this.panelTrendMeanSeries);
			this.panelStatisticsTrendMean.Controls.Add(this.panelTrendMeanLineColor);
			this.panelStatisticsTrendMean.Controls.Add(this.panelTrendMeanLineDashStyle);
			this.panelStatisticsTrendMean.Controls.Add(this.panelTrendMeanLineThickness);
			this.panelStatisticsTrendMean.Controls.Add(this.panelTrendMeanTransparency);
			this.panelStatisticsTrendMean.Name = "panelStatisticsTrendMean";
			this.panelStatisticsTrendMean.Location = new System.Drawing.Point(0, 0);
			this.panelStatisticsTrendMean.Size = new System.Drawing.Size(340, 480);
			// 
			// chkTrendMeanOn
			// 
			this.chkTrendMeanOn.Name = "chkTrendMeanOn";
			this.chkTrendMeanOn.Location = new System.Drawing.Point(6, 8);
			this.chkTrendMeanOn.Size = new System.Drawing.Size(326, 22);
			this.chkTrendMeanOn.Text = "Trend Mean On";
			this.chkTrendMeanOn.CheckStateChanged += new System.EventHandler(this.chkTrendMeanOn_CheckStateChanged);
			// 
			// panelTrendMeanSeries
			// 
			this.panelTrendMeanSeries.Controls.Add(this.cboTrendMeanSeries);
			this.panelTrendMeanSeries.Controls.Add(this.labelTrendMeanSeries);
			this.panelTrendMeanSeries.Name = "panelTrendMeanSeries";
			this.panelTrendMeanSeries.Location = new System.Drawing.Point(6, 36);
			this.panelTrendMeanSeries.Size = new System.Drawing.Size(326, 30);
			// 
			// cboTrendMeanSeries
			// 
			this.cboTrendMeanSeries.Name = "cboTrendMeanSeries";
			this.cboTrendMeanSeries.Location = new System.Drawing.Point(126, 4);
			this.cboTrendMeanSeries.Size = new System.Drawing.Size(150, 22);
			this.cboTrendMeanSeries.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cboTrendMeanSeries.SelectedIndexChanged += new System.EventHandler(this.cboTrendMeanSeries_SelectedIndexChanged);
			// 
			// labelTrendMeanSeries
			// 
			this.labelTrendMeanSeries.Name = "labelTrendMeanSeries";
			this.labelTrendMeanSeries.Location = new System.Drawing.Point(4, 7);
			this.labelTrendMeanSeries.Size = new System.Drawing.Size(118, 18);
			this.labelTrendMeanSeries.Text = "Series";
			// 
			// panelTrendMeanLineColor
			// 
			this.panelTrendMeanLineColor.Controls.Add(this.colorPickerTrendMeanLineColor);
			this.panelTrendMeanLineColor.Controls.Add(this.labelTrendMeanLineColor);
			this.panelTrendMeanLineColor.Name = "panelTrendMeanLineColor";
			this.panelTrendMeanLineColor.Location = new System.Drawing.Point(6, 72);
			this.panelTrendMeanLineColor.Size = new System.Drawing.Size(326, 30);
			// 
			// colorPickerTrendMeanLineColor
			// 
			this.colorPickerTrendMeanLineColor.Name = "colorPickerTrendMeanLineColor";
			this.colorPickerTrendMeanLineColor.Location = new System.Drawing.Point(126, 4);
			this.colorPickerTrendMeanLineColor.Size = new System.Drawing.Size(60, 22);
			this.colorPickerTrendMeanLineColor.ColorChanged += new System.EventHandler(this.colorPickerTrendMeanLineColor_ColorChanged);
			// 
			// labelTrendMeanLineColor
			// 
			this.labelTrendMeanLineColor.Name = "labelTrendMeanLineColor";
			this.labelTrendMeanLineColor.Location = new System.Drawing.Point(4, 7);
			this.labelTrendMeanLineColor.Size = new System.Drawing.Size(118, 18);
			this.labelTrendMeanLineColor.Text = "Line Color";
			// 
			// panelTrendMeanLineDashStyle
			// 
			this.panelTrendMeanLineDashStyle.Controls.Add(this.cboTrendMeanLineDashStyle);
			this.panelTrendMeanLineDashStyle.Controls.Add(this.labelTrendMeanLineDashStyle);
			this.panelTrendMeanLineDashStyle.Name = "panelTrendMeanLineDashStyle";
			this.panelTrendMeanLineDashStyle.Location = new System.Drawing.Point(6, 108);
			this.panelTrendMeanLineDashStyle.Size = new System.Drawing.Size(326, 30);
			// 
			// cboTrendMeanLineDashStyle
			// 
			this.cboTrendMeanLineDashStyle.Name = "cboTrendMeanLineDashStyle";
			this.cboTrendMeanLineDashStyle.Location = new System.Drawing.Point(126, 4);
			this.cboTrendMeanLineDashStyle.Size = new System.Drawing.Size(150, 22);
			this.cboTrendMeanLineDashStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cboTrendMeanLineDashStyle.SelectedIndexChanged += new System.EventHandler(this.cboTrendMeanLineDashStyle_SelectedIndexChanged);
			// 
			// labelTrendMeanLineDashStyle
			// 
			this.labelTrendMeanLineDashStyle.Name = "labelTrendMeanLineDashStyle";
			this.labelTrendMeanLineDashStyle.Location = new System.Drawing.Point(4, 7);
			this.labelTrendMeanLineDashStyle.Size = new System.Drawing.Size(118, 18);
			this.labelTrendMeanLineDashStyle.Text = "Line Dash Style";
			// 
			// panelTrendMeanLineThickness
			// 
			this.panelTrendMeanLineThickness.Controls.Add(this.sliderTrendMeanLineThickness);
			this.panelTrendMeanLineThickness.Controls.Add(this.txtTrendMeanLineThickness);
			this.panelTrendMeanLineThickness.Controls.Add(this.labelTrendMeanLineThickness);
			this.panelTrendMeanLineThickness.Name = "panelTrendMeanLineThickness";
			this.panelTrendMeanLineThickness.Location = new System.Drawing.Point(6, 144);
			this.panelTrendMeanLineThickness.Size = new System.Drawing.Size(326, 30);
			// 
			// sliderTrendMeanLineThickness
			// 
			this.sliderTrendMeanLineThickness.Name = "sliderTrendMeanLineThickness";
			this.sliderTrendMeanLineThickness.Location = new System.Drawing.Point(126, 2);
			this.sliderTrendMeanLineThickness.Size = new System.Drawing.Size(90, 26);
			this.sliderTrendMeanLineThickness.Minimum = 1;
			this.sliderTrendMeanLineThickness.Maximum = 40;
			this.sliderTrendMeanLineThickness.TickStyle = System.Windows.Forms.TickStyle.None;
			this.sliderTrendMeanLineThickness.AutoSize = false;
			this.sliderTrendMeanLineThickness.Scroll += new System.EventHandler(this.sliderTrendMeanLineThickness_Scroll);
			// 
			// txtTrendMeanLineThickness
			// 
			this.txtTrendMeanLineThickness.Name = "txtTrendMeanLineThickness";
			this.txtTrendMeanLineThickness.Location = new System.Drawing.Point(220, 4);
			this.txtTrendMeanLineThickness.Size = new System.Drawing.Size(40, 22);
			this.txtTrendMeanLineThickness.Leave += new System.EventHandler(this.txtTrendMeanLineThickness_Leave);
			// 
			// labelTrendMeanLineThickness
			// 
			this.labelTrendMeanLineThickness.Name = "labelTrendMeanLineThickness";
			this.labelTrendMeanLineThickness.Location = new System.Drawing.Point(4, 7);
			this.labelTrendMeanLineThickness.Size = new System.Drawing.Size(118, 18);
			this.labelTrendMeanLineThickness.Text = "Line Thickness";
			// 
			// panelTrendMeanTransparency
			// 
			this.panelTrendMeanTransparency.Controls.Add(this.labelTrendMeanTransparency);
			this.panelTrendMeanTransparency.Controls.Add(this.sliderTrendMeanTransparency);
			this.panelTrendMeanTransparency.Controls.Add(this.txtTrendMeanTransparency);
			this.panelTrendMeanTransparency.Name = "panelTrendMeanTransparency";
			this.panelTrendMeanTransparency.Location = new System.Drawing.Point(6, 180);
			this.panelTrendMeanTransparency.Size = new System.Drawing.Size(326, 30);
			// 
			// labelTrendMeanTransparency
			// 
			this.labelTrendMeanTransparency.Name = "labelTrendMeanTransparency";
			this.labelTrendMeanTransparency.Location = new System.Drawing.Point(4, 7);
			this.labelTrendMeanTransparency.Size = new System.Drawing.Size(118, 18);
			this.labelTrendMeanTransparency.Text = "Transparency";
			// 
			// sliderTrendMeanTransparency
			// 
			this.sliderTrendMeanTransparency.Name = "sliderTrendMeanTransparency";
			this.sliderTrendMeanTransparency.Location = new System.Drawing.Point(126, 2);
			this.sliderTrendMeanTransparency.Size = new System.Drawing.Size(90, 26);
			this.sliderTrendMeanTransparency.Minimum = 0;
			this.sliderTrendMeanTransparency.Maximum = 100;
			this.sliderTrendMeanTransparency.TickStyle = System.Windows.Forms.TickStyle.None;
			this.sliderTrendMeanTransparency.AutoSize = false;
			this.sliderTrendMeanTransparency.Scroll += new System.EventHandler(this.sliderTrendMeanTransparency_Scroll);
			// 
			// txtTrendMeanTransparency
			// 
			this.txtTrendMeanTransparency.Name = "txtTrendMeanTransparency";
			this.txtTrendMeanTransparency.Location = new System.Drawing.Point(220, 4);
			this.txtTrendMeanTransparency.Size = new System.Drawing.Size(40, 22);
			this.txtTrendMeanTransparency.Leave += new System.EventHandler(this.txtTrendMeanTransparency_Leave);
			// 
			// panelStatisticsErrorBarX
			// 
			this.panelStatisticsErrorBarX.Controls.Add(this.panelErrorBarXLineColor);
			this.panelStatisticsErrorBarX.Controls.Add(this.panelErrorBarXLineDashStyle);
			this.panelStatisticsErrorBarX.Controls.Add(this.panelErrorBarXLineThickness);
			this.panelStatisticsErrorBarX.Controls.Add(this.chkErrorBarXPlusBar);
			this.panelStatisticsErrorBarX.Controls.Add(this.chkErrorBarXMinusBar);
			this.panelStatisticsErrorBarX.Controls.Add(this.panelErrorBarXTypeBack);
			this.panelStatisticsErrorBarX.Controls.Add(this.panelErrorBarXFixedValueBack);
			this.panelStatisticsErrorBarX.Controls.Add(this.panelErrorBarXStandardDeviationBack);
			this.panelStatisticsErrorBarX.Controls.Add(this.panelErrorBarXPercentageBack);
			this.panelStatisticsErrorBarX.Name = "panelStatisticsErrorBarX";
			this.panelStatisticsErrorBarX.Location = new System.Drawing.Point(0, 0);
			this.panelStatisticsErrorBarX.Size = new System.Drawing.Size(340, 480);
			// 
			// panelErrorBarXLineColor
			// 
			this.panelErrorBarXLineColor.Controls.Add(this.colorPickerErrorBarXLineColor);
			this.panelErrorBarXLineColor.Controls.Add(this.labelErrorBarXLineColor);
			this.panelErrorBarXLineColor.Name = "panelErrorBarXLineColor";
			this.panelErrorBarXLineColor.Location = new System.Drawing.Point(6, 8);
			this.panelErrorBarXLineColor.Size = new System.Drawing.Size(326, 30);
			// 
			// colorPickerErrorBarXLineColor
			// 
			this.colorPickerErrorBarXLineColor.Name = "colorPickerErrorBarXLineColor";
			this.colorPickerErrorBarXLineColor.Location = new System.Drawing.Point(126, 4);
			this.colorPickerErrorBarXLineColor.Size = new System.Drawing.Size(60, 22);
			this.colorPickerErrorBarXLineColor.ColorChanged += new System.EventHandler(this.colorPickerErrorBarXLineColor_ColorChanged);
			// 
			// labelErrorBarXLineColor
			// 
			this.labelErrorBarXLineColor.Name = "labelErrorBarXLineColor";
			this.labelErrorBarXLineColor.Location = new System.Drawing.Point(4, 7);
			this.labelErrorBarXLineColor.Size = new System.Drawing.Size(118, 18);
			this.labelErrorBarXLineColor.Text = "Line Color";
			// 
			// panelErrorBarXLineDashStyle
			// 
			this.panelErrorBarXLineDashStyle.Controls.Add(this.cboErrorBarXLineDashStyle);
			this.panelErrorBarXLineDashStyle.Controls.Add(this.labelErrorBarXLineDashStyle);
			this.panelErrorBarXLineDashStyle.Name = "panelErrorBarXLineDashStyle";
			this.panelErrorBarXLineDashStyle.Location = new System.Drawing.Point(6, 44);
			this.panelErrorBarXLineDashStyle.Size = new System.Drawing.Size(326, 30);
			// 
			// cboErrorBarXLineDashStyle
			// 
			this.cboErrorBarXLineDashStyle.Name = "cboErrorBarXLineDashStyle";
			this.cboErrorBarXLineDashStyle.Location = new System.Drawing.Point(126, 4);
			this.cboErrorBarXLineDashStyle.Size = new System.Drawing.Size(150, 22);
			this.cboErrorBarXLineDashStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cboErrorBarXLineDashStyle.SelectedIndexChanged += new System.EventHandler(this.cboErrorBarXLineDashStyle_SelectedIndexChanged);
			// 
			// labelErrorBarXLineDashStyle
			// 
			this.labelErrorBarXLineDashStyle.Name = "labelErrorBarXLineDashStyle";
			this.labelErrorBarXLineDashStyle.Location = new System.Drawing.Point(4, 7);
			this.labelErrorBarXLineDashStyle.Size = new System.Drawing.Size(118, 18);
			this.labelErrorBarXLineDashStyle.Text = "Line Dash Style";
			// 
			// panelErrorBarXLineThickness
			// 
			this.panelErrorBarXLineThickness.Controls.Add(this.sliderErrorBarXLineThickness);
			this.panelErrorBarXLineThickness.Controls.Add(this.txtErrorBarXLineThickness);
			this.panelErrorBarXLineThickness.Controls.Add(this.labelErrorBarXLineThickness);
			this.panelErrorBarXLineThickness.Name = "panelErrorBarXLineThickness";
			this.panelErrorBarXLineThickness.Location = new System.Drawing.Point(6, 80);
			this.panelErrorBarXLineThickness.Size = new System.Drawing.Size(326, 30);
			// 
			// sliderErrorBarXLineThickness
			// 
			this.sliderErrorBarXLineThickness.Name = "sliderErrorBarXLineThickness";
			this.sliderErrorBarXLineThickness.Location = new System.Drawing.Point(126, 2);
			this.sliderErrorBarXLineThickness.Size = new System.Drawing.Size(90, 26);
			this.sliderErrorBarXLineThickness.Minimum = 1;
			this.sliderErrorBarXLineThickness.Maximum = 40;
			this.sliderErrorBarXLineThickness.TickStyle = System.Windows.Forms.TickStyle.None;
			this.sliderErrorBarXLineThickness.AutoSize = false;
			this.sliderErrorBarXLineThickness.Scroll += new System.EventHandler(this.sliderErrorBarXLineThickness_Scroll);
			// 
			// txtErrorBarXLineThickness
			// 
			this.txtErrorBarXLineThickness.Name = "txtErrorBarXLineThickness";
			this.txtErrorBarXLineThickness.Location = new System.Drawing.Point(220, 4);
			this.txtErrorBarXLineThickness.Size = new System.Drawing.Size(40, 22);
			this.txtErrorBarXLineThickness.Leave += new System.EventHandler(this.txtErrorBarXLineThickness_Leave);
			// 
			// labelErrorBarXLineThickness
			// 
			this.labelErrorBarXLineThickness.Name = "labelErrorBarXLineThickness";
			this.labelErrorBarXLineThickness.Location = new System.Drawing.Point(4, 7);
			this.labelErrorBarXLineThickness.Size = new System.Drawing.Size(118, 18);
			this.labelErrorBarXLineThickness.Text = "Line Thickness";
			// 
			// chkErrorBarXPlusBar
			// 
			this.chkErrorBarXPlusBar.Name = "chkErrorBarXPlusBar";
			this.chkErrorBarXPlusBar.Location = new System.Drawing.Point(6, 116);
			this.chkErrorBarXPlusBar.Size = new System.Drawing.Size(326, 22);
			this.chkErrorBarXPlusBar.Text = "Error Bar X Plus Bar";
			this.chkErrorBarXPlusBar.CheckStateChanged += new System.EventHandler(this.chkErrorMarXPlusBar_CheckStateChanged);
			// 
			// chkErrorBarXMinusBar
			// 
			this.chkErrorBarXMinusBar.Name = "chkErrorBarXMinusBar";
			this.chkErrorBarXMinusBar.Location = new System.Drawing.Point(6, 144);
			this.chkErrorBarXMinusBar.Size = new System.Drawing.Size(326, 22);
			this.chkErrorBarXMinusBar.Text = "Error Bar X Minus Bar";
			this.chkErrorBarXMinusBar.CheckStateChanged += new System.EventHandler(this.chkErrorBarXMinusBar_CheckStateChanged);
			// 
			// panelErrorBarXTypeBack
			// 
			this.panelErrorBarXTypeBack.Controls.Add(this.cboErrorBarXType);
			this.panelErrorBarXTypeBack.Controls.Add(this.labelErrorBarTypeX);
			this.panelErrorBarXTypeBack.Name = "panelErrorBarXTypeBack";
			this.panelErrorBarXTypeBack.Location = new System.Drawing.Point(6, 172);
			this.panelErrorBarXTypeBack.Size = new System.Drawing.Size(326, 30);
			// 
			// cboErrorBarXType
			// 
			this.cboErrorBarXType.Name = "cboErrorBarXType";
			this.cboErrorBarXType.Location = new System.Drawing.Point(126, 4);
			this.cboErrorBarXType.Size = new System.Drawing.Size(150, 22);
			this.cboErrorBarXType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cboErrorBarXType.SelectedIndexChanged += new System.EventHandler(this.cboErrorBarXType_SelectedIndexChanged);
			// 
			// labelErrorBarTypeX
			// 
			this.labelErrorBarTypeX.Name = "labelErrorBarTypeX";
			this.labelErrorBarTypeX.Location = new System.Drawing.Point(4, 7);
			this.labelErrorBarTypeX.Size = new System.Drawing.Size(118, 18);
			this.labelErrorBarTypeX.Text = "Type X";
			// 
			// panelErrorBarXFixedValueBack
			// 
			this.panelErrorBarXFixedValueBack.Controls.Add(this.txtErrorBarXFixedValue);
			this.panelErrorBarXFixedValueBack.Controls.Add(this.lblErrorBarXFixedValue);
			this.panelErrorBarXFixedValueBack.Name = "panelErrorBarXFixedValueBack";
			this.panelErrorBarXFixedValueBack.Location = new System.Drawing.Point(6, 208);
			this.panelErrorBarXFixedValueBack.Size = new System.Drawing.Size(326, 30);
			// 
			// txtErrorBarXFixedValue
			// 
			this.txtErrorBarXFixedValue.Name = "txtErrorBarXFixedValue";
			this.txtErrorBarXFixedValue.Location = new System.Drawing.Point(126, 4);
			this.txtErrorBarXFixedValue.Size = new System.Drawing.Size(150, 22);
			this.txtErrorBarXFixedValue.Leave += new System.EventHandler(this.txtErrorBarXFixedValue_Leave);
			// 
			// lblErrorBarXFixedValue
			// 
			this.lblErrorBarXFixedValue.Name = "lblErrorBarXFixedValue";
			this.lblErrorBarXFixedValue.Location = new System.Drawing.Point(4, 7);
			this.lblErrorBarXFixedValue.Size = new System.Drawing.Size(118, 18);
			this.lblErrorBarXFixedValue.Text = "Fixed Value";
			// 
			// panelErrorBarXStandardDeviationBack
			// 
			this.panelErrorBarXStandardDeviationBack.Controls.Add(this.txtErrorBarXStandardDeviation);
			this.panelErrorBarXStandardDeviationBack.Controls.Add(this.sliderErrorBarXStandardDeviation);
			this.panelErrorBarXStandardDeviationBack.Controls.Add(this.labelErrorBarXStandardDeviation);
			this.panelErrorBarXStandardDeviationBack.Name = "panelErrorBarXStandardDeviationBack";
			this.panelErrorBarXStandardDeviationBack.Location = new System.Drawing.Point(6, 244);
			this.panelErrorBarXStandardDeviationBack.Size = new System.Drawing.Size(326, 30);
			// 
			// txtErrorBarXStandardDeviation
			// 
			this.txtErrorBarXStandardDeviation.Name = "txtErrorBarXStandardDeviation";
			this.txtErrorBarXStandardDeviation.Location = new System.Drawing.Point(126, 4);
			this.txtErrorBarXStandardDeviation.Size = new System.Drawing.Size(40, 22);
			this.txtErrorBarXStandardDeviation.Leave += new System.EventHandler(this.txtErrorBarXStandardDeviation_Leave);
			// 
			// sliderErrorBarXStandardDeviation
			// 
			this.sliderErrorBarXStandardDeviation.Name = "sliderErrorBarXStandardDeviation";
			this.sliderErrorBarXStandardDeviation.Location = new System.Drawing.Point(170, 2);
			this.sliderErrorBarXStandardDeviation.Size = new System.Drawing.Size(90, 26);
			this.sliderErrorBarXStandardDeviation.Minimum = 1;
			this.sliderErrorBarXStandardDeviation.Maximum = 10;
			this.sliderErrorBarXStandardDeviation.TickStyle = System.Windows.Forms.TickStyle.None;
			this.sliderErrorBarXStandardDeviation.AutoSize = false;
			this.sliderErrorBarXStandardDeviation.Scroll += new System.EventHandler(this.sliderErrorBarXStandardDeviation_Scroll);
			// 
			// labelErrorBarXStandardDeviation
			// 
			this.labelErrorBarXStandardDeviation.Name = "labelErrorBarXStandardDeviation";
			this.labelErrorBarXStandardDeviation.Location = new System.Drawing.Point(4, 7);
			this.labelErrorBarXStandardDeviation.Size = new System.Drawing.Size(118, 18);
			this.labelErrorBarXStandardDeviation.Text = "Standard Deviation";
			// 
			// panelErrorBarXPercentageBack
			// 
			this.panelErrorBarXPercentageBack.Controls.Add(this.txtErrorBarXPercentage);
			this.panelErrorBarXPercentageBack.Controls.Add(this.lblErrorBarXPercentage);
			this.panelErrorBarXPercentageBack.Controls.Add(this.sliderErrorBarXPercentage);
			this.panelErrorBarXPercentageBack.Name = "panelErrorBarXPercentageBack";
			this.panelErrorBarXPercentageBack.Location = new System.Drawing.Point(6, 280);
			this.panelErrorBarXPercentageBack.Size = new System.Drawing.Size(326, 30);
			// 
			// txtErrorBarXPercentage
			// 
			this.txtErrorBarXPercentage.Name = "txtErrorBarXPercentage";
			this.txtErrorBarXPercentage.Location = new System.Drawing.Point(126, 4);
			this.txtErrorBarXPercentage.Size = new System.Drawing.Size(40, 22);
			this.txtErrorBarXPercentage.Leave += new System.EventHandler(this.txtErrorBarXPercentage_Leave);
			// 
			// lblErrorBarXPercentage
			// 
			this.lblErrorBarXPercentage.Name = "lblErrorBarXPercentage";
			this.lblErrorBarXPercentage.Location = new System.Drawing.Point(4, 7);
			this.lblErrorBarXPercentage.Size = new System.Drawing.Size(118, 18);
			this.lblErrorBarXPercentage.Text = "Percentage";
			// 
			// sliderErrorBarXPercentage
			// 
			this.sliderErrorBarXPercentage.Name = "sliderErrorBarXPercentage";
			this.sliderErrorBarXPercentage.Location = new System.Drawing.Point(170, 2);
			this.sliderErrorBarXPercentage.Size = new System.Drawing.Size(90, 26);
			this.sliderErrorBarXPercentage.Minimum = 0;
			this.sliderErrorBarXPercentage.Maximum = 100;
			this.sliderErrorBarXPercentage.TickStyle = System.Windows.Forms.TickStyle.None;
			this.sliderErrorBarXPercentage.AutoSize = false;
			this.sliderErrorBarXPercentage.Scroll += new System.EventHandler(this.sliderErrorBarXPercentage_Scroll);
			// 
			// panelStatisticsErrorBarY
			// 
			this.panelStatisticsErrorBarY.Controls.Add(this.panelErrorBarYLineColor);
			this.panelStatisticsErrorBarY.Controls.Add(this.panelErrorBarYLineDashStyle);
			this.panelStatisticsErrorBarY.Controls.Add(this.panelErrorBarYLineThickness);
			this.panelStatisticsErrorBarY.Controls.Add(this.chkErrorBarYPlusBar);
			this.panelStatisticsErrorBarY.Controls.Add(this.chkErrorBarYMinusBar);
			this.panelStatisticsErrorBarY.Controls.Add(this.panelErrorBarTypeYBack);
			this.panelStatisticsErrorBarY.Controls.Add(this.panelErrorBarYfixedValue);
			this.panelStatisticsErrorBarY.Controls.Add(this.panelErrorBarYStandardDeviation);
			this.panelStatisticsErrorBarY.Controls.Add(this.panelErrorBarYPercentage);
			this.panelStatisticsErrorBarY.Name = "panelStatisticsErrorBarY";
			this.panelStatisticsErrorBarY.Location = new System.Drawing.Point(0, 0);
			this.panelStatisticsErrorBarY.Size = new System.Drawing.Size(340, 480);
			// 
			// panelErrorBarYLineColor
			// 
			this.panelErrorBarYLineColor.Controls.Add(this.colorPickerErrorBarYLineColor);
			this.panelErrorBarYLineColor.Controls.Add(this.labelErrorBarYLineColor);
			this.panelErrorBarYLineColor.Name = "panelErrorBarYLineColor";
			this.panelErrorBarYLineColor.Location = new System.Drawing.Point(6, 8);
			this.panelErrorBarYLineColor.Size = new System.Drawing.Size(326, 30);
			// 
			// colorPickerErrorBarYLineColor
			// 
			this.colorPickerErrorBarYLineColor.Name = "colorPickerErrorBarYLineColor";
			this.colorPickerErrorBarYLineColor.Location = new System.Drawing.Point(126, 4);
			this.colorPickerErrorBarYLineColor.Size = new System.Drawing.Size(60, 22);
			this.colorPickerErrorBarYLineColor.ColorChanged += new System.EventHandler(this.colorPickerErrorBarYLineColor_ColorChanged);
			// 
			// labelErrorBarYLineColor
			// 
			this.labelErrorBarYLineColor.Name = "labelErrorBarYLineColor";
			this.labelErrorBarYLineColor.Location = new System.Drawing.Point(4, 7);
			this.labelErrorBarYLineColor.Size = new System.Drawing.Size(118, 18);
			this.labelErrorBarYLineColor.Text = "Line Color";
			// 
			// panelErrorBarYLineDashStyle
			// 
			this.panelErrorBarYLineDashStyle.Controls.Add(this.cboErrorBarYLineDashStyle);
			this.panelErrorBarYLineDashStyle.Controls.Add(this.labelErrorBarYLineDashStyle);
			this.panelErrorBarYLineDashStyle.Name = "panelErrorBarYLineDashStyle";
			this.panelErrorBarYLineDashStyle.Location = new System.Drawing.Point(6, 44);
			this.panelErrorBarYLineDashStyle.Size = new System.Drawing.Size(326, 30);
			// 
			// cboErrorBarYLineDashStyle
			// 
			this.cboErrorBarYLineDashStyle.Name = "cboErrorBarYLineDashStyle";
			this.cboErrorBarYLineDashStyle.Location = new System.Drawing.Point(126, 4);
			this.cboErrorBarYLineDashStyle.Size = new System.Drawing.Size(150, 22);
			this.cboErrorBarYLineDashStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cboErrorBarYLineDashStyle.SelectedIndexChanged += new System.EventHandler(this.cboErrorBarYLineDashStyle_SelectedIndexChanged);
			// 
			// labelErrorBarYLineDashStyle
			// 
			this.labelErrorBarYLineDashStyle.Name = "labelErrorBarYLineDashStyle";
			this.labelErrorBarYLineDashStyle.Location = new System.Drawing.Point(4, 7);
			this.labelErrorBarYLineDashStyle.Size = new System.Drawing.Size(118, 18);
			this.labelErrorBarYLineDashStyle.Text = "Line Dash Style";
			// 
			// panelErrorBarYLineThickness
			// 
			this.panelErrorBarYLineThickness.Controls.Add(this.sliderErrorBarYLineThickness);
			this.panelErrorBarYLineThickness.Controls.Add(this.txtErrorBarYLineThickness);
			this.panelErrorBarYLineThickness.Controls.Add(this.labelErrorBarYLineThickness);
			this.panelErrorBarYLineThickness.Name = "panelErrorBarYLineThickness";
			this.panelErrorBarYLineThickness.Location = new System.Drawing.Point(6, 80);
			this.panelErrorBarYLineThickness.Size = new System.Drawing.Size(326, 30);
			// 
			// sliderErrorBarYLineThickness
			// 
			this.sliderErrorBarYLineThickness.Name = "sliderErrorBarYLineThickness";
			this.sliderErrorBarYLineThickness.Location = new System.Drawing.Point(126, 2);
			this.sliderErrorBarYLineThickness.Size = new System.Drawing.Size(90, 26);
			this.sliderErrorBarYLineThickness.Minimum = 1;
			this.sliderErrorBarYLineThickness.Maximum = 40;
			this.sliderErrorBarYLineThickness.TickStyle = System.Windows.Forms.TickStyle.None;
			this.sliderErrorBarYLineThickness.AutoSize = false;
			this.sliderErrorBarYLineThickness.Scroll += new System.EventHandler(this.sliderErrorBarYLineThickness_Scroll);
			// 
			// txtErrorBarYLineThickness
			// 
			this.txtErrorBarYLineThickness.Name = "txtErrorBarYLineThickness";
			this.txtErrorBarYLineThickness.Location = new System.Drawing.Point(220, 4);
			this.txtErrorBarYLineThickness.Size = new System.Drawing.Size(40, 22);
			this.txtErrorBarYLineThickness.Leave += new System.EventHandler(this.txtErrorBarYLineThickness_Leave);
			// 
			// labelErrorBarYLineThickness
			// 
			this.labelErrorBarYLineThickness.Name = "labelErrorBarYLineThickness";
			this.labelErrorBarYLineThickness.Location = new System.Drawing.Point(4, 7);
			this.labelErrorBarYLineThickness.Size = new System.Drawing.Size(118, 18);
			this.labelErrorBarYLineThickness.Text = "Line Thickness";
			// 
			// chkErrorBarYPlusBar
			// 
			this.chkErrorBarYPlusBar.Name = "chkErrorBarYPlusBar";
			this.chkErrorBarYPlusBar.Location = new System.Drawing.Point(6, 116);
			this.chkErrorBarYPlusBar.Size = new System.Drawing.Size(326, 22);
			this.chkErrorBarYPlusBar.Text = "Error Bar Y Plus Bar";
			this.chkErrorBarYPlusBar.CheckStateChanged += new System.EventHandler(this.chkErrorBarYPlusBar_CheckStateChanged);
			// 
			// chkErrorBarYMinusBar
			// 
			this.chkErrorBarYMinusBar.Name = "chkErrorBarYMinusBar";
			this.chkErrorBarYMinusBar.Location = new System.Drawing.Point(6, 144);
			this.chkErrorBarYMinusBar.Size = new System.Drawing.Size(326, 22);
			this.chkErrorBarYMinusBar.Text = "Error Bar Y Minus Bar";
			this.chkErrorBarYMinusBar.CheckStateChanged += new System.EventHandler(this.chkErrorBarYMinusBar_CheckStateChanged);
			// 
			// panelErrorBarTypeYBack
			// 
			this.panelErrorBarTypeYBack.Controls.Add(this.cboErrorBarTypeY);
			this.panelErrorBarTypeYBack.Controls.Add(this.labelErrorBarTypeY);
			this.panelErrorBarTypeYBack.Name = "panelErrorBarTypeYBack";
			this.panelErrorBarTypeYBack.Location = new System.Drawing.Point(6, 172);
			this.panelErrorBarTypeYBack.Size = new System.Drawing.Size(326, 30);
			// 
			// cboErrorBarTypeY
			// 
			this.cboErrorBarTypeY.Name = "cboErrorBarTypeY";
			this.cboErrorBarTypeY.Location = new System.Drawing.Point(126, 4);
			this.cboErrorBarTypeY.Size = new System.Drawing.Size(150, 22);
			this.cboErrorBarTypeY.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cboErrorBarTypeY.SelectedIndexChanged += new System.EventHandler(this.cboErrorBarTypeY_SelectedIndexChanged);
			// 
			// labelErrorBarTypeY
			// 
			this.labelErrorBarTypeY.Name = "labelErrorBarTypeY";
			this.labelErrorBarTypeY.Location = new System.Drawing.Point(4, 7);
			this.labelErrorBarTypeY.Size = new System.Drawing.Size(118, 18);
			this.labelErrorBarTypeY.Text = "Type Y";
			// 
			// panelErrorBarYfixedValue
			// 
			this.panelErrorBarYfixedValue.Controls.Add(this.txtErrorBarYFixedValue);
			this.panelErrorBarYfixedValue.Controls.Add(this.lblErrorBarYFixedValue);
			this.panelErrorBarYfixedValue.Name = "panelErrorBarYfixedValue";
			this.panelErrorBarYfixedValue.Location = new System.Drawing.Point(6, 208);
			this.panelErrorBarYfixedValue.Size = new System.Drawing.Size(326, 30);
			// 
			// txtErrorBarYFixedValue
			// 
			this.txtErrorBarYFixedValue.Name = "txtErrorBarYFixedValue";
			this.txtErrorBarYFixedValue.Location = new System.Drawing.Point(126, 4);
			this.txtErrorBarYFixedValue.Size = new System.Drawing.Size(150, 22);
			this.txtErrorBarYFixedValue.Leave += new System.EventHandler(this.txtErrorBarYFixedValue_Leave);
			// 
			// lblErrorBarYFixedValue
			// 
			this.lblErrorBarYFixedValue.Name = "lblErrorBarYFixedValue";
			this.lblErrorBarYFixedValue.Location = new System.Drawing.Point(4, 7);
			this.lblErrorBarYFixedValue.Size = new System.Drawing.Size(118, 18);
			this.lblErrorBarYFixedValue.Text = "Fixed Value";
			// 
			// panelErrorBarYStandardDeviation
			// 
			this.panelErrorBarYStandardDeviation.Controls.Add(this.txtErrorBarYStandardDeviation);
			this.panelErrorBarYStandardDeviation.Controls.Add(this.sliderErrorBarYStandardDeviation);
			this.panelErrorBarYStandardDeviation.Controls.Add(this.lblErrorBarYStandardDeviation);
			this.panelErrorBarYStandardDeviation.Name = "panelErrorBarYStandardDeviation";
			this.panelErrorBarYStandardDeviation.Location = new System.Drawing.Point(6, 244);
			this.panelErrorBarYStandardDeviation.Size = new System.Drawing.Size(326, 30);
			// 
			// txtErrorBarYStandardDeviation
			// 
			this.txtErrorBarYStandardDeviation.Name = "txtErrorBarYStandardDeviation";
			this.txtErrorBarYStandardDeviation.Location = new System.Drawing.Point(126, 4);
			this.txtErrorBarYStandardDeviation.Size = new System.Drawing.Size(40, 22);
			this.txtErrorBarYStandardDeviation.Leave += new System.EventHandler(this.txtErrorBarYStandardDeviation_Leave);
			// 
			// sliderErrorBarYStandardDeviation
			// 
			this.sliderErrorBarYStandardDeviation.Name = "sliderErrorBarYStandardDeviation";
			this.sliderErrorBarYStandardDeviation.Location = new System.Drawing.Point(170, 2);
			this.sliderErrorBarYStandardDeviation.Size = new System.Drawing.Size(90, 26);
			this.sliderErrorBarYStandardDeviation.Minimum = 1;
			this.sliderErrorBarYStandardDeviation.Maximum = 10;
			this.sliderErrorBarYStandardDeviation.TickStyle = System.Windows.Forms.TickStyle.None;
			this.sliderErrorBarYStandardDeviation.AutoSize = false;
			this.sliderErrorBarYStandardDeviation.Scroll += new System.EventHandler(this.sliderErrorBarYStandardDeviation_Scroll);
			// 
			// lblErrorBarYStandardDeviation
			// 
			this.lblErrorBarYStandardDeviation.Name = "lblErrorBarYStandardDeviation";
			this.lblErrorBarYStandardDeviation.Location = new System.Drawing.Point(4, 7);
			this.lblErrorBarYStandardDeviation.Size = new System.Drawing.Size(118, 18);
			this.lblErrorBarYStandardDeviation.Text = "Standard Deviation";
			// 
			// panelErrorBarYPercentage
			// 
			this.panelErrorBarYPercentage.Controls.Add(this.txtErrorBarYPercentage);
			this.panelErrorBarYPercentage.Controls.Add(this.lblErrorBarYPercentage);
			this.panelErrorBarYPercentage.Controls.Add(this.sliderErrorBarYPercentage);
			this.panelErrorBarYPercentage.Name = "panelErrorBarYPercentage";
			this.panelErrorBarYPercentage.Location = new System.Drawing.Point(6, 280);
			this.panelErrorBarYPercentage.Size = new System.Drawing.Size(326, 30);
			// 
			// txtErrorBarYPercentage
			// 
			this.txtErrorBarYPercentage.Name = "txtErrorBarYPercentage";
			this.txtErrorBarYPercentage.Location = new System.Drawing.Point(126, 4);
			this.txtErrorBarYPercentage.Size = new System.Drawing.Size(40, 22);
			this.txtErrorBarYPercentage.Leave += new System.EventHandler(this.txtErrorBarYPercentage_Leave);
			// 
			// lblErrorBarYPercentage
			// 
			this.lblErrorBarYPercentage.Name = "lblErrorBarYPercentage";
			this.lblErrorBarYPercentage.Location = new System.Drawing.Point(4, 7);
			this.lblErrorBarYPercentage.Size = new System.Drawing.Size(118, 18);
			this.lblErrorBarYPercentage.Text = "Percentage";
			// 
			// sliderErrorBarYPercentage
			// 
			this.sliderErrorBarYPercentage.Name = "sliderErrorBarYPercentage";
			this.sliderErrorBarYPercentage.Location = new System.Drawing.Point(170, 2);
			this.sliderErrorBarYPercentage.Size = new System.Drawing.Size(90, 26);
			this.sliderErrorBarYPercentage.Minimum = 0;
			this.sliderErrorBarYPercentage.Maximum = 100;
			this.sliderErrorBarYPercentage.TickStyle = System.Windows.Forms.TickStyle.None;
			this.sliderErrorBarYPercentage.AutoSize = false;
			this.sliderErrorBarYPercentage.Scroll += new System.EventHandler(this.sliderErrorBarYPercentage_Scroll);
			// 
			// panelStatisticsMinMax
			// 
			this.panelStatisticsMinMax.Controls.Add(this.chkMinMaxOn);
			this.panelStatisticsMinMax.Controls.Add(this.panelMinMaxSeriesBack);
			this.panelStatisticsMinMax.Controls.Add(this.panelMinMaxLineColorBack);
			this.panelStatisticsMinMax.Controls.Add(this.panelMinMaxLineDashStyleBack);
			this.panelStatisticsMinMax.Controls.Add(this.panelMinMaxLineThicknessBack);
			this.panelStatisticsMinMax.Controls.Add(this.panelMinMaxTransparencyBack);
			this.panelStatisticsMinMax.Name = "panelStatisticsMinMax";
			this.panelStatisticsMinMax.Location = new System.Drawing.Point(0, 0);
			this.panelStatisticsMinMax.Size = new System.Drawing.Size(340, 480);
			// 
			// chkMinMaxOn
			// 
			this.chkMinMaxOn.Name = "chkMinMaxOn";
			this.chkMinMaxOn.Location = new System.Drawing.Point(6, 8);
			this.chkMinMaxOn.Size = new System.Drawing.Size(326, 22);
			this.chkMinMaxOn.Text = "Min Max On";
			this.chkMinMaxOn.CheckStateChanged += new System.EventHandler(this.chkMinMaxOn_CheckStateChanged);
			// 
			// panelMinMaxSeriesBack
			// 
			this.panelMinMaxSeriesBack.Controls.Add(this.cboMinMaxSeries);
			this.panelMinMaxSeriesBack.Controls.Add(this.labelMinMaxSeries);
			this.panelMinMaxSeriesBack.Name = "panelMinMaxSeriesBack";
			this.panelMinMaxSeriesBack.Location = new System.Drawing.Point(6, 36);
			this.panelMinMaxSeriesBack.Size = new System.Drawing.Size(326, 30);
			// 
			// cboMinMaxSeries
			// 
			this.cboMinMaxSeries.Name = "cboMinMaxSeries";
			this.cboMinMaxSeries.Location = new System.Drawing.Point(126, 4);
			this.cboMinMaxSeries.Size = new System.Drawing.Size(150, 22);
			this.cboMinMaxSeries.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cboMinMaxSeries.SelectedIndexChanged += new System.EventHandler(this.cboMinMaxSeries_SelectedIndexChanged);
			// 
			// labelMinMaxSeries
			// 
			this.labelMinMaxSeries.Name = "labelMinMaxSeries";
			this.labelMinMaxSeries.Location = new System.Drawing.Point(4, 7);
			this.labelMinMaxSeries.Size = new System.Drawing.Size(118, 18);
			this.labelMinMaxSeries.Text = "Series";
			// 
			// panelMinMaxLineColorBack
			// 
			this.panelMinMaxLineColorBack.Controls.Add(this.colorPickerMinMaxLineColor);
			this.panelMinMaxLineColorBack.Controls.Add(this.labelMinMaxLineColor);
			this.panelMinMaxLineColorBack.Name = "panelMinMaxLineColorBack";
			this.panelMinMaxLineColorBack.Location = new System.Drawing.Point(6, 72);
			this.panelMinMaxLineColorBack.Size = new System.Drawing.Size(326, 30);
			// 
			// colorPickerMinMaxLineColor
			// 
			this.colorPickerMinMaxLineColor.Name = "colorPickerMinMaxLineColor";
			this.colorPickerMinMaxLineColor.Location = new System.Drawing.Point(126, 4);
			this.colorPickerMinMaxLineColor.Size = new System.Drawing.Size(60, 22);
			this.colorPickerMinMaxLineColor.ColorChanged += new System.EventHandler(this.colorPickerMinMaxLineColor_ColorChanged);
			// 
			// labelMinMaxLineColor
			// 
			this.labelMinMaxLineColor.Name = "labelMinMaxLineColor";
			this.labelMinMaxLineColor.Location = new System.Drawing.Point(4, 7);
			this.labelMinMaxLineColor.Size = new System.Drawing.Size(118, 18);
			this.labelMinMaxLineColor.Text = "Line Color";
			// 
			// panelMinMaxLineDashStyleBack
			// 
			this.panelMinMaxLineDashStyleBack.Controls.Add(this.cboMinMaxLineDashStyle);
			this.panelMinMaxLineDashStyleBack.Controls.Add(this.labelMinMaxLineDashStyle);
			this.panelMinMaxLineDashStyleBack.Name = "panelMinMaxLineDashStyleBack";
			this.panelMinMaxLineDashStyleBack.Location = new System.Drawing.Point(6, 108);
			this.panelMinMaxLineDashStyleBack.Size = new System.Drawing.Size(326, 30);
			// 
			// cboMinMaxLineDashStyle
			// 
			this.cboMinMaxLineDashStyle.Name = "cboMinMaxLineDashStyle";
			this.cboMinMaxLineDashStyle.Location = new System.Drawing.Point(126, 4);
			this.cboMinMaxLineDashStyle.Size = new System.Drawing.Size(150, 22);
			this.cboMinMaxLineDashStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cboMinMaxLineDashStyle.SelectedIndexChanged += new System.EventHandler(this.cboMinMaxLineDashStyle_SelectedIndexChanged);
			// 
			// labelMinMaxLineDashStyle
			// 
			this.labelMinMaxLineDashStyle.Name = "labelMinMaxLineDashStyle";
			this.labelMinMaxLineDashStyle.Location = new System.Drawing.Point(4, 7);
			this.labelMinMaxLineDashStyle.Size = new System.Drawing.Size(118, 18);
			this.labelMinMaxLineDashStyle.Text = "Line Dash Style";
			// 
			// panelMinMaxLineThicknessBack
			// 
			this.panelMinMaxLineThicknessBack.Controls.Add(this.sliderMinMaxLineThickness);
			this.panelMinMaxLineThicknessBack.Controls.Add(this.txtMinMaxLineThickness);
			this.panelMinMaxLineThicknessBack.Controls.Add(this.labelMinMaxLineThickness);
			this.panelMinMaxLineThicknessBack.Name = "panelMinMaxLineThicknessBack";
			this.panelMinMaxLineThicknessBack.Location = new System.Drawing.Point(6, 144);
			this.panelMinMaxLineThicknessBack.Size = new System.Drawing.Size(326, 30);
			// 
			// sliderMinMaxLineThickness
			// 
			this.sliderMinMaxLineThickness.Name = "sliderMinMaxLineThickness";
			this.sliderMinMaxLineThickness.Location = new System.Drawing.Point(126, 2);
			this.sliderMinMaxLineThickness.Size = new System.Drawing.Size(90, 26);
			this.sliderMinMaxLineThickness.Minimum = 1;
			this.sliderMinMaxLineThickness.Maximum = 40;
			this.sliderMinMaxLineThickness.TickStyle = System.Windows.Forms.TickStyle.None;
			this.sliderMinMaxLineThickness.AutoSize = false;
			this.sliderMinMaxLineThickness.Scroll += new System.EventHandler(this.sliderMinMaxLineThickness_Scroll);
			// 
			// txtMinMaxLineThickness
			// 
			this.txtMinMaxLineThickness.Name = "txtMinMaxLineThickness";
			this.txtMinMaxLineThickness.Location = new System.Drawing.Point(220, 4);
			this.txtMinMaxLineThickness.Size = new System.Drawing.Size(40, 22);
			this.txtMinMaxLineThickness.Leave += new System.EventHandler(this.txtMinMaxLineThickness_Leave);
			// 
			// labelMinMaxLineThickness
			// 
			this.labelMinMaxLineThickness.Name = "labelMinMaxLineThickness";
			this.labelMinMaxLineThickness.Location = new System.Drawing.Point(4, 7);
			this.labelMinMaxLineThickness.Size = new System.Drawing.Size(118, 18);
			this.labelMinMaxLineThickness.Text = "Line Thickness";
			// 
			// panelMinMaxTransparencyBack
			// 
			this.panelMinMaxTransparencyBack.Controls.Add(this.labelMinMaxTransparency);
			this.panelMinMaxTransparencyBack.Controls.Add(this.sliderMinMaxTransparency);
			this.panelMinMaxTransparencyBack.Controls.Add(this.txtMinMaxTransparency);
			this.panelMinMaxTransparencyBack.Name = "panelMinMaxTransparencyBack";
			this.panelMinMaxTransparencyBack.Location = new System.Drawing.Point(6, 180);
			this.panelMinMaxTransparencyBack.Size = new System.Drawing.Size(326, 30);
			// 
			// labelMinMaxTransparency
			// 
			this.labelMinMaxTransparency.Name = "labelMinMaxTransparency";
			this.labelMinMaxTransparency.Location = new System.Drawing.Point(4, 7);
			this.labelMinMaxTransparency.Size = new System.Drawing.Size(118, 18);
			this.labelMinMaxTransparency.Text = "Transparency";
			// 
			// sliderMinMaxTransparency
			// 
			this.sliderMinMaxTransparency.Name = "sliderMinMaxTransparency";
			this.sliderMinMaxTransparency.Location = new System.Drawing.Point(126, 2);
			this.sliderMinMaxTransparency.Size = new System.Drawing.Size(90, 26);
			this.sliderMinMaxTransparency.Minimum = 0;
			this.sliderMinMaxTransparency.Maximum = 100;
			this.sliderMinMaxTransparency.TickStyle = System.Windows.Forms.TickStyle.None;
			this.sliderMinMaxTransparency.AutoSize = false;
			this.sliderMinMaxTransparency.Scroll += new System.EventHandler(this.sliderMinMaxTransparency_Scroll);
			// 
			// txtMinMaxTransparency
			// 
			this.txtMinMaxTransparency.Name = "txtMinMaxTransparency";
			this.txtMinMaxTransparency.Location = new System.Drawing.Point(220, 4);
			this.txtMinMaxTransparency.Size = new System.Drawing.Size(40, 22);
			this.txtMinMaxTransparency.Leave += new System.EventHandler(this.txtMinMaxTransparency_Leave);
			// 
			// panelChart
			// 
			this.panelChart.Name = "panelChart";
			this.panelChart.Location = new System.Drawing.Point(400, 10);
			this.panelChart.Size = new System.Drawing.Size(600, 480);
			// 
			// chkAutoRun
			// 
			this.chkAutoRun.Name = "chkAutoRun";
			this.chkAutoRun.Location = new System.Drawing.Point(850, 4);
			this.chkAutoRun.Size = new System.Drawing.Size(150, 20);
			this.chkAutoRun.Text = "Auto Run";
			this.chkAutoRun.CheckStateChanged += new System.EventHandler(this.chkAutoRun_CheckStateChanged);
			// 
			// panelTop
			// 
			this.panelTop.Name = "panelTop";
			this.panelTop.Location = new System.Drawing.Point(0, 0);
			this.panelTop.Size = new System.Drawing.Size(1010, 64);
			this.panelTop.BackColor = System.Drawing.Color.FromArgb(86, 148, 238);
			this.panelTop.Dock = System.Windows.Forms.DockStyle.Top;
			// 
			// panelTab
			// 
			this.panelTab.Controls.Add(this.pictureBoxTabTransparent);
			this.panelTab.Controls.Add(this.picBox3DWhite);
			this.panelTab.Controls.Add(this.picBoxAnnotationWhite);
			this.panelTab.Controls.Add(this.picBoxStatisticsWhite);
			this.panelTab.Controls.Add(this.picBoxBackgroundWhite);
			this.panelTab.Controls.Add(this.picBoxMarkersWhite);
			this.panelTab.Controls.Add(this.pictureBoxTabBottomBar);
			this.panelTab.Controls.Add(this.picBoxMarkersBlue);
			this.panelTab.Controls.Add(this.picBox3DBlue);
			this.panelTab.Controls.Add(this.picBoxLegendsWhite);
			this.panelTab.Controls.Add(this.picBoxLegendsBlue);
			this.panelTab.Controls.Add(this.picBoxStatisticsBlue);
			this.panelTab.Controls.Add(this.picBoxBackgroundBlue);
			this.panelTab.Controls.Add(this.picBoxAnnotationBlue);
			this.panelTab.Controls.Add(this.picBoxTitlesWhite);
			this.panelTab.Controls.Add(this.picBoxGeneralBlue);
			this.panelTab.Controls.Add(this.picBoxGeneralWhite);
			this.panelTab.Controls.Add(this.picBoxAxisWhite);
			this.panelTab.Controls.Add(this.picBoxTitlesBlue);
			this.panelTab.Controls.Add(this.picBoxAxisBlue);
			this.panelTab.Name = "panelTab";
			this.panelTab.Location = new System.Drawing.Point(145, 34);
			this.panelTab.Size = new System.Drawing.Size(720, 30);
			this.panelTab.MouseDown += new System.Windows.Forms.MouseEventHandler(this.panelTab_MouseDown);
			this.panelTab.MouseMove += new System.Windows.Forms.MouseEventHandler(this.panelTab_MouseMove);
			this.panelTab.MouseUp += new System.Windows.Forms.MouseEventHandler(this.panelTab_MouseUp);
			// 
			// pictureBoxTabTransparent
			// 
			this.pictureBoxTabTransparent.Name = "pictureBoxTabTransparent";
			this.pictureBoxTabTransparent.Location = new System.Drawing.Point(0, 0);
			this.pictureBoxTabTransparent.Size = new System.Drawing.Size(1, 1);
			this.pictureBoxTabTransparent.BackColor = System.Drawing.Color.White;
			// 
			// picBox3DWhite
			// 
			this.picBox3DWhite.Name = "picBox3DWhite";
			this.picBox3DWhite.Location = new System.Drawing.Point(640, 0);
			this.picBox3DWhite.Size = new System.Drawing.Size(78, 28);
			this.picBox3DWhite.BackColor = System.Drawing.Color.White;
			this.picBox3DWhite.Click += new System.EventHandler(this.picBox3DWhite_Click);
			// 
			// picBoxAnnotationWhite
			// 
			this.picBoxAnnotationWhite.Name = "picBoxAnnotationWhite";
			this.picBoxAnnotationWhite.Location = new System.Drawing.Point(560, 0);
			this.picBoxAnnotationWhite.Size = new System.Drawing.Size(78, 28);
			this.picBoxAnnotationWhite.BackColor = System.Drawing.Color.White;
			this.picBoxAnnotationWhite.Click += new System.EventHandler(this.picBoxAnnotationWhite_Click);
			// 
			// picBoxStatisticsWhite
			// 
			this.picBoxStatisticsWhite.Name = "picBoxStatisticsWhite";
			this.picBoxStatisticsWhite.Location = new System.Drawing.Point(480, 0);
			this.picBoxStatisticsWhite.Size = new System.Drawing.Size(78, 28);
			this.picBoxStatisticsWhite.BackColor = System.Drawing.Color.White;
			this.picBoxStatisticsWhite.Click += new System.EventHandler(this.picBoxStatisticsWhite_Click);
			// 
			// picBoxBackgroundWhite
			// 
			this.picBoxBackgroundWhite.Name = "picBoxBackgroundWhite";
			this.picBoxBackgroundWhite.Location = new System.Drawing.Point(400, 0);
			this.picBoxBackgroundWhite.Size = new System.Drawing.Size(78, 28);
			this.picBoxBackgroundWhite.BackColor = System.Drawing.Color.White;
			this.picBoxBackgroundWhite.Click += new System.EventHandler(this.picBoxBackgroundWhite_Click);
			// 
			// picBoxMarkersWhite
			// 
			this.picBoxMarkersWhite.Name = "picBoxMarkersWhite";
			this.picBoxMarkersWhite.Location = new System.Drawing.Point(160, 0);
			this.picBoxMarkersWhite.Size = new System.Drawing.Size(78, 28);
			this.picBoxMarkersWhite.BackColor = System.Drawing.Color.White;
			this.picBoxMarkersWhite.Click += new System.EventHandler(this.picBoxMarkersWhite_Click);
			// 
			// pictureBoxTabBottomBar
			// 
			this.pictureBoxTabBottomBar.Name = "pictureBoxTabBottomBar";
			this.pictureBoxTabBottomBar.Location = new System.Drawing.Point(0, 28);
			this.pictureBoxTabBottomBar.Size = new System.Drawing.Size(720, 2);
			this.pictureBoxTabBottomBar.BackColor = System.Drawing.Color.FromArgb(86, 148, 238);
			// 
			// picBoxMarkersBlue
			// 
			this.picBoxMarkersBlue.Name = "picBoxMarkersBlue";
			this.picBoxMarkersBlue.Location = new System.Drawing.Point(160, 0);
			this.picBoxMarkersBlue.Size = new System.Drawing.Size(78, 28);
			this.picBoxMarkersBlue.BackColor = System.Drawing.Color.FromArgb(86, 148, 238);
			// 
			// picBox3DBlue
			// 
			this.picBox3DBlue.Name = "picBox3DBlue";
			this.picBox3DBlue.Location = new System.Drawing.Point(640, 0);
			this.picBox3DBlue.Size = new System.Drawing.Size(78, 28);
			this.picBox3DBlue.BackColor = System.Drawing.Color.FromArgb(86, 148, 238);
			// 
			// picBoxLegendsWhite
			// 
			this.picBoxLegendsWhite.Name = "picBoxLegendsWhite";
			this.picBoxLegendsWhite.Location = new System.Drawing.Point(240, 0);
			this.picBoxLegendsWhite.Size = new System.Drawing.Size(78, 28);
			this.picBoxLegendsWhite.BackColor = System.Drawing.Color.White;
			this.picBoxLegendsWhite.Click += new System.EventHandler(this.picBoxLegendsWhite_Click);
			// 
			// picBoxLegendsBlue
			// 
			this.picBoxLegendsBlue.Name = "picBoxLegendsBlue";
			this.picBoxLegendsBlue.Location = new System.Drawing.Point(240, 0);
			this.picBoxLegendsBlue.Size = new System.Drawing.Size(78, 28);
			this.picBoxLegendsBlue.BackColor = System.Drawing.Color.FromArgb(86, 148, 238);
			// 
			// picBoxStatisticsBlue
			// 
			this.picBoxStatisticsBlue.Name = "picBoxStatisticsBlue";
			this.picBoxStatisticsBlue.Location = new System.Drawing.Point(480, 0);
			this.picBoxStatisticsBlue.Size = new System.Drawing.Size(78, 28);
			this.picBoxStatisticsBlue.BackColor = System.Drawing.Color.FromArgb(86, 148, 238);
			// 
			// picBoxBackgroundBlue
			// 
			this.picBoxBackgroundBlue.Name = "picBoxBackgroundBlue";
			this.picBoxBackgroundBlue.Location = new System.Drawing.Point(400, 0);
			this.picBoxBackgroundBlue.Size = new System.Drawing.Size(78, 28);
			this.picBoxBackgroundBlue.BackColor = System.Drawing.Color.FromArgb(86, 148, 238);
			// 
			// picBoxAnnotationBlue
			// 
			this.picBoxAnnotationBlue.Name = "picBoxAnnotationBlue";
			this.picBoxAnnotationBlue.Location = new System.Drawing.Point(560, 0);
			this.picBoxAnnotationBlue.Size = new System.Drawing.Size(78, 28);
			this.picBoxAnnotationBlue.BackColor = System.Drawing.Color.FromArgb(86, 148, 238);
			// 
			// picBoxTitlesWhite
			// 
			this.picBoxTitlesWhite.Name = "picBoxTitlesWhite";
			this.picBoxTitlesWhite.Location = new System.Drawing.Point(320, 0);
			this.picBoxTitlesWhite.Size = new System.Drawing.Size(78, 28);
			this.picBoxTitlesWhite.BackColor = System.Drawing.Color.White;
			this.picBoxTitlesWhite.Click += new System.EventHandler(this.picBoxTitlesWhite_Click);
			// 
			// picBoxGeneralBlue
			// 
			this.picBoxGeneralBlue.Name = "picBoxGeneralBlue";
			this.picBoxGeneralBlue.Location = new System.Drawing.Point(0, 0);
			this.picBoxGeneralBlue.Size = new System.Drawing.Size(78, 28);
			this.picBoxGeneralBlue.BackColor = System.Drawing.Color.FromArgb(86, 148, 238);
			// 
			// picBoxGeneralWhite
			// 
			this.picBoxGeneralWhite.Name = "picBoxGeneralWhite";
			this.picBoxGeneralWhite.Location = new System.Drawing.Point(0, 0);
			this.picBoxGeneralWhite.Size = new System.Drawing.Size(78, 28);
			this.picBoxGeneralWhite.BackColor = System.Drawing.Color.White;
			this.picBoxGeneralWhite.Click += new System.EventHandler(this.picBoxGeneralWhite_Click);
			// 
			// picBoxAxisWhite
			// 
			this.picBoxAxisWhite.Name = "picBoxAxisWhite";
			this.picBoxAxisWhite.Location = new System.Drawing.Point(80, 0);
			this.picBoxAxisWhite.Size = new System.Drawing.Size(78, 28);
			this.picBoxAxisWhite.BackColor = System.Drawing.Color.White;
			this.picBoxAxisWhite.Click += new System.EventHandler(this.picBoxAxisWhite_Click);
			// 
			// picBoxTitlesBlue
			// 
			this.picBoxTitlesBlue.Name = "picBoxTitlesBlue";
			this.picBoxTitlesBlue.Location = new System.Drawing.Point(320, 0);
			this.picBoxTitlesBlue.Size = new System.Drawing.Size(78, 28);
			this.picBoxTitlesBlue.BackColor = System.Drawing.Color.FromArgb(86, 148, 238);
			// 
			// picBoxAxisBlue
			// 
			this.picBoxAxisBlue.Name = "picBoxAxisBlue";
			this.picBoxAxisBlue.Location = new System.Drawing.Point(80, 0);
			this.picBoxAxisBlue.Size = new System.Drawing.Size(78, 28);
			this.picBoxAxisBlue.BackColor = System.Drawing.Color.FromArgb(86, 148, 238);
			// 
			// pictureBoxClose
			// 
			this.pictureBoxClose.Name = "pictureBoxClose";
			this.pictureBoxClose.Location = new System.Drawing.Point(838, 6);
			this.pictureBoxClose.Size = new System.Drawing.Size(60, 22);
			this.pictureBoxClose.BackColor = System.Drawing.Color.White;
			this.pictureBoxClose.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
			this.pictureBoxClose.Cursor = System.Windows.Forms.Cursors.Hand;
			this.pictureBoxClose.Click += new System.EventHandler(this.pictureBoxClose_Click);
			// 
			// panelBottom
			// 
			this.panelBottom.Controls.Add(this.chkAutoRun);
			this.panelBottom.Controls.Add(this.panelButtonArea);
			this.panelBottom.Name = "panelBottom";
			this.panelBottom.Location = new System.Drawing.Point(0, 564);
			this.panelBottom.Size = new System.Drawing.Size(1010, 76);
			this.panelBottom.Dock = System.Windows.Forms.DockStyle.Bottom;
			// 
			// panelButtonArea
			// 
			this.panelButtonArea.Controls.Add(this.pictureBoxHelp);
			this.panelButtonArea.Controls.Add(this.pictureBoxTemplate);
			this.panelButtonArea.Controls.Add(this.pictureBoxData);
			this.panelButtonArea.Controls.Add(this.pictureBoxFinish);
			this.panelButtonArea.Controls.Add(this.pictureBoxPrint);
			this.panelButtonArea.Controls.Add(this.pictureBoxSaveImage);
			this.panelButtonArea.Name = "panelButtonArea";
			this.panelButtonArea.Location = new System.Drawing.Point(505, 34);
			this.panelButtonArea.Size = new System.Drawing.Size(444, 30);
			// 
			// pictureBoxHelp
			// 
			this.pictureBoxHelp.Name = "pictureBoxHelp";
			this.pictureBoxHelp.Location = new System.Drawing.Point(0, 2);
			this.pictureBoxHelp.Size = new System.Drawing.Size(70, 26);
			this.pictureBoxHelp.BackColor = System.Drawing.Color.White;
			this.pictureBoxHelp.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
			this.pictureBoxHelp.Cursor = System.Windows.Forms.Cursors.Hand;
			this.pictureBoxHelp.Click += new System.EventHandler(this.btnHelp_Click);
			// 
			// pictureBoxTemplate
			// 
			this.pictureBoxTemplate.Name = "pictureBoxTemplate";
			this.pictureBoxTemplate.Location = new System.Drawing.Point(74, 2);
			this.pictureBoxTemplate.Size = new System.Drawing.Size(70, 26);
			this.pictureBoxTemplate.BackColor = System.Drawing.Color.White;
			this.pictureBoxTemplate.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
			this.pictureBoxTemplate.Cursor = System.Windows.Forms.Cursors.Hand;
			this.pictureBoxTemplate.Click += new System.EventHandler(this.btnTemplate_Click);
			// 
			// pictureBoxData
			// 
			this.pictureBoxData.Name = "pictureBoxData";
			this.pictureBoxData.Location = new System.Drawing.Point(148, 2);
			this.pictureBoxData.Size = new System.Drawing.Size(70, 26);
			this.pictureBoxData.BackColor = System.Drawing.Color.White;
			this.pictureBoxData.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
			this.pictureBoxData.Cursor = System.Windows.Forms.Cursors.Hand;
			this.pictureBoxData.Click += new System.EventHandler(this.button18_Click_1);
			// 
			// pictureBoxFinish
			// 
			this.pictureBoxFinish.Name = "pictureBoxFinish";
			this.pictureBoxFinish.Location = new System.Drawing.Point(222, 2);
			this.pictureBoxFinish.Size = new System.Drawing.Size(70, 26);
			this.pictureBoxFinish.BackColor = System.Drawing.Color.White;
			this.pictureBoxFinish.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
			this.pictureBoxFinish.Cursor = System.Windows.Forms.Cursors.Hand;
			this.pictureBoxFinish.Click += new System.EventHandler(this.button19_Click);
			// 
			// pictureBoxPrint
			// 
			this.pictureBoxPrint.Name = "pictureBoxPrint";
			this.pictureBoxPrint.Location = new System.Drawing.Point(296, 2);
			this.pictureBoxPrint.Size = new System.Drawing.Size(70, 26);
			this.pictureBoxPrint.BackColor = System.Drawing.Color.White;
			this.pictureBoxPrint.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
			this.pictureBoxPrint.Cursor = System.Windows.Forms.Cursors.Hand;
			this.pictureBoxPrint.Click += new System.EventHandler(this.pictureBoxPrint_Click);
			// 
			// pictureBoxSaveImage
			// 
			this.pictureBoxSaveImage.Name = "pictureBoxSaveImage";
			this.pictureBoxSaveImage.Location = new System.Drawing.Point(370, 2);
			this.pictureBoxSaveImage.Size = new System.Drawing.Size(70, 26);
			this.pictureBoxSaveImage.BackColor = System.Drawing.Color.White;
			this.pictureBoxSaveImage.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
			this.pictureBoxSaveImage.Cursor = System.Windows.Forms.Cursors.Hand;
			this.pictureBoxSaveImage.Click += new System.EventHandler(this.pictureBoxSaveImage_Click);
			this.textBox3.Name = "textBox3";
			this.textBox3.Visible = false;
			this.label7.Name = "label7";
			this.label7.Visible = false;
			this.textBox2.Name = "textBox2";
			this.textBox2.Visible = false;
			this.label6.Name = "label6";
			this.label6.Visible = false;
			this.comboBox3.Name = "comboBox3";
			this.comboBox3.Visible = false;
			this.label5.Name = "label5";
			this.label5.Visible = false;
			this.button2.Name = "button2";
			this.button2.Visible = false;
			this.textBox1.Name = "textBox1";
			this.textBox1.Visible = false;
			this.label4.Name = "label4";
			this.label4.Visible = false;
			this.button1.Name = "button1";
			this.button1.Visible = false;
			this.White.Name = "White";
			this.White.Visible = false;
			this.label3.Name = "label3";
			this.label3.Visible = false;
			this.comboBox2.Name = "comboBox2";
			this.comboBox2.Visible = false;
			this.label2.Name = "label2";
			this.label2.Visible = false;
			this.textBox9.Name = "textBox9";
			this.textBox9.Visible = false;
			this.label15.Name = "label15";
			this.label15.Visible = false;
			this.textBox8.Name = "textBox8";
			this.textBox8.Visible = false;
			this.label14.Name = "label14";
			this.label14.Visible = false;
			this.button4.Name = "button4";
			this.button4.Visible = false;
			this.textBox7.Name = "textBox7";
			this.textBox7.Visible = false;
			this.label13.Name = "label13";
			this.label13.Visible = false;
			this.comboBox5.Name = "comboBox5";
			this.comboBox5.Visible = false;
			this.label12.Name = "label12";
			this.label12.Visible = false;
			this.textBox6.Name = "textBox6";
			this.textBox6.Visible = false;
			this.label11.Name = "label11";
			this.label11.Visible = false;
			this.textBox5.Name = "textBox5";
			this.textBox5.Visible = false;
			this.label10.Name = "label10";
			this.label10.Visible = false;
			this.button3.Name = "button3";
			this.button3.Visible = false;
			this.textBox4.Name = "textBox4";
			this.textBox4.Visible = false;
			this.label9.Name = "label9";
			this.label9.Visible = false;
			this.comboBox4.Name = "comboBox4";
			this.comboBox4.Visible = false;
			this.label8.Name = "label8";
			this.label8.Visible = false;
			// 
			// gsWizardChart: the preview, added to panelChart by Wizard_Load
			// 
			this.gsWizardChart.Name = "gsWizardChart";
			this.gsWizardChart.Location = new System.Drawing.Point(0, 0);
			this.backgroundAxisCtrl.Name = "backgroundAxisCtrl";
			this.backgroundPageCtrl.Name = "backgroundPageCtrl";
			this.backgroundGridCtrl.Name = "backgroundGridCtrl";
			this.backgroundLegendCtrl.Name = "backgroundLegendCtrl";
			this.backgroundTitleCtrl.Name = "backgroundTitleCtrl";
			this.textFormatStyleChartTitle.Name = "textFormatStyleChartTitle";
			this.textFormatStyleBottomTitle.Name = "textFormatStyleBottomTitle";
			this.textFormatStyleLeftTitle.Name = "textFormatStyleLeftTitle";
			this.borderPageCtrl.Name = "borderPageCtrl";
			this.borderGridCtrl.Name = "borderGridCtrl";
			this.borderLegendCtrl.Name = "borderLegendCtrl";
			this.borderChartTitleCtrl.Name = "borderChartTitleCtrl";
			this.backgroundAnnotationsCtrl.Name = "backgroundAnnotationsCtrl";
			this.borderAnnotationsCtrl.Name = "borderAnnotationsCtrl";
			this.textFormatAnnotationsCtrl.Name = "textFormatAnnotationsCtrl";
			this.textFormatLegendCtrl.Name = "textFormatLegendCtrl";
			this.textFormatXAxisCtrl.Name = "textFormatXAxisCtrl";
			this.textFormatYAxisCtrl.Name = "textFormatYAxisCtrl";
			this.textFormatZAxisCtrl.Name = "textFormatZAxisCtrl";
			this.textFormatAxisPieCtrl.Name = "textFormatAxisPieCtrl";
			this.textFormatAxisRadarCtrl.Name = "textFormatAxisRadarCtrl";
			this.textFormatAxisRadialCtrl.Name = "textFormatAxisRadialCtrl";
			this.textFormatAxisAngularCtrl.Name = "textFormatAxisAngularCtrl";
			// 
			// VBChartWizard
			// 
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
			this.ClientSize = new System.Drawing.Size(1010, 640);
			this.Controls.Add(this.panelTab);
			this.Controls.Add(this.pictureBoxClose);
			this.Controls.Add(this.panelBody);
			this.Controls.Add(this.panelTop);
			this.Controls.Add(this.panelBottom);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "VBChartWizard";
			this.ShowInTaskbar = false;
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
			this.Text = "Chart Wizard";
			this.Paint += new System.Windows.Forms.PaintEventHandler(this.IxsaVexWizard_Paint);
			this.Load += new System.EventHandler(this.Wizard_Load);
			this.panelButtonArea.ResumeLayout(false);
			this.panelBottom.ResumeLayout(false);
			this.panelTab.ResumeLayout(false);
			this.panelMinMaxTransparencyBack.ResumeLayout(false);
			this.panelMinMaxLineThicknessBack.ResumeLayout(false);
			this.panelMinMaxLineDashStyleBack.ResumeLayout(false);
			this.panelMinMaxLineColorBack.ResumeLayout(false);
			this.panelMinMaxSeriesBack.ResumeLayout(false);
			this.panelStatisticsMinMax.ResumeLayout(false);
			this.panelErrorBarYPercentage.ResumeLayout(false);
			this.panelErrorBarYStandardDeviation.ResumeLayout(false);
			this.panelErrorBarYfixedValue.ResumeLayout(false);
			this.panelErrorBarTypeYBack.ResumeLayout(false);
			this.panelErrorBarYLineThickness.ResumeLayout(false);
			this.panelErrorBarYLineDashStyle.ResumeLayout(false);
			this.panelErrorBarYLineColor.ResumeLayout(false);
			this.panelStatisticsErrorBarY.ResumeLayout(false);
			this.panelErrorBarXPercentageBack.ResumeLayout(false);
			this.panelErrorBarXStandardDeviationBack.ResumeLayout(false);
			this.panelErrorBarXFixedValueBack.ResumeLayout(false);
			this.panelErrorBarXTypeBack.ResumeLayout(false);
			this.panelErrorBarXLineThickness.ResumeLayout(false);
			this.panelErrorBarXLineDashStyle.ResumeLayout(false);
			this.panelErrorBarXLineColor.ResumeLayout(false);
			this.panelStatisticsErrorBarX.ResumeLayout(false);
			this.panelTrendMeanTransparency.ResumeLayout(false);
			this.panelTrendMeanLineThickness.ResumeLayout(false);
			this.panelTrendMeanLineDashStyle.ResumeLayout(false);
			this.panelTrendMeanLineColor.ResumeLayout(false);
			this.panelTrendMeanSeries.ResumeLayout(false);
			this.panelStatisticsTrendMean.ResumeLayout(false);
			this.panelStandardDeviationNoOfDeviationBack.ResumeLayout(false);
			this.panelStandardDeviationTransparencyBack.ResumeLayout(false);
			this.panelStandardDeviationLinethicknessBack.ResumeLayout(false);
			this.panelStandardDeviationLineDashStyleBack.ResumeLayout(false);
			this.panelStandardDeviationLineColorBack.ResumeLayout(false);
			this.panelStandardDeviationSeriesBack.ResumeLayout(false);
			this.panelStatisticsStandardDeviation.ResumeLayout(false);
			this.panelMATPointToAvg.ResumeLayout(false);
			this.panelMATTransparencyBack.ResumeLayout(false);
			this.panelMATLineThicknessBack.ResumeLayout(false);
			this.panelMATLineDashStyle.ResumeLayout(false);
			this.panelMATLineColorBack.ResumeLayout(false);
			this.panelMATSeriesBack.ResumeLayout(false);
			this.panelStatisticsMovingAverageTrend.ResumeLayout(false);
			this.panelStatistics.ResumeLayout(false);
			this.panelWallThicknessBack.ResumeLayout(false);
			this.panelProjectionTypeBack.ResumeLayout(false);
			this.panelZAxisRotationBack.ResumeLayout(false);
			this.panelYAxisRotationBack.ResumeLayout(false);
			this.panelXAxisRotationBack.ResumeLayout(false);
			this.panelCageOutlineColor.ResumeLayout(false);
			this.panel3DTab.ResumeLayout(false);
			this.panel3D.ResumeLayout(false);
			this.panelStatisticsTab.ResumeLayout(false);
			this.panelBackgroundAxisBackground.ResumeLayout(false);
			this.panelBackground.ResumeLayout(false);
			this.panelGenQuickLayout.ResumeLayout(false);
			this.panelGenColor.ResumeLayout(false);
			this.panelGenLegend.ResumeLayout(false);
			this.panelGenBottomTitle.ResumeLayout(false);
			this.panelGenLeftTitle.ResumeLayout(false);
			this.panelGenChartTitle.ResumeLayout(false);
			this.panelGenChartType.ResumeLayout(false);
			this.panelTemplates.ResumeLayout(false);
			this.panelGeneralTab.ResumeLayout(false);
			this.panelGeneral.ResumeLayout(false);
			this.panelLegendsIconsTypeBack.ResumeLayout(false);
			this.panelLegendsNoOfColumnsBack.ResumeLayout(false);
			this.panelLegendsIconAlignmentBack.ResumeLayout(false);
			this.panelLegendIconWidthBack.ResumeLayout(false);
			this.panelLegendIconHeightBack.ResumeLayout(false);
			this.panelLegendsLegend.ResumeLayout(false);
			this.panelLegends.ResumeLayout(false);
			this.panelTitlesTab.ResumeLayout(false);
			this.panelMarkerOutlineThickness.ResumeLayout(false);
			this.panelMarkerLinethickness.ResumeLayout(false);
			this.panelMarkersMarker.ResumeLayout(false);
			this.panelMarkerSymbolSize.ResumeLayout(false);
			this.panelMarkersSymbol.ResumeLayout(false);
			this.panelMarkerColorList.ResumeLayout(false);
			this.panelMarkerDataSeries.ResumeLayout(false);
			this.panelMarkers.ResumeLayout(false);
			this.panelAnnotationText.ResumeLayout(false);
			this.panelAnnotationAnnotation.ResumeLayout(false);
			this.panelAnnotations.ResumeLayout(false);
			this.panelBackgroundTab.ResumeLayout(false);
			this.panelBottomTitleBack.ResumeLayout(false);
			this.panelTitlesBottomTitle.ResumeLayout(false);
			this.panelLeftTitleBack.ResumeLayout(false);
			this.panelTitlesLeftTitle.ResumeLayout(false);
			this.panelChartTitleBack.ResumeLayout(false);
			this.panelTitlesChartTitle.ResumeLayout(false);
			this.panelTitles.ResumeLayout(false);
			this.panelAxisLeftMargin.ResumeLayout(false);
			this.panelAxisRightMargin.ResumeLayout(false);
			this.panelAxisTopMargin.ResumeLayout(false);
			this.panelAxisBottomMargin.ResumeLayout(false);
			this.panelAxisMargins.ResumeLayout(false);
			this.panelAxisClipping.ResumeLayout(false);
			this.panelYAxisTickCount.ResumeLayout(false);
			this.gbYMajorTicks.ResumeLayout(false);
			this.panelYAxisColor.ResumeLayout(false);
			this.panelYAxisGridLineColor.ResumeLayout(false);
			this.panelYAxis.ResumeLayout(false);
			this.panelZAxisTickCount.ResumeLayout(false);
			this.gbZMajorTicks.ResumeLayout(false);
			this.panelZAxisColor.ResumeLayout(false);
			this.panelZAxisGridLineColor.ResumeLayout(false);
			this.panelZAxis.ResumeLayout(false);
			this.panelXAxisMinorTickCount.ResumeLayout(false);
			this.gbXMajorTick.ResumeLayout(false);
			this.panelXAxisColor.ResumeLayout(false);
			this.groupBoxXAxisMode.ResumeLayout(false);
			this.panelXAxisGridLineColor.ResumeLayout(false);
			this.panelXAxis.ResumeLayout(false);
			this.panelAxis.ResumeLayout(false);
			this.panelPieAxisStartPosition.ResumeLayout(false);
			this.panelPieAxisDirection.ResumeLayout(false);
			this.panelPieAxisLabelLocation.ResumeLayout(false);
			this.panelPieAxis3DRotation.ResumeLayout(false);
			this.panelPieAxis3DThickness.ResumeLayout(false);
			this.panelPieAxisSub.ResumeLayout(false);
			this.panelAxisPie.ResumeLayout(false);
			this.panelAxisRadarRotationDirection.ResumeLayout(false);
			this.panelAxisRadarMajorTickCount.ResumeLayout(false);
			this.panelAxisRadarMajorTickInterval.ResumeLayout(false);
			this.panelAxisRadarInner.ResumeLayout(false);
			this.panelAxisRadar.ResumeLayout(false);
			this.panelAxisPolarAngularMinorTickCount.ResumeLayout(false);
			this.panelAxisPolarAngularAxisPosition.ResumeLayout(false);
			this.panelAxisPolarAngularMajorTickCount.ResumeLayout(false);
			this.panelAxisPolarAngular.ResumeLayout(false);
			this.panelAxisPolarRadialMinorTickCount.ResumeLayout(false);
			this.panelAxisPolarRadialAxisPosition.ResumeLayout(false);
			this.panelAxisPolarRadialMajorTickInterval.ResumeLayout(false);
			this.panelAxisPolarRadial.ResumeLayout(false);
			this.panelAxisPolar.ResumeLayout(false);
			this.panelBody.ResumeLayout(false);
			this.ResumeLayout(false);
			this.minFormSize = this.Size;
			this.helpKeywords = new string[] { "General", "Axis", "Markers", "Legends", "Title", "Background", "Statistics", "Annotations", "3D" };
		}
	}
}

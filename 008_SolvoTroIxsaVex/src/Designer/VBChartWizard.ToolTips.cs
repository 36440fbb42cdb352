/*
 * Attaches localized hover text to the chart wizard's controls. One method creates a
 * ResourceManager over the "GSWizardResource" resources in the executing assembly and builds one
 * ToolTip. It then calls SetToolTip for each control, fetching every caption by a string key. The
 * tab-strip images, the footer picture boxes, and the panel, label and input of each settings row
 * all get captions, and the members of a row share one key. It writes the resourceManager and
 * toolTip fields of this partial class and reads many control fields, so those controls have to
 * exist before it runs.
 */
using System.Resources;
using System.Reflection;
using System.Windows.Forms;
using VBChart;

namespace SolvoTro.IxsaVex.Designer
{
public partial class VBChartWizard : WizardBaseChartDesigner
{	
	/// <summary>
	/// A single run of calls with no branches or loops. Each caption is read with
	/// ResourceManager.GetString, which uses the thread's current UI culture and falls back to the
	/// neutral resources, so the text matches the culture in force when this method runs. Changing
	/// the culture later does not update the tips; the method would have to run again. Each run
	/// assigns a new ResourceManager and a new ToolTip to the shared fields instead of reusing the
	/// earlier ones.
	/// </summary>
	private void InitializeResourceValues()
	{
		// The base name has to match a resource embedded in this same assembly. The constructor
		// does not check this, so a wrong name only shows up as a MissingManifestResourceException
		// at the first GetString call below, before any tip is set. Key lookups are case-sensitive
		// by default, so a key that differs from the resource file only in letter case is treated
		// as a different key.
		resourceManager = new ResourceManager("GSWizardResource", Assembly.GetExecutingAssembly());

		// This one ToolTip serves every control in the wizard. Each SetToolTip call records a
		// caption for one control in this component, so all tips share its delay and display
		// settings. Holding it in a field keeps it reachable as long as the form keeps that field.
		toolTip=new ToolTip();
		// Each tab in the strip has a Blue and a White picture box, and both get the same key, so
		// the tip reads the same whichever image is showing. Nine tabs give eighteen calls here,
		// in pairs. GetString returns null instead of throwing when a key is missing, so a
		// misspelt key passes null to SetToolTip rather than failing at startup.
		toolTip.SetToolTip(picBoxGeneralBlue,resourceManager.GetString("Tab_General_ToolTipText"));
		toolTip.SetToolTip(picBoxGeneralWhite,resourceManager.GetString("Tab_General_ToolTipText"));
		// The Axis pair follows the same pattern as the General pair above. Adding a new tab to
		// the strip needs two calls, one for each image, both using the new tab's key.
		toolTip.SetToolTip(picBoxAxisBlue,resourceManager.GetString("Tab_Axis_ToolTipText"));
		toolTip.SetToolTip(picBoxAxisWhite,resourceManager.GetString("Tab_Axis_ToolTipText"));
		toolTip.SetToolTip(picBoxMarkersBlue,resourceManager.GetString("Tab_Markers_ToolTipText"));
		toolTip.SetToolTip(picBoxMarkersWhite,resourceManager.GetString("Tab_Markers_ToolTipText"));
		// The Legends images use the plural key "Tab_Legends_ToolTipText". The key string decides
		// which text appears, so renaming a control never needs a resource change, and changing a
		// key never needs a control rename.
		toolTip.SetToolTip(picBoxLegendsBlue,resourceManager.GetString("Tab_Legends_ToolTipText"));
		toolTip.SetToolTip(picBoxLegendsWhite,resourceManager.GetString("Tab_Legends_ToolTipText"));
		toolTip.SetToolTip(picBoxTitlesBlue,resourceManager.GetString("Tab_Titles_ToolTipText"));
		toolTip.SetToolTip(picBoxTitlesWhite,resourceManager.GetString("Tab_Titles_ToolTipText"));
		toolTip.SetToolTip(picBoxBackgroundBlue,resourceManager.GetString("Tab_Background_ToolTipText"));
		toolTip.SetToolTip(picBoxBackgroundWhite,resourceManager.GetString("Tab_Background_ToolTipText"));
		// The Statistics pair covers only the main tab images. The statistics sub-tab images get
		// their own keys further down, in the Statistics section.
		toolTip.SetToolTip(picBoxStatisticsBlue,resourceManager.GetString("Tab_Statistics_ToolTipText"));
		toolTip.SetToolTip(picBoxStatisticsWhite,resourceManager.GetString("Tab_Statistics_ToolTipText"));
		// The picBoxAnnotation fields are singular but their key is "Tab_Annotations_ToolTipText".
		// Only the key has to match the resource file; field names play no part in the lookup.
		toolTip.SetToolTip(picBoxAnnotationBlue,resourceManager.GetString("Tab_Annotations_ToolTipText"));
		toolTip.SetToolTip(picBoxAnnotationWhite,resourceManager.GetString("Tab_Annotations_ToolTipText"));
		// The 3D pair is the last of the tab images. From here on, each control generally gets a
		// key of its own section rather than a Tab_ key.
		toolTip.SetToolTip(picBox3DBlue,resourceManager.GetString("Tab_3D_ToolTipText"));
		toolTip.SetToolTip(picBox3DWhite,resourceManager.GetString("Tab_3D_ToolTipText"));

		// The five footer picture boxes act as buttons. Each one has its own Button_ key, unlike
		// the Blue/White pairs above, so every button can show different text.
		toolTip.SetToolTip(pictureBoxClose,resourceManager.GetString("Button_Close_ToolTipText"));
		toolTip.SetToolTip(pictureBoxHelp,resourceManager.GetString("Button_Help_ToolTipText"));
		toolTip.SetToolTip(pictureBoxTemplate,resourceManager.GetString("Button_Template_ToolTipText"));
		toolTip.SetToolTip(pictureBoxData,resourceManager.GetString("Button_Data_ToolTipText"));
		toolTip.SetToolTip(pictureBoxFinish,resourceManager.GetString("Button_Finish_ToolTipText"));

		//General tab control
		toolTip.SetToolTip(panelGenChartType,resourceManager.GetString("General_ChartType_ToolTipText"));
		// On the General tab each setting is a panel holding a label and an input. All three get
		// the same key, so the tip appears wherever the pointer rests on that row, including the
		// panel's margin. This row uses the field name labelChartType while the rows below use the
		// lbl prefix; only the field name differs.
		toolTip.SetToolTip(labelChartType,resourceManager.GetString("General_ChartType_ToolTipText"));
		toolTip.SetToolTip(cboChartType,resourceManager.GetString("General_ChartType_ToolTipText"));
		// The chart title, left title and bottom title rows repeat the panel-label-text box
		// pattern, each with its own General_ key. A new row added to this tab needs all three
		// calls to behave the same way.
		toolTip.SetToolTip(panelGenChartTitle,resourceManager.GetString("General_ChartTitle_ToolTipText"));
		toolTip.SetToolTip(lblChartTitle,resourceManager.GetString("General_ChartTitle_ToolTipText"));
		toolTip.SetToolTip(txtChartTitle,resourceManager.GetString("General_ChartTitle_ToolTipText"));
		toolTip.SetToolTip(panelGenLeftTitle,resourceManager.GetString("General_ChartLeftTitle_ToolTipText"));
		toolTip.SetToolTip(lblLeftTitle,resourceManager.GetString("General_ChartLeftTitle_ToolTipText"));
		toolTip.SetToolTip(txtLeftTitle,resourceManager.GetString("General_ChartLeftTitle_ToolTipText"));
		toolTip.SetToolTip(panelGenBottomTitle,resourceManager.GetString("General_ChartBottomTitle_ToolTipText"));
		toolTip.SetToolTip(lblBottomTitle,resourceManager.GetString("General_ChartBottomTitle_ToolTipText"));
		toolTip.SetToolTip(txtBottomTitle,resourceManager.GetString("General_ChartBottomTitle_ToolTipText"));
		// These two check boxes have no panel or label around them, so each needs only one call.
		// The Legend tab's own check boxes, chkLegendOnCheck and chkLegendHorizontalcheck, are
		// given separate Legend_ keys further down.
		toolTip.SetToolTip(chkLegendOn,resourceManager.GetString("General_LegendOn_ToolTipText"));
		toolTip.SetToolTip(chkLegendHorizontal,resourceManager.GetString("General_LegendHorizontal_ToolTipText"));
		// The color scheme row uses the panel-label-combo box pattern with cboColors as the input.
		toolTip.SetToolTip(panelGenColor,resourceManager.GetString("General_ColorScheme_ToolTipText"));
		toolTip.SetToolTip(lblColors,resourceManager.GetString("General_ColorScheme_ToolTipText"));
		toolTip.SetToolTip(cboColors,resourceManager.GetString("General_ColorScheme_ToolTipText"));
		// The quick layout row gives a tip to its panel and label but to no input control. The
		// next call gives chkAutoRun its own key.
		toolTip.SetToolTip(panelGenQuickLayout,resourceManager.GetString("General_QuickLayout_ToolTipText"));
		toolTip.SetToolTip(lblQuickLayout,resourceManager.GetString("General_QuickLayout_ToolTipText"));
		toolTip.SetToolTip(chkAutoRun,resourceManager.GetString("General_AutoRun_ToolTipText"));

		// The template keys end in _ToolTip, not _ToolTipText. Both suffixes are used in this
		// method, so each key has to be copied exactly as the resource file spells it. The
		// template row again covers panel, label and combo box.
		toolTip.SetToolTip(panelTemplates,resourceManager.GetString("General_Templates_ToolTip"));
		toolTip.SetToolTip(labelTemplates,resourceManager.GetString("General_Templates_ToolTip"));
		toolTip.SetToolTip(cboTemplates,resourceManager.GetString("General_Templates_ToolTip"));

		//Axis Tab
		toolTip.SetToolTip(picBoxXAxisWhite,resourceManager.GetString("Axis_Tab_AxisX_ToolTipText"));
		// Only the White images of the X, Y and Z axis sub-tabs get tips here. These are the
		// selectors inside the Axis tab, separate from the main Axis tab pair set near the top.
		toolTip.SetToolTip(picBoxYAxisWhite,resourceManager.GetString("Axis_Tab_AxisY_ToolTipText"));
		toolTip.SetToolTip(picBoxZAxisWhite,resourceManager.GetString("Axis_Tab_AxisZ_ToolTipText"));

		//X Axis
		toolTip.SetToolTip(radioXTickInterval,resourceManager.GetString("Axis_X_TickInterval_ToolTipText"));
		// In the X axis tick block each radio button shares a key with its text box. The interval
		// radio and txtXTickInterval use one key, and the major tick count radio and txtXTickCount
		// use another. The minor tick count uses the panel-label-text box triple.
		toolTip.SetToolTip(txtXTickInterval,resourceManager.GetString("Axis_X_TickInterval_ToolTipText"));
		toolTip.SetToolTip(radioXMajorTickCount,resourceManager.GetString("Axis_X_TickCount_ToolTipText"));
		toolTip.SetToolTip(txtXTickCount,resourceManager.GetString("Axis_X_TickCount_ToolTipText"));
		toolTip.SetToolTip(panelXAxisMinorTickCount,resourceManager.GetString("Axis_X_MinorTickCount_ToolTipText"));
		toolTip.SetToolTip(txtXMinorTick,resourceManager.GetString("Axis_X_MinorTickCount_ToolTipText"));
		toolTip.SetToolTip(lblXMinorTick,resourceManager.GetString("Axis_X_MinorTickCount_ToolTipText"));
		// The grid line check box has a key of its own. The group box on the next call gets a
		// separate major ticks key, so hovering the group frame shows different text from hovering
		// the controls inside it.
		toolTip.SetToolTip(chkXAxisGridLine,resourceManager.GetString("Axis_X_GridLines_ToolTipText"));
		//Axis Major TickCount
		toolTip.SetToolTip(gbXMajorTick,resourceManager.GetString("Axis_X_MajorTicks_ToolTip"));
		//Axis XAxis Mode
		toolTip.SetToolTip(groupBoxXAxisMode,resourceManager.GetString("Axis_X_AxisMode_ToolTip"));
		// Only the X axis has an axis mode group. Its group box gets one key and each of the two
		// radio buttons gets its own, so the frame and each choice show three different texts.
		toolTip.SetToolTip(radioButtonXAxisModeCategory,resourceManager.GetString("Axis_X_AxisMode_Category_ToolTip"));
		toolTip.SetToolTip(radioButtonXAxisModeNumeric,resourceManager.GetString("Axis_X_AxisMode_Numeric_ToolTip"));
		//Axis XAXis Color, label and picker 
		toolTip.SetToolTip(panelXAxisColor,resourceManager.GetString("Axis_X_Axis_Color_ToolTip"));
		// The color row covers the panel, the label and the color picker. All three share
		// "Axis_X_Axis_Color_ToolTip", so the picker shows the same text as the row around it.
		toolTip.SetToolTip(labelXAxisColor,resourceManager.GetString("Axis_X_Axis_Color_ToolTip"));
		toolTip.SetToolTip(colorPickerXAxisColor,resourceManager.GetString("Axis_X_Axis_Color_ToolTip"));
		//Axis XAxis Label Color, label and picker 
		toolTip.SetToolTip(colorPickerXAxisGridLineColor,resourceManager.GetString("Axis_X_LabelColor_ToolTip"));
		// This color row is set picker first, then panel, then label. Order does not matter here,
		// because each call changes only the caption of the control it is passed.
		toolTip.SetToolTip(panelXAxisGridLineColor,resourceManager.GetString("Axis_X_LabelColor_ToolTip"));
		toolTip.SetToolTip(labelXAxisGridLineColor,resourceManager.GetString("Axis_X_LabelColor_ToolTip"));
		//Axis X TextFormat
		toolTip.SetToolTip(pictureBoxXAxisTextFormat,resourceManager.GetString("Axis_X_TextFormat_Tab_ToolTip"));
		
		//Y Axis
		toolTip.SetToolTip(radioYTickInterval,resourceManager.GetString("Axis_Y_TickInterval_ToolTipText"));
		// The Y axis block mirrors the X axis block with Axis_Y_ keys but has no axis mode group.
		// Its group box is the field gbYMajorTicks, while the X axis uses gbXMajorTick.
		toolTip.SetToolTip(txtYTickInterval,resourceManager.GetString("Axis_Y_TickInterval_ToolTipText"));
		toolTip.SetToolTip(radioYMajorTickCount,resourceManager.GetString("Axis_Y_TickCount_ToolTipText"));
		toolTip.SetToolTip(txtYTickCount,resourceManager.GetString("Axis_Y_TickCount_ToolTipText"));
		// The Y minor tick row is held in the field panelYAxisTickCount. The X block uses
		// panelXAxisMinorTickCount, so the field names do not line up one to one between axes.
		toolTip.SetToolTip(panelYAxisTickCount,resourceManager.GetString("Axis_Y_MinorTickCount_ToolTipText"));
		toolTip.SetToolTip(txtYMinorTick,resourceManager.GetString("Axis_Y_MinorTickCount_ToolTipText"));
		toolTip.SetToolTip(lblYMinorTick,resourceManager.GetString("Axis_Y_MinorTickCount_ToolTipText"));
		toolTip.SetToolTip(chkYAxisGridLine,resourceManager.GetString("Axis_Y_GridLines_ToolTipText"));
		//Axis Major TickCount
		toolTip.SetToolTip(gbYMajorTicks,resourceManager.GetString("Axis_Y_MajorTicks_ToolTip"));
		//Axis YAXis Color, label and picker 
		toolTip.SetToolTip(panelYAxisColor,resourceManager.GetString("Axis_Y_Axis_Color_ToolTip"));
		toolTip.SetToolTip(labelYAxisColor	,resourceManager.GetString("Axis_Y_Axis_Color_ToolTip"));
		// The Y color row uses the field labelYAxisColor, and the next row's label is
		// labelYAxisGridLineColorColor. Both names are used exactly as declared.
		toolTip.SetToolTip(colorPickerYAxisColor,resourceManager.GetString("Axis_Y_Axis_Color_ToolTip"));
		//Axis YAxis Label Color, label and picker 
		toolTip.SetToolTip(colorPickerYAxisGridLineColor,resourceManager.GetString("Axis_Y_LabelColor_ToolTip"));
		toolTip.SetToolTip(panelYAxisGridLineColor,resourceManager.GetString("Axis_Y_LabelColor_ToolTip"));
		toolTip.SetToolTip(labelYAxisGridLineColorColor,resourceManager.GetString("Axis_Y_LabelColor_ToolTip"));
		//Axis Y TextFormat
		toolTip.SetToolTip(pictureBoxYAxisTextFormat,resourceManager.GetString("Axis_Y_TextFormat_Tab_ToolTip"));
	
		//Z Axis
		toolTip.SetToolTip(radioZTickInterval,resourceManager.GetString("Axis_Z_TickInterval_ToolTipText"));
		// The Z axis block repeats the Y pattern with Axis_Z_ keys: two radio-text box pairs, a
		// minor tick triple, a grid line check box and a group box.
		toolTip.SetToolTip(txtZTickInterval,resourceManager.GetString("Axis_Z_TickInterval_ToolTipText"));
		toolTip.SetToolTip(radioZMajorTickCount,resourceManager.GetString("Axis_Z_TickCount_ToolTipText"));
		toolTip.SetToolTip(txtZTickCount,resourceManager.GetString("Axis_Z_TickCount_ToolTipText"));
		toolTip.SetToolTip(panelZAxisTickCount,resourceManager.GetString("Axis_Z_MinorTickCount_ToolTipText"));
		toolTip.SetToolTip(txtZMinorTick,resourceManager.GetString("Axis_Z_MinorTickCount_ToolTipText"));
		toolTip.SetToolTip(lblZMinorTick,resourceManager.GetString("Axis_Z_MinorTickCount_ToolTipText"));
		toolTip.SetToolTip(chkZAxisGridLine,resourceManager.GetString("Axis_Z_GridLines_ToolTipText"));
		//Axis Major TickCount
		toolTip.SetToolTip(gbZMajorTicks,resourceManager.GetString("Axis_Z_MajorTicks_ToolTip"));
		//Axis ZAXis Color, label and picker 
		toolTip.SetToolTip(panelZAxisColor,resourceManager.GetString("Axis_Z_Axis_Color_ToolTip"));
		// The Z color row uses lblZAxisColor where X and Y use a label prefix. Only the field name
		// differs; the key follows the same Axis_Z_Axis_Color pattern.
		toolTip.SetToolTip(lblZAxisColor,resourceManager.GetString("Axis_Z_Axis_Color_ToolTip"));
		toolTip.SetToolTip(colorPickerZAxisColor,resourceManager.GetString("Axis_Z_Axis_Color_ToolTip"));
		//Axis ZAxis Label Color, label and picker 
		toolTip.SetToolTip(colorPickerZAxisGridLineColor,resourceManager.GetString("Axis_Z_LabelColor_ToolTip"));
		toolTip.SetToolTip(panelZAxisGridLineColor,resourceManager.GetString("Axis_Z_LabelColor_ToolTip"));
		toolTip.SetToolTip(labelZAxisGridLineColor,resourceManager.GetString("Axis_Z_LabelColor_ToolTip"));
		//Axis Z TextFormat
		toolTip.SetToolTip(pictureBoxZAxisTextFormat,resourceManager.GetString("Axis_Z_TextFormat_Tab_ToolTip"));

		//Axis Clipping
		toolTip.SetToolTip(pictureBoxAxisClipping,resourceManager.GetString("Axis_Tab_AxisClipping_ToolTip"));
		// The clipping sub-tab image has a key for the sub-tab, and each of the four margin check
		// boxes (right, left, bottom, top) has its own key, so every edge can explain itself.
		toolTip.SetToolTip(chkRightMarginClipping,resourceManager.GetString("Axis_Clipping_RightMarginClipping_ToolTip"));
		toolTip.SetToolTip(chkLeftMarginClipping,resourceManager.GetString("Axis_Clipping_LeftMarginClipping_ToolTip"));
		toolTip.SetToolTip(chkBottomMarginClipping,resourceManager.GetString("Axis_Clipping_BottomMarginClipping_ToolTip"));
		toolTip.SetToolTip(chkTopMarginClipping,resourceManager.GetString("Axis_Clipping_TopMarginClipping_ToolTip"));

		//Axis Margin
		toolTip.SetToolTip(pictureBoxAxisMargin,resourceManager.GetString("Axis_Margin_Tab_ToolTip"));
		// The margin sub-tab has four rows, left, right, top and bottom. Each row is a
		// panel-label-text box triple under one Axis_Margin_ key, which makes twelve calls after
		// the sub-tab image.
		toolTip.SetToolTip(panelAxisLeftMargin,resourceManager.GetString("Axis_Margin_Left_ToolTip"));
		toolTip.SetToolTip(labelAxisLeftMargin,resourceManager.GetString("Axis_Margin_Left_ToolTip"));
		toolTip.SetToolTip(txtAxisLeftMargin,resourceManager.GetString("Axis_Margin_Left_ToolTip"));
		toolTip.SetToolTip(panelAxisRightMargin,resourceManager.GetString("Axis_Margin_Right_ToolTip"));
		toolTip.SetToolTip(labelAxisRightMargin,resourceManager.GetString("Axis_Margin_Right_ToolTip"));
		toolTip.SetToolTip(txtAxisRightMargin,resourceManager.GetString("Axis_Margin_Right_ToolTip"));
		toolTip.SetToolTip(panelAxisTopMargin,resourceManager.GetString("Axis_Margin_Top_ToolTip"));
		toolTip.SetToolTip(labelAxisTopMargin,resourceManager.GetString("Axis_Margin_Top_ToolTip"));
		toolTip.SetToolTip(txtAxisTopMargin,resourceManager.GetString("Axis_Margin_Top_ToolTip"));
		toolTip.SetToolTip(panelAxisBottomMargin,resourceManager.GetString("Axis_Margin_Bottom_ToolTip"));
		toolTip.SetToolTip(labelAxisBottomMargin,resourceManager.GetString("Axis_Margin_Bottom_ToolTip"));
		toolTip.SetToolTip(txtAxisBottomMargin,resourceManager.GetString("Axis_Margin_Bottom_ToolTip"));

		//Axis Pie
		toolTip.SetToolTip(pictureBoxAxisPieSelected,resourceManager.GetString("Axis_AxisPie_Tab_ToolTip"));
		// In the pie axis sub-tab, direction, start position and label location each use a panel,
		// a label and a combo box under one key per row.
		toolTip.SetToolTip(panelPieAxisDirection,resourceManager.GetString("Axis_AxisPie_Direction_ToolTip"));
		toolTip.SetToolTip(labelPieAxisDirection,resourceManager.GetString("Axis_AxisPie_Direction_ToolTip"));
		toolTip.SetToolTip(comboBoxPieAxisDirection,resourceManager.GetString("Axis_AxisPie_Direction_ToolTip"));
		toolTip.SetToolTip(panelPieAxisStartPosition,resourceManager.GetString("Axis_AxisPie_StartPosition_ToolTip"));
		toolTip.SetToolTip(labelPieAxisStartPosition,resourceManager.GetString("Axis_AxisPie_StartPosition_ToolTip"));
		toolTip.SetToolTip(comboBoxPieAxisStartPosition,resourceManager.GetString("Axis_AxisPie_StartPosition_ToolTip"));
		toolTip.SetToolTip(panelPieAxisLabelLocation,resourceManager.GetString("Axis_AxisPie_LabelLocation_ToolTip"));
		toolTip.SetToolTip(labelPieAxisLabelLocation,resourceManager.GetString("Axis_AxisPie_LabelLocation_ToolTip"));
		toolTip.SetToolTip(comboBoxPieAxisLabelLocation,resourceManager.GetString("Axis_AxisPie_LabelLocation_ToolTip"));
		// The 3D rotation and thickness rows each have both a slider and a text box, so four
		// controls share one key per row. This method only sets captions and does not link the
		// slider to its box.
		toolTip.SetToolTip(panelPieAxis3DRotation,resourceManager.GetString("Axis_AxisPie_3DRotation_ToolTip"));
		toolTip.SetToolTip(labelPieAxis3DRotation,resourceManager.GetString("Axis_AxisPie_3DRotation_ToolTip"));
		toolTip.SetToolTip(sliderPieAxis3DRotation,resourceManager.GetString("Axis_AxisPie_3DRotation_ToolTip"));
		toolTip.SetToolTip(txtPieAxis3DRotation,resourceManager.GetString("Axis_AxisPie_3DRotation_ToolTip"));
		toolTip.SetToolTip(panelPieAxis3DThickness,resourceManager.GetString("Axis_AxisPie_3DThickness_ToolTip"));
		toolTip.SetToolTip(labelPieAxis3DThickness,resourceManager.GetString("Axis_AxisPie_3DThickness_ToolTip"));
		toolTip.SetToolTip(sliderPieAxis3DThickness,resourceManager.GetString("Axis_AxisPie_3DThickness_ToolTip"));
		toolTip.SetToolTip(txtPieAxis3DThickness,resourceManager.GetString("Axis_AxisPie_3DThickness_ToolTip"));

		//Axis Polar Angular
		toolTip.SetToolTip(pictureBoxAxisPolarAngular,resourceManager.GetString("Axis_AxisPolar_Angular_Tab_ToolTip"));
		// The polar axis has separate angular and radial sub-tab images. Each picture box gets its
		// own key, so the two halves of the polar settings can be told apart on hover.
		toolTip.SetToolTip(pictureBoxAxisPolarRadial,resourceManager.GetString("Axis_AxisPolar_Radial_Tab_ToolTip"));
		toolTip.SetToolTip(panelAxisPolarAngularMajorTickCount,resourceManager.GetString("Axis_AxisPolar_Angular_MajorTickCount_ToolTip"));
		toolTip.SetToolTip(labelAxisPolarAngularMajorTickCount,resourceManager.GetString("Axis_AxisPolar_Angular_MajorTickCount_ToolTip"));
		toolTip.SetToolTip(txtAxisPolarAngularMajorTickCount,resourceManager.GetString("Axis_AxisPolar_Angular_MajorTickCount_ToolTip"));
		toolTip.SetToolTip(panelAxisPolarAngularMinorTickCount,resourceManager.GetString("Axis_AxisPolar_Angular_MinorTickCount_ToolTip"));
		toolTip.SetToolTip(labelAxisPolarAngularMinorTickCount,resourceManager.GetString("Axis_AxisPolar_Angular_MinorTickCount_ToolTip"));
		toolTip.SetToolTip(txtAxisPolarAngularMinorTickCount,resourceManager.GetString("Axis_AxisPolar_Angular_MinorTickCount_ToolTip"));
		// Here the panel is named for axis position while the label and combo box are named for
		// start position. All three still use the AxisPosition key, so the row shows one text.
		toolTip.SetToolTip(panelAxisPolarAngularAxisPosition,resourceManager.GetString("Axis_AxisPolar_Angular_AxisPosition_ToolTip"));
		toolTip.SetToolTip(labelAxisPolarAngularStartPosition,resourceManager.GetString("Axis_AxisPolar_Angular_AxisPosition_ToolTip"));
		toolTip.SetToolTip(cboAxisPolarAngularStartPosition,resourceManager.GetString("Axis_AxisPolar_Angular_AxisPosition_ToolTip"));
		// Each radial row pairs a panel, a label and a text box, or a combo box for position.
		// Every row has its own Axis_AxisPolar_Radial_ key.
		toolTip.SetToolTip(panelAxisPolarRadialMajorTickInterval,resourceManager.GetString("Axis_AxisPolar_Radial_MajorTickCount_ToolTip"));
		toolTip.SetToolTip(labelAxisPolarRadialMajorTickInterval,resourceManager.GetString("Axis_AxisPolar_Radial_MajorTickCount_ToolTip"));
		toolTip.SetToolTip(txtAxisPolarRadialMajorTickInterval,resourceManager.GetString("Axis_AxisPolar_Radial_MajorTickCount_ToolTip"));
		toolTip.SetToolTip(panelAxisPolarRadialMinorTickCount,resourceManager.GetString("Axis_AxisPolar_Radial_MinorTickCount_ToolTip"));
		toolTip.SetToolTip(labelAxisPolarRadialMinorTickCount,resourceManager.GetString("Axis_AxisPolar_Radial_MinorTickCount_ToolTip"));
		toolTip.SetToolTip(txtAxisPolarRadialMinorTickCount,resourceManager.GetString("Axis_AxisPolar_Radial_MinorTickCount_ToolTip"));
		toolTip.SetToolTip(panelAxisPolarRadialAxisPosition,resourceManager.GetString("Axis_AxisPolar_Radial_AxisPosition_ToolTip"));
		toolTip.SetToolTip(labelAxisPolarRadialAxisPosition,resourceManager.GetString("Axis_AxisPolar_Radial_AxisPosition_ToolTip"));
		toolTip.SetToolTip(cboAxisPolarRadialAxisPosition,resourceManager.GetString("Axis_AxisPolar_Radial_AxisPosition_ToolTip"));
		// The angular and radial text format images get separate keys, in the same way as the
		// per-axis text format images above.
		toolTip.SetToolTip(pictureBoxAngularTextFormat,resourceManager.GetString("Axis_Angular_TextFormat_Tab_ToolTip"));
		toolTip.SetToolTip(pictureBoxRadialTextFormat,resourceManager.GetString("Axis_Radial_TextFormat_Tab_ToolTip"));
	
		//Axis Radar
		toolTip.SetToolTip(pictureBoxAxisRadar,resourceManager.GetString("Axis_AxisRadar_Tab_ToolTip"));
		// The radar reverse values check box stands alone. The rotation direction, major tick
		// interval and tick count rows use panel-label-input triples.
		toolTip.SetToolTip(chkAxisRadarReverseValues,resourceManager.GetString("Axis_AxisRadar_ReverseValues_ToolTip"));
		toolTip.SetToolTip(panelAxisRadarRotationDirection,resourceManager.GetString("Axis_AxisRadar_RotationDirection_ToolTip"));
		toolTip.SetToolTip(labelAxisRadarRotationDirection,resourceManager.GetString("Axis_AxisRadar_RotationDirection_ToolTip"));
		toolTip.SetToolTip(cboAxisRadarRotationDirection,resourceManager.GetString("Axis_AxisRadar_RotationDirection_ToolTip"));
		toolTip.SetToolTip(panelAxisRadarMajorTickInterval,resourceManager.GetString("Axis_AxisRadar_MajorTickInterval_ToolTip"));
		toolTip.SetToolTip(labelAxisRadarMajorTickInterval,resourceManager.GetString("Axis_AxisRadar_MajorTickInterval_ToolTip"));
		toolTip.SetToolTip(txtAxisRadarMajorTickInterval,resourceManager.GetString("Axis_AxisRadar_MajorTickInterval_ToolTip"));
		toolTip.SetToolTip(panelAxisRadarMajorTickCount,resourceManager.GetString("Axis_AxisRadar_MinorTickCount_ToolTip"));
		toolTip.SetToolTip(labelAxisRadarMajorTickCount,resourceManager.GetString("Axis_AxisRadar_MinorTickCount_ToolTip"));
		toolTip.SetToolTip(txtAxisRadarMajorTickCount,resourceManager.GetString("Axis_AxisRadar_MinorTickCount_ToolTip"));
		// The radar text format image is the last control on the Axis tab to get a tip.
		toolTip.SetToolTip(pictureBoxAxisRadarTextFormat,resourceManager.GetString("Axis_Radar_TextFormat_Tab_ToolTip"));

		//Marker tab
		toolTip.SetToolTip(pictureBoxMarkersMarkerWhite,resourceManager.GetString("Marker_MarkerTab_ToolTipText"));
		// The Markers tab has two sub-tab images, marker and symbol, each with its own key.
		toolTip.SetToolTip(pictureBoxMarkersSymbolWhite,resourceManager.GetString("Marker_SymbolTab_ToolTipText"));
		toolTip.SetToolTip(labelMarkerDataSeries,resourceManager.GetString("Markers_ColorList_ToolTip"));
		// The series label and the color list grid share one key, so the grid's tip matches the
		// label above it.
		toolTip.SetToolTip(dataGridMarkerColorList,resourceManager.GetString("Markers_ColorList_ToolTip"));
		// The marker labels check box has its own key. The thickness rows below each have four
		// controls: panel, label, slider and text box.
		toolTip.SetToolTip(chkMarkerLabelsOn,resourceManager.GetString("Marker_MarkerLabelsOn_ToolTipText"));
		toolTip.SetToolTip(panelMarkerLinethickness,resourceManager.GetString("Marker_MarkerLineThickness_ToolTipText"));
		toolTip.SetToolTip(lblMarkerLineThickness,resourceManager.GetString("Marker_MarkerLineThickness_ToolTipText"));
		toolTip.SetToolTip(sliderMarkerLineThickness,resourceManager.GetString("Marker_MarkerLineThickness_ToolTipText"));
		toolTip.SetToolTip(txtMarkerLineThickness,resourceManager.GetString("Marker_MarkerLineThickness_ToolTipText"));
		toolTip.SetToolTip(panelMarkerOutlineThickness,resourceManager.GetString("Marker_MarkerTextRotation_ToolTipText"));
		toolTip.SetToolTip(lblMarkerOutlineThickness,resourceManager.GetString("Marker_MarkerTextRotation_ToolTipText"));
		toolTip.SetToolTip(sliderMarkerOutlineThickness,resourceManager.GetString("Marker_MarkerTextRotation_ToolTipText"));
		toolTip.SetToolTip(txtMarkerOutlineThickness,resourceManager.GetString("Marker_MarkerTextRotation_ToolTipText"));
		// This key starts with Markers_ while its neighbours start with Marker_. The prefix is
		// part of the key, so it has to match the resource file exactly.
		toolTip.SetToolTip(chkMarkersOutlineOn,resourceManager.GetString("Markers_MarkerOutLineOn_ToolTip"));
		toolTip.SetToolTip(panelMarkerOutlineThickness,resourceManager.GetString("Marker_MarkerOutlineThickness_ToolTip"));
		toolTip.SetToolTip(lblMarkerOutlineThickness,resourceManager.GetString("Marker_MarkerOutlineThickness_ToolTip"));
		toolTip.SetToolTip(sliderMarkerOutlineThickness,resourceManager.GetString("Marker_MarkerOutlineThickness_ToolTip"));
		toolTip.SetToolTip(txtMarkerOutlineThickness,resourceManager.GetString("Marker_MarkerOutlineThickness_ToolTip"));		

		//Symbol tab
		toolTip.SetToolTip(chkSymbolOn,resourceManager.GetString("Marker_SymbolOn_ToolTipText"));
		// The symbol and pattern radio buttons get separate keys, so each option describes itself.
		// The size row then covers panel, label, slider and text box.
		toolTip.SetToolTip(radioButtonSymbol,resourceManager.GetString("Marker_SelectSymbol_ToolTipText"));
		toolTip.SetToolTip(radioButtonPattern,resourceManager.GetString("Marker_SelectPattern_ToolTipText"));
		toolTip.SetToolTip(panelMarkerSymbolSize,resourceManager.GetString("Marker_SymbolSize_ToolTipText"));
		toolTip.SetToolTip(lblSymbolSize,resourceManager.GetString("Marker_SymbolSize_ToolTipText"));
		toolTip.SetToolTip(sliderSymbolSize,resourceManager.GetString("Marker_SymbolSize_ToolTipText"));
		toolTip.SetToolTip(txtSymbolSize,resourceManager.GetString("Marker_SymbolSize_ToolTipText"));

		//Legend tab
		toolTip.SetToolTip(chkLegendOnCheck,resourceManager.GetString("Legend_On_ToolTip"));
		// The Legend tab has its own on, horizontal and auto text color check boxes with Legend_
		// keys. They are separate from the two legend check boxes on the General tab.
		toolTip.SetToolTip(chkLegendHorizontalcheck,resourceManager.GetString("Legend_Horizontal_ToolTip"));
		toolTip.SetToolTip(chkLegendAutoTextColor,resourceManager.GetString("Legend_AutoTextColor_ToolTip"));
		toolTip.SetToolTip(panelLegendsIconAlignmentBack,resourceManager.GetString("Legend_IconAlignment_ToolTip"));
		toolTip.SetToolTip(lblIconAlignment,resourceManager.GetString("Legend_IconAlignment_ToolTip"));
		toolTip.SetToolTip(cboIconAlignment,resourceManager.GetString("Legend_IconAlignment_ToolTip"));
		// The column count row uses a text box and the icon type row uses a combo box. Each is a
		// panel-label-input triple.
		toolTip.SetToolTip(panelLegendsNoOfColumnsBack,resourceManager.GetString("Legend_NoOfColumns_ToolTip"));
		toolTip.SetToolTip(lblNoOfColumns,resourceManager.GetString("Legend_NoOfColumns_ToolTip"));
		toolTip.SetToolTip(txtNoOfColumns,resourceManager.GetString("Legend_NoOfColumns_ToolTip"));
		toolTip.SetToolTip(panelLegendsIconsTypeBack,resourceManager.GetString("Legend_IconsType_ToolTip"));
		toolTip.SetToolTip(lblIconType,resourceManager.GetString("Legend_IconsType_ToolTip"));
		toolTip.SetToolTip(cboIconType,resourceManager.GetString("Legend_IconsType_ToolTip"));
		// The icon width and height rows are set label, text box, slider, then panel, which is a
		// different order from other rows. That is harmless because each call changes only its own
		// control. txtLagendIconWidth is the field's actual name.
		toolTip.SetToolTip(lblIconWidth,resourceManager.GetString("Legend_IconWidth_ToolTip"));
		toolTip.SetToolTip(txtLagendIconWidth,resourceManager.GetString("Legend_IconWidth_ToolTip"));
		toolTip.SetToolTip(sliderIconWidth,resourceManager.GetString("Legend_IconWidth_ToolTip"));
		toolTip.SetToolTip(panelLegendIconWidthBack,resourceManager.GetString("Legend_IconWidth_ToolTip"));
		toolTip.SetToolTip(lblIconHeight,resourceManager.GetString("Legend_IconHeight_ToolTip"));
		toolTip.SetToolTip(txtLegendIconHeight,resourceManager.GetString("Legend_IconHeight_ToolTip"));
		toolTip.SetToolTip(sliderIconHeight,resourceManager.GetString("Legend_IconHeight_ToolTip"));
		toolTip.SetToolTip(panelLegendIconHeightBack,resourceManager.GetString("Legend_IconHeight_ToolTip"));
		// lblDataSeriesText, lbDataSeriesText and txtDataSeriesText share one key, so the label,
		// the list and the text box all show the same text.
		toolTip.SetToolTip(lblDataSeriesText,resourceManager.GetString("Legend_DataSeriesText_ToolTip"));
		toolTip.SetToolTip(lbDataSeriesText,resourceManager.GetString("Legend_DataSeriesText_ToolTip"));
		toolTip.SetToolTip(txtDataSeriesText,resourceManager.GetString("Legend_DataSeriesText_ToolTip"));
		// The four Legend sub-tab images (legend, background, border, text format) each get their
		// own key.
		toolTip.SetToolTip(pictureBoxLegendsLegend,resourceManager.GetString("Legend_Tab_Legend_ToolTip"));
		toolTip.SetToolTip(pictureBoxLegendsBackground,resourceManager.GetString("Legend_Tab_Background_ToolTip"));
		toolTip.SetToolTip(pictureBoxLegendsBorder,resourceManager.GetString("Legend_Tab_Border_ToolTip"));
		toolTip.SetToolTip(pictureBoxLegendTextFormat,resourceManager.GetString("Legend_Tab_TextFormat_ToolTip"));

		//Titles
		toolTip.SetToolTip(pictureBoxChartTitle,resourceManager.GetString("Titles_Tab_ChartTitle_ToolTip"));
		// The Titles sub-tab images cover the chart title, its background and border, and the
		// bottom and left titles.
		toolTip.SetToolTip(pictureBoxChartTitleBackground,resourceManager.GetString("Titles_Tab_ChartTitleBackground_ToolTip"));
		toolTip.SetToolTip(pictureBoxBottomTitle,resourceManager.GetString("Titles_Tab_BottomTitle_ToolTip"));
		toolTip.SetToolTip(pictureBoxLeftTitle,resourceManager.GetString("Titles_Tab_LeftTitle_ToolTip"));
		toolTip.SetToolTip(pictureBoxChartTitleBorder,resourceManager.GetString("Titles_Tab_ChartTitleBorder_ToolTip"));
		// The chart title and left title each have a vertical check box with a separate key.
		toolTip.SetToolTip(chkChartTitleVertical,resourceManager.GetString("Titles_Tab_ChartTitleVertical_ToolTip"));
		toolTip.SetToolTip(chkLeftTitleVertical,resourceManager.GetString("Titles_Tab_LeftTitleVertical_ToolTip"));
		// The bottom, left and chart title rows each use a label, a panel and a text box. These
		// Titles_ keys are separate from the General_ title keys, so the same idea on two tabs can
		// have different text.
		toolTip.SetToolTip(lblTitleBottom,resourceManager.GetString("Titles_BottomTitle_ToolTip"));
		toolTip.SetToolTip(panelBottomTitleBack,resourceManager.GetString("Titles_BottomTitle_ToolTip"));
		toolTip.SetToolTip(txtTitleBottom,resourceManager.GetString("Titles_BottomTitle_ToolTip"));
		toolTip.SetToolTip(lblTitleLeft,resourceManager.GetString("Titles_LeftTitle_ToolTip"));
		toolTip.SetToolTip(panelLeftTitleBack,resourceManager.GetString("Titles_LeftTitle_ToolTip"));
		toolTip.SetToolTip(txtTitleLeft,resourceManager.GetString("Titles_LeftTitle_ToolTip"));
		toolTip.SetToolTip(panelChartTitleBack,resourceManager.GetString("Titles_ChartTitle_ToolTip"));
		toolTip.SetToolTip(lblTitleChartTitle,resourceManager.GetString("Titles_ChartTitle_ToolTip"));
		toolTip.SetToolTip(txtTitleChartTitle,resourceManager.GetString("Titles_ChartTitle_ToolTip"));
		toolTip.SetToolTip(pictureBoxChartTitleBorder,resourceManager.GetString("Titles_ChartTitleBorder_Tab_ToolTip"));
		// One auto-size check box per title, left, bottom and chart, each with its own key.
		toolTip.SetToolTip(chkTitleLeftTitleAutoSizeText,resourceManager.GetString("Titles_LeftTitle_AutoSizeText_ToolTip"));
		toolTip.SetToolTip(chkTitleBottomTitleAutoSizeText,resourceManager.GetString("Titles_BottomTitle_AutoSizeText_ToolTip"));
		toolTip.SetToolTip(chkTitleChartTitleAutoSizeText,resourceManager.GetString("Titles_ChartTitle_AutoSizeText_ToolTip"));

		//Background
		toolTip.SetToolTip(pictureBoxPageBackground,resourceManager.GetString("Background_Tab_PageBackground_ToolTip"));
		// The Background tab has five sub-tab images for page, axis and grid areas, plus the axis
		// background check box, and every one gets its own key.
		toolTip.SetToolTip(pictureBoxPageBorder,resourceManager.GetString("Background_Tab_PageBorder_ToolTip"));
		toolTip.SetToolTip(pictureBoxAxisBackground,resourceManager.GetString("Background_Tab_AxisBackground_ToolTip"));
		toolTip.SetToolTip(pictureBoxGridBorder,resourceManager.GetString("Background_Tab_GridBorder_ToolTip"));
		toolTip.SetToolTip(pictureBoxGridBackground,resourceManager.GetString("Background_Tab_GridBackground_ToolTip"));
		toolTip.SetToolTip(checkBoxAxisBackground,resourceManager.GetString("Background_EnableAxisBackground_ToolTip"));

		//3D
		toolTip.SetToolTip(panelXAxisRotationBack,resourceManager.GetString("3D_XAxisRotation_ToolTip"));
		// The 3D rotation rows for X, Y and Z axes each tie four controls (panel, label, slider,
		// text box) to one 3D_ key, for twelve calls.
		toolTip.SetToolTip(lblXAxisRotation,resourceManager.GetString("3D_XAxisRotation_ToolTip"));
		toolTip.SetToolTip(sliderXAxisRotation,resourceManager.GetString("3D_XAxisRotation_ToolTip"));
		toolTip.SetToolTip(txtXAxisRotation,resourceManager.GetString("3D_XAxisRotation_ToolTip"));
		toolTip.SetToolTip(panelYAxisRotationBack,resourceManager.GetString("3D_YAxisRotation_ToolTip"));
		toolTip.SetToolTip(lblYAxisRotation,resourceManager.GetString("3D_YAxisRotation_ToolTip"));
		toolTip.SetToolTip(sliderYAxisRotation,resourceManager.GetString("3D_YAxisRotation_ToolTip"));
		toolTip.SetToolTip(txtYAxisRotation,resourceManager.GetString("3D_YAxisRotation_ToolTip"));
		toolTip.SetToolTip(panelZAxisRotationBack,resourceManager.GetString("3D_ZAxisRotation_ToolTip"));
		toolTip.SetToolTip(lblZAxisRotation,resourceManager.GetString("3D_ZAxisRotation_ToolTip"));
		toolTip.SetToolTip(sliderZAxisRotation,resourceManager.GetString("3D_ZAxisRotation_ToolTip"));
		toolTip.SetToolTip(txtZAxisRotation,resourceManager.GetString("3D_ZAxisRotation_ToolTip"));
		// The projection type row uses a combo box. The wall thickness row that follows has both a
		// slider and a text box.
		toolTip.SetToolTip(lblProjectionType,resourceManager.GetString("3D_ProjectionType_ToolTip"));
		toolTip.SetToolTip(panelProjectionTypeBack,resourceManager.GetString("3D_ProjectionType_ToolTip"));
		toolTip.SetToolTip(cboProjectionType,resourceManager.GetString("3D_ProjectionType_ToolTip"));
		toolTip.SetToolTip(panelWallThicknessBack,resourceManager.GetString("3D_WallThickness_ToolTip"));
		toolTip.SetToolTip(lblWallThickness,resourceManager.GetString("3D_WallThickness_ToolTip"));
		toolTip.SetToolTip(sliderWallThickness,resourceManager.GetString("3D_WallThickness_ToolTip"));
		toolTip.SetToolTip(txtWallThickness,resourceManager.GetString("3D_WallThickness_ToolTip"));
		// The cage check box has its own key. The cage outline color row is the same
		// panel-label-picker triple used for the axis colors.
		toolTip.SetToolTip(chk3DCage,resourceManager.GetString("3D_Cage_ToolTip"));
		toolTip.SetToolTip(panelCageOutlineColor,resourceManager.GetString("3D_CageOutline_Color_ToolTip"));
		toolTip.SetToolTip(labelCageOutlineColor,resourceManager.GetString("3D_CageOutline_Color_ToolTip"));
		toolTip.SetToolTip(colorPickerCageOutlineColor,resourceManager.GetString("3D_CageOutline_Color_ToolTip"));
		
		//Statistics
		toolTip.SetToolTip(pictureBoxMAT,resourceManager.GetString("Statistics_Tab_MovingAverage_ToolTip"));
		// These statistics sub-tab images cover moving average, min/max, standard deviation and
		// the X and Y error bars. The trend mean image, pictureBoxMean, is set in the Trend Mean
		// section below.
		toolTip.SetToolTip(pictureBoxMinMax,resourceManager.GetString("Statistics_Tab_MinMax_ToolTip"));
		toolTip.SetToolTip(pictureBoxStandardDeviation,resourceManager.GetString("Statistics_Tab_StandardDeviation_ToolTip"));
		toolTip.SetToolTip(pictureBoxErrorBarX,resourceManager.GetString("Statistics_Tab_ErrorBarX_ToolTip"));
		toolTip.SetToolTip(pictureBoxErrorBarY,resourceManager.GetString("Statistics_Tab_ErrorBarY_ToolTip"));
		
		//Error bar
		toolTip.SetToolTip(panelErrorBarXTypeBack,resourceManager.GetString("Statistics_ErrorBarX_ErrorBarType_ToolTip"));
		// The X error bar block has type, minus and plus bars, fixed value, standard deviation,
		// percentage, line color, dash style and thickness. Slider rows tie four controls to one
		// key.
		toolTip.SetToolTip(labelErrorBarTypeX,resourceManager.GetString("Statistics_ErrorBarX_ErrorBarType_ToolTip"));
		toolTip.SetToolTip(cboErrorBarXType,resourceManager.GetString("Statistics_ErrorBarX_ErrorBarType_ToolTip"));
		toolTip.SetToolTip(chkErrorBarXMinusBar,resourceManager.GetString("Statistics_ErrorBarX_MinusBar_ToolTip"));
		toolTip.SetToolTip(chkErrorBarXPlusBar,resourceManager.GetString("Statistics_ErrorBarX_PlusBar_ToolTip"));
		toolTip.SetToolTip(panelErrorBarXFixedValueBack,resourceManager.GetString("Statistics_ErrorBarX_FixedValue_ToolTip"));
		toolTip.SetToolTip(lblErrorBarXFixedValue,resourceManager.GetString("Statistics_ErrorBarX_FixedValue_ToolTip"));
		toolTip.SetToolTip(txtErrorBarXFixedValue,resourceManager.GetString("Statistics_ErrorBarX_FixedValue_ToolTip"));
		toolTip.SetToolTip(panelErrorBarXStandardDeviationBack,resourceManager.GetString("Statistics_ErrorBarX_StandardDeviation_ToolTip"));
		toolTip.SetToolTip(labelErrorBarXStandardDeviation,resourceManager.GetString("Statistics_ErrorBarX_StandardDeviation_ToolTip"));
		toolTip.SetToolTip(sliderErrorBarXStandardDeviation,resourceManager.GetString("Statistics_ErrorBarX_StandardDeviation_ToolTip"));
		toolTip.SetToolTip(txtErrorBarXStandardDeviation,resourceManager.GetString("Statistics_ErrorBarX_StandardDeviation_ToolTip"));
		toolTip.SetToolTip(panelErrorBarXPercentageBack,resourceManager.GetString("Statistics_ErrorBarX_Percentage_ToolTip"));
		toolTip.SetToolTip(lblErrorBarXPercentage,resourceManager.GetString("Statistics_ErrorBarX_Percentage_ToolTip"));
		toolTip.SetToolTip(sliderErrorBarXPercentage,resourceManager.GetString("Statistics_ErrorBarX_Percentage_ToolTip"));
		toolTip.SetToolTip(txtErrorBarXPercentage,resourceManager.GetString("Statistics_ErrorBarX_Percentage_ToolTip"));
		toolTip.SetToolTip(panelErrorBarXLineColor,resourceManager.GetString("Statistics_ErrorBarX_LineColor_ToolTip"));
		toolTip.SetToolTip(labelErrorBarXLineColor,resourceManager.GetString("Statistics_ErrorBarX_LineColor_ToolTip"));
		toolTip.SetToolTip(colorPickerErrorBarXLineColor,resourceManager.GetString("Statistics_ErrorBarX_LineColor_ToolTip"));
		toolTip.SetToolTip(panelErrorBarXLineDashStyle,resourceManager.GetString("Statistics_ErrorBarX_LineDashStyle_ToolTip"));
		toolTip.SetToolTip(labelErrorBarXLineDashStyle,resourceManager.GetString("Statistics_ErrorBarX_LineDashStyle_ToolTip"));
		toolTip.SetToolTip(cboErrorBarXLineDashStyle,resourceManager.GetString("Statistics_ErrorBarX_LineDashStyle_ToolTip"));
		toolTip.SetToolTip(panelErrorBarXLineThickness,resourceManager.GetString("Statistics_ErrorBarX_LineThickness_ToolTip"));
		toolTip.SetToolTip(labelErrorBarXLineThickness,resourceManager.GetString("Statistics_ErrorBarX_LineThickness_ToolTip"));
		toolTip.SetToolTip(sliderErrorBarXLineThickness,resourceManager.GetString("Statistics_ErrorBarX_LineThickness_ToolTip"));
		toolTip.SetToolTip(txtErrorBarXLineThickness,resourceManager.GetString("Statistics_ErrorBarX_LineThickness_ToolTip"));
		// The Y error bar block repeats the X one with Statistics_ErrorBarY_ keys. Its field names
		// do not always follow the X pattern, for example panelErrorBarTypeYBack and
		// cboErrorBarTypeY.
		toolTip.SetToolTip(labelErrorBarTypeY,resourceManager.GetString("Statistics_ErrorBarY_ErrorBarType_ToolTip"));
		toolTip.SetToolTip(panelErrorBarTypeYBack,resourceManager.GetString("Statistics_ErrorBarY_ErrorBarType_ToolTip"));
		toolTip.SetToolTip(cboErrorBarTypeY,resourceManager.GetString("Statistics_ErrorBarY_ErrorBarType_ToolTip"));
		toolTip.SetToolTip(chkErrorBarYMinusBar,resourceManager.GetString("Statistics_ErrorBarY_MinusBar_ToolTip"));
		toolTip.SetToolTip(chkErrorBarYPlusBar,resourceManager.GetString("Statistics_ErrorBarY_PlusBar_ToolTip"));
		toolTip.SetToolTip(panelErrorBarYfixedValue,resourceManager.GetString("Statistics_ErrorBarY_FixedValue_ToolTip"));
		toolTip.SetToolTip(lblErrorBarYFixedValue,resourceManager.GetString("Statistics_ErrorBarY_FixedValue_ToolTip"));
		toolTip.SetToolTip(txtErrorBarYFixedValue,resourceManager.GetString("Statistics_ErrorBarY_FixedValue_ToolTip"));
		toolTip.SetToolTip(panelErrorBarYStandardDeviation,resourceManager.GetString("Statistics_ErrorBarY_StandardDeviation_ToolTip"));
		toolTip.SetToolTip(lblErrorBarYStandardDeviation,resourceManager.GetString("Statistics_ErrorBarY_StandardDeviation_ToolTip"));
		toolTip.SetToolTip(sliderErrorBarYStandardDeviation,resourceManager.GetString("Statistics_ErrorBarY_StandardDeviation_ToolTip"));
		toolTip.SetToolTip(txtErrorBarYStandardDeviation,resourceManager.GetString("Statistics_ErrorBarY_StandardDeviation_ToolTip"));
		toolTip.SetToolTip(panelErrorBarYPercentage,resourceManager.GetString("Statistics_ErrorBarY_Percentage_ToolTip"));
		toolTip.SetToolTip(lblErrorBarYPercentage,resourceManager.GetString("Statistics_ErrorBarY_Percentage_ToolTip"));
		toolTip.SetToolTip(sliderErrorBarYPercentage,resourceManager.GetString("Statistics_ErrorBarY_Percentage_ToolTip"));
		toolTip.SetToolTip(txtErrorBarYPercentage,resourceManager.GetString("Statistics_ErrorBarY_Percentage_ToolTip"));
		toolTip.SetToolTip(panelErrorBarYLineColor,resourceManager.GetString("Statistics_ErrorBarY_LineColor_ToolTip"));
		toolTip.SetToolTip(labelErrorBarYLineColor,resourceManager.GetString("Statistics_ErrorBarY_LineColor_ToolTip"));
		toolTip.SetToolTip(colorPickerErrorBarYLineColor,resourceManager.GetString("Statistics_ErrorBarY_LineColor_ToolTip"));
		toolTip.SetToolTip(panelErrorBarYLineDashStyle,resourceManager.GetString("Statistics_ErrorBarY_LineDashStyle_ToolTip"));
		toolTip.SetToolTip(labelErrorBarYLineDashStyle,resourceManager.GetString("Statistics_ErrorBarY_LineDashStyle_ToolTip"));
		toolTip.SetToolTip(cboErrorBarYLineDashStyle,resourceManager.GetString("Statistics_ErrorBarY_LineDashStyle_ToolTip"));
		toolTip.SetToolTip(panelErrorBarYLineThickness,resourceManager.GetString("Statistics_ErrorBarY_LineThickness_ToolTip"));
		toolTip.SetToolTip(labelErrorBarYLineThickness,resourceManager.GetString("Statistics_ErrorBarY_LineThickness_ToolTip"));
		toolTip.SetToolTip(sliderErrorBarYLineThickness,resourceManager.GetString("Statistics_ErrorBarY_LineThickness_ToolTip"));
		toolTip.SetToolTip(txtErrorBarYLineThickness,resourceManager.GetString("Statistics_ErrorBarY_LineThickness_ToolTip"));

		//Min / Max
		toolTip.SetToolTip(panelMinMaxSeriesBack,resourceManager.GetString("Statistics_MinMax_DataSeries_ToolTip"));
		// Min/max begins with a series selector row and an on check box. It then has color, dash
		// style, line thickness and transparency rows; the last two include sliders.
		toolTip.SetToolTip(labelMinMaxSeries,resourceManager.GetString("Statistics_MinMax_DataSeries_ToolTip"));
		toolTip.SetToolTip(cboMinMaxSeries,resourceManager.GetString("Statistics_MinMax_DataSeries_ToolTip"));
		toolTip.SetToolTip(chkMinMaxOn,resourceManager.GetString("Statistics_MinMax_On_ToolTip"));
		toolTip.SetToolTip(panelMinMaxLineColorBack,resourceManager.GetString("Statistics_MinMax_LineColor_ToolTip"));
		toolTip.SetToolTip(labelMinMaxLineColor,resourceManager.GetString("Statistics_MinMax_LineColor_ToolTip"));
		toolTip.SetToolTip(colorPickerMinMaxLineColor,resourceManager.GetString("Statistics_MinMax_LineColor_ToolTip"));
		toolTip.SetToolTip(panelMinMaxLineDashStyleBack,resourceManager.GetString("Statistics_MinMax_DashStyle_ToolTip"));
		toolTip.SetToolTip(labelMinMaxLineDashStyle,resourceManager.GetString("Statistics_MinMax_DashStyle_ToolTip"));
		toolTip.SetToolTip(cboMinMaxLineDashStyle,resourceManager.GetString("Statistics_MinMax_DashStyle_ToolTip"));
		toolTip.SetToolTip(panelMinMaxLineThicknessBack,resourceManager.GetString("Statistics_MinMax_LineThickness_ToolTip"));
		toolTip.SetToolTip(labelMinMaxLineThickness,resourceManager.GetString("Statistics_MinMax_LineThickness_ToolTip"));
		toolTip.SetToolTip(sliderMinMaxLineThickness,resourceManager.GetString("Statistics_MinMax_LineThickness_ToolTip"));
		toolTip.SetToolTip(txtMinMaxLineThickness,resourceManager.GetString("Statistics_MinMax_LineThickness_ToolTip"));
		toolTip.SetToolTip(panelMinMaxTransparencyBack,resourceManager.GetString("Statistics_MinMax_Transparency_ToolTip"));
		toolTip.SetToolTip(labelMinMaxTransparency,resourceManager.GetString("Statistics_MinMax_Transparency_ToolTip"));
		toolTip.SetToolTip(sliderMinMaxTransparency,resourceManager.GetString("Statistics_MinMax_Transparency_ToolTip"));
		toolTip.SetToolTip(txtMinMaxTransparency,resourceManager.GetString("Statistics_MinMax_Transparency_ToolTip"));

		//Moving Average
		toolTip.SetToolTip(panelMATSeriesBack,resourceManager.GetString("Statistics_MovingAverage_DataSeries_ToolTip"));
		// The moving average block follows the min/max layout with Statistics_MovingAverage_ keys.
		toolTip.SetToolTip(labelMATSeries,resourceManager.GetString("Statistics_MovingAverage_DataSeries_ToolTip"));
		toolTip.SetToolTip(cboMATSeries,resourceManager.GetString("Statistics_MovingAverage_DataSeries_ToolTip"));
		toolTip.SetToolTip(chkMATOn,resourceManager.GetString("Statistics_MovingAverage_On_ToolTip"));
		toolTip.SetToolTip(panelMATLineColorBack,resourceManager.GetString("Statistics_MovingAverage_LineColor_ToolTip"));
		toolTip.SetToolTip(labelMATLineColor,resourceManager.GetString("Statistics_MovingAverage_LineColor_ToolTip"));
		toolTip.SetToolTip(colorPickerMATLineColor,resourceManager.GetString("Statistics_MovingAverage_LineColor_ToolTip"));
		toolTip.SetToolTip(panelMATLineDashStyle,resourceManager.GetString("Statistics_MovingAverage_DashStyle_ToolTip"));
		toolTip.SetToolTip(labelMATLineDashStyle,resourceManager.GetString("Statistics_MovingAverage_DashStyle_ToolTip"));
		toolTip.SetToolTip(cboMATLineDashStyle,resourceManager.GetString("Statistics_MovingAverage_DashStyle_ToolTip"));
		toolTip.SetToolTip(panelMATLineThicknessBack,resourceManager.GetString("Statistics_MovingAverage_LineThickness_ToolTip"));
		toolTip.SetToolTip(labelMATLineThickness,resourceManager.GetString("Statistics_MovingAverage_LineThickness_ToolTip"));
		toolTip.SetToolTip(sliderMATLineThickness,resourceManager.GetString("Statistics_MovingAverage_LineThickness_ToolTip"));
		toolTip.SetToolTip(txtMATLineThickness,resourceManager.GetString("Statistics_MovingAverage_LineThickness_ToolTip"));
		toolTip.SetToolTip(panelMATTransparencyBack,resourceManager.GetString("Statistics_MovingAverage_Transparency_ToolTip"));
		toolTip.SetToolTip(labelMATTransparency,resourceManager.GetString("Statistics_MovingAverage_Transparency_ToolTip"));
		toolTip.SetToolTip(sliderMATTransparency,resourceManager.GetString("Statistics_MovingAverage_Transparency_ToolTip"));
		toolTip.SetToolTip(txtMATTransparency,resourceManager.GetString("Statistics_MovingAverage_Transparency_ToolTip"));
		// The points-to-average setting has only a label and a text box. No panel for it gets a
		// tip.
		toolTip.SetToolTip(labelMATPointToAvg,resourceManager.GetString("Statistics_MovingAverage_PointsToAverage_ToolTip"));
		toolTip.SetToolTip(txtMATPointToAvg,resourceManager.GetString("Statistics_MovingAverage_PointsToAverage_ToolTip"));

		//Standard Deviation
		toolTip.SetToolTip(panelStandardDeviationSeriesBack,resourceManager.GetString("Statistics_StandardDeviation_DataSeries_ToolTip"));
		// The standard deviation block uses the same series, on, color, dash style, thickness and
		// transparency rows as the two blocks above.
		toolTip.SetToolTip(labelStandardDeviationSeries,resourceManager.GetString("Statistics_StandardDeviation_DataSeries_ToolTip"));
		toolTip.SetToolTip(cboStandardDeviationSeries,resourceManager.GetString("Statistics_StandardDeviation_DataSeries_ToolTip"));
		toolTip.SetToolTip(chkStandardDeviationOn,resourceManager.GetString("Statistics_StandardDeviation_On_ToolTip"));
		toolTip.SetToolTip(panelStandardDeviationLineColorBack,resourceManager.GetString("Statistics_StandardDeviation_LineColor_ToolTip"));
		toolTip.SetToolTip(labelStandardDeviationLineColor,resourceManager.GetString("Statistics_StandardDeviation_LineColor_ToolTip"));
		toolTip.SetToolTip(colorPickerStandardDeviationLineColor,resourceManager.GetString("Statistics_StandardDeviation_LineColor_ToolTip"));
		toolTip.SetToolTip(panelStandardDeviationLineDashStyleBack,resourceManager.GetString("Statistics_StandardDeviation_DashStyle_ToolTip"));
		toolTip.SetToolTip(labelStandardDeviationLineDashStyle,resourceManager.GetString("Statistics_StandardDeviation_DashStyle_ToolTip"));
		toolTip.SetToolTip(cboStandardDeviationLineDashStyle,resourceManager.GetString("Statistics_StandardDeviation_DashStyle_ToolTip"));
		toolTip.SetToolTip(panelStandardDeviationLinethicknessBack,resourceManager.GetString("Statistics_StandardDeviation_LineThickness_ToolTip"));
		toolTip.SetToolTip(labelStandardDeviationLineThickness,resourceManager.GetString("Statistics_StandardDeviation_LineThickness_ToolTip"));
		toolTip.SetToolTip(sliderStandardDeviationLineThickness,resourceManager.GetString("Statistics_StandardDeviation_LineThickness_ToolTip"));
		toolTip.SetToolTip(txtStandardDeviationLineThickness,resourceManager.GetString("Statistics_StandardDeviation_LineThickness_ToolTip"));
		toolTip.SetToolTip(panelStandardDeviationTransparencyBack,resourceManager.GetString("Statistics_StandardDeviation_Transparency_ToolTip"));
		toolTip.SetToolTip(labelStandardDeviationTransparency,resourceManager.GetString("Statistics_StandardDeviation_Transparency_ToolTip"));
		toolTip.SetToolTip(sliderStandardDeviationTransparency,resourceManager.GetString("Statistics_StandardDeviation_Transparency_ToolTip"));
		toolTip.SetToolTip(txtStandardDeviationTransparency,resourceManager.GetString("Statistics_StandardDeviation_Transparency_ToolTip"));
		// The number-of-deviations row is set label, text box, then panel. Order does not change
		// the result.
		toolTip.SetToolTip(labelStandardDeviationNoOfDeviation,resourceManager.GetString("Statistics_StandardDeviation_NoOfDeviation_ToolTip"));
		toolTip.SetToolTip(txtStandardDeviationNoOfDeviation,resourceManager.GetString("Statistics_StandardDeviation_NoOfDeviation_ToolTip"));
		toolTip.SetToolTip(panelStandardDeviationNoOfDeviationBack,resourceManager.GetString("Statistics_StandardDeviation_NoOfDeviation_ToolTip"));

		//Trend Mean
		toolTip.SetToolTip(pictureBoxMean,resourceManager.GetString("Statistics_TrendMean_Tab_ToolTip"));
		// The trend mean block sets its own sub-tab image first and then repeats the series, on,
		// color, dash style, thickness and transparency rows under Statistics_TrendMean_ keys.
		toolTip.SetToolTip(panelTrendMeanSeries,resourceManager.GetString("Statistics_TrendMean_DataSeries_ToolTip"));
		toolTip.SetToolTip(labelTrendMeanSeries,resourceManager.GetString("Statistics_TrendMean_DataSeries_ToolTip"));
		toolTip.SetToolTip(cboTrendMeanSeries,resourceManager.GetString("Statistics_TrendMean_DataSeries_ToolTip"));
		toolTip.SetToolTip(chkTrendMeanOn,resourceManager.GetString("Statistics_TrendMean_On_ToolTip"));
		toolTip.SetToolTip(panelTrendMeanLineColor,resourceManager.GetString("Statistics_TrendMean_LineColor_ToolTip"));
		toolTip.SetToolTip(labelTrendMeanLineColor,resourceManager.GetString("Statistics_TrendMean_LineColor_ToolTip"));
		toolTip.SetToolTip(colorPickerTrendMeanLineColor,resourceManager.GetString("Statistics_TrendMean_LineColor_ToolTip"));
		toolTip.SetToolTip(panelTrendMeanLineDashStyle,resourceManager.GetString("Statistics_TrendMean_LineDashStyle_ToolTip"));
		toolTip.SetToolTip(labelTrendMeanLineDashStyle,resourceManager.GetString("Statistics_TrendMean_LineDashStyle_ToolTip"));
		toolTip.SetToolTip(cboTrendMeanLineDashStyle,resourceManager.GetString("Statistics_TrendMean_LineDashStyle_ToolTip"));
		toolTip.SetToolTip(panelTrendMeanLineThickness,resourceManager.GetString("Statistics_TrendMean_LineThickness_ToolTip"));
		toolTip.SetToolTip(labelTrendMeanLineThickness,resourceManager.GetString("Statistics_TrendMean_LineThickness_ToolTip"));
		toolTip.SetToolTip(sliderTrendMeanLineThickness,resourceManager.GetString("Statistics_TrendMean_LineThickness_ToolTip"));
		toolTip.SetToolTip(txtTrendMeanLineThickness,resourceManager.GetString("Statistics_TrendMean_LineThickness_ToolTip"));
		toolTip.SetToolTip(panelTrendMeanTransparency,resourceManager.GetString("Statistics_TrendMean_Transparency_ToolTip"));
		toolTip.SetToolTip(labelTrendMeanTransparency,resourceManager.GetString("Statistics_TrendMean_Transparency_ToolTip"));
		toolTip.SetToolTip(sliderTrendMeanTransparency,resourceManager.GetString("Statistics_TrendMean_Transparency_ToolTip"));
		toolTip.SetToolTip(txtTrendMeanTransparency,resourceManager.GetString("Statistics_TrendMean_Transparency_ToolTip"));

		//Annotations
		toolTip.SetToolTip(pictureBoxAnnotations,resourceManager.GetString("Annotations_Tab_ToolTip"));
		// The Annotations tab has four sub-tab images (annotations, background, border, text
		// format), each with its own key.
		toolTip.SetToolTip(pictureBoxAnnotationsBackground,resourceManager.GetString("Annotations_Background_Tab_ToolTip"));
		toolTip.SetToolTip(pictureBoxAnnotationsBorder,resourceManager.GetString("Annotations_Border_Tab_ToolTip"));
		toolTip.SetToolTip(pictureBoxAnnotationsTextFormat,resourceManager.GetString("Annotations_TextFormat_Tab_ToolTip"));
		// lblAnnotations and lbAnnotations share the list key. The add and delete buttons each get
		// a separate key.
		toolTip.SetToolTip(lblAnnotations,resourceManager.GetString("Annotations_List_ToolTip"));
		toolTip.SetToolTip(lbAnnotations,resourceManager.GetString("Annotations_List_ToolTip"));
		toolTip.SetToolTip(btnAnnotationAdd,resourceManager.GetString("Annotations_Add_ToolTip"));
		toolTip.SetToolTip(btnAnnotationDelete,resourceManager.GetString("Annotations_Delete_ToolTip"));
		// The annotation text row is a panel-label-text box triple.
		toolTip.SetToolTip(panelAnnotationText,resourceManager.GetString("Annotations_Text_ToolTip"));
		toolTip.SetToolTip(labelAnnotationText,resourceManager.GetString("Annotations_Text_ToolTip"));
		toolTip.SetToolTip(txtAnnotationText,resourceManager.GetString("Annotations_Text_ToolTip"));
		// These are the last two calls. After the method returns, every control listed here has a
		// caption, and the two fields hold the objects created at the start of this run.
		toolTip.SetToolTip(chkAnnotationVertical,resourceManager.GetString("Annotations_Vertical_ToolTip"));
		toolTip.SetToolTip(chkAnnotationAutoSizeText,resourceManager.GetString("Annotations_AutoSize_ToolTip"));
	}	
}
}

/*
 * Assigns each diagram command a number and exposes that numbering in other forms. DiagramCommand
 * gives every command an id from 0 to 160. DiagramImage names some command images by the id of
 * their command. DiagramCommandRange numbers the command groups. NDiagramCommandID repeats some
 * ids as int constants. DiagramImage and NDiagramCommandID take their values from DiagramCommand,
 * so renumbering a DiagramCommand member moves them too.
 */
namespace Nevron.Diagram.WinForm.Components
{
	/// <summary>
	/// The ids of the diagram commands. The literals the commands pass to their base constructors, the
	/// DiagramImage names and the NDiagramCommandID constants are this same numbering.
	/// </summary>
	public enum DiagramCommand
	{
		/// <summary>
		/// Ids start at 0 and rise by one with no gaps. NDWFCR.GetCommandImageInfo uses the id as
		/// an index into an image list that holds one image per member, so a gap or an id at or
		/// above the member count leaves a command with no image. The menu and toolbar builders
		/// list these ids as raw numbers, for example the File menu's { 0, 1, 2, 4, 3, 5, 6, 7 },
		/// so renumbering must be done there as well.
		/// </summary>
		FileNew = 0,
		FileOpen = 1,
		FileSave = 2,
		FilePageSetup = 3,
		FileImageExport = 4,
		FilePrintPreview = 5,
		FilePrint = 6,
		FileExit = 7,
		EditSelectAll = 8,
		EditSelectAll1DShapes = 9,
		EditSelectAll2DShapes = 10,
		EditCut = 11,
		EditCopy = 12,
		EditPaste = 13,
		EditDelete = 14,
		EditUndo = 15,
		EditRedo = 16,
		ToggleGrid = 17,
		ToggleRulers = 18,
		ToggleGuidelines = 19,
		TogglePorts = 20,
		ToggleShadows = 21,
		ToggleArrowheads = 22,
		ToggleStatusbar = 23,
		TogglePropertyBrowser = 24,
		ToggleLibraryBrowser = 25,
		TogglePanAndZoom = 26,
		ToggleSnapToGrid = 27,
		ToggleSnapToRulers = 28,
		ToggleSnapToGuidelines = 29,
		ToggleSnapRotation = 30,
		ChangeGridStyle = 31,
		SetGridStyleToMajorLines = 32,
		SetGridStyleToMajorMinorLines = 33,
		SetGridStyleToMajorDots = 34,
		SetGridStyleToInterlaced = 35,
		SetGridStyleToInterlacedHorizontally = 36,
		SetGridStyleToInterlacedVertically = 37,
		ChangeViewLayout = 38,
		SetViewLayoutToNormal = 39,
		SetViewLayoutToFit = 40,
		SetViewLayoutToStretch = 41,
		SetViewLayoutToStretchToWidth = 42,
		SetViewLayoutToStretchToHeight = 43,
		ZoomIn = 44,
		ZoomOut = 45,
		ZoomPercent = 46,
		MakeBoldText = 47,
		MakeItalicText = 48,
		MakeUnderlineText = 49,
		AlignTextLeft = 50,
		AlignTextCenter = 51,
		AlignTextRight = 52,
		AlignTextTop = 53,
		AlignTextMiddle = 54,
		AlignTextBottom = 55,
		ChangeFillStyle = 56,
		ChangeStrokeStyle = 57,
		ChangeShadowStyle = 58,
		ChangeTextStyle = 59,
		ChangeStartArrowheadStyle = 60,
		ChangeEndArrowheadStyle = 61,
		ChangeBridgeStyle = 62,
		ChangeInteractivityStyle = 63,
		ChangeProtection = 64,
		ChangeInteractionStyle = 65,
		EnablePointerTool = 66,
		EnableCreateRectangleTool = 67,
		EnableCreateEllipseTool = 68,
		EnableCreateLineTool = 69,
		EnableCreateEllipticalArcTool = 70,
		EnableCreateCircularArcTool = 71,
		EnableCreatePolylineTool = 72,
		EnableCreatePolygonTool = 73,
		EnableCreateCurveTool = 74,
		EnableCreateClosedCurveTool = 75,
		EnableCreateBezierCurveTool = 76,
		EnableCreateTextTool = 77,
		EnablePanTool = 78,
		EnableCreateConnector = 79,
		SetNewConnectorToLine = 80,
		SetNewConnectorToBezier = 81,
		SetNewConnectorToSingleArrow = 82,
		SetNewConnectorToDoubleArrow = 83,
		SetNewConnectorToDynamicHV = 84,
		SetNewConnectorToDynamicPolyline = 85,
		SetNewConnectorToDynamicCurve = 86,
		SetNewConnectorToStep2FirstVertical = 87,
		SetNewConnectorToStep2FirstHorizontal = 88,
		SetNewConnectorToStep3FirstVertical = 89,
		SetNewConnectorToStep3FirstHorizontal = 90,
		Customize = 91,
		Options = 92,
		AlignToGrid = 93,
		SizeToGrid = 94,
		AlignLefts = 95,
		AlignCenters = 96,
		AlignRights = 97,
		AlignTops = 98,
		AlignMiddles = 99,
		AlignBottoms = 100,
		MakeSameWidth = 101,
		MakeSameHeight = 102,
		MakeSameSize = 103,
		MakeHorizontalSpacingEqual = 104,
		IncreaseHorizontalSpacing = 105,
		DecreaseHorizontalSpacing = 106,
		RemoveHorizontalSpacing = 107,
		MakeVerticalSpacingEqual = 108,
		IncreaseVerticalSpacing = 109,
		DecreaseVerticalSpacing = 110,
		RemoveVerticalSpacing = 111,
		CenterInDocumentHorizontally = 112,
		CenterInDocumentVertically = 113,
		/// <summary>
		/// The Layout menu lists ids 114 to 116 after the submenu ids 145 to 148, so menu order
		/// does not follow id order.
		/// </summary>
		ShowTreeLayoutDialog = 114,
		ShowForceDirectedLayoutDialog = 115,
		ShowTableLayoutDialog = 116,
		ShapeFlipHorizontally = 117,
		ShapeFlipVertically = 118,
		ShapeRotateLeft = 119,
		ShapeRotateRight = 120,
		ShapeBringToFront = 121,
		ShapeSendToBack = 122,
		ShapeBringForward = 123,
		ShapeSendBackward = 124,
		ShapeGroup = 125,
		ShapeUngroup = 126,
		ShapeCompose = 127,
		ShapeDecompose = 128,
		NudgeLeft = 129,
		NudgeRight = 130,
		NudgeTop = 131,
		NudgeBottom = 132,
		Reroute = 133,
		ShapeReflex = 134,
		Reverse = 135,
		UpdateModelBounds = 136,
		DocumentBackground = 137,
		DocumentLayers = 138,
		DocumentStyleSheets = 139,
		/// <summary>
		/// Ids 140 to 150 are the submenu entries that the Modify and Layout menus list.
		/// </summary>
		SubmenuGrouping = 140,
		SubmenuComposition = 141,
		SubmenuOrder = 142,
		SubmenuRotateOrFlip = 143,
		InsertTemplate = 144,
		SubmenuAlign = 145,
		SubmenuSize = 146,
		SubmenuSpacing = 147,
		SubmenuCenter = 148,
		SubmenuNudge = 149,
		SubmenuOperations = 150,
		About = 151,
		NewLibrary = 152,
		OpenLibrary = 153,
		SaveLibrary = 154,
		CloseLibrary = 155,
		LibraryViewStyleIconsAndDetails = 156,
		LibraryViewStyleIconsAndNames = 157,
		LibraryViewStyleIconsOnly = 158,
		LibraryViewStyleList = 159,
		/// <summary>
		/// This is the last id. With 161 members the command image list holds 161 images, so a new
		/// command appended as 161 keeps every id a valid index.
		/// </summary>
		LibraryViewStyleThumbnails = 160,
	}

	/// <summary>
	/// The images of the diagram commands, named by image and numbered by command id.
	/// </summary>
	public enum DiagramImage
	{
		/// <summary>
		/// Each image takes its command's number, so (int)DiagramImage.Cut is 11. That is the same
		/// index GetCommandImageInfo returns for EditCut.
		/// </summary>
		Cut = DiagramCommand.EditCut,
		StretchToHeight = DiagramCommand.SetViewLayoutToStretchToHeight,
		AlignTextRight = DiagramCommand.AlignTextRight,
		AlignTextTop = DiagramCommand.AlignTextTop,
		MakeSameHeight = DiagramCommand.MakeSameHeight,
		Library_ViewDetails = DiagramCommand.LibraryViewStyleIconsAndDetails,
	}

	/// <summary>
	/// The ranges (groups) of the diagram commands.
	/// </summary>
	public enum DiagramCommandRange
	{
		/// <summary>
		/// The command bases pass these values as their rangeId. NEnableToolCommand passes Tools,
		/// the text-format and change-style commands pass BatchFormat, and NFocusedViewCommand
		/// passes EditCut.
		/// </summary>
		FileNew = 0,
		EditCut = 1,
		View = 2,
		ViewLayout = 3,
		BatchFormat = 4,
		Tools = 5,
		OrderedEdit = 6,
		/// <summary>
		/// This name is an alias of OrderedEdit and shares the value 6. A switch over this enum
		/// therefore cannot have separate cases for both names.
		/// </summary>
		BatchMakeSameHeight = OrderedEdit,
		/// <summary>
		/// The alias takes no number of its own, so Modify continues at 7.
		/// </summary>
		Modify = 7,
		DocumentFormat = 8,
		Help = 9,
		LibraryBrowserViewStyle = 10,
		SubmenuItem = 11
	}

	/// <summary>
	/// The command ids as integer constants.
	/// </summary>
	public sealed class NDiagramCommandID
	{
		/// <summary>
		/// The private constructor blocks instances; the class only holds constants.
		/// </summary>
		private NDiagramCommandID()
		{
		}

		/// <summary>
		/// These are compile-time constants, so they are copied into the code that uses them. A
		/// change to DiagramCommand reaches those callers only after they are rebuilt.
		/// </summary>
		public const int SizeToGrid = (int)DiagramCommand.SizeToGrid;
		public const int MakeSameWidth = (int)DiagramCommand.MakeSameWidth;
		public const int MakeSameHeight = (int)DiagramCommand.MakeSameHeight;
		public const int MakeSameSize = (int)DiagramCommand.MakeSameSize;
		public const int MakeHorizontalSpacingEqual = (int)DiagramCommand.MakeHorizontalSpacingEqual;
		public const int IncreaseHorizontalSpacing = (int)DiagramCommand.IncreaseHorizontalSpacing;
		public const int DecreaseHorizontalSpacing = (int)DiagramCommand.DecreaseHorizontalSpacing;
		public const int SubmenuComposition = (int)DiagramCommand.SubmenuComposition;
		public const int SubmenuSize = (int)DiagramCommand.SubmenuSize;
		/// <summary>
		/// Compose and Decompose drop the Shape prefix of their DiagramCommand members; their
		/// values are 127 and 128.
		/// </summary>
		public const int Compose = (int)DiagramCommand.ShapeCompose;
		public const int Decompose = (int)DiagramCommand.ShapeDecompose;
	}
}

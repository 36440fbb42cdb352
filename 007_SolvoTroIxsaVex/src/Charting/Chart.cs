/*
 * Holds the top-level chart model. It owns the grid, legend, title, background, border, annotation
 * list and series drawing list, and coordinates their layout, painting, XML persistence, image-map
 * output, export, printing and mouse interaction. Property changes on the elements flow into
 * PropertyChangedHandler and leave as ChartChangedEvent repaint requests. The chart-type helper in
 * chartTypeHelper is rebuilt whenever the chart type changes or a template or property file is
 * read, and one instance is shared by every series drawing. Two switches gate the work:
 * reconcileRecalcEnabled (cleared by BeginInit, set by EndInit) suspends reconciliation, layout
 * and anchoring during bulk setup, and AutoInvalidate is turned off around batch updates so child
 * notifications do not each request a repaint. The mouse handlers keep selection, drag and resize
 * state in fields between the down, move and up calls.
 */
namespace SolvoTro.IxsaVex.Charting

{

	using System;

	using System.Drawing;

	using System.Drawing.Printing;

	using System.Drawing.Imaging;

	using System.Collections;

	using System.ComponentModel;

	using System.ComponentModel.Design;

	using System.Drawing.Design;

	using System.Drawing.Drawing2D;

	using System.Windows.Forms;

	using System.Data;

	using System.IO;

	using System.Text;

	using System.Web.UI;

	using System.Xml;

	using SolvoTro.IxsaVex.Charting;

	using SolvoTro.IxsaVex.SeriesData;



	//----------------------------------------------------------------------------------------------------------------

	// Chart class:

	// This is the main class for IxsaVex.Charting Chart library.

	//

	// Dependencies:

	// System.dll

	// System.Design.dll

	// System.Windows.Forms.dll

	// System.Drawing.dll

	// IxsaVex library

	//----------------------------------------------------------------------------------------------------------------

	[

	Browsable(true), 

	CLSCompliant(true),

	TypeConverter(typeof(ChartConverter)), 

	Description("What type of description needs to go here?")

	]
	public partial class Chart : IAnnotationListConsumer

	{

		/// <summary>
		/// Exposed read-only through ChartWizard; ChartConstruction only gives it a back-reference
		/// to this chart, so the object must already exist when construction runs.
		/// </summary>
		private AccessWizardDesigner propWizardDesigner;

		// visible element level properties

		internal ChartDesigners propDesigners; 

		/// <summary>
		/// Backs both TemplateLoad and TemplateSave, so both designer entries work on this one
		/// Template object, which ChartConstruction points back at this chart.
		/// </summary>
		internal Template propTemplate;

		/// <summary>
		/// Returned by GridTitles; ChartConstruction assigns its Chart back-reference but does not
		/// create it.
		/// </summary>
		internal GridTitles propGridTitles;

		/// <summary>
		/// ChartConstruction subscribes to both of its events without creating it;
		/// AddSeriesDrawingIntoList and the series-default handlers read it to style each series by
		/// list index.
		/// </summary>
		internal SeriesDefaults propSeriesDefaults;

		/// <summary>
		/// Written directly by SerializeFromTemplate and ReadProperties, which skips the ChartType
		/// setter; those paths rebuild chartTypeHelper themselves afterwards.
		/// </summary>
		internal ChartType propChartType;

		internal Background propBackground;

		internal OleDBConnect propOleDBConnect;

		internal Border propBorder;

		internal Title propTitle; 

		internal Grid propGrid;

		internal Legend propLegend;

		/// <summary>
		/// Annotations are painted in list order and hit-tested from the end backwards, so the last
		/// entry is treated as the topmost object.
		/// </summary>
		internal AnnotationCollection propAnnotationList;

		internal ChartEventWrapper propChartEventsToEnable;

		/// <summary>
		/// Each entry wraps one series; its index in this list is the index passed to
		/// reconciliation and to the series defaults.
		/// </summary>
		internal SeriesDrawingCollection propSeriesDrawingList;

		internal string propImageMapUrl;

		internal string propTooltipText;

		/// <summary>
		/// Written verbatim into the chart's AREA tag right after the ALT attribute by
		/// RenderImageMap.
		/// </summary>
		internal string propImageMapExtraString = "";

		/// <summary>
		/// When false, RenderImageMap returns at once and the image-map output is empty.
		/// </summary>
		internal bool propEnableWebHotSpots = true;

		internal bool propAutoSizeText;

		internal PropertyPageEnabler propRunTimeProperties;

		internal CustomDataList dataCustomList;

		internal CustomXLabelDataList customXLabelList;

		// this member is for internal use only and not exposed to the user - internal only

		internal bool propAutoInvalidate;

		// internal state - not visible to the web user - internal only

		internal Size propSize;

		/// <summary>
		/// Applied to the Graphics at the start of Paint, Print and PrintChart; the background and
		/// border painters switch to None temporarily and restore it.
		/// </summary>
		internal SmoothingMode propSmoothingMode;

		internal AnimatedGif propAnimatedGif;

		/// <summary>
		/// One helper instance is shared by all series drawings; whenever it is replaced, every
		/// SeriesDrawing is handed the new instance so they never refer to the old one.
		/// </summary>
		internal ChartTypeBase chartTypeHelper;

		/// <summary>
		/// Updated from the selected object's GetCursor during a plain mouse move and reapplied on
		/// every drag or resize step.
		/// </summary>
		internal Cursor theCursor;

		// related to MouseEvent processing, drag and resize

		private VisualChartObject selectedObject;			// user visible selected object

		private int selectionWidth;							// user selected object width, hardcoded for now
		private DragOp dragOp;								// store drag & drop op
		private SizeHandle resizeHandle = SizeHandle.None;	// size resize handle

		private Point resizeAnchorPoint;					// anchor point while dragging SizeHandle

		private Rectangle lastKnownRectangle;				// store lastknown redisplay rect for mouse drag & drop op

		private Size dragOffset;							// store size of offset of where mouse was when drag event was triggered
															// to where the edge of the object is; expect X to be width; Y to be height

		private EventType eventType;						// handle to callers event of interest - MouseDown, MouseMove, MouseUp

		// hot spot links

		internal string imageMapText;						// link to imageMapUrl

		/// <summary>
		/// While false, RecalcLayout, ReconcileAndRecalcAll, ReconcileDataAndRecalc,
		/// CoupleToHandler, SeriesDefaultChangedHandler and ProcessAnchoredObject all return
		/// without doing any work.
		/// </summary>
		private bool reconcileRecalcEnabled;				// enable reconciliation

		/// <summary>
		/// When true, ProcessAnchoredObject skips anchoring, so a chart size change leaves child
		/// objects at their current coordinates.
		/// </summary>
		internal bool disableAnchoring;

		/// <summary>
		/// These four strings are the Name values used to find the grid-title annotations in
		/// AnnotationList; the Set methods create annotations under these names and the Get methods
		/// look them up.
		/// </summary>
		private string gridTopTitle = "gridTopTitleName";

		private string gridLeftTitle = "gridLeftTitleName";

		private string gridRightTitle = "gridRightTitleName";

		private string gridBottomTitle = "gridBottomTitleName";

		// exporter

		private ImageExporter imageExporter;


		// ************************* Events ********************************************

		// selection events

		[Browsable(false)]
		public event ChartSelectionChangedHandler ChartSelectionChangedEvent;


		// SDATA: bind template event

		// fired when the template is actually complete read in from file

		[Browsable(false)]
		public event ChartReadTemplateEventHandler ChartReadTemplateEvent;


		// chart changed event

		[Browsable(false)]
		public event ChartChangedEventHandler ChartChangedEvent;

		/// <summary>
		/// The four chart mouse events and the four marker events below are raised from
		/// ProcessMouseEvent only when the matching ChartEventsToEnable flag is on.
		/// </summary>
		[Browsable(false)]
		public event ChartMouseEventHandler  MouseClickChartEvent;

		[Browsable(false)]
		public event ChartMouseEventHandler  MouseMoveChartEvent;

		[Browsable(false)]
		public event ChartMouseEventHandler  MouseHoverChartEvent;

		[Browsable(false)]
		public event ChartMouseEventHandler  MouseWheelChartEvent;

		/// <summary>
		/// Marker events are raised only when the grid reports a hit at the mouse point; chart
		/// mouse events are raised whether or not any object is hit.
		/// </summary>
		[Browsable(false)]
		public event ChartMarkerEventHandler MouseClickMarkerEvent;

		[Browsable(false)]
		public event ChartMarkerEventHandler MouseMoveMarkerEvent;

		[Browsable(false)]
		public event ChartMarkerEventHandler MouseHoverMarkerEvent;

		[Browsable(false)]
		public event ChartMarkerEventHandler MouseWheelMarkerEvent;

		// post paint event

		[Browsable(false)]
		public event PostPaintEventHandler OnPostPaintEvent;

		// pre paint event

		[Browsable(false)]
		public event PrePaintEventHandler OnPrePaintEvent;

		// delegates

		public delegate void ChartSelectionChangedHandler(object sender, ChartSelectionChangedEventArgs e);

		// SDATA: bind template delegate

		public delegate void ChartReadTemplateEventHandler(object sender, System.EventArgs e);

		public delegate void ChartChangedEventHandler(object sender, ChartChangedEventArgs e);

		public delegate void ChartMouseEventHandler (object sender, ChartMouseEventArgs e);

		public delegate void ChartMarkerEventHandler(object sender, MarkerMouseEventArgs e);

		/// <summary>
		/// While either paint handler is attached, every drag step and resize step also runs
		/// RecalcLayout, in addition to the repaint requests.
		/// </summary>
		public delegate void PostPaintEventHandler(System.Windows.Forms.PaintEventArgs e);

		public delegate void PrePaintEventHandler(System.Windows.Forms.PaintEventArgs e);

		// ************************* End Events association ****************************


		// drag & drop operation state

		private enum DragOp
		{
			/// <summary>
			/// None means idle; DragBegin sets Drag and ResizeBegin sets Size, and DragEnd or
			/// ResizeEnd reset it so the next mouse move stops being routed to Drag or Resize.
			/// </summary>
			None = 0,
			Drag = 1,
			Size = 2
		}



		// ************************** Element Properties *******************************

		[Description("Press the button to open the Wizard designer."), 

		ReadOnly(true), 

		Category("Wizard"), 

		Browsable(true), 

		DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), 

		Editor(typeof(AccessWizardDesignerEditor),typeof(UITypeEditor))]
		public AccessWizardDesigner ChartWizard 

		{

			get { return propWizardDesigner; }

		}

		
		// Designers Properties

		[Category("Designers"), 

		Description("Expand to see Designers."),

		Browsable(true), 

		DesignerSerializationVisibility(DesignerSerializationVisibility.Content), 

		NotifyParentProperty(true),

		PersistenceMode(PersistenceMode.InnerDefaultProperty)]
		public ChartDesigners Designers

		{

			get { return propDesigners; }

		}

		[Category("Template"), 

		Description("Press the button to load a template."), 

		Browsable(true), 

		DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), 
		ReadOnly(true),
		Editor(typeof(TemplateEditor),typeof(UITypeEditor))]
		public Template TemplateLoad

		{

			get { return propTemplate; }

		}

		
		[Browsable(true), 

		DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), 
		ReadOnly(true),
		Editor(typeof(TemplateEditor),typeof(UITypeEditor)), 

		Category("Template"), 

		Description("Press the button save this template.")
		]
		public Template TemplateSave

		{

			// Returns the same Template object as TemplateLoad; only the property-grid entry
			// differs.
			get { return propTemplate; }

		}
		

		[Category("Appearance"), 

		Editor(typeof(GridTitlesEditor),typeof(UITypeEditor)), 

		Description("Press the button to add, modify, or delete Grid Titles."),

		ReadOnly(true), 

		Browsable(true), 

		DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public GridTitles GridTitles

		{

			get { return propGridTitles; }

		}

		[
			Category("Appearance"),
			Browsable(true),
			DesignerSerializationVisibility(DesignerSerializationVisibility.Content),
			PersistenceMode(PersistenceMode.InnerDefaultProperty), 
			NotifyParentProperty(true),	 
			Description("Expand to see default Series Drawing properties.")

		]
		public SeriesDefaults SeriesDefaults

		{

			get { return propSeriesDefaults;}

		}

		
		[
			
		    Browsable(true), 
		    Description("Determines the chart type."),
			Category("Appearance"), 
            NotifyParentProperty(true)
		]
		public ChartType ChartType

		{

			get 
			{

				return propChartType; 

			}

			// Assigning any value, even the current one, runs ChartTypeChanged, which builds a new
			// chart-type helper, activates its axes, hands it to every series and reconciles and
			// relayouts.
			set 
			{

				propChartType = value;

				ChartTypeChanged();

			}

		}

		/// <summary>
		/// The designer calls this to decide whether to persist ChartType; Line2D, the type
		/// ChartConstruction assigns, is treated as the default and not written.
		/// </summary>
		private bool ShouldSerializeChartType()

		{

			return !(propChartType == ChartType.Line2D);

		}


		[

			Category("Appearance"),

			Description("Expand to see background properties."),

			Browsable(true), 

			DesignerSerializationVisibility(DesignerSerializationVisibility.Content),

			PersistenceMode(PersistenceMode.InnerDefaultProperty), 

			NotifyParentProperty(true)

		]
		public Background Background

		{

			get { return propBackground; }

		}

		[
			Category("Data"), 

			Description("Expand to see Ole DB connection properties."), 

			Browsable(true), 

			DesignerSerializationVisibility(DesignerSerializationVisibility.Content),

			PersistenceMode(PersistenceMode.InnerDefaultProperty), 

			NotifyParentProperty(true)

		]
		public OleDBConnect OleDBConnect

		{

			get { return propOleDBConnect; }


		}

		[

			Category("Appearance"),

		 	Browsable(true),	
		
			PersistenceMode(PersistenceMode.InnerDefaultProperty), 

			DesignerSerializationVisibility(DesignerSerializationVisibility.Content),

			NotifyParentProperty(true) 

		]
		public Border Border

		{

			get { return propBorder;}

		}
		
		[

			Category("Chart Objects"),

			ReadOnly(true), 

			NotifyParentProperty(true), 
  
			Browsable(true), 

			Description("Expand to see title properties."), 

			DesignerSerializationVisibility(DesignerSerializationVisibility.Content), 
			PersistenceMode(PersistenceMode.InnerDefaultProperty)

		]
		public Title ChartTitle

		{

			get { return propTitle; }

		}
		

		[

			Category("Chart Objects"),

			DesignerSerializationVisibility(DesignerSerializationVisibility.Content),
		 	Browsable(true), 
			PersistenceMode(PersistenceMode.InnerDefaultProperty),

			NotifyParentProperty(true), 

			Description("Expand to see Grid properties.")

		]
		public Grid Grid

		{

			get { return propGrid; }

		}

		
		[

			Category("Chart Objects"),

			DesignerSerializationVisibility(DesignerSerializationVisibility.Content),	
		 	Browsable(true), 
			PersistenceMode(PersistenceMode.InnerDefaultProperty),

			NotifyParentProperty(true), 

			Description("Expand to see Legend properties.")

		]
		public Legend Legend

		{

			get { return propLegend;}

		}

		// Save AnnotationList into the designer.cs file

		[	

			Category("Chart Objects"), 

		  	DefaultValue(0),
			DesignerSerializationVisibility(DesignerSerializationVisibility.Content), 
			PersistenceMode(PersistenceMode.InnerDefaultProperty), 
		 	Browsable(true), 
			NotifyParentProperty(true),

			Description("Press the button to pop up the annotation list dialog."),

			Editor(typeof(AnnotationListEditor), typeof(UITypeEditor))

		]
		public AnnotationCollection AnnotationList

		{

			get { return propAnnotationList; }

		}

		
		[

			Description("Expand to see possible Chart events."),

			DesignerSerializationVisibility(DesignerSerializationVisibility.Content), 

			PersistenceMode(PersistenceMode.InnerDefaultProperty), 

			Browsable(true),	

			NotifyParentProperty(true)

		]
		public ChartEventWrapper ChartEventsToEnable

		{

			get { return propChartEventsToEnable; }

		}

		// Save SeriesDrawingList into the designer.cs file

		[	

			Category("Data"),
			
			DefaultValue(0),
			
			DesignerSerializationVisibility(DesignerSerializationVisibility.Content), 
	
			PersistenceMode(PersistenceMode.InnerDefaultProperty), 

			Browsable(true), 

			NotifyParentProperty(true),	 

			Description("Press the button to pop up the SeriesDrawingList dialog."),

			Editor(typeof(SeriesDrawingListEditor), typeof(UITypeEditor))

		]
		public SeriesDrawingCollection SeriesDrawingList

		{

			get { return propSeriesDrawingList; }

		}

		
		[Browsable(true), 

		DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), 

		DefaultValue(""), 

		NotifyParentProperty(true), 

		Description("Indicates the URL to load when the chart is clicked on.")]
		public string ImageMapUrl

		{

			get { return propImageMapUrl; }

			set { propImageMapUrl = value; }

		}


		[

			Browsable(true), 
			DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), 

			Description("Indicates the text to display in the popup tooltip."), 

			DefaultValue(""), 

			NotifyParentProperty(true)

		]
		public string TooltipText

		{

			get { return propTooltipText; }

			set { propTooltipText = value; }

		}


		[
		Browsable(true),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), 
		Description("Specifies an extra string to embed in the chart's image map entry."), 
		DefaultValue(""), 
		NotifyParentProperty(true)]
		public string ImageMapExtraString

		{

			get { return propImageMapExtraString; }

			set { propImageMapExtraString = value; }

		}


		[
		Browsable(true), 
		DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), 
		DefaultValue(true), 
		NotifyParentProperty(true), 
		Description("Specifies whether or not to enable hot spots for web images.")]
		public bool EnableWebHotSpots

		{

			get { return propEnableWebHotSpots; }

			set { propEnableWebHotSpots = value; }

		}


		[
		Browsable(true), 
		DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), 
		DefaultValue(true), 
		RefreshProperties(RefreshProperties.All), 
		NotifyParentProperty(true), 
		Description("Toggles all the element level AutoSizeText properties.")]
		public bool AutoSizeText

		{

			get { return propAutoSizeText; }

			// The value is pushed to the title and to every annotation currently in the list; the
			// legend and grid are not touched, and annotations added later keep their own setting.
			set 
			{

				propAutoSizeText = value;

				ChartTitle.AutoSizeText = propAutoSizeText;

				foreach (Annotation annotation in propAnnotationList)
				{

					annotation.AutoSizeText = propAutoSizeText;

				}

			}

		}


		[

			Browsable(true), 

			DesignerSerializationVisibility(DesignerSerializationVisibility.Content), 

			PersistenceMode(PersistenceMode.InnerDefaultProperty), 

			NotifyParentProperty(true), 

			Description("Expand to see run-time property options.")

		]
		public PropertyPageEnabler RunTimeProperties

		{

			get { return propRunTimeProperties; }

		}

		[Browsable(false), PersistenceMode(PersistenceMode.InnerDefaultProperty), DesignerSerializationVisibility(DesignerSerializationVisibility.Content), NotifyParentProperty(true), DefaultValue(0)]public CustomDataList CustomDataList

		{

			get { return dataCustomList; }

		}


		[
		Browsable(false), 
		PersistenceMode(PersistenceMode.InnerDefaultProperty), 
		DesignerSerializationVisibility(DesignerSerializationVisibility.Content), 
		NotifyParentProperty(true), 
		Description("XLabel Custom data"),
		DefaultValue(0)]		
		public CustomXLabelDataList CustomXLabelList

		{

			get { return customXLabelList; }

		}


		// this enables/disables to ChartChange event firing in Designer
		// for user processing - not exposed to user

		[Browsable(false), 

		DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public bool AutoInvalidate

		{

			get { return propAutoInvalidate; }

			set { propAutoInvalidate = value; }

		}


		// internal property only

		[Browsable(false)]
	 	public Size Size

		{

			get 
			{

				return propSize;

			}

			// Values below 100 are raised to 100 in each dimension separately, so setting (50,
			// 300) stores (100, 300). The previous size is kept so anchored objects can be moved
			// by the difference.
			set 
			{

				Size oldSize = propSize;

				propSize = value;

				if (propSize.Height < 100)

				{

					propSize.Height = 100;

				}

				if (propSize.Width < 100)

				{

					propSize.Width = 100;

				}

				// This runs on every assignment, including restores in PrintChart and reads in
				// ReadProperties, unless reconcileRecalcEnabled is false or anchoring is disabled.
				ProcessAnchoredObject(oldSize, propSize);

			}

		}


		[
		Browsable(false), 
		ReadOnly(false), 
		NotifyParentProperty(true), 
		DefaultValue(SmoothingMode.AntiAlias), 
		Description("Modifies smoothing mode (anti-aliasing) of lines and curves of chart.")]
		public SmoothingMode SmoothingMode

		{

			get { return propSmoothingMode; }

			set 
			{ 
				// The value -1 is SmoothingMode.Invalid; it is stored as None so the painting
				// methods always receive a usable mode.
				if ((int)value == -1)
				{
					value = SmoothingMode.None;
				}
				propSmoothingMode=value; 

			}

		}

		// Save AnimatedGifList into the designer.cs file

		[	
			DesignerSerializationVisibility(DesignerSerializationVisibility.Content), 
	
			PersistenceMode(PersistenceMode.InnerDefaultProperty), 

			Browsable(false), 

			NotifyParentProperty(true),	 

			Description("Allows one to create an Animated Gif from chart images.")

		]
		public AnimatedGif AnimatedGif

		{

			get { return propAnimatedGif; }
			set { propAnimatedGif = value; }

		}


		// ********************* End Element Properties *********************************





		// Constructor

		// 

		private void ChartConstruction()

		{

			// Builds the element objects, wires their change and couple-to events to this chart
			// and sets up the collections; an exception from any step ends construction at that
			// point without being reported.
			try

			{

				// Each Create method reuses an element that already exists and only creates one
				// when the field is null, then subscribes this chart's handlers.
				CreateGrid();

				CreateLegend();

				CreateTitle();

				CreateBackground();

				CreateBorder();

				propAnnotationList = new AnnotationCollection();

				propAnnotationList.SetAnnotationListConsumer(this);

				propSeriesDrawingList = new SeriesDrawingCollection();

				propSeriesDrawingList.SetChartBackPointer(this);
				
				propOleDBConnect = new OleDBConnect(this);

				propOleDBConnect.SetSeriesDrawingList(propSeriesDrawingList);

				propOleDBConnect.PropertyChangedEvent += new PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);

				// propSeriesDefaults is not created here, so it must already exist before
				// construction reaches this step.
				propSeriesDefaults.SeriesDefaultChangedEvent += new SeriesDefaults.SeriesDefaultChangedHandler(SeriesDefaultChangedHandler);

				propSeriesDefaults.PropertyChangedEvent += new PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);

				// Going through the property runs ChartTypeChanged, which creates chartTypeHelper;
				// this has to happen before any AddSeries call, because adding a series calls into
				// the helper.
				ChartType = ChartType.Line2D;

				theCursor = Cursors.Default;

				// propTemplate, propGridTitles and propWizardDesigner are only given
				// back-references here; they are created elsewhere.
				propTemplate.Chart = this;

				propGridTitles.Chart = this;

				propDesigners = new ChartDesigners(this);

				propWizardDesigner.Chart = this;

				imageExporter = new ImageExporter (this);

		
			}

			catch (Exception)

			{

			}

		}


		~Chart()

		{

			// The finalizer detaches this chart's handlers from the grid, legend, title,
			// background, border, data connection, series defaults and annotations.
			UnregisterForEvents();

		}


		public VisualChartObject GetSelectedObject()

		{

			return selectedObject;

		}


		public void SetAllObjectsIsMovable(bool state)

		{

			// Only annotations present now are changed, plus legend, grid and title; annotations
			// added afterwards keep their own IsMovable value.
			foreach (Annotation annot in AnnotationList)

			{

				annot.IsMovable = state;

			}

			Legend.IsMovable = state;

			Grid.IsMovable = state;

			ChartTitle.IsMovable = state;

		}


		public void SetAllObjectsIsResizable(bool state)

		{

			// Same coverage as SetAllObjectsIsMovable: current annotations, legend, grid and
			// title.
			foreach (Annotation annot in AnnotationList)

			{

				annot.IsResizable = state;

			}

			Legend.IsResizable = state;

			Grid.IsResizable = state;

			ChartTitle.IsResizable = state;

		}


		public void SetAllObjectsIsSelectable(bool state)

		{

			// Turning this off on an object makes SelectChartObjectHelper skip it, so clicks fall
			// through to objects lower in the stack or to the chart itself.
			foreach (Annotation annot in AnnotationList)

			{

				annot.IsSelectable = state;

			}

			Legend.IsSelectable = state;

			Grid.IsSelectable = state;

			ChartTitle.IsSelectable = state;

		}


		public void EnableAnnotationCoupling()

		{

			// register for couple to event

			if (!Grid.DoesCoupleToEventHaveListener())

			{

				Grid.CoupleToEvent += new VisualObject.CoupleToEventHandler(CoupleToHandler);

			}

			if (!Legend.DoesCoupleToEventHaveListener())

			{

				Legend.CoupleToEvent += new VisualObject.CoupleToEventHandler(CoupleToHandler);

			}

			if (!ChartTitle.DoesCoupleToEventHaveListener())

			{

				ChartTitle.CoupleToEvent += new VisualObject.CoupleToEventHandler(CoupleToHandler);

			}

		}


		// no reason to expose this to the user

		internal void DisableAnnotationCoupling()

		{

			// unregister for couple to event

			if (Grid.DoesCoupleToEventHaveListener())

			{

				// Removing with a new delegate instance works because delegates compare equal when
				// they have the same target and method.
				Grid.CoupleToEvent -= new VisualObject.CoupleToEventHandler(CoupleToHandler);

			}

			if (Legend.DoesCoupleToEventHaveListener())

			{

				Legend.CoupleToEvent -= new VisualObject.CoupleToEventHandler(CoupleToHandler);

			}

			if (ChartTitle.DoesCoupleToEventHaveListener())

			{

				ChartTitle.CoupleToEvent -= new VisualObject.CoupleToEventHandler(CoupleToHandler);

			}

		}


		protected void UnregisterForEvents()
		{

			// Undoes the subscriptions made in ChartConstruction and the Create methods; each
			// removal of a handler that is not attached has no effect.
			DisableAnnotationCoupling();

			propBackground.PropertyChangedEvent -= new PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);

			propBorder.PropertyChangedEvent -= new PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);

			propGrid.PropertyChangedEvent -= new PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);

			propLegend.PropertyChangedEvent -= new PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);

			propTitle.PropertyChangedEvent -= new PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);

			propOleDBConnect.PropertyChangedEvent -= new PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);

			propSeriesDefaults.SeriesDefaultChangedEvent -= new SeriesDefaults.SeriesDefaultChangedHandler(SeriesDefaultChangedHandler);

			propSeriesDefaults.PropertyChangedEvent -= new PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);

			// Annotation handlers are removed for the annotations in the list at this moment only.
			foreach (Annotation annotation in AnnotationList)
			{

				annotation.PropertyChangedEvent -= new PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);

			}


		}


		private void bindSeries(IDataProvider dp, string [] fields)

		{

			// Makes one series per field name, binds its Y component to that field and names it
			// after the field; for example fields {"Sales", "Cost"} add two series named Sales and
			// Cost. An empty array adds none.
			for (int index = 0; index < fields.Length; ++index)

			{

				Series dataSeries = new Series();

				dataSeries.BindComponent(SeriesComponent.Y, dp, fields[index]);

				dataSeries.SeriesName = fields[index];

				// AddSeries appends, so series already on the chart stay and the new ones get the
				// following indices.
				AddSeries(dataSeries);

			}

		}


		private void bindAxisLabels(IDataProvider dp, string field)

		{

			// Builds one label series and assigns the same instance to the 3D X, X and radar axes,
			// replacing any label series they had.
			Series dataSeries = new Series();

			dataSeries.BindComponent(SeriesComponent.Label, dp, field);
			
			dataSeries.SeriesName = field; 
			

			Grid.Axis3DX.LabelSeries = dataSeries;

			Grid.AxisX.LabelSeries = dataSeries;

			Grid.AxisRadar.LabelSeries = dataSeries;

		}


		private DataSetDataProvider CreateTableDataProvider(DataTable table)

		{

			// DataSet.Tables.Add throws if the table already belongs to another DataSet, so this
			// only suits free-standing tables.
			DataSet ds = new DataSet();

			ds.Tables.Add(table);

			DataSetDataProvider dp = new DataSetDataProvider(ds);

			return dp;

		}


		private DataViewDataProvider CreateViewDataProvider(DataView view)
		{

			DataViewDataProvider dp = new DataViewDataProvider(view);

			return dp;

		}


		private DataSetDataProvider CreateDataSetDataProvider(DataSet ds, string tableName)

		{

			DataSetDataProvider dp = new DataSetDataProvider(ds, tableName);

			return dp;

		}


		public void AutoBindData(DataView view, string [] fields)

		{

			// Each AutoBindData overload builds a fresh data provider, binds through it and then
			// calls RecalcLayout, which does nothing while reconcileRecalcEnabled is false.
			bindSeries(CreateViewDataProvider(view), fields);			

			RecalcLayout();


		}


		public void AutoBindData(DataView view, string [] fields, string labelField)

		{

			IDataProvider dp;

			dp = CreateViewDataProvider(view);

			// The same provider serves both the value series and the label series, so both read
			// from the same view.
			bindSeries(dp, fields);

			bindAxisLabels(dp, labelField);

			RecalcLayout();

		}


		public void AutoBindData(DataView view, string labelField)

		{

			bindAxisLabels(CreateViewDataProvider(view), labelField);

			RecalcLayout();

		}


		public void AutoBindData(DataSet dataSet, string tableName, string [] fields)

		{

			bindSeries(CreateDataSetDataProvider(dataSet, tableName), fields);

		    
			RecalcLayout();

		}


		public void AutoBindData(DataSet dataSet, string tableName, string [] fields, string labelField)

		{

			IDataProvider dp;

			dp = CreateDataSetDataProvider(dataSet, tableName);

			bindSeries(dp, fields);

			bindAxisLabels(dp, labelField);

			RecalcLayout();

		}


		public void AutoBindData(DataSet dataSet, string tableName, string labelField)

		{

			bindAxisLabels(CreateDataSetDataProvider(dataSet, tableName), labelField);

			RecalcLayout();

		}


		// Template Save and Load

		public void WriteTemplate(string filename, TemplateFlags flags)

		{

			try

			{

				// With a null encoding, XmlTextWriter writes UTF-8 and omits the encoding
				// declaration. Any failure while writing is caught below and not reported.
				XmlTextWriter writer = new XmlTextWriter(filename, null);

				writer.Formatting = Formatting.Indented;

				writer.WriteStartDocument();

				writer.WriteComment("SolvoTro Chart Template");

				SerializeToTemplate(writer, flags, "chart");

				writer.WriteEndDocument();

				writer.Flush();

				writer.Close();

			}

			catch(Exception)
			{
				// Just skip if there are problems
			}

		}


		public void WriteTemplate(System.IO.Stream stream, TemplateFlags flags)

		{

			try

			{

				// Same output as the file overload, but the stream is only flushed and stays open
				// for the caller.
				XmlTextWriter writer = new XmlTextWriter(stream, null);

				writer.Formatting = Formatting.Indented;

				writer.WriteStartDocument();

				writer.WriteComment("SolvoTro Chart Template");

				SerializeToTemplate(writer, flags, "chart");

				writer.WriteEndDocument();

				// Flush only - the caller closes the stream

				writer.Flush();

			}

			catch(Exception)
			{
				// Just skip if there are problems
			}

		}


		public void ReadTemplate(string filename, TemplateFlags flags)

		{

			// AutoInvalidate is turned off for the whole read so element changes made during
			// deserialisation do not each raise a repaint; it is restored after the try block.
			bool oldAutoInvalidate = AutoInvalidate;

			AutoInvalidate = false;

			try
			{

				XmlTextReader reader = new XmlTextReader(filename);

				// A null resolver stops the reader from fetching external resources such as DTDs
				// or external entities that the template refers to.
				reader.XmlResolver = null;

				SerializeFromTemplate(reader, flags, "chart");

				reader.Close();

				// SerializeFromTemplate writes propChartType directly, so the helper is rebuilt
				// here for the type just read and handed to every series.
				chartTypeHelper = null;

				chartTypeHelper = ChartTypeBase.CreateChartType(propChartType);

				chartTypeHelper.SetSupportData(SeriesDrawingList, Grid);

				chartTypeHelper.ActivateAxis(SeriesDrawingList, Grid);

				foreach (SeriesDrawing sd in SeriesDrawingList)

				{

					sd.SetChartTypeHelper(chartTypeHelper);

				}

				// This forces reconciliation even while reconcileRecalcEnabled is false, so a
				// chart loaded before EndInit still has reconciled data.
				ReconcileDataAndRecalcForCodeGen();
				

			}

			
			catch(Exception)
			{

			}

			// The restore sits outside the try block, so it runs even when reading fails;
			// ReconcileDataAndRecalc afterwards only has an effect when reconcileRecalcEnabled is
			// true.
			AutoInvalidate = oldAutoInvalidate;

			ReconcileDataAndRecalc();

		}




		public void ReadTemplate(Stream stream, TemplateFlags flags)

		{

			bool oldAutoInvalidate = AutoInvalidate;

			AutoInvalidate = false;

			try
			{


				// The stream may already have been read or written; rewinding makes the reader
				// start at the first element. This needs a seekable stream.
				if (stream.Position != 0)
				{
					stream.Position = 0;
				}

				// Unlike the file overload, this reader is not closed, so the caller's stream
				// stays open.
				XmlTextReader reader = new XmlTextReader(stream);

				reader.XmlResolver = null;

				SerializeFromTemplate(reader, flags, "chart");

				chartTypeHelper = null;

				chartTypeHelper = ChartTypeBase.CreateChartType(propChartType);

				chartTypeHelper.SetSupportData(SeriesDrawingList, Grid);

				chartTypeHelper.ActivateAxis(SeriesDrawingList, Grid);

				foreach (SeriesDrawing sd in SeriesDrawingList)

				{

					sd.SetChartTypeHelper(chartTypeHelper);

				}

				ReconcileDataAndRecalcForCodeGen();
				

			}

			
			catch(Exception)
			{

			}

			AutoInvalidate = oldAutoInvalidate;

			ReconcileDataAndRecalc();

		}

		protected void SerializeToTemplate(XmlTextWriter writer, TemplateFlags flags, string elementName)

		{

			// Writes a fixed sequence of child elements, and SerializeFromTemplate reads them back
			// in exactly this order; adding, removing or reordering an element here needs the same
			// change there.
			try

			{

				writer.WriteStartElement(elementName);


				// start - package in element for template consistency
	
				writer.WriteElementString("chartType", ChartType.ToString());

				writer.WriteElementString("width", Size.Width.ToString());

				writer.WriteElementString("height", Size.Height.ToString());

				writer.WriteElementString("imageMapUrl", ImageMapUrl);

				writer.WriteElementString("tooltipText", TooltipText);


				Background.SerializeToTemplate(writer, flags, "chartBackground");

				Border.SerializeToTemplate(writer, flags, "chartBorder");

				// !! make sure series drawing list is read in BEFORE axis in template read

				SeriesDrawingList.SerializeToTemplate(writer, flags, "seriesDrawingList");

				Grid.SerializeToTemplate(writer, flags, "grid");

				ChartTitle.SerializeToTemplate(writer, flags, "chartTitle");

				Legend.SerializeToTemplate(writer, flags, "legend");

				AnnotationList.SerializeToTemplate(writer, flags, "annotationList");
				
		
				//end - packaging in element for template consistency

				writer.WriteEndElement();
				
			}

			catch (Exception)
			{

			}

		}


		protected void SerializeFromTemplate(XmlTextReader reader, TemplateFlags flags, string elementName)

		{

			// Reads element by element in strict order with ReadElementString, so a missing or
			// out-of-order element throws. The catch ends the read there, and values already read
			// stay applied.
			try

			{

				// After the start element, chartType is parsed case-insensitively and stored
				// straight into propChartType, bypassing ChartTypeChanged.
				reader.ReadStartElement(elementName);


				// start - unpackage element for read in

				propChartType = (ChartType)Enum.Parse(typeof(ChartType), reader.ReadElementString("chartType"), true);

				
				int width = Convert.ToInt32(reader.ReadElementString("width"));

				int height = Convert.ToInt32(reader.ReadElementString("height"));

				// Goes through the Size setter, so values under 100 are raised to 100 and anchored
				// objects may move if reconciliation is enabled.
				Size = new Size(width, height);

				ImageMapUrl = reader.ReadElementString("imageMapUrl");

				TooltipText = reader.ReadElementString("tooltipText");


				Background.SerializeFromTemplate(reader, flags, "chartBackground");

				Border.SerializeFromTemplate(reader, flags, "chartBorder");

				// !! make sure series drawing list is read in BEFORE axis in template read
 
				SeriesDrawingList.SerializeFromTemplate(reader, flags, "seriesDrawingList");

				Grid.SerializeFromTemplate(reader, flags, "grid");

				ChartTitle.SerializeFromTemplate(reader, flags, "chartTitle");

				Legend.SerializeFromTemplate(reader, flags, "legend");

				AnnotationList.SerializeFromTemplate(reader, flags, "annotationList");
				

				// end - unpackage element for read in

				reader.ReadEndElement();

			}

			catch (Exception)

			{

			}
					
		}


		public void ReadProperties(XmlNode node, TemplateFlags flags)

		{

			// Unlike the template reader, every element here is optional and looked up by name:
			// anything absent in the node leaves the current value unchanged.
			try

			{

				// The annotation count before reading is kept so the annotation layout can be told
				// how many annotations existed before this read; the count becomes 0 when
				// ClearAnnotations empties the list.
				int numAnnotation = AnnotationList.Count;

				//
				// chart type

				//

				if (flags.IgnoreChartType == false && XmlHelper.DoesElementExist(node, "chartType"))

				{

					propChartType = (ChartType)Enum.Parse(typeof(ChartType), XmlHelper.ReadElementString(node, "chartType"), true);

				}


				chartTypeHelper = null;

				// The helper is recreated even when the file has no chartType, so the helper
				// always matches propChartType after a read.
				chartTypeHelper = ChartTypeBase.CreateChartType(propChartType);


				//

				// activate axis prior to read in if requested

				//

				if (flags.ReconcileAxisBeforeReadingProperties)

				{

					// With this flag the axes are activated for the chart type before the grid
					// settings are read, so axis properties in the file land on axes that are
					// already active; otherwise activation happens after reading.
					chartTypeHelper.ActivateAxis(SeriesDrawingList, Grid);

				}


				//

				// chart size

				//

				if (!flags.IgnoreChartSize)
				{
                    
					// A file with only width keeps the current height, and the other way round.
					int newWidth = Size.Width;

					int newHeight = Size.Height;

					if (XmlHelper.DoesElementExist(node, "width"))
					{

						newWidth = XmlHelper.ReadElementInt(node, "width");

					}

				    if (XmlHelper.DoesElementExist(node, "height"))
				    {

				        newHeight = XmlHelper.ReadElementInt(node, "height");

					}


					// With reconcileRecalcEnabled off, the Size setter skips
					// ProcessAnchoredObject, so positions read later from the file are not shifted
					// by the size change.
					bool recalcHold = reconcileRecalcEnabled;

					reconcileRecalcEnabled = false;

					Size = new Size(newWidth, newHeight);

					reconcileRecalcEnabled = recalcHold;

				}


				//

				// chart element

				//

				if (!flags.IgnoreChartProperties)
				{
					

					if (XmlHelper.DoesElementExist(node, "imageMapUrl"))

					{

						ImageMapUrl = XmlHelper.ReadElementString(node, "imageMapUrl");

					}

					if (XmlHelper.DoesElementExist(node, "tooltipText"))
					{

						TooltipText = XmlHelper.ReadElementString(node, "tooltipText");

					}

					if (XmlHelper.DoesElementExist(node, "autoSizeText"))
					{

						// The AutoSizeText setter pushes the value to the title and current
						// annotations; the title and annotation settings read further down can
						// override it.
						AutoSizeText = XmlHelper.ReadElementBoolean(node, "autoSizeText");

					}

					if (XmlHelper.DoesElementExist(node, "enableWebHotSpots"))

					{

						EnableWebHotSpots = XmlHelper.ReadElementBoolean(node, "enableWebHotSpots");
						
					}

					if (XmlHelper.DoesElementExist(node, "imageMapExtraString"))
					{

						ImageMapExtraString = XmlHelper.ReadElementString(node, "imageMapExtraString");

					}

					

					if (XmlHelper.DoesElementExist(node, "chartBackground"))
					{

						Background.ReadProperties(XmlHelper.GetChildNode(node, "chartBackground"), flags);

					}

					if (XmlHelper.DoesElementExist(node, "chartBorder"))
					{

						Border.ReadProperties(XmlHelper.GetChildNode(node, "chartBorder"), flags);

					}

					if (XmlHelper.DoesElementExist(node, "chartEventsToEnable"))
					{

						ChartEventsToEnable.ReadProperties(XmlHelper.GetChildNode(node, "chartEventsToEnable"), flags);

					}


				}


				//

				// title

				//

				if (XmlHelper.DoesElementExist(node, "chartTitle"))

				{

					ChartTitle.ReadProperties(XmlHelper.GetChildNode(node, "chartTitle"), flags);

				}


				//

				// legend

				//

				if (XmlHelper.DoesElementExist(node, "legend"))

				{

					Legend.ReadProperties(XmlHelper.GetChildNode(node, "legend"), flags);

				}


				//

				// grid

				//

				if (XmlHelper.DoesElementExist(node, "grid"))

				{

					Grid.ReadProperties(XmlHelper.GetChildNode(node, "grid"), flags);

				}
				
				// 
				// annotations
				//
				if(flags.ClearAnnotations)
				{
					// After a clear, numAnnotation is 0, so the annotation layout later treats
					// every annotation as newly read.
					AnnotationList.Clear();
					numAnnotation=0;
				}
				if (XmlHelper.DoesElementExist(node, "annotationList"))

				{

					AnnotationList.ReadProperties(XmlHelper.GetChildNode(node, "annotationList"), flags);

				}


				//

				// series defaults
				//
				if (XmlHelper.DoesElementExist(node, "seriesDefaults"))

				{

					SeriesDefaults.ReadProperties(XmlHelper.GetChildNode(node, "seriesDefaults"), flags);

				}

				//

				// series drawings
				// 

				if (XmlHelper.DoesElementExist(node, "seriesDrawingList"))
				{

					// Series drawings are read after the series defaults, so settings stored per
					// series override the defaults just read.
					SeriesDrawingList.ReadProperties(XmlHelper.GetChildNode(node, "seriesDrawingList"), flags);

				}


				//

				// helper

				//

				chartTypeHelper.SetSupportData(SeriesDrawingList, Grid);

				if (!flags.ReconcileAxisBeforeReadingProperties)

				{

					// This is the late activation used when the axes were not activated before
					// reading.
					chartTypeHelper.ActivateAxis(SeriesDrawingList, Grid);

				}

				foreach (SeriesDrawing sd in SeriesDrawingList)

				{

					sd.SetChartTypeHelper(chartTypeHelper);

				}

				// for programmatically generated bitmaps which use 
				// a new Chart() to generate bitmap inline - they do not
				// code in the type helper set and so we need to 
				// insure the data for the chart is reconciled for correct
				// drawing

				ReconcileDataAndRecalcForCodeGen();


				//
				// quick layout
				//
				if(!flags.IgnoreQuickLayout)
				{
					// Layout data is stored as fractions of the chart size; for a 600x400 chart a
					// GridX of 0.03 becomes x = 18. With reconcileRecalcEnabled off, the
					// RecalcLayout inside QuickLayout returns without work.
					bool inlineReconcileRecalc = reconcileRecalcEnabled;
					reconcileRecalcEnabled = false;

					if(XmlHelper.DoesElementExist(node, "quicklayoutdata"))
					{
						QuickLayoutData qld = new QuickLayoutData();
						qld.ReadProperties(XmlHelper.GetChildNode(node, "quicklayoutdata"));
						QuickLayout(qld);
					}					
					reconcileRecalcEnabled = inlineReconcileRecalc;
				}
				
				//
				// annotation layout
				//
				if(!flags.IgnoreAnnotationLayout)
				{
					bool inlineReconcileRecalc = reconcileRecalcEnabled;
					reconcileRecalcEnabled = false;

					if(XmlHelper.DoesElementExist(node, "annotationlayoutdata"))
					{
						LayoutData ld = new LayoutData();
						ld.ReadProperties(XmlHelper.GetChildNode(node, "annotationlayoutdata"));
						// The count passed is the number of annotations before this read, 0 after
						// a clear; for example 2 existing annotations plus 3 read from the file
						// pass 2.
						AnnotationLayout(ld, numAnnotation);
					}
					reconcileRecalcEnabled = inlineReconcileRecalc;
				}

			}

			catch (Exception)

			{

			}

		}


		public void ReadChartProperties(string filename, TemplateFlags flags)

		{

			// Opened read-only with shared read access; a missing file throws
			// FileNotFoundException to the caller, since only the stream overload catches errors.
			FileStream fs = new FileStream(filename, System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.Read);
			ReadChartProperties(fs, flags);
			fs.Close();

		}


		public void ReadChartProperties(System.IO.Stream stream, TemplateFlags flags)
		{
			// A null or unreadable stream returns before anything changes and without raising the
			// read-template event.
			if (stream == null || stream.CanRead == false)
			{
				return;
			}
			if (flags == null)
			{
				flags = new TemplateFlags();
			}

			bool oldAutoInvalidate = AutoInvalidate;

			AutoInvalidate = false;

			try

			{


				// move position back to beginning to insure doc load can read in correctly

				if (stream.Position != 0)

				{

					stream.Position = 0;

				}


				XmlDocument doc = new XmlDocument();
				XmlTextReader reader = new XmlTextReader(stream);
				reader.XmlResolver = null;
				// The whole document is loaded first, so ReadProperties can look up elements by
				// name in any order.
				doc.Load(reader);

				XmlElement root = doc.DocumentElement;

				XmlNode chartNode = root;

				// The chart element may be the root or nested; GetElementsByTagName returns
				// elements in document order, so the first chart element found is used.
				if (root.Name != "chart")

				{

					XmlNodeList nodeList = root.GetElementsByTagName("chart");

					if (nodeList.Count == 0)
					{
						if (reader != null)
						{
							reader.Close();
						}
						// With no chart element anywhere, the method returns here without reading
						// properties or raising the read-template event.
						return;

					}

					chartNode = nodeList[0];

				}

				// ReadProperties catches its own exceptions, so a bad value inside the chart
				// element stops only the rest of that read.
				ReadProperties(chartNode, flags);

				doc = null;	// recycle
				if (reader != null)
				{
					reader.Close();
				}

			}

			catch(Exception)

			{

				// just skip if there is an issue with bad strings or such

			}

			// now reset invalidate redraw event firing

			AutoInvalidate = oldAutoInvalidate;


			// this has to be done after all setting are in place
			// for correct sizing and such


			ReconcileDataAndRecalc();


			// this is used by the property sheet designer to manualy redraw
			// the property change

			FireChartReadTemplateEvent();

		}


		public static TemplateFlags GetAllChartPropertyFlags()

		{

			// Only the flags listed here are cleared; IgnoreChartType, IgnoreChartSize,
			// IgnoreChartProperties and ClearAnnotations keep whatever a new TemplateFlags
			// defaults to.
			TemplateFlags flags = new TemplateFlags();


			// now don't ignore anything

			flags.IgnoreDefaults = false;

			flags.IgnoreCage = false;


			// don't ignore any axis setup


			flags.IgnoreXPrimeAxis = false;

			flags.IgnoreYPrimeAxis = false;

			flags.Ignore3DXAxis = false;

			flags.Ignore3DYAxis = false;

			flags.Ignore3DZAxis = false;

			flags.IgnorePieAxis = false;

			flags.IgnoreAngularAxis = false;

			flags.IgnoreRadialAxis = false;

			flags.IgnoreFunnelAxis = false;

			flags.IgnoreRadarAxis = false;

			flags.IgnoreTrends = false;

			flags.IgnoreQuickLayout = false;

			flags.IgnoreAnnotationLayout = false;


			return flags;

		}


		public void ReadAllChartProperties(string filename)

		{

			ReadChartProperties(filename, GetAllChartPropertyFlags());

		}


		public void ReadAllChartProperties(System.IO.Stream stream)

		{

			ReadChartProperties(stream, GetAllChartPropertyFlags());

		}


		public XmlElement WriteProperties(XmlDocument doc, TemplateFlags flags, string nodeName)

		{

			// Builds a chart element whose children mirror what ReadProperties looks for; each
			// child writer may return null, and null children are skipped.
			XmlElement root = doc.CreateElement(nodeName);

			try

			{

				XmlNode node;


				//

				// chart element

				//

				if (!flags.IgnoreChartProperties)
				{

					// IgnoreDefaultValue decides, per property name and flags, whether a value can
					// be left out; a value that is left out is kept unchanged when the file is
					// read back.
					if (!XmlHelper.IgnoreDefaultValue(flags, this, "AutoSizeText"))

					{

						XmlHelper.WriteElementString(doc, root, "autoSizeText", AutoSizeText.ToString());

					}

					if (!XmlHelper.IgnoreDefaultValue(flags, this, "EnableWebHotSpots"))
					{

						XmlHelper.WriteElementString(doc, root, "enableWebHotSpots", EnableWebHotSpots.ToString());

					}
					

					if (!XmlHelper.IgnoreDefaultValue(flags, this, "ImageMapExtraString"))
					{

						XmlHelper.WriteElementString(doc, root, "imageMapExtraString", ImageMapExtraString);

					}					

					if (!XmlHelper.IgnoreDefaultValue(flags, this, "ImageMapUrl"))
					{

						XmlHelper.WriteElementString(doc, root, "imageMapUrl", ImageMapUrl);

					}

					if (!XmlHelper.IgnoreDefaultValue(flags, this, "TooltipText"))

					{

						XmlHelper.WriteElementString(doc, root, "tooltipText", TooltipText);

					}


					node = Background.WriteProperties(doc, flags, "chartBackground");

					if (node != null)

					{

						root.AppendChild(node);

					}


					node = Border.WriteProperties(doc, flags, "chartBorder");

					if (node != null)

					{

						root.AppendChild(node);

					}

					node = ChartEventsToEnable.WriteProperties(doc, flags, "chartEventsToEnable");

					if (node != null)

					{

						root.AppendChild(node);

					}

				}


				//

				// chart type

				//

				if (!flags.IgnoreChartType && !XmlHelper.IgnoreDefaultValue(flags, this, "ChartType"))

				{

					XmlHelper.WriteElementString(doc, root, "chartType", ChartType.ToString());

				}


				//

				// chart size

				//

				if (!flags.IgnoreChartSize)
				{

					// Width and height are written whenever size is not ignored, without the
					// default-value check used for the other chart properties.
					XmlHelper.WriteElementString(doc, root, "width", Size.Width.ToString());

					XmlHelper.WriteElementString(doc, root, "height", Size.Height.ToString());

				}


				//

				// title

				//

				node = ChartTitle.WriteProperties(doc, flags, "chartTitle");

				if (node != null)
				{

					root.AppendChild(node);

				}


				//

				// legend

				//

				node = Legend.WriteProperties(doc, flags, "legend");

				if (node != null)

				{

					root.AppendChild(node);

				}


				//

				// grid

				//

				node = Grid.WriteProperties(doc, flags, "grid");

				if (node != null)
				{

					root.AppendChild(node);

				}

				//
				//Series Drawings - consume first to consume labels prior to axis
				
				node = SeriesDrawingList.WriteProperties(doc, flags, "seriesDrawingList");

				if (node != null)
				{

					root.AppendChild(node);

				}

				//
				// Annotations
				//

				node = AnnotationList.WriteProperties(doc, flags, "annotationList");

				if (node != null)
				{

					root.AppendChild(node);

				}


				//

				// series defaults

				//

				node = SeriesDefaults.WriteProperties(doc, flags, "seriesDefaults");

				if (node != null)

				{

					root.AppendChild(node);

				}


				//quick layout
				if(!flags.IgnoreQuickLayout)
				{
					// Stores the grid, legend and title placement as fractions of the current
					// chart size, so reading it into a chart of another size scales the layout.
					QuickLayoutData qld = GenerateQuickLayout();

					node = qld.WriteProperties(doc, "quicklayoutdata");

					if (node != null)

					{
						root.AppendChild(node);

					}

				}

				//
				// annotation layout
				if(!flags.IgnoreAnnotationLayout)
				{

					// Annotation positions are stored relative to the current chart size through
					// GenerateAnnotationLayoutData.
					LayoutData ld = GenerateAnnotationLayoutData();

					node = ld.WriteProperties(doc, "annotationlayoutdata");

					if (node != null)
					{
						root.AppendChild(node);
					}

				}
			
			

				

			}

			catch (Exception)

			{

			}


			// An element with no children becomes null, and WriteChartProperties then writes
			// nothing.
			if (!root.HasChildNodes)

			{

				root = null;

			}

			return root;

		}


		public void WriteChartProperties(string filename, TemplateFlags flags)

		{

			// FileMode.Create truncates an existing file, so when WriteProperties returns null the
			// file is left empty.
			FileStream fs = new FileStream(filename, System.IO.FileMode.Create);
			WriteChartProperties(fs, flags);
			fs.Close();

		}


		public void WriteChartProperties(System.IO.Stream stream, TemplateFlags flags)

		{

			// A null flags object is replaced by a default TemplateFlags rather than rejected.
			if (flags == null)

			{

				flags = new TemplateFlags();

			}

			try
			{

				XmlDocument doc = new XmlDocument();

				XmlElement root = WriteProperties(doc, flags, "chart");

				if (root != null)
				{

					doc.AppendChild(root);

					// Closing an XmlTextWriter also closes the stream it wraps, so the caller's
					// stream cannot be used after this returns.
					XmlTextWriter writer = new XmlTextWriter(stream, null);

					writer.Formatting = Formatting.Indented;

					writer.WriteStartDocument();

					writer.WriteComment("SolvoTro Chart Properties");

					doc.WriteTo(writer);

					writer.WriteEndDocument();

					writer.Flush();

					writer.Close();

				}

			}

			catch (Exception)
			{

			}

		}


		public void WriteAllChartProperties(string filename)

		{

			WriteChartProperties(filename, GetAllChartPropertyFlags());

		}


		public void WriteAllChartProperties(System.IO.Stream stream)

		{

			WriteChartProperties(stream, GetAllChartPropertyFlags());

		}


		// this is done as a string versus using the render engine so it 
		// can be returned to the ASP page

		public string WriteImageMapString()

		{

			// Uses the fixed map name ChartImageMap; the HTML img tag must refer to the same name.
			return WriteImageMapString("ChartImageMap");

		}


		public string WriteImageMapString(string ImageMapName)

		{

			try

			{

				// Renders into an in-memory string; any exception, such as a null map name, gives
				// an empty string.
				StringWriter sr = new StringWriter();

				HtmlTextWriter output = new HtmlTextWriter(sr);

				RenderImageMap(output, ImageMapName);

				sr.Close();

				return sr.ToString();

			}

			catch (Exception)

			{

				return "";

			}

		}


		// create an output stream for web element image map code

		public void RenderImageMap(HtmlTextWriter output, string ImageMapName)

		{

			// With hot spots disabled, nothing at all is written, not even an empty MAP element.
			if (!propEnableWebHotSpots)

			{

				return;

			}


			// Output shape for a 600x400 chart: a MAP start tag, the element areas, then an AREA
			// SHAPE=RECT COORDS="0,0 600,400" with optional HREF and ALT, then the closing MAP
			// tag.
			output.Write(output.NewLine);

			output.Write('<');

			output.Write("MAP NAME=");

			output.Write('"');

			// An empty name falls back to chartmap; a null name throws on Length.
			if (ImageMapName.Length > 0)

			{

				output.Write(ImageMapName.ToString());

			}


			else

			{

				output.Write("chartmap");

			}


			output.Write('"');

			output.Write('>');


			// Element areas come before the whole-chart rectangle; in HTML image maps the first
			// matching area wins, so clicks on annotations, title, legend or grid reach their own
			// areas before the chart-wide one.
			AnnotationList.WriteImageMapInfo(output);

			ChartTitle.WriteImageMapInfo(output);

			Legend.WriteImageMapInfo(output);

			Grid.WriteImageMapInfo(output);


			output.Write(output.NewLine);


			// push into two items for formatting
			Point topLeftPoint = new Point(0, 0);
			// The chart-wide area covers the whole image from (0,0) to the chart's width and
			// height.
			Point bottomRightPoint = new Point(Size.Width, Size.Height);

			StringBuilder sb = new StringBuilder();
			sb.AppendFormat("{0},{1} {2},{3}", topLeftPoint.X, topLeftPoint.Y, bottomRightPoint.X, bottomRightPoint.Y); 
			output.Write('<');

			output.Write("AREA SHAPE=");

			output.Write("RECT");

			output.Write(' ');

			output.Write("COORDS=");

			output.Write('"');

			output.Write(sb.ToString());

			output.Write('"');

			output.Write(' ');


			// HREF is written only for a non-empty URL, so the chart-wide area can carry just a
			// tooltip.
			if (ImageMapUrl != null && ImageMapUrl.Length > 0)
			{

				output.Write("HREF=");

				output.Write('"');

				output.Write(ImageMapUrl);

				output.Write('"');

				output.Write(' ');

			}


			output.Write("ALT=");

			output.Write('"');

			output.Write(TooltipText);

			output.Write('"');

			// The extra string follows the closing quote of ALT with no space added, so it needs
			// its own leading space to form a separate attribute.
			output.Write(ImageMapExtraString);

			output.Write('>');


			output.Write(output.NewLine);


			output.Write("</");

			output.Write("MAP");

			output.Write('>');

			output.Write(output.NewLine);

		}

		// Create functions - called via constructor
		//

		private void CreateTitle()

		{

			// The Create methods reuse an existing element or create a default one, then subscribe
			// this chart's change handler, and for visual objects the couple-to handler too.
			if (propTitle == null)

			{

				propTitle = new Title();

			}

			propTitle.PropertyChangedEvent += new PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);

			propTitle.CoupleToEvent += new VisualObject.CoupleToEventHandler(CoupleToHandler);

		}


		private void CreateLegend()

		{

			if (propLegend == null)

			{

				propLegend = new Legend();

			}

			propLegend.PropertyChangedEvent += new PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);

			propLegend.CoupleToEvent += new VisualObject.CoupleToEventHandler(CoupleToHandler);
		}


		private void CreateGrid()

		{

			if (propGrid == null)

			{

				propGrid = new Grid();

			}

			propGrid.PropertyChangedEvent += new PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);

			propGrid.CoupleToEvent += new VisualObject.CoupleToEventHandler(CoupleToHandler);

			// The grid gets a back-reference to this chart in addition to the handlers.
			propGrid.SetChartBackPointer(this);

		}


		private void CreateBackground()

		{

			if (propBackground == null)

			{

				propBackground = new Background();

			}

			propBackground.PropertyChangedEvent += new PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);

		}


		private void CreateBorder()

		{

			if (propBorder == null)

			{

				propBorder = new Border();

			}

			propBorder.PropertyChangedEvent += new PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);
		
		}


		// Control Layout and Render
		//
		// sets everything up in floating place-holders

		public void BestFitControlsInChart(Size s)

		{

			// Places title, legend and grid at fixed proportions of the given size. For 600x400:
			// title at (200, 12) sized 200x40, legend at (462, 100) sized 120x212, grid at (18,
			// 60) sized 420x320. Integer division truncates each value.
			Size = s;


			ChartTitle.Location = new Point(Size.Width / 2 - Size.Width / 6, Size.Height * 3 / 100);

			ChartTitle.Size = new Size(Size.Width / 3, Size.Height / 10);

			Legend.Location = new Point(Size.Width * 77 / 100, Size.Height * 25 / 100);

			Legend.Size = new Size(Size.Width / 5, Size.Height * 53 / 100);

			Grid.Location = new Point(Size.Width * 3 / 100, Size.Height * 15 / 100);

			Grid.Size = new Size(Size.Width * 7 / 10, Size.Height * 80 / 100);

			RecalcLayout();

		}


		// this is invoked when the overall chart size is manipulated to resize
		// embedded objects
		//
		// feature: disableAnchoring disables anchor checking for when the chart object size changes
		// used for PropSizeTab to force full redraw


		private void ProcessAnchoredObject(Size oldSize, Size newSize)

		{

			// During BeginInit/EndInit, or with anchoring disabled, a chart size change leaves
			// every child object's location and size untouched and skips the relayout.
			if (!reconcileRecalcEnabled || disableAnchoring == true)

			{

				return;

			}


			// Each object adjusts itself from the old and new chart sizes according to its own
			// anchor setting; annotations are processed after title, legend and grid.
			ChartTitle.ProcessAnchor(oldSize, newSize);

			Legend.ProcessAnchor(oldSize, newSize);

			Grid.ProcessAnchor(oldSize, newSize);
			
			
			foreach(Annotation annot in propAnnotationList)
			{
				annot.ProcessAnchor(oldSize,newSize);
			}

			RecalcLayout();

		}

		
		public void ResizeAndRepositionChartObjects(Size oldSize, Size newSize)
		{
			// Unlike ProcessAnchoredObject, this does not check reconcileRecalcEnabled and scales
			// every object in proportion to the size change, not by its anchor.
			ChartTitle.ResizeAndRepositionProportionally(oldSize,newSize);
			Legend.ResizeAndRepositionProportionally(oldSize,newSize);
			Grid.ResizeAndRepositionProportionally(oldSize,newSize);

			foreach (Annotation annot in propAnnotationList)
			{
				annot.ResizeAndRepositionProportionally(oldSize,newSize);
			}

			RecalcLayout();
		}

		public virtual void PropertyChangedHandler(object sender, PropertyEventArgs e)

		{

			// Child notifications are dropped while AutoInvalidate is off unless the event forces
			// invalidation, which is how batch updates avoid repaint storms.
			if (AutoInvalidate == false && e.alwaysForceInvalidate == false)
			{

				return;

			}


			// A relayout request wins over the other flags: RecalcLayout raises its own full-chart
			// change event, so nothing more is raised here.
			if (e.RecalcLayout)

			{

				RecalcLayout();
				return; 

			}


			// issue a full invalidate

			if (e.Invalidate)

			{

				// An all-zero rectangle means the whole chart; any other rectangle limits the
				// repaint to that area.
				if (e.InvalidateRect.X == 0 && e.InvalidateRect.Y == 0 && e.InvalidateRect.Width == 0 && e.InvalidateRect.Height == 0)

				{

					FireChartChangedEvent(new Rectangle(0, 0, Size.Width, Size.Height));

				}


				else

				{

					FireChartChangedEvent(e.InvalidateRect);

				}


				return; 

			}


			// Reached only when neither relayout nor Invalidate was requested.
			if (e.InvalidateChart)

			{

				FireChartChangedEvent(new Rectangle(0, 0, Size.Width, Size.Height));

			}


		}


		public int GetSeriesCount()
		{

			return SeriesDrawingList.Count;

		}


		public int AddSeries(Series series)
		{
			
			SeriesDrawing sd;

			// Wraps the series in a new SeriesDrawing and adds it through the shared path that
			// attaches the helper and applies defaults.
			sd = new SeriesDrawing(series);

			return AddSeriesDrawingIntoList(sd);

		}

		public bool ReplaceSeries(int index, Series series)
		{
			bool ExistingSeriesFound = false;

			// An index past the end or a null series returns false and changes nothing.
			if (index < SeriesDrawingList.Count && series != null)
			{
				SeriesDrawing sd;

				sd = SeriesDrawingList.GetSeriesDrawing(index);

				if (sd != null)
				{
					sd.ReplaceSeries(series);
					// The new series is reconciled against the current chart type using its
					// existing list index.
					sd.IsReconciled = chartTypeHelper.ReconcileSeriesDataWithCheck(sd, index);
					ExistingSeriesFound=true; 
				}
			}

			return ExistingSeriesFound;
		}

		internal int AddSeries()

		{

			// Creates a drawing with no series passed in; a null or empty name keeps the drawing's
			// default name.
			return AddSeries(string.Empty);

		}


		internal int AddSeries(string seriesName)
		{

			SeriesDrawing sd;

			sd = new SeriesDrawing();

			if (seriesName != null && seriesName != string.Empty)
			{

				sd.SeriesName = seriesName;

			}

			return AddSeriesDrawingIntoList(sd);

		}


		public int AddSeriesRandom()
		{

			// Same as AddSeries with no series data.
			return AddSeries();

		}


		public int AddSeriesRandom(string seriesName)

		{

			return AddSeries(seriesName);

		}
		private int AddSeriesDrawingIntoList(SeriesDrawing seriesDrawing)
		{
			int i;
			// The list index returned by Add is the index used for reconciliation and for the
			// defaults, and it is the return value.
			i = SeriesDrawingList.Add(seriesDrawing);
			// The helper has to be attached before the reconciliation calls that follow.
			seriesDrawing.SetChartTypeHelper(chartTypeHelper);
			seriesDrawing.IsReconciled = chartTypeHelper.ReconcileSeriesDataWithCheck(seriesDrawing, i);
			// Chart-type drawing properties are applied only when the series data could be
			// reconciled with the chart type.
			if (seriesDrawing.IsReconciled)
			{
				chartTypeHelper.ReconcileSeriesDrawingProperties(seriesDrawing);
			}

			// Defaults are applied whether or not reconciliation succeeded, keyed by list index
			// and chart type.
			SeriesDefaults.SetDefaultSeriesDrawingProperties(seriesDrawing, i, ChartType);
			return i;


		}

		public void ApplySeriesDefaultsToAllSeries()
		{

			// Reapplies defaults by current position, so after series are removed, the later ones
			// get the defaults for their new indices.
			for (int index = 0; index < SeriesDrawingList.Count; ++index)

			{

				SeriesDrawing sd = SeriesDrawingList.GetSeriesDrawing(index);

				SeriesDefaults.SetDefaultSeriesDrawingProperties(sd, index, ChartType);

			}

		}

		public void RemoveAllSeries()

		{

			// Removes every drawing; no relayout is triggered here.
			SeriesDrawingList.RemoveRange(0, SeriesDrawingList.Count);

		}


		public SeriesDrawing GetSeriesDrawing(int index)

		{

			// Out-of-range indices, negative ones included, give null instead of throwing.
			if (index >= 0 && index < SeriesDrawingList.Count)

			{

				return (SeriesDrawing)(SeriesDrawingList[index]);

			}

			return null;

		}


		public Annotation GetAnnotation(int index)

		{

			if (index >= 0 && index < AnnotationList.Count)
				{

				return (Annotation)(AnnotationList[index]);

				}

			return null;

		}


		internal AxisX GetXAxis()
		{

			// These casts throw InvalidCastException if the grid returns an axis of another type;
			// a null axis stays null.
			return (AxisX)(Grid.GetAxis(AxisTypes.X));

		}


		internal AxisY GetYAxis()

		{

			return (AxisY)Grid.GetAxis(AxisTypes.Y);

		}

		internal AxisXPrime GetXPrimeAxis()

		{

			return (AxisXPrime)Grid.GetAxis(AxisTypes.XPrime);

		}


		internal AxisYPrime GetYPrimeAxis()

		{

			return (AxisYPrime)Grid.GetAxis(AxisTypes.YPrime);

		}


		internal AxisRadial GetRadialAxis()

		{

			return (AxisRadial)Grid.GetAxis(AxisTypes.Radius);

		}


		internal AxisAngular GetAngularAxis()

		{

			return (AxisAngular)Grid.GetAxis(AxisTypes.Angle);

		}

		internal AxisPie GetPieAxis()

		{

			return (AxisPie)Grid.GetAxis(AxisTypes.Pie);

		}

		
		// 

		internal void ChartTypeChanged()

		{

			try

			{

				// While the helper is replaced, AutoInvalidate is off so the reconciliation below
				// does not raise a repaint for every element change.
				bool oldAutoInvalidate = AutoInvalidate;

				AutoInvalidate = false;

				chartTypeHelper = null;

				chartTypeHelper = ChartTypeBase.CreateChartType(propChartType);

                
				// Order matters: the helper gets the series and grid first, then activates the
				// axes for the type, then every series is given the helper before reconciliation
				// uses it.
				chartTypeHelper.SetSupportData(SeriesDrawingList, Grid);

				chartTypeHelper.ActivateAxis(SeriesDrawingList, Grid);

				foreach (SeriesDrawing sd in SeriesDrawingList)

				{

					sd.SetChartTypeHelper(chartTypeHelper);

				}

				// This is gated by reconcileRecalcEnabled, so during BeginInit/EndInit the type
				// changes but the data is not reconciled until later.
				ReconcileAndRecalcAll();
			

				AutoInvalidate = oldAutoInvalidate;

			}

			catch(Exception)
			{

			}

		}


		public void BeginInit()

		{

			// Between BeginInit and EndInit, layout, reconciliation, anchoring and the couple-to
			// and series-default handlers do nothing, and palette changes in SeriesDefaults are
			// held back. EndInit does not start a relayout itself.
			reconcileRecalcEnabled = false;
			SeriesDefaults.paletteChangeEnabled = false; 
		}


		public void EndInit()

		{

			reconcileRecalcEnabled = true;
			SeriesDefaults.paletteChangeEnabled = true; 
		}


		// Reconcilation and recalcualation

		//

		// for now just setup coupling annotations - only control left

		private void CoupleToHandler(object sender, CoupleToEventArgs e)
		{

			// Skipped during BeginInit/EndInit so coupled annotations do not move while the chart
			// is still being built.
			if (reconcileRecalcEnabled == false)

			{

				return;

			}


			bool onChange = false;

			// Every annotation is given the event, with no early exit, so each coupled annotation
			// can follow its object; a single full repaint is raised if any of them changed.
			foreach (Annotation annot in AnnotationList)

			{

				if (annot.HandleCoupleToChange(e) == true)

				{

					onChange = true;

				}

			}


			if (onChange)

			{

				FireChartChangedEvent(new Rectangle(0, 0, Size.Width, Size.Height));

			}

		}


		private void SeriesDefaultChangedHandler(object sender, SeriesDefaultChangedEventArgs e)

		{

			// Applies only the changed default item to each series by its list index; skipped
			// during BeginInit/EndInit.
			if (reconcileRecalcEnabled == false)

			{

				return;

			}


			int numCurrent = 0;

			foreach (SeriesDrawing sd in SeriesDrawingList)

			{

				SeriesDefaults.SetDefaultSeriesDrawingProperties(sd, numCurrent, ChartType, e.SeriesDefaultItem);
																													   				
				numCurrent++;


			}

		}

		//

		// This function should get called anytime the number of series changes in order

		// to guarantee that things look reasonable
		// Method:  1) Reconcile chart element data to fit chart type. 
		//			2) Reconcile axis to chart type
		//			3) reReconcile all chart elements with new data to chart type
		//			4) redraw

		public void ReconcileAndRecalcAll()

		{

			// Unlike ReconcileDataAndRecalc, this runs the full reconciliation of the series list
			// against the chart type before activating optional axes.
			if (reconcileRecalcEnabled == false)

			{

				return;

			}

			try

			{

				bool oldAutoInvalidate = AutoInvalidate;

				AutoInvalidate = false;


				ReconcileAllDataForActiveChartType();


				// for pie charts all series after the first are drawn as lines

				if (ChartType.Pie2D == chartTypeHelper.GetChartType() ||
					ChartType.Pie3D == chartTypeHelper.GetChartType())
				{
					// Starts at index 1, so with three series on a pie chart, series 1 and 2
					// become line markers and series 0 keeps its pie drawing.
					for (int ix = 1; ix < SeriesDrawingList.Count; ix++)
					{
						GetSeriesDrawing(ix).MarkerType = MarkerType.Line;
					}
				}

				RecalcLayout();


				AutoInvalidate = oldAutoInvalidate;


			}

			catch(Exception)

			{

			}

		}

		// recalcalute layout but do not 
		// recalcuate output


		public void ReconcileDataAndRecalc()
		{

			// A lighter pass than ReconcileAndRecalcAll: reconciles the data of all series and
			// activates optional axes, then relayouts.
			if (reconcileRecalcEnabled == false)
			{

				return;

			}

			try

			{

				bool oldAutoInvalidate = AutoInvalidate;

				AutoInvalidate = false;


				chartTypeHelper.ReconcileDataForAll(SeriesDrawingList);

				chartTypeHelper.ActivateOptionalAxis(SeriesDrawingList, Grid);


				RecalcLayout();


				AutoInvalidate = oldAutoInvalidate;

			}

			catch(Exception)

			{

			}

		}

		// public method - mostly for PropPage editor - to sync up MarkerConditions
		// after an XML load of properties

		public void ReconcileMarkerConditions()
		{

			try

			{

				// Not gated by reconcileRecalcEnabled, so it works during BeginInit/EndInit; it
				// raises a full-chart change event itself.
				bool oldAutoInvalidate = AutoInvalidate;

				AutoInvalidate = false;

				foreach (SeriesDrawing sd in SeriesDrawingList)
				{
					chartTypeHelper.ReconcileMarkerConditions(sd);
				}

				FireChartChangedEvent(new Rectangle(0, 0, Size.Width, Size.Height));

				AutoInvalidate = oldAutoInvalidate;

			}

				// never happens - left as a hook

			catch(Exception)

			{

			}

		}

		// public method - mostly for PropPage editor - to sync up LineConditions
		// after an XML load of properties

		public void ReconcileLineConditions()
		{

			try

			{

				// Same pattern as ReconcileMarkerConditions, for line conditions.
				bool oldAutoInvalidate = AutoInvalidate;

				AutoInvalidate = false;

				foreach (SeriesDrawing sd in SeriesDrawingList)
				{
					chartTypeHelper.ReconcileLineConditions(sd);
				}

				FireChartChangedEvent(new Rectangle(0, 0, Size.Width, Size.Height));

				AutoInvalidate = oldAutoInvalidate;

			}

				// never happens - left as a hook

			catch(Exception)

			{

			}

		}


		// this is for codegen - called by codeCreation when
		// programmatically generating a bitmap

		public void ReconcileDataAndRecalcForCodeGen()
		{

			try

			{

				// Temporarily forces reconcileRecalcEnabled on so ReconcileDataAndRecalc runs,
				// then puts back the caller's setting.
				bool defRecalc = reconcileRecalcEnabled;

				reconcileRecalcEnabled = true;

				foreach (SeriesDrawing sd in SeriesDrawingList)

				{

					sd.IsReconciled = true; // this is not good - but an override is needed since we do not run thru the propGridSeries properties inline where this is set

					sd.seriesDefaults = SeriesDefaults; // this is not good - but an override is needed since we do not run thru the properties inline and this does not get set 

				}


				ReconcileDataAndRecalc();


				reconcileRecalcEnabled = defRecalc;

			}

			catch (Exception)

			{

			}

		}


		protected void ReconcileAllDataForActiveChartType()

		{

			// Reconciles the whole series list against the active chart type before activating any
			// optional axes the data needs.
			chartTypeHelper.ReconcileSeriesDrawingList(SeriesDrawingList);

			chartTypeHelper.ActivateOptionalAxis(SeriesDrawingList, Grid);

		}



		// this function must be called each time any cageConfig
		// property is updated to insure
		// consistent layout of chart - this needs to check for
		// axis collision - dbl scale types

		public void RecalcLayout()
		{

			// Skipped entirely during BeginInit/EndInit, including the change event.
			if (reconcileRecalcEnabled == false)

			{

				return;

			}


			bool oldAutoInvalidate = AutoInvalidate;

		
			AutoInvalidate = false;


			// Order matters: axes are fitted to the data, then their coordinate system is
			// prepared, then grid drawing objects are generated from it, and the legend is matched
			// to the series last.
			Grid.ReconcileActiveAxisToData(SeriesDrawingList, chartTypeHelper);

			Grid.PrepareActiveAxisCoordinateSystem();

			Grid.GenerateGridDrawingObjects(SeriesDrawingList, chartTypeHelper);

			Legend.ReconcileLegend(SeriesDrawingList, chartTypeHelper);


			// Raised directly, so it fires even while AutoInvalidate is off.
			FireChartChangedEvent(new Rectangle(0, 0, Size.Width, Size.Height));

			AutoInvalidate = oldAutoInvalidate;
		
		}


		//

		// Paint calls

		// 

		public void Paint(PaintEventArgs e, bool drawSelection)

		{

			// Paint order: clip to the chart rectangle, background, border, pre-paint handlers,
			// grid, legend, title and annotations, selection frame, post-paint handlers, then the
			// caller's clip is put back.
			e.Graphics.SmoothingMode = propSmoothingMode;


			Region oldClip = e.Graphics.Clip;

			Rectangle r;

			r = new Rectangle(0, 0, Size.Width, Size.Height);

			e.Graphics.SetClip(r);


			PaintBackground(e);

			PaintBorder(e);


			Matrix saveMatrix = new Matrix();

			// Graphics.Transform returns a copy, so saving it here lets the transform be restored
			// after the pre-paint handlers, whatever transform they leave behind.
			saveMatrix = e.Graphics.Transform;


			if (OnPrePaintEvent != null)

			{

				OnPrePaintEvent(e);

			}


			e.Graphics.Transform = saveMatrix;


			PaintVisualChartObjects(e);


			//

			// Paint Selection Rect

			//

			if (true == IsVisualObjectSelected())

			{

				// Printing and palette rendering pass false, so selection frames never appear in
				// those outputs.
				if (true == drawSelection)

				{

					selectedObject.PaintSelectionGraphics(e);

				}

			}


			//

			// OnPaint event

			//

			if (OnPostPaintEvent != null)

			{

				OnPostPaintEvent(e);

			}


			// Replaces the clip with the one saved on entry so drawing after this call is not
			// limited to the chart area.
			e.Graphics.SetClip(oldClip, CombineMode.Replace);
		
		}

		// for save to file class - wraps an image exporter

		public void Export(Graphics g, string fileName, ImageFormat imageFormat)
		{
			// Every Export overload forwards to the ImageExporter created in ChartConstruction.
			imageExporter.Export(g, fileName, imageFormat);

		}

		public void Export(string fileName,
			ImageFormat imageFormat)
		{
			imageExporter.Export(fileName, imageFormat);

		}
	
		public void Export(string fileName)
		{
			imageExporter.Export(fileName);
		}

		public void Export(string fileName,GifColorPalette gifPalette)
		{
			imageExporter.Export(fileName, gifPalette);
		}

		public void Export(string fileName, System.Collections.ArrayList colorArray)
		{
			imageExporter.Export(fileName, colorArray);
		}

		public void Export(Graphics g, string fileName)
		{
			imageExporter.Export(g, fileName);
		}
	
		public void Export(Graphics g, string fileName, GifColorPalette gifPalette)
		{
			imageExporter.Export(g, fileName, gifPalette);
		}

		public void Export(Graphics g, System.IO.Stream s, ImageFormat imageFormat)
		{
			imageExporter.Export(g, s, imageFormat);
		}

		public void Export(Graphics g, System.IO.Stream s, ImageFormat imageFormat, GifColorPalette gifPalette)
		{
			imageExporter.Export(g, s, imageFormat, gifPalette);
		}

		public void Export(System.IO.Stream s, ImageFormat imageFormat, System.Collections.ArrayList colorArray)
		{
			imageExporter.Export(s, imageFormat, colorArray);
		}

		public void Export(System.IO.Stream s, ImageFormat imageFormat)
		{
			imageExporter.Export(s, imageFormat);
		}

		public void Export(System.IO.Stream s, ImageFormat imageFormat, GifColorPalette gifPalette)
		{
			imageExporter.Export(s, imageFormat, gifPalette);
		}


		public void ExportToClipboard(Graphics g)
		{
			imageExporter.ExportToClipboard(g);
		}
		
		public void ExportToClipboard()
		{
			imageExporter.ExportToClipboard();
		}

		public System.Collections.ArrayList GetOctreeQuantizedPalette()
		{

			// wrap in case underlying gif writer assembly not yet loaded
			System.Collections.ArrayList palette = new System.Collections.ArrayList();

			try
			{
				// On success the exporter's palette is returned; a failure other than the named
				// missing assembly gives the empty list.
				return imageExporter.GetOctreeQuantizedPalette();
			}
				// if the gif writer assembly is missing or renamed,
				// return the default palette instead of a load error
			catch (System.IO.FileNotFoundException fnf)
			{
				// Only a missing assembly whose name starts with IxsaVexGif or VBChartGif falls
				// back to a palette. The fallback renders the chart to a bitmap and takes that
				// bitmap's own palette entries, which may be empty.
				if (fnf.FileName != null && (fnf.FileName.ToUpper().StartsWith("IxsaVexGif".ToUpper()) ||
					fnf.FileName.ToUpper().StartsWith("VBChartGif".ToUpper())))
				{
					//just default to the standard .net framework global palette
					palette.Clear();
					Rectangle r = new Rectangle(new Point(0, 0), new Size(Size.Width, Size.Height));
					Bitmap bm = new Bitmap(r.Width, r.Height);
					Graphics graphics = Graphics.FromImage(bm);
					bool fgraphics = true;
					PaintEventArgs paintEventArgs = new PaintEventArgs(graphics, r);
					// Paints without a selection frame into a bitmap of the chart's current size.
					Paint(paintEventArgs, false);
					if (bm != null && bm.Palette != null && bm.Palette.Entries.Length > 0)
					{
						for (int i = 0; i < (int)bm.Palette.Entries.Length; i++)
						{
							palette.Add(bm.Palette.Entries[i]);
						}
					}
					if (fgraphics)
					{
						graphics.Dispose();
						bm.Dispose();
					}
				}
			}
			catch (Exception)
			{
			}
			return palette;
		}


		public void Print(PrintPageEventArgs e, Point point)

		{

			// arbitrarily set graphic to translate and skewed by point

			Graphics g = e.Graphics;

			Matrix saveMatrix = g.Transform;

			// Offsets all drawing by the point, prints, then restores the page's transform.
			g.TranslateTransform(point.X, point.Y);

			Print(e);

			g.Transform = saveMatrix;

		}


		public void Print(PrintPageEventArgs e)

		{

			Graphics graphic = e.Graphics;


			graphic.SmoothingMode = propSmoothingMode;

			// Sets the page unit to points (1/72 inch), so one chart pixel prints as one point;
			// PrintChart keeps the page's existing unit.
			graphic.PageUnit = System.Drawing.GraphicsUnit.Point;


			Rectangle r;


			r = new Rectangle(new Point(0, 0), Size);

			System.Windows.Forms.PaintEventArgs p;

			p = new System.Windows.Forms.PaintEventArgs(graphic, r);


			Paint(p, false);

		}



		public void PrintChart(System.Drawing.Printing.PrintPageEventArgs e, Point location, Size size)

		{

			// save off and set proper sizes

			Size oldSize = Size;

			// Goes through the Size setter, so the minimum of 100 and anchoring apply; the old
			// size is restored the same way after printing.
			Size = size;

			RecalcLayout();


			//

			// standard print

			//

			PrintChart(e, location);


			//

			// restore sizes

			//

			Size = oldSize;

			RecalcLayout();

		}

		public void PrintChart(System.Drawing.Printing.PrintPageEventArgs e, Point location)
		{

			Graphics g = e.Graphics;

			Matrix saveMatrix = g.Transform;

			g.TranslateTransform(location.X, location.Y);

			PrintChart(e);

			g.Transform = saveMatrix;

		}


		/// <summary>
		/// Same as Print but without changing the page unit.
		/// </summary>
		public void PrintChart(System.Drawing.Printing.PrintPageEventArgs e)

		{

			Graphics graphic = e.Graphics;


			graphic.SmoothingMode = propSmoothingMode;


			Rectangle r;


			r = new Rectangle(new Point(0, 0), Size);

			System.Windows.Forms.PaintEventArgs p;

			p = new System.Windows.Forms.PaintEventArgs(graphic, r);


			Paint(p, false);

		}


		internal void PaintBackground(PaintEventArgs e)

		{

			SmoothingMode oldSmoothingMode = e.Graphics.SmoothingMode;

			e.Graphics.SmoothingMode = SmoothingMode.None;
			// The background fills the chart area minus the border extent on every side; for
			// 600x400 with an extent of 2 that is (2, 2) sized 596x396.
			RectangleF r = new RectangleF(new PointF((float)0.0, (float)0.0), Size);

			if (propBorder != null)
			{
				int extent = propBorder.GetBorderExtent();
				r.Inflate(-extent, -extent);
			}

			propBackground.FillRect(e, r);


			e.Graphics.SmoothingMode = oldSmoothingMode;

		}


		private void PaintBorder(PaintEventArgs e)

		{

			SmoothingMode oldSmoothingMode = e.Graphics.SmoothingMode;

			e.Graphics.SmoothingMode = SmoothingMode.None;
			RectangleF r = new RectangleF(new PointF((float)0.0, (float)0.0), Size);

			if (propBorder != null)
			{
				int extent = propBorder.GetBorderExtent();
				r.Inflate(-extent, -extent);
			}

			// The border is painted into the same inset rectangle as the background.
			propBorder.Paint(e, r.Location, r.Size);


			e.Graphics.SmoothingMode = oldSmoothingMode;

		}


		private void PaintVisualChartObjects(PaintEventArgs e)

		{

			try

			{

				// Grid, legend, title, then annotations in list order, so later annotations draw
				// over earlier ones; an exception from any object stops the objects painted after
				// it.
				Grid.Paint(e);

				Legend.Paint(e);

				ChartTitle.Paint(e);

				
				foreach (Annotation annot in AnnotationList)
				{
					annot.Paint(e);
				}

			}

			catch (Exception)

			{

			}


		}


		//

		// event firing to caller code

		//

		internal void FireChartChangedEvent(Rectangle rect)

		{

			// Nothing is built when no handler is attached; the event always has Invalidate set,
			// with the given rectangle as the area to redraw.
			if (ChartChangedEvent != null)

			{

				ChartChangedEventArgs chartChangedEventArgs = new ChartChangedEventArgs();

				chartChangedEventArgs.Invalidate = true;

				chartChangedEventArgs.InvalidateRect = rect;

				ChartChangedEvent(this, chartChangedEventArgs);

			}

		}


		internal void FireSelectionChangedEvent(object obj, bool selected)

		{

			if (ChartSelectionChangedEvent != null)

			{

				// The sender passed to handlers is the selected or unselected object itself, or
				// the chart when the chart is selected.
				ChartSelectionChangedEventArgs e = new ChartSelectionChangedEventArgs();

				e.Selected = selected;

				ChartSelectionChangedEvent(obj, e);

			}

		}


		//

		// public interface

		//

		// This function must be called after setting the chart type
		// - independent from reconcileRecalcEnabled

		public void QuickLayout(QuickLayoutType quickLayoutType)

		{
		
			// Looks up the preset fractions for the layout type and applies them to the current
			// chart size.
			QuickLayoutData qld = QuickLayoutData.GetQuickLayoutTypeData(quickLayoutType);
			QuickLayout(qld);
		}


		public void QuickLayout(QuickLayoutData quickLayoutData)

		{

			// Every value in the data is a fraction of the chart size: a TitleX of 0.25 on a
			// 400-wide chart gives x = 100.
			float chartWidth = Size.Width;

			float chartHeight = Size.Height;


			if (chartWidth > 0 && chartHeight > 0)
			{

				// A coordinate pair within 0.1 of -100 means no location, so the object stays
				// where it is; both X and Y must differ from -100 for the location to be applied.
				if (System.Math.Abs(quickLayoutData.TitleX - ((float)(-100.0))) > ((float)(0.1)) && System.Math.Abs(quickLayoutData.TitleY - ((float)(-100.0))) > ((float)(0.1)))
				{
					ChartTitle.Location = new Point((int)(System.Math.Round(quickLayoutData.TitleX * chartWidth)), (int)(System.Math.Round(quickLayoutData.TitleY * chartHeight)));
				}

				// A negative width or height means no size, so the current size is kept.
				if (quickLayoutData.TitleWidth >= 0 && quickLayoutData.TitleHeight >= 0)
					{

					ChartTitle.Size = new Size((int)(System.Math.Round(quickLayoutData.TitleWidth * chartWidth)), (int)(System.Math.Round(quickLayoutData.TitleHeight * chartHeight)));

				}


				if (System.Math.Abs(quickLayoutData.LegendX - ((float)(-100.0))) > ((float)(0.1)) && System.Math.Abs(quickLayoutData.LegendY - ((float)(-100.0))) > ((float)(0.1)))
				{

					Legend.Location = new Point((int)(System.Math.Round(quickLayoutData.LegendX * chartWidth)), (int)(System.Math.Round(quickLayoutData.LegendY * chartHeight)));

					}

				if (quickLayoutData.LegendWidth >= 0 && quickLayoutData.LegendHeight >= 0)

				{

					Legend.Size = new Size((int)(System.Math.Round(quickLayoutData.LegendWidth * chartWidth)), (int)(System.Math.Round(quickLayoutData.LegendHeight * chartHeight)));

					}


				if (System.Math.Abs(quickLayoutData.GridX - ((float)(-100.0))) > ((float)(0.1)) && System.Math.Abs(quickLayoutData.GridY - ((float) - 100.0)) > ((float)(0.1)))
				{

					Grid.Location = new Point((int)(System.Math.Round(quickLayoutData.GridX * chartWidth)), (int)(System.Math.Round(quickLayoutData.GridY * chartHeight)));

					}

				if (quickLayoutData.GridWidth >= 0 && quickLayoutData.GridHeight >= 0)

				{

					Grid.Size = new Size((int)(System.Math.Round(quickLayoutData.GridWidth * chartWidth)), (int)(System.Math.Round(quickLayoutData.GridHeight * chartHeight)));
				}

				// Anchors are always applied while the chart has a positive size, even when
				// location and size were skipped.
				Grid.Anchor = quickLayoutData.GridAnchor;

				Legend.Anchor = quickLayoutData.LegendAnchor;

				ChartTitle.Anchor = quickLayoutData.TitleAnchor;

			}


			// Gated by reconcileRecalcEnabled, so during ReadProperties the placement is applied
			// without a relayout.
			RecalcLayout();

		}



		internal void AnnotationLayout(LayoutData annotationLayoutData, int numToSkip)

		{

			// The annotation list positions its annotations from layout data relative to the chart
			// size, given the count of annotations that existed before the read.
			AnnotationList.AnnotationLayout(annotationLayoutData, numToSkip,Size);


			RecalcLayout();

		}


		public override string ToString()

		{

			string str = "<Chart> ";

			// Builds a readable summary from chart type, size, URL, tooltip and the element
			// ToString outputs; it is not the XML used by the read methods.
			str += "ChartType=\"" + ChartType + "\">";

			str += "Size=\"" + Size + "\">";

			str += "ImageMapUrl=\"" + ImageMapUrl + "\">";

			str += "TooltipText=\"" + TooltipText + "\">";

			str += Background.ToString();

			str += Border.ToString();

			str += ChartTitle.ToString();

			str += Grid.ToString();

			str += Legend.ToString();

			str += AnnotationList.ToString();

			str += " </Chart>";


			return str;

		}


		// Function browse is used to show the property browser window

		// 

		// User must pass in *this* as object owner

		public void DisplayChartPropertyWindow(System.Windows.Forms.UserControl owner)

		{

			bool oldAutoInvalidate = AutoInvalidate;

			// AutoInvalidate is forced on while the modal dialog is open so each edit repaints at
			// once, then the caller's setting is restored.
			AutoInvalidate = true;


			ChartProperties cp = new ChartProperties(owner);

			cp.ShowDialog(owner);


			AutoInvalidate = oldAutoInvalidate;

		}


		public void DisplayChartPropertySheet(bool enableAllPages, ArrayList extraPages, bool displayBeforeStandardPages, TabPage startPage)
		{

			// Standard pages go before or after the extra pages; each extra page must implement
			// IPropertyPage or the cast throws, and a null extraPages throws in the loop.
			bool oldAutoInvalidate = AutoInvalidate;

			AutoInvalidate = true;


			IxsaVexPropertySheet prop = new IxsaVexPropertySheet();


			// load before first - load stnd. props first

			if (displayBeforeStandardPages == false)

			{

				// Standard pages loaded first can set a start page, which the extra pages then
				// override if startPage is given.
				LoadPropertyPages(prop, enableAllPages);

			}


			// Add the user defined extra pages on

			foreach (TabPage t in extraPages)

			{

				((IPropertyPage)t).InitPage(this, prop);


				prop.AddPage(t);


				// this will override whatever was done in LoadPropertyPages

				// - so last one set wins

				if (startPage != null)

				{

					// Set on each extra page added; with an empty extraPages the startPage
					// argument is never applied.
					prop.SetStartPage(startPage);

				}

			}

			if (displayBeforeStandardPages == true)

			{

				// Loaded after the extra pages, so a standard page matching StartingPropertyPage
				// overrides the start page chosen above.
				LoadPropertyPages(prop, enableAllPages);

			}

			prop.ShowDialog();


			AutoInvalidate = oldAutoInvalidate;
		
		}

		public void DisplayChartPropertySheet(bool enableAllPages)

		{

			bool oldAutoInvalidate = AutoInvalidate;

			AutoInvalidate = true;


			IxsaVexPropertySheet prop = new IxsaVexPropertySheet();


			LoadPropertyPages(prop, enableAllPages);


			prop.ShowDialog();


			AutoInvalidate = oldAutoInvalidate;

		}


		private void LoadPropertyPages(IxsaVexPropertySheet prop, bool enableAllPages)

		{

			bool oldAutoInvalidate = AutoInvalidate;

			// Saved and restored here as well, so this method leaves AutoInvalidate as it found
			// it.
			AutoInvalidate = true;


			//

			// SeriesPage

			//

			if (propRunTimeProperties.DisplaySeriesPage || enableAllPages)
			{

				SeriesPage seriesPage = new SeriesPage();

				seriesPage.InitPage(this, prop);

				prop.AddPage(seriesPage);

				if (propRunTimeProperties.StartingPropertyPage == PropertyPage.Series)

				{

					prop.SetStartPage(seriesPage);

				}

			}


			//

			// AxisPage

			//

			if (propRunTimeProperties.DisplayAxisPage || enableAllPages)
			{

				AxisPage axisPage = new AxisPage();

				axisPage.InitPage(this, prop);

				prop.AddPage(axisPage);


				if (propRunTimeProperties.StartingPropertyPage == PropertyPage.Axis)

				{

					prop.SetStartPage(axisPage);

				}

			}


			//

			// LegendPage

			//

			if (propRunTimeProperties.DisplayLegendPage || enableAllPages)
			{
				LegendPage legendPage = new LegendPage();

				legendPage.InitPage(this, prop);

				prop.AddPage(legendPage);


				if (propRunTimeProperties.StartingPropertyPage == PropertyPage.Legend)

				{

					prop.SetStartPage(legendPage);

				}

			}


			//

			// TitlePage

			//

			if (propRunTimeProperties.DisplayTitlePage || enableAllPages)
			{

				TitlePage titlePage = new TitlePage();

				titlePage.InitPage(this, prop);

				prop.AddPage(titlePage);


				if (propRunTimeProperties.StartingPropertyPage == PropertyPage.Title)

				{

					prop.SetStartPage(titlePage);

				}

			}


			//

			// ChartTypePage

			//

			if (propRunTimeProperties.DisplayGalleryPage || enableAllPages)
			{

				GalleryPage galleryPage = new GalleryPage();

				galleryPage.InitPage(this, prop);

				prop.AddPage(galleryPage);


				if (propRunTimeProperties.StartingPropertyPage == PropertyPage.Gallery)

				{

					prop.SetStartPage(galleryPage);

				}

			}


			//

			// 3/4 view page

			//

			if (propRunTimeProperties.Display3DPage || enableAllPages)
			{

				ThreeDPage ThreeDPage = new ThreeDPage();

				ThreeDPage.InitPage(this, prop);

				prop.AddPage(ThreeDPage);


				if (propRunTimeProperties.StartingPropertyPage == PropertyPage.ThreeD)

				{

					prop.SetStartPage(ThreeDPage);

				}

			}


			//

			// SystemPage

			//

			if (propRunTimeProperties.DisplaySystemPage || enableAllPages)
			{

				SystemPage systemPage = new SystemPage();

				systemPage.InitPage(this, prop);

				prop.AddPage(systemPage);


				if (propRunTimeProperties.StartingPropertyPage == PropertyPage.System)

				{

					prop.SetStartPage(systemPage);

				}

			}


			//

			// AnnotationPage

			//

			if (propRunTimeProperties.DisplayAnnotationPage || enableAllPages)
			{

				AnnotationPage annotationPage = new AnnotationPage();

				annotationPage.InitPage(this, prop);

				prop.AddPage(annotationPage);


				if (propRunTimeProperties.StartingPropertyPage == PropertyPage.Annotation)

				{

					prop.SetStartPage(annotationPage);

				}

			}


			//

			// QuickLayoutPage

			//

			if (propRunTimeProperties.DisplayQuickLayoutPage || enableAllPages)
			{

				QuickLayoutPage quickLayoutPage = new QuickLayoutPage();

				quickLayoutPage.InitPage(this, prop);

				prop.AddPage(quickLayoutPage);


				if (propRunTimeProperties.StartingPropertyPage == PropertyPage.QuickLayout)

				{

					prop.SetStartPage(quickLayoutPage);

				}

			}


			//

			// AboutPage

			//

			if (propRunTimeProperties.DisplayAboutPage || enableAllPages)
			{

				AboutPage aboutPage = new AboutPage();

				aboutPage.InitPage(this, prop);

				prop.AddPage(aboutPage);


				if (propRunTimeProperties.StartingPropertyPage == PropertyPage.About)

				{

					prop.SetStartPage(aboutPage);

				}

			}


			AutoInvalidate = oldAutoInvalidate;
		}


		private void FireChartReadTemplateEvent()

		{

			// Raised at the end of ReadChartProperties, after AutoInvalidate is restored and data
			// is reconciled.
			if (ChartReadTemplateEvent != null)

			{

				System.EventArgs e = new System.EventArgs();

				ChartReadTemplateEvent(this, e);

			}

		}


		public QuickLayoutData GenerateQuickLayout()

		{

			QuickLayoutData qld = new QuickLayoutData();

			try

			{

				// Turns each object's placement into fractions of the chart size, the inverse of
				// QuickLayout: a 420x320 grid at (18, 60) in a 600x400 chart gives 0.7, 0.8, 0.03
				// and 0.15.
				qld.GridHeight = (float)Grid.Size.Height / (float)Size.Height;

				qld.GridWidth = (float)Grid.Size.Width / (float)Size.Width;
				qld.GridX = (float)Grid.Location.X / (float)Size.Width;
				qld.GridY = (float)Grid.Location.Y / (float)Size.Height;
				qld.GridAnchor = Grid.Anchor;
																														   
				qld.LegendHeight = (float)Legend.Size.Height / (float)Size.Height;
				qld.LegendWidth = (float)Legend.Size.Width / (float)Size.Width;
				qld.LegendX = (float)Legend.Location.X / (float)Size.Width;
				qld.LegendY = (float)Legend.Location.Y / (float)Size.Height;
				qld.LegendAnchor = Legend.Anchor;

				qld.TitleHeight = (float)ChartTitle.Size.Height / (float)Size.Height;
				qld.TitleWidth = (float)ChartTitle.Size.Width / (float)Size.Width;
				qld.TitleX = (float)ChartTitle.Location.X / (float)Size.Width;
				qld.TitleY = (float)ChartTitle.Location.Y / (float)Size.Height;
				qld.TitleAnchor = ChartTitle.Anchor;
			}

			catch (Exception)

			{

			}


			// Float division by a zero chart size gives infinity or NaN, not an exception.
			return qld;

		}


		internal LayoutData GenerateAnnotationLayoutData()

		{

			// Annotation placements are stored relative to the current chart size.
			return AnnotationList.GenerateAnnotationLayoutData(Size);

		}


		public void SetRelativeLocation(VisualChartObject chartObj, VisualChartObject relativeToChartObj, RelativeLocation location)

		{

			try

			{

				// Places chartObj against one side of relativeToChartObj: Top and Bottom place it
				// above or below, Left and Right to the side, and the second word aligns it to one
				// end or the middle of that side.
				int relativeObjWidth = relativeToChartObj.Size.Width;

				int relativeObjMiddle = relativeObjWidth / 2;

				int relativeObjVerticalMiddle = relativeToChartObj.Size.Width / 2;

				int availableXWidth = relativeToChartObj.Size.Width / 2;

				int availableYHeight = relativeToChartObj.Size.Height / 2;

				int objXWidth = chartObj.Size.Width / 2;

				int objYHeight = chartObj.Size.Height / 2;


				Point newPos = new Point(0, 0);


				switch (location)

				{

					case RelativeLocation.TopLeft:
						newPos.X = relativeToChartObj.Location.X;
						newPos.Y = relativeToChartObj.Location.Y - chartObj.Size.Height;

						break;


					case RelativeLocation.TopMiddle:
						// Centers horizontally: with the reference at x = 18 and 420 wide and an
						// object 400 wide, X = 18 + 210 - 200 = 28, and Y sits the object's height
						// above the reference.
						newPos.X = relativeToChartObj.Location.X + relativeObjVerticalMiddle - objXWidth;
						newPos.Y = relativeToChartObj.Location.Y - chartObj.Size.Height;

						break;


					case RelativeLocation.TopRight:
						newPos.X = relativeToChartObj.Location.X + relativeToChartObj.Size.Width - chartObj.Size.Width;
						newPos.Y = relativeToChartObj.Location.Y - chartObj.Size.Height;
						break;


					case RelativeLocation.LeftTop:
						newPos.X = relativeToChartObj.Location.X - chartObj.Size.Width;
						newPos.Y = relativeToChartObj.Location.Y;

						break;


					case RelativeLocation.LeftMiddle:
						newPos.X = relativeToChartObj.Location.X - chartObj.Size.Width;
						// Centers vertically beside the left edge: reference at y = 60 and 320
						// high, object 300 high gives Y = 60 + 160 - 150 = 70.
						newPos.Y = relativeToChartObj.Location.Y + availableYHeight - objYHeight;

						break;


					case RelativeLocation.LeftBottom:
						newPos.X = relativeToChartObj.Location.X - chartObj.Size.Width;
						newPos.Y = relativeToChartObj.Location.Y + relativeToChartObj.Size.Height - chartObj.Size.Height;

						break;


					case RelativeLocation.RightTop:

						newPos.X = relativeToChartObj.Location.X + relativeToChartObj.Size.Width;
						newPos.Y = relativeToChartObj.Location.Y;

						break;


					case RelativeLocation.RightMiddle:

						newPos.X = relativeToChartObj.Location.X + relativeToChartObj.Size.Width;
						newPos.Y = relativeToChartObj.Location.Y + availableYHeight - objYHeight;

						break;


					case RelativeLocation.RightBottom:

						newPos.X = relativeToChartObj.Location.X + relativeToChartObj.Size.Width;
						newPos.Y = relativeToChartObj.Location.Y + relativeToChartObj.Size.Height - chartObj.Size.Height;

						break;


					case RelativeLocation.BottomLeft:

						newPos.X = relativeToChartObj.Location.X;
						newPos.Y = (relativeToChartObj.Location.Y + relativeToChartObj.Size.Height);//Ensure this object does not overlap with grid or axis - that is up to caller

						break;


					case RelativeLocation.BottomMiddle:

						newPos.X = relativeToChartObj.Location.X + relativeObjMiddle - objXWidth;
						newPos.Y = (relativeToChartObj.Location.Y + relativeToChartObj.Size.Height);//Ensure this object does not overlap with grid or axis - that is up to caller

						break;


					case RelativeLocation.BottomRight:

						newPos.X = relativeToChartObj.Location.X + relativeToChartObj.Size.Width - chartObj.Size.Width;
						newPos.Y = (relativeToChartObj.Location.Y + relativeToChartObj.Size.Height);//Ensure this object does not overlap with grid or axis - that is up to caller

						break;

				}


				// Any resulting position is kept, even negative or past the chart edge; the
				// grid-title methods correct some of those cases afterwards.
				chartObj.Location = newPos;
			
			}

			catch(Exception)

			{

			}

		}


		private void SetDefaultGridAnnotationProps(Annotation a)

		{

			try

			{

				// A new Arial 10pt font is created for each title annotation, with text centered
				// both ways.
				a.TextFormat.Font = new System.Drawing.Font("Arial", 10.0f);

				a.TextFormat.HorizontalAlignment = StringAlignment.Center;

				a.TextFormat.VerticalAlignment = StringAlignment.Center;

				a.Background.Transparency = 100;
							

			}

			catch(Exception)

			{
			}

		}


		public Annotation GetGridTopTitle()

		{

			Annotation GridTopTitle = null;


			try

			{

				// Looks up the annotation by its fixed name; returns null when no top title
				// exists.
				GridTopTitle = AnnotationList.GetAnnotation(gridTopTitle);

			}

			catch(Exception)

			{

			}

			return GridTopTitle;

		}

		public Annotation SetGridTopTitle(string text)

		{

			Annotation a=null; 

			try

			{

				a = AnnotationList.GetAnnotation(gridTopTitle);

				// Three cases: null or empty text removes an existing title, a missing title is
				// created and placed, and an existing title only gets the new text.
				if (text == null || text == "")
				{

					if (a != null)
					{

						AnnotationList.Remove(a);

					}

				}
				// not existing yet
				// and we have a value - add it in
				else if (a == null)
				{

					a = new Annotation();

					a.Name = gridTopTitle;

					// The title spans the grid's width at a fixed height of 20 and is centered
					// above the grid.
					int width = this.Grid.Size.Width;
					int height = 20;

					a.Size = new System.Drawing.Size(width, height);

					SetRelativeLocation(a, this.Grid, RelativeLocation.TopMiddle);

					//Current hack to fix negative pos
					if (a.Rectangle.Top < 0)
					{
						// If the grid sits less than 20 pixels from the top, the title would start
						// above the chart, so it is moved to y = 0.
						a.Location = new Point(a.Location.X, 0);

					}

					a.Text = text;

					SetDefaultGridAnnotationProps(a);

					// Coupling the annotation to the grid's top edge lets CoupleToHandler move it
					// when the grid moves.
					a.CoupleToEdge = CoupleToEdge.Top;

					a.CoupleToObject = CoupleToObject.Grid;
	
					AnnotationList.Add(a);
				}

				else
				{

					a.Text = text;
				}
			
			}

			catch(Exception)

			{

			}

			return a;

		}


		public Annotation GetGridLeftTitle()

		{
			Annotation GridLeftTitle = null;


			try

			{

				GridLeftTitle = AnnotationList.GetAnnotation(gridLeftTitle);

			}

			catch(Exception)

			{
			}

			return GridLeftTitle;

		}

		public Annotation SetGridLeftTitle(string text)

		{

			Annotation a=null; 

			try

			{

				// Same three cases as SetGridTopTitle, for the title left of the grid.
				a = AnnotationList.GetAnnotation(gridLeftTitle);

				if (text == null || text == "")
				{

					if (a != null)
					{

						AnnotationList.Remove(a);

					}

				}

				// not existing yet
				// and we have a value - add it in

				else if (a == null)
				{

					a = new Annotation();

					a.Name = gridLeftTitle;

					// A vertical strip 20 wide and as tall as the grid, with its text rotated 270
					// degrees to read bottom to top.
					int width = 20;
					int height = this.Grid.Size.Height;

					a.Size = new System.Drawing.Size(width, height);

					a.TextFormat.RotateAngle = 270.0F;

					// in the middle of the visible grid
					SetRelativeLocation(a, this.Grid, RelativeLocation.LeftMiddle);

					//Current hack to fix negative pos
					if (a.Rectangle.Left < 0)
					{
						// With the grid at x = 18 the strip would start at -2; it is moved to x =
						// 0 instead.
						a.Location = new Point(0, a.Location.Y);

					}


					a.Text = text;

					SetDefaultGridAnnotationProps(a);

					a.CoupleToEdge = CoupleToEdge.Left;

					a.CoupleToObject = CoupleToObject.Grid;
	
					AnnotationList.Add(a);
				}

	
				else
				{

					a.Text = text;
				}
			
			}

			catch(Exception)

			{

			}

			return a;

		}



		public Annotation GetGridRightTitle()

		{
			Annotation GridRightTitle =null;

			try

			{

				GridRightTitle = AnnotationList.GetAnnotation(gridRightTitle);

			}

			catch(Exception)

			{

			}

			return GridRightTitle;

		}

		public Annotation SetGridRightTitle(string text)
		{

			Annotation a=null;

			try
			{

				// Same three cases, for the title right of the grid.
				a = AnnotationList.GetAnnotation(gridRightTitle);

				if (text == null || text == "")
				{

					if (a != null)
					{

						AnnotationList.Remove(a);

					}
				}

				// not existing yet
				// and we have a value - add it in

				else if (a == null)
				{

					a = new Annotation();

					a.Name = gridRightTitle;

					int width = 20;
					int height = this.Grid.Size.Height;

					a.Size = new System.Drawing.Size(width, height);

					// Text rotated 90 degrees, placed against the grid's right edge.
					a.TextFormat.RotateAngle = 90.0F;

					// in the middle of the visible grid
					SetRelativeLocation(a, this.Grid, RelativeLocation.RightMiddle);

					//Current hack
					if (a.Rectangle.Right > this.Size.Width)
					{
						// If the strip would cross the chart's right edge it is shifted left by
						// the overflow: with a 600-wide chart and a right edge at 610, X drops by
						// 10.
						a.Location = new Point(a.Location.X - (a.Rectangle.Right - this.Size.Width), a.Location.Y);

					}


					a.Text = text;

					SetDefaultGridAnnotationProps(a);

					a.CoupleToEdge = CoupleToEdge.Right;

					a.CoupleToObject = CoupleToObject.Grid;
	
					AnnotationList.Add(a);
				}

	
				else
				{

					a.Text = text;
				}

			}

			catch(Exception)

			{

			}
	
			return a;
		}
		
		public Annotation GetGridBottomTitle()

		{
			Annotation GridBottomTitle=null;

			try

			{

				GridBottomTitle = AnnotationList.GetAnnotation(gridBottomTitle);

			}

			catch(Exception)

			{

			}

			return GridBottomTitle;

		}


		public Annotation SetGridBottomTitle(string text)
		{

			Annotation a=null;

			try
			{

				// Same three cases, for the title under the grid.
				a = AnnotationList.GetAnnotation(gridBottomTitle);

				if (text == null || text == "")
				{

					if (a != null)
					{

						AnnotationList.Remove(a);

					}
				}

				// not existing yet
				// and we have a value - add it in

				else if (a == null)
				{

					a = new Annotation();

					a.Name = gridBottomTitle;

					int width = this.Grid.Size.Width;
					int height = 20;

					a.Size = new System.Drawing.Size(width, height);

					// in the middle of the visible grid
					SetRelativeLocation(a, this.Grid, RelativeLocation.BottomMiddle);

					//Current hack
					if (a.Rectangle.Bottom > this.Size.Height)
					{
						// If the strip would cross the chart's bottom it is moved up by the
						// overflow, so it can overlap the grid.
						a.Location = new Point(a.Location.X, a.Location.Y - (a.Rectangle.Bottom - this.Size.Height));

					}


					a.Text = text;

					SetDefaultGridAnnotationProps(a);

					a.CoupleToEdge = CoupleToEdge.Bottom;

					a.CoupleToObject = CoupleToObject.Grid;
	
					AnnotationList.Add(a);
				}

	
				else
				{

					a.Text = text;
				}

			}

			catch(Exception)

			{

			}

			return a;

		}

		//
		// this is used in case you don't care about which object is selected over another
		// likely in the case of movable objects, its decided that whoever is on top 
		// should get the event

		// Chart Selectable interface

		//

		private bool SelectChartObjectHelper(VisualChartObject obj, MouseEventArgs e, Point p)
		{
			// Succeeds only for a selectable object that reports a hit; a new selection first
			// clears the old one without a chart-selected event.
			if (obj.IsSelectable && obj.SelectObject(e, p))
			{

				if (obj != selectedObject)
				{

					UnselectChartObject(false);

				}

				selectedObject = obj;

			

				// redraw for selection event

				Rectangle r = selectedObject.Rectangle;

				// The redraw area is the object's rectangle grown by the selection width on every
				// side.
				r.Inflate(selectionWidth, selectionWidth);

				FireSelectionChangedEvent(selectedObject, true);

				FireChartChangedEvent(r);


				return true;
			}

			return false;
		}
		/// <summary>
		/// Tests from the top of the stack down: annotations from last to first, then title, legend
		/// and grid; the first hit wins.
		/// </summary>
		private void SelectChartObject(MouseEventArgs e, Point p)

		{

			VisualChartObject obj = null;

			// this goes in reverse order for Annotations so you pick the
			// object on top
			for (int ix = (AnnotationList.Count - 1); ix >= 0 ; ix--)
			{
				obj = (VisualChartObject)AnnotationList[ix];
				if(SelectChartObjectHelper(obj,e,p))
				{
					return;
				}

			}

			// item precedence goes in reverse order going down thru the stack

			// title

			// legend

			// grid - bottom most of base

			if(SelectChartObjectHelper(this.ChartTitle,e,p))
			{
				// The title is tested before the legend and the grid, so where they overlap the
				// title is picked.
				return;
			}
			if(SelectChartObjectHelper(this.Legend,e,p))
			{
				return;
			}
			if(SelectChartObjectHelper(this.Grid,e,p))
			{
				return;
			}

			
			// nothing hit - the chart itself is selected

			FireSelectionChangedEvent(this, true);

		}


		// unselect the currently selected object
		//
		// notify others of the change

		public void UnselectChartObject(bool sendChartSelectedEvent)

		{

			// Does nothing when no object is selected, so no events fire in that case.
			if (true == IsVisualObjectSelected())

			{

				selectedObject.UnselectObject();


				// redraw for Unselect

				Rectangle r = selectedObject.Rectangle;

				r.Inflate(selectionWidth, selectionWidth);

				FireSelectionChangedEvent(selectedObject, false);


				selectedObject = null;


				// sendChartSelectedEvent can be used to remove add 
				// the new chart selection event

				if (sendChartSelectedEvent == true)
				{

					// Reports the chart as selected after the object's unselect event, when the
					// caller asks for it.
					FireSelectionChangedEvent(this, true);

				}

				FireChartChangedEvent(r);

			}

		}

		// if either canvas or selected object can take away object
		// then allow delete possibility


		public bool CanDeleteSelectedChartObject()

		{

			bool canDelete = false;


			// Compares exact types, so only plain Annotation objects can be deleted; subclasses,
			// title, legend and grid cannot.
			if (IsVisualObjectSelected()
                && typeof(Annotation) == selectedObject.GetType())

			{

				canDelete = true;

			}


			return canDelete;

		}


		public void DeleteSelectedChartObject()

		{

			try
			{

				if (CanDeleteSelectedChartObject())
				{

					object o;


					// The reference is kept before unselecting, because UnselectChartObject sets
					// selectedObject to null.
					o = selectedObject;


					// notify

					UnselectChartObject(true);


					// remove the object

					AnnotationList.Remove(o);


					FireChartChangedEvent(new Rectangle(0, 0, Size.Width, Size.Height));
				}
			}
			catch (Exception)
			{
			}


		}


		//

		// Resize and Drag op helpers

		//

		// internal mouse event order control states

		//

		private bool InResizeOp()
		{

			// True only between ResizeBegin and ResizeEnd.
			return dragOp == DragOp.Size ? true : false;

		}


		private void KeepPointInChart(ref Point p)
		{

			// Clamps the point into the chart rectangle: (-5, 450) in a 600x400 chart becomes (0,
			// 400).
			p.X = System.Math.Min(p.X, Size.Width);

			p.X = System.Math.Max(p.X, 0);

			p.Y = System.Math.Min(p.Y, Size.Height);

			p.Y = System.Math.Max(p.Y, 0);

		}


		// ResizeBegin - called by ctrlEvent_MouseDown


		private void ResizeBegin(
			SizeHandle s)

		{

			if (null != selectedObject)

			{

				// Does nothing without a selection; otherwise records the handle and starting
				// rectangle and fixes an anchor point at the opposite corner or edge.
				Cursor.Current = theCursor;

				resizeHandle = s;

				lastKnownRectangle = selectedObject.Rectangle;


				switch (resizeHandle)

				{

					case SizeHandle.UpperLeft:
					case SizeHandle.Top:
					case SizeHandle.Left:

						// Upper-left, top and left handles anchor the lower-right corner: a
						// rectangle at (10, 20) sized 100x50 gets anchor (110, 70).
						resizeAnchorPoint.X = lastKnownRectangle.X + lastKnownRectangle.Width;
						resizeAnchorPoint.Y = lastKnownRectangle.Y + lastKnownRectangle.Height;
						break;

					case SizeHandle.UpperRight:

						// The upper-right handle anchors the lower-left corner.
						resizeAnchorPoint.X = lastKnownRectangle.X;

						resizeAnchorPoint.Y = lastKnownRectangle.Y + lastKnownRectangle.Height;
						break;

					case SizeHandle.Right:
					case SizeHandle.LowerRight:
					case SizeHandle.Bottom:
						// Right, lower-right and bottom handles anchor the upper-left corner.
						resizeAnchorPoint.X = lastKnownRectangle.X;

						resizeAnchorPoint.Y = lastKnownRectangle.Y;
						break;

					case SizeHandle.LowerLeft:

						resizeAnchorPoint.X = lastKnownRectangle.X + lastKnownRectangle.Width;

						resizeAnchorPoint.Y = lastKnownRectangle.Y;
						break;
				}


				// From here mouse moves are routed to Resize until the button is released.
				dragOp = DragOp.Size;


				selectedObject.ResizeBegin(s);

			}

		}

		// Resize - called by ctrlEvent_MouseMove

		private void Resize(Point p)

		{

			if (null != selectedObject)

			{

				// The new rectangle is built from the last one and the anchor, with a minimum of
				// 20 in each dimension.
				KeepPointInChart(ref p);


				Point newLoc = new Point(
					lastKnownRectangle.Location.X,
					lastKnownRectangle.Location.Y);

				Size newSize = new Size(
					lastKnownRectangle.Size.Width,
					lastKnownRectangle.Size.Height);


				switch (resizeHandle)

				{

					case SizeHandle.UpperLeft:

						// Taking the minimum keeps the anchored edge fixed: anchor (110, 70) and
						// pointer (100, 65) give location (90, 50) and size 20x20, so the right
						// edge stays at 110.
						newLoc.X = System.Math.Min(p.X, resizeAnchorPoint.X - 20);

						newLoc.Y = System.Math.Min(p.Y, resizeAnchorPoint.Y - 20);

						newSize.Width = System.Math.Max(20, resizeAnchorPoint.X - p.X);

						newSize.Height = System.Math.Max(20, resizeAnchorPoint.Y - p.Y);

						break;
					case SizeHandle.UpperRight:

						newLoc.Y = System.Math.Min(p.Y, resizeAnchorPoint.Y - 20);

						newSize.Width = System.Math.Max(20, p.X - resizeAnchorPoint.X);

						newSize.Height = System.Math.Max(20, resizeAnchorPoint.Y - p.Y);

						break;
					case SizeHandle.LowerRight:

						// Handles that move only the far edge leave the location alone and measure
						// the size from the anchor: anchor (50, 50) and pointer (60, 200) give
						// 20x150.
						newSize.Width = System.Math.Max(20, p.X - resizeAnchorPoint.X);

						newSize.Height = System.Math.Max(20, p.Y - resizeAnchorPoint.Y);

						break;
					case SizeHandle.LowerLeft:

						newLoc.X = System.Math.Min(p.X, resizeAnchorPoint.X - 20);

						newSize.Width = System.Math.Max(20, resizeAnchorPoint.X - p.X);

						newSize.Height = System.Math.Max(20, p.Y - resizeAnchorPoint.Y);

						break;
					case SizeHandle.Top:

						newLoc.Y = System.Math.Min(p.Y, resizeAnchorPoint.Y - 20);

						newSize.Height = System.Math.Max(20, resizeAnchorPoint.Y - p.Y);

						break;
					case SizeHandle.Left:

						newLoc.X = System.Math.Min(p.X, resizeAnchorPoint.X - 20);

						newSize.Width = System.Math.Max(20, resizeAnchorPoint.X - p.X);

						break;
					case SizeHandle.Right:

						newSize.Width = System.Math.Max(20, p.X - resizeAnchorPoint.X);

						break;
					case SizeHandle.Bottom:

						newSize.Height = System.Math.Max(20, p.Y - resizeAnchorPoint.Y);

						break;


				}


				selectedObject.Location = newLoc;

				selectedObject.Size = newSize;


				//

				// ensure that we don't have a residual of the old post resize location

				//

				Rectangle r;

				// The old area, grown by the selection width and border extent, is redrawn so no
				// trace of the old outline remains; the new area is redrawn next.
				r = lastKnownRectangle;

				int extent;

				extent = selectionWidth + selectedObject.Border.GetBorderExtent();

				r.Inflate(extent, extent);

				FireChartChangedEvent(r);


				lastKnownRectangle = selectedObject.Rectangle;


				r = lastKnownRectangle;

				extent = selectionWidth + selectedObject.Border.GetBorderExtent();

				r.Inflate(extent, extent);

				FireChartChangedEvent(r);


				// The object's own Resize is called after the chart has already set its location
				// and size.
				selectedObject.Resize(p);


				// for grid/axis recalc caused by resize


				if (selectedObject is Grid || OnPostPaintEvent != null || OnPrePaintEvent != null)

				{

					// The grid's axes depend on its size, so resizing the grid always relayouts;
					// other objects relayout only when paint handlers are attached.
					RecalcLayout();

				}


				Cursor.Current = theCursor;

			}

		}


		// ResizeEnd - called by ctrlEvent_MouseUp

		private void ResizeEnd(Point p)

		{

			// The mode is cleared first, then one last Resize applies the release point before the
			// object is told the resize ended.
			dragOp = DragOp.None;


			Resize(p);


			if (null != selectedObject)

			{

				selectedObject.ResizeEnd(p);

			}

		}


		// Drag op

		private bool InDragOp()

		{

			return dragOp == DragOp.Drag ? true : false;

		}


		// DragBegin - called by ctrlEvent_MouseDown

		private void DragBegin(Point p)

		{

			// Records the pointer's offset from the object's corner so the object keeps the same
			// grip point while moving.
			Cursor.Current = theCursor;

			dragOp = DragOp.Drag;


			lastKnownRectangle = selectedObject.Rectangle;


			// For an object at (100, 50) clicked at (130, 70) the offset is (30, 20); moving the
			// pointer to (200, 100) then places the object at (170, 80).
			dragOffset.Width = p.X - selectedObject.Location.X;
			dragOffset.Height = p.Y - selectedObject.Location.Y;


			if (null != selectedObject)

			{

				selectedObject.DragBegin(p);

			}

		}


		// Drag - called by ctrlEvent_MouseMove

		private void Drag(Point p)
		{

			// Each step redraws the old area, moves the object by the pointer minus the grip
			// offset, and redraws the new area.
			Cursor.Current = theCursor;

			if (null != selectedObject)

			{

				// Only the pointer is clamped to the chart; with the grip offset, the object
				// itself can still extend past the chart edges.
				KeepPointInChart(ref p);


				Rectangle r;

				r = selectedObject.Rectangle;

				int extent;

				extent = selectionWidth + selectedObject.Border.GetBorderExtent();

				r.Inflate(extent, extent);

				FireChartChangedEvent(r);


				Point newLoc;

				newLoc = new Point(
					p.X - dragOffset.Width,
					p.Y - dragOffset.Height);

				selectedObject.Location = newLoc;

				selectedObject.Drag(p);


				//

				// ensure that we don't have a residual of the old post-drag location

				//

				r = selectedObject.Rectangle;

				extent = selectionWidth + selectedObject.Border.GetBorderExtent();

				r.Inflate(extent, extent);

				FireChartChangedEvent(r);


				// for grid/axis recalc caused by drag of chart object

				if (OnPostPaintEvent != null || OnPrePaintEvent != null)

				{

					// A drag relayouts only when paint handlers are attached.
					RecalcLayout();

				}

			}

		}


		// DragEnd - called by ctrlEvent_MouseUp

		private void DragEnd(Point p)

		{

			// Clears the mode so later mouse moves are no longer treated as drag steps.
			dragOp = DragOp.None;
			if (null != selectedObject)

			{

				selectedObject.DragEnd(p);

			}

		}


		//

		// public helper

		//

		public bool IsVisualObjectSelected()
		{
			return (null == selectedObject ? false : true);

		}


		//

		// Mouse Event handling

		//

		//

		// mouse down - set control button state to down

		// try to pick a ChartObject


		public void ctrlEvent_MouseDown(object sender, MouseEventArgs e)

		{

			// eventType is a field read by ProcessMouseEvent and the fire methods, so each handler
			// sets it before the call and resets it to None at the end.
			eventType = EventType.MouseClick;

			Point p = new Point(e.X, e.Y);

			// The mouse-down event goes to listeners before any selection, drag or resize changes.
			ProcessMouseEvent(
				e,
				p,
				eventType,
				ButtonState.Down);


			if (e.Button == MouseButtons.Left)
			{

				// if already selected - check to see if we clicked

				// inside a size handle

				if (IsVisualObjectSelected())
				{

					if (selectedObject.IsResizable)
					{

						// A press on a size handle of a resizable selection starts a resize and
						// skips selection.
						SizeHandle s = selectedObject.IsPointInSizingHandle(p);

						if (SizeHandle.None != s)
						{

							ResizeBegin(s);

							return;

						}

					}

				}


				// try to pick the ChartObject

				SelectChartObject(

					e,
					p);


				//

				// if selected - determine whether to use drag and drop
				// or send the event to object - but only if we actually clicked
				// on the object; otherwise unselect it

				//

				if (IsVisualObjectSelected())
				{
					// SelectChartObject can leave an earlier selection in place when nothing was
					// hit; this check clears it when the click is outside that object.
					if (selectedObject.IsPointInObject(p))
					{

						// the derived object that wants the event gets to handle it

						if (selectedObject.WantsMouseEvent(e, p) == false)
						{

							// A drag starts only if the object does not take the mouse event
							// itself and is movable.
							if (selectedObject.IsMovable)

							{

								DragBegin(p);

							}

						}

					}
					else
					{

						UnselectChartObject(false);

					}

				}

			}


			eventType = EventType.None;

		}


		// mouse move - control valid over grip to ChartObject,
		// and within the object - so act accordingly,


		public void ctrlEvent_MouseMove(object sender, MouseEventArgs e)

		{

			Point p = new Point(e.X, e.Y);


			eventType = EventType.MouseMove;


			// During a resize or drag, moves only update that operation; otherwise the cursor
			// follows the selected object's hit test.
			if (InResizeOp() == true)

			{

				Resize(p);

			}

			else if (InDragOp() == true)

			{

				Drag(p);

			}

			else
			{

				if (IsVisualObjectSelected())

				{

					// Note: cannot just check is selectedObject.IsMovable - as we may
					// still want a mouse event to trigger for hittest for highlighting 
					// for non movable objects - the movable tells us when to start the drag
					// event itself not hittesting

					if (selectedObject.IsPointInObject(p) == true)
					{

						// The selected object chooses the cursor for the point, such as a sizing
						// cursor over a handle; null restores the default cursor.
						theCursor = selectedObject.GetCursor(p);


						if (null != theCursor)
						{

							// reset cursor - of mouse goes over a size grip

							Cursor.Current = theCursor;

						}


						else
						{

							// restore default cursor if not over a size grip


							Cursor.Current = Cursors.Default;

						}

					}
				}
			}


			// Listeners get the move after the chart has handled it.
			ProcessMouseEvent(e,
				p,
				eventType,
				ButtonState.None);


			eventType = EventType.None;

		}


		// mouse up - set control buttons to released state

		// add/remove drag friction


		public void ctrlEvent_MouseUp(object sender, MouseEventArgs e)

		{

			eventType = EventType.MouseClick;

			Point p = new Point(e.X, e.Y);


			// Ends any resize or drag before the mouse-up event reaches listeners.
			if (InResizeOp() == true)
			{

				ResizeEnd(p);

			}
			else if (InDragOp() == true)
			{

				DragEnd(p);

			}


			ProcessMouseEvent(

				e,
				p,
				eventType,
				ButtonState.Up);


			eventType = EventType.None;

		}


		public void ctrlEvent_MouseHover(object sender, MouseEventArgs e)
		{

			Point p = new Point(e.X, e.Y);


			// Hover and wheel only notify listeners; they do not change selection or cursor.
			eventType = EventType.MouseHover;


			ProcessMouseEvent(
				e,
				p,
				eventType,
				ButtonState.None);


			eventType = EventType.None;

		}


		public void ctrlEvent_MouseWheel(object sender, MouseEventArgs e)
		{

			Point p = new Point(e.X, e.Y);


			eventType = EventType.MouseWheel;


			ProcessMouseEvent(
				e,
				p,
				eventType,
				ButtonState.None);


			eventType = EventType.None;

		}


		private void ProcessMouseEvent(MouseEventArgs e,
			Point p,
			EventType type,
			ButtonState buttonState)

		{

			// ChartMouseEventArgs event fire check

			//

			if ((eventType == EventType.MouseClick && ChartEventsToEnable.EnableChartMouseClickEvent == true) ||
				(eventType == EventType.MouseHover && ChartEventsToEnable.EnableChartMouseHoverEvent == true) ||
				(eventType == EventType.MouseMove && ChartEventsToEnable.EnableChartMouseMoveEvent == true) ||
				(eventType == EventType.MouseWheel && ChartEventsToEnable.EnableChartMouseWheelEvent == true))

			{

				// The enable checks read the eventType field set by the calling handler, not the
				// type parameter.
				VisualChartObject obj = null;

				bool setForBase = false;

				// The hit tests below receive these arguments; annotations are tested from last to
				// first and the first hit ends the search, then title, legend and grid.
				ChartMouseEventArgs e2 = new ChartMouseEventArgs(type, buttonState, p, e.Button, e.Clicks, e.Delta);
				// this goes in reverse order for Annotations so you pick the
				// object on top
				for (int ix = (AnnotationList.Count - 1); ix >= 0; ix--)
				{

					obj = (VisualChartObject)AnnotationList[ix];

					if (obj.IsPointInObject(p, e2))
					{

						setForBase = true;

						break;

					}

				}


				if (setForBase == false && ChartTitle.IsPointInObject(p, e2))
				{

					setForBase = true;

				}


				if (setForBase == false && Legend.IsPointInObject(p, e2))
				{

					setForBase = true;

				}


				if (setForBase == false && Grid.IsPointInObject(p, e2))
				{

					setForBase = true;

				}

				//If the object is not hit by anyone there is no point maintaining its pointer.
				if (setForBase == false)
				{
					// With no object hit, the event reports no sender object and the chart's own
					// type as the sender type.
					e2.Sender = null;
					e2.SenderType = this.GetType();
				}


				FireChartMouseEvent(e2);

			}



			//ChartMarkerEventArgs event fire check

			

			if ((eventType == EventType.MouseClick && ChartEventsToEnable.EnableMarkerMouseClickEvent == true) ||
				(eventType == EventType.MouseHover && ChartEventsToEnable.EnableMarkerMouseHoverEvent == true) ||
				(eventType == EventType.MouseMove && ChartEventsToEnable.EnableMarkerMouseMoveEvent == true) ||
				(eventType == EventType.MouseWheel && ChartEventsToEnable.EnableMarkerMouseWheelEvent == true))

			{

				// marker events are only raised when the grid is hit


				bool setForMarkerEvents = false;

				// Marker events use their own arguments and go to listeners only when the grid
				// reports a hit at the point.
				MarkerMouseEventArgs e3 = new MarkerMouseEventArgs(type, buttonState, p, e.Button, e.Clicks, e.Delta);

				if (setForMarkerEvents == false && Grid.IsPointInObject(p, e3))
				{

					setForMarkerEvents = true;

				}


				if (setForMarkerEvents == true)
				{
					FireMarkerMouseEvent(e3);
				}
				
			}


		}

		// separate events for each type so we know whether the
		// user is handling the event or not before we propagate it


		private void FireChartMouseEvent(ChartMouseEventArgs eventArgs)

		{

			// Each mouse event type has its own event, so only handlers subscribed to that type
			// are called; any other eventType value raises nothing.
			switch (eventType)

			{

				case (EventType.MouseClick):

					if (MouseClickChartEvent != null)
					{
						MouseClickChartEvent.Invoke(this, eventArgs);
					}

					break;


				case (EventType.MouseHover):

					if (MouseHoverChartEvent != null)
					{
						MouseHoverChartEvent.Invoke(this, eventArgs);
					}

					break;


				case (EventType.MouseMove):

					if (MouseMoveChartEvent != null)
					{
						MouseMoveChartEvent.Invoke(this, eventArgs);
					}

					break;


				case (EventType.MouseWheel):

					if (MouseWheelChartEvent != null)
					{
						MouseWheelChartEvent.Invoke(this, eventArgs);
					}

					break;


				default:

					break;

			}

		}

		private void FireMarkerMouseEvent(MarkerMouseEventArgs eventArgs)

		{

			// Same dispatch as FireChartMouseEvent, for the marker events.
			switch (eventType)

			{

				case (EventType.MouseClick):

					if (MouseClickMarkerEvent != null)
					{
						MouseClickMarkerEvent.Invoke(this, eventArgs);
					}

					break;


				case (EventType.MouseHover):

					if (MouseHoverMarkerEvent != null)
					{
						MouseHoverMarkerEvent.Invoke(this, eventArgs);
					}

					break;


				case (EventType.MouseMove):

					if (MouseMoveMarkerEvent != null)
					{
						MouseMoveMarkerEvent.Invoke(this, eventArgs);
					}

					break;


				case (EventType.MouseWheel):

					if (MouseWheelMarkerEvent != null)
					{
						MouseWheelMarkerEvent.Invoke(this, eventArgs);
					}

					break;


				default:

					break;

			}

		}



//Chart Class End
	}

}

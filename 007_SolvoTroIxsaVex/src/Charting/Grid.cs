namespace SolvoTro.IxsaVex.Charting
{
	using System;
	using System.Drawing;
	using System.ComponentModel;
	using System.Collections;
	using System.Drawing.Drawing2D;
	using System.Drawing.Design;
	using System.Windows.Forms;
	using System.Xml;
	using System.Web.UI;

	[DescriptionAttribute("Expand to see the Grid Options"), TypeConverterAttribute(typeof(SolvoTro.IxsaVex.Charting.GridConverter)), Browsable(true)] 
	public class Grid : VisualChartObject
	{
		public Grid() 
		{
			Location = new System.Drawing.Point(50, 60);
			Size = new System.Drawing.Size(475, 300);

			// Initialize our axis list, add predefined axis types to the list.
			// Note that we initialize these axis with IsActive false. We should
			// only have an axis set to IsActive when we know what its 
			// minimum and maximum values should be, so that the spacing
			// can be calculated.
			propBorderLabelList.SetVisualChartObjectBackPointer(this);
			// Each axis is added to the map before its property is read. The getters cast the map
			// entry, so reading an axis first would give null and the IsActive assignment would
			// throw.
			AddAxisToMap(AxisTypes.X); AxisX.IsActive = false;
			AddAxisToMap(AxisTypes.Y); AxisY.IsActive = false;
			AddAxisToMap(AxisTypes.XPrime);	AxisXPrime.IsActive = false;
			AddAxisToMap(AxisTypes.YPrime); AxisYPrime.IsActive = false;
			// Radius is added before Angle so that the angular axis is built around this radial
			// axis, as AddAxisToMap does when Radius is already mapped.
			AddAxisToMap(AxisTypes.Radius); AxisRadial.IsActive = false;
			AddAxisToMap(AxisTypes.Angle); AxisAngular.IsActive = false;
			AddAxisToMap(AxisTypes.Pie); AxisPie.IsActive = false;
			AddAxisToMap(AxisTypes.X3D); Axis3DX.IsActive = false;
			AddAxisToMap(AxisTypes.Y3D); Axis3DY.IsActive = false;
			AddAxisToMap(AxisTypes.Z3D); Axis3DZ.IsActive = false;
			AddAxisToMap(AxisTypes.Radar); AxisRadar.IsActive = false;
			AddAxisToMap(AxisTypes.Funnel); AxisFunnel.IsActive = false;

			// handle the property change event to refresh parameters that depend
			// on these properties
			AxisX.PropertyChangedEvent += new SolvoTro.IxsaVex.Charting.PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);
			AxisXPrime.PropertyChangedEvent += new SolvoTro.IxsaVex.Charting.PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);
			AxisY.PropertyChangedEvent += new SolvoTro.IxsaVex.Charting.PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);
			AxisYPrime.PropertyChangedEvent += new SolvoTro.IxsaVex.Charting.PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);
			AxisRadial.PropertyChangedEvent += new SolvoTro.IxsaVex.Charting.PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);
			AxisRadar.PropertyChangedEvent += new SolvoTro.IxsaVex.Charting.PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);
			AxisFunnel.PropertyChangedEvent += new SolvoTro.IxsaVex.Charting.PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);
			AxisAngular.PropertyChangedEvent += new SolvoTro.IxsaVex.Charting.PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);
			AxisPie.PropertyChangedEvent += new SolvoTro.IxsaVex.Charting.PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);
			Axis3DX.PropertyChangedEvent += new SolvoTro.IxsaVex.Charting.PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);
			Axis3DY.PropertyChangedEvent += new SolvoTro.IxsaVex.Charting.PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);
			Axis3DZ.PropertyChangedEvent += new SolvoTro.IxsaVex.Charting.PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);

			// handle the property change events
			propCage.PropertyChangedEvent += new SolvoTro.IxsaVex.Charting.PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);
			propSurfaceChart.PropertyChangedEvent += new SolvoTro.IxsaVex.Charting.PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);
			propLimitLines.PropertyChangedEvent += new SolvoTro.IxsaVex.Charting.PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);
			// The error bars take the X/X' and Y/Y' axes, so they can only be built after those
			// axes exist. These casts require the four 2D axes to derive from Axis2DLinear.
			propErrorBarX = new ErrorBarX((Axis2DLinear)AxisX, (Axis2DLinear)AxisXPrime);
			propErrorBarX.PropertyChangedEvent += new SolvoTro.IxsaVex.Charting.PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);
			propErrorBarY = new ErrorBarY((Axis2DLinear)AxisY, (Axis2DLinear)AxisYPrime);
			propErrorBarY.PropertyChangedEvent += new SolvoTro.IxsaVex.Charting.PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);
			propAxisBackground.PropertyChangedEvent += new SolvoTro.IxsaVex.Charting.PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);

			// This runs last, once every axis is in the map, so the helper sees the complete set.
			axisListHelper.GridInit(this);
		}

		protected override CoupleToObject GetCoupleToObjectType() { return CoupleToObject.Grid; }

		#region private member variables

		// The filter list to be applied
		//
		internal BorderLabelList propBorderLabelList = new BorderLabelList();

		// Background for grid
		//
		private Background propAxisBackground = new Background();

		// defines whether to paint the background of the axis area
		//
		private bool propAxisBackgroundEnabled = false;

		// Axis margins
		//
		internal int propMarginAxisLeft = 40;
		internal int propMarginAxisRight = 40;
		internal int propMarginAxisTop = 40;
		internal int propMarginAxisBottom = 40;

		// Margin clipping
		//
		internal bool propClipToLeftMargin = true;
		internal bool propClipToRightMargin = true;
		internal bool propClipToTopMargin = true;
		internal bool propClipToBottomMargin = true;

		// Compound axis lists.
		//
		internal AxisXList propAxisXList = new AxisXList();
		internal AxisXPrimeList propAxisXPrimeList = new AxisXPrimeList();
		internal AxisYList propAxisYList = new AxisYList();
		internal AxisYPrimeList propAxisYPrimeList = new AxisYPrimeList();

		// 3D properties
		//
		internal Cage propCage = new Cage();

		// 3D surface properties
		//
		internal SurfaceChart propSurfaceChart = new SurfaceChart();

		// LimitLines properties
		//
		internal LimitLine propLimitLines = new LimitLine();

		// Error bar properties
		//
		internal ErrorBarX propErrorBarX;
		internal ErrorBarY propErrorBarY;

		// tooltip text
		//
		internal string propTooltipText = "Grid";

		// maintain axis list.
		//
		AxisList axisList = new AxisList();

		// VisualGridObj list clipped (the bulk of our graphics)
		//
		internal ArrayList visualGridObjListClip = new ArrayList();

		// VisualGridObj list no clip (Axis needs to be painted outside of clip region)
		//
		internal ArrayList visualAxisList = new ArrayList();

		// VisualGridObj list for trend objects
		//
		internal ArrayList visualGridObjListTrend = new ArrayList();

		// Save matrix
		//
		internal Matrix matrixSaved;

		// start and end data point
		//
		private int startDataPoint = -1;
		private int endDataPoint = -1;

		// some internal objects override base object behavior
		// we set this property so we only do this when GDS is selecting
		// an internal object
		//
		internal bool internalObjectSelected = false;

		// clip regions
		//
		internal Region curGridClipRegion = null;
		internal Region curMarginClipRegion = null;

		// AxisType helper, this object maintains all of the
		// axistype lists which parallel the new simplified
		// axis special types: AxisXListEditor, AxisXPrimeListEditor, 
		// AxisYListEditor, and AxisYPrimeListEditor 
		//
		internal AxisTypeListHelper axisListHelper = new AxisTypeListHelper();

		// link to the chart object. This is set initially by the WebChart chart child object.
		//
		internal Chart chart = null;
		#endregion

		/// <summary>
		/// Get property object - represents the border filter property.
		/// </summary>
		[Editor(typeof(SolvoTro.IxsaVex.Charting.BorderLabelListEditor), typeof(UITypeEditor)),
		Category("Appearance"),
		Description("Press the button to pop up the Border Label list dialog."),
		Browsable(true),
		NotifyParentPropertyAttribute(true), PersistenceMode(PersistenceMode.InnerProperty), DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public BorderLabelList BorderLabelList { get { return propBorderLabelList; } }

		/// <summary>
		/// Get Axis area background object
		/// </summary>
		[Category("Background"),
		Description("Expand to see background properties for the axis area for 2D chart types."),
		Browsable(true),
		NotifyParentPropertyAttribute(true), PersistenceMode(PersistenceMode.InnerProperty), DesignerSerializationVisibility(DesignerSerializationVisibility.Content),
		ReadOnly(true)]
		public Background AxisBackground { get { return propAxisBackground; } }

		/// <summary>
		/// Indicates that the axis background is enabled. By default, it is not enabled.
		/// </summary>
		[Category("Grid"), DefaultValue(false),
		Description("Set to true to paint the background of the axis area for 2D chart types."),
		NotifyParentPropertyAttribute(true), 
		Browsable(true)]
		public bool AxisBackgroundEnabled { get { return propAxisBackgroundEnabled; } set { propAxisBackgroundEnabled = value; FireRecalcLayoutEvent(); } }

		/// <summary>
		/// The start data point to be displayed
		/// </summary>
		[Category("Grid"), DefaultValue(-1),
		Description("Specify the start data point for the data point range to display."),
		NotifyParentPropertyAttribute(true), 
		Browsable(true)]
		public int StartDataPoint { get { return startDataPoint; } set { startDataPoint = value; FireRecalcLayoutEvent(); } }

		/// <summary>
		/// The end data point to be displayed
		/// </summary>
		[Category("Grid"), DefaultValue(-1),
		Description("Specify the end data point for the data point range to display."),
		NotifyParentPropertyAttribute(true), 
		Browsable(true)]
		public int EndDataPoint { get { return endDataPoint; } set { endDataPoint = value; FireRecalcLayoutEvent(); } }

		/// <summary>
		/// The left axis margin
		/// </summary>
		[DefaultValue(40), Category("Grid"),
		Description("Defines the left axis margin."),
		NotifyParentPropertyAttribute(true), 
		Browsable(true)]
		public int MarginAxisLeft { get { return propMarginAxisLeft; } set { propMarginAxisLeft = value; FireRecalcLayoutEvent(); } }

		/// <summary>
		/// The right axis margin
		/// </summary>
		[DefaultValue(40), Category("Grid"),
		Description("Defines the right axis margin."),
		NotifyParentPropertyAttribute(true), 
		Browsable(true)]
		public int MarginAxisRight { get { return propMarginAxisRight; } set { propMarginAxisRight = value; FireRecalcLayoutEvent(); } }


		/// <summary>
		/// The top axis margin
		/// </summary>
		[DefaultValue(40), Category("Grid"),
		Description("Defines the top axis margin."),
		NotifyParentPropertyAttribute(true), 
		Browsable(true)]
		public int MarginAxisTop { get { return propMarginAxisTop; } set { propMarginAxisTop = value; FireRecalcLayoutEvent(); } }


		/// <summary>
		/// The bottom axis margin
		/// </summary>
		[DefaultValue(40), Category("Grid"),
		Description("Defines the bottom axis margin."),
		NotifyParentPropertyAttribute(true), 
		Browsable(true)]
		public int MarginAxisBottom { get { return propMarginAxisBottom; } set { propMarginAxisBottom = value; FireRecalcLayoutEvent(); } }


		/// <summary>
		/// Clip to left margin
		/// </summary>
		[DefaultValue(true), Category("Grid"),
		Description("Set to true to clip series at left margin."),
		NotifyParentPropertyAttribute(true), 
		Browsable(true)]
		public bool ClipToLeftMargin { get { return propClipToLeftMargin; } set { propClipToLeftMargin = value; FireChangedEvent(); } }


		/// <summary>
		/// Clip to right margin
		/// </summary>
		[DefaultValue(true), Category("Grid"),
		Description("Set to true to clip series at right margin."),
		NotifyParentPropertyAttribute(true), 
		Browsable(true)]
		public bool ClipToRightMargin { get { return propClipToRightMargin; } set { propClipToRightMargin = value; FireChangedEvent(); } }


		/// <summary>
		/// Clip to top margin
		/// </summary>
		[DefaultValue(true), Category("Grid"),
		Description("Set to true to clip series at top margin."),
		NotifyParentPropertyAttribute(true), 
		Browsable(true)]
		public bool ClipToTopMargin { get { return propClipToTopMargin; } set { propClipToTopMargin = value; FireChangedEvent(); } }

		/// <summary>
		/// Clip to bottom margin
		/// </summary>
		[DefaultValue(true), Category("Grid"),
		Description("Set to true to clip series at bottom margin."),
		NotifyParentPropertyAttribute(true), 
		Browsable(true)]
		public bool ClipToBottomMargin { get { return propClipToBottomMargin; } set { propClipToBottomMargin = value; FireChangedEvent(); } }

		/// <summary>
		/// The x axis class
		/// </summary>
		/// <value></value>
		[Category("Axis"),
		Description("Expand to see x axis properties."),
		Browsable(true),
		NotifyParentPropertyAttribute(true), PersistenceMode(PersistenceMode.InnerProperty), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
		public AxisX AxisX
		{
			get
			{
				return (AxisX)axisList[AxisTypes.X];
			}
			set
			{
				// A null assignment is ignored, so the slot always keeps an axis.
				if(value != null)
				{
					// The old axis is unhooked before it is replaced, so it no longer raises
					// change events into this grid. Hashtable.Add throws on a duplicate key, so
					// the old entry must be removed first.
					if(axisList.GetAxisMap().Contains(AxisTypes.X))
					{
						// remove property changed handler
						((AxisX)(axisList[AxisTypes.X])).PropertyChangedEvent -= new PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);
						axisList.GetAxisMap().Remove(AxisTypes.X);
					}
					axisList.GetAxisMap().Add(AxisTypes.X, value);
					
					// register propertychanged event
					((AxisX)(axisList[AxisTypes.X])).PropertyChangedEvent += new PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);
					// The helper is re-initialised after the swap so that it refers to the new
					// axis object. This dereferences chart, so SetChartBackPointer must have been
					// called before any axis is assigned.
					axisListHelper.GridInit(this);
										
					// check for any charttype mode change
					chart.chartTypeHelper.ActivateAxis(chart.SeriesDrawingList, this);
				}
			}
		}

		/// <summary>
		/// The xprime axis class
		/// </summary>
		/// <value></value>
		[Category("Axis"),
		Description("Expand to see x prime axis properties."),
		Browsable(true),
		NotifyParentPropertyAttribute(true), PersistenceMode(PersistenceMode.InnerProperty), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
		public AxisXPrime AxisXPrime
		{
			get
			{
				return (AxisXPrime)axisList[AxisTypes.XPrime];
			}
			set
			{
				if(value != null)
				{
					// Same replace sequence as AxisX: unhook, remove, add, rehook, re-initialise
					// the helper, then let the chart type recheck which axes are active.
					if(axisList.GetAxisMap().Contains(AxisTypes.XPrime))
					{
						// remove property changed handler
						((AxisXPrime)(axisList[AxisTypes.XPrime])).PropertyChangedEvent -= new PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);
						axisList.GetAxisMap().Remove(AxisTypes.XPrime);
					}
					axisList.GetAxisMap().Add(AxisTypes.XPrime, value);
					
					// register property changed event
					((AxisXPrime)(axisList[AxisTypes.XPrime])).PropertyChangedEvent += new PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);
					axisListHelper.GridInit(this);
					chart.chartTypeHelper.ActivateAxis(chart.SeriesDrawingList, this);
				}
			}
		}

		
		/// <summary>
		/// Get AxisXList
		/// </summary>
		[Editor(typeof(SolvoTro.IxsaVex.Charting.AxisXListEditor), typeof(UITypeEditor)),
		Category("Appearance"),
		ReadOnly(false),
		Description("Press the button to pop up the AxisXList dialog. Enable new AxisX list items by assigning an available SeriesDrawing's MapToXList property."),
		Browsable(true),
		NotifyParentPropertyAttribute(true), PersistenceMode(PersistenceMode.InnerProperty), DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public AxisXList AxisXList { get { return propAxisXList; } }

		/// <summary>
		/// Get AxisXPrimeList
		/// </summary>
		[Editor(typeof(SolvoTro.IxsaVex.Charting.AxisXPrimeListEditor), typeof(UITypeEditor)),
		Category("Appearance"),
		ReadOnly(false),
		Description("Press the button to pop up the AxisXPrimeList dialog. Enable new AxisXPrime list items by assigning an available SeriesDrawing's MapToXPrimeList property."),
		Browsable(true),
		NotifyParentPropertyAttribute(true), PersistenceMode(PersistenceMode.InnerProperty), DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public AxisXPrimeList AxisXPrimeList { get { return propAxisXPrimeList; } }

		/// <summary>
		/// The y axis class
		/// </summary>
		/// <value></value>
		[Category("Axis"),
		Description("Expand to see y axis properties."),
		Browsable(true),
		NotifyParentPropertyAttribute(true), PersistenceMode(PersistenceMode.InnerProperty), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
		public AxisY AxisY
		{
			get
			{
				return (AxisY)axisList[AxisTypes.Y];
			}
			set
			{
				if(value != null)
				{
					// Same replace sequence as AxisX. A null value is ignored, and chart must
					// already be set.
					if(axisList.GetAxisMap().Contains(AxisTypes.Y))
					{
						// remove property changed handler
						((AxisY)(axisList[AxisTypes.Y])).PropertyChangedEvent -= new PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);
						axisList.GetAxisMap().Remove(AxisTypes.Y);
					}
					axisList.GetAxisMap().Add(AxisTypes.Y, value);
					
					// register property changed event
					((AxisY)(axisList[AxisTypes.Y])).PropertyChangedEvent += new PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);
					axisListHelper.GridInit(this);
					chart.chartTypeHelper.ActivateAxis(chart.SeriesDrawingList, this);
				}
			}
		}

		/// <summary>
		/// The yprime axis class
		/// </summary>
		/// <value></value>
		[Category("Axis"),
		Description("Expand to see y prime axis properties."),
		Browsable(true),
		NotifyParentPropertyAttribute(true), PersistenceMode(PersistenceMode.InnerProperty), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
		public AxisYPrime AxisYPrime
		{
			get
			{
				return (AxisYPrime)axisList[AxisTypes.YPrime];
			}
			set
			{
				if(value != null)
				{
					// Same replace sequence as AxisX. A null value is ignored, and chart must
					// already be set.
					if(axisList.GetAxisMap().Contains(AxisTypes.YPrime))
					{
						// remove property changed handler.
						((AxisYPrime)(axisList[AxisTypes.YPrime])).PropertyChangedEvent -= new PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);
						axisList.GetAxisMap().Remove(AxisTypes.YPrime);
					}
					axisList.GetAxisMap().Add(AxisTypes.YPrime, value);
					
					// register property changed event
					((AxisYPrime)(axisList[AxisTypes.YPrime])).PropertyChangedEvent += new PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);
					axisListHelper.GridInit(this);
					chart.chartTypeHelper.ActivateAxis(chart.SeriesDrawingList, this);
				}
			}
		}

		
		/// <summary>
		/// Get AxisYList
		/// </summary>
		[Editor(typeof(SolvoTro.IxsaVex.Charting.AxisYListEditor), typeof(UITypeEditor)),
		Category("Appearance"),
		ReadOnly(false),
		Description("Press the button to pop up the AxisYList dialog. Enable new AxisY list items by assigning an available SeriesDrawing's MapToYList property."),
		Browsable(true),
		NotifyParentPropertyAttribute(true), PersistenceMode(PersistenceMode.InnerProperty), DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public AxisYList AxisYList { get { return propAxisYList; } }

		
		/// <summary>
		/// Get AxisYPrimeList
		/// </summary>
		[Editor(typeof(SolvoTro.IxsaVex.Charting.AxisYPrimeListEditor), typeof(UITypeEditor)),
		Category("Appearance"),
		ReadOnly(false),
		Description("Press the button to pop up the AxisYPrimeList dialog. Enable new AxisYPrime list items by assigning an available SeriesDrawing's MapToYPrimeList property."),
		Browsable(true),
		NotifyParentPropertyAttribute(true), PersistenceMode(PersistenceMode.InnerProperty), DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public AxisYPrimeList AxisYPrimeList { get { return propAxisYPrimeList; } }


		/// <summary>
		/// The radial axis class
		/// </summary>
		/// <value></value>
		[Category("Axis"), ReadOnly(true),
		Description("Expand to see radial axis properties."),
		Browsable(true),
		NotifyParentPropertyAttribute(true), PersistenceMode(PersistenceMode.InnerProperty), DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public AxisRadial AxisRadial
		{
			get
			{
				return (AxisRadial)axisList[AxisTypes.Radius];
			}
		}

		/// <summary>
		/// The angular axis class
		/// </summary>
		/// <value></value>
		[Category("Axis"), ReadOnly(true),
		Description("Expand to see angular axis properties."),
		Browsable(true),
		NotifyParentPropertyAttribute(true), PersistenceMode(PersistenceMode.InnerProperty), DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public AxisAngular AxisAngular
		{
			get
			{
				return (AxisAngular)axisList[AxisTypes.Angle];
			}
		}

		/// <summary>
		/// The pie axis class
		/// </summary>
		/// <value></value>
		[Category("Axis"), ReadOnly(true),
		Description("Expand to see pie axis properties."),
		Browsable(true),
		NotifyParentPropertyAttribute(true), PersistenceMode(PersistenceMode.InnerProperty), DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public AxisPie AxisPie
		{
			get
			{
				return (AxisPie)axisList[AxisTypes.Pie];
			}
		}

		/// <summary>
		/// X axis 3D.
		/// </summary>
		/// <value></value>
		[Category("Axis"), ReadOnly(true),
		Description("Expand to see 3D x axis properties."),
		Browsable(true),
		NotifyParentPropertyAttribute(true), PersistenceMode(PersistenceMode.InnerProperty), DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public Axis3DX Axis3DX
		{
			get
			{
				return (Axis3DX)axisList[AxisTypes.X3D];
			}
		}

		/// <summary>
		/// Y axis 3D.
		/// </summary>
		/// <value></value>
		[Category("Axis"), ReadOnly(true),
		Description("Expand to see 3D y axis properties."),
		Browsable(true),
		NotifyParentPropertyAttribute(true), PersistenceMode(PersistenceMode.InnerProperty), DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public Axis3DY Axis3DY
		{
			get
			{
				return (Axis3DY)axisList[AxisTypes.Y3D];
			}
		}

		/// <summary>
		/// Z axis 3D.
		/// </summary>
		/// <value></value>
		[Category("Axis"), ReadOnly(true),
		Description("Expand to see 3D z axis properties."),
		Browsable(true),
		NotifyParentPropertyAttribute(true), PersistenceMode(PersistenceMode.InnerProperty), DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public Axis3DZ Axis3DZ
		{
			get
			{
				return (Axis3DZ)axisList[AxisTypes.Z3D];
			}
		}

		/// <summary>
		/// Radar axis 
		/// </summary>
		/// <value></value>
		[Category("Axis"), ReadOnly(true),
		Description("Expand to see Radar axis properties."),
		Browsable(true),
		NotifyParentPropertyAttribute(true), PersistenceMode(PersistenceMode.InnerProperty), DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public AxisRadar AxisRadar
		{
			get
			{
				return (AxisRadar)axisList[AxisTypes.Radar];
			}
		}

		/// <summary>
		/// Funnel axis 
		/// </summary>
		/// <value></value>
		[Category("Axis"), ReadOnly(true),
		Description("Expand to see Funnel axis properties."),
		Browsable(true),
		NotifyParentPropertyAttribute(true), PersistenceMode(PersistenceMode.InnerProperty), DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public AxisFunnel AxisFunnel
		{
			get
			{
				return (AxisFunnel)axisList[AxisTypes.Funnel];
			}
		}

		
		/// <summary>
		/// Get the cage members.
		/// </summary>
		[Category("Cage"), ReadOnly(true),
		Description("Expand to see cage and related 3D properties."),
		Browsable(true),
		NotifyParentPropertyAttribute(true), PersistenceMode(PersistenceMode.InnerProperty), DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public Cage Cage { get { return propCage; } }

		/// <summary>
		/// Get the surface chart properties.
		/// </summary>
		[Category("SurfaceChart"), ReadOnly(true),
		Description("Expand to see properties specific to 3D surface charts."),
		Browsable(true),
		NotifyParentPropertyAttribute(true), PersistenceMode(PersistenceMode.InnerProperty), DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public SurfaceChart SurfaceChart { get { return propSurfaceChart; } }

		
		/// <summary>
		/// Get the limit line properties.
		/// </summary>
		[Category("LimitLines"), ReadOnly(true),
		Description("Expand to see limit line properties."),
		Browsable(true),
		NotifyParentPropertyAttribute(true), PersistenceMode(PersistenceMode.InnerProperty), DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public LimitLine LimitLines { get { return propLimitLines; } }

		
		/// <summary>
		/// Get the error bar x properties.
		/// </summary>
		[Category("ErrorBar"), ReadOnly(true),
		Description("Expand to see x error bar properties."),
		Browsable(true),
		NotifyParentPropertyAttribute(true), PersistenceMode(PersistenceMode.InnerProperty), DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public ErrorBarX ErrorBarX { get { return propErrorBarX; } }

		/// <summary>
		/// Get the error bar y properties.
		/// </summary>
		[Category("ErrorBar"), ReadOnly(true),
		Description("Expand to see y error bar properties."),
		Browsable(true),
		NotifyParentPropertyAttribute(true), PersistenceMode(PersistenceMode.InnerProperty), DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public ErrorBarY ErrorBarY { get { return propErrorBarY; } }


		/// <summary>
		/// Tooltip text
		/// </summary>
		[Category("Data"), DefaultValue("Grid"),
		Description("Indicates the text to display in the popup tooltip."),
		NotifyParentPropertyAttribute(true), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible),
		Browsable(true)]
		public string TooltipText { get { return propTooltipText; } set { propTooltipText = value; } }

		#region coordinate system

		/// <summary>
		/// Save the current transform and move the origin to the grid location.
		/// </summary>
		private void PrepareCoordinateSystem(Graphics g)
		{
			try
			{
				// This stores the caller's transform in a field and does not nest. A second
				// Prepare without a Reset between them would overwrite the saved matrix with the
				// already offset one.
				matrixSaved = g.Transform;
				g.TranslateTransform(Location.X, Location.Y);
			}
			catch(Exception)
			{
			}
		}

		/// <summary>
		/// Restore the transform saved by PrepareCoordinateSystem.
		/// </summary>
		private void ResetCoordinateSystem(Graphics g)
		{
			try
			{
				g.Transform = matrixSaved;
			}
			catch(Exception)
			{
			}
		}

		#endregion

		#region public methods

		/// <summary>
		/// Paint object
		/// </summary>
		public override void Paint(System.Windows.Forms.PaintEventArgs e)
		{
			try
			{
				Graphics g = e.Graphics;

				// base paint
				base.Paint(e);

				// Paint any border labels set to appear 'outside'.
				//
				PrepareCoordinateSystem(g);
				foreach(BorderLabel borderLabel in propBorderLabelList)
				{
					borderLabel.Paint(e);
				}
				ResetCoordinateSystem(g);
            
				// don't render anymore if we don't need to
				if(IsVisible)
				{
					// get current clip
					Region saveClip = g.Clip;

					// set and save clip to include entire grid
					g.SetClip(Rectangle, CombineMode.Intersect);
					Region outerClip = g.Clip;
					g.SetClip(saveClip, CombineMode.Replace);
					
					// define grid area to clip to - 
					// subtract margins from grid rectangle
					Rectangle gridRectangle = Rectangle;
					// Each margin is removed only if clipping is turned on for that side. With all
					// four on and the defaults (40 each) on a 475x300 grid, the inner clip is
					// 395x220 at an offset of 40,40 from the grid origin.
					if(ClipToLeftMargin)
					{
						gridRectangle.X += MarginAxisLeft;
						gridRectangle.Width -= MarginAxisLeft;
					}
					if(ClipToRightMargin)
					{
						gridRectangle.Width -= MarginAxisRight;
					}
					if(ClipToTopMargin)
					{
						gridRectangle.Y += MarginAxisTop;
						gridRectangle.Height -= MarginAxisTop;
					}
					if(ClipToBottomMargin)
					{
						gridRectangle.Height -= MarginAxisBottom;
					}
                
					// set clip region
					g.SetClip(gridRectangle, CombineMode.Intersect);
					Region innerClip = g.Clip;

					// true out our coordinate system
					PrepareCoordinateSystem(g);
					
					// save regions
					curGridClipRegion = outerClip;
					curMarginClipRegion = innerClip;
					
					// draw all drawing objects
					//
					foreach(VisualGridObject gridObj in visualGridObjListClip)
					{
						// Every object gets both regions and the transform that was in place
						// before the grid offset. Each object can then choose margin clipping
						// (innerClip), the whole grid area (outerClip), or the original transform.
						gridObj.Paint(e, outerClip, innerClip, matrixSaved);
					}

					// draw trend objects
					//
					foreach(VisualGridObject gridObj in visualGridObjListTrend)
					{
						gridObj.Paint(e, outerClip, innerClip, matrixSaved);
					}

					// draw axis
					//
					foreach(VisualGridObject gridObj in visualAxisList)
					{
						gridObj.Paint(e, outerClip, innerClip, matrixSaved);
					}
                
					// The transform must be restored before the clip. Both must go back to the
					// caller's state, or later chart objects would paint offset or clipped.
					ResetCoordinateSystem(g);
                
					// restore clip to previous
					g.SetClip(saveClip, CombineMode.Replace);
				}
			}
			catch(Exception)
			{
			}
			finally
			{
				curGridClipRegion = null;
				curMarginClipRegion = null;
			}
		}

		#endregion

		#region axis methods

		/// <summary>
		/// Get only the active axis pointers from the map 
		/// </summary>
		internal ArrayList GetActiveAxes()
		{
			ArrayList retList = new ArrayList();
			foreach(AxisBase axis in axisList.GetAxisMap().Values)
			{
				if(axis.IsActive)
				{
					retList.Add(axis);
				}
			}
			return retList;
		}

		/// <summary>
		/// Deactivate all axis
		/// </summary>
		internal void DeactivateAllAxis()
		{
			foreach(AxisBase axis in axisList.GetAxisMap().Values)
			{
				axis.IsActive = false;
			}
		}

		/// <summary>
		/// Activate a set of axis. This method is called during the 
		/// Calculate() method.
		/// </summary>
		internal void ActivateRequiredAxis(ArrayList axisTypeList)
		{
			AxisBase axisBase;
			
			foreach(AxisTypes axisType in axisTypeList)
			{
				// verify that the axis is defined in our map, if not add it
				//
				if(!axisList.GetAxisMap().Contains(axisType))
				{
					AddAxisToMap(axisType);
				}

				// fetch the underlying axis object and set it to active
				//
				axisBase = (AxisBase)axisList.GetAxisMap()[axisType];
				if(axisBase != null)
				{
					axisBase.IsActive = true;
				}
			}
		}

		/// <summary>
		/// Activate an axis
		/// </summary>
		internal void ActivateAxis(AxisTypes axisType)
		{
			if(!axisList.GetAxisMap().Contains(axisType))
			{
				AddAxisToMap(axisType);
			}
			AxisBase axis = (AxisBase)axisList.GetAxisMap()[axisType];
			if(axis != null)
			{
				axis.IsActive = true;
			}
		}

		/// <summary>
		/// Deactivate an axis
		/// </summary>
		internal void DectivateAxis(AxisTypes axisType)
		{
			// The Hashtable indexer returns null for a missing key, so deactivating an unmapped
			// type does nothing.
			AxisBase axis = (AxisBase)axisList.GetAxisMap()[axisType];
			if(axis != null)
			{
				axis.IsActive = false;
			}
		}

		/// <summary>
		/// Add an axis to the axis list. This method must be called before
		/// an axis is to be use in grid processing.
		/// </summary>
		internal void AddAxisToMap(AxisTypes axisType)
		{
			// verify that not already mapped
			if(!axisList.GetAxisMap().Contains(axisType))
			{
				AxisBase axisBase = null;
				switch(axisType)
				{
				case AxisTypes.X:
					axisBase = new AxisX();
					break;
				case AxisTypes.Y:
					axisBase = new AxisY();
					break;
				case AxisTypes.XPrime:
					axisBase = new AxisXPrime();
					break;
				case AxisTypes.YPrime:
					axisBase = new AxisYPrime();
					break;
				case AxisTypes.Radius:
					axisBase = new AxisRadial();
					break;
				// An angular axis is tied to the radial axis when one is already mapped. If it is
				// not, the angular axis is built standalone and stays unlinked even if a radial
				// axis is added later.
				case AxisTypes.Angle:
					// use axis radial if it exists
					//
					if(axisList.GetAxisMap().Contains(AxisTypes.Radius))
					{
						axisBase = new AxisAngular(axisList[AxisTypes.Radius] as AxisRadial);
					}
					else
					{
						axisBase = new AxisAngular();
					}
					break;
				case AxisTypes.Pie:
					axisBase = new AxisPie();
					break;
				case AxisTypes.X3D:
					axisBase = new Axis3DX();
					break;
				case AxisTypes.Y3D:
					axisBase = new Axis3DY();
					break;
				case AxisTypes.Z3D:
					axisBase = new Axis3DZ();
					break;
				case AxisTypes.Radar:
					axisBase = new AxisRadar();
					break;
				case AxisTypes.Funnel:
					axisBase = new AxisFunnel();
					break;
				}
				// An unknown axis type creates nothing and leaves the map unchanged. Callers then
				// read null from the map and skip it.
				if(axisBase != null)
				{
					axisList.GetAxisMap().Add(axisType, axisBase);
				}
			}
		}

		/// <summary>
		/// Prepare for graphics painting by setting active axis up for drawing.
		/// </summary>
		internal void PrepareActiveAxisCoordinateSystem()
		{
			try
			{
				// get axis rectangle
				Rectangle rect = GetAxisRectangle();
          
				// foreach active axis
				foreach(AxisBase axis in axisList.GetAxisMap().Values)
				{
					// Only active axes are mapped to the current axis rectangle. The helper then
					// lays out the compound axis lists relative to the same rectangle.
					if(axis.IsActive)
					{
						axis.PrepareAxisCoordinateSystem(rect);
						axisListHelper.PrepareAxisCoordinateSystem(axis, rect, AxisYList, AxisXList, AxisYPrimeList, AxisXPrimeList);
					}
				}
			}
			catch(Exception)
			{
			}
		}

        
		/// <summary>
		/// Reconcile active axis to data -
		/// </summary>
		internal void ReconcileActiveAxisToData(SeriesDrawingCollection seriesDrawingList, ChartTypeBase chartTypeHelper)
		{
			try
			{
				// foreach active axis			
				foreach(AxisBase axis in axisList.GetAxisMap().Values)
				{
					if(axis.IsActive)
					{
						// The data point range is passed to each active axis and to the compound
						// lists, so the axis scales follow only the displayed range.
						axis.ReconcileAxisToData(seriesDrawingList, chartTypeHelper, startDataPoint, endDataPoint);
						axisListHelper.ReconcileAxisToData(axis, seriesDrawingList, chartTypeHelper, startDataPoint, endDataPoint, AxisYList, AxisXList, AxisYPrimeList, AxisXPrimeList);
					}
				}
			}
			catch(Exception)
			{
			}
		}

		/// <summary>
		/// Generate the grid drawing objects
		/// </summary>
		internal void GenerateGridDrawingObjects(SeriesDrawingCollection seriesDrawingList, ChartTypeBase chartTypeHelper)
		{
			// prepare error values if any
			//
			PrepareErrorValues(seriesDrawingList, chartTypeHelper);

			// clear gridobj list
			visualGridObjListClip.RemoveRange(0, visualGridObjListClip.Count);
			visualGridObjListTrend.RemoveRange(0, visualGridObjListTrend.Count);

			// clear axis list
			visualAxisList.RemoveRange(0, visualAxisList.Count);

			// get trend lines for supported chart types
			//
			if(ChartTypeSupportsTrend())
			{
				AxisTypes yAxisTypeToUse;
				AxisTypes xAxisTypeToUse;
				foreach(SeriesDrawing drawing in seriesDrawingList)
				{
					// verify this series has been reconciled
					if(drawing.IsReconciled)
					{
						// determine which axis this series belongs to
						yAxisTypeToUse = AxisTypes.Y;
						xAxisTypeToUse = AxisTypes.X;
						// A series mapped to a prime axis uses that axis for its trend. Its trend
						// is computed in the chosen X axis mode.
						if(drawing.MapToYPrime) { yAxisTypeToUse = AxisTypes.YPrime; }
						if(drawing.MapToXPrime) 
						{ 
							xAxisTypeToUse = AxisTypes.XPrime;
							drawing.VerifyTrendObjCalulations(startDataPoint, endDataPoint, AxisXPrime.AxisMode);
						}
						else
						{
							drawing.VerifyTrendObjCalulations(startDataPoint, endDataPoint, AxisX.AxisMode);
						}

						// generate the trend drawing objects for this series
						//
						drawing.GenerateTrendDrawingObjects(visualGridObjListTrend, 
							(AxisX)axisList[xAxisTypeToUse], (AxisY)axisList[yAxisTypeToUse]);

					}
				}
			}

			// create drawing objects based upon the type of chart
			//
			chartTypeHelper.GenerateGridDrawingObjects(this, 
				seriesDrawingList, axisList.GetAxisMap(), visualGridObjListClip, startDataPoint, endDataPoint);

			// create drawing objects for each active axis
			foreach(AxisBase axis in axisList.GetAxisMap().Values)
			{
				if(axis.IsActive)
				{
					// create drawing objects for this axis
					axis.GenerateDrawingObjects(visualGridObjListClip, visualAxisList, axisList.GetAxisMap());

					// new axisTypes handling
					//
					axisListHelper.GenerateDrawingObjects(visualGridObjListClip, visualAxisList, axisList.GetAxisMap(),
						 axis, AxisYList, AxisXList, AxisYPrimeList, AxisXPrimeList, chart.SeriesDrawingList);
				}
			}

			// add any user created LimitLines objects (only supported on Axis2DLinear axis [x,xprime,y,yprime])
			//
			LimitLines.GenerateDrawingObjects( visualGridObjListTrend, visualGridObjListClip, 
				(AxisX)axisList[AxisTypes.X], (AxisY)axisList[AxisTypes.Y] );

			// if axis background created, add an objecy
			//
			if(AxisBackgroundEnabled && chartTypeHelper.DoesSupportAxisBackground())
			{
				chartTypeHelper.GenerateAxisBackgroundDrawingObjects(this, visualGridObjListClip);
			}
		}

		/// <summary>
		/// Returns true if the supplied charttype supports trend
		/// </summary>
		private bool ChartTypeSupportsTrend()
		{
			bool retValue = false;

			// only these 2D chart types support trend
			switch(chart.ChartType)
			{
				case ChartType.Area2D: 	
				case ChartType.AreaStacked2D:
				case ChartType.AreaStackedFloating2D:
				case ChartType.Bar2D:
				case ChartType.Bar2DHorizontal:
				case ChartType.BarStacked2D:
				case ChartType.BarStacked2DHorizontal:
				case ChartType.BarStackedFloating2D:
				case ChartType.BarStackedFloating2DHorizontal:
				case ChartType.Bubble2D:
				case ChartType.CandleStick2D:
				case ChartType.Gantt2D:
				case ChartType.HighLow2D:
				case ChartType.Line2D:
				case ChartType.Range2D:
				case ChartType.Scatter2D:
				case ChartType.Volume2D:
					retValue = true;
					break;
				default:
					retValue = false;
					break;
			}

			return retValue;
		}

		//---------------------------------------------------------------------
		// This method finds the x,y coordinate from a generated gridObj
		// which has been created for the SeriesDrawing/dataPoint
		// specified and is of type SeriesLine. It assumes that drawing objects
		// have been created for this grid.
		public PointF FindMarkSymbolPoint(SeriesDrawing seriesDrawing, int dataPoint)
		{
			// If no marker matches, the method returns (0,0). Callers cannot tell this apart from
			// a real point at the grid origin.
			PointF retPoint = new PointF(0,0);
			bool blnFound = false;
			
			// enumerate the drawing objects looking for matches
			//
			foreach(VisualGridObject gridObj in visualGridObjListClip)
			{
				// is it a SeriesMarkerBase visual object
				//
				if(gridObj is SeriesMarkerBase)
				{
					// is this for the proper seriesDrawing
					//
					if(((SeriesMarkerBase)gridObj).seriesDrawing == seriesDrawing)
					{
						// enumerate the markerList to verify
						//
						foreach(MarkerBase marker in ((SeriesMarkerBase)gridObj).markerList)
						{
							if(marker.DataPoint == dataPoint)
							{
								// found it
								//
								retPoint = marker.GetSymbolPoint();
								blnFound = true;
								break;
							}
						}
					}
					// found it already
					//
					if(blnFound) { break; }
				}
				
			}
			
			// return the point
			//
			return retPoint;
		}

		/// <summary>
		/// Prepare Error values
		/// </summary>
		internal void PrepareErrorValues(SeriesDrawingCollection seriesDrawingList, ChartTypeBase chartTypeHelper)
		{
			// if error values exist - clear them and regenerate
			foreach(SeriesDrawing drawing in seriesDrawingList)
			{
				// Old error values are cleared on every pass, so a disabled error bar leaves no
				// stale values behind.
				drawing.ClearAllErrorValues();
			}

			// set flags
			bool blnStandardX = false; 
			bool blnStandardDeviationX = false; 
			bool blnStandardY = false; 
			bool blnStandardDeviationY = false; 

			// now prepare error values
			//
			if(ErrorBarX.IsEnabled())
			{
				// Per axis, only the Standard and StandardDeviation types set a flag, and at most
				// one of them can be set. Any other type produces no error values.
				if(ErrorBarType.Standard == ErrorBarX.ErrorBarType)
				{
					blnStandardX = true;
				}
				else if(ErrorBarType.StandardDeviation == ErrorBarX.ErrorBarType)
				{
					blnStandardDeviationX = true;
				}
			}
			if(ErrorBarY.IsEnabled())
			{
				if(ErrorBarType.Standard == ErrorBarY.ErrorBarType)
				{
					blnStandardY = true;
				}
				else if(ErrorBarType.StandardDeviation == ErrorBarY.ErrorBarType)
				{
					blnStandardDeviationY = true;
				}
			}
			
			// perform the work
			//
			if(blnStandardX)
			{
				foreach(SeriesDrawing drawing in seriesDrawingList)
				{
					drawing.GenerateStandardError(SeriesData.SeriesComponent.X, chartTypeHelper, 
						startDataPoint, endDataPoint);
				}
			}
			if(blnStandardY)
			{
				foreach(SeriesDrawing drawing in seriesDrawingList)
				{
					drawing.GenerateStandardError(SeriesData.SeriesComponent.Y, chartTypeHelper, 
						startDataPoint, endDataPoint);
				}
			}
			if(blnStandardDeviationY)
			{
				foreach(SeriesDrawing drawing in seriesDrawingList)
				{
					drawing.GenerateStandardDeviationError(SeriesData.SeriesComponent.Y, chartTypeHelper, 
						startDataPoint, endDataPoint);
				}				
			}
			if(blnStandardDeviationX)
			{
				foreach(SeriesDrawing drawing in seriesDrawingList)
				{
					drawing.GenerateStandardDeviationError(SeriesData.SeriesComponent.X, chartTypeHelper, 
						startDataPoint, endDataPoint);
				}				
			}
		}

		/// <summary>
		/// Get the axis rectangle corresponding to this grid
		/// </summary>
		internal Rectangle GetAxisRectangle()
		{
			// Generate rectangle based upon grid parameters
			// use global coordinates
			Point axisRectLocation = new Point(propMarginAxisLeft, propMarginAxisTop);
			// Each side is floored at 2 pixels, so margins larger than the grid still give a
			// usable rectangle. For example, a width of 60 with 40+40 margins gives max(2, -20) =
			// 2. The location is relative to the grid origin, not the chart.
			Size axisRectSize = new Size(
				Math.Max(2, Size.Width - (propMarginAxisLeft + propMarginAxisRight)), 
				Math.Max(2, Size.Height - (propMarginAxisBottom + propMarginAxisTop)));
			Rectangle axisRect = new Rectangle(axisRectLocation, axisRectSize);

			return axisRect;
		}

		/// <summary>
		/// Get an axis object by AxisType. An axis newly added to the map starts inactive.
		/// </summary>
		internal AxisBase GetAxis(AxisTypes axisType)
		{
			bool added = false;

			// verify that the axis is defined in our map, if not add it
			//
			if(!axisList.GetAxisMap().Contains(axisType))
			{
				AddAxisToMap(axisType);
				added = true;
			}

			// get the axis
			//
			AxisBase axisBase = (AxisBase)axisList.GetAxisMap()[axisType];
			if(axisBase != null)
			{
				// a newly added axis is not active yet
				//
				if(added)
				{
					axisBase.IsActive = false;
				}
			}
			return axisBase;
		}

		/// <summary>
		/// Get the axis map from the grid.
		/// </summary>
		internal Hashtable GetAxisMap()
		{
			// This returns the live map, not a copy. Changes made through it affect the grid
			// directly.
			return axisList.GetAxisMap();
		}
		#endregion

		#region overridden PropertyObject/VisualChartObject methods
		protected override void PostHandleSizeChanged()
		{
			// new size - recalculate layout
			FireRecalcLayoutEvent();
		}

		/// <summary>
		/// Overridden, we select()="false", so let the parent know so it doesn't unselect this
		/// but always give us the mouse signal .. since we are hugely inside a parent, we will
		/// never get WantsMouseEvent() = true...
		/// </summary>
		public override bool IsPointInObject(Point p) 
		{
			// Each plain hit test clears the internal selection flag. After this, WantsMouseEvent
			// returns false and the base selection graphics paint again until something sets the
			// flag.
			internalObjectSelected = false;
			bool retValue = base.IsPointInObject(p);
			return retValue;
		}

		//---------------------------------------------------------------------
		// Check whether the point hits one of the internal drawing objects
		//
		internal bool IsPointInInternalObject(Point p)
		{
			bool retValue = false;
            
			// check the graphics drawing objects first
			//
			for(int i = visualGridObjListClip.Count-1; i >= 0; i--)
			{
				VisualGridObject gridObj = (VisualGridObject)visualGridObjListClip[i];
				if(gridObj.IsPointInObject(p))
				{
					retValue = true; 
					break;
				}
			}

			// check the axis drawing objects
			//
			if(!retValue)
			{
				for(int i = visualAxisList.Count-1; i >= 0; i--)
				{
					VisualGridObject gridObj = (VisualGridObject)visualAxisList[i];
					if(gridObj.IsPointInObject(p))
					{
						retValue = true; 
						break;
					}
				}
			}

			return retValue; 
		}

        
		//---------------------------------------------------------------------
		// Overridden, check the internal drawing objects first
		//
		public override bool IsPointInObject(Point p, ChartMouseEventArgs chartArgs)
		{
			// Returns true whenever the point lies inside the grid rectangle, even if no axis or
			// drawing object is hit. Finding an inner object only decides which details end up in
			// chartArgs.
			bool retValue = false;
            
			// base check
			if(base.IsPointInObject(p)) 
			{
				retValue = true;
				bool found = false;

				// convert point to grid coordinates
				Point gridPt = ChartToGridCoords(p);
				chartArgs.GridPoint = gridPt;

				// get the axis value
				ChartMouseEventArgs axisArgs = new ChartMouseEventArgs();
				Point axisPt = new Point(1,1);
				// Axis objects are tested with gridPt, because they are drawn in grid
				// coordinates. Every axis object is tested and none breaks the
				// loop, so the last axis hit decides the values.
				foreach(VisualGridObject gridObj in visualAxisList)
				{
					// set MouseRectangle with initial value
					if(gridObj.IsPointInObject(gridPt, chartArgs)) { found = true; axisArgs = chartArgs; axisPt = gridPt; }
				}
				// replace args with axis specific values
				if(found)
				{
					chartArgs = axisArgs;
					p = axisPt;
				}
                
				// check the graphics drawing objects first
				// the link, tooltip, and mouserectangle members are overwritted after each
				// check, so the last one takes precedence
				// keep checking - the data point info is accumulating
				//
				if(!found)
				{
					// Each 3D object in the list is tested in turn. The loop stops at the first
					// one hit, and 2D objects are never checked here.
					foreach(VisualGridObject gridObj in visualGridObjListClip)
					{
						if(gridObj is VisualGridObject3D)
						{
							// set MouseRectangle with initial value
							if(!gridObj.IsPointInObject(gridPt, chartArgs)) { continue; }
							found = true;
							break;
						}
					}
				}
                
				// get the axis values prototype
				if(!found)
				{
					chartArgs.Sender = this;
					chartArgs.SenderType = GetType();
					GetAxisValues(gridPt, chartArgs.AxisValues, null);
				}
			}
			return retValue; 
		}

		//---------------------------------------------------------------------
		// Overridden, check the internal drawing objects first
		//
		public override bool IsPointInObject(Point p, MarkerMouseEventArgs markerArgs)
		{
			// base check
			bool retValue = base.IsPointInObject(p);
			bool found = false;

			// convert point to grid coordinates
			Point gridPt = ChartToGridCoords(p);

			// check the graphics drawing objects first
			// the link, tooltip, and mouserectangle members are overwritted after each
			// check, so the last one takes precedence
			// keep checking - the data point info is accumulating
			//
			MarkerMouseEventArgs mouseArgs = new MarkerMouseEventArgs();
			Point mousePt = new Point(1,1);
			if(retValue)
			{
				// The point is first converted to grid coordinates, because the series objects are
				// tested in grid space. Every object is tested in turn, and per the note above the
				// event args accumulate data point info, with the last hit taking precedence.
				foreach(VisualGridObject gridObj in visualGridObjListClip)
				{
					// set MouseRectangle with initial value
					if(gridObj.IsPointInObject(gridPt, markerArgs)) { found = true; mouseArgs = markerArgs; mousePt = gridPt; }
				}
			}
			// replace args with low priority args
			if(found)
			{
				markerArgs = mouseArgs;
				p = mousePt;
			}
            
			// Unlike the chart-args overload, this returns whether an inner object was hit, not
			// whether the point is inside the grid. A point inside the grid that misses every
			// marker gives false.
			return found;
		}

		//---------------------------------------------------------------------
		// Get the axis values for a given point. This function is used to
		// get the axis values for a point when a seriesDrawing doesn't
		// exist. This happens when we are trying to retrieve x,y, of the chart
		// but not of series which haven't been defined.
		internal void GetAxisValues(Point pt, EventAxisValues axisValues, SeriesDrawing seriesDrawing)
		{
			// enumerate the axis
			foreach(AxisBase axis in axisList.GetAxisMap().Values)
			{
				if(axis.IsActive)
				{
					switch(axis.GetAxisType())
					{
						// 3D, radar and funnel axes have no point-to-value mapping here. They
						// leave axisValues untouched.
						case AxisTypes.X3D:
							break;

						case AxisTypes.Y3D:
							break;

						case AxisTypes.Z3D:
							break;

						case AxisTypes.Radar:
							break;

						case AxisTypes.Funnel:
							break;

						case AxisTypes.X:
							// X and Y also serve the chart-level query: with no series (null),
							// they always report a value. With a series, they report only if the
							// series belongs to them.
							if(seriesDrawing != null && !axis.DoesSeriesBelongToAxis(seriesDrawing)) { break; }
							axisValues.XValue = axis.TransformToValue(pt);
							break;

						case AxisTypes.XPrime:
							// Prime axes report only for a series that is mapped to them. A null
							// series never gets a prime value, so a chart-level query sees only
							// the primary X and Y values.
							if(seriesDrawing == null || !axis.DoesSeriesBelongToAxis(seriesDrawing)) { break; }
							axisValues.XValue = axis.TransformToValue(pt);
							break;
						case AxisTypes.Y:
							if(seriesDrawing != null && !axis.DoesSeriesBelongToAxis(seriesDrawing)) { break; }
							axisValues.YValue = axis.TransformToValue(pt);
							break;

						case AxisTypes.YPrime:
							if(seriesDrawing == null || !axis.DoesSeriesBelongToAxis(seriesDrawing)) { break; }
							axisValues.YValue = axis.TransformToValue(pt);
							break;

						// Radius and angle report without any series check. Every active polar
						// axis answers for any point.
						case AxisTypes.Radius:
							axisValues.RadValue = axis.TransformToValue(pt);
							break;

						case AxisTypes.Angle:
							axisValues.AngValue = axis.TransformToValue(pt);
							break;

						case AxisTypes.Pie:
							axisValues.YValue = axis.TransformToValue(pt);
							break;

						default:
							break;
					}
				}
			}
		}
		#endregion

		#region extended VisualChartObject methods

		/// <summary>
		/// Get mouse events for point?
		/// </summary>
		public override bool WantsMouseEvent(MouseEventArgs e, Point p)
		{
			// Mouse events are wanted only while an internal object is selected. Otherwise the
			// parent's normal handling applies.
			if(internalObjectSelected)
			{
				return true;
			}
			return false;
		}

		/// <summary>
		/// Draw our selection graphics. If internal selection graphics, skip the base painting
		/// </summary>
		public override void PaintSelectionGraphics(PaintEventArgs e)
		{
			// When an internal object is selected, that object draws its own selection. Painting
			// the grid's selection frame too would show two selections.
			if(internalObjectSelected)
			{
				return;
			}
			base.PaintSelectionGraphics(e);
			return;
		}
		#endregion

		#region placeholder methods


		/// <summary>
		/// Convert coordinates from chart to grid.
		/// </summary>
		/// <returns></returns>
		internal Point ChartToGridCoords(Point chartPt)
		{
			// The chart-to-grid and grid-to-chart conversions only subtract or add Location. For
			// example, with the grid at (50,60), chart point (100,100) becomes grid point (50,40).
			return new Point() {X = chartPt.X - Location.X, Y = chartPt.Y - Location.Y};
		}

		/// <summary>
		/// Convert coordinates from chart to grid.
		/// </summary>
		/// <returns></returns>
		internal PointF ChartToGridCoords(PointF chartPt)
		{
			return new PointF() {X = chartPt.X - Location.X, Y = chartPt.Y - Location.Y};
		}

		/// <summary>
		/// Convert coordinates from grid to chart.
		/// </summary>
		/// <returns></returns>
		internal Point GridToChartCoords(Point gridPt)
		{
			return new Point() {X = gridPt.X + Location.X, Y = gridPt.Y + Location.Y};
		}

		/// <summary>
		/// Convert coordinates from grid to chart.
		/// </summary>
		/// <returns></returns>
		internal PointF GridToChartCoords(PointF gridPt)
		{
			return new PointF() {X = gridPt.X + Location.X, Y = gridPt.Y + Location.Y};
		}

		/// <summary>
		/// set the chart backpointer
		/// </summary>
		/// <param name="chart">The webchart backpointer.</param>
		/// <returns></returns>
		internal  void SetChartBackPointer(Chart chart) {this.chart = chart; }

		#endregion

		#region template serialization and deserialization - grid and all child objects
		protected override void SerializeToElement(XmlTextWriter writer, TemplateFlags flags)
		{
			try
			{
				// Elements are written in a fixed sequence, and SerializeFromElement reads them
				// back with ReadElementString in the same sequence. Adding, removing or reordering
				// an element here needs the same change there.
				base.SerializeToElement(writer, flags);

				// Grid specific properties
				//
				writer.WriteElementString("startDataPoint", StartDataPoint.ToString());
				writer.WriteElementString("endDataPoint", EndDataPoint.ToString());

				writer.WriteElementString("marginAxisLeft", MarginAxisLeft.ToString());
				writer.WriteElementString("marginAxisRight", MarginAxisRight.ToString());
				writer.WriteElementString("marginAxisTop", MarginAxisTop.ToString());
				writer.WriteElementString("marginAxisBottom", MarginAxisBottom.ToString());

				ErrorBarX.SerializeToTemplate(writer, flags, "errorBarX");
				ErrorBarY.SerializeToTemplate(writer, flags, "errorBarY");
				LimitLines.SerializeToTemplate(writer, flags, "limitLines");
				AxisX.SerializeToTemplate(writer, flags, "axisX");
				AxisXPrime.SerializeToTemplate(writer, flags, "axisXPrime");
				AxisY.SerializeToTemplate(writer, flags, "axisY");
				AxisYPrime.SerializeToTemplate(writer, flags, "axisYPrime");
				AxisRadial.SerializeToTemplate(writer, flags, "axisRadial");
				AxisAngular.SerializeToTemplate(writer, flags, "axisAngular");
				AxisPie.SerializeToTemplate(writer, flags, "axisPie");
				Axis3DX.SerializeToTemplate(writer, flags, "axis3DX");
				Axis3DY.SerializeToTemplate(writer, flags, "axis3DY");
				Axis3DZ.SerializeToTemplate(writer, flags, "axis3DZ");
				Cage.SerializeToTemplate(writer, flags, "cage");
				SurfaceChart.SerializeToTemplate(writer, flags, "surfaceChart");
			}
			catch(Exception)
			{
			}
		}

		protected override void SerializeFromElement(XmlTextReader reader, TemplateFlags flags)
		{
			try
			{
				base.SerializeFromElement(reader, flags);

				// Grid properties
				//
				StartDataPoint = Convert.ToInt32(reader.ReadElementString("startDataPoint"));
				EndDataPoint = Convert.ToInt32(reader.ReadElementString("endDataPoint"));

				// The setters are used instead of the fields, so every margin loaded also fires a
				// layout recalculation.
				MarginAxisLeft = Convert.ToInt32(reader.ReadElementString("marginAxisLeft"));
				MarginAxisRight = Convert.ToInt32(reader.ReadElementString("marginAxisRight"));
				MarginAxisTop = Convert.ToInt32(reader.ReadElementString("marginAxisTop"));
				MarginAxisBottom = Convert.ToInt32(reader.ReadElementString("marginAxisBottom"));
				
				ErrorBarX.SerializeFromTemplate(reader, flags, "errorBarX");
				ErrorBarY.SerializeFromTemplate(reader, flags, "errorBarY");
				LimitLines.SerializeFromTemplate(reader, flags, "limitLines");
				AxisX.SerializeFromTemplate(reader, flags, "axisX");
				AxisXPrime.SerializeFromTemplate(reader, flags, "axisXPrime");
				AxisY.SerializeFromTemplate(reader, flags, "axisY");
				AxisYPrime.SerializeFromTemplate(reader, flags, "axisYPrime");
				AxisRadial.SerializeFromTemplate(reader, flags, "axisRadial");
				AxisAngular.SerializeFromTemplate(reader, flags, "axisAngular");
				AxisPie.SerializeFromTemplate(reader, flags, "axisPie");
				Axis3DX.SerializeFromTemplate(reader, flags, "axis3DX");
				Axis3DY.SerializeFromTemplate(reader, flags, "axis3DY");
				Axis3DZ.SerializeFromTemplate(reader, flags, "axis3DZ");
				Cage.SerializeFromTemplate(reader, flags, "cage");
				SurfaceChart.SerializeFromTemplate(reader, flags, "surfaceChart");
			}
			catch(Exception)
			{
			}
		}

		protected override void WriteToXmlNode(XmlDocument doc, TemplateFlags flags, XmlElement element)
		{
			try
			{
				XmlNode propNode = null;
            
				// if ignore grid flag isn't set, persist grid properties!
				//
				if(!flags.IgnoreGrid)
				{
					base.WriteToXmlNodeWithIgnore(doc, flags, element, flags.IgnoreGridSize, flags.IgnoreGridLocation);

					// A property is written only if XmlHelper does not report it as ignorable for
					// its default value. ReadFromXmlNode matches this by reading each element only
					// when it exists.
					if(!XmlHelper.IgnoreDefaultValue(flags, this, "TooltipText")) {XmlHelper.WriteElementString(doc, element, "tooltipText", TooltipText.ToString()); }
					if(!XmlHelper.IgnoreDefaultValue(flags, this, "StartDataPoint")) {XmlHelper.WriteElementString(doc, element, "startDataPoint", StartDataPoint.ToString()); }
					if(!XmlHelper.IgnoreDefaultValue(flags, this, "EndDataPoint")) {XmlHelper.WriteElementString(doc, element, "endDataPoint", EndDataPoint.ToString()); }
					if(!XmlHelper.IgnoreDefaultValue(flags, this, "MarginAxisLeft")) {XmlHelper.WriteElementString(doc, element, "marginAxisLeft", MarginAxisLeft.ToString()); }
					if(!XmlHelper.IgnoreDefaultValue(flags, this, "MarginAxisRight")) {XmlHelper.WriteElementString(doc, element, "marginAxisRight", MarginAxisRight.ToString()); }
					if(!XmlHelper.IgnoreDefaultValue(flags, this, "MarginAxisTop")) {XmlHelper.WriteElementString(doc, element, "marginAxisTop", MarginAxisTop.ToString()); }
					if(!XmlHelper.IgnoreDefaultValue(flags, this, "MarginAxisBottom")) {XmlHelper.WriteElementString(doc, element, "marginAxisBottom", MarginAxisBottom.ToString()); }
					if(!XmlHelper.IgnoreDefaultValue(flags, this, "ClipToLeftMargin")) {XmlHelper.WriteElementString(doc, element, "clipToLeftMargin", ClipToLeftMargin.ToString()); }
					if(!XmlHelper.IgnoreDefaultValue(flags, this, "ClipToRightMargin")) {XmlHelper.WriteElementString(doc, element, "clipToRightMargin", ClipToRightMargin.ToString()); }
					if(!XmlHelper.IgnoreDefaultValue(flags, this, "ClipToTopMargin")) {XmlHelper.WriteElementString(doc, element, "clipToTopMargin", ClipToTopMargin.ToString()); }
					if(!XmlHelper.IgnoreDefaultValue(flags, this, "ClipToBottomMargin")) {XmlHelper.WriteElementString(doc, element, "clipToBottomMargin", ClipToBottomMargin.ToString()); }
					if(!XmlHelper.IgnoreDefaultValue(flags, this, "AxisBackgroundEnabled")) {XmlHelper.WriteElementString(doc, element, "axisBackgroundEnabled", AxisBackgroundEnabled.ToString()); }
					propNode = ErrorBarX.WriteProperties(doc, flags, "errorBarX");
					if(propNode != null) { element.AppendChild(propNode); }
					propNode = ErrorBarY.WriteProperties(doc, flags, "errorBarY");
					if(propNode != null) { element.AppendChild(propNode); }
					propNode = LimitLines.WriteProperties(doc, flags, "limitLines");
					if(propNode != null) { element.AppendChild(propNode); }
					propNode = SurfaceChart.WriteProperties(doc, flags, "surfaceChart");
					if(propNode != null) { element.AppendChild(propNode); }
					propNode = Cage.WriteProperties(doc, flags, "cage");
					if(propNode != null) { element.AppendChild(propNode); }
					propNode = AxisBackground.WriteProperties(doc, flags, "axisBackground");
					if(propNode != null) { element.AppendChild(propNode); }
					propNode = BorderLabelList.WriteProperties(doc, flags, "borderLabelList");
					if(propNode != null) { element.AppendChild(propNode); }
				}
            
				// these are not grid specific properties
				//
				propNode = AxisX.WriteProperties(doc, flags, "axisX");
				if(propNode != null) { element.AppendChild(propNode); }
				propNode = AxisXPrime.WriteProperties(doc, flags, "axisXPrime");
				if(propNode != null) { element.AppendChild(propNode); }
				propNode = AxisY.WriteProperties(doc, flags, "axisY");
				if(propNode != null) { element.AppendChild(propNode); }
				propNode = AxisYPrime.WriteProperties(doc, flags, "axisYPrime");
				if(propNode != null) { element.AppendChild(propNode); }
				propNode = AxisPie.WriteProperties(doc, flags, "axisPie");
				if(propNode != null) { element.AppendChild(propNode); }
				propNode = AxisRadial.WriteProperties(doc, flags, "axisRadial");
				if(propNode != null) { element.AppendChild(propNode); }
				propNode = AxisRadar.WriteProperties(doc, flags, "axisRadar");
				if(propNode != null) { element.AppendChild(propNode); }
				propNode = AxisFunnel.WriteProperties(doc, flags, "axisFunnel");
				if(propNode != null) { element.AppendChild(propNode); }
				propNode = AxisAngular.WriteProperties(doc, flags, "axisAngular");
				if(propNode != null) { element.AppendChild(propNode); }
				propNode = Axis3DX.WriteProperties(doc, flags, "axis3DX");
				if(propNode != null) { element.AppendChild(propNode); }
				propNode = Axis3DY.WriteProperties(doc, flags, "axis3DY");
				if(propNode != null) { element.AppendChild(propNode); }
				propNode = Axis3DZ.WriteProperties(doc, flags, "axis3DZ");
				if(propNode != null) { element.AppendChild(propNode); }

				// compound axis
				propNode = AxisXList.WriteProperties(doc, flags, "axisXList");
				if(propNode != null) { element.AppendChild(propNode); }
				propNode = AxisXPrimeList.WriteProperties(doc, flags, "axisXPrimeList");
				if(propNode != null) { element.AppendChild(propNode); }
				propNode = AxisYList.WriteProperties(doc, flags, "axisYList");
				if(propNode != null) { element.AppendChild(propNode); }
				propNode = AxisYPrimeList.WriteProperties(doc, flags, "axisYPrimeList");
				if(propNode != null) { element.AppendChild(propNode); }
			}
			catch(Exception)
			{
			}
		}

		protected override void ReadFromXmlNode(XmlNode node, TemplateFlags flags)
		{
			try
			{
				// if ignore grid isn't set, read grid properties!
				//
				if(!flags.IgnoreGrid)
				{
					base.ReadFromXmlNodeWithIgnore(node, flags, flags.IgnoreGridSize, flags.IgnoreGridLocation);

					if(XmlHelper.DoesElementExist(node, "tooltipText")) 
						{ TooltipText = XmlHelper.ReadElementString(node, "tooltipText"); }
					if(XmlHelper.DoesElementExist(node, "axisBackgroundEnabled")) 
						{ AxisBackgroundEnabled = XmlHelper.ReadElementBoolean(node, "axisBackgroundEnabled"); }
					if(XmlHelper.DoesElementExist(node, "startDataPoint")) 
						{ StartDataPoint = XmlHelper.ReadElementInt(node, "startDataPoint"); }
					if(XmlHelper.DoesElementExist(node, "endDataPoint")) 
						{ EndDataPoint = XmlHelper.ReadElementInt(node, "endDataPoint"); }
					if(XmlHelper.DoesElementExist(node, "marginAxisLeft")) 
						{ MarginAxisLeft = XmlHelper.ReadElementInt(node, "marginAxisLeft"); }
					if(XmlHelper.DoesElementExist(node, "marginAxisRight")) 
						{ MarginAxisRight = XmlHelper.ReadElementInt(node, "marginAxisRight"); }
					if(XmlHelper.DoesElementExist(node, "marginAxisTop")) 
						{ MarginAxisTop = XmlHelper.ReadElementInt(node, "marginAxisTop"); }
					if(XmlHelper.DoesElementExist(node, "marginAxisBottom")) 
						{ MarginAxisBottom = XmlHelper.ReadElementInt(node, "marginAxisBottom"); }
					if(XmlHelper.DoesElementExist(node, "clipToLeftMargin")) 
						{ ClipToLeftMargin = XmlHelper.ReadElementBoolean(node, "clipToLeftMargin"); }
					if(XmlHelper.DoesElementExist(node, "clipToRightMargin")) 
						{ ClipToRightMargin = XmlHelper.ReadElementBoolean(node, "clipToRightMargin"); }
					if(XmlHelper.DoesElementExist(node, "clipToTopMargin")) 
						{ ClipToTopMargin = XmlHelper.ReadElementBoolean(node, "clipToTopMargin"); }
					if(XmlHelper.DoesElementExist(node, "clipToBottomMargin")) 
						{ ClipToBottomMargin = XmlHelper.ReadElementBoolean(node, "clipToBottomMargin"); }
					if(XmlHelper.DoesElementExist(node, "errorBarX")) 
						{ ErrorBarX.ReadProperties(XmlHelper.GetChildNode(node, "errorBarX"), flags); }
					if(XmlHelper.DoesElementExist(node, "errorBarY")) 
						{ ErrorBarY.ReadProperties(XmlHelper.GetChildNode(node, "errorBarY"), flags); }
					if(XmlHelper.DoesElementExist(node, "limitLines")) 
						{ LimitLines.ReadProperties(XmlHelper.GetChildNode(node, "limitLines"), flags); }
					if(XmlHelper.DoesElementExist(node, "cage")) 
						{ Cage.ReadProperties(XmlHelper.GetChildNode(node, "cage"), flags); }
					if(XmlHelper.DoesElementExist(node, "axisBackground")) 
						{ AxisBackground.ReadProperties(XmlHelper.GetChildNode(node, "axisBackground"), flags); }
					if(XmlHelper.DoesElementExist(node, "surfaceChart")) 
						{ SurfaceChart.ReadProperties(XmlHelper.GetChildNode(node, "surfaceChart"), flags); }
					if(XmlHelper.DoesElementExist(node, "borderLabelList")) 
						{ BorderLabelList.ReadProperties(XmlHelper.GetChildNode(node, "borderLabelList"), flags); }
				}

				// always read these values from template
				//
				if(XmlHelper.DoesElementExist(node, "axisX")) 
					{ AxisX.ReadProperties(XmlHelper.GetChildNode(node, "axisX"), flags); }
				if(XmlHelper.DoesElementExist(node, "axisXPrime")) 
					{ AxisXPrime.ReadProperties(XmlHelper.GetChildNode(node, "axisXPrime"), flags); }
				if(XmlHelper.DoesElementExist(node, "axisY")) 
					{ AxisY.ReadProperties(XmlHelper.GetChildNode(node, "axisY"), flags); }
				if(XmlHelper.DoesElementExist(node, "axisYPrime")) 
					{ AxisYPrime.ReadProperties(XmlHelper.GetChildNode(node, "axisYPrime"), flags); }
				if(XmlHelper.DoesElementExist(node, "axisPie")) 
					{ AxisPie.ReadProperties(XmlHelper.GetChildNode(node, "axisPie"), flags); }
				if(XmlHelper.DoesElementExist(node, "axisRadial")) 
					{ AxisRadial.ReadProperties(XmlHelper.GetChildNode(node, "axisRadial"), flags); }
				if(XmlHelper.DoesElementExist(node, "axisRadar")) 
					{ AxisRadar.ReadProperties(XmlHelper.GetChildNode(node, "axisRadar"), flags); }
				if(XmlHelper.DoesElementExist(node, "axisFunnel")) 
					{ AxisFunnel.ReadProperties(XmlHelper.GetChildNode(node, "axisFunnel"), flags); }
				if(XmlHelper.DoesElementExist(node, "axisAngular")) 
					{ AxisAngular.ReadProperties(XmlHelper.GetChildNode(node, "axisAngular"), flags); }
				if(XmlHelper.DoesElementExist(node, "axis3DX")) 
					{ Axis3DX.ReadProperties(XmlHelper.GetChildNode(node, "axis3DX"), flags); }
				if(XmlHelper.DoesElementExist(node, "axis3DY")) 
					{ Axis3DY.ReadProperties(XmlHelper.GetChildNode(node, "axis3DY"), flags); }
				if(XmlHelper.DoesElementExist(node, "axis3DZ")) 
					{ Axis3DZ.ReadProperties(XmlHelper.GetChildNode(node, "axis3DZ"), flags); }

				// compound axis
				//
				if(XmlHelper.DoesElementExist(node, "axisXList")) 
					{ AxisXList.ReadProperties(XmlHelper.GetChildNode(node, "axisXList"), flags); }
				if(XmlHelper.DoesElementExist(node, "axisXPrimeList")) 
					{ AxisXPrimeList.ReadProperties(XmlHelper.GetChildNode(node, "axisXPrimeList"), flags); }
				if(XmlHelper.DoesElementExist(node, "axisYList")) 
					{ AxisYList.ReadProperties(XmlHelper.GetChildNode(node, "axisYList"), flags); }
				if(XmlHelper.DoesElementExist(node, "axisYPrimeList")) 
					{ AxisYPrimeList.ReadProperties(XmlHelper.GetChildNode(node, "axisYPrimeList"), flags); }
			}
			catch(Exception)
			{
			}
		}
		#endregion

		#region WriteImageMapInfo
		/// <summary>
		/// Write Image MapInfo and child object's MapInfo for events, etc.
		/// </summary>
		public override void WriteImageMapInfo(HtmlTextWriter output)
		{
			// base it on the visibility
			if(IsVisible)
			{
				// let child objects write theirs - front to back
				for(int i = visualGridObjListClip.Count - 1; i >= 0; i--)
				{
					VisualGridObject gridObj = (VisualGridObject)visualGridObjListClip[i];
					gridObj.WriteImageMapInfo(output);
				}

				// now write from this member
				try
				{
					// don't include areas with no attributes
					//
					if(this.ImageMapUrl.Length > 0 || this.TooltipText.Length > 0 || this.ImageMapExtraString.Length > 0 )
					{			
						WriteImageMapRect(	output,
											this.Rectangle,
											this.ImageMapUrl,
											this.TooltipText,
											this.ImageMapExtraString
											);
					}
				}
				catch	{}
			}
		}
		#endregion
	}
}

/*
 * Gives a chart its design-time and run-time plumbing: a holder that hands one chart to four
 * designer objects edited through the property grid, event-argument types for selection, change
 * and mouse details, and eight switches that turn chart and marker mouse events on or off. The
 * switches round-trip through XML in two ways. A streaming pair writes and reads every element in
 * a fixed order. An XmlDocument pair may skip elements on writing and applies only the elements it
 * finds on reading. Each EventArgs type renders itself through ToString as a tag-style string that
 * nests its base type's text, while a small form hosts a PropertyGrid bound to a given user
 * control and a struct gathers category names.
 */
using System;
using System.Drawing;
using System.Drawing.Design;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Windows.Forms;
using System.Windows.Forms.Design;

using System.Xml;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// Groups four designer objects so the property grid can show them under one expandable entry,
	/// with the TypeConverter attribute governing how the grid expands it. Each designer is created
	/// with the holder, so the four properties return the same instances for its whole lifetime.
	/// </summary>
	[TypeConverter(typeof(ChartDesignersTypeConverter))]
	[Description("Expand for list of Designers.")]
	[Browsable(true)]
	public class ChartDesigners
	{
		/// <summary>
		/// Only code in the same assembly can read or replace this chart. Replacing it later does
		/// not reach the four designers, which keep the chart given to the constructor.
		/// </summary>
		internal Chart Chart
		{
			get
			{
				return propChart;
			}
			set
			{
				propChart = value;
			}
		}

        /// <summary>
        /// Read-only in the grid and hidden from designer serialization, so no generated code
        /// assigns it. The Editor attribute makes the grid show a button that runs the named
        /// UITypeEditor on this designer instance.
        /// </summary>
        [ReadOnly(true),
		Browsable(true),
     	Description("Press the button to open the designer."),
		Category("Designer"),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
		Editor(typeof(AccessChartLayoutDesignerEditor), typeof(UITypeEditor))]
		public AccessChartLayoutDesigner LayoutDesigner
		{
			get
			{
				return propLayoutDesigner;
			}
		}

        /// <summary>
        /// Same pattern as LayoutDesigner, opened through the style designer editor.
        /// </summary>
        [ReadOnly(true),
		Browsable(true),
     	Description("Press the button to open the designer."),
		Category("Designer"),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
		Editor(typeof(AccessChartStyleDesignerEditor), typeof(UITypeEditor))]
		public AccessChartStyleDesigner StyleDesigner
		{
			get
			{
				return propStyleDesigner;
			}
		}

        /// <summary>
        /// Same pattern again: the property named ChartDesigner returns the startup designer held
        /// in propChartDesigner.
        /// </summary>
        [ReadOnly(true),
		Browsable(true),
     	Description("Press the button to open the designer."),
		Category("Designer"),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
		Editor(typeof(AccessChartStartupDesignerEditor), typeof(UITypeEditor))]
		public AccessChartStartupDesigner ChartDesigner
		{
			get
			{
				return propChartDesigner;
			}
		}

        /// <summary>
        /// Opens the template selector through its editor; like the other three, it is created once
        /// and bound to the chart in the constructor.
        /// </summary>
        [ReadOnly(true),
		Browsable(true),
     	Description("Press the button to open the designer."),
		Category("Designer"),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
		Editor(typeof(AccessChartTemplateSelectorEditor), typeof(UITypeEditor))]
		public AccessChartTemplateSelector ChartTemplateSelector
		{
			get
			{
				return propChartTemplateSelector;
			}
		}

		/// <summary>
		/// Null until the constructor assigns it.
		/// </summary>
		private
		Chart
		propChart = null;
		
		/// <summary>
		/// Field initialisers run before the constructor body, so each designer already exists when
		/// the constructor sets its chart.
		/// </summary>
		AccessChartLayoutDesigner
		propLayoutDesigner = new AccessChartLayoutDesigner();
		
		AccessChartStyleDesigner
		propStyleDesigner = new AccessChartStyleDesigner();
		
		AccessChartStartupDesigner
		propChartDesigner = new AccessChartStartupDesigner();
		
		AccessChartTemplateSelector
		propChartTemplateSelector = new AccessChartTemplateSelector();

		/// <summary>
		/// Hands the same chart to all four designers and then stores it; nothing here checks for
		/// null, so a null chart is passed on as is.
		/// </summary>
		public ChartDesigners(Chart chart)
		{
			propLayoutDesigner.Chart = chart;
			propStyleDesigner.Chart = chart;
			propChartDesigner.Chart = chart;
			propChartTemplateSelector.Chart = chart;		
			Chart = chart;
		}
	}

	/// <summary>
	/// Carries one flag, and Selected starts true, so a handler that never sets it reports a
	/// selection.
	/// </summary>
	public class ChartSelectionChangedEventArgs : EventArgs
	{
		public bool Selected
		{
			get
			{
				return propSelected;
			}
			set
			{
				propSelected = value;
			}
		}

		bool propSelected = true;		

		public ChartSelectionChangedEventArgs()
		{
		}

		/// <summary>
		/// Builds a tag-like text from the type's opening tag, the base EventArgs text, the
		/// Selected attribute and a closing tag. With Selected left at true the attribute reads
		/// Selected="True", because bool.ToString yields True or False.
		/// </summary>
		public override string ToString()
		{
			String str = "<ChartSelectionChangedEventArgs> <";

			str += base.ToString();

			str += "Selected=\"" + propSelected.ToString() + "\" ";

			str+="/> </ChartSelectionChangedEventArgs>";

			return str;
		}
	}

	/// <summary>
	/// Tells listeners whether to repaint and which area. Invalidate starts true, and
	/// InvalidateRect starts as an all-zero rectangle.
	/// </summary>
	public class ChartChangedEventArgs : EventArgs
	{
		public bool Invalidate
		{
			get
			{
				return propInvalidate;
			}
			set
			{
				propInvalidate = value;
			}
		}
		
		public Rectangle InvalidateRect
		{
			get
			{
				return propInvalidateRect;
			}
			set
			{
				propInvalidateRect = value;
			}
		}
		
		/// <summary>
		/// Internal so code in this assembly can set the backing fields directly, without the
		/// properties.
		/// </summary>
		internal bool propInvalidate = true;
		
		internal Rectangle propInvalidateRect;

		public ChartChangedEventArgs()
		{
		}

		/// <summary>
		/// Same layout as the selection arguments; the rectangle goes through Rectangle.ToString,
		/// giving {X=0,Y=0,Width=0,Height=0} when it was never set.
		/// </summary>
		public override string ToString()
		{
			String str = "<ChartChangedEventArgs> <";

			str += base.ToString();

			str+="Invalidate=\"" + propInvalidate + "\" ";

			str+="InvalidateRect=\"" + propInvalidateRect+ "\" ";

			str+="/> </ChartChangedEventArgs>";

			return str;
		}
	}

    /// <summary>
    /// Holds the axis values at an event position, where an axis without a value reads NaN. Test
    /// with double.IsNaN, because NaN compares unequal even to itself.
    /// </summary>
    public class EventAxisValues
    {
        public double XValue
        {
            get
            {
                return propXVal;
            }
            set
            {
            	propXVal = value;
            }
        }

        public double YValue
        {
            get
            {
                return propYVal;
            }
            set
            {
            	propYVal = value;
            }
        }

        public double ZValue
        {
            get
            {
                return propZVal;
            }
            set
            {
            	propZVal = value;
            }
        }

        public double RadValue
        {
            get
            {
                return propRadVal;
            }
            set 
            {
            	propRadVal = value;
            }
        }

        public double AngValue
        {
            get
            {
                return propAngVal;
            }
            set
            {
            	propAngVal = value;
            }
        }

		/// <summary>
		/// Starting at NaN rather than zero keeps an unset value apart from a real value of 0.
		/// </summary>
		double
		propXVal = double.NaN;

		double
		propYVal = double.NaN;

		double
		propZVal = double.NaN;

		double
		propRadVal = double.NaN;

		double
		propAngVal = double.NaN;

		/// <summary>
		/// Joins the five values using the current culture's number format, so 2.5 may appear as
		/// 2,5 under some cultures and unset values show that culture's NaN text. Unlike the
		/// EventArgs types, no base text is included.
		/// </summary>
		public override string ToString()
		{
			String str = "<EventAxisValues> <";

			str += "X Val=\"" + propXVal + "\" ";

			str += "Y Val=\"" + propYVal + "\" ";

			str += "Z Val=\"" + propZVal + "\" ";

			str += "Radial Val=\"" + propRadVal + "\" ";

			str += "Angular Val=\"" + propAngVal + "\" ";
			
			str+="/> </EventAxisValues>";

			return str;
		}
    } 

	public partial class BaseMouseEventArgs : EventArgs
	{
		/// <summary>
		/// All fields take their type defaults: both points at (0,0), the counts at zero, and
		/// AxisValues null until someone assigns it.
		/// </summary>
		EventType
		propEventType;
		
		Point
		propChartPt;
		
		Point
		propGridPt;
		
		EventAxisValues
		propAxisValues;
		
		MouseButtons
		propMouseButtons;
		
		int
		propButtonClicks;
		
		int
		propWheelDetents;
		
		ButtonState
		propButtonState;
		
		public EventType EventType
		{
			get
			{
				return propEventType;
			}
			set
			{
				propEventType = value;
			}
		}

		public Point ChartPoint
		{
			get
			{
				return propChartPt;
			}
			set
			{
				propChartPt = value;
			}
		}

		public Point GridPoint
		{
			get
			{
				return propGridPt;
			}
			set
			{
				propGridPt = value;
			}
		}

		public EventAxisValues AxisValues
		{
			get
			{
				return propAxisValues;
			}
			set
			{
				propAxisValues = value;
			}
		}

		public MouseButtons MouseButtons
		{
			get
			{
				return propMouseButtons;
			}
			set
			{
				propMouseButtons = value;
			}
		}

		public int ButtonClicks
		{
			get
			{
				return propButtonClicks;
			}
			set
			{
				propButtonClicks = value;
			}
		}

		public int WheelDetents
		{
			get
			{
				return propWheelDetents;
			}
			set
			{
				propWheelDetents = value;
			}
		}

		public ButtonState ButtonState
		{
			get
			{
				return propButtonState;
			}
			set
			{
				propButtonState = value;
			}
		}

		/// <summary>
		/// Nests the base EventArgs text and then every field in declaration order. A null
		/// AxisValues leaves its quotes empty, while a set one adds its own tag-style text inside
		/// them, so the result nests one level deeper.
		/// </summary>
		public override string ToString()
		{
			String str = "<BaseMouseEventArgs> <";

			str += base.ToString();

			str += "EventType=\"" + propEventType + "\" ";

			str += "ChartPoint=\"" + propChartPt + "\" ";

			str += "GridPoint=\"" + propGridPt + "\" ";

			str += "AxisValues=\"" + propAxisValues + "\" ";

			str += "MouseButtons=\"" + propMouseButtons + "\" ";

			str += "ButtonClicks=\"" + propButtonClicks + "\" ";

			str += "WheelDetents=\"" + propWheelDetents + "\" ";

			str += "ButtonState=\"" + propButtonState + "\" ";
			
			str+="/> </BaseMouseEventArgs>";

			return str;
		}
	}

	/// <summary>
	/// Adds the chart object under the mouse and its type, both null until assigned.
	/// </summary>
	public class ChartMouseEventArgs : BaseMouseEventArgs
	{
		public PropertyObject Sender
		{
			get
			{
				return propSender;
			}
			set
			{
				propSender = value;
			}
		}

		public Type SenderType
		{
			get
			{
				return propSenderType;
			}
			set
			{
				propSenderType = value;
			}
		}

		private PropertyObject
		propSender = null;

		private Type
		propSenderType = null;

		public ChartMouseEventArgs():base()
		{
		}

		/// <summary>
		/// Forwards all six values to the base constructor and leaves Sender and SenderType null.
		/// </summary>
		public ChartMouseEventArgs(EventType type, ButtonState state, Point pt, MouseButtons buttons,
			int clicks, int detents)
			:base(type, state, pt, buttons, clicks, detents)
		{
		}

		/// <summary>
		/// Appends only SenderType after the base text, so Sender itself never appears, and a null
		/// type leaves its quotes empty.
		/// </summary>
		public override string ToString()
		{
			String str = "<ChartMouseEventArgs> <";

			str += base.ToString();

			str += "SenderType=\"" + SenderType + "\" ";

			str+="/> </ChartMouseEventArgs>";

			return str;
		}
	}

	public partial class MarkerMouseEventArgs : BaseMouseEventArgs
	{
		/// <summary>
		/// Marker-specific points plus the data point and series drawing; DataPoint starts at 0 and
		/// SeriesDrawing at null.
		/// </summary>
		Point
		propChartSymbolPt;
		
		Point
		propGridSymbolPt;
		
		/// <summary>
		/// Internal so code in this assembly can fill it without going through the property.
		/// </summary>
		internal 
		int
		propDataPoint;
		
		internal 
		SeriesDrawing 
		propSeriesDrawing;
		
		public Point ChartSymbolPoint
		{
			get
			{
				return propChartSymbolPt;
			}
			set
			{
				propChartSymbolPt = value;
			}
		}

		public Point GridSymbolPoint
		{
			get
			{
				return propGridSymbolPt;
			}
			set
			{
				propGridSymbolPt = value;
			}
		}

		public int DataPoint
		{
			get
			{
				return propDataPoint;
			}
			set
			{
				propDataPoint = value;
			}
		}

		public SeriesDrawing SeriesDrawing
		{
			get
			{
				return propSeriesDrawing;
			}
			set
			{
				propSeriesDrawing = value;
			}
		}

		/// <summary>
		/// Adds the two symbol points and DataPoint after the base text; SeriesDrawing is not
		/// written.
		/// </summary>
		public override string ToString()
		{
			String str = "<MarkerMouseEventArgs> <";

			str += base.ToString();

			str += "ChartSymbolPoint=\"" + ChartSymbolPoint + "\" ";

			str += "GridSymbolPoint=\"" + GridSymbolPoint + "\" ";

			str += "DataPoint=\"" + DataPoint + "\" ";

			str+="/> </MarkerMouseEventArgs>";

			return str;
		}
	}

	/// <summary>
	/// Eight on/off switches: click, move, hover and wheel for the chart area outside markers, and
	/// the same four for visible markers. All start off.
	/// </summary>
	[
	Browsable(true),
	Description("Expand to see possible Chart events."),
	TypeConverter(typeof(ChartEventWrapperConverter))
	]
	public class ChartEventWrapper : PropertyObject
	{
		/// <summary>
		/// DefaultValue(false) matches the field's initial value, so the grid treats false as the
		/// default it can reset to. NotifyParentProperty(true) makes the grid refresh the parent
		/// entry when this value changes. The seven switches below follow the same pattern.
		/// </summary>
		[
		Browsable(true),
		DefaultValue(false),
		NotifyParentProperty(true), 		
		Description("This event is fired when a mouse click occurs anywhere in chart except markers.")]
		public bool EnableChartMouseClickEvent
		{
			get
			{
				return propEnableChartMouseClickEvent;
			}
			set
			{
				propEnableChartMouseClickEvent = value;
			}
		}

		[
		Browsable(true),
		DefaultValue(false),
		NotifyParentProperty(true), 		
		Description("This event is fired when a mouse move occurs anywhere in chart except markers.")]
		public bool EnableChartMouseMoveEvent
		{
			get
			{
				return propEnableChartMouseMoveEvent;
			}
			set
			{
				propEnableChartMouseMoveEvent = value;
			}
		}

		[
		Browsable(true),
		DefaultValue(false),
		NotifyParentProperty(true), 		
		Description("This event is fired when a mouse hover occurs anywhere in chart except markers.")]
		public bool EnableChartMouseHoverEvent
		{
			get
			{
				return propEnableChartMouseHoverEvent;
			}
			set
			{
				propEnableChartMouseHoverEvent = value;
			}
		}

		[
		Browsable(true),
		DefaultValue(false),
		NotifyParentProperty(true), 		
		Description("This event is fired when a mouse wheel occurs anywhere in chart except markers.")]
		public bool EnableChartMouseWheelEvent
		{
			get
			{
				return propEnableChartMouseWheelEvent;
			}
			set
			{
				propEnableChartMouseWheelEvent = value;
			}
		}
		
		[
		Browsable(true),
		DefaultValue(false),
		NotifyParentProperty(true), 		
		Description("This event is fired when a mouse click occurs in any visible chart marker.")]
		public bool EnableMarkerMouseClickEvent
		{
			get
			{
				return propEnableMarkerMouseClickEvent;
			}
			set
			{
				propEnableMarkerMouseClickEvent = value;
			}
		}

		[
		Browsable(true),
		DefaultValue(false),
		NotifyParentProperty(true), 		
		Description("This event is fired when a mouse move occurs in any visible chart marker.")]
		public bool EnableMarkerMouseMoveEvent
		{
			get
			{
				return propEnableMarkerMouseMoveEvent;
			}
			set
			{
				propEnableMarkerMouseMoveEvent = value;
			}
		}

		[
		Browsable(true),
		DefaultValue(false),
		NotifyParentProperty(true), 		
		Description("This event is fired when a mouse hover occurs in any visible chart marker.")]
		public bool EnableMarkerMouseHoverEvent
		{
			get
			{
				return propEnableMarkerMouseHoverEvent;
			}
			set
			{
				propEnableMarkerMouseHoverEvent = value;
			}
		}

		[
		Browsable(true),
		DefaultValue(false),
		NotifyParentProperty(true), 		
		Description("This event is fired when a mouse wheel occurs in any visible chart marker.")]
		public bool EnableMarkerMouseWheelEvent
		{
			get
			{
				return propEnableMarkerMouseWheelEvent;
			}
			set
			{
				propEnableMarkerMouseWheelEvent = value;
			}
		}

		/// <summary>
		/// All false, in step with the DefaultValue attributes on the properties.
		/// </summary>
		internal
		bool
		propEnableChartMouseClickEvent = false,
		propEnableChartMouseMoveEvent = false,
		propEnableChartMouseHoverEvent = false,
		propEnableChartMouseWheelEvent = false,
		propEnableMarkerMouseClickEvent = false,
		propEnableMarkerMouseMoveEvent = false,
		propEnableMarkerMouseHoverEvent = false,
		propEnableMarkerMouseWheelEvent = false;

		public ChartEventWrapper():base()
		{
		}
	
        /// <summary>
        /// Writes all eight flags as True or False text elements in a fixed order.
        /// SerializeFromElement reads them back in exactly this order, so names and order in the
        /// two methods must change together. An exception stops writing, and the elements already
        /// written stay in the output.
        /// </summary>
        protected override void SerializeToElement(XmlTextWriter writer, TemplateFlags flags)
        {
            try
            {
                writer.WriteElementString("enableChartMouseClickEvent", propEnableChartMouseClickEvent.ToString());
                writer.WriteElementString("enableChartMouseMoveEvent", propEnableChartMouseMoveEvent.ToString());
                writer.WriteElementString("enableChartMouseHoverEvent", propEnableChartMouseHoverEvent.ToString());
                writer.WriteElementString("enableChartMouseWheelEvent", propEnableChartMouseWheelEvent.ToString());
                writer.WriteElementString("enableMarkerMouseClickEvent", propEnableMarkerMouseClickEvent.ToString());
                writer.WriteElementString("enableMarkerMouseMoveEvent", propEnableMarkerMouseMoveEvent.ToString());
                writer.WriteElementString("enableMarkerMouseHoverEvent", propEnableMarkerMouseHoverEvent.ToString());
                writer.WriteElementString("enableMarkerMouseWheelEvent", propEnableMarkerMouseWheelEvent.ToString());
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// Reads the eight elements strictly in order, since ReadElementString with a name expects
        /// the current element to carry that name. A missing, misordered or non-Boolean element
        /// raises an exception that ends reading: flags read before it keep their new values and
        /// the rest keep their previous ones.
        /// </summary>
        protected override void SerializeFromElement(XmlTextReader reader, TemplateFlags flags)
        {
            try
            {
                // Boolean.Parse ignores case and surrounding white space, so true and True both
                // give true.
                propEnableChartMouseClickEvent = Boolean.Parse(reader.ReadElementString("enableChartMouseClickEvent"));
                propEnableChartMouseMoveEvent = Boolean.Parse(reader.ReadElementString("enableChartMouseMoveEvent"));
                propEnableChartMouseHoverEvent = Boolean.Parse(reader.ReadElementString("enableChartMouseHoverEvent"));
                propEnableChartMouseWheelEvent = Boolean.Parse(reader.ReadElementString("enableChartMouseWheelEvent"));
                propEnableMarkerMouseClickEvent = Boolean.Parse(reader.ReadElementString("enableMarkerMouseClickEvent"));
                propEnableMarkerMouseMoveEvent = Boolean.Parse(reader.ReadElementString("enableMarkerMouseMoveEvent"));
                propEnableMarkerMouseHoverEvent = Boolean.Parse(reader.ReadElementString("enableMarkerMouseHoverEvent"));
                propEnableMarkerMouseWheelEvent = Boolean.Parse(reader.ReadElementString("enableMarkerMouseWheelEvent"));
            }
            catch (Exception)
            {
            }
        }

		/// <summary>
		/// Writes each flag as a child element unless XmlHelper.IgnoreDefaultValue, given the
		/// flags, this object and the property name, says to skip it. Those name strings must match
		/// the public property names exactly.
		/// </summary>
		protected override void WriteToXmlNode(XmlDocument doc, TemplateFlags flags, XmlElement element)
		{
			try
			{
				if (!XmlHelper.IgnoreDefaultValue(flags, this, "EnableChartMouseClickEvent")) 
					XmlHelper.WriteElementString(doc, element, "enableChartMouseClickEvent", EnableChartMouseClickEvent.ToString());

				if (!XmlHelper.IgnoreDefaultValue(flags, this, "EnableChartMouseMoveEvent")) 
					XmlHelper.WriteElementString(doc, element, "enableChartMouseMoveEvent", EnableChartMouseMoveEvent.ToString());

				if (!XmlHelper.IgnoreDefaultValue(flags, this, "EnableChartMouseHoverEvent")) 
					XmlHelper.WriteElementString(doc, element, "enableChartMouseHoverEvent", EnableChartMouseHoverEvent.ToString());

				if (!XmlHelper.IgnoreDefaultValue(flags, this, "EnableChartMouseWheelEvent")) 
					XmlHelper.WriteElementString(doc, element, "enableChartMouseWheelEvent", EnableChartMouseWheelEvent.ToString());

				if (!XmlHelper.IgnoreDefaultValue(flags, this, "EnableMarkerMouseClickEvent")) 
					XmlHelper.WriteElementString(doc, element, "enableMarkerMouseClickEvent", EnableMarkerMouseClickEvent.ToString());

				if (!XmlHelper.IgnoreDefaultValue(flags, this, "EnableMarkerMouseMoveEvent")) 
					XmlHelper.WriteElementString(doc, element, "enableMarkerMouseMoveEvent", EnableMarkerMouseMoveEvent.ToString());

				if (!XmlHelper.IgnoreDefaultValue(flags, this, "EnableMarkerMouseHoverEvent")) 
					XmlHelper.WriteElementString(doc, element, "enableMarkerMouseHoverEvent", EnableMarkerMouseHoverEvent.ToString());

				if (!XmlHelper.IgnoreDefaultValue(flags, this, "EnableMarkerMouseWheelEvent")) 
					XmlHelper.WriteElementString(doc, element, "enableMarkerMouseWheelEvent", EnableMarkerMouseWheelEvent.ToString());
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// Applies only the elements present, each checked and read under its own name, so an
        /// absent element leaves that flag as it was. A node holding only
        /// enableMarkerMouseClickEvent changes just that one flag. An exception stops the remaining
        /// reads.
        /// </summary>
        protected override void ReadFromXmlNode(XmlNode node, TemplateFlags flags)
        {
            try
            {
                if (XmlHelper.DoesElementExist(node, "enableChartMouseClickEvent"))
                    this.EnableChartMouseClickEvent = XmlHelper.ReadElementBoolean(node, "enableChartMouseClickEvent");
                if (XmlHelper.DoesElementExist(node, "enableChartMouseMoveEvent"))
                    this.EnableChartMouseMoveEvent = XmlHelper.ReadElementBoolean(node, "enableChartMouseMoveEvent");
                if (XmlHelper.DoesElementExist(node, "enableChartMouseHoverEvent"))
                    this.EnableChartMouseHoverEvent = XmlHelper.ReadElementBoolean(node, "enableChartMouseHoverEvent");
                if (XmlHelper.DoesElementExist(node, "enableChartMouseWheelEvent"))
                    this.EnableChartMouseWheelEvent = XmlHelper.ReadElementBoolean(node, "enableChartMouseWheelEvent");
                if (XmlHelper.DoesElementExist(node, "enableMarkerMouseClickEvent"))
                    this.EnableMarkerMouseClickEvent = XmlHelper.ReadElementBoolean(node, "enableMarkerMouseClickEvent");
                if (XmlHelper.DoesElementExist(node, "enableMarkerMouseMoveEvent"))
                    this.EnableMarkerMouseMoveEvent = XmlHelper.ReadElementBoolean(node, "enableMarkerMouseMoveEvent");
                if (XmlHelper.DoesElementExist(node, "enableMarkerMouseHoverEvent"))
                    this.EnableMarkerMouseHoverEvent = XmlHelper.ReadElementBoolean(node, "enableMarkerMouseHoverEvent");
                if (XmlHelper.DoesElementExist(node, "enableMarkerMouseWheelEvent"))
                    this.EnableMarkerMouseWheelEvent = XmlHelper.ReadElementBoolean(node, "enableMarkerMouseWheelEvent");
            }
            catch (Exception)
            {
            }
        }
	}

	/// <summary>
	/// Window showing a user control's properties in a PropertyGrid anchored to all four edges, so
	/// it grows with the form.
	/// </summary>
	public class ChartProperties : System.Windows.Forms.Form
	{
		private System.Windows.Forms.PropertyGrid propGrid;

		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;

		public ChartProperties(System.Windows.Forms.UserControl theCtrl)
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();
			// Must follow InitializeComponent, which creates propGrid; from here the grid edits
			// the given control's properties in place.
			propGrid.SelectedObject = theCtrl;
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			// Owned components are released only on an explicit Dispose, not during finalisation.
			// The base form then releases its own resources, including its child controls.
			if (disposing) 
			{
				if (components != null) 
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		#region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.propGrid = new System.Windows.Forms.PropertyGrid();
			this.SuspendLayout();
			// 
			// propGrid
			// 
			this.propGrid.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
				| System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right));
			this.propGrid.CommandsVisibleIfAvailable = true;
			this.propGrid.LargeButtons = false;
			this.propGrid.LineColor = System.Drawing.SystemColors.ScrollBar;
			this.propGrid.Location = new System.Drawing.Point(4, 0);
			this.propGrid.Name = "propGrid";
			this.propGrid.Size = new System.Drawing.Size(448, 440);
			this.propGrid.TabIndex = 1;
			this.propGrid.Text = "propertyGrid1";
			this.propGrid.ViewBackColor = System.Drawing.SystemColors.Window;
			this.propGrid.ViewForeColor = System.Drawing.SystemColors.WindowText;
			// 
			// ChartProperties
			// 
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
			this.ClientSize = new System.Drawing.Size(458, 442);
			this.Controls.AddRange(new System.Windows.Forms.Control[] {
																		  this.propGrid});
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow;
			this.Name = "ChartProperties";
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
			this.Text = "Chart Properties";
			this.ResumeLayout(false);

		}
		#endregion
	}

	/// <summary>
	/// Category names that group properties in the grid. PropertyCategoryClassBorder and
	/// PropertyCategoryBorder both hold Border, so properties tagged with either land in one
	/// category.
	/// </summary>
	struct Constants
    {
        public const string
        PropertyCategoryClassVisualElement = "Visual Element",
            PropertyCategoryClassTextElement = "Text Element",
            PropertyCategoryClassBorderStyle = "Border Style",
            PropertyCategoryClassBorder = "Border",
            PropertyCategoryGeneral = "General",
            PropertyCategoryBorder = "Border",
            PropertyCategoryText = "Text",
            PropertyCategoryLegend = "Legend",
            PropertyCategoryGrid = "Grid";

        /// <summary>
        /// The members are constants reached through the type name, so no instance is needed, and
        /// dummy is not used in the body.
        /// </summary>
        private Constants(int dummy)
        {
        }
    }
}

using System;
using System.Collections;
using System.Drawing;
using System.Xml;
using SolvoTro.IxsaVex.SeriesData;
using System.ComponentModel;
using System.Web.UI;

namespace SolvoTro.IxsaVex.Charting
{
	
	
	/// <summary>
	/// Summary description for AxisBase and derivatives.
	/// </summary>
	[ Browsable( true ), Description( "Expand to see Axis properties" ), TypeConverter( typeof( AxisConverter ) ) ]
	public class AxisBase : PropertyObject 
	{
		private IAxisLabelGenerator propAxisLabelGenerator = null;
		private IMajorTickGenerator propMajorTickGenerator = null;

		internal int propMaxDisplayedLabelChars = 0;
		internal bool propGridLinesOn = false;
		internal AxisMode propAxisMode = AxisMode.ValueLinear;
		internal string propName = "";
		private SeriesData.Series labelSeries = null;
		private bool isActive = false;
		internal Line propGridLineProperties;
		private TextPainterAxis labelProperties;

		Color propColor = Color.Black;
		int penWidth = 1;
		int labelOffset = 5;
		string labelFormatMask = "#0.##";

		// this map holds user defined label overrides by value so that the values in this list may be outside the valid range or some other number 
		// scheme with a set of user generated labels.
		internal Hashtable labelOverrideMap = new Hashtable();
		internal int indexWithinList = -1;

		/********************************************************************************************************************/
		/// <summary>
		/// Axis label generator interface implementation for user to take control of axis label generation based
		/// upon any custom parameters
		/// </summary>
		[ Description( "Sets and gets the axis label generator interface." ), Browsable( false ), DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )  ]
		public IAxisLabelGenerator AxisLabelGenerator
		{
			get {return( propAxisLabelGenerator );}
			set
			{
				propAxisLabelGenerator = value;
				FireChangedEvent();
			}
		}


		/********************************************************************************************************************/
		/// <summary>
		/// Major tick generator interface implementation for user to take control of major tick generation, allows
		/// for custom calculated major tick spacing to occur without user manually calculating major tick spacing.
		/// </summary>
		[ Description( "Sets and gets the major tick generator interface." ), Browsable( false ) , DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden ) ]
		public IMajorTickGenerator MajorTickGenerator
		{
			get {return( propMajorTickGenerator ); }
			set
			{
				propMajorTickGenerator = value;
				FireChangedEvent();
			}
		}


		
		/// <summary>
		/// Label for data set
		/// </summary>
		[ Browsable( false ), DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden ), Description( "Sets and gets the series object for category based labels." ) ]
		public SeriesData.Series LabelSeries 
		{
			get { return labelSeries; }
			set 
			{
				// Clearing the series raises no event, so layout is not recalculated at that
				// point.
				if( value == null )
				{
					labelSeries = null;
					return;
				}

				// The series is stored even without a Label component, but a layout recalculation
				// is requested only when labels exist.
				labelSeries = value;
				if( value.HasComponent( SeriesComponent.Label ) )
				{
					labelSeries = value;
					FireRecalcLayoutEvent(); 
				}
			}
		}

		/// <summary>
		/// Determines whether the max displayed label chars are enabled.
		/// </summary>
		[ NotifyParentProperty( true ), DefaultValue( 0 ), Description( "Limits the number of label characters displayed. If zero then value is ignored." ) ]
		public virtual int MaxDisplayedLabelChars
		{
			get { return propMaxDisplayedLabelChars; }
			set
			{
				// Negative limits are stored as 0, which turns truncation off.
				if( value < 0 ) 
				{
					propMaxDisplayedLabelChars = 0;
				}
				else
				{
					propMaxDisplayedLabelChars = value;
				}
				FireChangedEvent();
			}
		}
		
		/// <summary>
		/// Determines whether grid lines are turned on.
		/// </summary>
		[ DefaultValue( false ), Description( "Determines whether Grid Lines are turned on for the axis." ), NotifyParentProperty( true ) ]
		public virtual bool GridLinesOn
		{
			get { return propGridLinesOn; }
			set
			{
				propGridLinesOn = value;
				FireChangedEvent();
			}
		}
		
		/// <summary>
		/// Returns line object used to draw grid lines.
		/// </summary>
		[ Description( "Expand to see the line object properties for painting grind lines." ), NotifyParentProperty( true ), PersistenceMode( PersistenceMode.InnerProperty ), ReadOnly( true ), DesignerSerializationVisibility( DesignerSerializationVisibility.Content ) ]
		public virtual Line GridLineProperties
		{
			get { return( propGridLineProperties); }
		}
		
		/// <summary>
		/// Defines the mode of axis. Ie. Value, category, time/date, etc.
		/// </summary>
		[ Description( "Defines the numeric mode for the axis." ), NotifyParentProperty( true ) ]
		public virtual AxisMode AxisMode
		{
			get { return propAxisMode; }
			set
			{
				propAxisMode = value;
				FireRecalcLayoutEvent();
			}
		}


		/// <summary>
		/// Returns the object used to paint labels on the axis.
		/// </summary>
		[ Description( "Expand to see properties that affect the way axis labels paint" ), ReadOnly( true ), DesignerSerializationVisibility( DesignerSerializationVisibility.Content ), NotifyParentProperty( true ), PersistenceMode( PersistenceMode.InnerProperty ) ]
		public TextPainter LabelProperties
		{
			get { return labelProperties;}
		}

			
		/// <summary>
		/// Defines the spacing between the axis and the labels.
		/// </summary>
		[ NotifyParentProperty( true ), Description( "Defines the offset of the axis labels from the axis." ), DefaultValue( 5 ) ]
		public int LabelOffset				
		{
			get { return( labelOffset ); }
			set
			{
				labelOffset = value;
				FireRecalcLayoutEvent();
			}
		}

		/// <summary>
		/// Defines the formatting mask for the axis labels.
		/// </summary>
		[ DefaultValue( "#0.##" ), Description( "Defines the mask for formatting axis labels and marker labels." ), NotifyParentProperty( true ) ]
		public virtual string LabelFormatMask
		{
			get { return labelFormatMask; }
			set
			{
				labelFormatMask = value;
				FireRecalcLayoutEvent();
			}
		}


		/// <summary>
		/// Defines the color of the axis.
		/// </summary>
		[ Description( "Defines the color of the axis." ), NotifyParentProperty( true ) ]
		public Color Color
		{
			get { return propColor; }
			set
			{
				propColor = value;
				FireChangedEvent();
			}
		}

		/// <summary>
		/// Determines if the color property should be serialized.
		/// </summary>
		/// <returns>Returns true if the color should be serialized.</returns>
		public bool ShouldSerializeColor() 
		{
			// Black is the default, so only a non-black color is persisted by the designer.
			if( Color.Black == propColor )
			{
				return( false );
			}

			return( true );
		}

		
		/// <summary>
		/// Resets the color to default value.
		/// </summary>
		public void ResetColor() 
		{
			Color = Color.Black;
		}

		
		/// <summary>
		/// Sets or returns the width of the axis line.
		/// </summary>
		[ NotifyParentProperty( true ), Description( "Defines the line width of this axis." ), DefaultValue( 1 ) ]
		public int LineWidth 
		{
			get { return( penWidth ); }
			set
			{
				penWidth = value;
				FireChangedEvent();
			}
		}


		/// <summary>
		/// Determines whether the axis is visible/active.
		/// </summary>
		[ DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable( false ) ]
		public bool IsActive 
		{ 
			get { return( isActive ); }
			set
			{
				isActive = value;
			}
		}

		
			
		/// <summary>
		/// Sets and gets the axis name.
		/// </summary>
		[Description("Sets and gets the name of the annotation."), DefaultValue(""), Category("Data"), NotifyParentProperty( true ), Browsable( true ), DesignerSerializationVisibility( System.ComponentModel.DesignerSerializationVisibility.Visible ) ]
		public string Name
		{
			get { return( propName ); }
			set { propName = value; }
		}




		/********************************************************************************************************************/

		/// <summary>
		/// Default constructor.
		/// </summary>
		public AxisBase()
		{
			// create appropriate TextPainter class for axis labels (must override TextPainterPropsChanged)
			labelProperties = new TextPainterAxis();
			// Changes inside the label painter and the grid line are routed through
			// PropertyChangedHandler, so the axis re-raises them as its own property changes.
			labelProperties.PropertyChangedEvent += new SolvoTro.IxsaVex.Charting.TextPainter.PropertyChangedEventHandler( PropertyChangedHandler );
			propGridLineProperties = new Line();
			propGridLineProperties.PropertyChangedEvent += new SolvoTro.IxsaVex.Charting.Line.PropertyChangedEventHandler( PropertyChangedHandler );
		}


		~AxisBase()
		{
			labelProperties.PropertyChangedEvent -= new SolvoTro.IxsaVex.Charting.TextPainter.PropertyChangedEventHandler( PropertyChangedHandler );
			propGridLineProperties.PropertyChangedEvent -= new SolvoTro.IxsaVex.Charting.Line.PropertyChangedEventHandler( PropertyChangedHandler );
		}

		/**********************************************************************/
		/// <summary>
		/// Determines whether this axis is category based.
		/// </summary>
		/// <returns>Returns true if category based.</returns>
		protected virtual bool IsImpliedCategoryAxis()
		{
			return( false );
		}

		
		/// <summary>
		/// Gets the appropriate series component type associated with this axis.
		/// </summary>
		public virtual SeriesData.SeriesComponent GetSeriesComponentType()
		{
			return( SeriesComponent.Y );
		}


		/// <summary>
		/// Reconciles current data with the axis (i.e. determines max and min of all axis).
		/// </summary>
		public virtual void ReconcileAxisToData( SeriesDrawingCollection seriesDrawingList, ChartTypeBase chartTypeHelper, int minDataPoint, int maxDataPoint )
		{
		}


		/// <summary>
		/// Prepares rendering coordinate system taking into account any axis pans, zooms, etc.
		/// </summary>
		public virtual void PrepareAxisCoordinateSystem( Rectangle rect )
		{
		}


		/// <summary>
		/// Transforms a value to a coordinate using current axis coordinate system.
		/// </summary>
		public virtual float TransformPoint( double point )
		{
			return( 0 );
		}


		/// <summary>
		/// Transform the pixel coordinate to a value.
		/// </summary>
		public virtual double TransformToValue(Point point)
		{
			return( 0 );
		}


		/// <summary>
		/// Generates drawing objects (i.e. labels, grid lines, axis line).
		/// </summary>
		public virtual void GenerateDrawingObjects( ArrayList visualGridObjList, ArrayList visualAxisList, Hashtable axisMap )
		{
		}


		/// <summary>
		/// Determines whether the given series is "owned" by this axis.
		/// </summary>
		/// <param name="seriesDrawing">The series drawing to check.</param>
		public virtual bool DoesSeriesBelongToAxis( SeriesDrawing seriesDrawing )
		{
			return( true );
		}


		/// <summary>
		/// Returns the type of axis this is.
		/// </summary>
		public virtual AxisTypes GetAxisType()
		{
			return( AxisTypes.X );
		}


		/// <summary>
		/// Returns the label override object associated with the value.
		/// </summary>
		public object GetUserLabel( double val )
		{
			object obj = null;

			// Overrides are keyed by the exact double value, so a tick computed as
			// 0.30000000000000004 does not find an override stored at 0.3.
			if( labelOverrideMap.Contains( val ) ) 
			{
				obj = labelOverrideMap[ val ];
			}

			return( obj );
		}


		/// <summary>
		/// Sets a label override on the axis. The object will appear instead of any drawn label.
		/// </summary>
		public void SetUserLabel( double val, object obj )
		{
			// Setting a label for an existing value replaces it, and a null object is stored but
			// treated by GetLabel as no override.
			if( labelOverrideMap.Contains( val ) ) 
			{
				labelOverrideMap.Remove( val );
			}

			labelOverrideMap.Add( val, obj );
		}


		/// <summary>
		/// Removes all user label overrides.
		/// </summary>
		public void RemoveAllUserLabels()
		{
			labelOverrideMap.Clear();
		}


		/// <summary>
		/// Returns the string value of the value passed in.
		/// </summary>
		public virtual string GetLabel( double val )
		{
			string str = null;

			try
			{
				AxisMode mode = AxisMode;

				// if category override then axis mode to category
				if( IsImpliedCategoryAxis() )
				{
					mode = AxisMode.Category;
				}
				
				// Label sources are tried in this order: the custom generator, user overrides,
				// category names, date formatting, and finally the numeric mask. The first that
				// yields text wins.
				if( AxisLabelGenerator != null )
				{
					// A generator that throws or returns null falls through to the remaining label
					// sources instead of aborting the label.
					try
					{
						str = AxisLabelGenerator.GenerateLabel( val );
					}
					catch
					{
					}
				}

				if( str == null )
				{
					object obj = GetUserLabel( val );

					if( obj != null ) 
					{
						str = obj.ToString();
					}

					else if( LabelSeries != null && mode == AxisMode.Category && val >= 0 )
					{
						int idx = (int)val;
						str = LabelSeries.GetLabel( SeriesComponent.Label, idx );
					}
					else if( AxisMode.Date == mode )
					{
						System.DateTime dt;
						try
						{
							// In date mode the value is taken as DateTime ticks. Out-of-range
							// ticks fall back to DateTime's default value rather than failing the
							// label.
							dt = new System.DateTime( (long)val );
						}
						catch( Exception )
						{
							dt = new System.DateTime();
						}

						if( labelFormatMask != null )
						{
							str = dt.ToString( labelFormatMask  );
						}
						else
						{
							str = dt.ToString( "M/d/yy hh:mm:ss tt" );
						}
					}
					else
					{
						// Gap alignment shows the value one higher than passed in, for example 0
						// is shown as 1. FormatLabelValue does the same.
						if( IsLabelGapAligned() )
						{
							val++;
						}
						if( labelFormatMask != null )
						{
							str = val.ToString( labelFormatMask  );
						}
						else
						{
							str = val.ToString( );
						}
					}
				}
			}
			catch( Exception )
			{
				str = val.ToString();
			}

			// Truncated labels gain "...", so a limit of 4 turns "Revenue" into "Reve..." (seven
			// characters). A limit of 0 disables truncation.
			if( MaxDisplayedLabelChars > 0 && str.Length > MaxDisplayedLabelChars )
			{
				str = str.Substring( 0, MaxDisplayedLabelChars ) + "...";
			}

			return( str );
		}

	
		/// <summary>
		/// Formats the value as per the standard or custom mask. 
		/// </summary>
		public virtual string FormatLabelValue( double val )
		{
			string str;

			try
			{
				if( AxisMode.Date == AxisMode )
				{
					System.DateTime dt;
					try
					{
						dt = new System.DateTime( (long)val );
					}
					catch( Exception )
					{
						dt = new System.DateTime();
					}

					if( labelFormatMask != null )
					{
						str = dt.ToString( labelFormatMask  );
					}
					else
					{
						str = dt.ToString( "M/d/yy hh:mm:ss tt" );
					}
				}
				else
				{
					if( IsLabelGapAligned() )
					{
						val++;
					}

					if( labelFormatMask != null )
					{
						str = val.ToString( labelFormatMask  );
					}
					else
					{
						str = val.ToString( );
					}
				}
			}
			catch( Exception )
			{
				str = val.ToString();
			}

			if( MaxDisplayedLabelChars > 0 && str.Length > MaxDisplayedLabelChars )
			{
				str = str.Substring( 0, MaxDisplayedLabelChars ) + "...";
			}

			return( str );
		}
		

		/// <summary>
		/// Determines whether the axis is label gap aligned (essentially used as adjustment factor for Bar charts).
		/// </summary>
		protected virtual bool IsLabelGapAligned()
		{
			return( false );
		}
		
		/**********************************************************************/
		/// <summary>
		/// Handles axis label property changes.
		/// </summary>
		protected void PropertyChangedHandler( System.Object sender, PropertyEventArgs e )
		{
			// Default painter settings are recomputed before listeners are notified, so they see
			// the updated values.
			TextPainterPropsChanged();  // used to re-calc default text painter props
			FirePropertyChangedEvent( e );
		}
		
		/// <summary>
		/// Base class TextPainter props changed routine. Axis overrides and handles event.
		/// </summary>
		public virtual void TextPainterPropsChanged()
		{
		}

		protected override void SerializeToElement(XmlTextWriter writer, TemplateFlags flags)
		{
			try
			{
				writer.WriteElementString( "gridLinesOn", GridLinesOn.ToString() );
				writer.WriteElementString( "axisMode", AxisMode.ToString() );
				writer.WriteElementString( "labelOffset", LabelOffset.ToString() );
				// The XmlTextReader in SerializeFromElement reads these elements strictly in
				// sequence, so the write order here must stay the same as the read order there.
				// Any element added here has to be read at the matching position.
				writer.WriteElementString( "labelFormatMask", LabelFormatMask );
				writer.WriteElementString( "color", Color.ToArgb().ToString() );
				writer.WriteElementString( "lineWidth", LineWidth.ToString() );

				GridLineProperties.SerializeToTemplate( writer, flags, "gridLineProperties" );
				LabelProperties.SerializeToTemplate( writer, flags, "labelProperties" );
			}
			catch (Exception)
			{
				// probably better not to assert this since old templates will trigger this
			}
		}

		protected override void SerializeFromElement(XmlTextReader reader, TemplateFlags flags)
		{
			try
			{
				// ReadElementString consumes elements in order, so a template missing or
				// reordering one element throws. The catch then leaves every later property at its
				// current value.
				GridLinesOn		= Convert.ToBoolean( reader.ReadElementString( "gridLinesOn" ) );
				AxisMode		= (AxisMode) Enum.Parse( typeof (AxisMode), reader.ReadElementString( "axisMode" ), true );
				LabelOffset		= Convert.ToInt32( reader.ReadElementString( "labelOffset" ) );
				LabelFormatMask	= reader.ReadElementString( "labelFormatMask" );
				Color			= Color.FromArgb( Convert.ToInt32( reader.ReadElementString( "color" ) ) );
				LineWidth		= Convert.ToInt32( reader.ReadElementString( "lineWidth" ) );

				GridLineProperties.SerializeFromTemplate( reader, flags, "gridLineProperties" );
				LabelProperties.SerializeFromTemplate( reader, flags, "labelProperties" );
			}
			catch (Exception)
			{
				// probably better not to assert this since old templates will trigger this
			}
		}

		/// <summary>
		/// Overridden to save the axis properties.
		/// </summary>
		protected override void WriteToXmlNode( XmlDocument doc, TemplateFlags flags, XmlElement element )
		{
			try
			{
				// check to make sure we are not overwriting an explicitly set value w/ default
				if ( !XmlHelper.IgnoreDefaultValue( flags, this, "MaxDisplayedLabelChars" ) )
				{
					XmlHelper.WriteElementString( doc, element, "maxDisplayedLabelChars", MaxDisplayedLabelChars.ToString() );
				}

				// check to make sure we are not overwriting an explicitly set value w/ default
				if ( !XmlHelper.IgnoreDefaultValue( flags, this, "GridLinesOn" ) )
				{
					XmlHelper.WriteElementString( doc, element, "gridLinesOn", GridLinesOn.ToString() );
				}

				// check to make sure we are not overwriting an explicitly set value w/ default
				if ( !XmlHelper.IgnoreDefaultValue( flags, this, "AxisMode" ) )
				{
					XmlHelper.WriteElementString( doc, element, "axisMode", AxisMode.ToString() );
				}

				// check to make sure we are not overwriting an explicitly set value w/ default
				if ( !XmlHelper.IgnoreDefaultValue( flags, this, "LabelOffset" ) )
				{
					XmlHelper.WriteElementString( doc, element, "labelOffset", LabelOffset.ToString() );
				}

				// check to make sure we are not overwriting an explicitly set value w/ default
				if ( !XmlHelper.IgnoreDefaultValue( flags, this, "LabelFormatMask" ) )
				{
					XmlHelper.WriteElementString( doc, element, "labelFormatMask", LabelFormatMask );
				}

				// check to make sure we are not overwriting an explicitly set value w/ default
				if ( !XmlHelper.IgnoreDefaultValue( flags, this, "Color" ) )
				{
					XmlHelper.WriteElementColor( doc, element, "color", Color );
				}

				// check to make sure we are not overwriting an explicitly set value w/ default
				if ( !XmlHelper.IgnoreDefaultValue( flags, this, "LineWidth" ) )
				{
					XmlHelper.WriteElementString( doc, element, "lineWidth", LineWidth.ToString() );
				}

				XmlNode gridLinePropertiesNode = GridLineProperties.WriteProperties( doc, flags, "gridLineProperties" );
				if( gridLinePropertiesNode != null )
				{
					element.AppendChild( gridLinePropertiesNode );
				}

				XmlNode labelPropertiesNode = LabelProperties.WriteProperties( doc, flags, "labelProperties" );
				if( labelPropertiesNode != null )
				{
					element.AppendChild( labelPropertiesNode );
				}

			}
			catch(Exception)
			{
				// probably better not to assert this since old templates will trigger this
			}
		}
		
		/// <summary>
		/// Overridden to load the base axis bounds properties. Note, this calls ReadFromXmlNode Line so line gets init. as well.
		/// </summary>
		protected override void ReadFromXmlNode( XmlNode node, TemplateFlags flags )
		{
			try
			{
				// Each element is optional, so partial templates apply only what they contain. An
				// exception part way through keeps the values already applied.
				if ( XmlHelper.DoesElementExist( node, "maxDisplayedLabelChars" ) )
				{
					MaxDisplayedLabelChars = XmlHelper.ReadElementInt( node, "maxDisplayedLabelChars" );
				}

				if ( XmlHelper.DoesElementExist( node, "gridLinesOn" ) )
				{
					GridLinesOn = XmlHelper.ReadElementBoolean( node, "gridLinesOn" );
				}

				if ( XmlHelper.DoesElementExist( node, "axisMode" ) )
				{
					AxisMode = (AxisMode) Enum.Parse( typeof( AxisMode ), XmlHelper.ReadElementString( node, "axisMode" ), true );
				}

				if ( XmlHelper.DoesElementExist( node, "labelOffset" ) )
				{
					LabelOffset = XmlHelper.ReadElementInt( node, "labelOffset" );
				}

				if ( XmlHelper.DoesElementExist( node, "labelFormatMask" ) )
				{
					LabelFormatMask = XmlHelper.ReadElementString( node, "labelFormatMask" );
				}

				if ( XmlHelper.DoesElementExist( node, "color" ) )
				{
					Color = XmlHelper.ReadElementColor( node, "color" );
				}
				
				if ( XmlHelper.DoesElementExist( node, "lineWidth" ) )
				{
					LineWidth = XmlHelper.ReadElementInt( node, "lineWidth" );
				}

				if( XmlHelper.DoesElementExist( node, "gridLineProperties" ) )
				{
					GridLineProperties.ReadProperties( XmlHelper.GetChildNode( node, "gridLineProperties" ), flags );
				}

				if( XmlHelper.DoesElementExist( node, "labelProperties" ) )
				{
					LabelProperties.ReadProperties( XmlHelper.GetChildNode( node, "labelProperties" ), flags );
				}

			}
			catch(Exception)
			{
				// probably better not to assert this since old templates will trigger this
			}
		}

		



		/********************************************************************************************************************/
		/// <summary>
		/// Auto rounds the min and max values to the provided tick interval.
		/// </summary>
		/// <param name="min">The minimum value.</param>
		/// <param name="max">The maximum value</param>
		/// <param name="tickInterval">The tick interval (i.e. 10,20,30,100,200,0.1,0.2,0.3,0.4,etc.)</param>
		/// <param name="newMin">The new min value.</param>
		/// <param name="newMax">The new max value.</param>
		protected void AutoRoundValuesForTickInterval(double min, double max, double tickInterval, out double newMin, out double newMax) 
		{
			// Example: min -23, max 47, interval 10 gives -30..50. Any min of zero or above pins
			// newMin to 0, and equal bounds are returned unchanged.
			newMin = min;
			newMax = max;

		    if( min == max ) 
		        return;

			newMax = GetNextHigherValue( tickInterval, max );

		    if( min<0 )
		    {
				double val = GetNextHigherValue( tickInterval, Math.Abs( min ) );
				// The negative side is rounded on its magnitude, so it also moves away from zero.
				newMin = val * -1f;
		    }
		    else 
		        newMin = 0.0;
		}


		/// <summary>
		/// Auto rounds the min and max values to the provided tick count.
		/// </summary>
		/// <param name="min">The minimum value.</param>
		/// <param name="max">The maximum value</param>
		/// <param name="tickCount">The tick count (i.e. 6)</param>
		/// <param name="newMin">The new min value.</param>
		/// <param name="newMax">The new max value.</param>
		protected void AutoRoundValuesForTickCount( double min, double max, int tickCount, out double newMin, out double newMax ) 
		{ 
			newMin = min;
			newMax = max;

			if( tickCount<=0 ) 
				return;
		    if( newMin == newMax ) 
		        return ;
		
		    // Make sure the range includes zero somewhere, so that autorounding won't cause ranges to come out
		    // disproportionately on the plus or minus side.
		    if( max>0 && min>0 ) 
		        min=0;
		    else if( max<0 && min<0 ) 
		        max=0;
        
		    // All values autoround to the 1-100 range by rounding up to the next multiple in the list:
		    // {5, 10,15,20,25,30,35,40,50,75,100}
		    if( max>=1 && max<=100 && min>=0 ) 
		    { 
				newMin = 0;
				newMax = AutoRoundForMax100( max );
			    return;
		    } 
		    // Similarly, all values autorange to the -1 to -100 range by using this list and then negating:
		    // {5, 10,15,20,25,30,35,40,50,75,100}
		    else if( min<=(-1) && min>=(-100) && max<=0 ) 
		    { 
				newMax = 0;
				newMin = AutoRoundForMinNeg100( min );
			    return;
		    }

		    // Example: min -120, max 340, tickCount 5 gives a range of 460 and an ideal separation
		    // of 92. The search then settles on pwr = 1, so lowEst = 10 and highEst = 100.
		    double range=max-min; //so that we don't divide by zero if min=max
		    double idealTickSeparation = range/(tickCount);

		    // 1. First we need to compare idealTickSeparation to find a base such that our values will be rounded
		    // to a multiple of that base.  ie a base of 200 would mean 325.345 would get rounded to 400.
		    // 2. 'foo' marks a tick separation below one, in which case the search runs over negative powers of ten.
		    int pwr=0;
		    bool hasFoundPlaceHolder=false;
		    bool foo=false, stored=false;
		    // Tenths grabs the next placeholder lower (0.1,0.01,0.001,0.0001 etc).
		    if(idealTickSeparation<1f) { pwr=-1; foo=true;}
		    while(!hasFoundPlaceHolder) 
		    {
				if(Math.Pow( 10, pwr )==double.NaN)
				{
					hasFoundPlaceHolder=true;
					pwr--;
					break;
				}
				else if(Math.Pow( 10, pwr+1 )==double.NaN)
				{
					hasFoundPlaceHolder=true;
					break;
				}
				else if(!foo)
				{
					if( Math.Pow( 10, pwr )<=idealTickSeparation && idealTickSeparation<Math.Pow( 10, (pwr+1) ) )
					{ 
						hasFoundPlaceHolder=true;
						break;
					}
				}
				else
				{
					if( (Math.Pow( 10, (-pwr) )>=idealTickSeparation) && (idealTickSeparation>Math.Pow( 10, (-(pwr+1)) )) )
					{
						hasFoundPlaceHolder=true;
						break;
					}
				}
				pwr++;
		    }
		    if(foo) 
			    pwr = -pwr;

		    double highEst, lowEst;

		    if(foo) 
		    {
				highEst=Math.Pow( 10, pwr );
				if(Math.Pow( 10, pwr-1)==double.NaN) lowEst=highEst;
				else lowEst=Math.Pow( 10, pwr-1);
		    } 
		    else 
		    {
				lowEst=Math.Pow( 10, pwr );
				if(Math.Pow( 10, pwr + 1)==double.NaN) highEst=lowEst;
				else highEst=Math.Pow( 10, (pwr+1) );
		    }
		    // lowEst and highEst store the two approximate values for base interval.
		    // We first try to use the lowEst as our base interval.
		    // If the rounded values enclose the range, we return the result.
		    // If not, we resort to the other resultant high estimate and apply the same technique.
		    double cl = ClosestLowValue(min,lowEst);
		    double ch = ClosestHighValue(max,lowEst);
		    if(cl<=min && ch>=max) 
		    {
				newMin=cl; newMax=ch;
		    } 
		    else 
		    {
				double clH = ClosestLowValue(min,highEst);
				double chH = ClosestHighValue(max,highEst);
				if(clH<=min && chH>=max) { newMin=clH; newMax=chH;}
		    }
		    return;
		}

		/// <summary>
		/// Smart scaling for tick interval. Uses a default tick count of five.
		/// </summary>
		/// <param name="min"></param>
		/// <param name="max"></param>
		/// <param name="tickInterval"></param>
		/// <param name="newMin"></param>
		/// <param name="newMax"></param>
		protected void SmartScalingValuesForTickInterval( double min, double max, double tickInterval, out double newMin, out double newMax ) 
		{
			// tickInterval is not consulted here; the range is always scaled as if for five ticks.
			SmartScalingValuesForTickCount( min, max, 5, out newMin, out newMax );
		}
		
		/// <summary>
		/// Smart scaling for tick count.
		/// </summary>
		/// <param name="min"></param>
		/// <param name="max"></param>
		/// <param name="tickCount"></param>
		/// <param name="newMin"></param>
		/// <param name="newMax"></param>
		protected void SmartScalingValuesForTickCount( double min, double max, int tickCount, out double newMin, out double newMax )
		{ 
			newMin = min;
			newMax = max;
			if( tickCount<=0 || newMin==newMax ) 
				return ;

			bool isOnlyNegative = false;
			bool isOnlyPositive = false;

			// Single-signed data is anchored at zero on the empty side, and only the side holding
			// data is scaled.
			if( max>0 && min>0 ) 
			{ 
				min=0;
				isOnlyPositive = true;
			}
			else if( max<0 && min<0 ) 
			{ 
				max=0;
				isOnlyNegative = true;
			}

			// we must deal with the extreme case of the Axis containing either all positive
			// numbers or all negative numbers.  In either case we want to zero out the axis
			// on the side containing no data but we want to smart scale the side containing data.

			double tenth, signifDigits;
			if( isOnlyPositive && !isOnlyNegative )
			{
				// Now we need to get the increment needed which is the tenth of the number and the significant digits
				// for this number.
				if( max < 1 )
					SmartScalingCalcRange( max, -15, 1, false, out tenth, out signifDigits );
				else
					SmartScalingCalcRange( max, -1, 1, false, out tenth, out signifDigits );

				newMin = 0;
				newMax = signifDigits * tenth;

				return;
			}

			if( isOnlyNegative && !isOnlyPositive )
			{
				if( -1d < min )
					SmartScalingCalcRange( min, -15, 1, true, out tenth, out signifDigits );
				else
					SmartScalingCalcRange( min, -1, 1, true, out tenth, out signifDigits );


				newMin = signifDigits * tenth;
				newMax = 0;
				
				return;
			}

			if( max < 1 )
				SmartScalingCalcRange( max, -15, 1, false, out tenth, out signifDigits );
			else
				SmartScalingCalcRange( max, -1, 1, false, out tenth, out signifDigits );
			
			newMax	= signifDigits * tenth;

			if( -1d < min )
				SmartScalingCalcRange( min, -15, 1, true, out tenth, out signifDigits );
			else
				SmartScalingCalcRange( min, -1, 1, true, out tenth, out signifDigits );

			
			newMin	= signifDigits * tenth;
		}


		/// <summary>
		/// Finds a power-of-ten step so that dataLimit / tenth falls to 10 or below, then rounds up
		/// to whole steps. For 347 from 10^-1: 3470, then 347, then 34.7, then 3.47, so tenth = 100
		/// and signifDigits = 4, giving 400. With isNegative the step is negated, so -347 yields 4
		/// * -100 = -400.
		/// </summary>
		static private void SmartScalingCalcRange( double dataLimit, int toThePower, int powerIncrement, bool isNegative, out double tenth, out double signifDigits )
		{
			tenth = Math.Pow(10d, toThePower);
			if( isNegative )
				tenth = -tenth;

			bool hasFoundSignifDigits = false;
			while( !hasFoundSignifDigits ) 
			{
				double eval = dataLimit / tenth;
				// An eval that rounds to 10 (for example 10.3) also stops the search. signifDigits
				// then becomes 11 with the current step rather than 2 with a step ten times
				// larger.
				if( (eval > 10) && (Math.Round( eval, 0 ) != 10) )
				{
					toThePower += powerIncrement;
					tenth = Math.Pow( 10, toThePower );
					if(isNegative) 
						tenth = -tenth;
				}
				else 
					break;
			}

			// The quotient is always positive, because tenth carries the same sign as dataLimit.
			// Ceiling therefore rounds away from zero for both the max and the min side.
			signifDigits = Math.Ceiling( dataLimit / tenth );
		}
		
		/// <summary>
		/// Snaps a max in 1..100 up to the next entry of the 5..100 list, for example 42 to 50.
		/// Values outside 1..100 come back unchanged.
		/// </summary>
		private double AutoRoundForMax100(double max) 
		{
		    double newMax=max;
		    if(1<=max && max<=5) newMax=5f;
		    else if(5<max & max<=10) newMax=10f;
		    else if(10<max && max<=15) newMax=15f;
		    else if(15<max && max<=20) newMax=20f;
		    else if(20<max && max<=25) newMax=25f;
		    else if(25<max && max<=30) newMax=30f;
		    else if(30<max && max<=35) newMax=35f;
		    else if(35<max && max<=40) newMax=40f;
		    else if(40<max && max<=50) newMax=50f;
		    else if(50<max && max<=75) newMax=75f;
		    else if(75<max && max<=100) newMax=100f;
		    return newMax;
		}

		/// <summary>
		/// This is the mirror of AutoRoundForMax100 for -1..-100, for example -42 to -50.
		/// </summary>
		private double AutoRoundForMinNeg100(double min) 
		{
		    double newMin=min;
		    if(-5<=min && min<=-1) newMin=-5f;
		    else if(-10<=min && min<-5) newMin=-10f;
		    else if(-15<=min && min<-10) newMin=-15f;
			else if(-20<=min && min<-15) newMin=-20f;
			else if(-25<=min && min<-20) newMin=-25f;
			else if(-30<=min && min<-25) newMin=-30f;
			else if(-35<=min && min<-30) newMin=-35f;
			else if(-40<=min && min<-35) newMin=-40f;
			else if(-50<=min && min<-40) newMin=-50;
			else if(-75<=min && min<-50) newMin=-75;
			else if(-100<=min && min<-75) newMin=-100;
		    return newMin;
		}

		/// <summary>
		/// Returns the largest multiple of interval at or below actual, found by a linear count of
		/// multiples. For example, (-120, 10) gives -120 and (37, 10) gives 30. Large ratios of
		/// actual to interval cost one loop pass per multiple.
		/// </summary>
		private double ClosestLowValue(double actual, double interval) 
		{
		    if(actual==0) return 0f;
		    int multiplier=0;
		    bool plausibleSolutionFound=false;
		    bool valNegative=false;

			if(actual<0) 
			{ 
				// For negative values the interval is negated so the same count moves downward.
				// The bracket test is mirrored to match.
				interval=-interval; 
				valNegative=true;
			}


			while(!plausibleSolutionFound) 
			{
				if(interval*multiplier==double.NaN)
				{
					plausibleSolutionFound=true;
					multiplier--;
					break;
				}
				else if(interval*(multiplier+1)==double.NaN)
				{
					plausibleSolutionFound=true;
					multiplier--;
					break;
				}
				else if(valNegative)
				{
					if( (interval*(multiplier+1) <= actual) && (actual < interval*(multiplier)) ) 
					{
						plausibleSolutionFound=true;
						break;
					}
				}
				else
				{
					if( interval*multiplier <= actual && actual < interval*(multiplier+1) )
					{
						plausibleSolutionFound=true;
						break;
					}
				}
				multiplier++;
			}
		   
		    double ret=0f;
		    if( plausibleSolutionFound )
		    {
				if(valNegative) ret = interval*(multiplier+1); 
				else ret = interval*multiplier; 
		    }

		    return ret;
		}

		/// <summary>
		/// Returns the smallest multiple of interval at or above actual. For example, (340, 10)
		/// gives 340 and (-37, 10) gives -30. Zero returns 0 without looping.
		/// </summary>
		private double ClosestHighValue(double actual, double interval) 
		{
		    if(actual==0) return 0f;
		    int multiplier=0;
		    bool plausibleSolutionFound=false;
		    bool valNegative=false;

		    if(actual<0) 
			{
				interval=-interval;
				valNegative=true;
			}

			while(!plausibleSolutionFound) 
			{
				if(interval*multiplier==double.NaN)
				{
					plausibleSolutionFound=true;
					multiplier--;
					break;
				}
				else if(interval*(multiplier+1)==double.NaN)
				{
					plausibleSolutionFound=true;
					multiplier--;
					break;
				}
				else if(valNegative)
				{
					if( (interval*(multiplier+1) < actual) && (actual <= interval*(multiplier)) ) 
					{
						plausibleSolutionFound=true;
						break;
					}
				}
				else
				{
					if( interval*multiplier < actual && actual <= interval*(multiplier+1) )
					{
						plausibleSolutionFound=true;
						break;
					}
				}
				multiplier++;
			}
		    
			double ret=0f;
			if( plausibleSolutionFound )
			{
				if(valNegative) ret = interval*multiplier; 
				else ret = interval*(multiplier+1); 
			}
			return ret;
		}

		/// <summary>
		/// Returns the next multiple of the increment at or above the current value.
		/// </summary>
		/// <param name="increment">The increment to round to.</param>
		/// <param name="curValue">The value to round.</param>
		private double GetNextHigherValue( double increment, double curValue ) 
		{
		    // Just return the increment as the min (or max) if the current value is not larger.
		    if( increment>=curValue ) 
		    { 
				return( increment );
		    }
        
		    // Rounding to 9 places absorbs floating remainder noise, so exact multiples such as
		    // 0.3 with a step of 0.1 are returned unchanged instead of being pushed up a full
		    // step.
		    double res=Math.Round(Math.IEEERemainder(curValue, increment),9);

    	    if(res<0) 
    	    {
				res = increment+res;
				return Math.Round(curValue+(increment-res),9);
    	    } 
    	    else if(res>0) 
    	    {
    	    	return Math.Round(curValue + (increment-res),9);
    	    }
    	    
    	    // Already a multiple of the increment.
    	    return curValue;
		}


	}

}

using System;
using System.Windows.Forms;
using System.Drawing;
using System.Collections;
using System.ComponentModel;
using System.Xml;
using System.Drawing.Design;
using System.Drawing.Drawing2D;
using SolvoTro.IxsaVex.SeriesData;

namespace SolvoTro.IxsaVex.Charting
{
  /// <summary>
  /// Axis that is drawn radially about the center of the chart
  /// </summary>
  [TypeConverterAttribute(typeof(AxisConverter)), BrowsableAttribute(true), DescriptionAttribute("Expand to see Axis properties")]
  public partial class AxisAngular : AxisBase
  {
    /// <summary>
    /// The method to use when determining the maxAxisValue.  AutoRound
    /// will auto round to the nearest power of 10.  UserDefined will require a 
    /// maxAxisValue be given. BestFit will use the majorTickInterval and minorTicks
    /// to meet the needs to accurately represent the data.
    /// </summary>
    [NotifyParentPropertyAttribute(true), DescriptionAttribute("Determines where/how the axis obtains the value range for the axis."), DefaultValueAttribute(AxisScaleType.ZeroOrigin), BrowsableAttribute(true)]
    public AxisScaleType AxisScale
    {
      get { return propAxisScale; }
      // Every setter triggers a layout recalculation, even when the same value is assigned.
      set { propAxisScale = value; FireRecalcLayoutEvent(); }
    }

    /// <summary>
    /// Defines the angular starting position for the min value of the axis.
    /// </summary>
    [NotifyParentPropertyAttribute(true), DescriptionAttribute("Defines the angular staring position for the min value of the axis."), DefaultValueAttribute(PolarAxisPositionType.Right), BrowsableAttribute(true)]
    public PolarAxisPositionType StartPosition
    {
      get { return this.propAxisStartLocation; }
      set { this.propAxisStartLocation = value; FireRecalcLayoutEvent();  }
    }

    /// <summary>
    /// Determines which direction the series will display around the axis origin.
    /// </summary>
    [NotifyParentPropertyAttribute(true), DescriptionAttribute("Defines which direction the series will display around the origin."), DefaultValueAttribute(RotationDirection.CounterClockwise), BrowsableAttribute(true)]
    public RotationDirection RotationDirection
    {
      get { return this.propRotationDirection; }
      set { this.propRotationDirection = value; FireRecalcLayoutEvent();  }
    }

    /// <summary>
    /// Determines the units for the angular values on the axis.
    /// </summary>
    [NotifyParentPropertyAttribute(true), DescriptionAttribute("Determines the units for the angular values on the axis."), DefaultValueAttribute(AngularUnits.Degrees), BrowsableAttribute(true)]
    public AngularUnits AngularUnits
    {
      get { return this.propAngularUnits; }
      set { this.propAngularUnits = value; FireRecalcLayoutEvent();  }
    }

    /// <summary>
    /// Determines the number of degress for one full revolution of the axis.
    /// </summary>
    [NotifyParentPropertyAttribute(true), DescriptionAttribute("Determines the number of degress for one full revolution of the axis."), DefaultValueAttribute(360.0f), BrowsableAttribute(true)]
    public float DegreesPerRevolution
    {
      get { return this.propDegreesPerRevolution; }
      set 
      { 
        // Zero or negative values are ignored. The revolution size is a divisor in TransformPoint
        // and a multiplier everywhere else, so it must stay positive.
        if (0 < value) 
        {
          this.propDegreesPerRevolution = value; 
          FireRecalcLayoutEvent();  
        }
      }
    }

    /// <summary>
    /// User defined minimum Axis Value. Only required if AxisScale is UserDefined.
    /// </summary>
    [NotifyParentPropertyAttribute(true), DescriptionAttribute("User defined minimum axis value."), DefaultValueAttribute(0.0), BrowsableAttribute(true)]
    public double MinAxisValueUser
    {
      get { return propUserMinValue; }
      set { propUserMinValue = value; FireRecalcLayoutEvent();  }
    }

    /// <summary>
    /// User defined maximum Axis Value. Only required if AxisScale is UserDefined.
    /// </summary>
    [NotifyParentPropertyAttribute(true), DescriptionAttribute("User defined maximum axis value."), DefaultValueAttribute(0.0), BrowsableAttribute(true)]    
    public double MaxAxisValueUser
    {
      get { return propUserMaxValue; }
      set {  propUserMaxValue = value; FireRecalcLayoutEvent(); }
    }

    /// <summary>
    /// Determines the interval between major tick marks
    /// </summary>
    [NotifyParentPropertyAttribute(true), DescriptionAttribute("Defines the interval between major tick marks."), DefaultValueAttribute(0.0), BrowsableAttribute(true)]
    public double MajorTickInterval
    {
      get { return this.propMajorTickInterval; }
      set { this.propMajorTickInterval = value; FireRecalcLayoutEvent(); }
    }

    [NotifyParentPropertyAttribute(true), DescriptionAttribute("Determines how the tick marks draw when turned on."), DefaultValueAttribute(TickDrawStyle.ThroughAxis), BrowsableAttribute(true)]
    public TickDrawStyle TickDrawStyle
    {
      get { return propTickDrawStyle; }
      set { propTickDrawStyle = value; FireRecalcLayoutEvent(); }
    }

    [NotifyParentPropertyAttribute(true), DescriptionAttribute("Turns tick marks on and off."), DefaultValueAttribute(TickMode.OnStartAtMinValue), BrowsableAttribute(true)]
    public TickMode TickMode
    {
      get { return this.propTickMode; }
      set { this.propTickMode = value; FireRecalcLayoutEvent(); }
    }


    /// <summary>
    /// Determines the number of minor ticks to display between each major tick.
    /// </summary>
    [NotifyParentPropertyAttribute(true), DescriptionAttribute("Defines the number of minor ticks to display between each major tick."), DefaultValueAttribute(0), BrowsableAttribute(true)]
    public int MinorTicks
    {
      get { return this.propMinorTicks; }
      set { this.propMinorTicks = value; FireRecalcLayoutEvent(); }
    }

    [NotifyParentPropertyAttribute(true), DescriptionAttribute("Defines the size of the tick marks."), DefaultValueAttribute(4), BrowsableAttribute(true)]
    public int TickSize
    {
      get { return this.propTickSize; }
      set 
      {
        this.propTickSize = value; 
        FireRecalcLayoutEvent();
      }
    }


    /// <summary>
    /// Turns units label on and off. Applicable only to RadialAxis & AngularAxis.
    /// </summary>
    [NotifyParentPropertyAttribute(true), DescriptionAttribute("Enables the labels to write out Radians or ° units along with the data value"), DefaultValueAttribute(true), BrowsableAttribute(true)]        
    public bool LabelUnitsOn
    {
      get { return propLabelUnitsOn; }
      set { propLabelUnitsOn = value; FireRecalcLayoutEvent();  }
    }

    /// <summary>
    /// Offsets the begining of the axis by x degrees from the Origin/0.  
    /// Positive values move the axis clockwise (or in direction of RotationDirection)
    /// around the circle by the specificied number of degrees.  Must have StartPosition
    /// equal UseStartAngle
    /// </summary>
    [NotifyParentPropertyAttribute(true), DescriptionAttribute("Defines a start angle for the axis. Must have StartPosition equal to UseStartAngle"), DefaultValueAttribute(0), BrowsableAttribute(true)]
    public int StartAngle
    {
      get { return this.propStartAngle; }
      // StartAngle only takes effect when StartPosition is UseStartAngle, and it is always read in
      // 360-based degrees.
      set { this.propStartAngle = value; FireRecalcLayoutEvent(); }
    }

    /// <summary>
    /// Defines the starting value for all grid lines.
    /// </summary>
    [NotifyParentPropertyAttribute(true), DescriptionAttribute("Defines the starting value for all grid lines."), DefaultValueAttribute(-1.0f), BrowsableAttribute(true)]
    public double GridLineStartRadius
    {
      get { return this.propGridLineStartRadius; }
      set 
      { 
        // Unlike the other setters, these fire a layout recalculation only when the value actually
        // changes.
        if (this.propGridLineStartRadius != value) 
        {
          this.propGridLineStartRadius = value; 
          FireRecalcLayoutEvent();
        }
      }
    }

    [NotifyParentPropertyAttribute(true), DescriptionAttribute("Defines the ending value for all grid lines."), DefaultValueAttribute(-1.0f), BrowsableAttribute(true)]
    public double GridLineEndRadius
    {
      get { return this.propGridLineEndRadius; }
      set 
      { 
        if (this.propGridLineEndRadius != value) 
        {
          this.propGridLineEndRadius = value; 
          FireRecalcLayoutEvent();
        }
      }
    }

    private AxisScaleType propAxisScale;
    private PolarAxisPositionType propAxisStartLocation;
    private RotationDirection propRotationDirection;
    private AngularUnits propAngularUnits;
    private float propDegreesPerRevolution;
    private double propUserMinValue;
    private double propUserMaxValue;
    private double propMajorTickInterval;
    private TickDrawStyle propTickDrawStyle;
    private TickMode propTickMode;
    private int propMinorTicks;
    private int propTickSize;
    private bool propLabelUnitsOn;
    private int propStartAngle;

    private double propGridLineStartRadius;
    private double propGridLineEndRadius;

    /// <summary>
    /// These are filled by ReconcileAxisToData and turned into activeMinValue and activeMaxValue by
    /// PrepareAxisCoordinateSystem.
    /// </summary>
    internal double minAxisValueCalculated = 0;
    internal double maxAxisValueCalculated = 0;
    internal int totalDataPoints = 0;
    
    internal Rectangle worldExtent;
    internal Point  originWorldPoint;

    /// <summary>
    /// Stays -1 until SetWorldExtents runs, and point transforms use it directly.
    /// </summary>
    internal int axisRadius = -1;

    /// <summary>
    /// The clip ring extends this many pixels beyond the circle, and GetHitTestOffset exposes the
    /// same value.
    /// </summary>
    private int hitTestOffset = 10;

    internal double activeMinValue = 0;
    internal double activeMaxValue = 0;
    internal double intervalSpan = 0;
    /// <summary>
    /// When this is null, TransformPointFromCenter places every point on the axis circle.
    /// </summary>
    internal AxisRadial axisRadialHelper = null;
    #region Public Methods

    public override SeriesComponent GetSeriesComponentType()
    {
      return SeriesComponent.Angle;
    }

    /// <summary>
    /// Method to handle radial values with out any angular offset
    /// </summary>
    public PointF TransformPointOnAxis(double angle, double radialOffset) 
    {
      float xPointModifier = 0;
      float yPointModifier = 0;

      TransformPoint(angle, out xPointModifier, out yPointModifier);

      PointF retPoint = new PointF(0, 0);    
      // An offset of 0 lands on the axis circle, and an offset of -axisRadius lands on the origin.
      // Before SetWorldExtents runs, axisRadius is -1.
      retPoint.X = originWorldPoint.X + (xPointModifier * (float)(axisRadius + radialOffset) ); 
      retPoint.Y = originWorldPoint.Y + (yPointModifier * (float)(axisRadius + radialOffset) ); 

      return retPoint;
    }

    /// <summary>
    /// Handles a radial value to transform to a point on the circle using the radial
    /// axis min and max values stored from call to GenerateDrawingObjects.
    /// </summary>
    /// <param name="angle"></param>
    /// <param name="radialValue"></param>
    /// <returns></returns>
    public PointF TransformPointFromCenter(double angle, double radialValue) 
    {
      double radialOffset = 0;

      if (null != this.axisRadialHelper) 
      {
        // Maps a radial data value linearly onto the radius in pixels. The radial axis must have a
        // different minimum and maximum, since their difference is the divisor.
        double radialWorldSlot = radialValue - this.axisRadialHelper.GetActiveMinValue();
        double percentSlot = radialWorldSlot * ((double)this.axisRadius / (this.axisRadialHelper.GetActiveMaxValue() - this.axisRadialHelper.GetActiveMinValue()));
        // The offset is relative to the circle edge. For example, with radius 100, radial range
        // 0..50 and value 25: slot = 25 * 2 = 50, offset = 50 - 100 = -50, so the point sits 50 px
        // from the center. With no radial helper, points fall on the circle itself.
        radialOffset = (percentSlot - (double)this.axisRadius);
      }

      return TransformPointOnAxis(angle, radialOffset);
    }


    /// <summary>
    /// Transforms the specified angle into an x,y position modifier from the origin.
    /// The return values of xPointModifier and yPointModifier should be multiplied
    /// by any radial offset as well as added to the origin to get the full 
    /// position of a point plotted on or off of the axis.
    /// </summary>
    /// <param name="angle">Angular position as if the circle's origin was on a 360 degree scale system.</param>
    /// <param name="xPointModifier">Modifier on X Origin to arrive at a point</param>
    /// <param name="yPointModifier">Modifier on Y Origin to arrive at a point</param>
    public void TransformPoint(double angle, out float xPointModifier, out float yPointModifier) 
    {
      try
      {
        //transform the angle to the axis range and based on the mapping to start position, 
        //rotation direction and degreesPerRevolution  

        double internalAngle = angle;
        // Angles are measured from activeMinValue, so PrepareAxisCoordinateSystem must run first.
        // Otherwise the minimum is whatever was left from the last layout.
        double internalMinValue = activeMinValue;
      
        float internalDegreesPerRevolution = this.propDegreesPerRevolution; //note: degrees always the most precise store of value, by default
        // Angle, minimum and revolution are all scaled by the same factor. Their ratio is
        // unchanged, so the result differs from the degree path only by float rounding.
        if (AngularUnits.Radians == this.propAngularUnits) 
        {
          float conversionFactor = (float) (System.Math.PI / 180.0f); //convert to radians
          internalAngle = (float) (angle  * conversionFactor);
          internalMinValue = (float) (activeMinValue * conversionFactor);
          internalDegreesPerRevolution = (float) (this.propDegreesPerRevolution * conversionFactor);          
        }

        // Maps the angle to radians of a full turn. With DegreesPerRevolution 360, activeMinValue
        // 0 and angle 90, this gives (2π / 360) * 90 = π/2. With DegreesPerRevolution 400, the
        // same angle gives about 1.414 radians, because the revolution size rescales every value.
        float anglePercentOfCircle = (float)(((2 * System.Math.PI) / internalDegreesPerRevolution) * (internalAngle - internalMinValue));

        //calculate to world coordinates
        //degreesToZero takes into account the clockwise/counterClockwise setting of the axis and modifies the start pos after the angle
        //has been calculated
        float degreesToFloat;
      
        switch (this.propAxisStartLocation) 
        {
          case PolarAxisPositionType.Right:
            degreesToFloat = 0.0f;
            break;
          case PolarAxisPositionType.Top:
            degreesToFloat = (float) (System.Math.PI / 2.0);
            break;
          case PolarAxisPositionType.Left:
            degreesToFloat = (float) System.Math.PI;
            break;
          case PolarAxisPositionType.Bottom:
            degreesToFloat = (float) (3.0 * (System.Math.PI / 2.0));
            break;
          case PolarAxisPositionType.UseStartAngle:
            degreesToFloat = (float) ((((double) this.propStartAngle) * System.Math.PI) / 180.0);
            break;
          // An unknown start position yields (0, 0), which puts every point at the origin.
          default:  //not supported
            xPointModifier = 0;
            yPointModifier = 0;
            return;
        }

        // The start offset is added for counter-clockwise and subtracted for clockwise. The sign
        // flip on Y below then mirrors the whole result, so the start position lands on the same
        // screen side in both directions.
        if (this.propRotationDirection == RotationDirection.CounterClockwise) 
        {
          anglePercentOfCircle += degreesToFloat;
        } 
        else 
        {                
          anglePercentOfCircle -= degreesToFloat;
        }

        float directionSign = 1.0f;
        if (RotationDirection.CounterClockwise == this.propRotationDirection) 
        {
          directionSign = -1.0f;
        }

        // For Right start and counter-clockwise with angle π/2, the modifiers are (0, -1): up on
        // the screen, whose Y grows downward. Clockwise gives (0, 1). The caller multiplies these
        // by a radius and adds the origin.
        xPointModifier = (float) (System.Math.Cos(anglePercentOfCircle));        
        yPointModifier = (float) (directionSign * System.Math.Sin(anglePercentOfCircle));
      } 
      catch (Exception) 
      {
        xPointModifier = 0;
        yPointModifier = 0;
      }  
    }

   

    /// <summary>
    /// Converts a world localized position to it's value on the given axis.
    /// This method expects the PrepareAxisCoordinateSystem 
    /// method to have previously been called to setup the range values, etc.
    /// </summary>
    public override double TransformToValue(Point point) 
    {
      double val = 0;
      try 
      {
        //calculate the angle of the point from the 0 degree mark on the circle
        //world view.

        //direction vector values
        float deltaX = point.X - originWorldPoint.X;
        // The Y difference is flipped because screen pixels grow downward. A positive deltaY
        // therefore means the point is above the origin.
        float deltaY = originWorldPoint.Y - point.Y;  //pixels positive down on 2D

        //calculate the offset on the axis in world coords
        float length = (float) System.Math.Sqrt(System.Math.Pow(deltaX, 2) + System.Math.Pow(deltaY, 2));

        // A click exactly on the center has no direction and maps to 0.
        if (0 >= length)   //on the axis origin, the angle is not defined
        {
          return 0;
        }

        // Rounding can push these ratios slightly beyond ±1. Acos and Asin return NaN outside that
        // range, so both are clamped.
        float degreeX = deltaX / length;
        degreeX = (float) System.Math.Min(degreeX, 1);
        degreeX = (float) System.Math.Max(degreeX, -1);

        float degreeY = deltaY / length;
        degreeY = (float) System.Math.Min(degreeY, 1);
        degreeY = (float) System.Math.Max(degreeY, -1);        

        //calculate degrees x and y range from -2PI to 2PI
        double xAngle = System.Math.Acos(degreeX);
        double yAngle = System.Math.Asin(degreeY);

        // Values are in the units of DegreesPerRevolution in both angular units, as in
        // TransformPoint, so the rest of this method works in that scale.
        double totalAngleInDegrees = this.propDegreesPerRevolution;
                
        //modify the radians to degrees        
        double radiansToDegreesFactor = totalAngleInDegrees / (2 * System.Math.PI);
        xAngle = xAngle * radiansToDegreesFactor;
        yAngle = yAngle * radiansToDegreesFactor;

        double degreesToZero;
        switch (this.propAxisStartLocation) 
        {
          case PolarAxisPositionType.Right:   
            degreesToZero = 0.0;   //0 degrees
            break; 

          case PolarAxisPositionType.Top:
            degreesToZero = totalAngleInDegrees * .25;  //90 degrees
            break;

          case PolarAxisPositionType.Left:  //180 degrees
            degreesToZero = totalAngleInDegrees * .50;
            break;

          case PolarAxisPositionType.Bottom:  //270 degrees
            degreesToZero = totalAngleInDegrees * .75;
            break;          

          case PolarAxisPositionType.UseStartAngle:
            // StartAngle is always read on a 360-based scale and then stretched to the revolution
            // size. For example, StartAngle 90 with a revolution of 400 gives 100.
            degreesToZero = totalAngleInDegrees * (this.StartAngle / 360.0f);
            break;

          default:
            return 0;
        }

        double startDegrees = degreesToZero;      
        double totalDegreesInAngle = totalAngleInDegrees;
        double halfCircleDegrees = totalAngleInDegrees / 2.0;
        double quarterCircleDegress = totalAngleInDegrees / 4.0;

        //need to find the quadrant the point is in in case we are in the range
        //of 0 - 90 but angling in to the axis.  In other words, degree zero is not 
        //the Right most position on the axis.  Want to ensure we get the correct
        //point mapped on the axis regardless of rotation direction.
        short quadrant;
        
        // Quadrant 1 is upper right, 2 upper left, 3 lower left and 4 lower right, taken from the
        // sign of yAngle and the size of xAngle. Points that fit none of the ranges return 0.
        if ((0 <= xAngle && quarterCircleDegress > xAngle) && (0 <= yAngle && quarterCircleDegress > yAngle)) 
        {
          quadrant = 1;
        }
        else if (quarterCircleDegress <= xAngle && halfCircleDegrees > xAngle && 0 < yAngle && quarterCircleDegress >= yAngle) 
        {
          quadrant = 2;
        }
        else if (quarterCircleDegress < xAngle && halfCircleDegrees >= xAngle && 0 >= yAngle && -1*quarterCircleDegress <= yAngle) 
        {
          quadrant = 3;
        }
        else if (0 < xAngle && quarterCircleDegress >= xAngle && 0 > yAngle && -1*quarterCircleDegress <= yAngle)
        {
          quadrant = 4;
        }
        else 
        {
          return 0;  //error case           
        }
        
        const short QUAD_1 = 1;
        const short QUAD_2 = 2;
        const short QUAD_3 = 3;

        // Each start position and direction pair needs its own formula, because Acos alone cannot
        // tell a point above the horizontal from one below it. For Right and counter-clockwise, a
        // point straight up gives xAngle 90, so the value is activeMinValue + 90. A point straight
        // down also gives xAngle 90, so the value is activeMinValue + 360 - 90.
        if (PolarAxisPositionType.Right == this.propAxisStartLocation) 
        {
          if (this.propRotationDirection == RotationDirection.CounterClockwise) 
          {            
            if (QUAD_1 == quadrant || QUAD_2 == quadrant) 
            {
              val = this.activeMinValue + startDegrees + xAngle;
            } 
            else 
            {
              val = this.activeMinValue + startDegrees + totalDegreesInAngle - xAngle;
            }
          }
          else 
          {
            if (QUAD_1 == quadrant || QUAD_2 == quadrant)
            {
              val = this.activeMinValue + startDegrees + totalDegreesInAngle  - xAngle;
            }
            else 
            {
              val = this.activeMinValue + startDegrees + xAngle;
            }
          }
        }
        else if (PolarAxisPositionType.Top == this.propAxisStartLocation)
        {
          if (this.propRotationDirection == RotationDirection.CounterClockwise) 
          {
            if (QUAD_1 == quadrant) 
            {
              val = this.activeMinValue - startDegrees + totalDegreesInAngle + xAngle;
            } 
            else if (QUAD_2 == quadrant)
            {
              val = this.activeMinValue - startDegrees + xAngle;
            }
            else 
            {
              val = this.activeMinValue - startDegrees + totalDegreesInAngle - xAngle;
            }
          }
          else
          {
            if (QUAD_1 == quadrant) 
            {
              val = this.activeMinValue + startDegrees - xAngle;
            } 
            else if (QUAD_2 == quadrant) 
            {
              val = this.activeMinValue + startDegrees + totalDegreesInAngle - xAngle;
            }
            else 
            {
              val = this.activeMinValue + startDegrees + xAngle;
            }
          }
        }
        else if (PolarAxisPositionType.Left == this.propAxisStartLocation)
        {          
          if (this.propRotationDirection == RotationDirection.CounterClockwise) 
          {
            if (QUAD_1 == quadrant || QUAD_2 == quadrant)
            {
              val = this.activeMinValue + startDegrees + xAngle;
            }
            else 
            {
              val = this.activeMinValue + startDegrees - xAngle;
            }
          }
          else
          {          
            if (QUAD_1 == quadrant || QUAD_2 == quadrant)
            {
              val = this.activeMinValue + startDegrees - xAngle;
            } 
            else 
            {
              val = this.activeMinValue + startDegrees + xAngle;
            } 
          }
        }
        else if (PolarAxisPositionType.Bottom == this.propAxisStartLocation)
        {
          if (this.propRotationDirection == RotationDirection.CounterClockwise) 
          {
            if (QUAD_1 == quadrant || QUAD_2 == quadrant) 
            {
              val = this.activeMinValue - startDegrees + totalDegreesInAngle + xAngle;
            }
            else if (QUAD_3 == quadrant)
            {
              val = this.activeMinValue - startDegrees + 2 * totalDegreesInAngle - xAngle;
            }
            else 
            {
              val = this.activeMinValue - startDegrees + totalDegreesInAngle - xAngle;
            }
          }
          else
          {        
            if (QUAD_1 == quadrant || QUAD_2 == quadrant) 
            {
              val = this.activeMinValue + startDegrees - xAngle;
            } 
            else if (QUAD_3 == quadrant) 
            {
              val = this.activeMinValue + startDegrees - totalDegreesInAngle + xAngle;
            }
            else
            {
              val = this.activeMinValue + startDegrees + xAngle;
            }
          }
        }

        //this axis type will work with the angle varying from 0 to 360 regardless of
        //starting point.
        else  
        {          
          if (this.StartAngle <= 180)
          {
            if (xAngle <= startDegrees)
            {
              if (QUAD_1 == quadrant || QUAD_2 == quadrant)
              {
                val = this.activeMinValue - startDegrees + totalDegreesInAngle + xAngle;
              }
              else 
              {
                val = this.activeMinValue - startDegrees + totalDegreesInAngle - xAngle;
              }
            }
            else 
            {
              if (QUAD_1 == quadrant || QUAD_2 == quadrant) 
              {
                val = this.activeMinValue - startDegrees + xAngle;
              }
              else 
              {
                val = this.activeMinValue - startDegrees + totalDegreesInAngle - xAngle;
              }
            }
          }
          else 
          {
            if (QUAD_1 == quadrant || QUAD_2 == quadrant) 
            {
              val = this.activeMinValue - startDegrees + totalDegreesInAngle + xAngle;
            }  
            else 
            {
              val = this.activeMinValue - startDegrees + totalDegreesInAngle - xAngle;
            }

            // With start angles above 180, a result below zero or below the minimum has wrapped
            // backwards, so one full revolution is added.
            if (0 > val || this.activeMinValue > val) 
            {
              val += totalDegreesInAngle;
            }
          }

          // Clockwise is obtained by mirroring inside the active range. With min 0 and max 360, a
          // counter-clockwise value of 90 becomes 270.
          if (RotationDirection.Clockwise == this.propRotationDirection) 
          {
            val = this.activeMaxValue + this.activeMinValue - val;
          }
        }
      }
      catch(Exception ) 
      {    
      }

      return val;
    }

    
    public override void GenerateDrawingObjects(ArrayList visualGridObjList, ArrayList visualAxisList, Hashtable axisMap)
    {
      try 
      {
        //handle grid lines now
        
        //create a new GridAngular and add it to the grid lines collection        
        GridAngular gridLine = new GridAngular(this, this.originWorldPoint);
        // The angular grid is inserted at the front of the list so it comes before any grid
        // objects already added.
        visualGridObjList.Insert(0, gridLine);

        //get new axis visual to handle clipping for axis
        using (GraphicsPath path = new GraphicsPath()) 
        {       
          // The axis visual is clipped to a ring hitTestOffset wide on each side of the circle, so
          // the area near the circle edge belongs to the axis.
          Rectangle outerRect = new Rectangle(worldExtent.Location, worldExtent.Size);
          outerRect.Inflate(this.hitTestOffset, this.hitTestOffset);
          path.AddEllipse(outerRect);    
          Region clipRegion = new Region(path);

          // The same path object is reused for the second ellipse, so it must be cleared before
          // the ellipse is added.
          path.Reset();

          Rectangle innerRect = new Rectangle(worldExtent.Location, worldExtent.Size);
          innerRect.Inflate(-1 * this.hitTestOffset, -1*this.hitTestOffset);
          path.AddEllipse(innerRect);
          Region adjustClipRegion = new Region(path);
          clipRegion.Exclude(adjustClipRegion);

          AxisVisual2DAngular axisVisual = new AxisVisual2DAngular(this, worldExtent, clipRegion);
          visualAxisList.Add(axisVisual);
        }
      }
      catch (Exception ) 
      {      
      }
    }


    public override AxisTypes GetAxisType() 
    {
      return AxisTypes.Angle;
    }

    internal Rectangle GetWorldExtent() 
    {
      return this.worldExtent;
    }

    internal double GetActiveMinValue() 
    {
      return this.activeMinValue;
    }

    internal double GetActiveMaxValue() 
    {
      return this.activeMaxValue;
    }

    public override void ReconcileAxisToData(SeriesDrawingCollection seriesDrawingList, ChartTypeBase chartTypeHelper, int startDataPoint, int endDataPoint)
    {
      try 
      {
        // Calculated values are reset before the query. If GetAxisData throws, the axis is left at
        // 0..0 with no points rather than keeping stale data.
        this.minAxisValueCalculated = 0;
        this.maxAxisValueCalculated = 0;
        this.totalDataPoints = 0;

        double axisMin = 0;
        double axisMax = 0;
        int totalDataPoints = 0;

        chartTypeHelper.GetAxisData(this, seriesDrawingList, startDataPoint, endDataPoint, out axisMin, out axisMax, out totalDataPoints);

        this.totalDataPoints = totalDataPoints; 
        this.maxAxisValueCalculated = axisMax;
        this.minAxisValueCalculated = axisMin;        

        //must add at least one point
        if (0 == totalDataPoints)   
        {
          this.totalDataPoints = 10;
          this.maxAxisValueCalculated = 10.0;
        }
      }
      catch (Exception )
      {
      }
    }

   /// <summary>
   /// PrepareAxisCoordinateSystem
   /// </summary>
    public override void PrepareAxisCoordinateSystem(Rectangle rect)
    {
      try 
      {
        // The extents are set before the range, so the origin and radius are valid even if the
        // range switch fails. This method expects ReconcileAxisToData to have filled the
        // calculated values first.
        SetWorldExtents(rect);

        switch (this.AxisScale)
        {
          case AxisScaleType.ZeroOrigin:
          case AxisScaleType.AutoRound:
          case AxisScaleType.SmartScaling:
            this.activeMaxValue = this.maxAxisValueCalculated;
            // These scale types force the axis to start at zero when all data is positive. For
            // example, data 20..80 gives 0..80, while data -10..80 keeps -10.
            if (0 < this.minAxisValueCalculated)
            {
              this.activeMinValue = 0;
            }
            else 
            {
              this.activeMinValue = this.minAxisValueCalculated;
            }
            break;
          case AxisScaleType.UserDefined:
            // User limits are used only when max is strictly greater than min. Equal or reversed
            // limits, including the 0/0 defaults, fall back to the data range.
            if (this.propUserMaxValue > this.propUserMinValue) 
            {
              this.activeMaxValue = this.propUserMaxValue;
              this.activeMinValue = this.propUserMinValue;
            }
            else 
            {
              this.activeMaxValue = this.maxAxisValueCalculated;
              this.activeMinValue = this.minAxisValueCalculated;        
            }
            break;
          case AxisScaleType.BestFit:
            this.activeMaxValue = this.maxAxisValueCalculated;
            this.activeMinValue = this.minAxisValueCalculated;            
            break;
          // An unknown scale type leaves the active range from the previous layout unchanged.
          default:
            break;
        }

        CalculateIntervalSpan();
      }
      catch (Exception )
      {
      }      
    }

    /// <summary>
    /// Defines the origin point/center of the circle and the radius of the axis.  Note that
    /// the Axis type making use of this method may not allow the maximum size so this method is virtual and
    /// can be override SetWorldExtents to modify the values.  Call this method, first, from the overrided version
    /// in the derived class.
    /// 
    /// Inits worldExtent and originWorldPoint variables only.
    /// </summary>
    /// <param name="rect">The rectangle to fit the axis into.</param>
    public virtual void SetWorldExtents(Rectangle rect) 
    {
      // This uses integer division. For example, rect (0, 0, 301, 200) gives origin (150, 100),
      // radius 100, and a square extent of (50, 0, 200, 200) centered in the rect.
      originWorldPoint.X = rect.X + (rect.Width / 2);
      originWorldPoint.Y = rect.Y + (rect.Height / 2);

      int min = (int) Math.Min(rect.Width, rect.Height);
      axisRadius =  (int)(min / 2);

      worldExtent.X = originWorldPoint.X - axisRadius;
      worldExtent.Y = originWorldPoint.Y - axisRadius;
      worldExtent.Width = (int)(axisRadius * 2);
      worldExtent.Height = (int) (axisRadius * 2);
    }

    public virtual float GetHitTestOffset() 
    {
      return this.hitTestOffset;
    }

    public virtual double GetTickIntervalSpan() 
    {
      return this.intervalSpan;
    }

    public PointF GetCenterPoint() 
    {
      return this.originWorldPoint;
    }
    

    public virtual void CalculateIntervalSpan() 
    {
      // An interval of 0 means automatic spacing: 90 in degrees, or π/2 (about 1.5708) in radians.
      // Any nonzero value is used as given, in the axis units.
      if (0 == propMajorTickInterval)
      {
        this.intervalSpan = 90; //degree intervals
        if (this.propAngularUnits == AngularUnits.Radians)   //unit conversion if necessary
        {
          this.intervalSpan = (float) ((this.intervalSpan * 2 * System.Math.PI) / 360.0);
        }              
      }
      else 
      {
        this.intervalSpan = propMajorTickInterval;
      }
    }
   
    /// <summary>
    /// Gets the string representation of the value.  
    /// </summary>
    /// <param name="val">The double value to convert.</param>
    /// <returns>The string representation of the value.</returns>
    public string GetLabel(double val) 
    {
      string formattedString = "";

      // A user label wins only if it converts to a non-empty string. Otherwise the base formatting
      // is used and a unit suffix is appended.
      object userLabel = GetUserLabel(val);
      if (null != userLabel) 
      {
        formattedString = userLabel.ToString();
        if (0 < formattedString.Length) 
        {
          return formattedString;
        }
      }

      formattedString = base.GetLabel(val);
      if (propLabelUnitsOn) 
      {
        if (AngularUnits.Radians == this.propAngularUnits) 
        {
          formattedString += " radians";
        }
        else 
        {
          formattedString += "°";
        }
      }

      return formattedString;
    }

    public override string ToString()
    {
      return "AxisAngular";
    }

    #endregion

    #region Serialization

    /// <summary>
    /// Writes various settings into the control files.
    /// </summary>
    /// <param name="writer">Output parameters.</param>
    protected override void SerializeToElement(XmlTextWriter writer, TemplateFlags flags)
    {
      try 
      {
        // The base settings are written first, and SerializeFromElement reads them back first, so
        // the two must stay in the same order.
        base.SerializeToElement(writer, flags);

        writer.WriteElementString("axisScale", this.AxisScale.ToString());
        writer.WriteElementString("startPosition", this.StartPosition.ToString()); 
        writer.WriteElementString("rotationDirection", this.RotationDirection.ToString());
        writer.WriteElementString("angularUnits", this.AngularUnits.ToString());
        writer.WriteElementString("degreesPerRevolution", this.DegreesPerRevolution.ToString());
        writer.WriteElementString("minAxisValueUser", this.MinAxisValueUser.ToString());
        writer.WriteElementString("maxAxisValueUser", this.MaxAxisValueUser.ToString());
        writer.WriteElementString("majorTickInterval", this.MajorTickInterval.ToString()); 
        writer.WriteElementString("minorTicks", this.MinorTicks.ToString()); 
        writer.WriteElementString("tickDrawStyle", this.TickDrawStyle.ToString());
        writer.WriteElementString("tickMode", this.TickMode.ToString());
        writer.WriteElementString("tickSize", this.TickSize.ToString());
        writer.WriteElementString("startAngle", this.StartAngle.ToString());
      }
      catch (System.Exception)
      {
      }
    }
    
    /// <summary>
    /// Reads various settings into the control files.
    /// </summary>
    /// <param name="reader">Input parameters.</param>
    protected override void SerializeFromElement(XmlTextReader reader, TemplateFlags flags)
    {
      try 
      {
        base.SerializeFromElement(reader, flags);

        // Elements are read in exactly the order SerializeToElement writes them. Reordering either
        // method breaks loading. A failure stops at that element and keeps the values already
        // read.
        this.AxisScale = (AxisScaleType) Enum.Parse(typeof(AxisScaleType), reader.ReadElementString("axisScale"), true);
        this.StartPosition = (PolarAxisPositionType) Enum.Parse(typeof(PolarAxisPositionType), reader.ReadElementString("startPosition"), true);
        this.RotationDirection = (RotationDirection) Enum.Parse(typeof(RotationDirection), reader.ReadElementString("rotationDirection"), true);
        this.AngularUnits = (AngularUnits) Enum.Parse(typeof(AngularUnits), reader.ReadElementString("angularUnits"), true);
        // Numbers use the current culture in both directions, so files must be read under the same
        // culture settings they were written with.
        this.DegreesPerRevolution = Convert.ToSingle(reader.ReadElementString("degreesPerRevolution"));
        this.MinAxisValueUser = Convert.ToDouble(reader.ReadElementString("minAxisValueUser"));
        this.MaxAxisValueUser = Convert.ToDouble(reader.ReadElementString("maxAxisValueUser"));
        this.MajorTickInterval = Convert.ToDouble(reader.ReadElementString("majorTickInterval"));
        this.MinorTicks = Convert.ToInt32(reader.ReadElementString("minorTicks"));
        this.TickDrawStyle = (TickDrawStyle) Enum.Parse(typeof(TickDrawStyle), reader.ReadElementString("tickDrawStyle"), true);
        this.TickMode = (TickMode) Enum.Parse(typeof(TickMode), reader.ReadElementString("tickMode"), true);
        this.TickSize = Convert.ToInt32(reader.ReadElementString("tickSize"));
        this.StartAngle = Convert.ToInt32(reader.ReadElementString("startAngle")); 
      } 
      catch (System.Exception )
      {        
      }
      return;
    }


    protected override void WriteToXmlNode(XmlDocument doc, TemplateFlags flags, XmlElement element)
    {
      try 
      {
        // When the flag is set, nothing is written, not even the base settings.
        if (flags.IgnoreAngularAxis) 
        {
          return;
        }
        base.WriteToXmlNode(doc, flags, element);

        // Each value is written only when XmlHelper does not rule it out as a default. Values that
        // are skipped keep the reader's current value on load.
        if (!XmlHelper.IgnoreDefaultValue(flags, this, "MinAxisValueUser")) 
        {
          XmlHelper.WriteElementString(doc, element, "minAxisValueUser", this.MinAxisValueUser.ToString());
        }

        if (!XmlHelper.IgnoreDefaultValue(flags, this, "MaxAxisValueUser"))
        {
          XmlHelper.WriteElementString(doc, element, "maxAxisValueUser", this.MaxAxisValueUser.ToString());
        }

        if (!XmlHelper.IgnoreDefaultValue(flags, this, "MajorTickInterval"))
        {
          XmlHelper.WriteElementString(doc, element, "majorTickInterval", this.MajorTickInterval.ToString());
        }

        if (!XmlHelper.IgnoreDefaultValue(flags, this, "MinorTicks"))
        {
          XmlHelper.WriteElementString(doc, element, "minorTicks", this.MinorTicks.ToString());
        }

        if (!XmlHelper.IgnoreDefaultValue(flags, this, "TickSize"))
        {
          XmlHelper.WriteElementString(doc, element, "tickSize", this.TickSize.ToString());
        }

           //enumerations stored as strings, can use default value.

        if (!XmlHelper.IgnoreDefaultValue(flags, this, "AxisScale"))
        {
          XmlHelper.WriteElementString(doc, element, "axisScale", this.AxisScale.ToString());
        }

        if (!XmlHelper.IgnoreDefaultValue(flags, this, "StartPosition"))
        {
          XmlHelper.WriteElementString(doc, element, "startPosition", this.StartPosition.ToString()); 
        }

        if (!XmlHelper.IgnoreDefaultValue(flags, this, "RotationDirection"))
        {
          XmlHelper.WriteElementString(doc, element, "rotationDirection", this.RotationDirection.ToString());
        }

        if (!XmlHelper.IgnoreDefaultValue(flags, this, "TickDrawStyle"))
        {
          XmlHelper.WriteElementString(doc, element, "tickDrawStyle", this.TickDrawStyle.ToString());
        }

        if (!XmlHelper.IgnoreDefaultValue(flags, this, "TickMode"))
        {
          XmlHelper.WriteElementString(doc, element, "tickMode", this.TickMode.ToString());
        }

        if (!XmlHelper.IgnoreDefaultValue(flags, this, "DegreesPerRevolution"))
        {
          XmlHelper.WriteElementString(doc, element, "degreesPerRevolution", this.DegreesPerRevolution.ToString());
        }

        if (!XmlHelper.IgnoreDefaultValue(flags, this, "AngularUnits"))
        {
          XmlHelper.WriteElementString(doc, element, "angularUnits", this.AngularUnits.ToString());
        }        

        if (!XmlHelper.IgnoreDefaultValue(flags, this, "StartAngle"))
        {
          XmlHelper.WriteElementString(doc, element, "startAngle", this.StartAngle.ToString());
        }        
        
      }
      catch (System.Exception)
      {
      }
    }

    protected override void ReadFromXmlNode(XmlNode node, TemplateFlags flags) 
    {
      try 
      {
        // The read is skipped entirely when this flag is set, leaving the current settings
        // untouched.
        if (flags.IgnoreAngularAxis) 
        {
          return;
        }

        base.ReadFromXmlNode(node, flags);
      
        // Each element is optional, and missing ones leave the current value. Every assignment
        // goes through a setter, so each one fires a recalculation. A value that fails to parse
        // aborts the remaining reads.
        if (XmlHelper.DoesElementExist(node, "axisScale")) 
        {    
          this.AxisScale = (AxisScaleType) Enum.Parse(typeof(AxisScaleType), XmlHelper.ReadElementString(node, "axisScale"), true);
        }

        if (XmlHelper.DoesElementExist(node, "startPosition")) 
        {    
          this.StartPosition = (PolarAxisPositionType) Enum.Parse(typeof(PolarAxisPositionType), XmlHelper.ReadElementString(node, "startPosition"), true);
        }

        if (XmlHelper.DoesElementExist(node, "rotationDirection")) 
        {    
          this.RotationDirection = (RotationDirection) Enum.Parse(typeof(RotationDirection), XmlHelper.ReadElementString(node, "rotationDirection"), true);
        }

        if (XmlHelper.DoesElementExist(node, "tickDrawStyle")) 
        {    
          this.TickDrawStyle = (TickDrawStyle) Enum.Parse(typeof(TickDrawStyle), XmlHelper.ReadElementString(node, "tickDrawStyle"), true);
        }

        if (XmlHelper.DoesElementExist(node, "tickMode")) 
        {    
          this.TickMode = (TickMode) Enum.Parse(typeof(TickMode), XmlHelper.ReadElementString(node, "tickMode"), true);
        }

        if (XmlHelper.DoesElementExist(node, "angularUnits")) 
        {    
          this.AngularUnits = (AngularUnits) Enum.Parse(typeof(AngularUnits), XmlHelper.ReadElementString(node, "angularUnits"), true);
        }

        if (XmlHelper.DoesElementExist(node, "degreesPerRevolution")) 
        {    
          // Zero or negative revolution values read from XML are dropped by the setter.
          this.DegreesPerRevolution = XmlHelper.ReadElementSingle(node, "degreesPerRevolution");
        }

        if (XmlHelper.DoesElementExist(node, "minAxisValueUser")) 
        {    
          this.MinAxisValueUser = XmlHelper.ReadElementDouble(node, "minAxisValueUser");
        }

        if (XmlHelper.DoesElementExist(node, "maxAxisValueUser")) 
        {    
          this.MaxAxisValueUser = XmlHelper.ReadElementDouble(node, "maxAxisValueUser");
        }

        if (XmlHelper.DoesElementExist(node, "majorTickInterval")) 
        {    
          this.MajorTickInterval = XmlHelper.ReadElementDouble(node, "majorTickInterval");
        }

        if (XmlHelper.DoesElementExist(node, "minorTicks")) 
        {    
          this.MinorTicks = XmlHelper.ReadElementInt(node, "minorTicks");
        }

        if (XmlHelper.DoesElementExist(node, "tickSize")) 
        {    
          this.TickSize = XmlHelper.ReadElementInt(node, "tickSize");
        }

        if (XmlHelper.DoesElementExist(node, "startAngle")) 
        {    
          this.StartAngle = XmlHelper.ReadElementInt(node, "startAngle");
        }

      }
      catch (System.Exception)
      {
      }
    }
    #endregion

  }
}

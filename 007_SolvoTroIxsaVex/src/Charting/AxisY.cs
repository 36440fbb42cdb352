using System;
using System.Collections;
using System.ComponentModel;
using System.Xml;
using System.Drawing;

namespace SolvoTro.IxsaVex.Charting {
	//
	// AxisY
	//
	[Browsable(true)]
	[TypeConverter(typeof(AxisYConverter))] // used to exclude some props from browser
	[Description("Expand to see Axis properties")]
	public class AxisY : Axis2DLinear {

		/// <summary>
		/// Labels of a vertical axis sit to the far side and are vertically centred next to their
		/// tick.
		/// </summary>
		public AxisY() {
			// set defaults for this axis
      LabelProperties.HorizontalAlignment = StringAlignment.Far;
      LabelProperties.VerticalAlignment = StringAlignment.Center;

			// Marks this axis as vertical for the shared base drawing code.
			isHorizontal = false;
    }
		//
		// Implements abstract member of base class
		//
		public override SolvoTro.IxsaVex.SeriesData.SeriesComponent GetSeriesComponentType() 
		{	
			return SeriesData.SeriesComponent.Y;
		}
		//
		// When mapping to this axis occurs, we need to know
		// if a series drawing's Mapping specifications map to this axis.
		// We use the mapping properties to determine if they apply
		// to this Y axis.
		//
		public override bool DoesSeriesBelongToAxis(SeriesDrawing seriesDrawing) {
			bool toReturn = false; // preset
			// A drawing belongs here only when its vertical list index equals this axis's position
			// in its list and it is not mapped to the secondary vertical axis.
			if( (seriesDrawing.MapToYList == this.indexWithinList) && 
				(seriesDrawing.MapToYPrime == false) )
			{
				toReturn = true; // axis does map to this drawing object
			}
			return toReturn;
		}
		//
		// This function is used to generate any drawing objects
		// that belong to this axis we're deriving from.
		//
		public override void GenerateDrawingObjects(ArrayList visualGridObjList,
			ArrayList visualAxisList, Hashtable axisMap) {

            // the drawing objects depend on the X axis
            try
            {
                // The vertical axis is drawn relative to the horizontal axis; without one in the
                // map nothing is generated, and any exception is swallowed.
                AxisX xAxis = (AxisX)axisMap[AxisTypes.X];
                if (xAxis != null)
                {
                    GenerateDependantAxisDrawingObject(xAxis, visualGridObjList, visualAxisList);
                }
            }
            catch (Exception)
            {
            }
		}

        /// <summary>
        /// Generates the drawing objects of this axis relative to the given X axis.
        /// </summary>
        public void GenerateDrawingObjects(ArrayList visualGridObjList,
            ArrayList visualAxisList, Hashtable axisMap, Axis2DLinear axisX)
        {
            try
            {
                // Same as the map-based overload but with the horizontal axis passed in; a null
                // axis yields no drawing objects.
                if (axisX != null)
                {
                    GenerateDependantAxisDrawingObject(axisX, visualGridObjList, visualAxisList);
                }
            }
            catch (Exception)
            {
            }
        }
		//
		// Override the ToString to simply return our type
		// We must do this or it will default to showing
		// the data const with same name in AxisTypes enum 
		//
		public override AxisTypes GetAxisType() {
			return AxisTypes.Y;
		}

		public override string ToString() {
			return "AxisY";
		}
    protected override void WriteToXmlNode(XmlDocument doc, TemplateFlags flags,
      XmlElement element) {

        try {
            // When the template flags skip the vertical axis, nothing is written or read and the
            // axis keeps its current settings.
            if (flags.IgnoreYAxis == true)
                return;
            base.WriteToXmlNode(doc, flags, element);

        }
        catch (Exception) {
        }
    }
    /// <summary>
    /// Read errors are swallowed, so a bad node leaves whatever was already applied in place.
    /// </summary>
    protected override void ReadFromXmlNode(XmlNode node, TemplateFlags flags) {
        try {
            if (flags.IgnoreYAxis == true)
                return;
            base.ReadFromXmlNode(node, flags);
        } catch (Exception) {

        }
    }
	}
}

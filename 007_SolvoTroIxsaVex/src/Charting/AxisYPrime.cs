using System;
using System.ComponentModel;
using System.Xml;
using System.Drawing;

namespace SolvoTro.IxsaVex.Charting {
	//
	// AxisYPrime Class
	//
	[Browsable(true)]
	[TypeConverter(typeof(AxisYPrimeConverter))] // used to exclude some props from browser
	[Description("Expand to see Axis properties")]
	public class AxisYPrime : AxisY {
        /// <summary>
        /// Labels sit on the near side, centred vertically, with the axis placed on the right by
        /// default.
        /// </summary>
        public AxisYPrime() {
          // set defaults for this axis
          LabelProperties.HorizontalAlignment = StringAlignment.Near;
          LabelProperties.VerticalAlignment = StringAlignment.Center;
          this.AxisPosition = AxisPositionType.Right;
        }

        /// <summary>
        /// Hidden from designer serialization, so a position set at design time is not written to
        /// generated code and the constructor's Right applies on reload.
        /// </summary>
        [DefaultValue(AxisPositionType.Right)]
        [Description("Determines where and how the axis will display on the chart.")]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public override AxisPositionType AxisPosition {
          get { return base.AxisPosition; }
          set { base.AxisPosition = value; }
        }
		public override bool DoesSeriesBelongToAxis(SeriesDrawing seriesDrawing) {
			bool toReturn = false; // preset
			// Matches by the secondary vertical list index and requires the drawing to be mapped
			// to the secondary vertical axis, the reverse of the plain vertical axis test.
			if((seriesDrawing.MapToYPrimeList == this.indexWithinList)
				&&(seriesDrawing.MapToYPrime == true)) {
				toReturn = true; // axis does map to this drawing object
            }
			return toReturn;
        }
		//
		// Implements abstract member of base class
		//
        public override SolvoTro.IxsaVex.SeriesData.SeriesComponent GetSeriesComponentType() {
          return SeriesData.SeriesComponent.Y;
        }

		//
		// Override the ToString to simply return our type
		// We must do this or it will default to showing
		// the data const with same name in AxisTypes enum 
		//
		public override AxisTypes GetAxisType() {
			// Reports YPrime so axis maps keep it apart from the plain vertical axis it derives
			// from.
			return AxisTypes.YPrime;
		}

		public override string ToString() {
			return "AxisYPrime";
		}
        protected override void WriteToXmlNode(XmlDocument doc, TemplateFlags flags,
           XmlElement element) {
            try {
                // Skipped entirely when the template excludes the secondary vertical axis, and the
                // AxisY check on IgnoreYAxis still runs in the base call.
                if (flags.IgnoreYPrimeAxis == true)
                    return;
                base.WriteToXmlNode(doc, flags, element);
            } catch (Exception) {

            }
        }
        /// <summary>
        /// Same flag check on read; exceptions are swallowed and the current settings stay.
        /// </summary>
        protected override void ReadFromXmlNode(XmlNode node, TemplateFlags flags) {
            try {
            if(flags.IgnoreYPrimeAxis == true)
                return;
            base.ReadFromXmlNode(node, flags);
            } catch (Exception) {
            }
        }
	}
}

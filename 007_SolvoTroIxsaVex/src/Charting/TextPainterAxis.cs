using System.Windows.Forms.Design;
using System;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.ComponentModel.Design.Serialization;
using System.Drawing;
using System.Drawing.Design;
using System.Windows.Forms;

namespace SolvoTro.IxsaVex.Charting
{
    /// <summary>
    /// This class provides for major axis text (e.g. numbers next to tick marks)
    /// This is different from the definition of an Axis (which can be horizontal or vertical)
    /// </summary>
    [System.CLSCompliant(true)]
    [System.ComponentModel.Browsable(true)]
    [System.ComponentModel.Description("Expand to see Text Options")]
    public class TextPainterAxis : TextPainter
    {
        /// <summary>
        /// Axis label alignment is hidden from the property grid and never written by the designer
        /// serializer, so values set here live only at run time and must be set again in code after
        /// loading.
        /// </summary>
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public override StringAlignment HorizontalAlignment
        {
            get
            {
                // Horizontal alignment maps to the Alignment of the shared StringFormat, which
                // positions the label text beside the tick mark.
                return format.Alignment;
            }
            set
            {
                if (format.Alignment != value)
                {
                    format.Alignment = value;
                }
            }
        }
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public override StringAlignment VerticalAlignment
        {
            get
            {
                // Vertical alignment maps to LineAlignment of the same StringFormat.
                return format.LineAlignment;
            }
            set
            {
                if (format.LineAlignment != value)
                {
                    format.LineAlignment = value;
                }
            }
        }
    }
}

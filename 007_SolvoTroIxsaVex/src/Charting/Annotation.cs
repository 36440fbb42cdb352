/*
 * Represents a text box on the chart that can also be drawn as a callout: a box with a pointer
 * that reaches out to a separate point. On each paint with the callout on,
 * PaintBackgroundAndBorder rebuilds the callout outline from the current Location, Size and
 * callout point. It fills that outline with Background and strokes it with the Border settings,
 * and reports whether it drew anything. When the annotation is coupled to another chart object,
 * HandleCoupleToChange moves the box and its callout point by however much the chosen edge of that
 * object moved, and user resizing and repositioning is turned off. The layout methods convert
 * Location and Size to and from fractions of the parent size. The XML methods add the coupling,
 * tooltip, name and callout values after the base text properties.
 */
using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;
using System.Xml;
using System.Web.UI;
using SolvoTro.IxsaVex.Charting;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// An Anntotation is a text string that can be placed into the 
	/// chart prior to painting.
	/// </summary>
	[System.CLSCompliant(true)]
	[System.ComponentModel.Browsable(true)]
	[TypeConverter(typeof(AnnotationConverter))]
	[Description("Expand to see the Annotation Options")]
	public class Annotation : TextBase
	{
	
		#region Private Members
	
		/// <summary>
		/// None means the annotation is free. IsResizeAndRepositionEnabled returns true only for
		/// None, and HandleCoupleToChange acts only when an event names this same object.
		/// </summary>
		internal CoupleToObject propCoupleToObject = CoupleToObject.None;
		/// <summary>
		/// Picks which edge of the coupled object HandleCoupleToChange tracks when it works out how
		/// far to move.
		/// </summary>
		internal CoupleToEdge propCoupleToEdge = CoupleToEdge.Bottom;
		/// <summary>
		/// This default is not empty, so WriteImageMapInfo writes an image map area for a new
		/// annotation even when the URL and extra string are empty.
		/// </summary>
		internal string propTooltipText = "Annotation";
		internal string propName = "";

		private bool propCalloutOn = false;
		/// <summary>
		/// The callout point uses the same coordinate space as Location, because
		/// GenerateCalloutPath compares it against a rectangle built from Location and Size.
		/// </summary>
		private float propCalloutPointX = 0;
		private float propCalloutPointY = 0;
		/// <summary>
		/// This is the width, in pixels, of the pointer's base along the attach edge. If the edge
		/// is shorter than this, the pointer starts right at the edge's corners.
		/// </summary>
		private int propCalloutAttachWidth = 20;
		/// <summary>
		/// The path is rebuilt on every paint. It is null when the callout point lies inside the
		/// box or when building the path threw.
		/// </summary>
		private GraphicsPath calloutPath = null;
		#endregion
	
		#region Constructors
		
		/// <summary>
		/// Initialize a new instance of the annotation class.
		/// </summary>
		public Annotation()
		{
		}

		/// <summary>
		/// Initialize a new instance of the annotation class. Assign
		/// annotation name property value. 
		/// </summary>
		/// <param name="annotationName"></param>
		public Annotation(string annotationName)
		{
			// The setter only stores the value and raises no change event.
			this.Name = annotationName;
		}

		#endregion


		#region Public properties

		/// <summary>
		/// Indicates the object to which an annotation is coupled. 
		/// </summary>
		[Category("Coupling"),DefaultValueAttribute(CoupleToObject.None)]
		[NotifyParentProperty(true)]
		[Browsable(true)]
		[Description("Indicates the object to which an annotation is coupled.")]
		[DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Visible)]
		virtual public CoupleToObject CoupleToObject
		{
			get {return this.propCoupleToObject;}
			set {this.propCoupleToObject = value;}
		}

		/// <summary>
		/// Specifies the coupling edge when an annotation is coupled to an object. 
		/// </summary>
		[Category("Coupling"),DefaultValueAttribute(CoupleToEdge.Bottom)]
		[NotifyParentProperty(true)]
		[Browsable(true)]
		[Description("Specifies the coupling edge when an annotation is coupled to an object.")]
		[DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Visible)]
		virtual public CoupleToEdge CoupleToEdge
		{
			get {return this.propCoupleToEdge;}
			set {this.propCoupleToEdge = value;}
		}
		
		/// <summary>
		/// Sets and gets the name of the annotation.
		/// </summary>
		[Category("Data"),DefaultValueAttribute("")]
		[Browsable(true)]
		[NotifyParentProperty(true)]
		[Description("Sets and gets the name of the annotation.")]
		[DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Visible)]
		public string Name
		{
			get{return this.propName;}
			set{this.propName = value;}
		}

		/// <summary>
		/// Indicates the text to display in the popup tooltip.
		/// </summary>
		[Category("Data"),DefaultValueAttribute("Annotation")]
		[NotifyParentProperty(true)]
		[Browsable(true)]
		[Description("Indicates the text to display in the popup tooltip.")]
		[DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Visible)]
		public string TooltipText
		{
			get {return this.propTooltipText;}
			set {this.propTooltipText = value;}
		}

		/// <summary>
		/// Set to true to turn on Callout mode. 
		/// </summary>
		[Category("Callout"),DefaultValueAttribute(false)]
		[Browsable(true)]
		[Description("Set to true to turn on Callout mode.")]
		[NotifyParentProperty(true)]
		public bool CalloutOn
		{
			get { return propCalloutOn; }
			set 
			{ 
				propCalloutOn = value; 
				// A change event fires on every set, even when the value is unchanged, because
				// turning the callout on or off changes the painted shape.
				this.FireChangedEvent();
			}
		}

		/// <summary>
		/// Callout point screen coordinates.
		/// </summary>
		[Category("Callout"),DefaultValueAttribute(0.0f)]
		[Browsable(true)]
		[Description("Callout point screen coordinates.")]
		[NotifyParentProperty(true)]
		public float CalloutPointX
		{
			get { return propCalloutPointX; }
			set 
			{
				propCalloutPointX = value;
				this.FireChangedEvent();
			}
		}

		/// <summary>
		/// Callout point screen coordinates.
		/// </summary>
		[Category("Callout"),DefaultValueAttribute(0.0f)]
		[Browsable(true)]
		[Description("Callout point screen coordinates.")]
		[NotifyParentProperty(true)]
		public float CalloutPointY
		{
			get { return propCalloutPointY; }
			set 
			{
				propCalloutPointY = value;
				this.FireChangedEvent();
			}
		}

		/// <summary>
		/// Callout attach width
		/// </summary>
		[Category("Callout"),DefaultValueAttribute(20)]
		[Browsable(true)]
		[Description("Callout point screen coordinates.")]
		[NotifyParentProperty(true)]
		public int CalloutAttachWidth
		{
			get { return propCalloutAttachWidth; }
			set 
			{
				propCalloutAttachWidth = value;
				// A new width changes how far CreateCalloutPoint pulls the pointer's base in from
				// each corner, so a redraw is requested.
				this.FireChangedEvent();
			}
		}

		#endregion

		#region Public methods
		/// <summary>
		/// Override to paint the callout shape
		/// </summary>
		/// <param name="e"></param>
		/// <returns></returns>
		public override bool PaintBackgroundAndBorder(PaintEventArgs e)
		{
			// This stays false when the callout is off, the point is inside the box, or building
			// the path failed; in those cases nothing is drawn here.
			bool didCalloutPaint = false;
			if(this.CalloutOn)
			{
				// The path is rebuilt from the current geometry on every paint, so it never lags
				// behind a move, a resize or a new callout point.
				GenerateCalloutPath();
				if(this.calloutPath != null)
				{
					this.Background.FillPath(e,this.calloutPath);

					// The outline follows the whole callout path, pointer included. It uses the
					// Border's simple color, width and transparency rather than the Border's own
					// painting.
					Line l = new Line();
					l.Color = this.Border.SimpleColor;
					l.Thickness = this.Border.SimpleWidth;
					l.Transparency = this.Border.SimpleTransparency;
					l.PaintPath(e,this.calloutPath);
					didCalloutPaint = true;			
				}
			}
			return didCalloutPaint;
		}
		#endregion

		#region Overrides

		/// <summary>
		/// With the callout on, every property change forces a full invalidate, because the pointer
		/// can reach outside the annotation's rectangle.
		/// </summary>
		protected override void PropertyChangedHandler(object sender, PropertyEventArgs e)
		{
			if(this.CalloutOn)
				e.alwaysForceInvalidate = true;
			this.FirePropertyChangedEvent(e);
		}

		/// <summary>
		/// Force redraw for annotations
		/// </summary>
		protected override void FireChangedEventWithRect()
		{
			// For the same reason, a callout annotation forces a full chart redraw instead of
			// invalidating only its own rectangle.
			if(this.CalloutOn)
				this.FireRedrawChartEventForceInvalidate();
			else
				base.FireChangedEventWithRect();
		}

		/// <summary>
		/// Callout path geometry
		/// </summary>
		private void GenerateCalloutPath()
		{
			// The path is cleared first, so an early return or an exception leaves no stale
			// outline from an earlier paint.
			this.calloutPath = null;
			try
			{
				RectangleF rect = new RectangleF(this.Location.X, this.Location.Y, this.Size.Width, this.Size.Height);
				// RectangleF.Contains counts the left and top edges as inside, but not the right
				// and bottom edges. For example, with rect (10,10,100,40), the point (50,30) is
				// inside, so no callout is built.
				if(rect.Contains(new PointF(this.propCalloutPointX, this.propCalloutPointY))) return;

				calloutPath = new GraphicsPath();
				calloutPath.StartFigure();

				CalloutAttachSide cas= CalloutAttachSide.Left;
				// When the point lies diagonally beyond a corner, the side with the larger gap
				// wins, and a tie goes to Top or Bottom. For example, with Left=10 and Top=10, the
				// point (0,5) gives gaps of 10 and 5, so the pointer attaches on the Left.
				if(this.propCalloutPointX < rect.Left && this.propCalloutPointY < rect.Top)
				{
					if(rect.Left - this.propCalloutPointX > rect.Top - this.propCalloutPointY)
						cas = CalloutAttachSide.Left;
					else
						cas = CalloutAttachSide.Top;
						
				} 
				else if(this.propCalloutPointX < rect.Left && this.propCalloutPointY > rect.Bottom)
				{
					if(rect.Left - this.propCalloutPointX  > this.propCalloutPointY - rect.Bottom)
						cas = CalloutAttachSide.Left;
					else
						cas = CalloutAttachSide.Bottom;
				}
				else if(this.propCalloutPointX > rect.Right && this.propCalloutPointY < rect.Top)
				{
					if(this.propCalloutPointX - rect.Right > rect.Top - this.propCalloutPointY)
						cas = CalloutAttachSide.Right;
					else
						cas = CalloutAttachSide.Top;
				}
				else if(this.propCalloutPointX > rect.Right && this.propCalloutPointY > rect.Bottom)
				{
					if(this.propCalloutPointX - rect.Right > this.propCalloutPointY - rect.Bottom)
						cas = CalloutAttachSide.Right;
					else
						cas = CalloutAttachSide.Bottom;
				}
				else if(this.propCalloutPointX < rect.Left)
				{
					cas = CalloutAttachSide.Left;
				}
				else if(this.propCalloutPointX > rect.Right)
				{
					cas = CalloutAttachSide.Right;
				}
				else if(this.propCalloutPointY < rect.Top)
				{
					cas = CalloutAttachSide.Top;
				}
				else 
				{
					cas = CalloutAttachSide.Bottom;
				}

				// Each case draws the three other sides, starting at one end of the attach side
				// and finishing at its other end. CreateCalloutPoint then runs along the attach
				// side through the pointer back to the start, so CloseFigure joins a single
				// continuous outline.
				switch(cas)
				{
					case CalloutAttachSide.Left:
						calloutPath.AddLine(rect.Left, rect.Bottom, rect.Right, rect.Bottom);
						calloutPath.AddLine(rect.Right, rect.Bottom, rect.Right, rect.Top);
						calloutPath.AddLine(rect.Right, rect.Top, rect.Left, rect.Top);

						// add the point
						CreateCalloutPoint(calloutPath, new PointF(rect.Left, rect.Top),new PointF(rect.Left,rect.Bottom),true);
						break;
					case CalloutAttachSide.Right:
						calloutPath.AddLine(rect.Right, rect.Bottom, rect.Left, rect.Bottom);
						calloutPath.AddLine(rect.Left, rect.Bottom, rect.Left, rect.Top);
						calloutPath.AddLine(rect.Left, rect.Top, rect.Right, rect.Top);

						// add the point
						CreateCalloutPoint(calloutPath, new PointF(rect.Right, rect.Top),new PointF(rect.Right,rect.Bottom),true);
						break;
					case CalloutAttachSide.Top:
						calloutPath.AddLine(rect.Right, rect.Top, rect.Right, rect.Bottom);
						calloutPath.AddLine(rect.Right, rect.Bottom, rect.Left, rect.Bottom);
						calloutPath.AddLine(rect.Left, rect.Bottom, rect.Left, rect.Top);

						// add the point
						CreateCalloutPoint(calloutPath, new PointF(rect.Left, rect.Top),new PointF(rect.Right,rect.Top),false);
						break;
					case CalloutAttachSide.Bottom:
						calloutPath.AddLine(rect.Right, rect.Bottom, rect.Right, rect.Top);
						calloutPath.AddLine(rect.Right, rect.Top, rect.Left, rect.Top);
						calloutPath.AddLine(rect.Left, rect.Top, rect.Left, rect.Bottom);

						// add the point
						CreateCalloutPoint(calloutPath, new PointF(rect.Left, rect.Bottom),new PointF(rect.Right,rect.Bottom),false);
						break;
				};
				// CloseFigure closes the figure back to its first point, which is where the
				// pointer segments end.
				calloutPath.CloseFigure();

			}
			catch(Exception)
			{
				// Any exception raised while building the path leaves no path, so
				// PaintBackgroundAndBorder returns false.
				this.calloutPath = null;
			}
		}

		/// <summary>
		/// Update callout path for callout pint point
		/// </summary>
		/// <param name="path"></param>
		/// <param name="p1"></param>
		/// <param name="p2"></param>
		/// <param name="isVertical"></param>
		private void CreateCalloutPoint(GraphicsPath path, PointF p1, PointF p2, bool isVertical)
		{
			// Only one of these two offsets is used. soften shifts along a vertical edge and
			// pixelsToMove along a horizontal one, pulling both ends of the pointer's base in so
			// the base is centered on the edge.
			float pixelsToMove=0;
			float soften=0;
			float halfAttachWidth = propCalloutAttachWidth/2.0f;
			if(isVertical)
			{
				// Example: a vertical edge from Y=10 to Y=50 with width 20 gives soften = 40/2 -
				// 10 = 10, so the base spans Y=20 to Y=40. An edge of length 15 gives soften = 0,
				// so the whole edge forms the base.
				if(p2.Y - p1.Y < propCalloutAttachWidth )
					soften = 0;
				else
					soften = (p2.Y - p1.Y) / 2.0f - halfAttachWidth;
			} 
			else
			{
				if(p2.X - p1.X < propCalloutAttachWidth )
					pixelsToMove = 0;
				else
					pixelsToMove = (p2.X - p1.X) / 2.0f - halfAttachWidth;
			}
			// The four segments go from p1 to the start of the base, out to the callout point,
			// back to the end of the base, and on to p2. p1 must be the corner the preceding sides
			// ended at.
			path.AddLine(p1.X,p1.Y,p1.X + pixelsToMove, p1.Y+soften);
			path.AddLine(p1.X+pixelsToMove, p1.Y+soften, this.propCalloutPointX, this.propCalloutPointY);
			path.AddLine(this.propCalloutPointX, this.propCalloutPointY,p2.X-pixelsToMove, p2.Y-soften);
			path.AddLine(p2.X-pixelsToMove, p2.Y-soften,p2.X,p2.Y);
		}
		/// <summary>
		/// Indicat if resizing is ok
		/// </summary>
		/// <returns></returns>
		protected override bool IsResizeAndRepositionEnabled()
		{
			// Only an uncoupled annotation may be resized or repositioned; a coupled one follows
			// its object through HandleCoupleToChange.
			if(this.propCoupleToObject == CoupleToObject.None) return true;
			return false;
		}

		/// <summary>
		/// Write image map info for annotation
		/// </summary>
		/// <param name="output"></param>
		public override void WriteImageMapInfo(HtmlTextWriter output)
		{
			if(this.IsVisible)
			{
				try
				{
					// An area is written when at least one of the three strings is not empty. Any
					// exception is swallowed, and then no area is written.
					if(this.ImageMapUrl.Length > 0 || this.TooltipText.Length > 0 || this.ImageMapExtraString.Length > 0)
					{
						WriteImageMapRect(output, this.Rectangle, this.ImageMapUrl, this.TooltipText, this.ImageMapExtraString);
					}
				}
				catch
				{

				}

			}
		}

		/// <summary>
		/// Determine if a point matches this object
		/// </summary>
		/// <param name="p"></param>
		/// <param name="chartArgs"></param>
		/// <returns></returns>
		public override bool IsPointInObject(Point p, ChartMouseEventArgs chartArgs)
		{
			// On a hit, the sender fields are filled in so that whoever handles the mouse event
			// learns which annotation was under the point.
			bool isPointInObject = base.IsPointInObject(p);
			if(isPointInObject)
			{
				chartArgs.Sender = this;
				chartArgs.SenderType = this.GetType();
			}
			return isPointInObject;
		}

		#region Backwards compatibility
		/// <summary>
		/// Returns a string value of annotation.
		/// </summary>
		/// <returns></returns>
		public override string ToString()
		{
			// Returns the text itself, the same string TextBase.ToString gives.
			return base.Text;
		}
		#endregion
		#endregion

		/// <summary>
		/// Handle when object we are coupled to has chaned so we need to adjust ourselves
		/// accordingly
		/// </summary>
		/// <param name="e"></param>
		/// <returns></returns>
		public bool HandleCoupleToChange(CoupleToEventArgs e)
		{
			bool modifiedSelf = false;
			try
			{
				// make sure object that is changing is of the object we are coupled to
				if(this.propCoupleToObject == e.CoupleToObject)
				{
					
					//find out the dx and dy
					int dx = 0;
					int dy = 0;
					// The shift is taken along the edge's normal for the edge itself, and across
					// it for the edge's midpoint. Example for Bottom: old rect (0,0,100,50) and
					// new rect (10,0,120,60) give dy = 60 - 50 = 10 and dx = (10+60) - (0+50) =
					// 20. Integer halving drops odd pixels.
					switch(this.propCoupleToEdge)
					{
						case CoupleToEdge.Left:
							dx = e.NewRect.X - e.OldRect.X;
							dy = e.NewRect.Y + e.NewRect.Height / 2 - (e.OldRect.Y + e.OldRect.Height / 2);
							break;
						case CoupleToEdge.Right:
							dx = e.NewRect.Right - e.OldRect.Right;
							dy = e.NewRect.Y + e.NewRect.Height / 2 - (e.OldRect.Y + e.OldRect.Height / 2);
							break;
						case CoupleToEdge.Top:
							dy = e.NewRect.Y - e.OldRect.Y;
							dx = e.NewRect.X + e.NewRect.Width / 2 - (e.OldRect.X + e.OldRect.Width / 2);
							break;
						case CoupleToEdge.Bottom:
							dy = e.NewRect.Bottom - e.OldRect.Bottom;
							dx = e.NewRect.X + e.NewRect.Width / 2 - (e.OldRect.X + e.OldRect.Width / 2);
							break;
					}
				
					// The callout point moves by the same offset, so the pointer keeps aiming at
					// the same place relative to the box. Because it is set through the
					// properties, each move raises a change event.
					this.Location = new Point(this.Location.X + dx, this.Location.Y + dy);
					if(this.CalloutOn)
					{
						this.CalloutPointX += dx;
						this.CalloutPointY += dy;
					}
					// This is set only after every move has succeeded, so an exception leaves the
					// result false.
					modifiedSelf = true;
				}
			}
			catch(Exception)
			{
				Debug.Assert(false);
			}
			return modifiedSelf;
		}

		/// <summary>
		/// Auto annotation position.Returns the object Layout for annotation.
		/// </summary>
		/// <param name="parentSize"></param>
		/// <returns></returns>
		internal Layout GenerateAnnotationLayout(Size parentSize)
		{
			// Each value is a fraction of the parent size. Example: a Size of 200x40 at Location
			// (80,40) in an 800x400 parent gives Width 0.25, Height 0.1, X 0.1 and Y 0.1. A zero
			// parent dimension gives an infinite or NaN float rather than an exception.
			Layout layout = new Layout();
			layout.Width = (float)this.Size.Width / (float)parentSize.Width;
			layout.Height = (float)this.Size.Height / (float)parentSize.Height;
			layout.X = (float)this.Location.X / (float)parentSize.Width;
			layout.Y = (float)this.Location.Y / (float)parentSize.Height;

			return layout;
		}

		/// <summary>
		/// Auto annotation position. Use annotation layout to draw annotation.
		/// </summary>
		/// <param name="layoutData"></param>
		/// <param name="layoutIndex"></param>
		/// <param name="parentSize"></param>
		internal void AnnotationLayout(LayoutData layoutData, int layoutIndex, Size parentSize)
		{
			float parentX = (float)parentSize.Width, parentY = (float)parentSize.Height;

			// Using -100 as automatic placement
			// X=-100 means auto X
			if((Math.Abs(((Layout)layoutData[layoutIndex]).X - (-100))) > 0.1f && 
				(Math.Abs(((Layout)layoutData[layoutIndex]).Y - (-100))) > 0.1f)
			{
				// The location is set only when both X and Y differ from the -100 auto marker by
				// more than 0.1; either marker keeps the current location. Example: X=0.1 in an
				// 800-pixel-wide parent rounds to 80.
				this.Location = new Point((int)Math.Round(((Layout)layoutData[layoutIndex]).X*parentX), 
					(int)Math.Round(((Layout)layoutData[layoutIndex]).Y*parentY));
			}

			// The size changes only when both fractions are zero or more. A negative value in
			// either keeps the current size.
			if(((Layout)layoutData[layoutIndex]).Width >= 0 && ((Layout)layoutData[layoutIndex]).Height >= 0)
			{
				this.Size = new Size((int)Math.Round(((Layout)layoutData[layoutIndex]).Width*parentX), 
					(int)Math.Round(((Layout)layoutData[layoutIndex]).Height*parentY));
			}
		}

		#region Backwards Compatibility
		/// <summary>
		/// Nothing is written when the flags ignore annotations. Otherwise the base text properties
		/// are written with both size and location included (false, false), followed by each
		/// annotation value that the default-value check does not skip.
		/// </summary>
		protected override void WriteToXmlNode(XmlDocument doc, TemplateFlags flags, XmlElement element)
		{
			try
			{
				if(flags.IgnoreAnnotations) return;

				base.WriteToXmlNodeWithIgnore(doc, flags, element, false, false);

				// The default-value check takes the property name, while the element is written
				// under a camel-case name that ReadFromXmlNode expects.
				if(!XmlHelper.IgnoreDefaultValue(flags, this, "CoupleToObject"))
					XmlHelper.WriteElementString(doc, element, "coupleToObject",this.CoupleToObject.ToString());

				if(!XmlHelper.IgnoreDefaultValue(flags, this, "CoupleToEdge"))
					XmlHelper.WriteElementString(doc, element, "coupleToEdge",this.CoupleToEdge.ToString());

				
				if(!XmlHelper.IgnoreDefaultValue(flags, this, "TooltipText"))
					XmlHelper.WriteElementString(doc, element, "tooltipText",this.TooltipText);

				if(!XmlHelper.IgnoreDefaultValue(flags, this, "Name"))
					XmlHelper.WriteElementString(doc, element, "name",this.Name);

				if(!XmlHelper.IgnoreDefaultValue(flags, this, "CalloutOn"))
					XmlHelper.WriteElementString(doc, element, "calloutOn",this.CalloutOn.ToString());

				if(!XmlHelper.IgnoreDefaultValue(flags, this, "CalloutPointX"))
					XmlHelper.WriteElementString(doc, element, "calloutPointX",this.CalloutPointX.ToString());

				if(!XmlHelper.IgnoreDefaultValue(flags, this, "CalloutPointY"))
					XmlHelper.WriteElementString(doc, element, "calloutPointY",this.CalloutPointY.ToString());

				if(!XmlHelper.IgnoreDefaultValue(flags, this, "CalloutAttachWidth"))
					XmlHelper.WriteElementString(doc, element, "calloutAttachWidth",this.CalloutAttachWidth.ToString());
				
			}
			catch(Exception)
			{
				Debug.Assert(false);
			}
		}

		/// <summary>
		/// An absent element leaves that property as it is. Enum names are parsed without regard to
		/// case. An exception stops reading the remaining elements and is caught by the assert
		/// below.
		/// </summary>
		protected override void ReadFromXmlNode(XmlNode node, TemplateFlags flags)
		{
			try
			{
				if(flags.IgnoreAnnotations) return;

				base.ReadFromXmlNodeWithIgnore (node, flags, false,false);

				if(XmlHelper.DoesElementExist(node,"coupleToObject"))
				{
					this.CoupleToObject = (CoupleToObject) Enum.Parse(typeof(CoupleToObject), XmlHelper.ReadElementString(node,"coupleToObject"),true);
				}
				if(XmlHelper.DoesElementExist(node,"coupleToEdge"))
				{
					this.CoupleToEdge = (CoupleToEdge) Enum.Parse(typeof(CoupleToEdge), XmlHelper.ReadElementString(node,"coupleToEdge"),true);
				}
				if(XmlHelper.DoesElementExist(node,"tooltipText"))
				{
					this.TooltipText = XmlHelper.ReadElementString(node,"tooltipText");
				}
				if(XmlHelper.DoesElementExist(node,"name"))
				{
					this.Name = XmlHelper.ReadElementString(node,"name");
				}
				if(XmlHelper.DoesElementExist(node,"calloutOn"))
				{
					this.CalloutOn = XmlHelper.ReadElementBoolean(node,"calloutOn");
				}
				if(XmlHelper.DoesElementExist(node,"calloutPointX"))
				{
					this.CalloutPointX = XmlHelper.ReadElementSingle(node,"calloutPointX");
				}
				if(XmlHelper.DoesElementExist(node,"calloutPointY"))
				{
					this.CalloutPointY = XmlHelper.ReadElementSingle(node,"calloutPointY");
				}
				if(XmlHelper.DoesElementExist(node,"calloutAttachWidth"))
				{
					this.CalloutAttachWidth  = XmlHelper.ReadElementInt(node,"calloutAttachWidth");
				}	
			}
			catch(Exception)
			{
				Debug.Assert(false);
			}
		}
		#endregion

		#region Callout Internals
		/// <summary>
		/// This is the side of the box the pointer leaves from, chosen in GenerateCalloutPath from
		/// where the callout point lies.
		/// </summary>
		private enum CalloutAttachSide : int {Left, Right, Top, Bottom};
		#endregion
	}
}

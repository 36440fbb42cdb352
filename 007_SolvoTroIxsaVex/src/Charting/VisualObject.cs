namespace SolvoTro.IxsaVex.Charting
{
	using System;
	using System.ComponentModel;
	using System.Drawing;
	using System.Drawing.Printing;
	using System.Windows.Forms;
	using System.Xml;
	using System.Web;
	using System.Web.UI;
	using System.Drawing.Drawing2D;
	using System.Drawing.Design;
	using System.Text;

	/// <summary>
	/// Object that can be displayed on a chart...this class should be used as a base
	/// to all visual objects that are to be displayed on a chart
	/// </summary>
	[CLSCompliant(true),Browsable(true)]
	public class VisualObject : PropertyObject
	{
		private string propImageMapUrl = "";
		/// <summary>
		/// Indicates the URL to load whenever this object is clicked on.
		/// </summary>
		[
			Category("Data"),
			Description("Indicates the URL to load when this object is clicked on."),
			DesignerSerializationVisibility(DesignerSerializationVisibility.Visible),
			Browsable(true),
			NotifyParentProperty(true),
			DefaultValue("")
		]
		public string ImageMapUrl
		{
			get {return propImageMapUrl;}
			set {propImageMapUrl = value;}
		}


		private string propImageMapExtraString = "";
		/// <summary>
		/// String to insert into the ImageMap entry for this object.
		/// </summary>
		[
			Category("Data"),
			Description("Specifies an extra string to embed in the visual object's image map entry."),
			DesignerSerializationVisibility(DesignerSerializationVisibility.Visible),
			Browsable(true),
			NotifyParentProperty(true),
			DefaultValue("")
		]
		public string ImageMapExtraString
		{
			get {return propImageMapExtraString;}
			set {propImageMapExtraString = value;}
		}

		internal const int iSelectionWidth = 5;
		private bool isMovable = true;
		/// <summary>
		/// Indicates whether this object can be moved or not
		/// </summary>
		[
			Browsable(false),
			Description("Specifies whether the object is movable."),
			DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)
		]
		public bool IsMovable
		{
			get
			{
				return isMovable;
			}
			set
			{
				isMovable = value;
			}
		}
		private bool ShouldSerializeIsMovable()
		{
			bool defaultValue = true;
			return (isMovable != defaultValue);
		}


		private bool isResizable = true;
		/// <summary>
		/// Indicates whether this object can be resizable
		/// </summary>
		[
			Browsable(false),
			Description("Specifies whether the object is resizable"),
			DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)
		]
		public bool IsResizable
		{
			get
			{
				return isResizable;
			}
			set
			{
				isResizable = value;
			}
		}
		private bool ShouldSerializeIsResizable()
		{
			bool defaultValue = true;
			return (isResizable != defaultValue);
		}


		private bool isSelectable = true;
		/// <summary>
		/// Indicates whether this object is selectable.
		/// </summary>
		[
			Browsable(false),
			Description("Specifies whether the object is selectable"),
			DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)
		]
		public bool IsSelectable
		{
			get
			{
				return isSelectable;
			}
			set
			{
				isSelectable = value;
			}
		}
		private bool ShouldSerializeIsSelectable()
		{
			bool defaultValue = true;
			return (isSelectable != defaultValue);
		}


		private bool isSelected = false;
		/// <summary>
		/// Indicates whether this object is currently selected
		/// </summary>
		[
			Browsable(false),
			DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)
		]
		public bool IsSelected
		{
			get
			{
				return isSelected;
			}
			set
			{
				isSelected = value;
			}
		}

		
		private bool isMoving = false;
		/// <summary>
		/// Indicates whether this VisualObject is currently being moved.
		/// </summary>
		[
			Browsable(false),
			DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)
		]
		public bool IsMoving
		{
			get
			{
				return isMoving;
			}
			set
			{
				isMoving = value;
			}
		}

		private bool isResizing = false;
		/// <summary>
		/// Indicates whether this VisualObject is being sized currently.
		/// </summary>
		[
			Browsable(false),
			DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)
		]
		public bool IsResizing
		{
			get
			{
				return isResizing;
			}
			set
			{
				isResizing = value;
			}
		}

		private bool isVisible = true;
		/// <summary>
		/// Indicates whether to display this visual object.
		/// </summary>
		[
			Browsable(false),
			DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)
		]
		public virtual bool IsVisible
		{
			get
			{
				return isVisible;
			}
			set
			{
				isVisible = value;
			}
		}


		private Point location = new Point(0,0);
		/// <summary>
		/// Indicates the location of this object...please note: this location refers to
		/// the upper left corned of it's rectangular shape.
		/// </summary>
		[
			Category("Layout"), 	
			Description("Secifies the location of this object."),
			Browsable(true)
		]
		public Point Location
		{
			get
			{
				return location;
			}
			set
			{
				// Determine if we should call the CoupleEvent.
				CoupleToObject coupleToObjectType = GetCoupleToObjectType();
				string coupleToObjectName = GetCoupleToObjectName();
				if (coupleToObjectType != CoupleToObject.None || coupleToObjectName.Length > 0)
				{
					// Coupled listeners get the old rectangle and the proposed one before the
					// field changes, so the old bounds can still be read from Rectangle here.
					FireCoupleToEvent(coupleToObjectType, Rectangle, new Rectangle(value,size), coupleToObjectName);
				}
				// The rectangle is invalidated before and after the move, so both the area being
				// left and the area being entered are repainted.
				FireChangedEventWithRect();
				location = value;
				// Handles are computed from the new location; a handle hit test against stale
				// handles would miss after a move.
				sizeHandles.CalcHandles(this.Location, this.Size);
				FireChangedEventWithRect();
			}
		}
		private bool ShouldSerializeLocation()
		{
			return (this.Location != new Point(0,0));
		}
		private void ResetLocation()
		{
			// The Location setter already raises both changed events, so resetting raises each of
			// them twice.
			FireChangedEventWithRect();
			this.Location = new Point(0,0);
			FireChangedEventWithRect();
		}

		internal SizeHandles sizeHandles;
		/// <summary>
		/// Placeholders in order: shape, coordinates, alt text, then extra attributes inserted
		/// verbatim without encoding.
		/// </summary>
		internal string imageMapFormatter = @"<AREA SHAPE={0} COORDS=""{1}"" ALT=""{2}"" {3}>";
		/// <summary>
		/// Same as the entry above, with the encoded URL placed as HREF before the alt text.
		/// </summary>
		internal string imageMapUrlFormatter = @"<AREA SHAPE={0} COORDS=""{1}"" HREF=""{2}"" ALT=""{3}"" {4}>";
		private Size size = new Size(200,100);
		/// <summary>
		/// Indicates the size of this object...the value of the width/height should never
		/// be less than the <see cref="SizeHandle.Radius"/>.
		/// </summary>
		[
			Category("Layout"),
			Description("Specifies the size of this object."),
			Browsable(true)
		]
		public Size Size
		{
			get
			{
				return size;
			}
			set
			{
				// Handles are recalculated before PostHandleSizeChanged, so overrides already see
				// handles that match the new size.
				FireChangedEventWithRect();
				size = value;
				sizeHandles.CalcHandles(this.Location, this.Size);
				// Derived classes hook in here; it runs on every Size assignment, including the
				// one made while loading from XML.
				PostHandleSizeChanged();
				FireChangedEventWithRect();
			}
		}
		private bool ShouldSerializeSize()
		{
			return (this.Size != new Size(200,100));
		}
		private void ResetSize()
		{
			FireChangedEventWithRect();
			this.Size = new Size(200,100);
			FireChangedEventWithRect();
		}

		/// <summary>
		/// Not read or written anywhere in this class; any meaning comes from derived classes.
		/// </summary>
		protected Size internalSize = new Size(0,0);

		/// <summary>
		/// Returns a Rectangle that defines the shape of this visual object
		/// </summary>
		[
			Browsable(false),
			DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)
		]
		public Rectangle Rectangle
		{
			get
			{
				return new Rectangle(Location,Size);
			}
		}


		#region VisualObject ChangedEvent
		/// <summary>
		/// Constructor
		/// </summary>
		public VisualObject()
		{
			sizeHandles = new SizeHandles();
		}

		/// <summary>
		/// Additional <see cref="PropertyChangedEventHandler"/>
		/// all derived classes MUST first call this to acheive
		/// correct behavior for dirtying inherited properties
		/// </summary>
		/// <param name="sender">
		/// Property being changed
		/// </param>
		/// <param name="e">
		/// Change arguments
		/// </param>
		protected virtual void PropertyChangedHandler(Object sender, PropertyEventArgs e)
		{
			// An all-zero rectangle means the sender left the region unspecified, so the object's
			// own bounds are used. A sender that really means an empty rectangle at the origin
			// can't be told apart from this case.
			if (e.InvalidateRect.X == 0 && e.InvalidateRect.Y == 0 && e.InvalidateRect.Width == 0 && e.InvalidateRect.Height == 0)
			{
				if (this.IsSelected)
				{
					Rectangle invalidateRect = this.Rectangle;
					// For selected object, we must invalidate these regions after we draw 
					// the selection graphics around them:
					invalidateRect.Inflate(iSelectionWidth, iSelectionWidth);
					e.InvalidateRect = invalidateRect;
				}
				else
				{
                    e.InvalidateRect = this.Rectangle;                    
				}
			}
			// The event is raised even when the rectangle was already supplied, so callers'
			// regions pass through unchanged.
			FirePropertyChangedEvent(e);
		}
		#endregion

		// Overriddables

		/// <summary>
		/// Used to determine if custom coupling should occur between Visual Objects.  Should return a nonzero number.
		/// </summary>
		/// <returns>returns a nonzero number if custom coupling should occur on the Visual Object.</returns>
		protected virtual CoupleToObject GetCoupleToObjectType()
		{
			// The Location setter fires the couple event when this returns anything other than
			// None, or when the name is not empty.
			return CoupleToObject.None;
		}

		/// <summary>
		/// This method provides the name of the object that this Visual Object should be coupled to.
		/// </summary>
		/// <returns>The name of the object to which we want to couple.</returns>
		protected virtual string GetCoupleToObjectName()
		{
			// Must not return null: the Location setter reads Length on the result.
			return "";
		}

		/// <summary>
		/// This method determines whether we should stretch text and images along with everythign else.  
		/// If we don't allow image and text reposition, then those objects will remain in their same position 
		/// relative to (0,0).
		/// </summary>
		/// <returns>True if Resize and Resposition is allowed on text and images.</returns>
		protected virtual bool IsResizeAndRepositionEnabled()
		{
			// When false, ResizeAndRepositionProportionally leaves both location and size
			// untouched.
			return true;
		}


		/// <summary>
		/// Fire a changed event that invalidates our current rectangle, which is:
		/// if we are selected, then inflate our rectangle to include selection marks.
		/// if we are not selecte, use our rectangle.
		/// </summary>
		protected virtual void FireChangedEventWithRect()
		{
			if (this.IsSelected)
			{
				Rectangle invalidateRect = this.Rectangle;
				// For selected object, we must invalidate these regions after we draw 
				// the selection graphics around them:
				invalidateRect.Inflate(iSelectionWidth, iSelectionWidth);
				FireChangedEvent(invalidateRect);				
			}
			else
			{
				FireChangedEvent(this.Rectangle);
			}
		}

		/// <summary>
		/// write in html for both IE4 and Nestcape 4.0
		/// </summary>
		/// <param name="output"></param>
		/// <param name="rect"></param>
		/// <param name="url"></param>
		/// <param name="tooltipText"></param>
		/// <param name="customText"></param>
		public void WriteImageMapRect(Grid grid, HtmlTextWriter output, Rectangle rect, string url, string tooltipText, string customText)
		{
			// Only the corner is mapped to chart coordinates; width and height keep their
			// grid-unit values.
			rect.Location = grid.GridToChartCoords(rect.Location);
			this.WriteImageMapRect(output, rect, url, tooltipText, customText);
		}
		/// <summary>
		/// write in html for both IE4 and Nestcape 4.0
		/// </summary>
		/// <param name="output"></param>
		/// <param name="rect"></param>
		/// <param name="url"></param>
		/// <param name="tooltipText"></param>
		/// <param name="customText"></param>
		public void WriteImageMapRect(HtmlTextWriter output, Rectangle rect, string url, string tooltipText, string customText)
		{
			// Coordinates are written as "left,top right,bottom"; for example a 40x20 rectangle at
			// (10,5) gives "10,5 50,25".
			Point pt1 = new Point(rect.Location.X, rect.Location.Y);
			Point pt2 = new Point(rect.Location.X + rect.Size.Width, rect.Location.Y + rect.Size.Height);

			StringBuilder myBuilder = new StringBuilder();

			string coords = myBuilder.AppendFormat("{0},{1} {2},{3}", pt1.X, pt1.Y, pt2.X, pt2.Y).ToString();
			
			// The builder is cleared and reused for the full tag after the coordinate string has
			// been taken.
			myBuilder.Length = 0;

			// An empty url selects the entry without HREF. A null url throws here, and so does a
			// null tooltip on the encoding call.
			if(url.Length == 0)
				myBuilder.AppendFormat(imageMapFormatter, "RECT", coords, HttpUtility.HtmlAttributeEncode(tooltipText), customText);
			else
				myBuilder.AppendFormat(imageMapUrlFormatter, "RECT", coords, HttpUtility.HtmlAttributeEncode(url), HttpUtility.HtmlAttributeEncode(tooltipText), customText);
			// Each entry starts on its own line, so entries written one after another never share
			// a line.
			output.Write(output.NewLine);
			output.Write(myBuilder.ToString());
		}

		/// <summary>
		/// write in html for both IE4 and Nestcape 4.0
		/// </summary>
		/// <param name="output"></param>
		/// <param name="rect"></param>
		/// <param name="url"></param>
		/// <param name="tooltipText"></param>
		/// <param name="customText"></param>
		public string WriteImageMapRectString(Grid grid, Rectangle rect, string url, string tooltipText, string customText)
		{
			rect.Location = grid.GridToChartCoords(rect.Location);
			return this.WriteImageMapRectString(rect, url, tooltipText, customText);
		}
		/// <summary>
		/// write in html for both IE4 and Nestcape 4.0
		/// </summary>
		/// <param name="output"></param>
		/// <param name="rect"></param>
		/// <param name="url"></param>
		/// <param name="tooltipText"></param>
		/// <param name="customText"></param>
		public string WriteImageMapRectString(Rectangle rect, string url, string tooltipText, string customText)
		{
			string result = "";
			Point pt1 = new Point(rect.Location.X, rect.Location.Y);
			Point pt2 = new Point(rect.Location.X + rect.Size.Width, rect.Location.Y + rect.Size.Height);

			StringBuilder myBuilder = new StringBuilder();

			string coords = myBuilder.AppendFormat("{0},{1} {2},{3}", pt1.X, pt1.Y, pt2.X, pt2.Y).ToString();
			
			myBuilder.Length = 0;

			if(url.Length == 0)
				myBuilder.AppendFormat(imageMapFormatter, "RECT", coords, HttpUtility.HtmlAttributeEncode(tooltipText), customText);
			else
				myBuilder.AppendFormat(imageMapUrlFormatter, "RECT", coords, HttpUtility.HtmlAttributeEncode(url), HttpUtility.HtmlAttributeEncode(tooltipText), customText);
			// Matches the stream overload, except that it uses Environment.NewLine rather than the
			// writer's newline.
			result += Environment.NewLine;
			result += myBuilder.ToString();
			return result;
		}

		/// <summary>
		/// write in html for both IE4 and Nestcape 4.0
		/// </summary>
		/// <param name="writer"></param>
		/// <param name="rect"></param>
		/// <param name="url"></param>
		/// <param name="tooltipText"></param>
		/// <param name="customText"></param>
		public void WriteImageMapCircle(Grid grid, HtmlTextWriter output, Rectangle rect, string url, string tooltipText, string customText)
		{
			// As in the rectangle overload, only the location is mapped to chart coordinates.
			rect.Location = grid.GridToChartCoords(rect.Location);
			this.WriteImageMapCircle(output, rect, url, tooltipText, customText);
		}
		/// <summary>
		/// write in html for both IE4 and Nestcape 4.0
		/// </summary>
		/// <param name="writer"></param>
		/// <param name="rect"></param>
		/// <param name="url"></param>
		/// <param name="tooltipText"></param>
		/// <param name="customText"></param>
		public void WriteImageMapCircle(HtmlTextWriter output, Rectangle rect, string url, string tooltipText, string customText)
		{
			Point pt1 = new Point(rect.Location.X, rect.Location.Y);
			Point pt2 = new Point(rect.Location.X + rect.Size.Width, rect.Location.Y + rect.Size.Height);

			StringBuilder myBuilder = new StringBuilder();

			// The centre of the bounding box and half its smaller side are written as the
			// circle's centre and radius.
			string coords = myBuilder.AppendFormat("{0},{1},{2}", (pt1.X + pt2.X) / 2, (pt1.Y + pt2.Y) / 2, Math.Min(rect.Size.Width, rect.Size.Height) / 2).ToString();
			
			myBuilder.Length = 0;

			if(url.Length == 0)
				myBuilder.AppendFormat(imageMapFormatter, "CIRCLE", coords, HttpUtility.HtmlAttributeEncode(tooltipText), customText);
			else
				myBuilder.AppendFormat(imageMapUrlFormatter, "CIRCLE", coords, HttpUtility.HtmlAttributeEncode(url), HttpUtility.HtmlAttributeEncode(tooltipText), customText);
			output.Write(output.NewLine);
			output.Write(myBuilder.ToString());
		}

		/// <summary>
		/// write in html for both IE4 and Nestcape 4.0
		/// </summary>
		/// <param name="writer"></param>
		/// <param name="rect"></param>
		/// <param name="url"></param>
		/// <param name="tooltipText"></param>
		/// <param name="customText"></param>
		public void WriteImageMapPoly(Grid grid, HtmlTextWriter output, PointF[] pts, string url, string tooltipText, string customText)
		{
			// Transform to chart's coordinate system
			PointF[] tmpPts = new PointF[pts.Length];
			int idx=0;
			// Each point is mapped on its own; the caller's array is left as it is.
			foreach( PointF pt in pts )
				tmpPts[idx++] = grid.GridToChartCoords( pt );

			this.WriteImageMapPoly(output, tmpPts, url, tooltipText, customText);
		}
		/// <summary>
		/// write in html for both IE4 and Nestcape 4.0
		/// </summary>
		/// <param name="writer"></param>
		/// <param name="rect"></param>
		/// <param name="url"></param>
		/// <param name="tooltipText"></param>
		/// <param name="customText"></param>
		public void WriteImageMapPoly(HtmlTextWriter output, PointF[] pts, string url, string tooltipText, string customText)
		{
			StringBuilder myBuilder = new StringBuilder();

			foreach(PointF pt in pts)
			{
				// Coordinates are truncated toward zero, not rounded, and every pair ends with a
				// space, including the last. Example: (3.9,-1.5) gives "3,-1 ".
				myBuilder.AppendFormat("{0},{1} ", (int)pt.X, (int)pt.Y);
			}

			string coords = myBuilder.ToString();

			myBuilder.Length = 0;
			
			if(url.Length == 0)
				myBuilder.AppendFormat(imageMapFormatter, "POLY", coords, HttpUtility.HtmlAttributeEncode(tooltipText), customText);
			else
				myBuilder.AppendFormat(imageMapUrlFormatter, "POLY", coords, HttpUtility.HtmlAttributeEncode(url), HttpUtility.HtmlAttributeEncode(tooltipText), customText);
			
			output.Write(output.NewLine);
			output.Write(myBuilder.ToString());
		}


		/// <summary>
		/// Return a XML version of our object (debug purpose)
		/// </summary>
		/// <returns>a XML string</returns>
		public override string ToString()
		{
			// Debug text only; the output is not well-formed XML.
			string result = "<VisualObject> <";
			result +=  "Location=\"" + Location + "\">";
			result += "Size=\"" + Size + "\">";
			result += "/> </VisualObject>";
			return result;
		}

		/// <summary>
		/// Serializes VisualObject to XmlTextWriter.
		/// </summary>
		/// <param name="writer">writes XML to stream</param>
		/// <param name="flags">a mask indicating the scope to write</param>
		protected override void SerializeToElement(XmlTextWriter writer, TemplateFlags flags)
		{
			// Any exception is swallowed, so a failure part-way leaves the writer with only the
			// elements written so far.
			try {
				writer.WriteElementString("isMovable", this.IsMovable.ToString());
				writer.WriteElementString("isResizable", this.IsResizable.ToString());
				writer.WriteElementString("isSelectable", this.IsSelectable.ToString());

				writer.WriteElementString("xLocation", this.Location.X.ToString());
				writer.WriteElementString("yLocation", this.Location.Y.ToString());

				writer.WriteElementString("width", this.Size.Width.ToString());
				writer.WriteElementString("height", this.Size.Height.ToString());
			}
			catch(Exception){}
			
		}

		/// <summary>
		/// Unserializes VisualObject to XmlTextReader.
		/// </summary>
		/// <param name="reader">reads XML from stream</param>
		/// <param name="flags">a mask indicating the scope to read</param>
		protected override void SerializeFromElement(XmlTextReader reader, TemplateFlags flags)
		{
			try {
				// Elements are read strictly in the order SerializeToElement writes them; a
				// missing or reordered element throws, and everything after it keeps its current
				// value.
				this.IsMovable = Convert.ToBoolean(reader.ReadElementString("isMovable"));
				this.IsResizable = Convert.ToBoolean(reader.ReadElementString("isResizable"));
				this.IsSelectable = Convert.ToBoolean(reader.ReadElementString("isSelectable"));
			
				int x = Convert.ToInt32(reader.ReadElementString("xLocation"));
				int y = Convert.ToInt32(reader.ReadElementString("yLocation"));
				// Setting Location fires the couple and changed events during loading as well.
				this.Location = new Point(x, y);

				int w = Convert.ToInt32(reader.ReadElementString("width"));
				int h = Convert.ToInt32(reader.ReadElementString("height"));
				this.Size = new Size(w, h);
			}
			catch(Exception){}
			
		}

		/// <summary>
		/// Read information from a Xml node.  Used for serialization/deserilization in Xml form.
		/// </summary>
		/// <param name="node">The node to read in from.</param>
		/// <param name="flags">The marker to use to determine how much information to read in
		/// from a serialized version of this class.</param>
		protected override void ReadFromXmlNode(XmlNode node, TemplateFlags flags)
		{
		}

		/// <summary>
		/// Write information into a Xml node.  Used for serialization/deserilization in Xml form.
		/// </summary>
		/// <param name="doc">The document to which this class belongs.</param>
		/// <param name="flags">The marker to use to determine how much information to write out
		/// from this class.</param>
		/// <param name="element">The element to write data into.</param>
		protected override void WriteToXmlNode(XmlDocument doc, TemplateFlags flags, XmlElement element)
		{
		}

		/// <summary>
		/// Write information into a Xml node.  Used for serialization/deserilization in Xml form.
		/// </summary>
		/// <param name="doc">The document to which this class belongs.</param>
		/// <param name="flags">The marker to use to determine how much information to write out
		/// from this class.</param>
		/// <param name="element">The element to write data into.</param>
		protected virtual void WriteToXmlNodeWithIgnore(XmlDocument doc, TemplateFlags flags, XmlElement element,
			bool ignoreSize, bool ignoreLocation)
		{
			try
			{
				// Optional elements are skipped when the helper reports a default value under
				// these flags; the reader only assigns properties whose elements exist.
				if (!XmlHelper.IgnoreDefaultValue(flags, this, "ImageMapExtraString"))
					XmlHelper.WriteElementString(doc, element, "imageMapExtraString", this.ImageMapExtraString);

				if (!XmlHelper.IgnoreDefaultValue(flags, this, "ImageMapUrl"))
					XmlHelper.WriteElementString(doc, element, "imageMapUrl", this.ImageMapUrl);

				if (!XmlHelper.IgnoreDefaultValue(flags, this, "IsMovable"))
					XmlHelper.WriteElementString(doc, element, "isMovable", this.IsMovable.ToString());

				if (!XmlHelper.IgnoreDefaultValue(flags, this, "IsResizable"))
					XmlHelper.WriteElementString(doc, element, "isResizable", this.IsResizable.ToString());

				if (!XmlHelper.IgnoreDefaultValue(flags, this, "IsSelectable"))
					XmlHelper.WriteElementString(doc, element, "isSelectable", this.IsSelectable.ToString());

				// When it isn't ignored, location is written no matter what the flags say.
				if (!ignoreLocation)
				{
					// Always serialize locations.
					XmlHelper.WriteElementString(doc, element, "xLocation", this.Location.X.ToString());
					XmlHelper.WriteElementString(doc, element, "yLocation", this.Location.Y.ToString());
				}
				if (!ignoreSize)
				{
					// Always serialize size.
					XmlHelper.WriteElementString(doc, element, "width", this.Size.Width.ToString());
					XmlHelper.WriteElementString(doc, element, "height", this.Size.Height.ToString());
				}
			}
			catch(Exception){}

		}

		/// <summary>
		/// Read information from a Xml node.  Used for serialization/deserilization in Xml form.
		/// </summary>
		/// <param name="node">The node to read in from.</param>
		/// <param name="flags">The marker to use to determine how much information to read in
		/// from a serialized version of this class.</param>
		protected virtual void ReadFromXmlNodeWithIgnore(XmlNode node, TemplateFlags flags, bool ignoreSize, bool ignoreLocation)
		{
			try
			{
				if (XmlHelper.DoesElementExist(node, "imageMapExtraString"))
					this.ImageMapExtraString = XmlHelper.ReadElementString(node, "imageMapExtraString");

				if (XmlHelper.DoesElementExist(node, "imageMapUrl"))
					this.ImageMapUrl = XmlHelper.ReadElementString(node, "imageMapUrl");

				if (XmlHelper.DoesElementExist(node, "isMovable"))
					this.IsMovable = XmlHelper.ReadElementBoolean(node, "isMovable");

				if (XmlHelper.DoesElementExist(node, "isResizable"))
					this.IsResizable = XmlHelper.ReadElementBoolean(node, "isResizable");

				if (XmlHelper.DoesElementExist(node, "isSelectable"))
					this.IsSelectable = XmlHelper.ReadElementBoolean(node, "isSelectable");

				if (!ignoreLocation)
				{
					// A missing coordinate keeps its current value, so one element can be updated
					// without the other.
					int x = this.Location.X;
					int y = this.Location.Y;
					if (XmlHelper.DoesElementExist(node, "xLocation"))
						x = XmlHelper.ReadElementInt(node, "xLocation");
					if (XmlHelper.DoesElementExist(node, "yLocation"))
						y = XmlHelper.ReadElementInt(node, "yLocation");
					this.Location = new Point(x, y);
				}

				if (!ignoreSize)
				{
					int width = this.Size.Width;
					int height = this.Size.Height;
					if (XmlHelper.DoesElementExist(node, "width"))
						width = XmlHelper.ReadElementInt(node, "width");
					if (XmlHelper.DoesElementExist(node, "height"))
						height = XmlHelper.ReadElementInt(node, "height");
					// Size is assigned even when neither element is present, which still runs the
					// setter's events and PostHandleSizeChanged.
					this.Size = new Size(width, height);
				}
			}
			catch(Exception){}
		}


		/// <summary>
		/// This method is used to paint a representation of this
		/// visual object to the output graphic
		/// </summary>
		/// <param name="output">
		/// the graphics interface to use for rendering
		/// this object to the display
		/// </param>
		public virtual void Paint(PaintEventArgs e)
		{
			// The base class draws nothing; overrides are expected to do the visibility check
			// themselves.
			if (!IsVisible)
				return;
		}

		/// <summary>
		/// Paint selection graphics
		/// </summary>
		public virtual void PaintSelectionGraphics(PaintEventArgs e)
		{
			Graphics output = e.Graphics;
			// define the pen (color, width, style)
			using (Brush myHatchBrush = new HatchBrush(HatchStyle.BackwardDiagonal, Color.Black, Color.Transparent))
			{
				using (Pen myPen = new Pen(myHatchBrush, iSelectionWidth))
				{
					// The pen is centred on the bounds, so half the border falls outside
					// Rectangle; this is why invalidation inflates by iSelectionWidth.
					output.DrawRectangle(myPen, this.Location.X, this.Location.Y, this.Size.Width, this.Size.Height);
				}
			}
			// paint the sizing handles
			if (this.IsResizable)
				sizeHandles.Paint(output, e);
		}

		/// <summary>
		/// Determines if the point falls inside the visual object
		/// </summary>
		/// <param name="p"></param>
		/// <returns></returns>
		public virtual bool IsPointInObject(Point p)
		{
			// Hidden objects can never be hit.
			if(!isVisible)
				return false;

			// Rectangle.Contains includes the left and top edges but excludes the right and bottom
			// ones.
			Rectangle r = new Rectangle(Location, Size);
			return r.Contains(p);
		}

		/// <summary>
		/// Determines if the point falls inside the visual object
		/// </summary>
		/// <param name="p">The point to test</param>
		/// <param name="chartArgs">the chart args containing the chart id and the absolute point</param>
		/// <returns></returns>
		public virtual bool IsPointInObject(Point p, ChartMouseEventArgs chartArgs)
		{
			if(!isVisible)
				return false;

			Rectangle r = new Rectangle(Location, Size);
			bool result = false;
			if (r.Contains(p))
				result = true;
			return result;
		}

		/// <summary>
		/// Determines if the point falls inside the visual object
		/// </summary>
		/// <param name="p">The point to test</param>
		/// <param name="chartArgs">the chart args containing the chart id and the absolute point</param>
		/// <returns></returns>
		public virtual bool IsPointInObject(Point p, MarkerMouseEventArgs markerArgs)
		{
			// Unlike the other overloads, this one does not check visibility, so hidden objects
			// can still be hit by marker events.
			Rectangle r = new Rectangle(Location, Size);
			bool result = false;
			if (r.Contains(p))
				result = true;
			return result;
		}


		/// <summary>
		/// This should return what (if any) sizing handle a point is currently inside...
		/// TOP
		/// RIGHT
		/// BOTTOM
		/// LEFT
		/// TOPLEFT
		/// TOPRIGHT
		/// BOTTOMLEFT
		/// BOTTOMRIGHT
		/// NONE
		/// </summary>
		/// <param name="p"></param>
		public virtual SizeHandle IsPointInSizingHandle(Point p)
		{
			// Always non-null after construction; the check only covers derived code that clears
			// the field.
			if(sizeHandles != null)
			{
				return sizeHandles.IsPointInHandle(p);
			}
			else
			{
				return SizeHandle.None;
			}
		}

		/// <summary>
		/// This overridable method is used by the Chart to determine if
		/// a particular visual object intends to override the MouseEvents
		/// for a particular point
		/// </summary>
		/// <param name="e"></param>
		/// <param name="p"></param>
		/// <returns></returns>
		public virtual bool WantsMouseEvent(MouseEventArgs e, Point p)
		{
			return false;
		}

		/// <summary>
		/// Called when the mouse is clicked on the object - single item selection!!!!
		/// </summary>
		/// <param name="e"></param>
		/// <param name="p"></param>
		/// <returns></returns>
		public virtual bool SelectObject(MouseEventArgs e, Point p)
		{
			// Selection is cleared first, so a miss always leaves the object unselected. The state
			// is set whether or not IsSelectable is true.
			IsSelected = false;
			if (IsPointInObject(p))
				IsSelected = true;

			return IsSelected;
		}

		/// <summary>
		/// Called when object is unselected - single item selection!!!!
		/// </summary>
		public virtual void UnselectObject()
		{
			IsSelected = false;
		}

		/// <summary>
		/// Invoke code that must be run after this object's height or width changes.
		/// </summary>
		protected virtual void PostHandleSizeChanged()
		{
		}

		/// <summary>
		/// Writes some aggregate ImageMap information that is not specific to any
		/// particular axis range.
		/// </summary>
		/// <param name="output"></param>
		public virtual void WriteImageMapInfo(HtmlTextWriter output)
		{
		}

		/// <summary>
		/// Resizes and reposition the object proportionally depending upon the new and
		/// old size values provided.
		/// </summary>
		/// <param name="oldSize">The size this objec was.</param>
		/// <param name="newSize">The size this object should now be.</param>
		public void ResizeAndRepositionProportionally(Size oldSize, Size newSize)
		{
			if (!IsResizeAndRepositionEnabled())
				return;

			int minSize = 1;

			// Calculate the new factors of proportionality that relate to how
			// much this object should be enlarged in terms of width and height.
			float widthProportion = (float)newSize.Width / (float)oldSize.Width;
			float heightProportion = (float)newSize.Height / (float)oldSize.Height;

			// We want to reposition our object using the same proportion as our enlarged
			// new size and it's old size.
			this.Location = new Point(
				(int)Math.Round(this.Location.X * widthProportion),
				(int)Math.Round(this.Location.Y * heightProportion));

			// Ensure our new location is not stretching outside of the bounds of this object.
			if (this.location.X < minSize)
				this.location.X = minSize;
			if (this.location.Y < minSize)
				this.location.Y = minSize;
			
			// We want to enlarge our object using the same proportion as our enlarged
			// new size and it's old size.
			this.Size = new Size(
				(int)Math.Round(this.Size.Width * widthProportion),
				(int)Math.Round(this.Size.Height * heightProportion));

			// Ensure our new size is not less than a safe value.
			if (this.size.Width < minSize)
				this.size.Width = minSize;
			if (this.size.Height < minSize)
				this.size.Height = minSize;
		}

		#region Internal VisualObject CoupleToEvent
		/// <SUMMARY>Delegate for Custom Event Couple To.</SUMMARY>
		internal delegate void CoupleToEventHandler(Object sender, CoupleToEventArgs e);                
	 
		private CoupleToEventHandler coupleToEvent;

		[Browsable(false)]
		internal event CoupleToEventHandler CoupleToEvent 
		{
			add
			{
				// Combine and Remove are applied to the field without locking, so subscribing from
				// several threads at once can lose handlers.
				coupleToEvent = (CoupleToEventHandler)System.Delegate.Combine(coupleToEvent, value);
			}
			remove
			{
				coupleToEvent = (CoupleToEventHandler)System.Delegate.Remove(coupleToEvent, value);
			}
		}

		/// <summary>
		/// Indicates whether the event has a listener.
		/// </summary>
		/// <returns>True if our event has a listener.</returns>
		internal bool DoesCoupleToEventHaveListener()
		{
			if (coupleToEvent == null)
				return false;
			else
				return true;
		}

		/// <summary>
		/// This method fires the custom event CoupleToEvent.
		/// </summary>
		/// <param name="oldX">The old 'starting x point'.</param>
		/// <param name="oldX">The new 'starting x point'.</param>
		/// <param name="objectName">The name of the object that we want to couple to.</param>
		protected void FireCoupleToEvent(CoupleToObject coupleToObject, Rectangle oldRect, Rectangle newRect, string coupleToObjectName)
		{
			if (coupleToEvent != null)
			{
				CoupleToEventArgs e = new CoupleToEventArgs(coupleToObject, oldRect, newRect, coupleToObjectName);
				// Listeners run synchronously inside the Location setter, before the new location
				// is stored.
				coupleToEvent(this, e);
			}
		}
		#endregion
	}

	/// <summary>
	/// Serveral VisualGridObjects are used for rendering Grid istems, in these cases
	/// the clipping region must be changed before rendering the object, the
	/// code used is the same. By putting this in this class, the code is 
	/// made to be more maintainable
	/// </summary>
	public class VisualGridObject : VisualObject
	{
		public VisualGridObject()
		{
			// Grid objects are fixed in place; they stay selectable unless a derived class says
			// otherwise.
			IsMovable = false;
			IsResizable = false;
		}

		/// <summary>
		/// Paint: As well as matrix/saveMatrix there are variations on
		/// how clipping is implemented depending on whether 
		/// ClipToGridArea() returns true.
		/// </summary>
		/// <param name="e"></param>
		/// <param name="gridClipRegion"></param>
		/// <param name="marginClipRegion"></param>
		/// <param name="originalMatrix"></param>
		internal void Paint(PaintEventArgs e, Region gridClipRegion, Region marginClipRegion, Matrix originalMatrix)
		{
			// If ClipToGridArea, we want to:
			//
			//  1) obtain the real transform, 
			//  2) restore the inverse y transform, - fix
			//  3) adjust the clip region, - fix
			//  4) return to the real transform. - fix
			//
			// In this way we are able to clip the drawn information to the 
			// exact grid coords area. gridClipRegion is area of grid without margins
			// , original matrix is with transform by which chart coords are
			// mapped to grid coords
			//
			// Otherwise, we want to:
			//
			// Transform the Clipping Memory
			// from the new transformed coordinates system back to the
			// base page coordinates system so the new rectangles drawn
			// captures the drawing to the part of the screen that was
			// originally recorded by the Clipping Memory within the grid
			// coordinates=>chart coordinates transform coordinate system
			// (this moves the clipping box to the margins area)

			bool bClipToGridArea = ClipToGridArea(); // save state to avoid double call
			// Stays null when clipping is off; it is only read in branches guarded by the same
			// flag.
			Matrix saveMatrix = null;

			if (bClipToGridArea)
			{
                // The transform getter hands back a copy, so saveMatrix keeps the grid transform
                // even after it is replaced on the next line.
                saveMatrix = e.Graphics.Transform; // transform made by grid.Draw (original coords to grid coords)
				e.Graphics.Transform = originalMatrix; // restore transform to original coords
				// The region is given in untransformed coordinates, so it has to be applied while
				// the original matrix is active; setting it under the grid transform would move
				// the clip.
				e.Graphics.SetClip(gridClipRegion, CombineMode.Replace); // set clipping to drow area
				e.Graphics.Transform = saveMatrix; // restore grid=>chart transform
			}

			// This calls the virtual single-argument Paint, so the override in the derived class
			// draws inside the grid clip.
			Paint(e);
			
			if (bClipToGridArea)
			{
				e.Graphics.Transform = originalMatrix;
				// Afterwards the clip is set to the margin region, not to the clip that was in
				// place before, so later drawing relies on the caller having passed that region.
				e.Graphics.SetClip(marginClipRegion, CombineMode.Replace);
				e.Graphics.Transform = saveMatrix;
			}

		}

		/// <summary>
		/// When true, drawing is confined to the grid area without margins, and the clip is reset
		/// to the margin region afterwards.
		/// </summary>
		public virtual bool ClipToGridArea()
		{
			return false;
		}
	}

	/// <summary>
	/// Base class to all type of axis background (eg polar, liner, etc)
	/// </summary>
	public class AxisBackgroundBase : VisualGridObject
	{
		protected Grid grid = null;
		public AxisBackgroundBase(Grid g)
		{
			// Derived painters read the grid on every Paint; a null grid throws, and that
			// exception is swallowed there.
			grid = g;
		}
	}

	/// <summary>
	/// 
	/// </summary>
	public class AxisBackgroundLinear : AxisBackgroundBase
	{
		public AxisBackgroundLinear(Grid g) : base(g){}

		public override void Paint(PaintEventArgs e)
		{
			try
			{
				// This is the grid area taking in consideration the 
				// left, right, top and bottom margins.
				Rectangle gridRect = new Rectangle(new Point(0,0), grid.Size);
				// The margins shrink the rectangle from each side. Example: a 400x300 grid with
				// margins of 40 left, 10 right, 20 top and 30 bottom gives (40,20) with size
				// 350x250.
				gridRect.X += grid.MarginAxisLeft;
				gridRect.Width -= grid.MarginAxisLeft;
				gridRect.Width -= grid.MarginAxisRight;
				gridRect.Y += grid.MarginAxisTop;
				gridRect.Height -= grid.MarginAxisTop;
				gridRect.Height -= grid.MarginAxisBottom;

				grid.AxisBackground.FillRect(e.Graphics, gridRect);
			}
			catch(Exception){}
		}
	}

	/// <summary>
	/// 
	/// </summary>
	public class AxisBackgroundPolar : AxisBackgroundBase
	{
		public AxisBackgroundPolar(Grid g) : base(g){}

		public override void Paint(PaintEventArgs e)
		{
			try
			{
				double radius = grid.AxisRadial.GetActiveMaxValue();
				PointF radiusTransformPt = grid.AxisRadial.TransformToPoint(radius);
				// Radius is the horizontal distance from the origin to the transformed maximum.
				float circleRadius = radiusTransformPt.X - grid.AxisRadial.originWorldPoint.X;
				// x 0 degrees or transform fail
				if (circleRadius == 0)
					circleRadius = grid.AxisRadial.originWorldPoint.Y - radiusTransformPt.Y;

				RectangleF circleArea = new RectangleF(0,0,0,0);
				// The square bounding the circle is centred on the origin, with sides of twice the
				// radius.
				circleArea.X = grid.AxisRadial.originWorldPoint.X - circleRadius;
				circleArea.Y = grid.AxisRadial.originWorldPoint.Y - circleRadius;
				circleArea.Width = circleRadius * 2;
				circleArea.Height = circleRadius * 2;
				grid.AxisBackground.FillEllipse(e.Graphics, circleArea);

			}
			catch(Exception){}

		}
	}

	/// <summary>
	/// 
	/// </summary>
	public class AxisBackgroundRadar : AxisBackgroundBase
	{
		public AxisBackgroundRadar(Grid g) : base(g){}
	}

	/// <summary>
	/// Class to handle the visualization of axes inside the grid.
	/// It must rely itself on the azis position.
	/// </summary>
	public class AxisVisualBase : VisualGridObject
	{
		internal AxisBase axis = null;
		public AxisVisualBase(AxisBase axis)
		{
			this.axis = axis;
		}

		public override bool ClipToGridArea()
		{
			// Axis visuals are always clipped to the grid area, so their lines never spill into
			// the margins.
			return true;
		}
	}
}

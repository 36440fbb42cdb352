/*
 * Defines the shared state and behaviour of a gauge needle: value, name, offsets, visibility,
 * label switches, image map and tooltip strings, and three nested style objects (background,
 * outline, label text). Derived classes supply the drawing through PaintNeedle and PaintLabel,
 * which Paint calls in that order and only when the needle is visible. Change notification runs in
 * two ways: most setters call FireChangedEvent directly, and edits inside the nested style objects
 * are forwarded by PropertyChangedHandler, which the constructor wires up. WriteToXmlNode and
 * ReadFromXmlNode move the same scalar properties and the three nested objects to and from XML,
 * using matching element names.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using System.Xml;
using System.Web.UI;
using SolvoTro.IxsaVex.Charting;

namespace SolvoTro.IxsaVex.Widgets
{
	[Browsable(true), CLSCompliant(true)]
	public abstract partial class NeedleBase : PropertyObject
	{
		#region properties

		/// <summary>
		/// The image map and tooltip setters only store the value and do not call FireChangedEvent,
		/// so changing them raises no change notification.
		/// </summary>
		private string             propImageMapUrl         = "";
		private string             propImageMapExtraString = "";
		internal string			   propTooltipText         = "";

		/// <summary>
		/// Internal so code in the same assembly can read or set the offset without going through
		/// the NeedleOffset setter and its change event; the initial value 10 matches the
		/// DefaultValue attribute on NeedleOffset.
		/// </summary>
		internal int				   propNeedleOffset        = 10;
		private double             propValue				   = 0;
		private string			   propNeedleName          = "needle";

		private bool 	           propIsVisible		   = true;
		/// <summary>
		/// The three style objects are created once here and have no setters, so the handlers
		/// attached in the constructor stay attached to the instances callers reach through the
		/// getters.
		/// </summary>
		private Background		   propBackground		   = new Background();
		private Line			   propOutline			   = new Line();
		private bool			   propOutlineEnabled      = true;

		private bool			   propLabelOn			   = true;
		private bool			   propNeedleNameOn        = false;
		private int				   propLabelOffset		   = 5;
		/// <summary>
		/// Stored as a TextPainterAxis but exposed through LabelProperties as a TextPainter.
		/// </summary>
		private TextPainterAxis    propLabelProperties     = new TextPainterAxis();
    /// <summary>
    /// Internal like propNeedleOffset, so assembly code can set it without raising a change event.
    /// </summary>
    internal string            propLabelFormatMask     = "";

		[Description("Indicates the URL to load when this object is clicked on."), Category("Data"), DefaultValue(""), Browsable(true), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), NotifyParentProperty(true)]
		public string ImageMapUrl
		{
			get {return this.propImageMapUrl;}
			set{this.propImageMapUrl = value;}
		}

    [Description("Specifies an extra string to embed in the visual object's image map entry."), Category("Data"), DefaultValue(""), Browsable(true),DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), NotifyParentProperty(true)]
		public string ImageMapExtraString
		{
			get {return this.propImageMapExtraString;}
			set{this.propImageMapExtraString = value;}
		}

		[Description("Indicates the text to display in the popup tooltip."), Category("Data"), DefaultValue(""), Browsable(true), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), NotifyParentProperty(true)]
		public string TooltipText
		{
			get {return this.propTooltipText;}
			set{this.propTooltipText = value;}
		}

		[Description("Gets and sets the offset of the needle from the scale."), Category("Appearance"), DefaultValue(10), Browsable(true), NotifyParentProperty(true)]
		public virtual int NeedleOffset
		{
			get {return this.propNeedleOffset;}
			// Each setter stores the value first and then calls FireChangedEvent, so listeners see
			// the new value when they are notified.
			set {this.propNeedleOffset = value; FireChangedEvent();}
		}

		[Description("Gets and sets the value of the needle."), Category("Data"), DefaultValue(0d), Browsable(true), NotifyParentProperty(true)]
		public virtual double Value
		{
			get {return this.propValue;}
			set {this.propValue = value; FireChangedEvent();}
		}
	
		[Description("Gets and sets the name of the needle."), Category("Data"), DefaultValue("needle"), Browsable(true), NotifyParentProperty(true)]
		public string NeedleName
		{
			get {return this.propNeedleName;}
			set {this.propNeedleName = value; FireChangedEvent();}
		}

		[Description("Specifies whether the object is visible or not."), Category("Appearance"), DefaultValue(true), Browsable(true), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), NotifyParentProperty(true)]
		public bool IsVisible
		{
			get {return this.propIsVisible;}
			set {this.propIsVisible = value; this.FireChangedEvent();}
		}

		[Description("Expand to see background properties."), Category("Appearance"), MergableProperty(false), Browsable(true), DesignerSerializationVisibility(DesignerSerializationVisibility.Content), ReadOnly(true), NotifyParentProperty(true), PersistenceMode(PersistenceMode.InnerProperty)]
		public virtual Background Background
		{
			// Read-only reference: callers change the background by editing this object, and those
			// edits reach listeners through PropertyChangedHandler.
			get {return this.propBackground;}
		}

		[Description("Expand to see outline properties."),Category("Appearance"),Browsable(true), DesignerSerializationVisibility(DesignerSerializationVisibility.Content), ReadOnly(true), NotifyParentProperty(true), PersistenceMode(PersistenceMode.InnerProperty)]
		public virtual Line Outline
		{
			get {return this.propOutline;}
		}

		[Description("Set to true to enable outlines to draw around needle."), Category("Appearance"), DefaultValue(true), Browsable(true), NotifyParentProperty(true)]
		public bool OutlineEnabled
		{
			get {return this.propOutlineEnabled;}
			set {this.propOutlineEnabled = value; this.FireChangedEvent();}
		}

		[Description("Set to true to enable the needle label to display."), Category("Label"), DefaultValue(true), Browsable(true), NotifyParentProperty(true)]
		public virtual bool LabelOn
		{
			get {return this.propLabelOn;}
			set {this.propLabelOn= value; this.FireChangedEvent();}
		}

		[Description("Set to true to enable the needle name to display in the needle label."), Category("Label"), DefaultValue(false), Browsable(true), NotifyParentProperty(true)]
		public virtual bool NeedleNameOn
		{
			get {return this.propNeedleNameOn;}
			set {this.propNeedleNameOn = value; this.FireChangedEvent();}
		}

		[Description("Defines the offset of the needle label from the needle."), Category("Label"), DefaultValue(5), NotifyParentProperty(true)]
		public virtual int LabelOffset
		{
			get {return this.propLabelOffset;}
			set {this.propLabelOffset = value; this.FireChangedEvent();}
		}

		[Description("Expand to see properties that affect needle label."),Category("Label"), ReadOnly(true), NotifyParentProperty(true), PersistenceMode(PersistenceMode.InnerProperty), DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public virtual TextPainter LabelProperties
		{
			// Returns the same object every time, so label styling is changed in place rather than
			// by replacing it.
			get {return this.propLabelProperties;}
		}
  
    [Description("Defines the mask for formatting needle labels."), Category("Label"), DefaultValue(""), NotifyParentProperty(true)]
		public virtual string LabelFormatMask
		{
			get {return this.propLabelFormatMask;}
			set {this.propLabelFormatMask = value; this.FireChangedEvent();}
		}
		#endregion

		#region constructors/destructors
		/// <summary>
		/// Internal, so derived needle types in this assembly supply the initial name.
		/// </summary>
		internal NeedleBase(string needleName)
		{
			// Goes through the NeedleName setter, so a change event fires before the nested
			// objects are subscribed below.
			this.NeedleName = needleName;

			// Subscribing to each nested object lets one edit, such as an outline colour, raise
			// this needle's own property changed event.
			this.propBackground.PropertyChangedEvent += new PropertyChangedEventHandler(this.PropertyChangedHandler);
			this.propOutline.PropertyChangedEvent += new PropertyChangedEventHandler(this.PropertyChangedHandler);
			this.propLabelProperties.PropertyChangedEvent += new PropertyChangedEventHandler(this.PropertyChangedHandler);
		}

		~NeedleBase()
		{
			// Removal works with a new delegate instance because delegates with the same target
			// and method compare equal.
			this.propBackground.PropertyChangedEvent -= new PropertyChangedEventHandler(this.PropertyChangedHandler);
			this.propOutline.PropertyChangedEvent -= new PropertyChangedEventHandler(this.PropertyChangedHandler);
			this.propLabelProperties.PropertyChangedEvent -= new PropertyChangedEventHandler(this.PropertyChangedHandler);
		}

		#endregion

		/// <summary>
		/// The base needle never reports a hit; derived needles override this to test whether a
		/// point falls on their shape.
		/// </summary>
		public virtual bool IsPointInNeedle(Point p, WidgetMouseEventArgs widgetArgs)
		{
			return false;
		}

		public virtual void Paint(PaintEventArgs e)
		{
			// Any exception from painting is caught and discarded, so Paint never throws to its
			// caller.
			try
			{
				if (this.IsVisible)
				{
					this.PaintNeedle(e);
          // The label is drawn when either the value label or the name label is on, so PaintLabel
          // must check both flags itself to decide what text to show.
          if (this.propLabelOn || this.propNeedleNameOn)
					{
						this.PaintLabel(e);
					}
				}
			}
			catch (Exception) {}
		}

		/// <summary>
		/// Derived classes must draw the needle shape here; Paint calls it before PaintLabel, so
		/// the label is drawn over the needle.
		/// </summary>
		protected abstract void PaintNeedle(PaintEventArgs e);
		protected abstract void PaintLabel(PaintEventArgs e);

		internal void PropertyChangedHandler(object sender, PropertyEventArgs e)
		{
			// Forwards the nested object's event arguments unchanged, so listeners receive the
			// original property details and not a generic change.
			this.FirePropertyChangedEvent(e);
		}

		/// <summary>
		/// Writes each scalar property as a child element of element, skipping any that
		/// XmlHelper.IgnoreDefaultValue reports should be left out under flags. Any exception is
		/// caught and discarded, so elements written before the failure stay in the document.
		/// </summary>
		protected override void WriteToXmlNode(XmlDocument doc, TemplateFlags flags, System.Xml.XmlElement element)
		{
			try
			{

        // Element names here must match the names ReadFromXmlNode looks for, or a saved value will
        // not load back.
        if (!XmlHelper.IgnoreDefaultValue(flags, this, "LabelFormatMask")) XmlHelper.WriteElementString(doc, element, "labelFormatMask", this.LabelFormatMask.ToString());
				if (!XmlHelper.IgnoreDefaultValue(flags, this, "ImageMapExtraString")) XmlHelper.WriteElementString(doc, element, "imageMapExtraString", this.ImageMapExtraString.ToString());
        if (!XmlHelper.IgnoreDefaultValue(flags, this, "TooltipText")) XmlHelper.WriteElementString(doc, element, "tooltipText", this.TooltipText);
				if (!XmlHelper.IgnoreDefaultValue(flags, this, "ImageMapUrl")) XmlHelper.WriteElementString(doc, element, "imageMapUrl", this.ImageMapUrl.ToString());
				if (!XmlHelper.IgnoreDefaultValue(flags, this, "LabelOn")) XmlHelper.WriteElementString(doc, element, "labelOn", this.LabelOn.ToString());
				if (!XmlHelper.IgnoreDefaultValue(flags, this, "NeedleNameOn")) XmlHelper.WriteElementString(doc, element, "needleNameOn", this.NeedleNameOn.ToString());
				if (!XmlHelper.IgnoreDefaultValue(flags, this, "LabelOffset")) XmlHelper.WriteElementString(doc, element, "labelOffset", this.LabelOffset.ToString());
				if (!XmlHelper.IgnoreDefaultValue(flags, this, "NeedleOffset")) XmlHelper.WriteElementString(doc, element, "needleOffset", this.NeedleOffset.ToString());
				// The double is written with its plain ToString text, and ReadFromXmlNode parses
				// it back through XmlHelper.ReadElementDouble.
				if (!XmlHelper.IgnoreDefaultValue(flags, this, "Value")) XmlHelper.WriteElementString(doc, element, "value", this.Value.ToString());
				if (!XmlHelper.IgnoreDefaultValue(flags, this, "NeedleName")) XmlHelper.WriteElementString(doc, element, "needleName", this.NeedleName.ToString());
				if (!XmlHelper.IgnoreDefaultValue(flags, this, "IsVisible")) XmlHelper.WriteElementString(doc, element, "isVisible", this.IsVisible.ToString());
				if (!XmlHelper.IgnoreDefaultValue(flags, this, "OutlineEnabled")) XmlHelper.WriteElementString(doc, element, "outlineEnabled", this.OutlineEnabled.ToString());

				// Each nested object builds its own element under the given name and may return
				// null, in which case nothing is added for it.
				System.Xml.XmlElement backgroundElem = this.Background.WriteProperties(doc, flags, "background");
				if (backgroundElem != null)
					element.AppendChild(backgroundElem);

				System.Xml.XmlElement outlineElem = this.Outline.WriteProperties(doc, flags, "outline");
				if (outlineElem != null)
					element.AppendChild(outlineElem);
				
				System.Xml.XmlElement labelElem = this.LabelProperties.WriteProperties(doc, flags, "labelProperties");
				if (labelElem != null)
					element.AppendChild(labelElem);
			}
			catch (Exception) {}
		}

		/// <summary>
		/// Restores properties from node in the same order WriteToXmlNode writes them. Any
		/// exception is caught and discarded, so properties read before the failure keep their new
		/// values.
		/// </summary>
		protected override void ReadFromXmlNode(XmlNode node, TemplateFlags flags)
		{
			try
			{

        // Missing elements are skipped, so a property absent from the XML keeps its current value
        // instead of falling back to a default.
        if (XmlHelper.DoesElementExist(node, "labelFormatMask")) this.LabelFormatMask = XmlHelper.ReadElementString(node, "labelFormatMask");
				if (XmlHelper.DoesElementExist(node, "imageMapExtraString")) this.ImageMapExtraString = XmlHelper.ReadElementString(node, "imageMapExtraString");
        if (XmlHelper.DoesElementExist(node, "tooltipText")) this.TooltipText = XmlHelper.ReadElementString(node, "tooltipText");
				if (XmlHelper.DoesElementExist(node, "imageMapUrl")) this.ImageMapUrl = XmlHelper.ReadElementString(node, "imageMapUrl");
				// Assignment goes through the public setters, so each property read from XML can
				// raise its own change event.
				if (XmlHelper.DoesElementExist(node, "labelOn")) this.LabelOn = XmlHelper.ReadElementBoolean(node, "labelOn");
				if (XmlHelper.DoesElementExist(node, "needleNameOn")) this.NeedleNameOn = XmlHelper.ReadElementBoolean(node, "needleNameOn");
				if (XmlHelper.DoesElementExist(node, "labelOffset")) this.LabelOffset = XmlHelper.ReadElementInt(node, "labelOffset");
				if (XmlHelper.DoesElementExist(node, "needleOffset")) this.NeedleOffset = XmlHelper.ReadElementInt(node, "needleOffset");
				if (XmlHelper.DoesElementExist(node, "value")) this.Value = XmlHelper.ReadElementDouble(node, "value");
				if (XmlHelper.DoesElementExist(node, "needleName")) this.NeedleName = XmlHelper.ReadElementString(node, "needleName");
				if (XmlHelper.DoesElementExist(node, "isVisible")) this.IsVisible = XmlHelper.ReadElementBoolean(node, "isVisible");
				if (XmlHelper.DoesElementExist(node, "outlineEnabled")) this.OutlineEnabled = XmlHelper.ReadElementBoolean(node, "outlineEnabled");

				// Nested objects are read into the existing instances, so the constructor's
				// subscriptions still apply and their changes are forwarded.
				if (XmlHelper.DoesElementExist(node, "background")) 
					this.Background.ReadProperties(XmlHelper.GetChildNode(node, "background"), flags);

				if (XmlHelper.DoesElementExist(node, "outline")) 
					this.Outline.ReadProperties(XmlHelper.GetChildNode(node, "outline"), flags);

				if (XmlHelper.DoesElementExist(node, "labelProperties"))
					this.LabelProperties.ReadProperties(XmlHelper.GetChildNode(node, "labelProperties"), flags);
			}
			catch (Exception) {}
		}

		/// <summary>
		/// The base implementation writes no image map entry; derived needles can override it to
		/// emit one at deviceOffset.
		/// </summary>
		public virtual void WriteImageMapInfo(HtmlTextWriter output, System.Drawing.Point deviceOffset)
		{
		}
  }
}

using Dart.PowerWEB.LiveControls;
using System;
using System.Drawing;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Xml;
using System.ComponentModel;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// 	A PropertyObject serves as the root class for all complex properties. It provides
	/// serialization of properties to a template
	/// </summary>
	/// <remarks>
	/// 	<para>
	/// 		A property with no nested properties does not need this class
	/// 	</para>
	/// </remarks>    
    [CLSCompliant(true)]	 
    public class PropertyObject
	{
		#region "Public / protected methods"

		public PropertyObject()
			: base()
		{
		}

		/// <summary>
		/// A null node leaves the current values as they are.
		/// </summary>
		public void ReadProperties(XmlNode node, TemplateFlags flags)
		{
			if (!(node == null))
				ReadFromXmlNode(node, flags);
		}

		/// <summary>
		/// Returns null when the subclass writes no children. Callers must check for null before
		/// appending the result.
		/// </summary>
		public XmlElement WriteProperties(XmlDocument doc, TemplateFlags flags, string nodeName)
		{
			XmlElement node = doc.CreateElement(nodeName);
			WriteToXmlNode(doc, flags, node);

			// if no child nodes have been created we need to 
			// free the node bcause we do not want to include it
			if (!node.HasChildNodes)
			{
				node = null;
			}
			return node;
		}

		protected virtual void ReadFromXmlNode(XmlNode node, TemplateFlags flags)
		{
		}

		/// <summary>
		/// Subclasses add child nodes to the element here. Adding none makes WriteProperties return
		/// null.
		/// </summary>
		protected virtual void WriteToXmlNode(XmlDocument doc, TemplateFlags flags, XmlElement element)
		{
		}

		#endregion "Public / protected methods"

		#region "Serialization to a template: ISerializeToTemplate"

		/// <summary>
		///   Serialize a complex type to a template
		/// </summary>
		/// <param name="writer" type="XmlTextWriter">
		///   <para>
		///  The element into which the data will be written.
		///   </para>
		/// </param>
		/// <param name="flags" type="TemplateFlags">
		///   <para>
		///  Flags that describe what will be 
		///  written to the template. <seealso cref="IxsaVex.TemplateFlags"/>
		///   </para>
		/// </param>
		/// <param name="elementName" type="string">
		///  The name of the element that wraps the serialized data.
		/// </param>
		public void SerializeToTemplate(XmlTextWriter writer, TemplateFlags flags, string elementName)
		{

			// The subclass must write only content between the start and end elements so that
			// reading back with the same elementName works.
			writer.WriteStartElement(elementName);
			SerializeToElement(writer, flags);
			writer.WriteEndElement();
		}

		/// <summary>
		///   Deserialize a complex type from a template
		/// </summary>
		/// <param name="reader" type="XmlTextReader">
		///   <para>
		///  The reader from which the data will be read.
		///   </para>
		/// </param>
		/// <param name="flags" type="TemplateFlags">
		///   <para>
		///  Flags that describe what will be 
		///  read from  the template.   <seealso cref="IxsaVex.TemplateFlags"/>
		///   </para>
		/// </param>
		/// <param name="elementName" type="string">
		///  The name of the element that wraps the serialized data.
		/// </param>
		public void SerializeFromTemplate(XmlTextReader reader, TemplateFlags flags, string elementName)
		{

			// Reading is strict and in order. The element name and the subclass's read order must
			// match what was written, or the reader throws.
			reader.ReadStartElement(elementName);
			SerializeFromElement(reader, flags);
			reader.ReadEndElement();
		}

		protected virtual void SerializeToElement(XmlTextWriter writer, TemplateFlags flags)
		{
		}

		protected virtual void SerializeFromElement(XmlTextReader reader, TemplateFlags flags)
		{
		}

		/// <summary>
		/// Writes family, size, style and unit in this order, which SerializeFontFromTemplate
		/// expects. Size is written with the current culture's number format.
		/// </summary>
		public void SerializeFontToTemplate(XmlTextWriter writer, TemplateFlags flags, Font font)
		{
			try
			{
				writer.WriteStartElement("font");
				writer.WriteElementString("fontFamilyName", font.FontFamily.Name);
				writer.WriteElementString("size", font.Size.ToString());
				writer.WriteElementString("style", font.Style.ToString());
				writer.WriteElementString("unit", font.Unit.ToString());
				writer.WriteEndElement();
			}
			catch (Exception exc)
			{
			}
		}

		/// <summary>
		/// Expects exactly the element order written by SerializeFontToTemplate. On any failure it
		/// returns Arial 10, and the reader may then be left partway through the font element.
		/// </summary>
		public Font SerializeFontFromTemplate(XmlTextReader reader, TemplateFlags flags)
		{
			try
			{
				reader.ReadStartElement("font");
				string family = reader.ReadElementString("fontFamilyName");
				// Parsed with the current culture, matching how the size was written.
				float size = Convert.ToSingle(reader.ReadElementString("size"));
				// Enum names are parsed ignoring case. A combined style such as "Bold, Italic"
				// parses because FontStyle is a flags enum.
				FontStyle style = (FontStyle)Enum.Parse(typeof(FontStyle), reader.ReadElementString("style"), true);
				GraphicsUnit unit = (GraphicsUnit)Enum.Parse(typeof(GraphicsUnit), reader.ReadElementString("unit"), true);
				reader.ReadEndElement();
				Font font = new Font(family, size, style, unit);
				return font;
			}
			catch (Exception exc)
			{
			}
			return new Font("arial", 10);

		}

		#endregion "Serialization to a template: ISerializeToTemplate"

		#region "Protected application specific members"
		//*********************************************************************
		//    performs serialization of a font
		//*********************************************************************

		public XmlElement WriteFontProperties(XmlDocument doc, TemplateFlags flags, string nodeName, Font font)
		{
			XmlElement node = doc.CreateElement(nodeName);
			try
			{

				XmlHelper.WriteElementString(doc, node, "fontFamilyName", font.FontFamily.Name);
				XmlHelper.WriteElementString(doc, node, "size", font.Size.ToString());
				XmlHelper.WriteElementString(doc, node, "style", font.Style.ToString());
				XmlHelper.WriteElementString(doc, node, "unit", font.Unit.ToString());
			}
			catch (Exception exc)
			{
			} 
			return node;


		}

		//*********************************************************************
		//    performs deserialization of a font
		//*********************************************************************
		public Font ReadFontProperties(XmlNode node, TemplateFlags flags)
		{
			try
			{
				string family = "arial";
				if (XmlHelper.DoesElementExist(node, "fontFamilyName"))
				{
					family = XmlHelper.ReadElementString(node, "fontFamilyName");
				}
				float size = 10f;
				if (XmlHelper.DoesElementExist(node, "size"))
				{
					size = XmlHelper.ReadElementSingle(node, "size");
				}
				FontStyle style = FontStyle.Regular;
				if (XmlHelper.DoesElementExist(node, "style"))
				{
					style = (FontStyle)Enum.Parse(typeof(FontStyle), XmlHelper.ReadElementString(node, "style"), true);
				}
				GraphicsUnit unit = GraphicsUnit.Point;
				if (XmlHelper.DoesElementExist(node, "unit"))
				{
					unit = (GraphicsUnit)Enum.Parse(typeof(GraphicsUnit), XmlHelper.ReadElementString(node, "unit"), true);
				}
				Font font = new Font(family, size, style, unit);
				return font;
			}
			catch (Exception exc)
			{
			}
			return new Font("arial", 10);
		}

		/// <summary>
		///   Fire this event if you only need to invalidate a limited
		///   part of the chart for an update
		/// </summary>
		/// <param name="rect"></param>
		public void FireChangedEvent(Rectangle rect)
		{
			PropertyEventArgs args = new PropertyEventArgs();
			args.InvalidateChart = false;
			args.Invalidate = true;
			args.InvalidateRect = rect;
			args.RecalcLayout = false;

			FirePropertyChangedEvent(args);
		}

		/// <summary>
		/// Same as the overload above, but with an empty rectangle.
		/// </summary>
		public void FireChangedEvent()
		{
			PropertyEventArgs args = new PropertyEventArgs();
			args.InvalidateChart = false;
			args.Invalidate = true;
			args.InvalidateRect = new Rectangle(0, 0, 0, 0);
			args.RecalcLayout = false;

			FirePropertyChangedEvent(args);
		}

		/// <summary>
		/// Asks for the whole chart to be redrawn without recalculating the layout.
		/// </summary>
		protected void FireRedrawChartEvent()
		{
			PropertyEventArgs args = new PropertyEventArgs();
			args.InvalidateChart = true;
			args.Invalidate = false;
			args.InvalidateRect = new Rectangle(0, 0, 0, 0);
			args.RecalcLayout = false;

			FirePropertyChangedEvent(args);
		}

		/// <summary>
		/// Like FireRedrawChartEvent, but it also sets alwaysForceInvalidate.
		/// </summary>
		protected void FireRedrawChartEventForceInvalidate()
		{
			PropertyEventArgs args = new PropertyEventArgs();
			args.alwaysForceInvalidate = true;
			args.InvalidateChart = true;
			args.Invalidate = false;
			args.InvalidateRect = new Rectangle(0, 0, 0, 0);
			args.RecalcLayout = false;

			FirePropertyChangedEvent(args);
		}

		/// <summary>
		/// Asks for the layout to be recalculated as well as invalidated. Use this when a change
		/// affects the size or position of chart parts.
		/// </summary>
		protected void FireRecalcLayoutEvent()
		{
			PropertyEventArgs args = new PropertyEventArgs();
			args.InvalidateChart = false;
			args.Invalidate = true;
			args.InvalidateRect = new Rectangle(0, 0, 0, 0);
			args.RecalcLayout = true;

			FirePropertyChangedEvent(args);
		}

		#region "Event firing"
		/// <summary>
		///   Fire the property changed event
		/// </summary>
		/// <param name="eventArgs" type="PropertyEventArgs">
		///    description: The event properties
		/// </param>
		protected void FirePropertyChangedEvent(PropertyEventArgs eventArgs)
		{
			// With no subscribers, the event is dropped without an error.
			if (PropertyChangedEvent != null)
			{
				PropertyChangedEvent(this, eventArgs);
			}
		}

		/// <summary>
		///   Fires the designtime event
		/// </summary>
		/// <remarks>
		///   <para>
		///   This event causes the designer to be updated such that the user sees
		///   the change take place at designtime.
		///   </para>
		/// </remarks>
		protected virtual void FireDesignTimeEvent(PropertyDescriptor pd, object oldValue, object newValue)
		{
			// The event arguments are built only when someone is listening.
			if (DesignTimeEvent != null)
			{
				DesignTimeEventArgs args = new DesignTimeEventArgs(pd, oldValue, newValue);
				DesignTimeEvent(this, args);
			}
		}

		#endregion

		// Define an Event based on the Delegates below
		[Browsable(false)]
        public event PropertyChangedEventHandler PropertyChangedEvent;
		[Browsable(false)]
        public event DesignTimeEventHandler DesignTimeEvent;
		#endregion
		#region "Event Declerations"
		public delegate void PropertyChangedEventHandler(object sender, PropertyEventArgs e);
		// Defines a user delegate with two arguments
        public delegate void DesignTimeEventHandler(object sender, DesignTimeEventArgs e);
		#endregion

	}

}

/*
 * Stores chart layout boxes as a list and moves them to and from XML. LayoutData holds Layout
 * items, each a width, height, x and y as floats. WriteProperties emits one "layoutItem" child per
 * item under the named element, and ReadProperties turns each "layoutItem" child back into a new
 * Layout, so the two element names must stay in step. Any exception is swallowed, keeping whatever
 * was written or read up to that point.
 */
using System;
using System.Collections;
using System.Drawing.Design;
using System.Xml;
using System.Web.UI.Design;
using System.Windows.Forms.Design;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Xml.Schema;

namespace SolvoTro.IxsaVex.Charting
{
	internal partial class LayoutData : ArrayList
	{
		public LayoutData()
		{
		}

		public XmlElement WriteProperties(XmlDocument doc, string nodeName)
		{
			System.Xml.XmlElement layoutData = (XmlElement)doc.CreateElement(nodeName);

			try
			{
				// If an item is not a Layout or a write throws, the loop stops and the element
				// keeps only the children appended so far.
				foreach (Layout layout in this)
				{
					layoutData.AppendChild(layout.WriteProperties(doc, "layoutItem"));
				}
			}
			catch (Exception)
			{
			}


			return layoutData;
		}

		public void ReadProperties(XmlNode node)
		{ 
			if (node != null)
			{
				try
				{
					XmlNodeList nodeList = node.SelectNodes("layoutItem");
					// Items are appended to what the list already holds; nothing is cleared first,
					// so reading the same node twice doubles the entries.
					for (int x = 0; x < nodeList.Count; x++)
					{
						Layout layout = new Layout();
						layout.ReadProperties(nodeList[x]);
						this.Add(layout);
					}

					
				}
				catch (Exception)
				{
				}

			}
			
		}
	}

	internal class Layout
	{
		#region Data elements

		/// <summary>
		/// Marks a size or coordinate that has not been set; every field starts at this value.
		/// </summary>
		internal const float INVALID_LAYOUT_LOCATION = -100f;
		
		internal float propWidth = INVALID_LAYOUT_LOCATION;
		
		internal float propHeight = INVALID_LAYOUT_LOCATION;

		internal float propX = INVALID_LAYOUT_LOCATION;

		internal float propY = INVALID_LAYOUT_LOCATION;

		#endregion

		#region Properties
		public float Width
		{
			get  {  return this.propWidth; }
			set {  this.propWidth = value; }
		}

		public float Height
		{
			get  {  return this.propHeight; }
			set {  this.propHeight = value; }
		}

		public float X
		{
			get {  return this.propX; }
			set  {  this.propX = value; }
		}

		public float Y
		{
			get {  return this.propY; }
			set  {  this.propY = value; }
		}

		#endregion

		#region Xml Serialization
		public XmlElement WriteProperties(XmlDocument doc, string nodeName)
		{
			System.Xml.XmlElement layout = (XmlElement)doc.CreateElement(nodeName);

			try
			{

				XmlHelper.WriteElementString(doc, layout, "width", this.Width.ToString());
				XmlHelper.WriteElementString(doc, layout, "height", this.Height.ToString());
				XmlHelper.WriteElementString(doc, layout, "x", this.X.ToString());
				XmlHelper.WriteElementString(doc, layout, "y", this.Y.ToString());
			}
			catch (Exception)
			{
			}


			return layout;
		}

		public void ReadProperties(XmlNode node)
		{ 
			if (node != null)
			{
				try
				{

					// Each value is overwritten only when its element exists, so a node without
					// "y" leaves Y at -100.
					if (XmlHelper.DoesElementExist(node, "width"))
					{
						this.Width = XmlHelper.ReadElementSingle(node, "width");
					}
					if (XmlHelper.DoesElementExist(node, "height"))
					{
						this.Height = XmlHelper.ReadElementSingle(node, "height");
					}
					if (XmlHelper.DoesElementExist(node, "x"))
					{
						this.X = XmlHelper.ReadElementSingle(node, "x");
					}
					if (XmlHelper.DoesElementExist(node, "y"))
					{
						this.Y = XmlHelper.ReadElementSingle(node, "y");
					}
				}
				catch (Exception)
				{
				}

			}
			
		}
		#endregion
	}
}

using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel.Design;
using System.Drawing;
using System.Xml;
using System.Web.UI;
using SolvoTro.IxsaVex.Charting;

namespace SolvoTro.IxsaVex.Widgets
{
    /// <summary>
    /// List of Bulb objects
    /// </summary>
    [CLSCompliant(true)]
    public class BulbList : ArrayList
    {
        internal StopLight stopLight = null;

        /// <summary>
        /// BulbList default constructor
        /// </summary>
        public BulbList() : base()
        {
        }

        /// <summary>
        /// BulbList constructor
        /// </summary>
        /// <param name="c">Collection of Bulb objects</param>
        public BulbList(System.Collections.ICollection c) : base(c)
        {
            
        }

        internal void SetDeviceBackPointer(StopLight device)
        {
            this.stopLight = device;
        }

        /// <summary>
        /// Overridden Add
        /// </summary>
        /// <param name="value">Bulb object to Add</param>
        /// <returns>Index where added</returns>
        public override int Add(object value)
        {           
            if (stopLight != null)
            {
                ((Bulb)value).PropertyChangedEvent += new PropertyObject.PropertyChangedEventHandler(stopLight.PropertyChangedHandlerProxy);
                ((Bulb)value).StopLight = this.stopLight;
            }

            return base.Add(value);
        }

        /// <summary>
        /// Overridden Remove
        /// </summary>
        /// <param name="value">Bulb object to Remove</param>
        /// <remarks>
        /// This method also removes the need for a separate 
        /// RemoveBulbName method since the Remove method uses the IndexOf method
        /// to determine the index of the specified object.
        /// </remarks>
        public override void Remove(object value)
        {
            if (value == null)
            {
                return;
            }

            if (stopLight != null)
            {
                ((Bulb)value).PropertyChangedEvent -= new PropertyObject.PropertyChangedEventHandler(stopLight.PropertyChangedHandlerProxy);
            }

            base.Remove(value);
        }

        /// <summary>
        /// Sets the Bulb at the specified index, or adds it if the index is out of range
        /// </summary>
        /// <param name="index">Index value</param>
        /// <param name="bulb">Bulb object</param>
        /// <returns>Index where set or added</returns>
        public int SetBulbAt(int index, Bulb bulb)
        {
            int idx = index;
            Bulb oldBulb = GetBulb(index);
            if (oldBulb != null)
            {
                base[index] = bulb;
                if (stopLight != null)
                {
                    oldBulb.PropertyChangedEvent -= new PropertyObject.PropertyChangedEventHandler(stopLight.PropertyChangedHandlerProxy);
                    bulb.PropertyChangedEvent += new PropertyObject.PropertyChangedEventHandler(stopLight.PropertyChangedHandlerProxy);
                    bulb.StopLight = this.stopLight;
                }
            }
            else
            {
                idx = this.Add(bulb);
            }

            return idx;
        }

        /// <summary>
        /// Returns the Bulb at the specified index
        /// </summary>
        /// <param name="index">Index value</param>
        /// <returns>Bulb object</returns>
        public Bulb GetBulb(int index)
        {
            if (index >= 0 && index < this.Count)
            {
                return (Bulb)base[index];
            }
            return null;
        }

        /// <summary>
        /// Returns named Bulb
        /// </summary>
        /// <param name="name">Name of Bulb object</param>
        /// <returns>Bulb object</returns>
        public Bulb GetBulb(string name)
        {
            Bulb rtnBulb = null;

            // Returns the first bulb whose name matches exactly, ordinal and case-sensitive, or
            // null. Duplicate names after the first cannot be reached by name.
            foreach (Bulb bulb in this)
            {
                if (bulb.BulbName == name)
                {
                    rtnBulb = bulb;
                    break;
                }
            }

            return rtnBulb;
        }

        /// <summary>
        /// Removes the Bulb at the specified index
        /// </summary>
        /// <param name="index">Index value</param>
        public void RemoveBulb(int index)
        {
            Bulb bulb = GetBulb(index);
            if (bulb != null)
            {
                if (stopLight != null)
                {
                    bulb.PropertyChangedEvent -= new PropertyObject.PropertyChangedEventHandler(stopLight.PropertyChangedHandlerProxy);
                }
                this.RemoveAt(index);
            }
        }


        /// <summary>
        /// Writes the properties to an XML node
        /// </summary>
        /// <param name="doc">XML document</param>
        /// <param name="flags">Template flags</param>
        /// <param name="nodeName">Text for node name</param>
        public XmlElement WriteProperties(XmlDocument doc, TemplateFlags flags, string nodeName)
        {
            XmlElement rtn = doc.CreateElement(nodeName);

            try
            {
                foreach (Bulb bulb in this)
                {
                    XmlNode writeTo = bulb.WriteProperties(doc, flags, "bulb");
                    if (writeTo != null)
                    {
                        rtn.AppendChild(writeTo);
                    }
                }
            }
            catch (Exception)
            {
                // carry on
            }

            // An empty list returns null rather than an empty element, so callers can skip writing
            // the node. This also happens when every bulb returned null.
            if (!rtn.HasChildNodes)
            {
                rtn = null;
            }

            return rtn;
        }



        /// <summary>
        /// Reads properties from an XML node
        /// </summary>
        /// <param name="node">XML node</param>
        /// <param name="flags">Template flags</param>
        public void ReadProperties(XmlNode node, TemplateFlags flags)
        {
            try
            {
                // Only direct "bulb" children are read. Each one is appended to the existing
                // contents, so reading twice duplicates bulbs. A failing bulb ends the loop,
                // keeping the bulbs already added.
                XmlNodeList nodeList = node.SelectNodes("bulb");
                if (nodeList.Count == 0)
                {
                    return;
                }

                for (int i = 0; i < nodeList.Count; i++)
                {
                    Bulb bulb = new Bulb();
                    bulb.ReadProperties(nodeList[i], flags);
                    this.Add(bulb);
                }
            }
            catch (Exception)
            {
                // carry on
            }
        }


        /// <summary>
        /// Writes the image map entries for the Bulbs
        /// </summary>
        /// <param name="output">HTML writer</param>
        /// <param name="deviceOffset">Point offset of the device</param>
        public void WriteImageMapInfo(HtmlTextWriter output, Point deviceOffset)
        {
            try
            {
                // Write bulb with last Bulb first in case there are overlaps
                for (int i = this.Count - 1; i >= 0; i--)
                {
                    Bulb bulb = GetBulb(i);
                    if (bulb.IsVisible)
                    {
                        bulb.WriteImageMapInfo(output, deviceOffset);
                    }
                }
            }
            catch (Exception)
            {
                // carry on
            }
        }

    }

    /// <summary>
    /// Editor for the BulbList collections
    /// </summary>
    public class BulbListEditor : CollectionEditor
    {
        /// <summary>
        /// CollectionEditor constructor
        /// </summary>
        /// <param name="pType">Type to copy from</param>
        public BulbListEditor(Type pType) : base(pType)
        {
        }

        /// <summary>
        /// Returns the type of the collection items
        /// </summary>
        /// <returns>Bulb type</returns>
        protected override Type CreateCollectionItemType()
        {
            return typeof(Bulb);
        }

        /// <summary>
        /// Method to create a Bulb instance
        /// </summary>
        /// <param name="itemType">Bulb type</param>
        /// <returns>Bulb instance</returns>
        protected override object CreateInstance(Type itemType)
        {
            if (itemType == typeof(Bulb))
            {
                return new Bulb();
            }
            return null;
        }

        /// <summary>
        /// Collection editor bool
        /// </summary>
        /// <param name="value">Resource object</param>
        /// <returns>Bool</returns>
        protected override bool CanRemoveInstance(object value)
        {
            return true;
        }

        /// <summary>
        /// Selects CanSelectMultipleInstances bool housekeeping
        /// </summary>
        /// <returns>Bool</returns>
        protected override bool CanSelectMultipleInstances()
        {
            return false;
        }

        /// <summary>
        /// Replaces the list contents with the edited items
        /// </summary>
        protected override object SetItems(object editValue, object[] value)
        {
            BulbList buList = (BulbList)editValue;

            // Remove the bulbs from the list.
            buList.RemoveRange(0, buList.Count);
            
            // Add the edited bulbs to the list.
            int i;
            Bulb objBu;
            for (i = 0; i < value.Length; i++)
            {
                objBu = (Bulb)value[i];
                buList.Add(objBu);
            }

            // Fire a change event.
            PropertyEventArgs pea = new PropertyEventArgs();
            // Notifies the device once for the whole edit. This requires the list to have been
            // given a StopLight through SetDeviceBackPointer.
            buList.stopLight.PropertyChangedHandlerProxy(null, pea);
            this.Context.OnComponentChanged();

            // Return an edit value.
            return editValue;
        }
        /// <summary>
        /// Returns the list contents as an array
        /// </summary>
        protected override Object[] GetItems(Object editValue)
        {
            // Return an object array with the array list entries.           
            return ((ArrayList)editValue).ToArray();
        }

    }

}

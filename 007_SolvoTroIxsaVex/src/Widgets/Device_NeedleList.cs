/*
 * Holds the needles of a linear scale device and keeps each one wired to that device. After
 * SetDeviceBackPointer gives the list its device, Add, SetNeedleAt, Remove and RemoveNeedle
 * subscribe or unsubscribe the device's change handler and set each added needle's scale. Needles
 * added before that call are stored without any wiring. The list also reads and writes its needles
 * as "needle" XML elements and writes their image-map areas. NeedleListEditor is the designer's
 * collection editor: it replaces the list's contents with the edited items, then notifies the
 * device and the designer.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Drawing;
using System.Drawing.Design;
using System.Windows.Forms;
using System.Xml;
using System.Web.UI;
using SolvoTro.IxsaVex.Charting;

namespace SolvoTro.IxsaVex.Widgets
{
	#region class NeedleList
	[CLSCompliant(true)]
	public class NeedleList : ArrayList
	{
		public NeedleList() : base()
		{
		}
		
		public NeedleList(ICollection c) : base(c)
		{
		}

		/// <summary>
		/// Owning device; while it is null, the list stores needles without hooking their change
		/// events or setting their scale.
		/// </summary>
		internal LinearScaleDevice linearScaleDevice = null;
		internal void SetDeviceBackPointer(LinearScaleDevice device)
		{
			linearScaleDevice = device;
		}

		/// <summary>
		/// Subscribes the device to the needle's changes and gives the needle its scale before
		/// storing it; the return value is the new index.
		/// </summary>
		public override int Add(object value)
		{
			if(linearScaleDevice != null)
			{
				((LinearNeedle)value).PropertyChangedEvent += new PropertyObject.PropertyChangedEventHandler(linearScaleDevice.PropertyChangedHandlerProxy);
				((LinearNeedle)value).LinearScaleDevice = linearScaleDevice;
			}
			return base.Add (value);
		}


		/// <summary>
		/// Null is ignored. Removal builds a new delegate over the same handler and target, which
		/// delegate equality matches, so the earlier subscription is the one removed.
		/// </summary>
		public override void Remove(object value)
		{
			if(value == null)
				return;

			if(linearScaleDevice != null)
			{
				((LinearNeedle)value).PropertyChangedEvent -= new PropertyObject.PropertyChangedEventHandler(linearScaleDevice.PropertyChangedHandlerProxy);
			}
			base.Remove (value);
		}

		/// <summary>
		/// Sets a needle at an index.
		/// </summary>
		/// <param name="index">The index of the needle to set, -1 indicates the end.</param>
		/// <param name="needle">The needle.</param>
		/// <returns>Returns the index of the needle set.</returns>
		public int SetNeedleAt(int index, LinearNeedle needle)
		{
			// An index that already holds a needle is overwritten in place, and the event hookup
			// moves from the old needle to the new one. Any other index, including -1 or one past
			// the end, appends instead. Example: with three needles, index 1 returns 1 and index 7
			// returns 3.
			int result = index;
			
			// remove any previous		
			LinearNeedle prevNeedle = GetNeedle(index);
			if(prevNeedle != null)
			{
				// overwrite
				base[index] = needle;
				
				if(linearScaleDevice != null)
				{
					prevNeedle.PropertyChangedEvent -= new PropertyObject.PropertyChangedEventHandler(linearScaleDevice.PropertyChangedHandlerProxy);	
					needle.PropertyChangedEvent += new PropertyObject.PropertyChangedEventHandler(linearScaleDevice.PropertyChangedHandlerProxy);
					needle.LinearScaleDevice = linearScaleDevice;
				}
			}
			else
				result = Add(needle);

			return result;
		}

		public LinearNeedle GetNeedle(int index)
		{
			if(index >= 0 && index < this.Count)
				return (LinearNeedle)base[index];
			else
				return null;
		}

		/// <summary>
		/// Returns the first needle whose name matches exactly, or null when none does.
		/// </summary>
		public LinearNeedle GetNeedle(string name)
		{
			LinearNeedle needle = null;

			// find the right needle
			foreach(LinearNeedle aNeedle in this)
			{
				if(aNeedle.NeedleName == name)
				{
					needle = aNeedle;
					break;
				}
			}
			return needle;
		}

		/// <summary>
		/// An index out of range is ignored.
		/// </summary>
		public void RemoveNeedle(int index)
		{
			LinearNeedle needle = GetNeedle(index);
			if(needle != null)
			{
				if(linearScaleDevice != null)
					needle.PropertyChangedEvent -= new PropertyObject.PropertyChangedEventHandler(linearScaleDevice.PropertyChangedHandlerProxy);	
				RemoveAt(index);
			}
		}

		/// <summary>
		/// Returns null instead of an empty element when no needle produced XML, so callers can
		/// skip appending it.
		/// </summary>
		public XmlElement WriteProperties(XmlDocument doc, TemplateFlags flags, string nodeName)
		{
			XmlElement element = doc.CreateElement(nodeName);
			try
			{
				XmlNode needleNode;
				foreach(LinearNeedle needle in this)
				{
					needleNode = needle.WriteProperties(doc, flags, "needle");
					if(needleNode != null)
						element.AppendChild(needleNode);
				}
			}
			catch(Exception)
			{
			}
			if(!element.HasChildNodes)
				element = null;
			return element;
		}

		/// <summary>
		/// Each "needle" child becomes a new needle added through Add, so it is wired when a device
		/// is set. Existing needles are kept, so reading appends to the list.
		/// </summary>
		public void ReadProperties(XmlNode node, TemplateFlags flags)
		{
			try
			{
				XmlNodeList nList = node.SelectNodes("needle");
				if(nList.Count == 0)
					return;

				for(int index=0; index<nList.Count; index++)
				{
					LinearNeedle needle = new LinearNeedle();
					needle.ReadProperties(nList[index], flags);
					Add(needle);
				}
			}
			catch(Exception)
			{
			}
		}

		public void WriteImageMapInfo(HtmlTextWriter output, Point deviceOffset)
		{
			try
			{
				// Runs from the last needle to the first, so later needles come first in the map,
				// and a browser matches the first area that contains the point. Hidden needles are
				// skipped.
				for(int index=Count-1; index>=0; index--)
				{
					NeedleBase needle = (NeedleBase)GetNeedle(index);
					if(needle.IsVisible)
					{
						needle.WriteImageMapInfo(output, deviceOffset);
					}
				}
			}
			catch(Exception)
			{
			}
		}

	}
	#endregion

	#region class NeedleListEditor
	public class NeedleListEditor : System.ComponentModel.Design.CollectionEditor
	{
		public NeedleListEditor(System.Type pType) : base(pType)
		{
		}

		protected override Type CreateCollectionItemType()
		{
			return typeof(LinearNeedle);
		}

		/// <summary>
		/// Any other item type yields null.
		/// </summary>
		protected override object CreateInstance(Type itemType)
		{
			if(itemType == typeof(LinearNeedle))
			{
				return new LinearNeedle();
			}
			return null;	
		}

		protected override bool CanRemoveInstance(object value)
		{
			// It is always OK to remove an item
			return true;
		}

		protected override bool CanSelectMultipleInstances()
		{
			return false;
		}

		/// <summary>
		/// Empties the list, then re-adds every edited item through Add so each one is wired to the
		/// device again. It then calls the device's handler directly, with no sender, and tells the
		/// designer that the component changed.
		/// </summary>
		protected override object SetItems(object editValue, object[] value)
		{
			NeedleList needleList = (NeedleList) editValue;
			needleList.RemoveRange(0, needleList.Count);
			
			for (int i=0; i<value.Length; i++)
			{
				LinearNeedle needle = (LinearNeedle) value[i];
				needleList.Add(needle);
			}

			PropertyEventArgs e = new PropertyEventArgs();
			needleList.linearScaleDevice.PropertyChangedHandlerProxy(null, e);

			base.Context.OnComponentChanged();

			return editValue;
		}
		protected override object[] GetItems(object editValue)
		{
			return ((ArrayList)editValue).ToArray();
		}
	}
	#endregion
}

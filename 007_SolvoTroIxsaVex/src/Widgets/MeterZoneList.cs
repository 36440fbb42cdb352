using System;
using System.Collections;
using System.Xml;
using System.Web.UI;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Windows.Forms.Design;

namespace SolvoTro.IxsaVex.Widgets
{
	/// <summary>
	/// MeterZoneList holds a collection of MeterZone objects 
	/// that are available for use by a Meter
	/// </summary>
	[System.CLSCompliant(true)]
	public class MeterZoneList : ArrayList
	{
		// List consumer
		internal Meter meter = null;

		/// <summary>
		/// Base constructor for MeterZoneList class
		/// </summary>
		public MeterZoneList() : base () {}
		/// <summary>
		/// Copy constructor
		/// </summary>
		/// <param name="c">MeterZoneList to copy from</param>
		public MeterZoneList(ICollection c) : base(c) {}

		/// <summary>
		/// Sets the list's consumer
		/// </summary>
		/// <param name="m">List consumer</param>
		internal void SetMeterZoneListConsumer(Meter m)
		{
			// Zones already in the list keep whatever handlers they had; only later calls to Add,
			// Remove, SetMeterZoneAt and RemoveMeterZone use the new consumer.
			meter = m;
		}

		/// <summary>
		/// Adds a MeterZone and registers event handlers for property changed events
		/// </summary>
		/// <param name="value">MeterZone to add</param>
		/// <returns>The position of the inserted MeterZone</returns>
		public override int Add(object value)
		{
			// Register to be an event handler for the MeterZone property changed event
			if (meter != null)
				((MeterZone)value).PropertyChangedEvent += new Charting.PropertyObject.PropertyChangedEventHandler(meter.PropertyChangedHandlerProxy);
			// The cast above throws for anything that is not a MeterZone, but only when a consumer
			// is set; with no consumer, any object is accepted.
			return base.Add(value);
		}

		/// <summary>
		/// Removes a MeterZone from the list 
		/// </summary>
		/// <param name="value">MeterZone to remove</param>
		public override void Remove(object value)
		{
			// A null value is ignored so the cast below cannot fail on null.
			if (value == null)
				return;
			// Unregister the MeterZone property changed event handler
			if (meter != null)
				((MeterZone)value).PropertyChangedEvent -= new Charting.PropertyObject.PropertyChangedEventHandler(meter.PropertyChangedHandlerProxy);
			// ArrayList.Remove removes only the first matching entry, so a zone added twice stays
			// in the list once.
			base.Remove(value);
		}

		/// <summary>
		/// Sets or adds a MeterZone
		/// </summary>
		/// <param name="index">Index of MeterZone</param>
		/// <param name="meterZone">MeterZone object to set at index</param>
		/// <returns>Index of MeterZone</returns>
		public int SetMeterZoneAt(int index, MeterZone meterZone)
		{
			// For an index outside the list the zone is appended, so the returned position can
			// differ from the index that was passed in.
			int insertedIndex = index;

			// Get a reference to a MeterZone object at the specified position
			MeterZone oldMeterZone = GetMeterZone(index);

			// Replacing in place moves the meter's handler from the old zone to the new one so
			// that the old zone no longer triggers redraws. This branch uses meter directly, so a
			// consumer must already be set.
			if (oldMeterZone != null)
			{
				// Remove the property changed event handler
				oldMeterZone.PropertyChangedEvent -= new Charting.PropertyObject.PropertyChangedEventHandler(meter.PropertyChangedHandlerProxy);
				
				// Overwrite a MeterZone in place (update)
				this[index] = meterZone;
				
				// Add the property changed event handler
				meterZone.PropertyChangedEvent += new Charting.PropertyObject.PropertyChangedEventHandler(meter.PropertyChangedHandlerProxy);
			}
			else
			{
				// Add only subscribes the meter when a consumer is set.
				insertedIndex = this.Add(meterZone);
			}
			return insertedIndex;
		}

		/// <summary>
		/// Get MeterZone at a specified index
		/// </summary>
		/// <param name="index">Index of MeterZone object</param>
		/// <returns>MeterZone at index</returns>
		public MeterZone GetMeterZone(int index)
		{
			// An out-of-range index gives null instead of throwing, and callers use that to choose
			// between updating and appending.
			if (index < 0 || index >= this.Count)
				return null;
			return (MeterZone) this[index];
		}

		/// <summary>
		/// Returns a MeterZone by name.
		/// </summary>
		/// <param name="name">Name of meterZone to find in the list.</param>
		/// <returns>MeterZone</returns>
		public MeterZone GetMeterZone(string name)
		{
			MeterZone meterZone = null;
			// Only the first zone with a matching name is returned, so duplicate names shadow
			// later zones. This loop throws if the list holds anything that is not a MeterZone.
			foreach (MeterZone mz in this)
			{
				if (mz.Name == name)
				{
					meterZone = mz;
					break;
				}
			}
			return meterZone;
		}

		/// <summary>
		/// Remove a MeterZone at a position
		/// </summary>
		/// <param name="index">Index of MeterZone object to remove</param>
		public void RemoveMeterZone(int index)
		{
			MeterZone meterZone = this.GetMeterZone(index);
			if (meterZone != null)
			{
				// Unsubscribing before removal stops the meter from receiving events from a zone
				// it no longer shows.
				meterZone.PropertyChangedEvent -= new Charting.PropertyObject.PropertyChangedEventHandler(meter.PropertyChangedHandlerProxy);
				this.RemoveAt(index);
			}
		}

		/// <summary>
		/// Returns an Xml node that contains XML entities
		/// for current property values.
		/// </summary>
		public XmlElement WriteProperties(XmlDocument doc, Charting.TemplateFlags flags, string nodeName)
		{
			XmlElement curNode = doc.CreateElement(nodeName);
			try
			{
				// Enumerate through zones and store each
				foreach (MeterZone m in this)
				{
					XmlNode propsNode;
					propsNode = m.WriteProperties(doc, flags, "meterZone");
					if (propsNode != null)
						curNode.AppendChild(propsNode);
				}
			}
			catch (Exception)
			{
			}

			// An empty list writes no element at all, so a template round trip leaves an empty
			// list unchanged.
			if (!curNode.HasChildNodes)
				curNode = null;
			return curNode;
		}

		/// <summary>
		/// Initializes properties of the object based on data stored in the Xml element.
		/// </summary>
		public void ReadProperties(XmlNode node, Charting.TemplateFlags flags)
		{
			try
			{
				// Only direct child elements named meterZone are read; other children are ignored.
				XmlNodeList nodes = node.SelectNodes("meterZone");
				if (nodes.Count == 0)
					return;
				for (int i=0; i<nodes.Count; i++)
				{
					MeterZone m = new MeterZone();
					m.ReadProperties(nodes[i], flags);
					// Zones are appended to the existing contents rather than replacing them, so
					// reading twice duplicates the zones.
					this.Add(m);
				}
			}
			catch (Exception)
			{
			}
		}

		/// <summary>
		/// Writes image map information for the visible zones in the list.
		/// </summary>
		/// <param name="output">output HTML stream</param>
		public void WriteImageMapInfo(HtmlTextWriter output)
		{
			try
			{
				// Enumerate through zones
				foreach (MeterZone m in this)
				{
					// Hidden zones produce no image map entry, so they cannot be clicked or show
					// tooltips.
					if (m.IsVisible == false)
						continue;
					// meter must be set here, since its location offsets each zone's map area.
					m.WriteImageMapInfo(output, meter.Location);
				}
			}
			catch (Exception)
			{
			}
		}
	}

	/// <summary>
	/// MeterZoneListEditor provides an editor for a MeterZoneList collection. It displays the collection
	/// of zones to a developer and allows additions and deletions of MeterZone objects from the collection
	/// child properties.
	/// </summary>
	public class MeterZoneListEditor : System.ComponentModel.Design.CollectionEditor
	{
		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="pType">Type</param>
		public MeterZoneListEditor(Type pType) : base(pType) {}

		/// <summary>
		/// Returns the type of items in the MeterZoneList.
		/// </summary>
		protected override System.Type CreateCollectionItemType()
		{
			return typeof(MeterZone);
		}

		/// <summary>
		/// Creates an instance of a meter zone of the specified type.
		/// </summary>
		/// <param name="itemType">Type of MeterZone to create instance of.</param>
		/// <returns>object</returns>
		protected override object CreateInstance(Type itemType)
		{
			if (itemType == typeof(MeterZone))
			{
				// Any other type gives null, which keeps this editor restricted to plain MeterZone
				// items.
				return new MeterZone();
			}
			return null;
		}

		/// <summary>
		/// Implements CanRemoveInstance.
		/// </summary>
		/// <param name="value">MeterZone</param>
		/// <returns>true (because executing this method implies that the developer really wants to remove the value from the collection).</returns>
		protected override bool CanRemoveInstance(object value)
		{
			return true;
		}

		/// <summary>
		/// Implements CanSelectMultipleInstances.
		/// </summary>
		/// <returns>false</returns>
		protected override bool CanSelectMultipleInstances()
		{
			// Editing is limited to one zone at a time in the editor's property grid.
			return false;
		}

		/// <summary>
		/// Implements SetItems.
		/// </summary>
		/// <param name="editValue">MeterZoneList to update.</param>
		/// <param name="value">MeterZone objects to set.</param>
		/// <returns>A MeterZoneList object with MeterZone objects updated.</returns>
		protected override object SetItems(object editValue, object[] value)
		{
			MeterZoneList mzl = (MeterZoneList) editValue;
			// The base RemoveRange bypasses the overridden Remove, so the cleared zones keep their
			// handler subscribed to the meter.
			mzl.RemoveRange(0, mzl.Count);

			int i;
			MeterZone mz;
			for (i=0; i<value.Length; i++)
			{
				mz = (MeterZone) value[i];
				// Add re-subscribes each zone, so a zone that was kept through the edit ends up
				// holding the meter handler more than once.
				mzl.Add(mz);
			}

			// Simulate property changed event for meter to get
			// new collection picked up by widget
			Charting.PropertyEventArgs e = new Charting.PropertyEventArgs();
			// This call relies on the list having a consumer; a list edited before one is set
			// would throw here.
			mzl.meter.PropertyChangedHandlerProxy(null, e);
			// call the base method call to force .aspx to be persisted
			// for new zone changes
			this.Context.OnComponentChanged();

			return editValue;
		}

		/// <summary>
		/// Implements GetItems.
		/// </summary>
		protected override object[] GetItems(object editValue)
		{
			// Returns a snapshot copy, so edits made in the dialog affect the list only once
			// SetItems runs.
			return ((ArrayList) editValue).ToArray();
		}
	}
}

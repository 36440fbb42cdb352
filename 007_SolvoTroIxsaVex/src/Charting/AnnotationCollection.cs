using System;
using System.Collections;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Drawing.Design;
using System.Drawing;
using System.Web.UI.Design;
using System.Xml;
using System.Web;
using System.Web.UI;


namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// This class represents a collection of zero or more annotation objects.  
	/// </summary>
	[CLSCompliant(true)]
	public class AnnotationCollection : ArrayList
	{
		#region fields & properties
		
		/// <summary>
		/// Stays null until SetAnnotationListConsumer is called; while null, Add neither wires
		/// change handlers nor raises AnnotationAddEvent.
		/// </summary>
		internal IAnnotationListConsumer consumer = null;
		#endregion
		#region AnnotationAddEvent delegate

		/// <summary>
		///		The Event handler for an annotation event
		/// </summary>
		public delegate void AnnotationAddEventHandler (object sender, AnnotationAddEventArgs e);

		/// <summary>
		/// Method used to notify listeners that an event just occurred.  The AnnotationAddEventHandler object
		/// will call this method for all object that have registered using the AnnotationAddEvent
		/// property in order to notify them when the object fires it's own AnnotationAddEvenmt event.
		/// </summary>
		/// <param name="annotation">The annotation object that is about to be added.</param>
		protected void FireAnnotationAddEvent (Annotation annotation)
		{
			// Checking for subscribers first avoids a null delegate call when nobody listens.
			if (AnnotationAddEvent != null)
			{
				AnnotationAddEventArgs args = new AnnotationAddEventArgs (annotation);
				AnnotationAddEvent (this, args);
			}
		}

		/// <summary>
		/// Fired when an annotation is added to the collection.
		/// </summary>
		[Browsable(false)]
		public event AnnotationAddEventHandler AnnotationAddEvent;
		
		#endregion

		#region Constructors
	
		/// <summary>
		/// The default constructor for an AnnotationCollection.  This constructor merely
		/// simply calls the ArrayList constructor.
		/// </summary>
		public AnnotationCollection() 
		{
		}

		/// <summary>
		/// This constructor calls the ArrayList constructor with ICollection
		/// as its argument.
		/// </summary>
		/// <param name="c">An ICollection object.</param>
		public AnnotationCollection(ICollection c) : base(c)
		{
		}

		/// <summary>
		/// This internal method will let the annotation list collection know if one needs to
		/// do something when an attribute changes.
		/// </summary>
		/// <param name="c">The IAnnotationListconsumer interface that forces the user to implement
		/// the PropertyChangedHandler property.</param>
		internal void SetAnnotationListConsumer(IAnnotationListConsumer c)
		{
			this.consumer = c;
		}
		#endregion

		#region Methods

		/// <summary>
		/// This method adds an Annotation to the collection.  It then connects the property changed
		/// event handler of the Annotation object to the consumer's event handler.  The consumer's event handler 
		/// informs the collection that a change was made to a property of an Annotation Object, so that
		/// the code could respond.  Annotations implement the propertyChangedEvent when their attributes change.
		/// If a consumer is not set - it is assumed that the code is only adding Annotations but not consuming
		/// any events.
		/// </summary>
		/// <param name="value">A pointer to the Annotation Object</param>
		/// <returns>An integer representing the number of Annotations</returns>
		public override int Add(object value) 
		{
			
			// Handler wiring and the add event happen only with a consumer, so annotations added
			// before a consumer is set stay unwired.
			if (this.consumer != null)
			{
				((Annotation) value).PropertyChangedEvent += new PropertyObject.PropertyChangedEventHandler(consumer.PropertyChangedHandler);
				// The event fires before base.Add, so listeners see the annotation before it is in
				// the list.
				this.FireAnnotationAddEvent((Annotation)value);
			}

			return base.Add(value);
		}
		
		/// <summary>
		/// This method removes an Annotation Object from the annotation collection.  It disconnects
		/// all event handlers by setting the propertyChangedEvent to null.
		/// </summary>
		/// <param name="value">The Annotation Object to remove from the list.</param>
		public override void Remove(object value) 
		{
			// A null value returns quietly instead of failing on the cast below.
			if (value == null)
			{
				return;
			}
			// Unwiring mirrors Add: handlers were attached only when a consumer was present.
			if (this.consumer != null)
			{
				((Annotation) value).PropertyChangedEvent -= new PropertyObject.PropertyChangedEventHandler(consumer.PropertyChangedHandler);
			}
			base.Remove(value);
		}

		/// <summary>
		/// This method sets and Annotation object at a given index.  It first removes the event listeners from 
		/// the annotation already at the given index.  Then it sets the index and adds the event handlers
		/// to the new event object.  If the given index is empty - it calls Add.
		/// </summary>
		/// <param name="index">An integer location in the ArrayList.</param>
		/// <param name="annotation">The annotation to insert at the given index.</param>
		/// <returns>Integer location of the inserted annotation.</returns>
		public int SetAnnotationAt(int index, Annotation annotation)
		{
			int rc = index;
			// An out-of-range index yields null from GetAnnotation, sending the call to Add
			// instead of replacing.
			Annotation oldAnnotation = GetAnnotation(index);
			if (oldAnnotation != null)
			{
				// Handlers are moved only when a consumer is set, matching Add and Remove.
				if (this.consumer != null)
				{
					oldAnnotation.PropertyChangedEvent -= new PropertyObject.PropertyChangedEventHandler(consumer.PropertyChangedHandler);
				}
				this[index] = annotation;
				if (this.consumer != null)
				{
					annotation.PropertyChangedEvent += new PropertyObject.PropertyChangedEventHandler(consumer.PropertyChangedHandler);
				}
				this.FireAnnotationAddEvent((Annotation)annotation);
			}
			else
			{
				// Add appends at the end and returns its own index, which may differ from the
				// index asked for.
				rc = this.Add(annotation);
			}

			return rc;
		}

		/// <summary>
		/// Gets an Annotation object in the list based on the index passed in.  If the
		/// index is out-of-bounds - it returns null.
		/// </summary>
		/// <param name="index">An integer pointing to the location in the list</param>
		/// <returns>Annotation object</returns>
		public Annotation GetAnnotation(int index)
		{
			// Out-of-range indexes, including negative ones, give null rather than an exception.
			if (index >= 0 && index < this.Count)
			{
				return (Annotation)this[index];
			}

			return null;
		}

		/// <summary>
		/// Gets an Annotation object given the name.  If the name is not found - this method
		/// returns null.
		/// </summary>
		/// <param name="name">The name of the annotation object</param>
		/// <returns>Annotation object</returns>
		public Annotation GetAnnotation(string name)
		{
			Annotation rc = null;

			// The first match wins when several annotations share a name; names are compared
			// exactly and case-sensitively.
			foreach (Annotation ann in this)
			{
				if (ann.Name == name)
				{
					rc = ann;
					break;
				}
			}

			return rc;
		}

		/// <summary>
		/// This method find the Annotation object at a given index and removes it.  It first
		/// disconnects all of the property changed handlers for the particular Annotation object.
		/// </summary>
		/// <param name="index">Integer index.</param>
		public void RemoveAnnotation(int index)
		{
			Annotation annotation = this.GetAnnotation(index);
			if (annotation != null)
			{
				// As in SetAnnotationAt, handlers are unwired only when a consumer is set.
				if (this.consumer != null)
				{
					annotation.PropertyChangedEvent -= new PropertyObject.PropertyChangedEventHandler(consumer.PropertyChangedHandler);
				}
				this.RemoveAt (index);
			}
		}

		#region Template Handling Code

		/// <summary>
		/// This method serializes an Annotation collection to xml.  It writes a start element with the given
		/// element name.  It then writes an element with the count and then calls the SerializeToTemplate
		/// of the annotations to serialize them.  It then wtires an end element closing the group.
		/// </summary>
		/// <param name="writer">The xml writer.</param>
		/// <param name="flags">Which properties/attributes not to serialize.</param>
		/// <param name="elementName">The start element tag.</param>
		public void SerializeToTemplate(XmlTextWriter writer, TemplateFlags flags, string elementName)
		{

			try
			{
				writer.WriteStartElement(elementName);


				// The count is written first so the reader knows how many numbered child elements
				// to expect.
				writer.WriteElementString("count", this.Count.ToString());

				int count = 0;
				string name;

				foreach (Annotation annotation in this)
				{
					// Child elements are named annotation0, annotation1 and so on;
					// SerializeFromTemplate rebuilds the same names in order.
					name = "annotation" + count.ToString();

					annotation.SerializeToTemplate(writer, flags, name);
					count++;
				}

				writer.WriteEndElement();
			}
			catch (Exception)
			{
			}


		}


		/// <summary>
		/// This method is used to serailzie an annotation collection from an xml file.  First this method
		/// reads the start element for the given element name.  Then it reads the element that contains
		/// the count of annotations within the collection.  Then it calls the serializeFromTemplate method
		/// of the individual annotations by creating programatically an element name "annotation" + the
		/// number of the annotation.  Then it reads the end element.
		/// </summary>
		/// <param name="reader">XmlTextReader to read from.</param>
		/// <param name="flags">Indicates wich attributes/properties not to read.</param>
		/// <param name="elementName">The start element for the group defaults to "annotations".</param>
		public void SerializeFromTemplate(XmlTextReader reader, TemplateFlags flags, string elementName)
		{
			try
			{
				reader.ReadStartElement(elementName);
				// A missing or non-numeric count throws and abandons the whole read through the
				// catch below.
				int count = Convert.ToInt32(reader.ReadElementString("count"));
				int x;
				string name;

				for (x = 0; x < count; x++)
				{
					name = "annotation" + x.ToString();

					Annotation annotation = CreateNewAnnotation();
					annotation.SerializeFromTemplate(reader, flags, name);
					// Annotations are appended to what is already in the collection; the
					// collection is not cleared first.
					this.Add(annotation);
				}

				reader.ReadEndElement();
			}
			catch (Exception)
			{
			}

		}


		/// <summary>
		/// This method iterates through all of the annotations in the collection and 
		/// layouts out the Annotation Id elements.
		/// </summary>
		/// <param name="parentSize">The parent size is typically the size of the VisualChartObject.</param>
		internal LayoutData GenerateAnnotationLayoutData(Size parentSize)
		{
			LayoutData layoutData = new LayoutData();
			try
			{
				// Entries are added in collection order, so layout index x matches annotation
				// index x.
				for (int x = 0; x < this.Count; x++)
				{
					Layout layout = ((Annotation)this[x]).GenerateAnnotationLayout(parentSize);
					layoutData.Add(layout);

				}
			}
			catch (Exception)
			{
			}

			return layoutData;
		}

		/// <summary>
		/// Applies layout entry x to annotation x + numToSkip; the collection must hold at least
		/// numToSkip + layoutData.Count items or the indexer throws.
		/// </summary>
		internal void AnnotationLayout(LayoutData layoutData, int numToSkip, Size parentSize)
		{
			// A zero or negative parent size skips layout entirely.
			if (parentSize.Width > 0 && parentSize.Height > 0)
			{
				for (int x = 0; x < layoutData.Count; x++)
				{
					((Annotation)this[x + numToSkip]).AnnotationLayout(layoutData, x, parentSize);
				}
			}
		}

		/// <summary>
		/// This method writes annotation collection to an xml document.  It iterates
		/// through collection and appends each annotation to the new node.
		/// </summary>
		/// <param name="doc">The new xml document</param>
		/// <param name="flags">The TemplateFlags - which attributes/properties to save.</param>
		/// <param name="nodeName">The node name for the collection defaults to "annotations"</param>
		public System.Xml.XmlElement WriteProperties(System.Xml.XmlDocument doc, TemplateFlags flags, string nodeName)
		{
			// When annotations are ignored no element is produced, and callers must handle null.
			if (flags.IgnoreAnnotations == true)
			{
				return null;
			}

			System.Xml.XmlElement annotations = doc.CreateElement(nodeName);

			try
			{
				foreach (Annotation annotation in this)
				{
					System.Xml.XmlNode node = annotation.WriteProperties(doc, flags, "annotation");
					// An annotation that writes nothing is skipped rather than adding an empty
					// child.
					if (node != null)
					{
						annotations.AppendChild(node);
					}
				}
			}
			catch (Exception)
			{
			}
			// An empty collection also returns null, so no empty group element is written.
			if (annotations.HasChildNodes == false)
			{
				annotations = null;
			}
			return annotations;
		}

		/// <summary>
		/// This method reads the Annotation Collection element from an Xml node.  It calls
		/// the read properties method of each child Annotation node.
		/// </summary>
		/// <param name="node">The parent node to read from.</param>
		/// <param name="flags">The TemplateFlags - which attributes/properties to read.</param>
		public void ReadProperties(XmlNode node, TemplateFlags flags)
		{
			if (flags.IgnoreAnnotations == true)
			{
				return;
			}
			try
			{
				// Only direct children named annotation are read; other names are ignored.
				XmlNodeList nodeList = node.SelectNodes("annotation");

				if (nodeList.Count == 0)
				{
					return;
				}

				for (int x = 0; x < nodeList.Count; x++)
				{
					// Goes through the virtual factory so subclasses can supply their own
					// annotation type.
					Annotation annotation = CreateNewAnnotation();
					annotation.ReadProperties(nodeList[x], flags);
					this.Add(annotation);
				}
			}
			catch (Exception)
			{
			}
		}

		///<summary>Factory method used to create Annotation objects.  For the VB chart Component
		///an Annotation is created.  The VB Charting Web Component needs to find what type
		///of annotation is running (i.e. Annotation, XYAnnotation or HiLo Annotation) and
		///then create the correct annotation.
		///</summary>
		///<returns>A new Annotation object.</returns>
		protected virtual Annotation CreateNewAnnotation()
		{
			return new Annotation();
		}

		#endregion

		#region Image Map Support
		/// <summary>
		/// This method outputs the necessary html image map information to client.
		/// </summary>
		/// <param name="output">The Html writer object to write to.</param>
		public void WriteImageMapInfo(HtmlTextWriter output)
		{
			try
			{
				// Iterates from last to first, so later annotations are written to the image map
				// earlier.
				for (int x = this.Count - 1; x >= 0; x--)
				{
					Annotation annotation = this.GetAnnotation(x);
					if (annotation.IsVisible)
					{
						annotation.WriteImageMapInfo(output);
					}
				}
			}
			catch (Exception)
			{
			}
		}

		#endregion
		
		#endregion

	}
}

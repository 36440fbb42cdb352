/*
 * Hosts a library document inside a navigation pane band through a docked library view, and keeps
 * the band text equal to the document's title. Assigning Document removes the listeners from the
 * old document, then attaches the view and two attribute listeners to the new one; Dispose also
 * detaches. The group sits in a reference chain: UpdateReferences stores the parent provider and
 * pulls the library browser from it, and ProvideReference answers with the group itself or
 * forwards up that chain. The browser reference marks this group as the context-menu owner while
 * its menu shows.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;

using Nevron.GraphicsCore;
using Nevron.Editors;
using Nevron.Dom;
using Nevron.Diagram;
using Nevron.Diagram.Extensions;
using Nevron.UI.WinForm.Controls;
using Nevron.Reflection;

namespace Nevron.Diagram.WinForm.Components
{
	public class NLibraryGroup : NNavigationPaneBand, Nevron.INReferenceProvider, Nevron.INReferenceHolder
	{
		#region Non Serialized Fields
		[System.NonSerialized()]
		internal Nevron.Diagram.NLibraryDocument			m_Document;
		[System.NonSerialized()]
		internal NLibraryView								m_View; 
		[System.NonSerialized()]
		[NReferenceField()]
		internal NLibraryBrowser							m_Browser;
		[System.NonSerialized()]
		[NReferenceField()]
		internal Nevron.INReferenceProvider					m_Provider;		
		#endregion
		
		#region INReferenceHolder Members
		/// <summary>
		/// Called with the parent provider; a null provider clears both the provider and the
		/// browser.
		/// </summary>
		public virtual void UpdateReferences(Nevron.INReferenceProvider provider)
		{
			this.m_Provider	= provider;
		
			if(provider != null)
				this.m_Browser = provider.ProvideReference(typeof(NLibraryBrowser)) as NLibraryBrowser;
			else
				this.m_Browser = null;
		}
		
		public virtual void CreateNonSerializedObjects()
		{
		}
		
		public virtual INReferenceProvider GetReferenceProvider()
		{
			return this.m_Provider;
		}
		#endregion
		
		#region INReferenceProvider Implementation
		public virtual object ProvideReference(System.Type parentType)
		{
			// Example: a request for NLibraryGroup or any of its base types returns this group,
			// while a request for NLibraryBrowser is forwarded to the parent provider; with no
			// parent the result is null.
			if(parentType.IsInstanceOfType(this))
				return this;
			
			if(this.m_Provider != null)
				return this.m_Provider.ProvideReference(parentType);			
			
			return null;
		}
		#endregion
		
		#region Constructors
		public NLibraryGroup()
		{
			// Initialize fields
			this.m_Browser				= null;
			
			this.m_Document				= null;
			this.m_View					= new NLibraryView();
			
			this.Controls.Add(m_View);
			this.m_View.Dock			= DockStyle.Fill;
		}
		#endregion
		#region Properties

		[Browsable(false)]
		public NLibraryBrowser Browser
		{
			get{return m_Browser;}
		}

		[Browsable(false)]
		public NLibraryView View
		{
			get{return m_View;}
		}

		[Browsable(false)]
		public Nevron.Diagram.NLibraryDocument Document
		{
			get{return m_Document;}
			set
			{
				// Reassigning the same document returns here, so its listeners are not registered
				// a second time.
				if (NSystem.CompareObjects(m_Document, value))
					return;

				// Detach runs while m_Document still holds the old document, so the listeners are
				// removed from the old document's event sink; it also clears the field before the
				// new value is stored.
				DetachFromDocument();
				m_Document = value;
				AttachToDocument();

			}
		}
		#endregion


		#region Methods
		public virtual bool SaveLibrary()
		{
			NPersistencyManager mgr = new NPersistencyManager();

			// IsModified is cleared only when the save reports success; a failed save leaves the
			// flag as it was.
			if (mgr.SaveLibraryToFile(m_Document))
			{
				m_Document.IsModified = false;
				return true;
			}

			return false;
		}


		public virtual bool SaveLibrary(string fileName)
		{
			NPersistencyManager mgr = new NPersistencyManager();

			if (mgr.SaveLibraryToFile(m_Document, fileName))
			{
				m_Document.IsModified = false;
				return true;
			}

			return false;
		}


		public virtual void ShowContextMenu(Point screen)
		{
			Point client = this.PointToClient(screen);
			if (this.ClientRectangle.Contains(client))
				return;
			
			NContextMenu contextMenu = m_View.BuildContextMenu(m_Document);


			if (contextMenu != null)
			{
				// The browser exposes this group as the context-menu owner only around the Show
				// call and clears it afterwards.
				m_Browser.ContextMenuGroup = this;	
				contextMenu.Show(m_View, screen);
				m_Browser.ContextMenuGroup = null;	
			}
		}

		#endregion

		#region Implementation
		protected virtual void AttachToDocument()
		{
			if (m_Document == null)
				return;

			this.m_View.Document = m_Document;
			
			NDocumentEventSinkService docEventSink = m_Document.EventSinkService;
			if(docEventSink != null)
			{
				docEventSink.AddNodeEventListener("NodeAttributePropertyChanged", m_Document, new NodeAttributePropertyEventHandler(this.OnDocumentAttributePropertyChanged));
				docEventSink.AddNodeEventListener("NodeAttributeChanged", m_Document, new NodeAttributeEventHandler(this.OnDocumentAttributeChanged));
			}
		}
		
		protected virtual void DetachFromDocument()
		{
			if (m_Document == null)
				return;

			this.m_View.Document = null;
			
			NDocumentEventSinkService docEventSink = m_Document.EventSinkService;
			if(docEventSink != null)
			{
				docEventSink.RemoveNodeEventListener("NodeAttributePropertyChanged", m_Document, new NodeAttributePropertyEventHandler(this.OnDocumentAttributePropertyChanged));
				docEventSink.RemoveNodeEventListener("NodeAttributeChanged", m_Document, new NodeAttributeEventHandler(this.OnDocumentAttributeChanged));
			}
			this.m_Document = null;
		}
		
		protected virtual void OnDocumentAttributePropertyChanged(NNodeAttributePropertyEventArgs args)
		{
			if (args.AttributeName.StartsWith(NDR.AttributeInfo))
				this.Text = m_Document.Info.Title;
		}
		
		protected virtual void OnDocumentAttributeChanged(NNodeAttributeEventArgs args)
		{
			if (args.AttributeName.StartsWith(NDR.AttributeInfo))
				this.Text = m_Document.Info.Title;
		}

		#endregion

		#region WinForms Events
		protected override void Dispose( bool disposing )
		{
			if(disposing)
				DetachFromDocument();
			
			base.Dispose( disposing );
		}
		#endregion
	}
}

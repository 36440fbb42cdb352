using System;
using System.ComponentModel;
using System.Windows.Forms;

using Nevron;
using Nevron.Dom;
using Nevron.Filters;
using Nevron.Reflection;
using Nevron.GraphicsCore;
using Nevron.Collections;
using Nevron.Diagram;
using Nevron.Diagram.Filters;
using Nevron.Diagram.Editors;

namespace Nevron.Diagram.Layout
{
	/// <summary>
	/// NLayoutDescription serves as a base class for choreography descriptior objects. An instance
	/// of this class serves to control the configuration and look of a diagram choreography.
	/// </summary>
	public abstract class NLayout : ICloneable, INResolution, INMeasurementUnit, INMeasurements
	{
		#region Fields

		/// <summary>
		/// Gets/sets the style of ordering of the choreography.
		/// </summary>
		internal NItemLayout	m_ItemLayout;

		/// <summary>
		/// Specifies the measurement unit of the choreography.
		/// </summary>
		internal NMeasurementUnit	m_eMeasurementUnit;

		/// <summary>
		/// Gets/sets the choreography DPI.
		/// </summary>
		internal float			m_fDpi;

		/// <summary>
		/// Gets/sets whether the quick choreography visual update would be animated.
		/// </summary>
		internal bool			m_bAnimate;

		/// <summary>
		/// Number of animation frames in the quick choreography visual update
		/// </summary>
		internal uint			m_nAnimationFrames;
		
		/// <summary>
		/// Gets/sets the name of the choreography.
		/// </summary>
		internal string			m_sName;

		/// <summary>
		/// An object holding references to all layout items passed to the equalize
		/// method.
		/// </summary>
		[NonSerialized()]
		internal NLayoutItemCollection m_Items;

		/// <summary>
		/// A reference to the hosting document
		/// </summary>
		[NonSerialized()]
		[NReferenceField()]
		internal NDocument		m_Document;

		#endregion

		#region Constructors
		
		/// <summary>
		/// Initializes a new NLayout object.
		/// </summary>
		public NLayout()
		{
			m_Document = null;

			// initialize the fields to the default values.
			Initialize();
		}

		/// <summary>
		/// Initializes a new NLayout object.
		/// </summary>
		public NLayout(NDocument document)
		{
			m_Document = document;

			// initialize the fields to the default values.
			Initialize();
		}
		#endregion

		#region ICloneable methods
		/// <summary>
		/// Creates a clone of this NChoreography object.
		/// </summary>
		/// <returns>A clone of this NChoreography object.</returns>
		public object	Clone()
		{
			// The document is a reference field and is not serialized, so it is set back on the
			// clone by hand and shared rather than copied.
			NLayout choreography = (NLayout)NReflector.DeepClone(this, NCloneFlags.All, NCloneFlags.Normal);
			choreography.m_Document = this.m_Document;

			return choreography;
		}
		#endregion

		#region INResolution methods

		/// <summary>
		/// Gets/sets the resolution of the choreography.
		/// </summary>
		[Browsable(false)]
		public float Resolution
		{
			get
			{
				return m_fDpi;
			}
			set
			{
				// Only the stored value changes; values already expressed in the current unit are
				// not converted for a new resolution.
				if(m_fDpi.Equals(value))
					return;

				m_fDpi = value;
			}
		}
		#endregion

		#region IMeasurementUnit methods
		/// <summary>
		/// Gets/sets the measurement unit.
		/// </summary>
		[Browsable(false)]
		public NMeasurementUnit MeasurementUnit
		{
			get
			{
				return m_eMeasurementUnit;
			}
			set
			{
				if(value == null)
					throw new ArgumentNullException();

				if(m_eMeasurementUnit.Equals(value))
					return;

				// The sizes are converted before the unit is stored, because the conversion needs
				// the old unit as its source.
				NMeasurementUnitConverter converter = new NMeasurementUnitConverter(this.m_fDpi, this.m_fDpi);
				this.ConvertMeasurementUnit(converter, this.m_eMeasurementUnit, value);
				this.m_eMeasurementUnit = value;
			}
		}

		/// <summary>
		/// Converts the theme description from one measurement unit to another using the provided
		/// measurement unit converter.
		/// </summary>
		public virtual void ConvertMeasurementUnit(NMeasurementUnitConverter converter, NMeasurementUnit from, NMeasurementUnit to)
		{
			this.m_ItemLayout.ConvertMeasurementUnit(converter, from, to);
		}

		#endregion

		#region NLayout Properties

		/// <summary>
		/// Gets/sets the name of the choreography.
		/// </summary>
		[Browsable(false)]
		public string	Name
		{
			get{return m_sName;}
			set{m_sName = value;}
		}

		/// <summary>
		/// Gets the choreography document.
		/// </summary>
		[Browsable(false)]
		public NDocument	Document
		{
			get{return m_Document;}
			set{m_Document = value;}
		}

		/// <summary>
		/// Gets/sets the choreography Ordering layout.
		/// </summary>
		[Category("Position")]
		[Description("Gets/sets the item layout used for the final arrangement of the items")]
		public NItemLayout	ItemLayout
		{
			get{return m_ItemLayout;}
			set
			{
				if(value == null)
					throw new ArgumentNullException();

				m_ItemLayout = value;
			}
		}

		/// <summary>
		/// Gets/sets whether the quick choreography visual update would be animated.
		/// </summary>
		[DefaultValue(false)]
		[Category("Animation")]
		[Description("Specifies whether the algorithm effect on the layouted nodes must be animated")]
		public bool   Animate
		{
			get{return m_bAnimate;}
			set{m_bAnimate = value;}
		}

		/// <summary>
		/// Gets/sets the Animation frames count in the quick choreography visual update
		/// </summary>
		[DefaultValue(20L)]
		[Description("Defines the animation frames count, if the Animate property is set to true")]
		[Category("Animation")]
		public uint	AnimationFrames
		{
			get{return m_nAnimationFrames;}
			set
			{
				// At least two frames are required; with one frame the loop in UpdateDOM would
				// animate no intermediate steps.
				if(value <= 1)
					throw new Exception("Value needs to be larger than 1");

				m_nAnimationFrames = value;
			}
		}
		#endregion

		#region NLayout Methods

		/// <summary>
		/// Displays a property editors allowing the user to change the options of this layout.
		/// </summary>
		public virtual bool ShowDialog(NNodeList nodes)
		{
			NLayoutHostEditorForm layoutDialog = new NLayoutHostEditorForm(this, nodes);
			return layoutDialog.ShowInHostForm() == DialogResult.OK;
		}

		/// <summary>
		/// Determines whether this layout can layout the specified nodes. Typically a layout 
		/// requires that the nodes array contains at least a certain number of layoutable 
		/// nodes depending on the layout type.
		/// </summary>
		public virtual bool	CanLayout(NNodeList nodes)
		{
			if(nodes == null)
				throw new ArgumentNullException("nodes");

			// A layout is possible when at least one node passes the filter, that is it has valid
			// bounds and may be moved in both X and Y.
			return nodes.FilterCount(this.GetLayoutFilter()) != 0;
		}

		/// <summary>
		/// Gets the filter, used to select the nodes that participate in the layout.
		/// </summary>
		public virtual NFilter	GetLayoutFilter()
		{
			NAndFilter andFilter = new NAndFilter();
			// Nodes that cannot be moved are dropped entirely rather than being laid out around.
			andFilter.Add(NFilters.ValidBounds);
			andFilter.Add(NFilters.PermissionMoveX);
			andFilter.Add(NFilters.PermissionMoveY);

			return andFilter;
		}
		#endregion

		#region NLayout Protected Properties

		/// <summary>
		/// returns the layout items
		/// </summary>
		protected NLayoutItemCollection	Items
		{
			get{return m_Items;}
		}

		#endregion

		#region NLayout Protected Methods

		/// <summary>
		/// Initializes the m_Items field
		/// </summary>
		protected virtual void CreateItems(NNodeList nodes)
		{
			m_Items = new NLayoutItemCollection();

			nodes = nodes.Filter(this.GetLayoutFilter());
			
			int count = nodes.Count;
			for(int i = 0; i < count; i++)
			{
				m_Items.Add(new NNodeLayoutItem(nodes[i]));
			}

			// The items copy the node bounds at creation time, so layout steps work on these
			// copies until UpdateDOM writes them back.
			m_Items.UpdateFromDOM();
		}

		/// <summary>
		/// Fills the document with the layout results
		/// </summary>
		protected virtual void UpdateDOM()
		{
			NDocumentHistoryService historyService = null;
			NDocumentEventSinkService notificationService = null;
			if(m_Document != null)
			{
				historyService = m_Document.HistoryService;
				notificationService = m_Document.EventSinkService; 
				m_Document.BeginUpdate();
			}

			if(m_bAnimate)
			{
				// Document events are paused for the whole animation so that the intermediate
				// frames do not raise notifications.
				if(notificationService != null)
					notificationService.Pause();
				
				m_Items.StartAnimation();

				// Frames run from 1 to m_nAnimationFrames - 1, so percent never reaches 1; with 20
				// frames the last step is 19/20, and the exact target bounds are written by
				// m_Items.UpdateDOM below.
				for(uint j = 1; j < m_nAnimationFrames; j++)
				{
					float percent = (float)j / (float)m_nAnimationFrames;
					m_Items.Animate(percent);

					OnAnimationFrame();
					
					// History is paused only after the first frame has been written, so that
					// frame's change is recorded for undo while the later intermediate frames are
					// not; Resume is called whether or not Pause ran.
					if(j == 1 && historyService != null)
						historyService.Pause();

					if(m_Document != null)
						m_Document.SmartRefreshAllViews();
				}

				m_Items.EndAnimation();

				if(historyService != null)
					historyService.Resume();

				if(notificationService != null)
					notificationService.Resume();
			}
			
			// Writing the final bounds after history resumes records the move to the target
			// position.
			m_Items.UpdateDOM();

			if(m_Document != null)
				m_Document.EndUpdate();

			// This runs after EndUpdate, so overrides see the document already updated.
			OnFinalizeLayout();
		}

		/// <summary>
		/// Called when an animation frame is ready
		/// </summary>
		protected virtual void OnAnimationFrame()
		{
		}

		/// <summary>
		/// Called when the layout ends
		/// </summary>
		protected virtual void OnFinalizeLayout()
		{
		}

		/// <summary>
		/// Starts a transaction
		/// </summary>
		protected virtual void	StartTransaction(string description)
		{
			if(m_Document != null)
				m_Document.StartTransaction(description);
		}

		/// <summary>
		/// Commits a transaction
		/// </summary>
		protected virtual bool	Commit()
		{
			if(m_Document == null)
				return false;

			return m_Document.Commit();
		}

		/// <summary>
		/// Rolls back a transaction
		/// </summary>
		protected virtual void	Rollback()
		{
			if(m_Document != null)
				m_Document.Rollback();
		}
		#endregion

		#region NLayout Virtual Methods

		/// <summary>
		/// Calls a choreography NLayout operation. If the history service contains undo/redo actions
		/// they are cleared from redo/undo stack.
		/// </summary>
		public abstract bool	Layout(NNodeList nodes);

		#endregion

		#region Other Methods

		/// <summary>
		/// Initializes some fields of the NLayout object
		/// </summary>
		private void			Initialize()
		{
			m_ItemLayout				= new NItemLayout();

			m_eMeasurementUnit			= Nevron.GraphicsCore.NGraphicsUnit.Pixel;
			m_fDpi						= (float)96;

			m_bAnimate					= false;
			m_nAnimationFrames			= 20;

			// The type asks the license manager for permission every time it is constructed, both
			// with and without a document.
			Nevron.NLicenseManager.Instance.Diagram.RequestTypeInstantiationPermission(typeof(NLayout),
				PlatformType.All, EditionType.Professional);
		}
		#endregion
	}
}

using Nevron;
using Nevron.GraphicsCore;
using Nevron.Diagram.DataStructures;

namespace Nevron.Diagram.Layout
{
	#region NGraphVertexData

	/// <summary>
	/// Specifies a data part of a graph, associated with vertex.
	/// </summary>
	public class NGraphVertexData
	{
		#region Constructors

		/// <summary>
		/// Constructor.
		/// </summary>
		public NGraphVertexData()
		{
			// Location and bounds are kept in step by Translate, so setting one here without the
			// other leaves them disagreeing until a layout writes both.
			m_Location = NPointF.Empty;
			m_StartLocation = NPointF.Empty;
			m_CurrentForce = NPointF.Empty;
			m_Locked = false;
		}

		#endregion

		#region Public Properties

		/// <summary>
		/// Gets/sets the location of the vertex (in layout measurement units).
		/// </summary>
		public NPointF Location
		{
			get
			{
				return m_Location;
			}
			set
			{
				m_Location = value;
			}
		}
		/// <summary>
		/// Gets/sets the bounds of the vertex (in layout measurement units).
		/// </summary>
		public NRectangleF Bounds
		{
			get
			{
				return m_Bounds;
			}
			set
			{
				m_Bounds = value;
			}
		}
		/// <summary>
		/// We use this in the spring algs.
		/// </summary>
		public NPointF StartLocation
		{
			get
			{
				return m_StartLocation;
			}
			set
			{
				m_StartLocation = value;
			}
		}		
		/// <summary>
		/// We use this in the spring algs.
		/// </summary>
		public NPointF CurrentForce
		{
			get
			{
				return m_CurrentForce;
			}
			set
			{
				m_CurrentForce = value;
			}
		}
		/// <summary>
		/// Gets or sets a boolean indicating whether the current vertex is locked (i.e. the layout doesn't work on it).
		/// </summary>
		public bool Locked
		{
			get
			{
				return m_Locked;
			}
			set
			{
				m_Locked = value;
			}
		}

		#endregion
		
		#region Public Methods

		/// <summary>
		/// Translates the location of the vertex by an offset.
		/// </summary>
		/// <param name="dx">Tranlation offset for the X axis.</param>
		/// <param name="dy">Tranlation offset for the Y axis.</param>
		public void Translate(float dx, float dy)
		{
			// Both the point and the rectangle are moved by the same offset, so a vertex keeps its
			// bounds centred the same way relative to its location.
			m_Location.Translate(dx, dy);
			m_Bounds.Translate(dx, dy);
		}		
		#endregion

		#region Fields

		/// <summary>
		/// These are fields rather than auto-properties so Translate can move the structs in place,
		/// and so layout code in this assembly can reach them directly.
		/// </summary>
		internal NRectangleF	m_Bounds;
		internal NPointF		m_Location;
		internal NPointF		m_StartLocation;
		internal NPointF		m_CurrentForce;
		internal bool			m_Locked;

		#endregion
	}

	#endregion
}

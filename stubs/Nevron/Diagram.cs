// Stand-in for the diagram core's document model (namespace Nevron.Diagram): documents with layers,
// 2D shapes that store their bounds, connectors glued between shapes, protections, and document
// transactions whose changes can be undone and redone. Drawing is not modelled.
using System;
using System.Collections;

using Nevron.Dom;
using Nevron.GraphicsCore;

namespace Nevron.Diagram
{
	/// <summary>The coordinate system a position is given in.</summary>
	public enum CoordinateSystem
	{
		Root,
		Parent
	}

	/// <summary>An object with bounds.</summary>
	public interface INBoundable
	{
		NRectangleF Bounds { get; set; }
	}

	/// <summary>The abilities of a diagram element; as a protection, a set flag forbids that action.</summary>
	[Flags]
	public enum AbilitiesMask
	{
		None = 0,
		MoveX = 1,
		MoveY = 2,
		ResizeX = 4,
		ResizeY = 8,
		Rotate = 16,
		Delete = 32,
		Select = 64,
		ChangeStyle = 128,
		AllAbilities = 255
	}

	/// <summary>A set of abilities.</summary>
	[Serializable]
	public struct NAbilities
	{
		private AbilitiesMask m_Mask;

		public NAbilities(AbilitiesMask mask)
		{
			m_Mask = mask;
		}

		public AbilitiesMask Mask { get { return m_Mask; } set { m_Mask = value; } }

		public bool MoveX { get { return Get(AbilitiesMask.MoveX); } set { Set(AbilitiesMask.MoveX, value); } }
		public bool MoveY { get { return Get(AbilitiesMask.MoveY); } set { Set(AbilitiesMask.MoveY, value); } }
		public bool ResizeX { get { return Get(AbilitiesMask.ResizeX); } set { Set(AbilitiesMask.ResizeX, value); } }
		public bool ResizeY { get { return Get(AbilitiesMask.ResizeY); } set { Set(AbilitiesMask.ResizeY, value); } }
		public bool Rotate { get { return Get(AbilitiesMask.Rotate); } set { Set(AbilitiesMask.Rotate, value); } }
		public bool Delete { get { return Get(AbilitiesMask.Delete); } set { Set(AbilitiesMask.Delete, value); } }

		private bool Get(AbilitiesMask flag)
		{
			return (m_Mask & flag) != 0;
		}

		private void Set(AbilitiesMask flag, bool value)
		{
			m_Mask = value ? m_Mask | flag : m_Mask & ~flag;
		}
	}

	/// <summary>An element of a diagram: a document, a layer or a shape.</summary>
	public interface INDiagramElement : INNode
	{
		NAbilities Protection { get; set; }
		NAbilities Abilities { get; }
	}

	/// <summary>Base of the document's elements: finds the owning document and records changes for undo.</summary>
	[Serializable]
	public abstract class NDiagramElement : INDiagramElement, INStyleable
	{
		internal NStyle m_Style;

		[NonSerialized]
		internal INNode m_Parent;
		internal NAbilities m_Protection;
		internal string m_Name;

		public INNode ParentNode { get { return m_Parent; } }

		public string Name { get { return m_Name; } set { m_Name = value; } }

		/// <summary>The document that holds this element, or null.</summary>
		public virtual NDocument Document
		{
			get
			{
				for(INNode node = m_Parent; node != null; node = node.ParentNode)
				{
					NDocument document = node as NDocument;
					if(document != null)
						return document;
				}
				return null;
			}
		}

		public NAbilities Protection
		{
			get { return m_Protection; }
			set
			{
				RecordChange("Protection", m_Protection, delegate(object v) { m_Protection = (NAbilities)v; }, delegate { return m_Protection; });
				m_Protection = value;
			}
		}

		public virtual NAbilities Abilities { get { return new NAbilities(AbilitiesMask.AllAbilities); } }

		/// <summary>The styles set on this element; what is not set is inherited from its parents.</summary>
		public NStyle Style
		{
			get { return m_Style; }
			set
			{
				RecordChange("Style", m_Style, delegate(object v) { m_Style = (NStyle)v; }, delegate { return m_Style; });
				m_Style = value;
			}
		}

		public NTextStyle ComposeTextStyle() { return Compose(delegate(NStyle s) { return s.TextStyle; }); }
		public NFillStyle ComposeFillStyle() { return Compose(delegate(NStyle s) { return s.FillStyle; }); }
		public NStrokeStyle ComposeStrokeStyle() { return Compose(delegate(NStyle s) { return s.StrokeStyle; }); }
		public NShadowStyle ComposeShadowStyle() { return Compose(delegate(NStyle s) { return s.ShadowStyle; }); }
		public NArrowheadStyle ComposeStartArrowheadStyle() { return Compose(delegate(NStyle s) { return s.StartArrowheadStyle; }); }
		public NArrowheadStyle ComposeEndArrowheadStyle() { return Compose(delegate(NStyle s) { return s.EndArrowheadStyle; }); }
		public NBridgeStyle ComposeBridgeStyle() { return Compose(delegate(NStyle s) { return s.BridgeStyle; }); }
		public NInteractivityStyle ComposeInteractivityStyle() { return Compose(delegate(NStyle s) { return s.InteractivityStyle; }); }

		/// <summary>The style part set nearest to this element, up through its parents; a default one when none is set.</summary>
		private T Compose<T>(Func<NStyle, T> part) where T : class, new()
		{
			for(INNode node = this; node != null; node = node.ParentNode)
			{
				INStyleable styleable = node as INStyleable;
				T value = styleable == null || styleable.Style == null ? null : part(styleable.Style);
				if(value != null)
					return value;
			}
			return new T();
		}

		/// <summary>Tells the document's history that a property is about to change.</summary>
		protected internal void RecordChange(string property, object oldValue, Action<object> setter, Func<object> getter)
		{
			NDocument document = this as NDocument ?? Document;
			if(document != null)
				document.HistoryService.RecordChange(this, property, oldValue, setter, getter);
		}

		public override string ToString()
		{
			return m_Name ?? GetType().Name;
		}
	}

	/// <summary>A shape: an element with bounds and a pin point (its centre).</summary>
	[Serializable]
	public class NShape : NDiagramElement, INBoundable
	{
		internal NRectangleF m_Bounds;

		/// <summary>The connectors glued to this shape, in the order they were glued.</summary>
		[NonSerialized]
		internal ArrayList m_Connectors = new ArrayList();

		public NShape()
		{
		}

		public NShape(float x, float y, float width, float height)
		{
			m_Bounds = new NRectangleF(x, y, width, height);
		}

		internal NInteractionStyle m_InteractionStyle = new NInteractionStyle();
		internal float m_Angle;
		internal bool m_bFlipX;
		internal bool m_bFlipY;

		/// <summary>True for shapes that are lines between two points (connectors).</summary>
		public virtual bool Is1D { get { return false; } }

		public NInteractionStyle InteractionStyle
		{
			get { return m_InteractionStyle; }
			set
			{
				RecordChange("InteractionStyle", m_InteractionStyle, delegate(object v) { m_InteractionStyle = (NInteractionStyle)v; }, delegate { return m_InteractionStyle; });
				m_InteractionStyle = value;
			}
		}

		/// <summary>The rotation of the shape about its pin point, in degrees.</summary>
		public float Angle
		{
			get { return m_Angle; }
			set
			{
				RecordChange("Angle", m_Angle, delegate(object v) { m_Angle = (float)v; }, delegate { return m_Angle; });
				m_Angle = value;
			}
		}

		/// <summary>Whether the shape's content is mirrored along X.</summary>
		public bool FlipX
		{
			get { return m_bFlipX; }
			set
			{
				RecordChange("FlipX", m_bFlipX, delegate(object v) { m_bFlipX = (bool)v; }, delegate { return m_bFlipX; });
				m_bFlipX = value;
			}
		}

		/// <summary>Whether the shape's content is mirrored along Y.</summary>
		public bool FlipY
		{
			get { return m_bFlipY; }
			set
			{
				RecordChange("FlipY", m_bFlipY, delegate(object v) { m_bFlipY = (bool)v; }, delegate { return m_bFlipY; });
				m_bFlipY = value;
			}
		}

		public virtual NRectangleF Bounds
		{
			get { return m_Bounds; }
			set
			{
				if(m_Bounds.Equals(value))
					return;

				RecordChange("Bounds", m_Bounds, delegate(object v) { m_Bounds = (NRectangleF)v; }, delegate { return m_Bounds; });
				m_Bounds = value;
			}
		}

		/// <summary>The point the shape is positioned by: the centre of its bounds.</summary>
		public virtual NPointF PinPoint
		{
			get { return Bounds.Center; }
		}

		/// <summary>Moves the shape so that its pin point is at the given point.</summary>
		public virtual void Reposition(CoordinateSystem coordinateSystem, NPointF pinPoint)
		{
			NPointF current = PinPoint;
			NRectangleF bounds = Bounds;
			bounds.Translate(pinPoint.X - current.X, pinPoint.Y - current.Y);
			Bounds = bounds;
		}

		/// <summary>The connectors glued to this shape.</summary>
		public NNodeList Connectors
		{
			get
			{
				NNodeList list = new NNodeList();
				list.AddRange(m_Connectors);
				return list;
			}
		}
	}

	/// <summary>A 2D rectangle shape.</summary>
	[Serializable]
	public class NRectangleShape : NShape
	{
		public NRectangleShape(float x, float y, float width, float height) : base(x, y, width, height)
		{
		}
	}

	/// <summary>A 1D shape from a start point to an end point; an end glued to a shape follows its pin point.</summary>
	[Serializable]
	public class NConnector : NShape
	{
		internal NShape m_FromShape;
		internal NShape m_ToShape;
		internal NPointF m_StartPoint;
		internal NPointF m_EndPoint;

		public NConnector()
		{
		}

		public NConnector(NShape fromShape, NShape toShape)
		{
			Connect(fromShape, toShape);
		}

		public override bool Is1D { get { return true; } }

		public NShape FromShape { get { return m_FromShape; } }
		public NShape ToShape { get { return m_ToShape; } }

		public NPointF StartPoint { get { return m_FromShape != null ? m_FromShape.PinPoint : m_StartPoint; } }
		public NPointF EndPoint { get { return m_ToShape != null ? m_ToShape.PinPoint : m_EndPoint; } }

		/// <summary>Glues the start to one shape and the end to another.</summary>
		public void Connect(NShape fromShape, NShape toShape)
		{
			Disconnect();
			m_FromShape = fromShape;
			m_ToShape = toShape;
			if(fromShape != null)
				fromShape.m_Connectors.Add(this);
			if(toShape != null && toShape != fromShape)
				toShape.m_Connectors.Add(this);
		}

		/// <summary>Glues the ends to other shapes, as one undoable change.</summary>
		public void Reconnect(NShape fromShape, NShape toShape)
		{
			RecordChange("Ends", new object[] { m_FromShape, m_ToShape, m_StartPoint, m_EndPoint },
				delegate(object v) { object[] e = (object[])v; Connect((NShape)e[0], (NShape)e[1]); m_StartPoint = (NPointF)e[2]; m_EndPoint = (NPointF)e[3]; },
				delegate { return new object[] { m_FromShape, m_ToShape, m_StartPoint, m_EndPoint }; });
			Connect(fromShape, toShape);
		}

		/// <summary>Swaps the start and the end.</summary>
		public void Reverse()
		{
			RecordChange("Ends", new object[] { m_FromShape, m_ToShape, m_StartPoint, m_EndPoint },
				delegate(object v) { object[] e = (object[])v; m_FromShape = (NShape)e[0]; m_ToShape = (NShape)e[1]; m_StartPoint = (NPointF)e[2]; m_EndPoint = (NPointF)e[3]; },
				delegate { return new object[] { m_FromShape, m_ToShape, m_StartPoint, m_EndPoint }; });
			NShape from = m_FromShape;
			m_FromShape = m_ToShape;
			m_ToShape = from;
			NPointF start = m_StartPoint;
			m_StartPoint = m_EndPoint;
			m_EndPoint = start;
		}

		public void Disconnect()
		{
			if(m_FromShape != null)
				m_FromShape.m_Connectors.Remove(this);
			if(m_ToShape != null)
				m_ToShape.m_Connectors.Remove(this);
			m_FromShape = null;
			m_ToShape = null;
		}

		public override NRectangleF Bounds
		{
			get
			{
				NPointF start = StartPoint;
				NPointF end = EndPoint;
				float x = Math.Min(start.X, end.X);
				float y = Math.Min(start.Y, end.Y);
				return new NRectangleF(x, y, Math.Abs(end.X - start.X), Math.Abs(end.Y - start.Y));
			}
			set
			{
				// only the free ends move; glued ends follow their shapes
				NRectangleF old = Bounds;
				float dx = value.X - old.X;
				float dy = value.Y - old.Y;
				if(dx == 0 && dy == 0)
					return;

				RecordChange("Points", new NPointF[] { m_StartPoint, m_EndPoint },
					delegate(object v) { NPointF[] p = (NPointF[])v; m_StartPoint = p[0]; m_EndPoint = p[1]; },
					delegate { return new NPointF[] { m_StartPoint, m_EndPoint }; });
				m_StartPoint.Translate(dx, dy);
				m_EndPoint.Translate(dx, dy);
			}
		}
	}

	/// <summary>A layer: holds shapes.</summary>
	[Serializable]
	public class NLayer : NDiagramElement
	{
		internal NNodeList m_Children = new NNodeList();

		public NLayer()
		{
		}

		/// <summary>The shapes of the layer, in the order they were added.</summary>
		public NNodeList Children { get { return m_Children; } }

		public void AddChild(NDiagramElement child)
		{
			RecordChildren();
			child.m_Parent = this;
			m_Children.Add(child);
		}

		public void RemoveChild(NDiagramElement child)
		{
			RecordChildren();
			m_Children.Remove(child);
			if(child.m_Parent == this)
				child.m_Parent = null;
		}

		/// <summary>Puts the children in the given order (a new z-order); the list must hold the same nodes.</summary>
		public void SetChildrenOrder(INNode[] children)
		{
			RecordChildren();
			m_Children.Clear();
			foreach(INNode child in children)
				m_Children.Add(child);
		}

		/// <summary>Records the list of children and their parents for undo.</summary>
		internal void RecordChildren()
		{
			RecordChange("Children", Snapshot(), delegate(object v)
			{
				object[] state = (object[])v;
				m_Children.Clear();
				foreach(NDiagramElement child in (object[])state[0])
				{
					m_Children.Add(child);
					child.m_Parent = this;
				}
			}, delegate { return Snapshot(); });
		}

		private object[] Snapshot()
		{
			object[] children = new object[m_Children.Count];
			for(int i = 0; i < children.Length; i++)
				children[i] = m_Children[i];
			return new object[] { children };
		}
	}

	/// <summary>The layers of a drawing.</summary>
	[Serializable]
	public class NLayerCollection : NNodeList
	{
	}

	/// <summary>Base of documents: update counting, transactions with undo and redo, event sink, resolution and unit.</summary>
	[Serializable]
	public class NDocument : NDiagramElement
	{
		[NonSerialized]
		internal NDocumentHistoryService m_HistoryService;
		[NonSerialized]
		internal NDocumentEventSinkService m_EventSinkService;
		[NonSerialized]
		internal ArrayList m_Views = new ArrayList();
		internal int m_UpdateCount;
		internal bool m_bModified;
		internal float m_Resolution = 96;
		internal NBackgroundStyle m_BackgroundStyle = new NBackgroundStyle();
		internal NMeasurementUnit m_MeasurementUnit = NGraphicsUnit.Pixel;

		public NDocument()
		{
			m_HistoryService = new NDocumentHistoryService(this);
			m_EventSinkService = new NDocumentEventSinkService(this);
		}

		public override NDocument Document { get { return this; } }

		public NDocumentHistoryService HistoryService { get { return m_HistoryService; } }

		public NDocumentEventSinkService EventSinkService { get { return m_EventSinkService; } }

		public bool IsModified { get { return m_bModified; } set { m_bModified = value; } }

		public NBackgroundStyle BackgroundStyle
		{
			get { return m_BackgroundStyle; }
			set
			{
				m_BackgroundStyle = value;
				m_bModified = true;
				SmartRefreshAllViews();
			}
		}

		public float Resolution { get { return m_Resolution; } set { m_Resolution = value; } }

		public NMeasurementUnit MeasurementUnit { get { return m_MeasurementUnit; } set { m_MeasurementUnit = value; } }

		/// <summary>True between BeginUpdate and the matching EndUpdate.</summary>
		public bool IsUpdating { get { return m_UpdateCount > 0; } }

		public void BeginUpdate()
		{
			m_UpdateCount++;
		}

		public void EndUpdate()
		{
			if(m_UpdateCount > 0)
				m_UpdateCount--;
			if(m_UpdateCount == 0)
				SmartRefreshAllViews();
		}

		/// <summary>Starts recording changes as one undoable step; transactions nest.</summary>
		public void StartTransaction(string description)
		{
			m_HistoryService.StartTransaction(description);
		}

		/// <summary>Ends the transaction; the outermost one enters the undo history.</summary>
		public bool Commit()
		{
			return m_HistoryService.Commit();
		}

		/// <summary>Restores what the open transaction changed and drops it.</summary>
		public void Rollback()
		{
			m_HistoryService.Rollback();
		}

		/// <summary>Asks the views showing this document to repaint what changed.</summary>
		public void SmartRefreshAllViews()
		{
			foreach(object view in m_Views.ToArray())
			{
				System.Windows.Forms.Control control = view as System.Windows.Forms.Control;
				if(control != null && !control.IsDisposed)
					control.Invalidate();
			}
		}
	}

	/// <summary>A drawing: a document with layers, the active one receiving new shapes.</summary>
	[Serializable]
	public class NDrawingDocument : NDocument
	{
		internal NLayerCollection m_Layers = new NLayerCollection();
		internal NLayer m_ActiveLayer;

		public NDrawingDocument()
		{
			NLayer layer = new NLayer();
			layer.Name = "Layer 1";
			layer.m_Parent = this;
			m_Layers.Add(layer);
			m_ActiveLayer = layer;
		}

		public NLayerCollection Layers { get { return m_Layers; } }

		public NLayer ActiveLayer { get { return m_ActiveLayer; } set { m_ActiveLayer = value; } }

		/// <summary>The steps and page settings of the drawing.</summary>
		public NDrawingDocumentSettings Settings { get { return m_Settings; } }

		/// <summary>The page the drawing is laid out on, at the origin.</summary>
		public NRectangleF Bounds
		{
			get { return new NRectangleF(0, 0, m_Width, m_Height); }
		}

		public float Width { get { return m_Width; } set { m_Width = value; } }
		public float Height { get { return m_Height; } set { m_Height = value; } }

		internal NDrawingDocumentSettings m_Settings = new NDrawingDocumentSettings();
		internal float m_Width = 800;
		internal float m_Height = 600;
	}

	/// <summary>The steps the commands change a drawing by, and its page settings.</summary>
	[Serializable]
	[System.ComponentModel.TypeConverter(typeof(System.ComponentModel.ExpandableObjectConverter))]
	public class NDrawingDocumentSettings
	{
		public float HorizontalSpacingStep { get; set; } = 10;
		public float VerticalSpacingStep { get; set; } = 10;
		public float RotationStep { get; set; } = 90;
		public float NudgeLeft { get; set; } = 1;
		public float NudgeRight { get; set; } = 1;
		public float NudgeTop { get; set; } = 1;
		public float NudgeBottom { get; set; } = 1;
		public NPageSettings PageSettings { get; set; } = new NPageSettings();
	}

	/// <summary>Page settings: orientation and margins in hundredths of an inch.</summary>
	[Serializable]
	[System.ComponentModel.TypeConverter(typeof(System.ComponentModel.ExpandableObjectConverter))]
	public class NPageSettings
	{
		public bool Landscape { get; set; }
		public int MarginLeft { get; set; } = 100;
		public int MarginTop { get; set; } = 100;
		public int MarginRight { get; set; } = 100;
		public int MarginBottom { get; set; } = 100;

		public NPageSettings()
		{
		}

		public NPageSettings(System.Drawing.Printing.PageSettings pageSettings)
		{
			Landscape = pageSettings.Landscape;
			MarginLeft = pageSettings.Margins.Left;
			MarginTop = pageSettings.Margins.Top;
			MarginRight = pageSettings.Margins.Right;
			MarginBottom = pageSettings.Margins.Bottom;
		}

		/// <summary>Writes these settings to the printing page settings.</summary>
		public void Apply(System.Drawing.Printing.PageSettings pageSettings)
		{
			pageSettings.Landscape = Landscape;
			pageSettings.Margins = new System.Drawing.Printing.Margins(MarginLeft, MarginRight, MarginTop, MarginBottom);
		}

		/// <summary>Takes the values of other settings.</summary>
		public void InitFromPageSettings(NPageSettings other)
		{
			Landscape = other.Landscape;
			MarginLeft = other.MarginLeft;
			MarginTop = other.MarginTop;
			MarginRight = other.MarginRight;
			MarginBottom = other.MarginBottom;
		}
	}

	/// <summary>The information about a document.</summary>
	[Serializable]
	[System.ComponentModel.TypeConverter(typeof(System.ComponentModel.ExpandableObjectConverter))]
	public class NDocumentInfo
	{
		[NonSerialized]
		internal NDocument m_Document;
		internal string m_Title = "";

		public string Title
		{
			get { return m_Title; }
			set
			{
				m_Title = value;
				if(m_Document != null)
				{
					m_Document.m_bModified = true;
					m_Document.EventSinkService.RaiseNodeEvent("NodeAttributePropertyChanged", m_Document, new NNodeAttributePropertyEventArgs(m_Document, NDR.AttributeInfo + ".Title"));
				}
			}
		}
	}

	/// <summary>A library: a document of master shapes with a title.</summary>
	[Serializable]
	public class NLibraryDocument : NDocument
	{
		internal NDocumentInfo m_Info = new NDocumentInfo();
		internal NLayer m_Masters = new NLayer();

		public NLibraryDocument()
		{
			m_Info.m_Document = this;
			m_Masters.m_Parent = this;
		}

		public NDocumentInfo Info { get { return m_Info; } }

		/// <summary>The master shapes.</summary>
		public NLayer Masters { get { return m_Masters; } }
	}

	/// <summary>Limits the undo history.</summary>
	public class NElementHistoryService
	{
		internal int m_MaxUndoLevels = 100;

		public int MaxUndoLevels
		{
			get { return m_MaxUndoLevels; }
			set { m_MaxUndoLevels = value; }
		}
	}

	/// <summary>
	/// The document's history: a transaction records the first old value of each property that changes in
	/// it, and the new value when it is committed; undo sets the old values back, redo the new ones.
	/// </summary>
	public class NDocumentHistoryService : NElementHistoryService
	{
		private readonly NDocument m_Document;
		private readonly ArrayList m_Undo = new ArrayList();
		private readonly ArrayList m_Redo = new ArrayList();
		private NHistoryTransaction m_Current;
		private int m_Depth;
		private int m_PauseCount;

		internal NDocumentHistoryService(NDocument document)
		{
			m_Document = document;
		}

		public bool IsPaused { get { return m_PauseCount > 0; } }

		public bool CanUndo()
		{
			return m_Undo.Count > 0 && m_Current == null;
		}

		public bool CanRedo()
		{
			return m_Redo.Count > 0 && m_Current == null;
		}

		/// <summary>The descriptions of the undoable steps, the latest last.</summary>
		public string[] UndoDescriptions
		{
			get
			{
				string[] result = new string[m_Undo.Count];
				for(int i = 0; i < m_Undo.Count; i++)
					result[i] = ((NHistoryTransaction)m_Undo[i]).Description;
				return result;
			}
		}

		/// <summary>Stops recording until Resume.</summary>
		public void Pause()
		{
			m_PauseCount++;
		}

		public void Resume()
		{
			if(m_PauseCount > 0)
				m_PauseCount--;
		}

		public void Undo()
		{
			if(!CanUndo())
				return;

			NHistoryTransaction transaction = (NHistoryTransaction)m_Undo[m_Undo.Count - 1];
			m_Undo.RemoveAt(m_Undo.Count - 1);
			transaction.Undo();
			m_Redo.Add(transaction);
			m_Document.m_bModified = true;
			m_Document.m_EventSinkService.OnDocumentModified();
			m_Document.SmartRefreshAllViews();
		}

		public void Redo()
		{
			if(!CanRedo())
				return;

			NHistoryTransaction transaction = (NHistoryTransaction)m_Redo[m_Redo.Count - 1];
			m_Redo.RemoveAt(m_Redo.Count - 1);
			transaction.Redo();
			m_Undo.Add(transaction);
			m_Document.m_bModified = true;
			m_Document.m_EventSinkService.OnDocumentModified();
			m_Document.SmartRefreshAllViews();
		}

		internal void StartTransaction(string description)
		{
			if(m_Depth++ == 0)
				m_Current = new NHistoryTransaction(description);
		}

		internal bool Commit()
		{
			if(m_Depth == 0)
				return false;
			if(--m_Depth > 0)
				return true;

			NHistoryTransaction transaction = m_Current;
			m_Current = null;
			if(transaction.Changes.Count == 0)
				return true;

			transaction.CaptureNewValues();
			m_Undo.Add(transaction);
			m_Document.m_EventSinkService.OnDocumentModified();
			while(m_Undo.Count > m_MaxUndoLevels && m_Undo.Count > 0)
				m_Undo.RemoveAt(0);
			m_Redo.Clear();
			m_Document.m_bModified = true;
			return true;
		}

		internal void Rollback()
		{
			if(m_Depth == 0)
				return;

			m_Depth = 0;
			NHistoryTransaction transaction = m_Current;
			m_Current = null;
			transaction.Undo();
		}

		internal void RecordChange(object owner, string property, object oldValue, Action<object> setter, Func<object> getter)
		{
			if(m_Current == null || m_PauseCount > 0)
				return;

			m_Current.Record(owner, property, oldValue, setter, getter);
		}
	}

	/// <summary>One undoable step.</summary>
	internal sealed class NHistoryTransaction
	{
		internal readonly string Description;
		internal readonly ArrayList Changes = new ArrayList();
		private readonly Hashtable m_Keys = new Hashtable();

		internal NHistoryTransaction(string description)
		{
			Description = description;
		}

		internal void Record(object owner, string property, object oldValue, Action<object> setter, Func<object> getter)
		{
			string key = System.Runtime.CompilerServices.RuntimeHelpers.GetHashCode(owner) + "." + property;
			ArrayList sameKey = (ArrayList)m_Keys[key];
			if(sameKey == null)
				m_Keys[key] = sameKey = new ArrayList();
			foreach(NPropertyChange existing in sameKey)
			{
				if(ReferenceEquals(existing.Owner, owner))
					return;
			}

			NPropertyChange change = new NPropertyChange(owner, oldValue, setter, getter);
			sameKey.Add(change);
			Changes.Add(change);
		}

		internal void CaptureNewValues()
		{
			foreach(NPropertyChange change in Changes)
				change.NewValue = change.Getter();
		}

		internal void Undo()
		{
			for(int i = Changes.Count - 1; i >= 0; i--)
			{
				NPropertyChange change = (NPropertyChange)Changes[i];
				change.Setter(change.OldValue);
			}
		}

		internal void Redo()
		{
			foreach(NPropertyChange change in Changes)
				change.Setter(change.NewValue);
		}
	}

	internal sealed class NPropertyChange
	{
		internal readonly object Owner;
		internal readonly object OldValue;
		internal readonly Action<object> Setter;
		internal readonly Func<object> Getter;
		internal object NewValue;

		internal NPropertyChange(object owner, object oldValue, Action<object> setter, Func<object> getter)
		{
			Owner = owner;
			OldValue = oldValue;
			Setter = setter;
			Getter = getter;
		}
	}

	/// <summary>The document's event sink: notifications can be paused.</summary>
	public class NDocumentEventSinkService
	{
		private readonly NDocument m_Document;
		private int m_PauseCount;

		internal NDocumentEventSinkService(NDocument document)
		{
			m_Document = document;
		}

		public bool IsPaused { get { return m_PauseCount > 0; } }

		public void Pause()
		{
			m_PauseCount++;
		}

		public void Resume()
		{
			if(m_PauseCount > 0)
				m_PauseCount--;
		}

		/// <summary>Raised when a change to the document is committed, undone or redone.</summary>
		public event DocumentEventHandler DocumentModified;

		/// <summary>Calls the handler when the named event happens to the node.</summary>
		public void AddNodeEventListener(string eventName, INNode node, Delegate handler)
		{
			m_Listeners.Add(new object[] { eventName, node, handler });
		}

		public void RemoveNodeEventListener(string eventName, INNode node, Delegate handler)
		{
			for(int i = m_Listeners.Count - 1; i >= 0; i--)
			{
				object[] listener = (object[])m_Listeners[i];
				if((string)listener[0] == eventName && listener[1] == node && Equals(listener[2], handler))
					m_Listeners.RemoveAt(i);
			}
		}

		internal void RaiseNodeEvent(string eventName, INNode node, EventArgs args)
		{
			if(IsPaused)
				return;
			foreach(object[] listener in m_Listeners.ToArray())
			{
				if((string)listener[0] == eventName && listener[1] == node)
					((Delegate)listener[2]).DynamicInvoke(args);
			}
		}

		internal void OnDocumentModified()
		{
			if(!IsPaused && DocumentModified != null)
				DocumentModified(new NDocumentEventArgs(m_Document));
		}

		private readonly ArrayList m_Listeners = new ArrayList();
	}

	/// <summary>Data of a document event.</summary>
	public class NDocumentEventArgs : EventArgs
	{
		private readonly NDocument m_Document;

		public NDocumentEventArgs(NDocument document)
		{
			m_Document = document;
		}

		public NDocument Document { get { return m_Document; } }
	}

	/// <summary>Data of a document event that can be cancelled.</summary>
	public class NDocumentCancelEventArgs : NDocumentEventArgs
	{
		public NDocumentCancelEventArgs(NDocument document) : base(document)
		{
		}

		public bool Cancel { get; set; }
	}

	public delegate void DocumentEventHandler(NDocumentEventArgs args);
	public delegate void DocumentCancelEventHandler(NDocumentCancelEventArgs args);

	/// <summary>Data of an event about a node attribute.</summary>
	public class NNodeAttributeEventArgs : EventArgs
	{
		private readonly INNode m_Node;
		private readonly string m_AttributeName;

		public NNodeAttributeEventArgs(INNode node, string attributeName)
		{
			m_Node = node;
			m_AttributeName = attributeName;
		}

		public INNode Node { get { return m_Node; } }
		public string AttributeName { get { return m_AttributeName; } }
	}

	/// <summary>Data of an event about a property of a node attribute.</summary>
	public class NNodeAttributePropertyEventArgs : NNodeAttributeEventArgs
	{
		public NNodeAttributePropertyEventArgs(INNode node, string attributeName) : base(node, attributeName)
		{
		}
	}

	public delegate void NodeAttributeEventHandler(NNodeAttributeEventArgs args);
	public delegate void NodeAttributePropertyEventHandler(NNodeAttributePropertyEventArgs args);

	/// <summary>Attribute names.</summary>
	public sealed class NDR
	{
		public const string AttributeInfo = "Info";
	}

	/// <summary>Type used to load the diagram assembly.</summary>
	public class NDiagramLoadAssemblyType
	{
	}
}

namespace Nevron.Diagram.Filters
{
	using Nevron.Filters;

	/// <summary>The filters the layouts and commands select nodes with.</summary>
	public static class NFilters
	{
		/// <summary>Boundable nodes whose bounds are finite numbers.</summary>
		public static readonly NFilter ValidBounds = new NDelegateFilter(delegate(object obj)
		{
			INBoundable boundable = obj as INBoundable;
			if(boundable == null)
				return false;
			NRectangleF b = boundable.Bounds;
			return IsFinite(b.X) && IsFinite(b.Y) && IsFinite(b.Width) && IsFinite(b.Height) && b.Width >= 0 && b.Height >= 0;
		});

		/// <summary>Elements whose protection does not forbid moving along X.</summary>
		public static readonly NFilter PermissionMoveX = new NDelegateFilter(delegate(object obj)
		{
			INDiagramElement element = obj as INDiagramElement;
			return element != null && !element.Protection.MoveX;
		});

		/// <summary>Elements whose protection does not forbid moving along Y.</summary>
		public static readonly NFilter PermissionMoveY = new NDelegateFilter(delegate(object obj)
		{
			INDiagramElement element = obj as INDiagramElement;
			return element != null && !element.Protection.MoveY;
		});

		/// <summary>2D shapes.</summary>
		public static readonly NFilter Shape2D = new NDelegateFilter(delegate(object obj)
		{
			NShape shape = obj as NShape;
			return shape != null && !shape.Is1D;
		});

		/// <summary>Shapes that can be vertices of a graph: the 2D shapes.</summary>
		public static readonly NFilter GraphVertex = Shape2D;

		/// <summary>Shapes that can be edges of a graph: the 1D shapes.</summary>
		public static readonly NFilter GraphEdge = new NDelegateFilter(delegate(object obj)
		{
			NShape shape = obj as NShape;
			return shape != null && shape.Is1D;
		});

		private static bool IsFinite(float value)
		{
			return !float.IsNaN(value) && !float.IsInfinity(value);
		}
	}
}

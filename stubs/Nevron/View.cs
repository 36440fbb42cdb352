// Stand-in for the diagram core's WinForms views (namespace Nevron.Diagram.WinForm, enums in
// Nevron.Diagram): a drawing view that paints its document's shapes and connectors at its zoom, selects the
// shape clicked, keeps the tools, grid, rulers, guidelines, ports and snap flags, zoom and view layout that
// the commands set, and cuts, copies, pastes and deletes the selection; a library view; the pan and zoom
// control. Tools are named switches: they do not create shapes with the mouse.
using System;
using System.Collections;
using System.Drawing;
using System.Windows.Forms;

using Nevron.Dom;
using Nevron.GraphicsCore;
using Nevron.Reflection;
using Nevron.UI.WinForm.Controls;

namespace Nevron.Diagram
{
	/// <summary>
	/// The drawing and library views share one static clipboard list. Copy deep-clones the selected
	/// 2D shapes, gives each clone an empty connector list and relinks group children to their
	/// group, and Paste clones those copies again into the view's target layer inside a "Paste"
	/// transaction, 10 units right and down, before selecting them. A selection change only
	/// invalidates the control. Painting scales the graphics by ScaleX and ScaleY, which return the
	/// stored zoom in the Normal layout and otherwise derive it from the client size over the
	/// document size. A new tool list has the pointer tools enabled and the creation and connector
	/// tools disabled.
	/// </summary>
	public enum ViewLayout
	{
		Normal,
		Fit,
		Stretch,
		StretchToWidth,
		StretchToHeight
	}

	public enum GridStyle
	{
		MajorLines,
		MajorMinorLines,
		MajorDots,
		Interlaced,
		InterlacedHorizontally,
		InterlacedVertically
	}

	public enum ConnectorType
	{
		Line,
		Bezier,
		SingleArrow,
		DoubleArrow,
		Step2FirstHorizontal,
		Step2FirstVertical,
		Step3FirstHorizontal,
		Step3FirstVertical,
		DynamicHV,
		DynamicPolyline,
		DynamicCurve
	}
}

namespace Nevron.Diagram.WinForm
{
	/// <summary>Fills a context menu for a view or a library.</summary>
	public delegate void BuildContextMenu(NContextMenu contextMenu, object target);

	/// <summary>The texts a view gives its status bar.</summary>
	public class NStatusBarInfo
	{
		public string Primary { get; set; } = "";
		public string Secondary { get; set; } = "";
		public string MousePosition { get; set; } = "";
		public string MeasurementUnit { get; set; } = "";
	}

	/// <summary>The names of the tools.</summary>
	public sealed class NDWFR
	{
		public const string ToolSelector = "Selector";
		public const string ToolCreateGuideline = "Create Guideline";
		public const string ToolHandle = "Handle";
		public const string ToolMove = "Move";
		public const string ToolContextMenu = "Context Menu";
		public const string ToolKeyboard = "Keyboard";
		public const string ToolInplaceEdit = "Inplace Edit";
		public const string ToolMouseEventDelegator = "Mouse Event Delegator";
		public const string ToolCreateRectangle = "Create Rectangle";
		public const string ToolCreateEllipse = "Create Ellipse";
		public const string ToolCreateLine = "Create Line";
		public const string ToolCreateEllipticalArc = "Create Elliptical Arc";
		public const string ToolCreateCircularArc = "Create Circular Arc";
		public const string ToolCreatePolyline = "Create Polyline";
		public const string ToolCreatePolygon = "Create Polygon";
		public const string ToolCreateCurve = "Create Curve";
		public const string ToolCreateClosedCurve = "Create Closed Curve";
		public const string ToolCreateBezierCurve = "Create Bezier Curve";
		public const string ToolCreateText = "Create Text";
		public const string ToolPan = "Pan";
		public const string ToolCreateConnector = "Create Connector";

		internal static readonly string[] PointerTools = { ToolCreateGuideline, ToolHandle, ToolMove, ToolSelector, ToolContextMenu, ToolKeyboard, ToolInplaceEdit, ToolMouseEventDelegator };
		internal static readonly string[] CreateTools = { ToolCreateRectangle, ToolCreateEllipse, ToolCreateLine, ToolCreateEllipticalArc, ToolCreateCircularArc, ToolCreatePolyline, ToolCreatePolygon, ToolCreateCurve, ToolCreateClosedCurve, ToolCreateBezierCurve, ToolCreateText, ToolPan };
	}

	/// <summary>A named tool that is enabled or not.</summary>
	public class NTool
	{
		public NTool(string name)
		{
			Name = name;
		}

		public string Name { get; private set; }
		public bool Enabled { get; set; }
	}

	/// <summary>The tool that creates connectors of a type.</summary>
	public class NCreateConnectorTool : NTool
	{
		public NCreateConnectorTool() : base(NDWFR.ToolCreateConnector)
		{
		}

		public ConnectorType ConnectorType { get; set; } = ConnectorType.DynamicHV;
	}

	/// <summary>The tools of a view.</summary>
	public class NToolCollection : IEnumerable
	{
		private readonly ArrayList m_Tools = new ArrayList();

		internal NToolCollection()
		{
			foreach(string name in NDWFR.PointerTools)
				m_Tools.Add(new NTool(name) { Enabled = true });
			foreach(string name in NDWFR.CreateTools)
				m_Tools.Add(new NTool(name));
			m_Tools.Add(new NCreateConnectorTool());
		}

		public NTool GetToolByName(string name)
		{
			foreach(NTool tool in m_Tools)
			{
				if(tool.Name == name)
					return tool;
			}
			return null;
		}

		public bool IsToolEnabled(string name)
		{
			NTool tool = GetToolByName(name);
			return tool != null && tool.Enabled;
		}

		/// <summary>Enables the tool and disables all others.</summary>
		public void SingleEnableTool(string name)
		{
			SingleEnableTools(new string[] { name });
		}

		/// <summary>Enables the tools and disables all others.</summary>
		public void SingleEnableTools(string[] names)
		{
			foreach(NTool tool in m_Tools)
				tool.Enabled = Array.IndexOf(names, tool.Name) >= 0;
		}

		public IEnumerator GetEnumerator()
		{
			return m_Tools.GetEnumerator();
		}
	}

	/// <summary>The view's controller: its tools.</summary>
	public class NController
	{
		private readonly NToolCollection m_Tools = new NToolCollection();

		public NToolCollection Tools { get { return m_Tools; } }
	}

	/// <summary>What the view shows besides the shapes.</summary>
	public class NGlobalVisibility
	{
		public bool ShowGuidelines { get; set; } = true;
		public bool ShowPorts { get; set; } = true;
		public bool ShowShadows { get; set; } = true;
		public bool ShowArrowheads { get; set; } = true;
	}

	/// <summary>The view's grid.</summary>
	public class NGrid
	{
		public bool Visible { get; set; } = true;
		public GridStyle GridStyle { get; set; } = GridStyle.MajorLines;
		public NPointF Origin { get; set; } = NPointF.Empty;
		public NSizeF CellSize { get; set; } = new NSizeF(10, 10);

		/// <summary>The size of the grid cells in use: the cell size.</summary>
		public NSizeF GetUsedCellSize()
		{
			return CellSize;
		}
	}

	public class NRuler
	{
		public bool Visible { get; set; } = true;
	}

	/// <summary>What moved shapes snap to.</summary>
	public class NSnapTo
	{
		public bool Grid { get; set; } = true;
		public bool Guidelines { get; set; } = true;
		public bool Rulers { get; set; }
		public bool Rotation { get; set; } = true;
	}

	public class NSnapManager
	{
		private readonly NSnapTo m_SnapTo = new NSnapTo();

		public NSnapTo SnapTo { get { return m_SnapTo; } }
	}

	/// <summary>The view's events.</summary>
	public class NViewEventSinkService
	{
		public event DocumentCancelEventHandler DisplayedDocumentChanging;
		public event DocumentEventHandler DisplayedDocumentChanged;

		internal void OnChanging(NDocument document)
		{
			if(DisplayedDocumentChanging != null)
				DisplayedDocumentChanging(new NDocumentCancelEventArgs(document));
		}

		internal void OnChanged(NDocument document)
		{
			if(DisplayedDocumentChanged != null)
				DisplayedDocumentChanged(new NDocumentEventArgs(document));
		}
	}

	/// <summary>Base of the views: a control with a selection and the clipboard operations.</summary>
	public abstract class NView : Control, INNode
	{
		private static ArrayList s_Clipboard = new ArrayList();
		private readonly NSelection m_Selection;

		protected NView()
		{
			m_Selection = new NSelection(delegate { return DisplayedDocument; });
			m_Selection.SelectionChanged += delegate { Invalidate(); };
			SetStyle(ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer | ControlStyles.ResizeRedraw | ControlStyles.Selectable, true);
		}

		public NSelection Selection { get { return m_Selection; } }

		public INNode ParentNode { get { return null; } }

		/// <summary>The document the view shows.</summary>
		public abstract NDocument DisplayedDocument { get; }

		/// <summary>The layer pasted shapes go to, or null.</summary>
		protected abstract NLayer TargetLayer { get; }

		/// <summary>Fills the view's context menus.</summary>
		public event BuildContextMenu DelegateBuildContextMenu;

		/// <summary>A context menu for the target, filled by DelegateBuildContextMenu; null when it stays empty.</summary>
		public NContextMenu BuildContextMenu(object target)
		{
			NContextMenu menu = new NContextMenu();
			if(DelegateBuildContextMenu != null)
				DelegateBuildContextMenu(menu, target);
			return menu.MenuItems.Count == 0 ? null : menu;
		}

		public void SmartRefresh()
		{
			Invalidate();
		}

		public virtual bool CanCopy(NNodeList nodes)
		{
			return Movable(nodes).Count > 0;
		}

		/// <summary>Keeps copies of the 2D shapes on the view's clipboard.</summary>
		public virtual void Copy(NNodeList nodes)
		{
			ArrayList copies = new ArrayList();
			foreach(NShape shape in Movable(nodes))
				copies.Add(CloneShape(shape));
			s_Clipboard = copies;
		}

		public virtual bool CanPaste()
		{
			return s_Clipboard.Count > 0 && TargetLayer != null;
		}

		/// <summary>Adds copies of the clipboard's shapes, 10 further right and down, and selects them.</summary>
		public virtual void Paste()
		{
			NLayer layer = TargetLayer;
			NDocument document = DisplayedDocument;
			if(!CanPaste() || document == null)
				return;
			NNodeList pasted = new NNodeList();
			document.StartTransaction("Paste");
			foreach(NShape shape in s_Clipboard)
			{
				NShape copy = CloneShape(shape);
				NRectangleF b = copy.Bounds;
				b.Translate(10, 10);
				copy.m_Parent = null;
				layer.AddChild(copy);
				copy.Bounds = b;
				pasted.Add(copy);
			}
			document.Commit();
			m_Selection.SingleSelect(pasted);
		}

		public virtual bool CanDelete(NNodeList nodes)
		{
			foreach(INNode node in nodes)
			{
				NDiagramElement element = node as NDiagramElement;
				if(element != null && element.ParentNode is NLayer && !element.Protection.Delete)
					return true;
			}
			return false;
		}

		/// <summary>Removes the nodes from their layers, as one undoable step.</summary>
		public virtual void Delete(NNodeList nodes)
		{
			NDocument document = DisplayedDocument;
			if(!CanDelete(nodes) || document == null)
				return;
			document.StartTransaction("Delete");
			foreach(INNode node in nodes)
			{
				NDiagramElement element = node as NDiagramElement;
				NLayer layer = element == null ? null : element.ParentNode as NLayer;
				if(layer != null && !element.Protection.Delete)
					layer.RemoveChild(element);
			}
			document.Commit();
			m_Selection.DeselectAll();
		}

		public virtual bool CanCut(NNodeList nodes)
		{
			return CanCopy(nodes) && CanDelete(nodes);
		}

		public virtual void Cut(NNodeList nodes)
		{
			if(!CanCut(nodes))
				return;
			Copy(nodes);
			Delete(nodes);
		}

		private static ArrayList Movable(NNodeList nodes)
		{
			ArrayList shapes = new ArrayList();
			foreach(INNode node in nodes)
			{
				NShape shape = node as NShape;
				if(shape != null && !shape.Is1D)
					shapes.Add(shape);
			}
			return shapes;
		}

		private static NShape CloneShape(NShape shape)
		{
			NShape copy = (NShape)NReflector.DeepClone(shape);
			FixUp(copy);
			return copy;
		}

		private static void FixUp(NShape shape)
		{
			shape.m_Connectors = new ArrayList();
			NGroup group = shape as NGroup;
			if(group == null)
				return;
			group.m_Shapes.m_Parent = group;
			foreach(NShape child in group.m_Shapes.m_Children)
			{
				child.m_Parent = group.m_Shapes;
				FixUp(child);
			}
		}
	}

	/// <summary>A view of a drawing document.</summary>
	public class NDrawingView : NView
	{
		private NDrawingDocument m_Document;
		private readonly NController m_Controller = new NController();
		private readonly NGlobalVisibility m_GlobalVisibility = new NGlobalVisibility();
		private readonly NGrid m_Grid = new NGrid();
		private readonly NRuler m_HorizontalRuler = new NRuler();
		private readonly NRuler m_VerticalRuler = new NRuler();
		private readonly NSnapManager m_SnapManager = new NSnapManager();
		private readonly NViewEventSinkService m_EventSinkService = new NViewEventSinkService();
		private ViewLayout m_ViewLayout = ViewLayout.Normal;
		private float m_Zoom = 1;
		private NPointF m_MousePosition;

		public NDrawingView()
		{
			BackColor = Color.White;
		}

		public NDrawingDocument Document
		{
			get { return m_Document; }
			set
			{
				if(m_Document == value)
					return;
				m_EventSinkService.OnChanging(m_Document);
				if(m_Document != null)
					m_Document.m_Views.Remove(this);
				m_Document = value;
				if(m_Document != null)
					m_Document.m_Views.Add(this);
				Selection.DeselectAll();
				m_EventSinkService.OnChanged(m_Document);
				Invalidate();
			}
		}

		public override NDocument DisplayedDocument { get { return m_Document; } }

		protected override NLayer TargetLayer { get { return m_Document == null ? null : m_Document.ActiveLayer; } }

		public NController Controller { get { return m_Controller; } }
		public NGlobalVisibility GlobalVisibility { get { return m_GlobalVisibility; } }
		public NGrid Grid { get { return m_Grid; } }
		public NRuler HorizontalRuler { get { return m_HorizontalRuler; } }
		public NRuler VerticalRuler { get { return m_VerticalRuler; } }
		public NSnapManager SnapManager { get { return m_SnapManager; } }
		public NViewEventSinkService EventSinkService { get { return m_EventSinkService; } }

		/// <summary>How the drawing is scaled to the view; Normal uses the zoom.</summary>
		public ViewLayout ViewLayout
		{
			get { return m_ViewLayout; }
			set
			{
				m_ViewLayout = value;
				Invalidate();
			}
		}

		/// <summary>The horizontal scale from drawing to view.</summary>
		public float ScaleX { get { return Scale(true); } }

		/// <summary>The vertical scale from drawing to view.</summary>
		public float ScaleY { get { return Scale(false); } }

		public float SceneScaleToDeviceX { get { return ScaleX; } }
		public float SceneScaleToDeviceY { get { return ScaleY; } }

		/// <summary>Shows the drawing at the scale, in the Normal view layout.</summary>
		public void Zoom(float scale)
		{
			if(scale <= 0)
				return;
			m_Zoom = scale;
			ViewLayout = ViewLayout.Normal;
		}

		public void ZoomIn()
		{
			Zoom(ScaleX * 1.25f);
		}

		public void ZoomOut()
		{
			Zoom(ScaleX / 1.25f);
		}

		public void Fit()
		{
			ViewLayout = ViewLayout.Fit;
		}

		public void Stretch()
		{
			ViewLayout = ViewLayout.Stretch;
		}

		public void StretchToWidth()
		{
			ViewLayout = ViewLayout.StretchToWidth;
		}

		public void StretchToHeight()
		{
			ViewLayout = ViewLayout.StretchToHeight;
		}

		/// <summary>After a command's transaction: the batches are rebuilt and the view repainted.</summary>
		public void ProcessTransactionResult(NTransactionResult result)
		{
			if(result == null)
				return;
			Selection.InvalidateBatches();
			SmartRefresh();
		}

		public void UpdateStatusBarInfo(NStatusBarInfo info)
		{
			int count = Selection.Count;
			info.Primary = count == 0 ? "Ready" : count + (count == 1 ? " node selected" : " nodes selected");
			info.Secondary = "Zoom: " + Math.Round(ScaleX * 100) + "%";
			info.MousePosition = "X: " + Math.Round(m_MousePosition.X) + " Y: " + Math.Round(m_MousePosition.Y);
			info.MeasurementUnit = m_Document == null ? "" : m_Document.MeasurementUnit.Name;
		}

		/// <summary>The topmost 2D shape of the active layer at the drawing point, or null.</summary>
		public NShape HitTest(NPointF point)
		{
			if(m_Document == null)
				return null;
			NNodeList children = m_Document.ActiveLayer.Children;
			for(int i = children.Count - 1; i >= 0; i--)
			{
				NShape shape = children[i] as NShape;
				if(shape != null && !shape.Is1D && shape.Bounds.Contains(point))
					return shape;
			}
			return null;
		}

		protected override void OnMouseMove(MouseEventArgs e)
		{
			base.OnMouseMove(e);
			m_MousePosition = new NPointF(e.X / ScaleX, e.Y / ScaleY);
		}

		protected override void OnMouseDown(MouseEventArgs e)
		{
			base.OnMouseDown(e);
			Focus();
			NShape shape = HitTest(new NPointF(e.X / ScaleX, e.Y / ScaleY));
			if(e.Button == MouseButtons.Left)
			{
				if(shape == null)
					Selection.DeselectAll();
				else if((ModifierKeys & Keys.Shift) != 0)
					Selection.Select(shape);
				else
					Selection.SingleSelect(shape);
			}
			else if(e.Button == MouseButtons.Right)
			{
				NContextMenu menu = BuildContextMenu(this);
				if(menu != null)
					menu.Show(this, e.Location);
			}
		}

		protected override void OnPaint(PaintEventArgs e)
		{
			base.OnPaint(e);
			if(m_Document == null)
				return;
			Graphics g = e.Graphics;
			g.Clear(m_Document.BackgroundStyle.FillStyle.Color);
			g.ScaleTransform(ScaleX, ScaleY);
			if(m_Grid.Visible)
			{
				using(Pen pen = new Pen(Color.Gainsboro, 0))
				{
					NRectangleF page = m_Document.Bounds;
					NSizeF cell = m_Grid.CellSize;
					for(float x = m_Grid.Origin.X; x <= page.Right && cell.Width > 0; x += cell.Width * 5)
						g.DrawLine(pen, x, page.Y, x, page.Bottom);
					for(float y = m_Grid.Origin.Y; y <= page.Bottom && cell.Height > 0; y += cell.Height * 5)
						g.DrawLine(pen, page.X, y, page.Right, y);
				}
			}
			foreach(NLayer layer in m_Document.Layers)
				PaintNodes(g, layer.Children, Selection);
		}

		/// <summary>Paints the shapes and connectors; the selected ones get a dashed frame.</summary>
		internal static void PaintNodes(Graphics g, NNodeList nodes, NSelection selection)
		{
			foreach(INNode node in nodes)
			{
				NShape shape = node as NShape;
				if(shape == null)
					continue;
				NGroup group = shape as NGroup;
				if(group != null)
				{
					PaintNodes(g, group.Shapes, selection);
					continue;
				}
				NStrokeStyle stroke = shape.ComposeStrokeStyle();
				using(Pen pen = new Pen(stroke.Color, stroke.Width))
				{
					NConnector connector = shape as NConnector;
					if(connector != null)
					{
						g.DrawLine(pen, connector.StartPoint.X, connector.StartPoint.Y, connector.EndPoint.X, connector.EndPoint.Y);
					}
					else
					{
						NRectangleF b = shape.Bounds;
						using(Brush brush = new SolidBrush(shape.ComposeFillStyle().Color))
							g.FillRectangle(brush, b.X, b.Y, b.Width, b.Height);
						g.DrawRectangle(pen, b.X, b.Y, b.Width, b.Height);
						if(!string.IsNullOrEmpty(shape.Name))
						{
							NTextStyle text = shape.ComposeTextStyle();
							using(Font font = new Font(text.FontStyle.Name, text.FontStyle.Size, text.FontStyle.Style))
								g.DrawString(shape.Name, font, Brushes.Black, b.X + 2, b.Y + 2);
						}
					}
				}
				if(selection != null && selection.IsSelected(shape))
				{
					NRectangleF b = shape.Bounds;
					using(Pen pen = new Pen(Color.RoyalBlue, 0) { DashStyle = System.Drawing.Drawing2D.DashStyle.Dash })
						g.DrawRectangle(pen, b.X - 2, b.Y - 2, b.Width + 4, b.Height + 4);
				}
			}
		}

		private float Scale(bool x)
		{
			if(m_Document == null || m_ViewLayout == ViewLayout.Normal)
				return m_Zoom;
			float sx = ClientSize.Width / Math.Max(1, m_Document.Width);
			float sy = ClientSize.Height / Math.Max(1, m_Document.Height);
			switch(m_ViewLayout)
			{
				case ViewLayout.Fit:
					return Math.Min(sx, sy);
				case ViewLayout.StretchToWidth:
					return sx;
				case ViewLayout.StretchToHeight:
					return sy;
				default:
					return x ? sx : sy;
			}
		}
	}

	/// <summary>A view of a library document: its master shapes in a list.</summary>
	public class NLibraryView : NView
	{
		private NLibraryDocument m_Document;

		public NLibraryView()
		{
			BackColor = Color.White;
		}

		public NLibraryDocument Document
		{
			get { return m_Document; }
			set
			{
				if(m_Document != null)
					m_Document.m_Views.Remove(this);
				m_Document = value;
				if(m_Document != null)
					m_Document.m_Views.Add(this);
				Selection.DeselectAll();
				Invalidate();
			}
		}

		public override NDocument DisplayedDocument { get { return m_Document; } }

		protected override NLayer TargetLayer { get { return m_Document == null ? null : m_Document.Masters; } }

		protected override void OnPaint(PaintEventArgs e)
		{
			base.OnPaint(e);
			if(m_Document == null)
				return;
			int y = 4;
			foreach(INNode node in m_Document.Masters.Children)
			{
				e.Graphics.DrawString(node.ToString(), Font, Brushes.Black, 4, y);
				y += Font.Height + 4;
			}
		}
	}

	/// <summary>A small overview of a view: shows nothing here but keeps its view.</summary>
	public class NPanAndZoomControl : Control
	{
		public NDrawingView View { get; set; }
	}

	/// <summary>Type used to load the WinForms diagram assembly.</summary>
	public class NDiagramWinFormLoadAssemblyType
	{
	}
}

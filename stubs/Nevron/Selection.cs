// Stand-in for the diagram core's selection and batch operations (namespaces Nevron.Diagram and
// Nevron.Diagram.Batches): a view's selection with an anchor node and a time stamp that changes with it,
// group and composite shapes, and the batches that align, space, size, move, turn, reorder, compose and
// format the selected shapes, each as one undoable transaction of the document.
using System;
using System.Collections;

using Nevron.Dom;
using Nevron.GraphicsCore;
using Nevron.Diagram.Batches;

namespace Nevron.Diagram
{
	/// <summary>The outcome of a document transaction.</summary>
	public class NTransactionResult
	{
		private readonly bool m_Succeeded;
		private readonly string m_Description;

		public NTransactionResult(bool succeeded, string description)
		{
			m_Succeeded = succeeded;
			m_Description = description;
		}

		public bool Succeeded { get { return m_Succeeded; } }
		public string Description { get { return m_Description; } }

		internal static readonly NTransactionResult Failed = new NTransactionResult(false, "");
	}

	/// <summary>A shape made of other shapes, which keep their identity.</summary>
	[Serializable]
	public class NGroup : NShape
	{
		internal NLayer m_Shapes = new NLayer();

		public NGroup()
		{
			m_Shapes.m_Parent = this;
		}

		/// <summary>The shapes of the group.</summary>
		public NNodeList Shapes { get { return m_Shapes.Children; } }

		public override NRectangleF Bounds
		{
			get
			{
				NRectangleF union = NRectangleF.Empty;
				for(int i = 0; i < m_Shapes.m_Children.Count; i++)
				{
					NRectangleF b = ((NShape)m_Shapes.m_Children[i]).Bounds;
					union = i == 0 ? b : NRectangleF.Union(union, b);
				}
				return union;
			}
			set
			{
				// the shapes keep their place and size relative to the group's bounds
				NRectangleF old = Bounds;
				float sx = old.Width == 0 ? 1 : value.Width / old.Width;
				float sy = old.Height == 0 ? 1 : value.Height / old.Height;
				foreach(NShape shape in m_Shapes.m_Children)
				{
					NRectangleF b = shape.Bounds;
					shape.Bounds = new NRectangleF(value.X + (b.X - old.X) * sx, value.Y + (b.Y - old.Y) * sy, b.Width * sx, b.Height * sy);
				}
			}
		}
	}

	/// <summary>A shape composed of other shapes into one.</summary>
	[Serializable]
	public class NCompositeShape : NGroup
	{
	}

	/// <summary>The selected nodes of a view; the first one selected is the anchor.</summary>
	public class NSelection
	{
		private readonly NNodeList m_Nodes = new NNodeList();
		private DateTime m_BatchTimeStamp = DateTime.Now;
		private Hashtable m_Batches = new Hashtable();
		private readonly Func<NDocument> m_GetDocument;

		public NSelection(Func<NDocument> getDocument)
		{
			m_GetDocument = getDocument;
		}

		/// <summary>Raised when the selected nodes change.</summary>
		public event EventHandler SelectionChanged;

		/// <summary>A copy of the selected nodes.</summary>
		public NNodeList Nodes
		{
			get
			{
				NNodeList list = new NNodeList();
				list.AddRange(m_Nodes);
				return list;
			}
		}

		public int Count { get { return m_Nodes.Count; } }

		/// <summary>The node the batches align and size to: the first selected.</summary>
		public INNode AnchorNode { get { return m_Nodes.Count == 0 ? null : m_Nodes[0]; } }

		/// <summary>Changes whenever the selection or the document changes, so cached states can be rebuilt.</summary>
		public DateTime BatchTimeStamp { get { return m_BatchTimeStamp; } }

		public bool IsSelected(INNode node)
		{
			return m_Nodes.Contains(node);
		}

		public void SingleSelect(INNode node)
		{
			m_Nodes.Clear();
			if(node != null)
				m_Nodes.Add(node);
			OnChanged();
		}

		public void SingleSelect(NNodeList nodes)
		{
			m_Nodes.Clear();
			m_Nodes.AddRange(nodes);
			OnChanged();
		}

		public void Select(INNode node)
		{
			if(node == null || m_Nodes.Contains(node))
				return;
			m_Nodes.Add(node);
			OnChanged();
		}

		public void Deselect(INNode node)
		{
			m_Nodes.Remove(node);
			OnChanged();
		}

		public void DeselectAll()
		{
			m_Nodes.Clear();
			OnChanged();
		}

		/// <summary>Drops the cached batches and moves the time stamp on.</summary>
		public void InvalidateBatches()
		{
			m_Batches = new Hashtable();
			DateTime now = DateTime.Now;
			m_BatchTimeStamp = now > m_BatchTimeStamp ? now : m_BatchTimeStamp.AddTicks(1);
		}

		public NBatchLayout BatchLayout { get { return (NBatchLayout)Batch(typeof(NBatchLayout)); } }
		public NBatchFormat BatchFormat { get { return (NBatchFormat)Batch(typeof(NBatchFormat)); } }
		public NBatchAction BatchAction { get { return (NBatchAction)Batch(typeof(NBatchAction)); } }
		public NBatchReorder BatchReorder { get { return (NBatchReorder)Batch(typeof(NBatchReorder)); } }
		public NBatchTransform BatchTransform { get { return (NBatchTransform)Batch(typeof(NBatchTransform)); } }
		public NBatchTranslate BatchTranslate { get { return (NBatchTranslate)Batch(typeof(NBatchTranslate)); } }
		public NBatchCompose BatchCompose { get { return (NBatchCompose)Batch(typeof(NBatchCompose)); } }
		public NBatchDecompose BatchDecompose { get { return (NBatchDecompose)Batch(typeof(NBatchDecompose)); } }
		public NBatchGroup BatchGroup { get { return (NBatchGroup)Batch(typeof(NBatchGroup)); } }
		public NBatchUngroup BatchUngroup { get { return (NBatchUngroup)Batch(typeof(NBatchUngroup)); } }

		private NBatch Batch(Type type)
		{
			NBatch batch = (NBatch)m_Batches[type];
			if(batch == null)
			{
				batch = (NBatch)Activator.CreateInstance(type, new object[] { m_GetDocument() });
				batch.Build(m_Nodes);
				m_Batches[type] = batch;
			}
			return batch;
		}

		private void OnChanged()
		{
			InvalidateBatches();
			if(SelectionChanged != null)
				SelectionChanged(this, EventArgs.Empty);
		}
	}
}

namespace Nevron.Diagram.Batches
{
	/// <summary>An operation on a set of nodes, run as one transaction of their document.</summary>
	public abstract class NBatch
	{
		protected readonly NDocument m_Document;
		protected readonly ArrayList m_Nodes = new ArrayList();

		protected NBatch(NDocument document)
		{
			m_Document = document;
		}

		/// <summary>Takes the nodes the batch works on.</summary>
		public virtual void Build(NNodeList nodes)
		{
			m_Nodes.Clear();
			foreach(INNode node in nodes)
				m_Nodes.Add(node);
		}

		/// <summary>The selected shapes that are not connectors.</summary>
		protected ArrayList Shapes2D(bool movableOnly)
		{
			ArrayList shapes = new ArrayList();
			foreach(object node in m_Nodes)
			{
				NShape shape = node as NShape;
				if(shape == null || shape.Is1D)
					continue;
				if(movableOnly && (shape.Protection.MoveX || shape.Protection.MoveY))
					continue;
				shapes.Add(shape);
			}
			return shapes;
		}

		/// <summary>Runs the change as one transaction; no change, no transaction.</summary>
		protected NTransactionResult Run(string description, Action change)
		{
			if(m_Document == null)
				return NTransactionResult.Failed;

			m_Document.StartTransaction(description);
			try
			{
				change();
			}
			catch
			{
				m_Document.Rollback();
				throw;
			}
			m_Document.Commit();
			return new NTransactionResult(true, description);
		}

		protected static NRectangleF Union(ArrayList shapes)
		{
			NRectangleF union = NRectangleF.Empty;
			for(int i = 0; i < shapes.Count; i++)
			{
				NRectangleF b = ((NShape)shapes[i]).Bounds;
				union = i == 0 ? b : NRectangleF.Union(union, b);
			}
			return union;
		}

		protected static void MoveTo(NShape shape, float x, float y)
		{
			NRectangleF b = shape.Bounds;
			shape.Bounds = new NRectangleF(x, y, b.Width, b.Height);
		}
	}

	/// <summary>Aligns, spaces and sizes the selected 2D shapes.</summary>
	public class NBatchLayout : NBatch
	{
		public NBatchLayout(NDocument document) : base(document)
		{
		}

		public bool CanAlignHorizontally(INNode anchor, bool flag)
		{
			return anchor is NShape && Shapes2D(true).Count > 1;
		}

		/// <summary>Lines the shapes up with the anchor's left side, centre or right side.</summary>
		public NTransactionResult AlignHorizontally(INNode anchor, HorzAlign align, bool flag)
		{
			if(!CanAlignHorizontally(anchor, flag))
				return NTransactionResult.Failed;
			NRectangleF a = ((NShape)anchor).Bounds;
			return Run("Align horizontally", delegate
			{
				foreach(NShape shape in Shapes2D(true))
				{
					NRectangleF b = shape.Bounds;
					float x = align == HorzAlign.Left ? a.X : align == HorzAlign.Right ? a.Right - b.Width : a.Center.X - b.Width / 2;
					MoveTo(shape, x, b.Y);
				}
			});
		}

		public bool CanAlignVertically(INNode anchor, bool flag)
		{
			return CanAlignHorizontally(anchor, flag);
		}

		/// <summary>Lines the shapes up with the anchor's top, middle or bottom.</summary>
		public NTransactionResult AlignVertically(INNode anchor, VertAlign align, bool flag)
		{
			if(!CanAlignVertically(anchor, flag))
				return NTransactionResult.Failed;
			NRectangleF a = ((NShape)anchor).Bounds;
			return Run("Align vertically", delegate
			{
				foreach(NShape shape in Shapes2D(true))
				{
					NRectangleF b = shape.Bounds;
					float y = align == VertAlign.Top ? a.Y : align == VertAlign.Bottom ? a.Bottom - b.Height : a.Center.Y - b.Height / 2;
					MoveTo(shape, b.X, y);
				}
			});
		}

		public bool CanAlignToGrid(NPointF origin, NSizeF cellSize, bool flag)
		{
			return cellSize.Width > 0 && cellSize.Height > 0 && Shapes2D(true).Count > 0;
		}

		/// <summary>Moves the top left corner of each shape to the nearest grid point.</summary>
		public NTransactionResult AlignToGrid(NPointF origin, NSizeF cellSize, bool flag)
		{
			if(!CanAlignToGrid(origin, cellSize, flag))
				return NTransactionResult.Failed;
			return Run("Align to grid", delegate
			{
				foreach(NShape shape in Shapes2D(true))
				{
					NRectangleF b = shape.Bounds;
					MoveTo(shape, Snap(b.X, origin.X, cellSize.Width), Snap(b.Y, origin.Y, cellSize.Height));
				}
			});
		}

		public bool CanSizeToGrid(NPointF origin, NSizeF cellSize, bool flag)
		{
			return cellSize.Width > 0 && cellSize.Height > 0 && Shapes2D(false).Count > 0;
		}

		/// <summary>Makes the size of each shape a whole number of grid cells, at least one.</summary>
		public NTransactionResult SizeToGrid(NPointF origin, NSizeF cellSize, bool flag)
		{
			if(!CanSizeToGrid(origin, cellSize, flag))
				return NTransactionResult.Failed;
			return Run("Size to grid", delegate
			{
				foreach(NShape shape in Shapes2D(false))
				{
					NRectangleF b = shape.Bounds;
					float w = Math.Max(1, (float)Math.Round(b.Width / cellSize.Width)) * cellSize.Width;
					float h = Math.Max(1, (float)Math.Round(b.Height / cellSize.Height)) * cellSize.Height;
					shape.Bounds = new NRectangleF(b.X, b.Y, w, h);
				}
			});
		}

		public bool CanMakeSameWidth(INNode anchor, bool flag)
		{
			return anchor is NShape && Shapes2D(false).Count > 1;
		}

		public bool CanMakeSameHeight(INNode anchor, bool flag)
		{
			return CanMakeSameWidth(anchor, flag);
		}

		public bool CanMakeSameSize(INNode anchor, bool flag)
		{
			return CanMakeSameWidth(anchor, flag);
		}

		public NTransactionResult MakeSameWidth(INNode anchor, bool flag)
		{
			return MakeSame(anchor, true, false, "Make same width");
		}

		public NTransactionResult MakeSameHeight(INNode anchor, bool flag)
		{
			return MakeSame(anchor, false, true, "Make same height");
		}

		public NTransactionResult MakeSameSize(INNode anchor, bool flag)
		{
			return MakeSame(anchor, true, true, "Make same size");
		}

		public bool CanMakeHorizontalSpacingEqual()
		{
			return Shapes2D(true).Count > 2;
		}

		public bool CanMakeVerticalSpacingEqual()
		{
			return CanMakeHorizontalSpacingEqual();
		}

		/// <summary>Keeps the outer shapes and spreads the others so that the gaps between neighbours are equal.</summary>
		public NTransactionResult MakeHorizontalSpacingEqual()
		{
			return MakeSpacingEqual(true, "Make horizontal spacing equal");
		}

		public NTransactionResult MakeVerticalSpacingEqual()
		{
			return MakeSpacingEqual(false, "Make vertical spacing equal");
		}

		public bool CanIncreaseHorizontalSpacing(INNode anchor, float step)
		{
			return anchor is NShape && Shapes2D(true).Count > 1 && step > 0;
		}

		public bool CanDecreaseHorizontalSpacing(INNode anchor, float step)
		{
			return CanIncreaseHorizontalSpacing(anchor, step);
		}

		public bool CanIncreaseVerticalSpacing(INNode anchor, float step)
		{
			return CanIncreaseHorizontalSpacing(anchor, step);
		}

		public bool CanDecreaseVerticalSpacing(INNode anchor, float step)
		{
			return CanIncreaseHorizontalSpacing(anchor, step);
		}

		/// <summary>The anchor stays; each other shape moves away from it by the step times its distance in order.</summary>
		public NTransactionResult IncreaseHorizontalSpacing(INNode anchor, float step)
		{
			return ChangeSpacing(anchor, step, true, "Increase horizontal spacing");
		}

		public NTransactionResult DecreaseHorizontalSpacing(INNode anchor, float step)
		{
			return ChangeSpacing(anchor, -step, true, "Decrease horizontal spacing");
		}

		public NTransactionResult IncreaseVerticalSpacing(INNode anchor, float step)
		{
			return ChangeSpacing(anchor, step, false, "Increase vertical spacing");
		}

		public NTransactionResult DecreaseVerticalSpacing(INNode anchor, float step)
		{
			return ChangeSpacing(anchor, -step, false, "Decrease vertical spacing");
		}

		public bool CanRemoveHorizontalSpacing(INNode anchor)
		{
			return anchor is NShape && Shapes2D(true).Count > 1;
		}

		public bool CanRemoveVerticalSpacing(INNode anchor)
		{
			return CanRemoveHorizontalSpacing(anchor);
		}

		/// <summary>The anchor stays; the others are put side by side with no gap, in their order.</summary>
		public NTransactionResult RemoveHorizontalSpacing(INNode anchor)
		{
			return RemoveSpacing(anchor, true, "Remove horizontal spacing");
		}

		public NTransactionResult RemoveVerticalSpacing(INNode anchor)
		{
			return RemoveSpacing(anchor, false, "Remove vertical spacing");
		}

		public bool CanCenterInDocument()
		{
			return m_Document is NDrawingDocument && Shapes2D(true).Count > 0;
		}

		/// <summary>Moves the shapes together so that their common centre is at the page's centre.</summary>
		public NTransactionResult CenterInDocument(bool horizontally, bool vertically)
		{
			if(!CanCenterInDocument())
				return NTransactionResult.Failed;
			ArrayList shapes = Shapes2D(true);
			NPointF page = ((NDrawingDocument)m_Document).Bounds.Center;
			NPointF center = Union(shapes).Center;
			float dx = horizontally ? page.X - center.X : 0;
			float dy = vertically ? page.Y - center.Y : 0;
			return Run("Center in document", delegate
			{
				foreach(NShape shape in shapes)
				{
					NRectangleF b = shape.Bounds;
					MoveTo(shape, b.X + dx, b.Y + dy);
				}
			});
		}

		private static float Snap(float value, float origin, float cell)
		{
			return origin + (float)Math.Round((value - origin) / cell) * cell;
		}

		private NTransactionResult MakeSame(INNode anchor, bool width, bool height, string description)
		{
			if(!CanMakeSameWidth(anchor, false))
				return NTransactionResult.Failed;
			NRectangleF a = ((NShape)anchor).Bounds;
			return Run(description, delegate
			{
				foreach(NShape shape in Shapes2D(false))
				{
					NRectangleF b = shape.Bounds;
					shape.Bounds = new NRectangleF(b.X, b.Y, width ? a.Width : b.Width, height ? a.Height : b.Height);
				}
			});
		}

		private ArrayList Sorted(bool horizontal)
		{
			ArrayList shapes = Shapes2D(true);
			shapes.Sort(new PositionComparer(horizontal));
			return shapes;
		}

		private NTransactionResult MakeSpacingEqual(bool horizontal, string description)
		{
			if(!CanMakeHorizontalSpacingEqual())
				return NTransactionResult.Failed;
			ArrayList shapes = Sorted(horizontal);
			NRectangleF first = ((NShape)shapes[0]).Bounds;
			NRectangleF last = ((NShape)shapes[shapes.Count - 1]).Bounds;
			float total = horizontal ? last.Right - first.X : last.Bottom - first.Y;
			foreach(NShape shape in shapes)
				total -= horizontal ? shape.Bounds.Width : shape.Bounds.Height;
			float gap = total / (shapes.Count - 1);
			return Run(description, delegate
			{
				float next = horizontal ? first.Right + gap : first.Bottom + gap;
				for(int i = 1; i < shapes.Count - 1; i++)
				{
					NShape shape = (NShape)shapes[i];
					NRectangleF b = shape.Bounds;
					if(horizontal)
						MoveTo(shape, next, b.Y);
					else
						MoveTo(shape, b.X, next);
					next += (horizontal ? b.Width : b.Height) + gap;
				}
			});
		}

		private NTransactionResult ChangeSpacing(INNode anchor, float step, bool horizontal, string description)
		{
			if(!CanIncreaseHorizontalSpacing(anchor, Math.Abs(step)))
				return NTransactionResult.Failed;
			ArrayList shapes = Sorted(horizontal);
			int a = shapes.IndexOf(anchor);
			if(a < 0)
				a = 0;
			return Run(description, delegate
			{
				for(int i = 0; i < shapes.Count; i++)
				{
					NShape shape = (NShape)shapes[i];
					NRectangleF b = shape.Bounds;
					float d = (i - a) * step;
					if(horizontal)
						MoveTo(shape, b.X + d, b.Y);
					else
						MoveTo(shape, b.X, b.Y + d);
				}
			});
		}

		private NTransactionResult RemoveSpacing(INNode anchor, bool horizontal, string description)
		{
			if(!CanRemoveHorizontalSpacing(anchor))
				return NTransactionResult.Failed;
			ArrayList shapes = Sorted(horizontal);
			int a = Math.Max(0, shapes.IndexOf(anchor));
			return Run(description, delegate
			{
				for(int i = a + 1; i < shapes.Count; i++)
				{
					NRectangleF prev = ((NShape)shapes[i - 1]).Bounds;
					NShape shape = (NShape)shapes[i];
					if(horizontal)
						MoveTo(shape, prev.Right, shape.Bounds.Y);
					else
						MoveTo(shape, shape.Bounds.X, prev.Bottom);
				}
				for(int i = a - 1; i >= 0; i--)
				{
					NRectangleF next = ((NShape)shapes[i + 1]).Bounds;
					NShape shape = (NShape)shapes[i];
					NRectangleF b = shape.Bounds;
					if(horizontal)
						MoveTo(shape, next.X - b.Width, b.Y);
					else
						MoveTo(shape, b.X, next.Y - b.Height);
				}
			});
		}

		private sealed class PositionComparer : IComparer
		{
			private readonly bool m_Horizontal;

			internal PositionComparer(bool horizontal)
			{
				m_Horizontal = horizontal;
			}

			public int Compare(object x, object y)
			{
				NRectangleF a = ((NShape)x).Bounds, b = ((NShape)y).Bounds;
				return m_Horizontal ? a.X.CompareTo(b.X) : a.Y.CompareTo(b.Y);
			}
		}
	}

	/// <summary>Moves the selected shapes.</summary>
	public class NBatchTranslate : NBatch
	{
		public NBatchTranslate(NDocument document) : base(document)
		{
		}

		public bool CanTranslate(float dx, float dy, bool flag1, bool flag2)
		{
			if(Shapes2D(false).Count == 0 || (dx == 0 && dy == 0))
				return false;
			foreach(NShape shape in Shapes2D(false))
			{
				if((dx != 0 && shape.Protection.MoveX) || (dy != 0 && shape.Protection.MoveY))
					return false;
			}
			return true;
		}

		public NTransactionResult Translate(float dx, float dy, bool flag1, bool flag2)
		{
			if(!CanTranslate(dx, dy, flag1, flag2))
				return NTransactionResult.Failed;
			return Run("Translate", delegate
			{
				foreach(NShape shape in Shapes2D(false))
				{
					NRectangleF b = shape.Bounds;
					MoveTo(shape, b.X + dx, b.Y + dy);
				}
			});
		}

		/// <summary>Moves the shapes by the distance in the direction (Y grows downwards).</summary>
		public NTransactionResult Translate(CompassDirection direction, float distance, bool flag1, bool flag2)
		{
			switch(direction)
			{
				case CompassDirection.N:
					return Translate(0f, -distance, flag1, flag2);
				case CompassDirection.S:
					return Translate(0f, distance, flag1, flag2);
				case CompassDirection.E:
					return Translate(distance, 0, flag1, flag2);
				default:
					return Translate(-distance, 0, flag1, flag2);
			}
		}
	}

	/// <summary>Turns and mirrors the selected shapes.</summary>
	public class NBatchTransform : NBatch
	{
		public NBatchTransform(NDocument document) : base(document)
		{
		}

		public bool CanRotate(float angle, bool flag)
		{
			foreach(NShape shape in Shapes2D(false))
			{
				if(!shape.Protection.Rotate)
					return angle != 0;
			}
			return false;
		}

		/// <summary>Turns each shape about its pin point by the angle, in degrees.</summary>
		public NTransactionResult Rotate(float angle, bool flag)
		{
			if(!CanRotate(angle, flag))
				return NTransactionResult.Failed;
			return Run("Rotate", delegate
			{
				foreach(NShape shape in Shapes2D(false))
				{
					if(!shape.Protection.Rotate)
						shape.Angle = ((shape.Angle + angle) % 360 + 360) % 360;
				}
			});
		}

		public bool CanFlip(bool flag)
		{
			return Shapes2D(true).Count > 0;
		}

		/// <summary>Mirrors the shapes about the vertical line through the centre of the area they cover.</summary>
		public NTransactionResult FlipHorizontal(bool flag)
		{
			return Flip(true, "Flip horizontal");
		}

		/// <summary>Mirrors the shapes about the horizontal line through the centre of the area they cover.</summary>
		public NTransactionResult FlipVertical(bool flag)
		{
			return Flip(false, "Flip vertical");
		}

		private NTransactionResult Flip(bool horizontal, string description)
		{
			if(!CanFlip(false))
				return NTransactionResult.Failed;
			ArrayList shapes = Shapes2D(true);
			NPointF c = Union(shapes).Center;
			return Run(description, delegate
			{
				foreach(NShape shape in shapes)
				{
					NRectangleF b = shape.Bounds;
					if(horizontal)
					{
						MoveTo(shape, 2 * c.X - b.Right, b.Y);
						shape.FlipX = !shape.FlipX;
					}
					else
					{
						MoveTo(shape, b.X, 2 * c.Y - b.Bottom);
						shape.FlipY = !shape.FlipY;
					}
				}
			});
		}
	}

	/// <summary>Changes the z-order of the selected shapes in their layer.</summary>
	public class NBatchReorder : NBatch
	{
		public NBatchReorder(NDocument document) : base(document)
		{
		}

		public bool CanBringToFront(bool flag)
		{
			return Changes(1, true);
		}

		public bool CanSendToBack(bool flag)
		{
			return Changes(-1, true);
		}

		public bool CanBringForward(bool flag)
		{
			return Changes(1, false);
		}

		public bool CanSendBackward(bool flag)
		{
			return Changes(-1, false);
		}

		/// <summary>Puts the selected shapes on top of the others, keeping their order.</summary>
		public NTransactionResult BringToFront(bool flag)
		{
			return Reorder(1, true, "Bring to front");
		}

		public NTransactionResult SendToBack(bool flag)
		{
			return Reorder(-1, true, "Send to back");
		}

		/// <summary>Moves each selected shape one place up.</summary>
		public NTransactionResult BringForward(bool flag)
		{
			return Reorder(1, false, "Bring forward");
		}

		public NTransactionResult SendBackward(bool flag)
		{
			return Reorder(-1, false, "Send backward");
		}

		private Hashtable NewOrders(int direction, bool all)
		{
			Hashtable orders = new Hashtable();
			foreach(object node in m_Nodes)
			{
				NShape shape = node as NShape;
				NLayer layer = shape == null ? null : shape.ParentNode as NLayer;
				if(layer == null || orders.ContainsKey(layer))
					continue;

				ArrayList list = new ArrayList();
				foreach(INNode child in layer.Children)
					list.Add(child);
				ArrayList selected = new ArrayList();
				foreach(INNode child in list)
				{
					if(m_Nodes.Contains(child))
						selected.Add(child);
				}

				if(all)
				{
					foreach(INNode child in selected)
						list.Remove(child);
					list.InsertRange(direction > 0 ? list.Count : 0, selected);
				}
				else
				{
					if(direction > 0)
						selected.Reverse();
					foreach(INNode child in selected)
					{
						int i = list.IndexOf(child);
						int j = i + direction;
						if(j < 0 || j >= list.Count || m_Nodes.Contains(list[j]))
							continue;
						list[i] = list[j];
						list[j] = child;
					}
				}
				orders[layer] = list;
			}
			return orders;
		}

		private bool Changes(int direction, bool all)
		{
			foreach(DictionaryEntry entry in NewOrders(direction, all))
			{
				NLayer layer = (NLayer)entry.Key;
				ArrayList list = (ArrayList)entry.Value;
				for(int i = 0; i < list.Count; i++)
				{
					if(list[i] != layer.Children[i])
						return true;
				}
			}
			return false;
		}

		private NTransactionResult Reorder(int direction, bool all, string description)
		{
			Hashtable orders = NewOrders(direction, all);
			if(!Changes(direction, all))
				return NTransactionResult.Failed;
			return Run(description, delegate
			{
				foreach(DictionaryEntry entry in orders)
					((NLayer)entry.Key).SetChildrenOrder((INNode[])((ArrayList)entry.Value).ToArray(typeof(INNode)));
			});
		}
	}

	/// <summary>Puts the selected shapes of a layer into a new container shape.</summary>
	public abstract class NBatchContain : NBatch
	{
		protected NBatchContain(NDocument document) : base(document)
		{
		}

		protected bool CanContain(NLayer layer)
		{
			return Contained(layer).Count > 1;
		}

		protected ArrayList Contained(NLayer layer)
		{
			ArrayList shapes = new ArrayList();
			foreach(NShape shape in Shapes2D(false))
			{
				if(shape.ParentNode == layer)
					shapes.Add(shape);
			}
			return shapes;
		}

		protected NTransactionResult Contain(NLayer layer, NGroup container, string description)
		{
			ArrayList shapes = Contained(layer);
			return Run(description, delegate
			{
				container.m_Shapes.RecordChildren();
				foreach(NShape shape in shapes)
				{
					layer.RemoveChild(shape);
					container.m_Shapes.m_Children.Add(shape);
					shape.m_Parent = container.m_Shapes;
				}
				layer.AddChild(container);
			});
		}

		protected bool CanRelease(NLayer layer, Type type)
		{
			return Released(layer, type).Count > 0;
		}

		protected ArrayList Released(NLayer layer, Type type)
		{
			ArrayList containers = new ArrayList();
			foreach(NShape shape in Shapes2D(false))
			{
				if(shape.GetType() == type && shape.ParentNode == layer)
					containers.Add(shape);
			}
			return containers;
		}

		protected NTransactionResult Release(NLayer layer, Type type, string description, out NNodeList released)
		{
			ArrayList containers = Released(layer, type);
			NNodeList list = new NNodeList();
			NTransactionResult result = Run(description, delegate
			{
				foreach(NGroup container in containers)
				{
					container.m_Shapes.RecordChildren();
					layer.RemoveChild(container);
					foreach(NShape shape in container.m_Shapes.Children)
					{
						layer.AddChild(shape);
						list.Add(shape);
					}
					container.m_Shapes.m_Children.Clear();
				}
			});
			released = list;
			return result;
		}
	}

	/// <summary>Composes the selected shapes of a layer into one composite shape.</summary>
	public class NBatchCompose : NBatchContain
	{
		public NBatchCompose(NDocument document) : base(document)
		{
		}

		public bool CanCompose(NLayer layer, bool flag)
		{
			return CanContain(layer);
		}

		public NTransactionResult Compose(NLayer layer, bool flag, out NCompositeShape composite)
		{
			composite = null;
			if(!CanCompose(layer, flag))
				return NTransactionResult.Failed;
			composite = new NCompositeShape();
			return Contain(layer, composite, "Compose");
		}
	}

	/// <summary>Breaks the selected composite shapes of a layer into their shapes.</summary>
	public class NBatchDecompose : NBatchContain
	{
		public NBatchDecompose(NDocument document) : base(document)
		{
		}

		public bool CanDecompose(NLayer layer, bool flag)
		{
			return CanRelease(layer, typeof(NCompositeShape));
		}

		public NTransactionResult Decompose(NLayer layer, bool flag, out NNodeList shapes)
		{
			shapes = null;
			if(!CanDecompose(layer, flag))
				return NTransactionResult.Failed;
			return Release(layer, typeof(NCompositeShape), "Decompose", out shapes);
		}
	}

	/// <summary>Groups the selected shapes of a layer.</summary>
	public class NBatchGroup : NBatchContain
	{
		public NBatchGroup(NDocument document) : base(document)
		{
		}

		public bool CanGroup(NLayer layer, bool flag)
		{
			return CanContain(layer);
		}

		public NTransactionResult Group(NLayer layer, bool flag, out NGroup group)
		{
			group = null;
			if(!CanGroup(layer, flag))
				return NTransactionResult.Failed;
			group = new NGroup();
			return Contain(layer, group, "Group");
		}
	}

	/// <summary>Ungroups the selected groups of a layer.</summary>
	public class NBatchUngroup : NBatchContain
	{
		public NBatchUngroup(NDocument document) : base(document)
		{
		}

		public bool CanUngroup(NLayer layer, bool flag)
		{
			return CanRelease(layer, typeof(NGroup));
		}

		public NTransactionResult Ungroup(NLayer layer, bool flag, out NNodeList shapes)
		{
			shapes = null;
			if(!CanUngroup(layer, flag))
				return NTransactionResult.Failed;
			return Release(layer, typeof(NGroup), "Ungroup", out shapes);
		}
	}

	/// <summary>Changes the styles of the selected styleable nodes.</summary>
	public class NBatchFormat : NBatch
	{
		public NBatchFormat(NDocument document) : base(document)
		{
		}

		public NTransactionResult MakeBoldText(bool bold, bool flag)
		{
			return ChangeText("Bold", delegate(NTextStyle t) { t.FontStyle.Style = bold ? t.FontStyle.Style | System.Drawing.FontStyle.Bold : t.FontStyle.Style & ~System.Drawing.FontStyle.Bold; });
		}

		public NTransactionResult MakeItalicText(bool italic, bool flag)
		{
			return ChangeText("Italic", delegate(NTextStyle t) { t.FontStyle.Style = italic ? t.FontStyle.Style | System.Drawing.FontStyle.Italic : t.FontStyle.Style & ~System.Drawing.FontStyle.Italic; });
		}

		public NTransactionResult MakeUnderlineText(bool underline, bool flag)
		{
			return ChangeText("Underline", delegate(NTextStyle t) { t.FontStyle.Style = underline ? t.FontStyle.Style | System.Drawing.FontStyle.Underline : t.FontStyle.Style & ~System.Drawing.FontStyle.Underline; });
		}

		public NTransactionResult AlignTextHorizontally(HorzAlign align, bool flag)
		{
			return ChangeText("Align text", delegate(NTextStyle t) { t.StringFormatStyle.HorzAlign = align; });
		}

		public NTransactionResult AlignTextVertically(VertAlign align, bool flag)
		{
			return ChangeText("Align text", delegate(NTextStyle t) { t.StringFormatStyle.VertAlign = align; });
		}

		public NTransactionResult ChangeTextStyle(NTextStyle textStyle, bool flag)
		{
			return ChangeStyle("Text style", delegate(NStyle s) { s.TextStyle = (NTextStyle)textStyle.Clone(); });
		}

		public NTransactionResult ChangeFillStyle(NFillStyle fillStyle, bool flag)
		{
			return ChangeStyle("Fill style", delegate(NStyle s) { s.FillStyle = (NFillStyle)fillStyle.Clone(); });
		}

		public NTransactionResult ChangeStrokeStyle(NStrokeStyle strokeStyle, bool flag)
		{
			return ChangeStyle("Stroke style", delegate(NStyle s) { s.StrokeStyle = (NStrokeStyle)strokeStyle.Clone(); });
		}

		public NTransactionResult ChangeShadowStyle(NShadowStyle style, bool flag)
		{
			return ChangeStyle("Shadow style", delegate(NStyle s) { s.ShadowStyle = (NShadowStyle)style.Clone(); });
		}

		public NTransactionResult ChangeStartArrowheadStyle(NArrowheadStyle style, bool flag)
		{
			return ChangeStyle("Start arrowhead style", delegate(NStyle s) { s.StartArrowheadStyle = (NArrowheadStyle)style.Clone(); });
		}

		public NTransactionResult ChangeEndArrowheadStyle(NArrowheadStyle style, bool flag)
		{
			return ChangeStyle("End arrowhead style", delegate(NStyle s) { s.EndArrowheadStyle = (NArrowheadStyle)style.Clone(); });
		}

		public NTransactionResult ChangeBridgeStyle(NBridgeStyle style, bool flag)
		{
			return ChangeStyle("Bridge style", delegate(NStyle s) { s.BridgeStyle = (NBridgeStyle)style.Clone(); });
		}

		public NTransactionResult ChangeInteractivityStyle(NInteractivityStyle style, bool flag)
		{
			return ChangeStyle("Interactivity style", delegate(NStyle s) { s.InteractivityStyle = (NInteractivityStyle)style.Clone(); });
		}

		private NTransactionResult ChangeText(string description, Action<NTextStyle> change)
		{
			return ChangeStyle(description, delegate(NStyle s)
			{
				s.TextStyle = s.TextStyle == null ? new NTextStyle() : (NTextStyle)s.TextStyle.Clone();
				change(s.TextStyle);
			});
		}

		private NTransactionResult ChangeStyle(string description, Action<NStyle> change)
		{
			ArrayList styleables = new ArrayList();
			foreach(object node in m_Nodes)
			{
				if(node is INStyleable)
					styleables.Add(node);
			}
			if(styleables.Count == 0)
				return NTransactionResult.Failed;
			return Run(description, delegate
			{
				foreach(INStyleable styleable in styleables)
				{
					// the text style starts from the composed one, so that inherited settings are kept
					NStyle style = styleable.Style == null ? new NStyle() : (NStyle)styleable.Style.Clone();
					if(style.TextStyle == null)
						style.TextStyle = (NTextStyle)styleable.ComposeTextStyle().Clone();
					change(style);
					styleable.Style = style;
				}
			});
		}
	}

	/// <summary>Actions on the selected elements: protections, interaction styles and connector ends.</summary>
	public class NBatchAction : NBatch
	{
		public NBatchAction(NDocument document) : base(document)
		{
		}

		public NTransactionResult ChangeProtection(NAbilities protection, bool flag)
		{
			ArrayList elements = Elements();
			if(elements.Count == 0)
				return NTransactionResult.Failed;
			return Run("Protection", delegate
			{
				foreach(INDiagramElement element in elements)
					element.Protection = protection;
			});
		}

		public NTransactionResult ChangeInteractionStyle(NInteractionStyle style, bool flag)
		{
			ArrayList shapes = Shapes2D(false);
			if(shapes.Count == 0)
				return NTransactionResult.Failed;
			return Run("Interaction style", delegate
			{
				foreach(NShape shape in shapes)
					shape.InteractionStyle = (NInteractionStyle)style.Clone();
			});
		}

		public bool CanReverse()
		{
			return Connectors().Count > 0;
		}

		/// <summary>Swaps the ends of the selected connectors.</summary>
		public NTransactionResult Reverse(bool flag)
		{
			if(!CanReverse())
				return NTransactionResult.Failed;
			return Run("Reverse", delegate
			{
				foreach(NConnector connector in Connectors())
					connector.Reverse();
			});
		}

		public bool CanReflex()
		{
			foreach(NConnector connector in Connectors())
			{
				if(connector.FromShape != null && connector.ToShape != connector.FromShape)
					return true;
			}
			return false;
		}

		/// <summary>Makes each selected connector reflexive: its end is glued back to the shape its start is glued to.</summary>
		public NTransactionResult Reflex(bool flag)
		{
			if(!CanReflex())
				return NTransactionResult.Failed;
			return Run("Reflex", delegate
			{
				foreach(NConnector connector in Connectors())
				{
					if(connector.FromShape != null)
						connector.Reconnect(connector.FromShape, connector.FromShape);
				}
			});
		}

		public bool CanReroute()
		{
			return CanReverse();
		}

		/// <summary>Connectors here are straight lines between their ends, so there is no route to change.</summary>
		public NTransactionResult Reroute(bool flag)
		{
			if(!CanReroute())
				return NTransactionResult.Failed;
			return Run("Reroute", delegate { });
		}

		public bool CanUpdateModelBounds()
		{
			return Shapes2D(false).Count > 0;
		}

		/// <summary>The bounds here are the model's own, so there is nothing to update.</summary>
		public NTransactionResult UpdateModelBounds(bool flag)
		{
			if(!CanUpdateModelBounds())
				return NTransactionResult.Failed;
			return Run("Update model bounds", delegate { });
		}

		private ArrayList Connectors()
		{
			ArrayList connectors = new ArrayList();
			foreach(object node in m_Nodes)
			{
				if(node is NConnector)
					connectors.Add(node);
			}
			return connectors;
		}

		private ArrayList Elements()
		{
			ArrayList elements = new ArrayList();
			foreach(object node in m_Nodes)
			{
				if(node is INDiagramElement)
					elements.Add(node);
			}
			return elements;
		}
	}
}

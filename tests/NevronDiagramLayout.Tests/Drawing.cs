/*
 * Builds rectangle shapes and connectors in one drawing document for the layout tests. It also
 * wraps nodes into the node list that the layouts take. Results are checked by the top-left corner
 * of a shape's bounds or by the distance between two pin points. The static constructor runs
 * before Drawing is first used, so every test here gets the layout instantiation permission.
 */
using Nevron;
using Nevron.Diagram;
using Nevron.Diagram.Layout;
using Nevron.Dom;
using Nevron.GraphicsCore;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace NevronDiagramLayout.Tests
{
	/// <summary>A small drawing of stand-in shapes and connectors; the layout permission is granted here.</summary>
	internal class Drawing
	{
		public readonly NDrawingDocument Document = new NDrawingDocument();

		static Drawing()
		{
			NLicenseManager.Instance.Diagram.GrantTypeInstantiationPermission(typeof(NLayout));
		}

		public NShape Shape(float x, float y, float width, float height)
		{
			NShape shape = new NRectangleShape(x, y, width, height);
			Document.ActiveLayer.AddChild(shape);
			return shape;
		}

		public NConnector Connect(NShape from, NShape to)
		{
			NConnector connector = new NConnector(from, to);
			Document.ActiveLayer.AddChild(connector);
			return connector;
		}

		public static NNodeList List(params INNode[] nodes)
		{
			NNodeList list = new NNodeList();
			// Nodes keep the order given, and the table tests rely on that order for which shape
			// takes which cell.
			foreach(INNode node in nodes)
				list.Add(node);
			return list;
		}

		public static void AssertAt(NShape shape, float x, float y)
		{
			NRectangleF b = shape.Bounds;
			// Comparing to two decimal places keeps float rounding in the layouts from failing a
			// check.
			Assert.Equal(x, b.X, 2);
			Assert.Equal(y, b.Y, 2);
		}

		public static float Distance(NShape a, NShape b)
		{
			NPointF p = a.PinPoint, q = b.PinPoint;
			return (float)System.Math.Sqrt((p.X - q.X) * (p.X - q.X) + (p.Y - q.Y) * (p.Y - q.Y));
		}
	}
}

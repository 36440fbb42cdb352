/*
 * Lays out a five-node tree and a pair of two-node trees with the tree layout and checks exact
 * corners. It covers the default compressed top-to-bottom arrangement, the normal scheme expanding
 * left to right, one tree per root, the containment scheme, a kept root position, and spacings
 * converted to inches.
 */
using Nevron.Diagram;
using Nevron.Diagram.Layout;
using Xunit;

namespace NevronDiagramLayout.Tests
{
	public class TreeLayoutTests
	{
		// R -> A, R -> B, A -> C, A -> D; all 40 x 20, scattered
		private static NShape[] Tree(Drawing d)
		{
			NShape r = d.Shape(300, 300, 40, 20), a = d.Shape(10, 200, 40, 20), b = d.Shape(500, 10, 40, 20);
			NShape c = d.Shape(0, 0, 40, 20), e = d.Shape(90, 90, 40, 20);
			d.Connect(r, a);
			d.Connect(r, b);
			d.Connect(a, c);
			d.Connect(a, e);
			return new NShape[] { r, a, b, c, e };
		}

		[Fact]
		public void EntireTreeGoesTopToBottomCompressedAndUndoes()
		{
			Drawing d = new Drawing();
			NShape[] s = Tree(d);
			NTreeLayout layout = new NTreeLayout(d.Document);

			// Only C is listed, yet every node of its tree moves.
			Assert.True(layout.Layout(Drawing.List(s[3])));

			// levels 30 apart, nodes 20 apart; B moves in beside A above C and D; then the item layout puts the tree at (5, 5)
			Drawing.AssertAt(s[0], 65, 5);
			// C sits at x 5 and D at 5 + 40 + 20 = 65. A is centred over 5..105, so x = 55 - 20 =
			// 35, and B goes at 35 + 40 + 20 = 95. R is centred over 35..135, so x = 85 - 20 = 65.
			// Rows are 20 high plus 30, giving y = 5, 55, 105.
			Drawing.AssertAt(s[1], 35, 55);
			Drawing.AssertAt(s[2], 95, 55);
			Drawing.AssertAt(s[3], 5, 105);
			Drawing.AssertAt(s[4], 65, 105);

			Assert.Equal(new[] { "Tree layout" }, d.Document.HistoryService.UndoDescriptions);
			d.Document.HistoryService.Undo();
			Drawing.AssertAt(s[0], 300, 300);
			Drawing.AssertAt(s[3], 0, 0);
			d.Document.HistoryService.Redo();
			Drawing.AssertAt(s[0], 65, 5);
		}

		[Fact]
		public void NormalSchemeLeftToRightKeepsSubtreesApart()
		{
			Drawing d = new Drawing();
			NShape[] s = Tree(d);
			NTreeLayout layout = new NTreeLayout(d.Document);
			layout.LoadScheme(TreeLayoutScheme.Normal);
			layout.Expand = TreeLayoutExpand.LeftToRight;

			Assert.True(layout.Layout(Drawing.List(s)));

			// levels are columns 40 wide plus 30; B starts below all of A's subtree
			Drawing.AssertAt(s[3], 145, 5);
			// D follows C down the column at 5 + 20 + 20 = 45, and A is centred on C and D (5..65)
			// at y 25. B begins at 65 + 20 = 85, and R is centred on 25..105 at y 55.
			Drawing.AssertAt(s[4], 145, 45);
			Drawing.AssertAt(s[1], 75, 25);
			Drawing.AssertAt(s[2], 75, 85);
			Drawing.AssertAt(s[0], 5, 55);
		}

		[Fact]
		public void SubTreeLaysOutEveryRootAfterOneAlreadyInATree()
		{
			Drawing d = new Drawing();
			NShape r1 = d.Shape(200, 200, 40, 20), x = d.Shape(0, 300, 40, 20);
			NShape r2 = d.Shape(400, 0, 40, 20), y = d.Shape(400, 400, 40, 20);
			d.Connect(r1, x);
			d.Connect(r2, y);
			NTreeLayout layout = new NTreeLayout(d.Document);
			layout.Target = TreeLayoutTarget.SubTree;

			Assert.True(layout.Layout(Drawing.List(r1, x, r2, y)));

			Drawing.AssertAt(r1, 5, 5);
			Drawing.AssertAt(x, 5, 55);
			// the second tree follows in the same row of the item layout
			Drawing.AssertAt(r2, 50, 5);
			// 50 = 5 + 40 + 5, which is the first tree's width plus the item layout spacing.
			Drawing.AssertAt(y, 50, 55);
		}

		[Fact]
		public void ContainmentSchemeGivesParentsTheSpanOfTheirChildren()
		{
			Drawing d = new Drawing();
			NShape[] s = Tree(d);
			NTreeLayout layout = new NTreeLayout(d.Document);
			layout.LoadScheme(TreeLayoutScheme.Containment);

			Assert.True(layout.Layout(Drawing.List(s)));

			// A spans C and D (0..100), R spans A and B (0..160)
			Assert.Equal(100, s[1].Bounds.Width, 2);
			// 100 = 40 + 20 + 40 and 160 = 100 + 20 + 40, both using the span spacing of 20.
			Assert.Equal(160, s[0].Bounds.Width, 2);
			Drawing.AssertAt(s[0], 5, 5);
			Drawing.AssertAt(s[1], 5, 55);
		}

		[Fact]
		public void MeasurementUnitConvertsTheSpacingsAndCloneKeepsThem()
		{
			Drawing d = new Drawing();
			NTreeLayout layout = new NTreeLayout(d.Document);

			layout.MeasurementUnit = Nevron.GraphicsCore.NGraphicsUnit.Inch;
			NTreeLayout clone = (NTreeLayout)layout.Clone();
			// Changing the clone's item spacing leaves the original at 5/96, so the clone has its
			// own item layout object.
			clone.ItemLayout.HorizontalSpacing = 1;

			// The pixel spacings 30, 5 and 20 are divided by 96 pixels per inch.
			Assert.Equal(30f / 96, layout.ExpandSpacing, 4);
			Assert.Equal(5f / 96, layout.ItemLayout.HorizontalSpacing, 4);
			Assert.Equal(20f / 96, clone.SpanSpacing, 4);
			Assert.Same(d.Document, clone.Document);
		}

		[Fact]
		public void PreserveRootsPositionKeepsTheRootCentre()
		{
			Drawing d = new Drawing();
			NShape[] s = Tree(d);
			NTreeLayout layout = new NTreeLayout(d.Document);
			layout.PreserveRootsPosition = true;

			Assert.True(layout.Layout(Drawing.List(s)));

			// R keeps its old corner and the other nodes keep their compressed offsets from R. So
			// A is at 300 - 30 and C at 300 - 60, with each level 50 lower.
			Drawing.AssertAt(s[0], 300, 300);
			Drawing.AssertAt(s[1], 270, 350);
			Drawing.AssertAt(s[3], 240, 400);
		}
	}
}

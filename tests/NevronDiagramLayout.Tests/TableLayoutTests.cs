/*
 * Checks the table layout's row filling, wrapping, cell sizing, centring, animation and undo by
 * exact corner positions. It also runs the plain item layout on a worker task to catch a run that
 * never returns.
 */
using System.Threading.Tasks;
using Nevron.Diagram;
using Nevron.Diagram.Layout;
using Xunit;

namespace NevronDiagramLayout.Tests
{
	public class TableLayoutTests
	{
		private static NShape[] Five(Drawing d)
		{
			// The shapes are listed out of position order, and the expected corners show they are
			// placed in list order, so s[0] at (400, 20) takes the first cell.
			return new NShape[] { d.Shape(400, 20, 100, 50), d.Shape(0, 300, 100, 50), d.Shape(250, 250, 100, 50), d.Shape(70, 70, 100, 50), d.Shape(600, 0, 100, 50) };
		}

		[Fact]
		public void FillsRowsUpToMaxWidthAndUndoes()
		{
			Drawing d = new Drawing();
			NShape[] s = Five(d);
			NConnector connector = d.Connect(s[0], s[1]);

			Assert.True(new NTableLayout(d.Document).Layout(Drawing.List(s[0], s[1], connector, s[2], s[3], s[4])));

			// three 100 wide columns fit in 400 from origin (5, 5) with spacing 5; the connector is not a 2D shape
			Drawing.AssertAt(s[0], 5, 5);
			Drawing.AssertAt(s[1], 110, 5);
			Drawing.AssertAt(s[2], 215, 5);
			// Each row is 50 high plus spacing 5, so the second row starts at y = 5 + 50 + 5 = 60.
			Drawing.AssertAt(s[3], 5, 60);
			Drawing.AssertAt(s[4], 110, 60);

			d.Document.HistoryService.Undo();
			Drawing.AssertAt(s[0], 400, 20);
			Drawing.AssertAt(s[4], 600, 0);
		}

		[Fact]
		public void AnimatedLayoutEndsInPlaceAsOneUndoableStep()
		{
			Drawing d = new Drawing();
			NShape[] s = Five(d);
			NTableLayout layout = new NTableLayout(d.Document);
			layout.Animate = true;
			layout.AnimationFrames = 4;

			Assert.True(layout.Layout(Drawing.List(s)));

			Drawing.AssertAt(s[2], 215, 5);
			Drawing.AssertAt(s[4], 110, 60);
			// Four animation frames still leave a single undo entry, and one undo brings s[2] back
			// from (215, 5) to (250, 250).
			Assert.Single(d.Document.HistoryService.UndoDescriptions);
			d.Document.HistoryService.Undo();
			Drawing.AssertAt(s[2], 250, 250);
		}

		[Fact]
		public void DimensionModeWrapsAfterMaxColumnCount()
		{
			Drawing d = new Drawing();
			NShape[] s = Five(d);
			NTableLayout layout = new NTableLayout(d.Document);
			layout.ItemLayout.ConstrainMode = ItemLayoutConstrainMode.Dimension;
			layout.ItemLayout.MaxColumnCount = 2;

			Assert.True(layout.Layout(Drawing.List(s)));

			// With two columns the shapes go to (5, 5) and (110, 5), then to (5, 60) and (110,
			// 60). The fifth shape starts a third row at y = 60 + 55 = 115.
			Drawing.AssertAt(s[1], 110, 5);
			Drawing.AssertAt(s[2], 5, 60);
			Drawing.AssertAt(s[4], 5, 115);
		}

		[Fact]
		public void EqualToMaxItemGivesEqualCellsAndPreservesTheCenter()
		{
			Drawing d = new Drawing();
			NShape a = d.Shape(0, 0, 20, 10), b = d.Shape(100, 100, 60, 30), c = d.Shape(200, 0, 40, 50);
			NTableLayout layout = new NTableLayout(d.Document);
			layout.ItemLayout.SizeMode = ItemLayoutSizeMode.EqualToMaxItem;
			layout.PreserveNodesCenter = true;

			Assert.True(layout.Layout(Drawing.List(a, b, c)));

			// cells of 60 x 50 at x = 5, 70, 135 with centred content, then moved from their centre (105, 30) back to the old one (120, 65)
			float dx = 120 - 105, dy = 65 - 30;
			// The new centre comes from the shapes, not the cells: x spans 25 (a) to 145 + 40 =
			// 185, and y spans 5 to 55.
			Drawing.AssertAt(a, 25 + dx, 25 + dy);
			Drawing.AssertAt(b, 70 + dx, 15 + dy);
			Drawing.AssertAt(c, 145 + dx, 5 + dy);
		}

		[Fact]
		public async Task MinimalTableWithZeroSpacingEnds()
		{
			Drawing d = new Drawing();
			NLayoutItemCollection items = new NLayoutItemCollection();
			for(int i = 0; i < 3; i++)
				items.Add(new NNodeLayoutItem(d.Shape(i * 300, 0, 100, 50)));
			// UpdateFromDOM reads the shapes' current bounds into the items before the layout
			// runs.
			items.UpdateFromDOM();
			NItemLayout itemLayout = new NItemLayout();
			itemLayout.HorizontalSpacing = 0;

			// Running on a worker lets the test give up after ten seconds instead of hanging the
			// whole run.
			Task layout = Task.Run(() => itemLayout.Layout(items));

			Assert.True(await Task.WhenAny(layout, Task.Delay(10000)) == layout, "the column search did not end");
			// With no horizontal spacing the 100 wide items follow each other directly: 5 + 100 =
			// 105, then 205.
			Assert.Equal(105, items[1].ContentBounds.X, 2);
			Assert.Equal(205, items[2].ContentBounds.X, 2);
		}
	}
}

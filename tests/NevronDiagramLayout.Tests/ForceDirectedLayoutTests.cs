/*
 * Runs the force-directed layout on small connected drawings and checks the outcome by distances
 * between shapes rather than by exact positions. Connected nodes must end a bounded distance
 * apart, a plain run and an animated run must end alike, a listed node must stay put, and two
 * unconnected pairs must end apart.
 */
using Nevron.Diagram;
using Nevron.Diagram.Layout;
using Xunit;

namespace NevronDiagramLayout.Tests
{
	public class ForceDirectedLayoutTests
	{
		[Fact]
		public void SpreadsAChainToAboutTheSpringLength()
		{
			Drawing d = new Drawing();
			// The three shapes start overlapping, so the layout has to push them apart.
			NShape a = d.Shape(0, 0, 20, 20), b = d.Shape(10, 0, 20, 20), c = d.Shape(20, 5, 20, 20);
			d.Connect(a, b);
			d.Connect(b, c);

			Assert.True(new NForceDirectedLayout(d.Document).Layout(Drawing.List(a, b, c)));

			Assert.InRange(Drawing.Distance(a, b), 80, 180);
			Assert.InRange(Drawing.Distance(b, c), 80, 180);
			// With a-b and b-c of similar length, a longer a-c shows the chain was spread out
			// rather than folded back on itself.
			Assert.True(Drawing.Distance(a, c) > Drawing.Distance(a, b));
			// A single undo brings b back to its starting corner, so the whole layout forms one
			// history step.
			d.Document.HistoryService.Undo();
			Drawing.AssertAt(b, 10, 0);
		}

		[Fact]
		public void AnimatedRunEndsWhereThePlainRunDoes()
		{
			Nevron.GraphicsCore.NRectangleF[] plain = Chain(false), animated = Chain(true);

			// Exact equality of the bounds needs the layout to give the same result on every run,
			// with animation changing only how the shapes get there.
			Assert.Equal(plain, animated);
		}

		private static Nevron.GraphicsCore.NRectangleF[] Chain(bool animate)
		{
			Drawing d = new Drawing();
			NShape a = d.Shape(0, 0, 20, 20), b = d.Shape(10, 0, 20, 20), c = d.Shape(20, 5, 20, 20);
			d.Connect(a, b);
			d.Connect(b, c);
			NForceDirectedLayout layout = new NForceDirectedLayout(d.Document);
			layout.Animate = animate;
			layout.AnimationFrames = 5;
			Assert.True(layout.Layout(Drawing.List(a, b, c)));
			return new Nevron.GraphicsCore.NRectangleF[] { a.Bounds, b.Bounds, c.Bounds };
		}

		[Fact]
		public void LockedNodesStayAndTheOthersComeCloser()
		{
			Drawing d = new Drawing();
			NShape a = d.Shape(0, 0, 20, 20), b = d.Shape(400, 0, 20, 20), c = d.Shape(800, 0, 20, 20);
			d.Connect(a, b);
			d.Connect(b, c);
			NForceDirectedLayout layout = new NForceDirectedLayout(d.Document);
			layout.PreserveNodesPositions = true;

			// The list holds only a and a second connector from c to b. The test expects a to keep
			// its corner at (0, 0) while b and c are drawn toward it.
			Assert.True(layout.Layout(Drawing.List(a, d.Connect(c, b))));

			Drawing.AssertAt(a, 0, 0);
			Assert.InRange(Drawing.Distance(a, b), 80, 200);
			Assert.True(c.Bounds.X < 600);
		}

		[Fact]
		public void ClustersAreArrangedApart()
		{
			Drawing d = new Drawing();
			NShape a = d.Shape(0, 0, 20, 20), b = d.Shape(5, 5, 20, 20), c = d.Shape(10, 0, 20, 20), e = d.Shape(0, 10, 20, 20);
			d.Connect(a, b);
			d.Connect(c, e);

			Assert.True(new NForceDirectedLayout(d.Document).Layout(Drawing.List(a, b, c, e)));

			Nevron.GraphicsCore.NRectangleF first = Nevron.GraphicsCore.NRectangleF.Union(a.Bounds, b.Bounds);
			Nevron.GraphicsCore.NRectangleF second = Nevron.GraphicsCore.NRectangleF.Union(c.Bounds, e.Bounds);
			// The two union rectangles must be apart along x or along y, and any one of the four
			// comparisons is enough.
			Assert.True(first.Right <= second.X || second.Right <= first.X || first.Bottom <= second.Y || second.Bottom <= first.Y);
		}
	}
}

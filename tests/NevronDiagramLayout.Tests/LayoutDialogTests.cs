/*
 * Opens the table layout dialog modally and drives it from a Windows Forms timer, whose ticks
 * still run while ShowDialog blocks. The timer presses Apply and then OK.
 */
using System.Windows.Forms;
using Nevron.Diagram;
using Nevron.Diagram.Layout;
using Xunit;

namespace NevronDiagramLayout.Tests
{
	public class LayoutDialogTests
	{
		[Fact]
		public void ApplyRunsTheLayoutThenOkCloses()
		{
			Drawing d = new Drawing();
			NShape a = d.Shape(300, 300, 100, 50), b = d.Shape(0, 200, 100, 50);
			NTableLayout layout = new NTableLayout(d.Document);
			string title = null;
			float xAfterApply = 0;

			Timer timer = new Timer();
			timer.Interval = 200;
			timer.Tick += delegate
			{
				foreach(Form form in Application.OpenForms)
				{
					if(form.Controls.Find("Apply", true).Length == 0)
						continue;
					// Stopping the timer first keeps later ticks from clicking the buttons again.
					timer.Stop();
					title = form.Text;
					((Button)form.Controls.Find("Apply", true)[0]).PerformClick();
					// This is read before OK, so x = 5 shows that Apply alone ran the layout, with
					// a first in the list.
					xAfterApply = a.Bounds.X;
					((Button)form.Controls.Find("OK", true)[0]).PerformClick();
					break;
				}
			};
			timer.Start();

			Assert.True(layout.ShowDialog(Drawing.List(a, b)));

			Assert.Equal("Table layout", title);
			Assert.Equal(5, xAfterApply, 2);
			Drawing.AssertAt(b, 110, 5);
		}
	}
}

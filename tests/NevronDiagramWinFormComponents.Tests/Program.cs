/*
 * Builds a drawing with shapes A (10, 10, 40, 20), B (100, 50, 60, 30) and C (200, 30, 20, 40) and
 * a connector from A to B. The drawing is shown in a view, and the view is handed to a commander.
 * Tests can then run commands by DiagramCommand value and check checked states, selections and
 * exact bounds.
 */
using System.ComponentModel;
using Nevron.Diagram;
using Nevron.Diagram.WinForm;
using Nevron.Diagram.WinForm.Components;
using Nevron.Dom;
using Nevron.GraphicsCore;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace NevronDiagramWinFormComponents.Tests
{
	/// <summary>A diagram program's part: a view of a drawing with three shapes and a connector, and the commander.</summary>
	internal class Program
	{
		public readonly NDrawingDocument Document = new NDrawingDocument();
		public readonly NDrawingView View = new NDrawingView();
		public readonly NDiagramCommander Commander = new NDiagramCommander();
		public readonly NShape A, B, C;

		public Program()
		{
			A = Shape(10, 10, 40, 20);
			B = Shape(100, 50, 60, 30);
			C = Shape(200, 30, 20, 40);
			Document.ActiveLayer.AddChild(new NConnector(A, B));
			View.Document = Document;
			// The view gets the document before the commander gets the view, and tests read the
			// drawing through both View and Commander.
			Commander.View = View;
		}

		private NShape Shape(float x, float y, float w, float h)
		{
			NShape shape = new NRectangleShape(x, y, w, h);
			Document.ActiveLayer.AddChild(shape);
			return shape;
		}

		public NDiagramCommand Command(DiagramCommand id)
		{
			return Commander.Commands.GetCommandFromId((int)id);
		}

		/// <summary>Runs the command as a menu would: only when it is enabled.</summary>
		public bool Run(DiagramCommand id)
		{
			NDiagramCommand command = Command(id);
			// A disabled command is skipped and reported as false, so a test can assert that the
			// command was available.
			if(!command.Enabled)
				return false;
			((INDiagramButtonCommand)command).Execute();
			return true;
		}

		public bool Checked(DiagramCommand id)
		{
			// Only check-button commands can be asked, because any other command fails the cast.
			return ((INDiagramCheckButtonCommand)Command(id)).Checked;
		}

		public void Select(params INNode[] nodes)
		{
			NNodeList list = new NNodeList();
			foreach(INNode node in nodes)
				list.Add(node);
			// SingleSelect replaces the selection, and the align tests expect the first node given
			// to act as the reference.
			View.Selection.SingleSelect(list);
		}

		public static void AssertBounds(NShape shape, float x, float y, float w, float h)
		{
			NRectangleF b = shape.Bounds;
			// The values are compared as arrays with exact equality, unlike the two-decimal checks
			// in the layout tests.
			Assert.Equal(new float[] { x, y, w, h }, new float[] { b.X, b.Y, b.Width, b.Height });
		}
	}
}

// Stand-in for the diagram core's extensions and editors (namespaces Nevron.Diagram.Extensions,
// Nevron.Editors, Nevron.Diagram.Editors) and for namespaces named only in "using" lines (Nevron.IO,
// Nevron.GraphicsCore.Schema, Nevron.Diagram.Shapes, Nevron.Diagram.Templates): persistence to a simple
// text file (shapes and connectors of the active layer; library masters), print preview and printing of a
// drawing, and style editors that ask for a colour.
using System;
using System.Collections;
using System.Drawing;
using System.Drawing.Printing;
using System.Globalization;
using System.IO;
using System.Windows.Forms;

using Nevron.Dom;
using Nevron.GraphicsCore;
using Nevron.Diagram;
using Nevron.Diagram.WinForm;

namespace Nevron.IO
{
	/// <summary>Type used to load the IO namespace.</summary>
	public class NIOLoadAssemblyType
	{
	}
}

namespace Nevron.GraphicsCore.Schema
{
	/// <summary>Type used to load the schema namespace.</summary>
	public class NSchemaLoadAssemblyType
	{
	}
}

namespace Nevron.Diagram.Shapes
{
	/// <summary>Type used to load the shapes assembly.</summary>
	public class NDiagramShapesLoadAssemblyType
	{
	}
}

namespace Nevron.Diagram.Templates
{
	/// <summary>Type used to load the templates assembly.</summary>
	public class NDiagramTemplatesLoadAssemblyType
	{
	}
}

namespace Nevron.Diagram.Extensions
{
	/// <summary>
	/// Saves and loads drawings and libraries as text: a line per shape ("shape x y width height name",
	/// group members in their place) and per connector glued at both ends ("connector from to", by shape number).
	/// </summary>
	public class NPersistencyManager
	{
		public const string DrawingFilter = "Drawing files (*.ndt)|*.ndt|All files (*.*)|*.*";
		public const string LibraryFilter = "Library files (*.nlb)|*.nlb|All files (*.*)|*.*";

		/// <summary>Asks for a file name and saves the drawing.</summary>
		public bool SaveDrawingToFile(NDrawingDocument document)
		{
			string fileName = AskFileName(true, DrawingFilter);
			return fileName != null && SaveDrawingToFile(document, fileName);
		}

		public bool SaveDrawingToFile(NDrawingDocument document, string fileName)
		{
			WriteShapes(fileName, "drawing", document.ActiveLayer.Children);
			document.IsModified = false;
			return true;
		}

		/// <summary>Asks for a file name and loads a drawing; null when cancelled.</summary>
		public NDrawingDocument LoadDrawingFromFile()
		{
			string fileName = AskFileName(false, DrawingFilter);
			return fileName == null ? null : LoadDrawingFromFile(fileName);
		}

		public NDrawingDocument LoadDrawingFromFile(string fileName)
		{
			NDrawingDocument document = new NDrawingDocument();
			ReadShapes(fileName, document.ActiveLayer);
			document.IsModified = false;
			return document;
		}

		public bool SaveLibraryToFile(NLibraryDocument document)
		{
			string fileName = AskFileName(true, LibraryFilter);
			return fileName != null && SaveLibraryToFile(document, fileName);
		}

		public bool SaveLibraryToFile(NLibraryDocument document, string fileName)
		{
			WriteShapes(fileName, document.Info.Title, document.Masters.Children);
			document.IsModified = false;
			return true;
		}

		public NLibraryDocument LoadLibraryFromFile()
		{
			string fileName = AskFileName(false, LibraryFilter);
			return fileName == null ? null : LoadLibraryFromFile(fileName);
		}

		public NLibraryDocument LoadLibraryFromFile(string fileName)
		{
			NLibraryDocument document = new NLibraryDocument();
			document.Info.m_Title = ReadShapes(fileName, document.Masters);
			document.IsModified = false;
			return document;
		}

		private static string AskFileName(bool save, string filter)
		{
			using(FileDialog dialog = save ? (FileDialog)new SaveFileDialog() : new OpenFileDialog())
			{
				dialog.Filter = filter;
				return dialog.ShowDialog() == DialogResult.OK ? dialog.FileName : null;
			}
		}

		private static void WriteShapes(string fileName, string header, NNodeList nodes)
		{
			ArrayList shapes = new ArrayList();
			ArrayList connectors = new ArrayList();
			Collect(nodes, shapes, connectors);
			using(StreamWriter writer = new StreamWriter(fileName))
			{
				writer.WriteLine(header);
				foreach(NShape shape in shapes)
				{
					NRectangleF b = shape.Bounds;
					writer.WriteLine(string.Format(CultureInfo.InvariantCulture, "shape {0} {1} {2} {3} {4}", b.X, b.Y, b.Width, b.Height, shape.Name));
				}
				foreach(NConnector connector in connectors)
				{
					int from = shapes.IndexOf(connector.FromShape), to = shapes.IndexOf(connector.ToShape);
					if(from >= 0 && to >= 0)
						writer.WriteLine("connector " + from + " " + to);
				}
			}
		}

		private static void Collect(NNodeList nodes, ArrayList shapes, ArrayList connectors)
		{
			foreach(INNode node in nodes)
			{
				if(node is NConnector)
					connectors.Add(node);
				else if(node is NGroup)
					Collect(((NGroup)node).Shapes, shapes, connectors);
				else if(node is NShape)
					shapes.Add(node);
			}
		}

		private static string ReadShapes(string fileName, NLayer layer)
		{
			ArrayList shapes = new ArrayList();
			string[] lines = File.ReadAllLines(fileName);
			for(int i = 1; i < lines.Length; i++)
			{
				string[] parts = lines[i].Split(new char[] { ' ' }, 6);
				if(parts[0] == "shape" && parts.Length >= 5)
				{
					NShape shape = new NRectangleShape(Parse(parts[1]), Parse(parts[2]), Parse(parts[3]), Parse(parts[4]));
					if(parts.Length > 5 && parts[5].Length > 0)
						shape.Name = parts[5];
					layer.AddChild(shape);
					shapes.Add(shape);
				}
				else if(parts[0] == "connector" && parts.Length >= 3)
				{
					layer.AddChild(new NConnector((NShape)shapes[int.Parse(parts[1])], (NShape)shapes[int.Parse(parts[2])]));
				}
			}
			return lines.Length == 0 ? "" : lines[0];
		}

		private static float Parse(string text)
		{
			return float.Parse(text, CultureInfo.InvariantCulture);
		}
	}

	/// <summary>Prints a drawing, one page, at its own scale.</summary>
	public class NPrintManager
	{
		private readonly NDrawingDocument m_Document;

		public NPrintManager(NDrawingDocument document)
		{
			m_Document = document;
		}

		/// <summary>The print document whose page shows the drawing.</summary>
		public PrintDocument CreatePrintDocument()
		{
			PrintDocument printDocument = new PrintDocument();
			m_Document.Settings.PageSettings.Apply(printDocument.DefaultPageSettings);
			printDocument.PrintPage += delegate(object sender, PrintPageEventArgs e)
			{
				e.Graphics.TranslateTransform(e.MarginBounds.X, e.MarginBounds.Y);
				foreach(NLayer layer in m_Document.Layers)
					NDrawingView.PaintNodes(e.Graphics, layer.Children, null);
				e.HasMorePages = false;
			};
			return printDocument;
		}

		public void ShowPrintPreview()
		{
			using(PrintPreviewDialog dialog = new PrintPreviewDialog())
			{
				dialog.Document = CreatePrintDocument();
				dialog.ShowDialog();
			}
		}

		/// <summary>Asks for a printer and prints.</summary>
		public void Print()
		{
			using(PrintDialog dialog = new PrintDialog())
			{
				dialog.Document = CreatePrintDocument();
				if(dialog.ShowDialog() == DialogResult.OK)
					dialog.Document.Print();
			}
		}
	}
}

namespace Nevron.Editors
{
	/// <summary>Edits a fill style: asks for its colour.</summary>
	public static class NFillStyleTypeEditor
	{
		public static bool Edit(NFillStyle fillStyle, bool inherited, out NFillStyle result)
		{
			Color color;
			result = NColorEditor.Ask(fillStyle.Color, out color) ? new NFillStyle(color) : null;
			return result != null;
		}
	}

	/// <summary>Edits a stroke style: asks for its colour.</summary>
	public static class NStrokeStyleTypeEditor
	{
		public static bool Edit(NStrokeStyle strokeStyle, bool inherited, out NStrokeStyle result)
		{
			Color color;
			result = NColorEditor.Ask(strokeStyle.Color, out color) ? new NStrokeStyle(strokeStyle.Width, color) : null;
			return result != null;
		}
	}

	/// <summary>Edits a background style: asks for its colour.</summary>
	public static class NBackgroundStyleTypeEditor
	{
		public static bool Edit(NBackgroundStyle backgroundStyle, out NBackgroundStyle result)
		{
			Color color;
			result = null;
			if(!NColorEditor.Ask(backgroundStyle.FillStyle.Color, out color))
				return false;
			result = new NBackgroundStyle();
			result.FillStyle = new NFillStyle(color);
			return true;
		}
	}

	/// <summary>Edits a copy of an object in a property grid; the copy is the result on OK.</summary>
	public static class NObjectTypeEditor
	{
		public static bool Edit<T>(T value, out T result) where T : ICloneable
		{
			T copy = (T)value.Clone();
			result = default(T);
			using(NHostableUserControl control = new NHostableUserControl())
			using(PropertyGrid grid = new PropertyGrid())
			{
				grid.Dock = DockStyle.Fill;
				grid.SelectedObject = copy;
				control.Text = typeof(T).Name;
				control.Size = new Size(360, 320);
				control.Controls.Add(grid);
				if(control.ShowInHostForm() != DialogResult.OK)
					return false;
			}
			result = copy;
			return true;
		}
	}

	/// <summary>Edits a protection: one check box for each ability the element has.</summary>
	public static class NAbilitiesTypeEditor
	{
		public static bool Edit(NAbilities protection, NAbilities abilities, out NAbilities result)
		{
			result = protection;
			using(NHostableUserControl control = new NHostableUserControl())
			using(CheckedListBox list = new CheckedListBox())
			{
				list.Dock = DockStyle.Fill;
				list.CheckOnClick = true;
				foreach(AbilitiesMask flag in Enum.GetValues(typeof(AbilitiesMask)))
				{
					if(flag == AbilitiesMask.None || flag == AbilitiesMask.AllAbilities || (abilities.Mask & flag) == 0)
						continue;
					list.Items.Add(flag, (protection.Mask & flag) != 0);
				}
				control.Text = "Protection";
				control.Controls.Add(list);
				if(control.ShowInHostForm() != DialogResult.OK)
					return false;
				AbilitiesMask mask = AbilitiesMask.None;
				foreach(AbilitiesMask flag in list.CheckedItems)
					mask |= flag;
				result = new NAbilities(mask);
			}
			return true;
		}
	}

	internal static class NColorEditor
	{
		internal static bool Ask(Color initial, out Color color)
		{
			using(ColorDialog dialog = new ColorDialog())
			{
				dialog.Color = initial;
				bool ok = dialog.ShowDialog() == DialogResult.OK;
				color = dialog.Color;
				return ok;
			}
		}
	}
}

namespace Nevron.Diagram.Editors
{
	/// <summary>Edits the elements of a container (the layers): shows them in a property grid.</summary>
	public static class NDiagramElementContainerTypeEditor
	{
		public static bool Edit(NNodeList elements)
		{
			object[] items = new object[elements.Count];
			for(int i = 0; i < items.Length; i++)
				items[i] = elements[i];
			using(Form form = new Form())
			using(PropertyGrid grid = new PropertyGrid())
			{
				form.Text = "Layers";
				grid.Dock = DockStyle.Fill;
				grid.SelectedObjects = items;
				form.Controls.Add(grid);
				form.ShowDialog();
			}
			return true;
		}
	}
}

// A diagram program's part for the 005 layouts and the 006 components: a drawing view of a few shapes and
// connectors, the commander with its status bar, property and library browsers, and a menu filled from the
// commander's commands. With "--demo file.png" it selects two shapes, chooses Layout > Align lefts from the
// menu, saves a picture of the window and exits.
using System;
using System.Collections;
using System.Drawing;
using System.Windows.Forms;

using Nevron.Diagram;
using Nevron.Diagram.WinForm;
using Nevron.Diagram.WinForm.Components;
using Nevron.Dom;

namespace NevronDiagramExample
{
	public class MainForm : Form
	{
		private readonly NDrawingView m_View = new NDrawingView();
		private readonly NDiagramStatusBar m_StatusBar = new NDiagramStatusBar();
		private readonly NPropertyBrowser m_PropertyBrowser = new NPropertyBrowser();
		private readonly NLibraryBrowser m_LibraryBrowser = new NLibraryBrowser();
		private readonly NDiagramCommander m_Commander = new NDiagramCommander();
		private readonly MenuStrip m_Menu = new MenuStrip();
		private readonly Hashtable m_Items = new Hashtable();

		public MainForm()
		{
			Text = "Diagram example";
			ClientSize = new Size(1100, 600);

			NDrawingDocument document = new NDrawingDocument();
			string[] names = { "Start", "Parse", "Check", "Store", "Report", "End" };
			NShape[] shapes = new NShape[names.Length];
			for(int i = 0; i < names.Length; i++)
			{
				shapes[i] = new NRectangleShape(40 + (i % 3) * 170 + (i * 17) % 40, 40 + (i / 3) * 150 + (i * 29) % 50, 90, 40);
				shapes[i].Name = names[i];
				document.ActiveLayer.AddChild(shapes[i]);
			}
			int[,] links = { { 0, 1 }, { 1, 2 }, { 1, 3 }, { 2, 4 }, { 3, 5 } };
			for(int i = 0; i < links.GetLength(0); i++)
				document.ActiveLayer.AddChild(new NConnector(shapes[links[i, 0]], shapes[links[i, 1]]));

			m_View.Document = document;
			m_View.Dock = DockStyle.Fill;
			m_PropertyBrowser.Dock = DockStyle.Right;
			m_PropertyBrowser.Width = 260;
			m_LibraryBrowser.Dock = DockStyle.Left;
			m_StatusBar.Dock = DockStyle.Bottom;
			m_StatusBar.View = m_View;
			m_PropertyBrowser.View = m_View;
			m_Commander.View = m_View;
			m_Commander.StatusBar = m_StatusBar;
			m_Commander.PropertyBrowser = m_PropertyBrowser;
			m_Commander.LibraryBrowser = m_LibraryBrowser;
			m_Commander.DelegateExit = Close;

			BuildMenu();
			Controls.Add(m_View);
			Controls.Add(m_LibraryBrowser);
			Controls.Add(m_PropertyBrowser);
			Controls.Add(m_StatusBar);
			Controls.Add(m_Menu);
			MainMenuStrip = m_Menu;
		}

		public NDrawingView View
		{
			get { return m_View; }
		}

		private static readonly string[] s_Titles = { "File", "Edit", "View", "View layout", "Format", "Tools", "Layout", "Modify", "Document", "Help", "Library" };

		/// <summary>One menu for each command range; a command's state is read when its menu opens.</summary>
		private void BuildMenu()
		{
			Hashtable menus = new Hashtable();
			foreach(NDiagramCommand command in m_Commander.Commands)
			{
				if(command is NDiagramMenuCommand || command is NDiagramComboCommand)
					continue;
				string title = s_Titles[command.RangeId];
				ToolStripMenuItem menu = (ToolStripMenuItem)menus[title];
				if(menu == null)
				{
					menus[title] = menu = new ToolStripMenuItem(title);
					menu.DropDownOpening += OnMenuOpening;
					m_Menu.Items.Add(menu);
				}
				ToolStripMenuItem item = new ToolStripMenuItem(command.Text);
				item.Tag = command;
				item.Click += OnItemClick;
				menu.DropDownItems.Add(item);
				m_Items[command.Id] = item;
			}
		}

		private static void OnMenuOpening(object sender, EventArgs e)
		{
			foreach(ToolStripMenuItem item in ((ToolStripMenuItem)sender).DropDownItems)
			{
				NDiagramCommand command = (NDiagramCommand)item.Tag;
				item.Enabled = command.Enabled;
				INDiagramCheckButtonCommand check = command as INDiagramCheckButtonCommand;
				item.Checked = check != null && check.Checked;
			}
		}

		private void OnItemClick(object sender, EventArgs e)
		{
			NDiagramCommand command = (NDiagramCommand)((ToolStripMenuItem)sender).Tag;
			try
			{
				if(command.Enabled && command is INDiagramButtonCommand)
					((INDiagramButtonCommand)command).Execute();
			}
			catch(System.ComponentModel.LicenseException ex)
			{
				// the layouts need a licence, and there is none
				MessageBox.Show(this, ex.Message, command.Text);
			}
			m_View.Refresh();
		}

		/// <summary>Selects the first two shapes, chooses Align lefts from the menu and saves a picture.</summary>
		public void Demo(string fileName)
		{
			NNodeList shapes = m_View.Document.ActiveLayer.Children.Filter(Nevron.Diagram.Filters.NFilters.Shape2D);
			NNodeList selection = new NNodeList();
			selection.Add(shapes[0]);
			selection.Add(shapes[4]);
			m_View.Selection.SingleSelect(selection);
			((ToolStripMenuItem)m_Items[(int)DiagramCommand.AlignLefts]).PerformClick();
			m_StatusBar.UpdateStatusBar();
			m_PropertyBrowser.UpdatePropertyGrid(true);
			Refresh();
			Application.DoEvents();
			using(Bitmap bitmap = new Bitmap(Width, Height))
			{
				using(Graphics g = Graphics.FromImage(bitmap))
					g.CopyFromScreen(Location, Point.Empty, Size);
				bitmap.Save(fileName, System.Drawing.Imaging.ImageFormat.Png);
			}
			Console.WriteLine("Align lefts moved '" + shapes[4] + "' to x = " + ((NShape)shapes[4]).Bounds.X);
		}

		[STAThread]
		public static void Main(string[] args)
		{
			Application.EnableVisualStyles();
			MainForm form = new MainForm();
			if(args.Length == 2 && args[0] == "--demo")
			{
				Timer timer = new Timer();
				timer.Interval = 1000;
				timer.Tick += delegate
				{
					timer.Stop();
					form.Demo(args[1]);
					form.Close();
				};
				form.Shown += delegate { timer.Start(); };
			}
			Application.Run(form);
		}
	}
}

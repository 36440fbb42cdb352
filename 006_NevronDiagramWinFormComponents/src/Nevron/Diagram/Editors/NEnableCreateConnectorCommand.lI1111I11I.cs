/*
 * Edits a collection of options categories in a hostable control: a list on the left shows
 * category names, and the property grid on the right shows the selected category. On load the
 * categories are updated with false, listed in collection order, and the first one is selected.
 * The OK button updates them with true and accepts the form.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using System.ComponentModel;

using Nevron.Editors;
using Nevron.GraphicsCore;
using Nevron.Diagram.WinForm.Components;

namespace Nevron.Diagram.Editors
{
	internal class NDiagramOptionsEditor : Nevron.Editors.NHostableUserControl
	{
		#region Fields
		private Nevron.Diagram.WinForm.Components.NOptionsCategoryCollection m_Categories;
		#endregion

		#region Constructors and Destructor
		public NDiagramOptionsEditor()
		{
			// Initialize default field values
			m_Categories		= new Nevron.Diagram.WinForm.Components.NOptionsCategoryCollection();
			
			// Initialize WinForm designer
			InitializeComponent();
		}
		#endregion

		#region WinForm designer generated code
		/// <summary>
		/// This method is required for Windows Forms designer support.
		/// </summary>
		private void InitializeComponent()
		{
			this.categoriesListView = new System.Windows.Forms.ListView();
			this.panel = new System.Windows.Forms.Panel();
			this.PropertyGrid = new System.Windows.Forms.PropertyGrid();
			this.splitter = new System.Windows.Forms.Splitter();
			this.panel.SuspendLayout();
			this.SuspendLayout();
			// 
			// categoriesListView
			// 
			this.categoriesListView.Dock			= System.Windows.Forms.DockStyle.Left;
			this.categoriesListView.HideSelection	= false;
			this.categoriesListView.Location		= new System.Drawing.Point(0, 0);
			this.categoriesListView.MultiSelect		= false;
			this.categoriesListView.Name			= "categoriesListView";
			this.categoriesListView.Size			= new System.Drawing.Size(144, 296);
			this.categoriesListView.TabIndex		= 0;
			this.categoriesListView.View			= System.Windows.Forms.View.List;
			this.categoriesListView.SelectedIndexChanged			+= new System.EventHandler(this.OnCategoriesSelectedIndexChanged);
			// 
			// panel
			// 
			this.panel.Controls.Add(this.PropertyGrid);
			this.panel.Controls.Add(this.splitter);
			this.panel.Controls.Add(this.categoriesListView);
			this.panel.Dock					= System.Windows.Forms.DockStyle.Fill;
			this.panel.Location				= new System.Drawing.Point(0, 0);
			this.panel.Name					= "panel";
			this.panel.Size					= new System.Drawing.Size(440, 296);
			this.panel.TabIndex				= 1;
			// 
			// PropertyGrid
			// 
			this.PropertyGrid.CommandsVisibleIfAvailable	= true;
			this.PropertyGrid.Dock			= System.Windows.Forms.DockStyle.Fill;
			this.PropertyGrid.LargeButtons	= false;
			this.PropertyGrid.LineColor		= System.Drawing.SystemColors.ScrollBar;
			this.PropertyGrid.Location		= new System.Drawing.Point(147, 0);
			this.PropertyGrid.Name			= "PropertyGrid";
			this.PropertyGrid.Size			= new System.Drawing.Size(293, 296);
			this.PropertyGrid.TabIndex		= 1;
			this.PropertyGrid.Text			= "lI1I1IIlIl";
			this.PropertyGrid.ViewBackColor	= System.Drawing.SystemColors.Window;
			this.PropertyGrid.ViewForeColor	= System.Drawing.SystemColors.WindowText;
			// 
			// splitter
			// 
			this.splitter.Location			= new System.Drawing.Point(144, 0);
			this.splitter.Name				= "splitter";
			this.splitter.Size				= new System.Drawing.Size(3, 296);
			this.splitter.TabIndex			= 1;
			this.splitter.TabStop			= false;
			// 
			// NDiagramOptionsEditor
			// 
			this.Controls.Add(this.panel);
			this.Name						= "NDiagramOptionsEditor";
			this.Size						= new System.Drawing.Size(440, 296);
			this.panel.ResumeLayout(false);
			this.ResumeLayout(false);
		}
		#endregion
		
		#region Public Properties

		public Nevron.Diagram.WinForm.Components.NOptionsCategoryCollection Categories
		{
			get{return m_Categories;}
			set
			{
				// A null collection is rejected, so m_Categories is never null for OnLoad and the
				// selection handler.
				if(value == null)
					throw new System.ArgumentNullException();
				
				m_Categories = value;
			}
		}
		#endregion
		#region Monitor Events
		private void OnCategoriesSelectedIndexChanged(object sender, System.EventArgs e)
		{
			if(categoriesListView.SelectedIndices.Count == 0)
			{
				PropertyGrid.SelectedObject = null;
				return;
			}
			
			// List items were added in collection order, so the selected item's index is also the
			// category's index; MultiSelect is off, so index 0 is the only selection.
			PropertyGrid.SelectedObject = m_Categories[categoriesListView.SelectedIndices[0]];
		}
		#endregion

		#region Overrides
		public override string GetFormTitle()
		{
			return "Diagram Options";
		}
		
		public override bool GetFormSizable()
		{
			return true;
		}
		
		public override bool OnFormOKButtonClicked()
		{
			m_Categories.Update(true);
			return true;
		}
		
		protected override void Dispose( bool disposing )
		{
			if(disposing && components != null)
				components.Dispose();
			
			base.Dispose( disposing );
		}
		
		protected override void OnLoad(System.EventArgs e)
		{
			base.OnLoad(e);
			
			m_Categories.Update(false);
			foreach(Nevron.Diagram.WinForm.Components.NOptionsCategory category in m_Categories)
				categoriesListView.Items.Add(category.Name);

			// Selecting the first item raises SelectedIndexChanged, which fills the property grid;
			// an empty collection leaves the grid empty.
			if(categoriesListView.Items.Count != 0)
				categoriesListView.Items[0].Selected = true;
		}
		#endregion
		#region Nested Members
		private System.Windows.Forms.ListView categoriesListView;
		private System.Windows.Forms.Panel panel;
		private System.Windows.Forms.Splitter splitter;
		private System.Windows.Forms.PropertyGrid PropertyGrid;
		private System.ComponentModel.Container components;
		#endregion
	}
}

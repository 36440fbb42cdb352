using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;

using Nevron.Dom;
using Nevron.Editors;

namespace Nevron.Diagram.Editors
{
	#region NLayoutHostEditorForm

	/// <summary>
	/// A form that hosts a layout editor control.
	/// </summary>
	internal class NLayoutHostEditorForm : NHostableUserControl
	{
		#region Constructors

		/// <summary>
		/// Constructor.
		/// </summary>
		public NLayoutHostEditorForm(Layout.NLayout layout, NNodeList elements)
		{
			// Both arguments are required because loading and applying the layout use them with no
			// null checks.
			if(layout == null)
			{
				throw new ArgumentNullException("layout");
			}
			
			if(elements == null)
			{
				throw new ArgumentNullException("elements");
			}

			m_Layout = layout;
			m_Elements = elements; 

			InitializeComponent();
		}
		#endregion

		/// <summary>
		/// Raises the OnLoad event.
		/// </summary>
		/// <param name="e">An EventArgs that is the event data.</param>
		protected override void OnLoad(EventArgs e)
		{
			base.OnLoad (e);
			
			this.PropertyGrid.SelectedObject = m_Layout;

			// Apply is enabled only while the layout can run on the elements, and it is checked
			// again after each property edit.
			this.GetFormApplyButton().Enabled = m_Layout.CanLayout(m_Elements);
		}
		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		/// <param name="disposing">True if disposing taking place.</param>
		protected override void Dispose( bool disposing )
		{
			if (disposing && (components != null))
				components.Dispose();
			
			base.Dispose( disposing );
		}

		#region Component Designer generated code

		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.PropertyGrid = new System.Windows.Forms.PropertyGrid();
			this.SuspendLayout();
			// 
			// PropertyGrid
			// 
			this.PropertyGrid.CommandsBackColor = System.Drawing.Color.FromArgb(((System.Byte)(226)), ((System.Byte)(231)), ((System.Byte)(191)));
			this.PropertyGrid.CommandsVisibleIfAvailable = true;
			this.PropertyGrid.Dock = System.Windows.Forms.DockStyle.Fill;
			this.PropertyGrid.LargeButtons = false;
			this.PropertyGrid.LineColor = System.Drawing.SystemColors.ScrollBar;
			this.PropertyGrid.Location = new System.Drawing.Point(0, 0);
			this.PropertyGrid.Name = "PropertyGrid";
			this.PropertyGrid.Size = new System.Drawing.Size(560, 397);
			this.PropertyGrid.TabIndex = 37;
			this.PropertyGrid.Text = "PropertyGrid";
			this.PropertyGrid.ViewBackColor = System.Drawing.SystemColors.Window;
			this.PropertyGrid.ViewForeColor = System.Drawing.SystemColors.WindowText;
			this.PropertyGrid.PropertyValueChanged += new PropertyValueChangedEventHandler(OnPropertyValueChanged);
			// 
			// NLayoutHostEditorForm
			// 
			this.Controls.Add(this.PropertyGrid);
			this.Name = "NLayoutHostEditorForm";
			this.Size = new System.Drawing.Size(560, 397);
			this.ResumeLayout(false);

		}
		#endregion

		#region Overrides

		/// <summary>
		/// Gets the title of the form.
		/// </summary>
		/// <returns>The title of the form.</returns>
		public override string GetFormTitle()
		{
			return m_Layout.Name;
		}
		/// <summary>
		/// Gets the resizeable property of the form.
		/// </summary>
		/// <returns>True if the form must be resizeable, false otherwise.</returns>
		public override bool GetFormSizable()
		{
			return true;
		}
		/// <summary>
		/// Called when the form apply button is clicked.
		/// </summary>
		public override void OnFormApplyButtonClicked()
		{
			// Layout runs its own transaction, and the views are refreshed only when the layout
			// has a document.
			m_Layout.Layout(m_Elements);

			if(m_Layout.m_Document != null)
				m_Layout.m_Document.SmartRefreshAllViews();
		}
		/// <summary>
		/// Gets the buttons the form must display.
		/// </summary>
		/// <returns>The buttons the form must display.</returns>
		public override NFormButton GetFormButtons()
		{
			return NFormButton.OK | NFormButton.Cancel | NFormButton.Apply;
		}
		#endregion

		#region Event Handlers
		
		private void OnPropertyValueChanged(object s, PropertyValueChangedEventArgs e)
		{
			// A property change can make the layout able or unable to run, so the Apply button is
			// re-evaluated on each change.
			this.GetFormApplyButton().Enabled = m_Layout.CanLayout(m_Elements);
		}

		#endregion

		#region Fields
		
		/// <summary>
		/// Used to store the layout.
		/// </summary>
		public Layout.NLayout	m_Layout;

		/// <summary>
		/// Used to store the elements to be layouted.
		/// </summary>
		public NNodeList		m_Elements;

		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;
		private System.Windows.Forms.PropertyGrid PropertyGrid;
		#endregion
	}

	#endregion
}

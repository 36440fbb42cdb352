/*
 * A user control that edits one object of a drawing view in a PropertyGrid. A combo box chooses
 * whether that object is the selection anchor, the document, its active layer or the view itself.
 * A timer, the refresh button and the combo all go through UpdatePropertyGrid, which picks the
 * object for the current mode. The timer swaps the object only when it has changed, while the
 * button and the combo force the grid to take it again. Edits made in the grid are applied by
 * repainting the affected views, and nothing is shown until View is set.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

using Nevron.Dom;
using Nevron.Diagram;
using Nevron.Diagram.WinForm;
using Nevron.UI.WinForm.Controls;

namespace Nevron.Diagram.WinForm.Components
{
	/// <summary>
	/// Used to specify which object will be edited by the property browser.
	/// </summary>
	public enum PropertyBrowserMode
	{
		/// <summary>
		/// The combo items are added in this order, and OnSelectorSelectedIndexChanged casts the
		/// selected index straight to this enum, so the two orders must match.
		/// </summary>
		SelectionAnchor,
		Document,
		ActiveLayer,
		View
	}

	[ToolboxItem(true)]
	[ToolboxBitmap(typeof(NPropertyBrowser), "Images.PropertyBrowserIcon.bmp")]
	[LicenseProvider(typeof(NDWFCLicenseProvider))]
	public class NPropertyBrowser : System.Windows.Forms.UserControl
	{
		#region Constructors
		public NPropertyBrowser()
		{
			// Trick for assemblie to be loaded and initialized automatically
			NSystemLoadAssemblyType system =  new NSystemLoadAssemblyType();
			Nevron.Presentation.NPresentationLoadAssemblyType pres = new Nevron.Presentation.NPresentationLoadAssemblyType();
			Nevron.Diagram.NDiagramLoadAssemblyType diag = new Nevron.Diagram.NDiagramLoadAssemblyType();
			Nevron.Diagram.Layout.NDiagramLayoutLoadAssemblyType lay = new Nevron.Diagram.Layout.NDiagramLayoutLoadAssemblyType();
			Nevron.Diagram.Shapes.NDiagramShapesLoadAssemblyType shapes = new Nevron.Diagram.Shapes.NDiagramShapesLoadAssemblyType();
			NDiagramWinFormLoadAssemblyType winform = new NDiagramWinFormLoadAssemblyType();
			Nevron.Diagram.Templates.NDiagramTemplatesLoadAssemblyType templates = new Nevron.Diagram.Templates.NDiagramTemplatesLoadAssemblyType();

			LicenseManager.IsValid(GetType());
			InitializeComponent();

			// Initialize mode
			m_Mode = PropertyBrowserMode.SelectionAnchor;
			
			// Initialize view
			m_View = null;

			// Initialize combo box
			m_Selector.Items.Add(new NListBoxItem(0, "Selection Anchor"));
			m_Selector.Items.Add(new NListBoxItem(1, "Document"));
			m_Selector.Items.Add(new NListBoxItem(2, "Active Layer"));
			m_Selector.Items.Add(new NListBoxItem(3, "View"));
			// Setting the index fires the handler wired in InitializeComponent. That handler calls
			// UpdatePropertyGrid, which returns at once because m_View is still null.
			m_Selector.SelectedIndex = 0;
			m_Selector.ImageList = NDWFCR.ImageListPropertyBrowser;

			// Initialize the tooltip
			m_ToolTip = new ToolTip();
			
			// Initialize the refresh button
			m_RefreshButton.Image = NDWFCR.BitmapRefreshPropertyBrowserButton;

			// Initialize the timer
			m_Timer = new Timer();
			m_Timer.Interval =  300;
			m_Timer.Tick += new EventHandler(OnTimerTick);
			// Started here, so auto refresh is on from construction at the 300 ms interval that
			// the RefreshInterval and AutoRefresh defaults describe.
			m_Timer.Start();
		}
		#endregion

		#region Public Properites

		/// <summary>
		/// Gets/sets the view associated with the property browser
		/// </summary>
		[Description("Gets/sets the view associated with the property browser"),
			Category("Data")]
		public NDrawingView View
		{
			get
			{
				return m_View;
			}
			set
			{
				m_View = value;
			}
		}

		/// <summary>
		/// Gets the object selector panel associated with the property browser
		/// </summary>
		[Browsable(false)]
		public Panel ObjectSelectorPanel
		{
			get
			{
				return m_ObjectSelectorPanel;
			}
		}

		/// <summary>
		/// Gets the aproperty grid associated with the property browser
		/// </summary>
		[Browsable(false)]
		public PropertyGrid PropertyGrid
		{
			get
			{
				return m_PropertyGrid;
			}
		}

		/// <summary>
		/// Gets/sets the mode of the property browser
		/// </summary>
		[Description("Gets/sets the mode of the property browser"),
			DefaultValue(PropertyBrowserMode.SelectionAnchor),
			Category("Behavior")]
		public PropertyBrowserMode Mode
		{
			get
			{
				return m_Mode;
			}
			// Setting Mode only stores the value. The combo box is not updated, and the grid shows
			// the new object at the next timer tick or refresh.
			set
			{
				if(m_Mode == value)
					return;

				m_Mode = value;
			}
		}

		/// <summary>
		/// Gets/sets the auto refresh interval
		/// </summary>
		[Description("Gets/sets the auto refresh interval"),
			DefaultValue(300),
			Category("Behavior")]
		public int RefreshInterval
		{
			get
			{
				return m_Timer.Interval;
			}
			set
			{
				m_Timer.Interval = value;
			}
		}

		/// <summary>
		/// Gets/sets whether the property browser is automatically refreshed
		/// </summary>
		[Description("Gets/sets whether the property browser is automatically refreshed"),
			DefaultValue(true),
			Category("Behavior")]
		public bool AutoRefresh
		{
			get
			{
				return m_Timer.Enabled;
			}
			set
			{
				m_Timer.Enabled = value;
			}
		}

		#endregion

		#region Public Methods

		/// <summary>
		/// Updates the property grid of the property browser
		/// </summary>
		/// <param name="complete">If true the property grid is updated inadvence, regardless of whether the anchor is different or not</param>
		public virtual void UpdatePropertyGrid(bool complete)
		{
			if(m_View == null)
				return;

			// Timer ticks do nothing while the control is not visible.
			if(!this.Visible)
				return;
			
			// Get the selected section edit anchor
			INNode newAnchorNode = null;
			switch(m_Mode)
			{
				case PropertyBrowserMode.SelectionAnchor:
					newAnchorNode = m_View.Selection.AnchorNode;
					break;
				case PropertyBrowserMode.Document:
					// In Document and ActiveLayer mode, a view without a document leaves the
					// object null, which empties the grid.
					if(m_View.Document != null)
						newAnchorNode = m_View.Document;
					break;
				case PropertyBrowserMode.ActiveLayer:
					if(m_View.Document != null)
						newAnchorNode = m_View.Document.ActiveLayer;
					break;
				case PropertyBrowserMode.View:
					newAnchorNode = m_View;
					break;
			}

			// Compares by reference. With complete false, the grid is reassigned only when the
			// object has changed, so timer ticks do not reset it while the same object stays
			// chosen. With complete true, it is reassigned anyway so that it reads the values
			// again.
			if(m_PropertyGrid.SelectedObject != newAnchorNode || complete)
				m_PropertyGrid.SelectedObject = newAnchorNode;
		}


		/// <summary>
		/// Called when a property value has changed
		/// </summary>
		protected virtual void OnPropertyValueChanged(object s, PropertyValueChangedEventArgs e)
		{
			if(m_View == null)
				return;

			// Update the property grid
			switch(m_Mode)
			{
				// A change to the anchor, document or layer can show in every view of the
				// document, so all of them are refreshed; a view property needs only this view
				// repainted.
				case PropertyBrowserMode.SelectionAnchor:
				case PropertyBrowserMode.Document:
				case PropertyBrowserMode.ActiveLayer:
					if(m_View.Document != null)
						m_View.Document.SmartRefreshAllViews();
					break;
				case PropertyBrowserMode.View:
					m_View.Refresh();
					break;
			}
		}
		#endregion

		#region Overrides
		protected override void Dispose(bool disposing)
		{
			if(disposing)
			{
				if(components != null)
				{
					components.Dispose();
				}
			}
		
			// The timer and tooltip are created outside the components container, so they are
			// disposed here directly.
			if(m_Timer != null)
				m_Timer.Dispose();

			if(m_ToolTip != null)
				m_ToolTip.Dispose();

			base.Dispose(disposing);
		}
		#endregion

		#region Private Methods
		private void InitializeComponent()
		{
			this.m_PropertyGrid = new System.Windows.Forms.PropertyGrid();
			this.m_ObjectSelectorPanel = new System.Windows.Forms.Panel();
			this.m_RefreshButton = new Nevron.UI.WinForm.Controls.NButton();
			this.m_Selector = new Nevron.UI.WinForm.Controls.NComboBox();
			this.m_Splitter = new System.Windows.Forms.Splitter();
			this.m_ObjectSelectorPanel.SuspendLayout();
			this.SuspendLayout();
			// 
			// m_PropertyGrid
			// 
			this.m_PropertyGrid.CommandsBackColor = System.Drawing.Color.FromArgb(((System.Byte)(226)), ((System.Byte)(231)), ((System.Byte)(191)));
			this.m_PropertyGrid.CommandsVisibleIfAvailable = true;
			this.m_PropertyGrid.Dock = System.Windows.Forms.DockStyle.Fill;
			this.m_PropertyGrid.LargeButtons = false;
			this.m_PropertyGrid.LineColor = System.Drawing.SystemColors.ScrollBar;
			this.m_PropertyGrid.Location = new System.Drawing.Point(0, 31);
			this.m_PropertyGrid.Name = "m_PropertyGrid";
			this.m_PropertyGrid.Size = new System.Drawing.Size(384, 356);
			this.m_PropertyGrid.TabIndex = 6;
			this.m_PropertyGrid.Text = "PropertyGrid";
			this.m_PropertyGrid.ViewBackColor = System.Drawing.SystemColors.Window;
			this.m_PropertyGrid.ViewForeColor = System.Drawing.SystemColors.WindowText;
			this.m_PropertyGrid.PropertyValueChanged += new PropertyValueChangedEventHandler(OnPropertyValueChanged);
			// 
			// m_ObjectSelectorPanel
			// 
			this.m_ObjectSelectorPanel.Controls.Add(this.m_RefreshButton);
			this.m_ObjectSelectorPanel.Controls.Add(this.m_Selector);
			this.m_ObjectSelectorPanel.Dock = System.Windows.Forms.DockStyle.Top;
			this.m_ObjectSelectorPanel.Location = new System.Drawing.Point(0, 0);
			this.m_ObjectSelectorPanel.Name = "m_ObjectSelectorPanel";
			this.m_ObjectSelectorPanel.Size = new System.Drawing.Size(384, 28);
			this.m_ObjectSelectorPanel.TabIndex = 7;
			// 
			// m_RefreshButton
			// 
			this.m_RefreshButton.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
				| System.Windows.Forms.AnchorStyles.Right)));
			this.m_RefreshButton.Location = new System.Drawing.Point(354, 3);
			this.m_RefreshButton.Name = "m_RefreshButton";
			this.m_RefreshButton.Size = new System.Drawing.Size(27, 23);
			this.m_RefreshButton.TabIndex = 2;
			this.m_RefreshButton.Click += new System.EventHandler(this.OnRefreshButtonClick);
			this.m_RefreshButton.MouseMove += new System.Windows.Forms.MouseEventHandler(this.OnRefreshButtonMouseMove);
			this.m_RefreshButton.MouseLeave += new System.EventHandler(this.OnMouseMove);
			// 
			// m_Selector
			// 
			this.m_Selector.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
				| System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right)));
			this.m_Selector.Location = new System.Drawing.Point(3, 3);
			this.m_Selector.Name = "m_Selector";
			this.m_Selector.Size = new System.Drawing.Size(348, 22);
			this.m_Selector.TabIndex = 1;
			this.m_Selector.SelectedIndexChanged += new System.EventHandler(this.OnSelectorSelectedIndexChanged);
			// 
			// m_Splitter
			// 
			this.m_Splitter.Dock = System.Windows.Forms.DockStyle.Top;
			this.m_Splitter.Enabled = false;
			this.m_Splitter.Location = new System.Drawing.Point(0, 28);
			this.m_Splitter.Name = "m_Splitter";
			this.m_Splitter.Size = new System.Drawing.Size(384, 3);
			this.m_Splitter.TabIndex = 8;
			this.m_Splitter.TabStop = false;
			// 
			// NPropertyBrowser
			// 
			this.Controls.Add(this.m_PropertyGrid);
			this.Controls.Add(this.m_Splitter);
			this.Controls.Add(this.m_ObjectSelectorPanel);
			this.Name = "NPropertyBrowser";
			this.Size = new System.Drawing.Size(384, 387);
			this.MouseLeave += new System.EventHandler(this.OnMouseMove);
			this.m_ObjectSelectorPanel.ResumeLayout(false);
			this.ResumeLayout(false);

		}

		private void OnSelectorSelectedIndexChanged(object sender, System.EventArgs e)
		{
			m_Mode = (PropertyBrowserMode)m_Selector.SelectedIndex;
			UpdatePropertyGrid(true);
		}

		private void OnTimerTick(object sender, System.EventArgs e)
		{
			UpdatePropertyGrid(false);
		}
		
		private void OnRefreshButtonClick(object sender, System.EventArgs e)
		{
			UpdatePropertyGrid(true);
		}
		
		/// <summary>
		/// The tooltip is set only when its text differs, so repeated mouse moves over the button
		/// do not reset it. Leaving the button or the control clears it through OnMouseMove.
		/// </summary>
		private void OnRefreshButtonMouseMove(object sender, MouseEventArgs e)
		{
			if(m_ToolTip.GetToolTip(m_RefreshButton) != "Refresh properties")
				m_ToolTip.SetToolTip(m_RefreshButton, "Refresh properties");
		}
		
		private void OnMouseMove(object sender, System.EventArgs e)
		{
			m_ToolTip.SetToolTip(m_RefreshButton, "");
		}
		#endregion

		#region Fields
		private PropertyBrowserMode m_Mode;
		private NDrawingView m_View;
		private Timer m_Timer;
		private ToolTip m_ToolTip;
		private System.Windows.Forms.PropertyGrid m_PropertyGrid;
		private Panel m_ObjectSelectorPanel;
		private Splitter m_Splitter;
		private NComboBox m_Selector;
		private NButton m_RefreshButton;
		private System.ComponentModel.Container components;
		#endregion
	}
}

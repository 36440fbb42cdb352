/*
 * Shows six panels for a drawing view: primary and secondary text, mouse position, measurement
 * unit, and Ctrl and Shift key indicators. A Windows Forms timer created in the constructor calls
 * UpdateStatusBar on each tick, every 200 ms unless RefreshInterval changes it. Each update asks
 * the attached view to fill a status info object and copies its strings into the panels. With no
 * view attached, the text panels are cleared and only the key indicators stay current.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;

using Nevron.GraphicsCore;

namespace Nevron.Diagram.WinForm.Components
{
	/// <summary>
	/// A skinnable status bar control with one primary and one secondary panel
	/// </summary>
	[ToolboxBitmap(typeof(NDiagramStatusBar), "Images.DiagramStatusBarIcon.bmp")]
	[ToolboxItem(true)]
	[LicenseProvider(typeof(NDWFCLicenseProvider))]
	public class NDiagramStatusBar : Nevron.UI.WinForm.Controls.NStatusBar
	{
		#region Constructors

		public NDiagramStatusBar(): base()
		{
			// Creating an instance of a type makes the runtime load the assembly that defines it,
			// so these seven locals load those assemblies when the control is built. The objects
			// are not used afterward.
			Nevron.NSystemLoadAssemblyType nSystemLoadAssemblyType = new Nevron.NSystemLoadAssemblyType();
			Nevron.Presentation.NPresentationLoadAssemblyType nPresentationLoadAssemblyType = new Nevron.Presentation.NPresentationLoadAssemblyType();
			Nevron.Diagram.NDiagramLoadAssemblyType nDiagramLoadAssemblyType = new Nevron.Diagram.NDiagramLoadAssemblyType();
			Nevron.Diagram.Layout.NDiagramLayoutLoadAssemblyType nDiagramLayoutLoadAssemblyType = new Nevron.Diagram.Layout.NDiagramLayoutLoadAssemblyType();
			Nevron.Diagram.Shapes.NDiagramShapesLoadAssemblyType nDiagramShapesLoadAssemblyType = new Nevron.Diagram.Shapes.NDiagramShapesLoadAssemblyType();
			Nevron.Diagram.WinForm.NDiagramWinFormLoadAssemblyType nDiagramWinFormLoadAssemblyType = new Nevron.Diagram.WinForm.NDiagramWinFormLoadAssemblyType();
			Nevron.Diagram.Templates.NDiagramTemplatesLoadAssemblyType nDiagramTemplatesLoadAssemblyType = new Nevron.Diagram.Templates.NDiagramTemplatesLoadAssemblyType();

			// Runs the component license check for this type through the license provider named on
			// the class.
			LicenseManager.IsValid(GetType());

			m_View = null;

			// Panels appear in the order they are added, left to right: primary, secondary, mouse
			// position, measurement unit, Ctrl, Shift.
			m_PrimaryPanel = new Nevron.UI.WinForm.Controls.NStatusBarPanel();

			// Spring gives the primary panel whatever width the other panels leave over.
			m_PrimaryPanel.AutoSize = StatusBarPanelAutoSize.Spring;
			Panels.Add(m_PrimaryPanel);

			m_SecondaryPanel = new Nevron.UI.WinForm.Controls.NStatusBarPanel();

			// The secondary and mouse-position panels size to their text but never go narrower
			// than 250 and 150 pixels.
			m_SecondaryPanel.AutoSize = StatusBarPanelAutoSize.Contents;
			m_SecondaryPanel.MinWidth = 250;
			Panels.Add(m_SecondaryPanel);

			m_MousePositionPanel = new Nevron.UI.WinForm.Controls.NStatusBarPanel();

			m_MousePositionPanel.AutoSize = StatusBarPanelAutoSize.Contents;
			m_MousePositionPanel.MinWidth = 150;
			Panels.Add(m_MousePositionPanel);

			m_MeasurementUnitPanel = new Nevron.UI.WinForm.Controls.NStatusBarPanel();
			// The measurement-unit, Ctrl and Shift panels keep fixed widths of 100, 40 and 40.
			// Their size stays the same when their text switches between a value and empty.
			m_MeasurementUnitPanel.AutoSize = StatusBarPanelAutoSize.None;
			m_MeasurementUnitPanel.Width = 100;
			m_MeasurementUnitPanel.MinWidth = 100;
			m_MeasurementUnitPanel.Alignment = HorizontalAlignment.Center;
			Panels.Add(m_MeasurementUnitPanel);

			m_ControlPanel = new Nevron.UI.WinForm.Controls.NStatusBarPanel();
			m_ControlPanel.AutoSize = StatusBarPanelAutoSize.None;
			m_ControlPanel.Width = 40;
			m_ControlPanel.MinWidth = 40;
			m_ControlPanel.Alignment = HorizontalAlignment.Left;
			Panels.Add(m_ControlPanel);

			m_ShiftPanel = new Nevron.UI.WinForm.Controls.NStatusBarPanel();
			m_ShiftPanel.AutoSize = StatusBarPanelAutoSize.None;
			m_ShiftPanel.Width = 40;
			m_ShiftPanel.MinWidth = 40;
			m_ShiftPanel.Alignment = HorizontalAlignment.Left;
			Panels.Add(m_ShiftPanel);

			// A Windows Forms timer raises Tick on the UI thread, so UpdateStatusBar can set panel
			// text directly. The timer runs from construction on.
			m_Timer = new System.Windows.Forms.Timer();
			m_Timer.Interval = 200;
			m_Timer.Tick += new System.EventHandler(this.OnTimerTick);
			m_Timer.Start();
		}

		#endregion

		#region Properties

		/// <summary>
		/// Gets or sets the view associated with this statusbar.
		/// </summary>
		[Category("Data")]
		[ Description("Gets/sets the view associated with the statusbar")]
		public NDrawingView View
		{
			get
			{
				return this.m_View;
			}
			// Null is accepted; the next tick then clears the text panels.
			set
			{
				this.m_View = value;
			}
		}

		/// <summary>
		/// Gets or sets the refresh interval. 200 milliseconds is default.
		/// </summary>
		[DefaultValue(200)]
		[Description("Gets/sets the auto refresh interval")]
		[Category("Behavior")]
		public int RefreshInterval
		{
			get
			{
				return this.m_Timer.Interval;
			}
			// Writes straight to the timer. Timer.Interval throws for values below 1.
			set
			{
				this.m_Timer.Interval = value;
			}
		}

		/// <summary>
		/// Get or sets whether the status bar should be automatically refreshed or not. True is default.
		/// </summary>
		[DefaultValue(true)]
		[Description("Gets/sets whether the statusbar is automatically refreshed")]
		[Category("Behavior")]
		public bool AutoRefresh
		{
			get
			{
				return this.m_Timer.Enabled;
			}
			// Turning the timer off stops the periodic refresh; UpdateStatusBar can still be
			// called directly.
			set
			{
				this.m_Timer.Enabled = value;
			}
		}

		/// <summary>
		/// Gets the primary status bar panel
		/// </summary>
		[Browsable(false)]
		public Nevron.UI.WinForm.Controls.NStatusBarPanel PrimaryPanel
		{
			get
			{
				return this.m_PrimaryPanel;
			}
		}

		/// <summary>
		/// Gets the secondary status bar panel
		/// </summary>
		[Browsable(false)]
		public Nevron.UI.WinForm.Controls.NStatusBarPanel SecondaryPanel
		{
			get
			{
				return this.m_SecondaryPanel;
			}
		}

		/// <summary>
		/// Gets the mouse status bar panel
		/// </summary>
		[Browsable(false)]
		public Nevron.UI.WinForm.Controls.NStatusBarPanel MousePositionPanel
		{
			get
			{
				return this.m_MousePositionPanel;
			}
		}

		/// <summary>
		/// Gets the measurement unit status bar panel
		/// </summary>
		[Browsable(false)]
		public Nevron.UI.WinForm.Controls.NStatusBarPanel MeasurementUnitPanel
		{
			get
			{
				return this.m_MeasurementUnitPanel;
			}
		}

		/// <summary>
		/// Gets the control key indicator panel
		/// </summary>
		[Browsable(false)]
		public Nevron.UI.WinForm.Controls.NStatusBarPanel ControlPanel
		{
			get
			{
				return this.m_ControlPanel;
			}
		}

		/// <summary>
		/// Gets the shift key indicator panel
		/// </summary>
		[Browsable(false)]
		public Nevron.UI.WinForm.Controls.NStatusBarPanel ShiftPanel
		{
			get
			{
				return this.m_ShiftPanel;
			}
		}
		#endregion

		#region Methods
		/// <summary>
		/// Rebuilds every panel's text from the current modifier keys and, if attached, the view.
		/// For example, with Shift held and Ctrl released, the Shift panel reads SHIFT and the Ctrl
		/// panel is empty.
		/// </summary>
		public virtual void UpdateStatusBar()
		{
			if(this.m_View == null)
			{
				// Only the no-view branch skips work while hidden. With a view attached, the
				// panels refresh even when the bar is not visible.
				if (!Visible)
					return;

				// ModifierKeys is a bit mask, so each key is tested separately; holding Ctrl+Shift
				// lights both indicators.
				if((Control.ModifierKeys & Keys.Shift) == Keys.Shift)
		            this.ShiftPanel.Text = "SHIFT";
				else
					this.ShiftPanel.Text = "";

				if((Control.ModifierKeys & Keys.Control) == Keys.Control)
					this.ControlPanel.Text = "CTRL";
				else
					this.ControlPanel.Text = "";

				this.m_PrimaryPanel.Text = "";
				this.m_SecondaryPanel.Text = "";
				this.m_MousePositionPanel.Text = "";
				this.m_MeasurementUnitPanel.Text = "";
			}
			else
			{
				// A fresh info object is handed to the view on each call, so no strings carry over
				// from the previous tick.
				NStatusBarInfo info = new NStatusBarInfo();
				this.m_View.UpdateStatusBarInfo(info);

				if((Control.ModifierKeys & Keys.Shift) == Keys.Shift)
					this.ShiftPanel.Text = "SHIFT";
				else
					this.ShiftPanel.Text = "";

				if((Control.ModifierKeys & Keys.Control) == Keys.Control)
					this.ControlPanel.Text = "CTRL";
				else
					this.ControlPanel.Text = "";

				this.m_PrimaryPanel.Text = info.Primary;
				this.m_SecondaryPanel.Text = info.Secondary;
				this.m_MousePositionPanel.Text = info.MousePosition;
				this.m_MeasurementUnitPanel.Text = info.MeasurementUnit;
			}
		}
		#endregion

		#region Timer Ticks
		/// <summary>
		/// Every tick performs a full refresh; sender and event arguments are ignored.
		/// </summary>
		private void OnTimerTick(object sender, System.EventArgs e)
		{
			UpdateStatusBar();
		}

		/// <summary>
		/// Stops and releases the refresh timer together with the control.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			// Stopping and disposing the timer ends the ticks that would call UpdateStatusBar. On
			// the finalizer path (disposing false) the timer is not touched.
			if (disposing && m_Timer != null)
			{
				m_Timer.Stop();
				m_Timer.Dispose();
			}
			base.Dispose(disposing);
		}
		#endregion

		#region Fields
		/// <summary>
		/// Null means no view is attached; UpdateStatusBar checks it on every tick.
		/// </summary>
		private NDrawingView			m_View;
		private System.Windows.Forms.Timer m_Timer;

		private Nevron.UI.WinForm.Controls.NStatusBarPanel m_PrimaryPanel;
		private Nevron.UI.WinForm.Controls.NStatusBarPanel m_SecondaryPanel;
		private Nevron.UI.WinForm.Controls.NStatusBarPanel m_MousePositionPanel;
		private Nevron.UI.WinForm.Controls.NStatusBarPanel m_MeasurementUnitPanel;
		private Nevron.UI.WinForm.Controls.NStatusBarPanel m_ControlPanel;
		private Nevron.UI.WinForm.Controls.NStatusBarPanel m_ShiftPanel;

		#endregion
	}
}

/*
 * Connects a VBChartWin to the Windows Forms designer. Initialize marks the control as being in
 * design time and stores this designer on it. It then subscribes to selection changes, to
 * component removal and to the design-time events of the grid, title, legend and each annotation,
 * so that edits made on those chart parts reach the host as component changes. Annotations added
 * later are hooked through the add event of the annotation list. Dispose detaches the same
 * handlers, and because delegates compare by target and method, the new delegate instances it
 * creates remove the ones added earlier.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Design;
using System.ComponentModel.Design;
using System.ComponentModel.Design.Serialization;
using System.Windows.Forms;
using System.Windows.Forms.Design;
using SolvoTro.IxsaVex.SeriesData;

namespace SolvoTro.IxsaVex.Charting

{
	/// <summary>
	/// VBChart Designer class.
	/// </summary>
	public class WinChartDesigner : ControlDesigner
	{
		/// <summary>
		/// GetHitTest reads this flag. While it is true, every point counts as a hit, so the
		/// designer passes mouse input to the control instead of handling selection and dragging
		/// itself.
		/// </summary>
		internal bool enableDragBox = true;

		public  WinChartDesigner()
		{
		}

		/// <summary>
		/// Passing null for the member and for both values reports a change to the component as a
		/// whole rather than to one property.
		/// </summary>
		internal void MakeAllPropertiesDirty()
		{
			this.RaiseComponentChanged(null, null, null);
		}	

		public override void Initialize(IComponent component)
		{
			base.Initialize (component);

			VBChartWin c = (VBChartWin)component;
			c.InDesignTime = true;

			c.controlDesigner = this;

			ISelectionService selMgr = (ISelectionService)this.GetService(typeof(ISelectionService));
			IComponentChangeService acs = (IComponentChangeService) this.GetService(typeof(IComponentChangeService));
			
			IDesignerHost dh =(IDesignerHost)this.GetService(typeof(IDesignerHost)); 
		
			selMgr.SelectionChanged += new EventHandler(OnSelectionChanged);

			acs.ComponentRemoving += new ComponentEventHandler(OnComponentRemoving);
			
			// The grid, title, legend and annotation list are reached only when a chart exists;
			// without one, none of those handlers are attached.
			if (c.Chart != null)
			{
				c.Chart.Grid.DesignTimeEvent += new PropertyObject.DesignTimeEventHandler(HandleDesignTimeEvent);
				c.Chart.ChartTitle.DesignTimeEvent += new PropertyObject.DesignTimeEventHandler(HandleDesignTimeEvent);
				c.Chart.Legend.DesignTimeEvent += new PropertyObject.DesignTimeEventHandler(HandleDesignTimeEvent);

				foreach (Annotation a in c.Chart.AnnotationList)
					a.DesignTimeEvent +=new PropertyObject.DesignTimeEventHandler(HandleDesignTimeEvent);

				c.Chart.AnnotationList.AnnotationAddEvent += new AnnotationCollection.AnnotationAddEventHandler(HandleAnnotationAddEvent);			
			}
		}

		protected override void Dispose(bool disposing)
		{
			VBChartWin c = (VBChartWin)this.Component;

			ISelectionService selMgr = (ISelectionService)GetService(typeof(ISelectionService));
			IComponentChangeService acs = (IComponentChangeService) this.GetService(typeof(IComponentChangeService));
			IDesignerHost dh =(IDesignerHost)this.GetService(typeof(IDesignerHost)); 

			selMgr.SelectionChanged -= new EventHandler(OnSelectionChanged);
			acs.ComponentRemoving -= new ComponentEventHandler(OnComponentRemoving);

			if (c.Chart != null)
			{
				c.Chart.Grid.DesignTimeEvent -= new PropertyObject.DesignTimeEventHandler(HandleDesignTimeEvent);
				c.Chart.ChartTitle.DesignTimeEvent -= new PropertyObject.DesignTimeEventHandler(HandleDesignTimeEvent);
				c.Chart.Legend.DesignTimeEvent -= new PropertyObject.DesignTimeEventHandler(HandleDesignTimeEvent);

				foreach (Annotation a in c.Chart.AnnotationList)
					a.DesignTimeEvent -=new PropertyObject.DesignTimeEventHandler(HandleDesignTimeEvent);
			}

			base.Dispose (disposing);
		}


		private void OnSelectionChanged(object sender, EventArgs e)
		{
			VBChartWin c = (VBChartWin)this.Component;
			
			// When the control is no longer among the selected components, the objects selected
			// inside the chart are cleared through UnselectObjects.
			ISelectionService selMgr = (ISelectionService)this.GetService(typeof(ISelectionService));
			
			// Check to see if this object has been selected by itself?			
			if (selMgr.GetComponentSelected(c) == false)
				c.UnselectObjects();
		}

		/// <summary>
		/// The handler runs for every component the host removes. It checks only whether this chart
		/// has an inner object selected, and never reads e.Component.
		/// </summary>
		private void OnComponentRemoving(object sender, ComponentEventArgs e)
		{
			VBChartWin c = (VBChartWin)this.Component;

			if (c.Chart != null)
			{
				// With a chart object selected, that object is deleted if the chart allows it. The
				// exception thrown afterwards propagates out of the host's removal, so the control
				// itself is not removed, and its message tells which of the two cases happened.
				if (c.Chart.IsVisualObjectSelected())
				{
					string sMessage="";

					if (c.Chart.CanDeleteSelectedChartObject())
					{
						c.Chart.DeleteSelectedChartObject();
						sMessage = "Annotation has been removed.";
					}
					else
					{
						sMessage = "The selected chart object cannot be deleted.";
					}

					Exception e1 = new System.Exception(sMessage);
					throw e1;
				}
			}
		}

		/// <summary>
		/// The point is never examined, so the result depends only on enableDragBox.
		/// </summary>
		protected override bool GetHitTest(Point point)
		{
			bool retVal = false;

			if (enableDragBox)
				retVal = true;

			return retVal;
		}

		/// <summary>
		/// Forwards the property descriptor and the old and new values raised by a chart part, so
		/// the host records the change against this component.
		/// </summary>
		protected void HandleDesignTimeEvent(object sender, DesignTimeEventArgs e)
		{
			this.RaiseComponentChanged(e.PropertyDescriptor, e.OldObject, e.NewObject);
		}

		protected void HandleAnnotationAddEvent(object sender, AnnotationAddEventArgs e)
		{
			VBChartWin c = (VBChartWin)this.Component;

			// New annotations can be selected only while LockChartObjects is false.
			e.Annotation.IsSelectable = !c.LockChartObjects;
			// Removing the handler before adding it keeps a single subscription when the same
			// annotation is added again. Removing a handler that is not attached has no effect.
			e.Annotation.DesignTimeEvent -= new PropertyObject.DesignTimeEventHandler(HandleDesignTimeEvent);
			e.Annotation.DesignTimeEvent += new PropertyObject.DesignTimeEventHandler(HandleDesignTimeEvent);
		}
	}			
}

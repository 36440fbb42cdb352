/*
 * Hosts a preview copy of a widget so it can be edited without touching the original until the
 * user confirms. On load, the form is sized to fit the widget within the working area, a fresh
 * VBWidgetWin is added to the panel, and the original's properties are copied into it through a
 * memory stream. Mouse, key and selection handlers then act only on the copy. OK writes the copy's
 * properties back to the original, while Cancel simply closes and leaves the original unchanged.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using SolvoTro.IxsaVex.Charting;
using SolvoTro.IxsaVex.Widgets;

namespace SolvoTro.IxsaVex.Designer
{
    public partial class WidgetPreviewDesigner : BaseWidgetDesigner
    {
        #region Member Variables
        /// <summary>
        /// Smallest outer size the form may take, however small the widget is.
        /// </summary>
        protected Size minFormSize = new Size(704, 500);
        protected VBWidgetWin designWidget;
        protected Panel pnlWidget;
        protected Button btnCancel;
        protected Button btnOK;
        /// <summary>
        /// Last selected annotation or device in the preview, kept so a right click can move an
        /// annotation's callout point.
        /// </summary>
        protected VisualChartObject selectedItem;
        #endregion Member Variables

        public WidgetPreviewDesigner()
            : this(null)
        {
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        protected virtual void LoadSettings()
        {
            System.IO.MemoryStream ms = new System.IO.MemoryStream();
            Widget.WriteAllWidgetProperties(ms);
            // A new stream over the written buffer starts at position 0, so reading begins at the
            // first byte written without seeking the original stream back.
            ms = new System.IO.MemoryStream(ms.GetBuffer());
            designWidget.Widget.ReadAllWidgetProperties(ms);
            ms.Close();
        }

        protected virtual void SaveSettings()
        {
            // Both lists on the original are emptied before the preview copy's properties are read
            // into it.
            Widget.AnnotationList.Clear();
            Widget.DeviceList.Clear();
            System.IO.MemoryStream ms = new System.IO.MemoryStream();
            designWidget.Widget.WriteAllWidgetProperties(ms);
            ms = new System.IO.MemoryStream(ms.GetBuffer());
            Widget.ReadAllWidgetProperties(ms);
        }

        /// <summary>
        /// Hook called just before SaveSettings on OK, so overrides can reset values on the preview
        /// copy before they are written back.
        /// </summary>
        protected virtual void RestoreImmutableProperties()
        {
            // Restore all properties that the user can't change here
        }
        
        /// <summary>
        /// Does nothing without a widget, so the preview, its settings and its handlers exist only
        /// when one was supplied.
        /// </summary>
        void WidgetPreviewDesigner_Load(object sender, EventArgs e)
        {
            if (Widget == null) return;

            int maxWidth = SystemInformation.WorkingArea.Width;
            int maxHeight = SystemInformation.WorkingArea.Height;
            int scrollWidth = SystemInformation.VerticalScrollBarWidth;
            int scrollHeight = SystemInformation.HorizontalScrollBarHeight;

            // External deltas are the form's space around the panel, and internal deltas are the
            // border and title bar. For example, with a 1200-wide widget, a 144 external delta, a
            // 10 internal delta and a 1024 working area, 1200 + 144 > 1024, so the panel becomes
            // 870 wide.
            int extDeltaWidth = Size.Width - pnlWidget.Width;
            int extDeltaHeight = Size.Height - pnlWidget.Height;
            int intDeltaWidth = Size.Width - ClientSize.Width;
            int intDeltaHeight = Size.Height - ClientSize.Height;

            pnlWidget.Size = Widget.Size;
            if (pnlWidget.Size.Width + extDeltaWidth > maxWidth)
            {
                // Clipping the width brings a horizontal scroll bar, so the height grows by its
                // height to keep the full widget height visible.
                pnlWidget.Size = new Size(maxWidth - extDeltaWidth - intDeltaWidth, pnlWidget.Size.Height + scrollHeight);
                Location = new Point(0, Location.Y);
            }
            if (pnlWidget.Size.Height + extDeltaHeight > maxHeight)
            {
                // Clipping the height brings a vertical scroll bar, so the width grows by its
                // width.
                pnlWidget.Size = new Size(pnlWidget.Size.Width + scrollWidth, maxHeight - extDeltaHeight - intDeltaHeight);
                Location = new Point(Location.X, 0);
            }

            int newWidth = pnlWidget.Width + extDeltaWidth;
            int newHeight = pnlWidget.Height + extDeltaHeight;

            // The form never shrinks below minFormSize, even when the panel is smaller.
            if (newWidth < minFormSize.Width)
            {
                newWidth = minFormSize.Width;
            }
            if (newHeight < minFormSize.Height)
            {
                newHeight = minFormSize.Height;
            }

            Size = new Size(newWidth, newHeight);

            SuspendLayout();
            pnlWidget.SuspendLayout();
            designWidget = new VBWidgetWin();
            designWidget.EnableCopyButton = false;
            designWidget.EnablePrintButton = false;
            designWidget.EnableSaveButton = false;
            designWidget.Size = Widget.Size;
            designWidget.Widget.Size = Widget.Size;
            pnlWidget.AutoScroll = true;
            pnlWidget.Controls.Add(designWidget);
            pnlWidget.ResumeLayout(false);
            ResumeLayout(false);

            // Runs only after designWidget exists and sits in the panel, because it reads into
            // designWidget.Widget.
            LoadSettings();

            designWidget.Widget.MouseClickWidgetEvent += new Widget.WidgetMouseEventHandler(Widget_WidgetMouseClick);
            // Click events are raised only once this flag is set.
            designWidget.Widget.WidgetEventsToEnable.EnableWidgetMouseClickEvent = true;
            designWidget.KeyDown += new KeyEventHandler(Widget_WidgetKeyDown);

            designWidget.Widget.WidgetSelectionChangedEvent += new Widget.WidgetSelectionChangedHandler(Widget_WidgetSelectionChanged);
        }

        private void btnOK_Click(object sender, EventArgs e)
        {
            if (Widget == null) return;

            RestoreImmutableProperties();
            SaveSettings();
            DialogResult = DialogResult.OK;
            Close();
        }

        private void btnCancel_Click(object sender, EventArgs e)
        {
            DialogResult = DialogResult.Cancel;
            Close();
        }

        protected virtual void Widget_WidgetMouseClick(object sender, WidgetMouseEventArgs e)
        {
            // Uses exact type equality, so subclasses of WidgetAnnotation are ignored here.
            if (selectedItem == null || selectedItem.GetType() != typeof(WidgetAnnotation)) return;

            // Only a right-button press on an annotation with its callout on moves the callout to
            // the clicked widget coordinates, then redraws.
            if (e.MouseButtons == MouseButtons.Right && e.ButtonState == SolvoTro.IxsaVex.Charting.ButtonState.Down &&
                ((WidgetAnnotation)selectedItem).CalloutOn == true)
            {
                ((WidgetAnnotation)selectedItem).CalloutPointX = e.WidgetPoint.X;
                ((WidgetAnnotation)selectedItem).CalloutPointY = e.WidgetPoint.Y;
                designWidget.Invalidate();
            }
        }

        protected virtual void Widget_WidgetSelectionChanged(object sender, WidgetSelectionChangedEventArgs e)
        {
            // Deselection events are ignored, so selectedItem keeps its last value until another
            // selection is made.
            if (e.Selected)
            {
                if (sender.GetType() == typeof(Widget))
                {
                    selectedItem = null;
                }
                else if (sender.GetType() == typeof(WidgetAnnotation) || sender.GetType().IsSubclassOf(typeof(DeviceBase)))
                {
                    selectedItem = (VisualChartObject)sender;
                }
            }
        }

        protected virtual void Widget_WidgetKeyDown(object sender, KeyEventArgs e)
        {
            string result = System.String.Empty;
            if (e.KeyCode == Keys.Delete)
            {
                // Only the Delete key with a selected object triggers a message, which shows
                // either the deletion's result string or the refusal text.
                if (designWidget.Widget.IsVisualObjectSelected())
                {
                    if (designWidget.Widget.CanDeleteSelectedWidgetObject())
                    {
                        result = designWidget.Widget.DeleteSelectedWidgetObject();
                    }
                    else
                    {
                        result = "The selected widget object cannot be deleted.";
                    }
                    MessageBox.Show(result, "Widget Designer", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
            }
        }
    }
}

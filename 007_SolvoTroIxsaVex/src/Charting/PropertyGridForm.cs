/*
 * Modal dialog that hosts a PropertyGrid over one object, with Close and Apply buttons;
 * PropertyGridUITypeEditor sets the selected object, the context field and the caption before
 * showing it.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// Summary description for PropertyGridForm.
	/// </summary>
	public class PropertyGridForm : System.Windows.Forms.Form
	{
		internal System.Windows.Forms.PropertyGrid propertyGrid1;
		private System.Windows.Forms.Button OKButton;
        private System.Windows.Forms.Button ApplyBtn;
		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;
		/// <summary>
		/// Context of the property being edited; it stays null unless the caller sets it, and Apply
		/// relies on it.
		/// </summary>
		internal System.ComponentModel.ITypeDescriptorContext context = null;

        public PropertyGridForm()
        {
            //
            // Required for Windows Form Designer support
            //
            InitializeComponent();
        }

        /// <summary> 
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (this.components != null)
                {
                    this.components.Dispose();
                }
            }

            base.Dispose(disposing);
        }




        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            propertyGrid1 = new System.Windows.Forms.PropertyGrid();
            OKButton = new System.Windows.Forms.Button();
            ApplyBtn = new System.Windows.Forms.Button();
            this.SuspendLayout();
            // 
            // propertyGrid1
            // 
            propertyGrid1.Anchor = (((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right)));
            propertyGrid1.CommandsVisibleIfAvailable = true;
            propertyGrid1.LargeButtons = false;
            propertyGrid1.LineColor = System.Drawing.SystemColors.ScrollBar;
            propertyGrid1.Location = new System.Drawing.Point(0, 2);
            propertyGrid1.Name = "propertyGrid1";
            propertyGrid1.Size = new System.Drawing.Size(520, 467);
            propertyGrid1.TabIndex = 0;
            propertyGrid1.Text = "propertyGrid1";
            propertyGrid1.ViewBackColor = System.Drawing.SystemColors.Window;
            propertyGrid1.ViewForeColor = System.Drawing.SystemColors.WindowText;
            // 
            // OKButton
            // 
            OKButton.Anchor = (System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right);
            OKButton.Location = new System.Drawing.Point(346, 479);
            OKButton.Name = "OKButton";
            OKButton.TabIndex = 1;
            OKButton.Text = "Close";
            OKButton.Click += new System.EventHandler(OKButton_Click);
            // 
            // ApplyBtn
            // 
            ApplyBtn.Anchor = (System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right);
            ApplyBtn.Location = new System.Drawing.Point(440, 479);
            ApplyBtn.Name = "ApplyBtn";
            ApplyBtn.TabIndex = 2;
            ApplyBtn.Text = "Apply";
            ApplyBtn.Click += new System.EventHandler(ApplyBtn_Click);
            // 
            // PropertyGridForm
            // 
            this.AcceptButton = OKButton;
            this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
            this.ClientSize = new System.Drawing.Size(520, 509);
            this.Controls.AddRange(new System.Windows.Forms.Control[] {
                                                                           ApplyBtn, OKButton, propertyGrid1});
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "PropertyGridForm";
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Properties for {0} (class: {1})";
            this.ResumeLayout(false);

        }
        #endregion

        /// <summary>
        /// Close sets DialogResult to OK, which ends the modal ShowDialog; as the AcceptButton it
        /// also answers Enter.
        /// </summary>
        private void OKButton_Click(object sender, System.EventArgs e)
        {
            this.DialogResult = DialogResult.OK;
        }

        /// <summary>
        /// Apply raises Changing then Changed on the context, so the designer sees edits made in
        /// the grid while the dialog stays open.
        /// </summary>
        private void ApplyBtn_Click(object sender, System.EventArgs e)
        {
            context.OnComponentChanging();
            context.OnComponentChanged();
        }
    }
}

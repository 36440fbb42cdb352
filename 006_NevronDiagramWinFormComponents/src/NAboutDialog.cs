/*
 * Shows a fixed-size, non-resizable about box with an image, two text labels, a link label and a
 * Close button. InitializeComponent builds and wires the controls. The Load handler styles the
 * form and turns the whole link label into one link. The link handler marks that link visited and
 * opens its link data with the shell.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using System.Diagnostics;
using System.Resources;

using Nevron.UI.WinForm.Controls;
using Nevron.GraphicsCore;

namespace Nevron.Diagram.WinForm.Components
{
	public class NAboutDialog : NForm
	{
		#region Components
		NButton			okButton;
		PictureBox		pictureBox1;
		Label			label1;
		Label			label2;
		LinkLabel		linkLabel1;
		System.ComponentModel.Container components = null;
		#endregion

		#region Constructors & Destructors
		public NAboutDialog()
		{
			InitializeComponent();
			this.ShowCaptionImage	= false;
			this.Sizable			= false;
		}

		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if(components != null)
					components.Dispose();
			}
			base.Dispose( disposing );
		}
		#endregion

		#region Component Designer generated code
		private void InitializeComponent()
		{
			ResourceManager resources = new System.Resources.ResourceManager(typeof(NAboutDialog));
			this.okButton				= new Nevron.UI.WinForm.Controls.NButton();
			this.pictureBox1			= new System.Windows.Forms.PictureBox();
			this.label1					= new System.Windows.Forms.Label();
			this.label2					= new System.Windows.Forms.Label();
			this.linkLabel1				= new System.Windows.Forms.LinkLabel();
			this.SuspendLayout();
			// 
			// okButton
			// 
			this.okButton.Location		= new System.Drawing.Point(229, 152);
			this.okButton.Name			= "okButton";
			this.okButton.TabIndex		= 0;
			this.okButton.Text			= "Close";
			this.okButton.Click			+= new System.EventHandler(this.OnOkButtonClick);
			// 
			// pictureBox1
			// 
			this.pictureBox1.Image		= ((System.Drawing.Image)(resources.GetObject("pictureBox1.Image")));
			this.pictureBox1.Location	= new System.Drawing.Point(16, 16);
			this.pictureBox1.Name		= "pictureBox1";
			this.pictureBox1.Size		= new System.Drawing.Size(80, 80);
			this.pictureBox1.SizeMode	= System.Windows.Forms.PictureBoxSizeMode.AutoSize;
			this.pictureBox1.TabIndex	= 1;
			this.pictureBox1.TabStop	= false;
			// 
			// label1
			// 
			this.label1.Font			= new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((System.Byte)(204)));
			this.label1.Location		= new System.Drawing.Point(112, 16);
			this.label1.Name			= "label1";
			this.label1.Size			= new System.Drawing.Size(192, 23);
			this.label1.TabIndex		= 2;
			this.label1.Text			= "Nevron Diagram for .NET";
			this.label1.TextAlign		= System.Drawing.ContentAlignment.MiddleCenter;
			// 
			// label2
			// 
			this.label2.Location		= new System.Drawing.Point(112, 51);
			this.label2.Name			= "label2";
			this.label2.Size			= new System.Drawing.Size(192, 56);
			this.label2.TabIndex		= 3;
			this.label2.Text			= "Copyright© 1998-2007 Nevron.\nAll rights reserved.";
			this.label2.TextAlign		= System.Drawing.ContentAlignment.MiddleCenter;
			// 
			// linkLabel1
			// 
			this.linkLabel1.Location	= new System.Drawing.Point(112, 119);
			this.linkLabel1.Name		= "linkLabel1";
			this.linkLabel1.Size		= new System.Drawing.Size(192, 16);
			this.linkLabel1.TabIndex	= 4;
			this.linkLabel1.TabStop		= true;
			this.linkLabel1.Text		= "Visit Nevron Website";
			this.linkLabel1.TextAlign	= System.Drawing.ContentAlignment.MiddleCenter;
			this.linkLabel1.LinkClicked	+= new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this.OnLinkLabelLinkClicked);
			// 
			// NAboutDialog
			// 
			this.AutoScaleBaseSize		= new System.Drawing.Size(5, 13);
			this.ClientSize				= new System.Drawing.Size(314, 183);
			this.Controls.Add(this.linkLabel1);
			this.Controls.Add(this.label2);
			this.Controls.Add(this.label1);
			this.Controls.Add(this.pictureBox1);
			this.Controls.Add(this.okButton);
			this.FormBorderStyle		= System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.MaximizeBox			= false;
			this.MinimizeBox			= false;
			this.Name					= "NAboutDialog";
			this.ShowInTaskbar			= false;
			this.Text					= "About Nevron Diagram for .NET";
			this.Load					+= new System.EventHandler(this.OnAboutDialogLoad);
			this.ResumeLayout(false);
		}
		#endregion

		#region Event Handlers
		private void OnOkButtonClick(object sender, System.EventArgs e)
		{
			this.Close();
		}

		private void OnAboutDialogLoad(object sender, System.EventArgs e)
		{
			NUIManager.ApplyPalette(this);
			// This runs at load, after InitializeComponent has set the label text, so the link
			// starts at index 0 and spans the full text.
			linkLabel1.Links.Add(0,linkLabel1.Text.Length,"www.vendor.example");
		}
		
		private void OnLinkLabelLinkClicked(object sender, System.Windows.Forms.LinkLabelLinkClickedEventArgs e)
		{
			linkLabel1.Links[linkLabel1.Links.IndexOf(e.Link)].Visited = true;
			string link = e.Link.LinkData as string;
			System.Diagnostics.Process.Start(link);
		}
		#endregion
	}
}

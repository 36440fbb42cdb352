// Stand-in for the diagram core's editor framework (namespace Nevron.Editors): a user control that shows
// itself in a plain host form with OK, Cancel and Apply buttons, and the point editors the layouts name.
using System;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Design;
using System.Windows.Forms;

namespace Nevron.Editors
{
	/// <summary>The buttons of a host form.</summary>
	[Flags]
	public enum NFormButton
	{
		None = 0,
		OK = 1,
		Cancel = 2,
		Apply = 4
	}

	/// <summary>A user control that can be shown in a modal host form.</summary>
	public class NHostableUserControl : UserControl
	{
		private Button m_OKButton;
		private Button m_CancelButton;
		private Button m_ApplyButton;
		private Form m_HostForm;

		public virtual string GetFormTitle()
		{
			return Text;
		}

		public virtual bool GetFormSizable()
		{
			return false;
		}

		public virtual NFormButton GetFormButtons()
		{
			return NFormButton.OK | NFormButton.Cancel;
		}

		/// <summary>Called by the Apply button.</summary>
		public virtual void OnFormApplyButtonClicked()
		{
		}

		/// <summary>Called by the OK button; the form closes when it returns true.</summary>
		public virtual bool OnFormOKButtonClicked()
		{
			return true;
		}

		/// <summary>The host form's Apply button (a hidden one when the form shows none).</summary>
		public Button GetFormApplyButton()
		{
			if(m_ApplyButton == null)
				m_ApplyButton = new Button();
			return m_ApplyButton;
		}

		/// <summary>The form this control is shown in, while it is shown.</summary>
		public Form HostForm
		{
			get { return m_HostForm; }
		}

		/// <summary>Shows this control in a modal form and returns how the form was closed.</summary>
		public DialogResult ShowInHostForm()
		{
			NFormButton buttons = GetFormButtons();
			using(Form form = new Form())
			{
				m_HostForm = form;
				form.Text = GetFormTitle();
				form.FormBorderStyle = GetFormSizable() ? FormBorderStyle.Sizable : FormBorderStyle.FixedDialog;
				form.StartPosition = FormStartPosition.CenterScreen;
				form.ShowInTaskbar = false;
				form.ClientSize = new Size(Math.Max(Width, 300), Height + 40);

				FlowLayoutPanel panel = new FlowLayoutPanel();
				panel.FlowDirection = FlowDirection.RightToLeft;
				panel.Dock = DockStyle.Bottom;
				panel.Height = 36;

				if((buttons & NFormButton.Apply) != 0)
				{
					Button apply = GetFormApplyButton();
					apply.Text = "Apply";
					apply.Name = "Apply";
					apply.Click += delegate { OnFormApplyButtonClicked(); };
					panel.Controls.Add(apply);
				}
				if((buttons & NFormButton.Cancel) != 0)
				{
					m_CancelButton = new Button();
					m_CancelButton.Text = "Cancel";
					m_CancelButton.Name = "Cancel";
					m_CancelButton.DialogResult = DialogResult.Cancel;
					form.CancelButton = m_CancelButton;
					panel.Controls.Add(m_CancelButton);
				}
				if((buttons & NFormButton.OK) != 0)
				{
					m_OKButton = new Button();
					m_OKButton.Text = "OK";
					m_OKButton.Name = "OK";
					m_OKButton.Click += delegate
					{
						if(OnFormOKButtonClicked())
						{
							form.DialogResult = DialogResult.OK;
							form.Close();
						}
					};
					form.AcceptButton = m_OKButton;
					panel.Controls.Add(m_OKButton);
				}

				Dock = DockStyle.Fill;
				form.Controls.Add(this);
				form.Controls.Add(panel);
				try
				{
					return form.ShowDialog();
				}
				finally
				{
					form.Controls.Remove(this);
					m_HostForm = null;
				}
			}
		}
	}

	/// <summary>A type editor for points: the property grid's text entry serves, so it opens no dialog.</summary>
	public class PointFEditor : UITypeEditor
	{
		public override UITypeEditorEditStyle GetEditStyle(ITypeDescriptorContext context)
		{
			return UITypeEditorEditStyle.None;
		}
	}

	/// <summary>A type editor for points: the property grid's text entry serves, so it opens no dialog.</summary>
	public class NPointFEditorForm : UITypeEditor
	{
		public override UITypeEditorEditStyle GetEditStyle(ITypeDescriptorContext context)
		{
			return UITypeEditorEditStyle.None;
		}
	}
}

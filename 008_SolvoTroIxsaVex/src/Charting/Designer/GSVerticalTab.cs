using System.ComponentModel;
using System.Windows.Forms;
using System.Drawing;

namespace SolvoTro.IxsaVex.Charting.Designer
{
	/// <summary>
	/// A vertical text tab with vertically painted text.
	/// </summary>
	internal class GSVerticalTab:Panel
	{
		private string verticalText = "";
		private bool propSelectedTab = false;

		///<summary>
		/// Vertical Text.
		/// Text painted top downwards
		///</summary>
		[Localizable(true)]
		public string VerticalText
		{
			set
			{
				verticalText=value;
				Refresh();
			}
			get
			{
				return verticalText;
			}
		}

		///<summary>
		/// If true this tab is the selected tab in the Tab container.
		/// Otherwise this tab is not the selected tab.
		///</summary>
		[Localizable(true)]
		public bool SelectedTab
		{
			set
			{
				propSelectedTab=value;
				Refresh();
			}
			get
			{
				return propSelectedTab;
			}
		}

		public GSVerticalTab()
		{
			// Double buffering with all painting in WM_PAINT and user painting avoids flicker on
			// the Refresh calls the setters make.
			SetStyle(ControlStyles.DoubleBuffer, true);
			SetStyle(ControlStyles.AllPaintingInWmPaint, true);
			SetStyle(ControlStyles.UserPaint, true);
		}

		/// <summary>
		/// Builds a new VerticalTab on each paint with only bounds and selection set; its colors,
		/// font and angle are left at their defaults.
		/// </summary>
		protected override void OnPaint(PaintEventArgs pevent)
		{
			base.OnPaint (pevent);
        
			VerticalTab vt = new VerticalTab();
			vt.Rectangle = ClientRectangle;
			vt.SelectedTab = SelectedTab;
			vt.PaintBox(pevent, VerticalText);
		}

	}
}

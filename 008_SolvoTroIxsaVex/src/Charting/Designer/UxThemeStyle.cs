using System;
using System.ComponentModel;
using System.Drawing.Design;
using System.Windows.Forms;
using System.Runtime.InteropServices;

namespace SolvoTro.IxsaVex.Charting.Designer
{
	/// <summary>
	/// Wraps XP UxTheme engine
	/// </summary>
	[CLSCompliant(false)] 
	internal class UxThemeStyle
	{
		[DllImport("UxTheme", CharSet=CharSet.Unicode)]
		private static extern int SetWindowTheme(IntPtr hwnd, string pszSubAppName,  string pszSubIdList);
		// Disables UX theme handling for a specific window
		public void DisableVisualStyles(Control window)
		{
			try
			{
				// Empty strings for both theme names switch visual styles off for this window
				// only. Reading Handle creates the window when it has none yet; failures are
				// ignored.
				SetWindowTheme( window.Handle, "", "");    
			}
			catch
			{
			}
		}
	}
}

/*
 * Enumerates line dash patterns, numbered zero to four, starting with solid.
 */
using GpsToolsNET;
using GpsShapeNET;
using System.Windows.Forms;

namespace GpsViewNET
{
	public enum PenStyle
	{
		Solid = 0,
		Dash = 1,
		Dot = 2,
		DashDot = 3,
		DashDotDot = 4
	}
}

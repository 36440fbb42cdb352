/*
 * Declares public mouse-event delegate signatures that pass the mouse button, a short shift value,
 * a Position and a System.Drawing Point. The object down and up variants also carry the
 * IDrawObject involved.
 */
using System.Windows.Forms;
using System.Drawing;
using GpsToolsNET;
namespace GpsViewNET
{
	public delegate void OnMouseDown(MouseButtons Button,short Shift,Position objPosition,Point objPoint);
	public delegate void OnMouseMove(MouseButtons Button,short Shift,Position objPosition,Point objPoint);
	public delegate void OnMouseUp(MouseButtons Button,short Shift,Position objPosition,Point objPoint);
	public delegate void OnObjectDown(MouseButtons Button,short Shift,Position objPosition,Point objPoint,IDrawObject objDrawObject);
	public delegate void OnObjectUp(MouseButtons Button,short Shift,Position objPosition,Point objPoint,IDrawObject objDrawObject);
}

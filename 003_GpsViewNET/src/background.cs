using GpsToolsNET;
using GpsShapeNET;
using System.Windows.Forms;

namespace GpsViewNET
{
}

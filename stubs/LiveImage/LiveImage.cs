// Stand-in for Dart PowerWEB LiveControls' LiveImage (outside code that cannot be had):
// an ASP.NET Image control that takes the LiveControls key string (kept as an opaque string)
// and otherwise behaves as System.Web.UI.WebControls.Image; no AJAX refresh.
using System.Web.UI.WebControls;

namespace Dart.PowerWEB.LiveControls
{
	public class LiveImage : Image
	{
		private readonly string key;

		public LiveImage() { }

		public LiveImage(string key)
		{
			this.key = key;
		}
	}
}

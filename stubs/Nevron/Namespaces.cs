// Stand-in for parts of the diagram core that the files name only in "using" lines (Nevron.Collections,
// Nevron.Windows, Nevron.Presentation, Nevron.Drawing, Nevron.Diagram.Geometry) and for the Win32 interop
// helper: each namespace gets the one type that makes it exist.
namespace Nevron.Collections
{
	/// <summary>Type used to load the collections namespace.</summary>
	public class NCollectionsLoadAssemblyType
	{
	}
}

namespace Nevron.Windows
{
	/// <summary>Type used to load the windows namespace.</summary>
	public class NWindowsLoadAssemblyType
	{
	}
}

namespace Nevron.Presentation
{
	/// <summary>Type used to load the presentation namespace.</summary>
	public class NPresentationLoadAssemblyType
	{
	}
}

namespace Nevron.Drawing
{
	/// <summary>Type used to load the drawing namespace.</summary>
	public class NDrawingLoadAssemblyType
	{
	}
}

namespace Nevron.Diagram.Geometry
{
	/// <summary>Type used to load the geometry namespace.</summary>
	public class NGeometryLoadAssemblyType
	{
	}
}

namespace Nevron.Interop.Win32
{
	/// <summary>Win32 user calls: none are made here.</summary>
	public static class NUser32
	{
		/// <summary>The window that holds the mouse capture: none.</summary>
		public static System.IntPtr GetCapture()
		{
			return System.IntPtr.Zero;
		}
	}
}

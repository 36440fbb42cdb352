using System.ComponentModel;

namespace Nevron.Diagram.Layout
{
	#region NDLR
	/// <summary>
	/// String resource class used for runtime localization.
	/// </summary>
	public sealed class NDLR
	{
		#region Constructors

		/// <summary>
		/// Constructor.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		public NDLR(){}
		
		#endregion

		/// <summary>
		/// These strings name the undo/redo transactions the layouts start, so changing one changes
		/// what the user sees in the undo history.
		/// </summary>
		public static string TransactionTreeLayout = "Tree layout";
		public static string TransactionTableLayout = "Table layout";
		public static string TransactionForceDirectedLayout = "Force directed layout";
	}
	#endregion
}

namespace Nevron.Diagram.Layout
{
	#region NDiagramLayoutLoadAssemblyType

	/// <summary>
	/// Type used to load the layout assembly.
	/// </summary>
	public class NDiagramLayoutLoadAssemblyType
	{
		#region Constructors

		/// <summary>
		/// Constructor.
		/// </summary>
		public NDiagramLayoutLoadAssemblyType()
		{
		}

		#endregion
	}

	#endregion
}

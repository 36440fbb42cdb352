// Stand-in for the diagram core's base namespace (Nevron): reference holders and providers, alignment
// enums, a simple method delegate, object comparison and the assembly marker.
using System;

namespace Nevron
{
	/// <summary>Provides objects by their type to reference holders.</summary>
	public interface INReferenceProvider
	{
		object ProvideReference(Type parentType);
	}

	/// <summary>An object whose reference fields are set again after loading or cloning.</summary>
	public interface INReferenceHolder
	{
		void UpdateReferences(INReferenceProvider provider);
		void CreateNonSerializedObjects();
		INReferenceProvider GetReferenceProvider();
	}

	public enum HorzAlign
	{
		Left,
		Center,
		Right
	}

	public enum VertAlign
	{
		Top,
		Center,
		Bottom
	}

	public delegate void SimpleMethod();

	public static class NSystem
	{
		/// <summary>True when both are null or they are equal.</summary>
		public static bool CompareObjects(object a, object b)
		{
			if(a == null)
				return b == null;
			return a.Equals(b);
		}
	}

	/// <summary>Type used to load the core assembly.</summary>
	public class NSystemLoadAssemblyType
	{
	}
}

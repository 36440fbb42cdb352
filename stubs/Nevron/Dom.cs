// Stand-in for the diagram core's document object model basics (namespaces Nevron.Dom, Nevron.Filters,
// Nevron.Reflection): nodes, node lists and their filtering, filters, and the reflector that clones
// objects field by field.
using System;
using System.Collections;
using System.Reflection;

namespace Nevron.Dom
{
	/// <summary>A node of a document: documents, layers and shapes.</summary>
	public interface INNode
	{
		/// <summary>The node that holds this one, or null.</summary>
		INNode ParentNode { get; }
	}

	/// <summary>An ordered list of nodes.</summary>
	public class NNodeList : IEnumerable
	{
		private readonly ArrayList m_Nodes = new ArrayList();

		public NNodeList()
		{
		}

		public int Count { get { return m_Nodes.Count; } }

		public INNode this[int index] { get { return (INNode)m_Nodes[index]; } }

		public int Add(INNode node)
		{
			return m_Nodes.Add(node);
		}

		public void AddRange(IEnumerable nodes)
		{
			foreach(INNode node in nodes)
				m_Nodes.Add(node);
		}

		public bool Contains(INNode node)
		{
			return m_Nodes.Contains(node);
		}

		public int IndexOf(INNode node)
		{
			return m_Nodes.IndexOf(node);
		}

		public void Remove(INNode node)
		{
			m_Nodes.Remove(node);
		}

		public void Clear()
		{
			m_Nodes.Clear();
		}

		/// <summary>Returns a new list of the nodes that pass the filter, in this list's order.</summary>
		public NNodeList Filter(Nevron.Filters.NFilter filter)
		{
			NNodeList result = new NNodeList();
			foreach(INNode node in m_Nodes)
			{
				if(filter.Filter(node))
					result.Add(node);
			}
			return result;
		}

		/// <summary>Counts the nodes that pass the filter.</summary>
		public int FilterCount(Nevron.Filters.NFilter filter)
		{
			int count = 0;
			foreach(INNode node in m_Nodes)
			{
				if(filter.Filter(node))
					count++;
			}
			return count;
		}

		public IEnumerator GetEnumerator()
		{
			return m_Nodes.GetEnumerator();
		}
	}
}

namespace Nevron.Filters
{
	/// <summary>A predicate over objects.</summary>
	[Serializable]
	public abstract class NFilter
	{
		public abstract bool Filter(object obj);
	}

	/// <summary>A filter given by a function.</summary>
	[Serializable]
	public class NDelegateFilter : NFilter
	{
		private readonly Predicate<object> m_Predicate;

		public NDelegateFilter(Predicate<object> predicate)
		{
			m_Predicate = predicate;
		}

		public override bool Filter(object obj)
		{
			return m_Predicate(obj);
		}
	}

	/// <summary>Passes the objects that pass all its filters.</summary>
	[Serializable]
	public class NAndFilter : NFilter
	{
		private readonly ArrayList m_Filters = new ArrayList();

		public void Add(NFilter filter)
		{
			m_Filters.Add(filter);
		}

		public override bool Filter(object obj)
		{
			foreach(NFilter filter in m_Filters)
			{
				if(!filter.Filter(obj))
					return false;
			}
			return true;
		}
	}
}

namespace Nevron.Reflection
{
	/// <summary>What the reflector copies.</summary>
	[Flags]
	public enum NCloneFlags
	{
		None = 0,
		Normal = 1,
		All = 3
	}

	/// <summary>Marks a field that refers to an object owned elsewhere: clones leave it unset.</summary>
	[AttributeUsage(AttributeTargets.Field)]
	public sealed class NReferenceFieldAttribute : Attribute
	{
	}

	/// <summary>Clones objects field by field.</summary>
	public static class NReflector
	{
		private static readonly MethodInfo s_MemberwiseClone =
			typeof(object).GetMethod("MemberwiseClone", BindingFlags.Instance | BindingFlags.NonPublic);

		public static object DeepClone(object obj)
		{
			return DeepClone(obj, NCloneFlags.All, NCloneFlags.Normal);
		}

		/// <summary>
		/// Copies the object and, recursively, the objects its fields hold. Fields marked NonSerialized or
		/// NReferenceField are left at their default value in the copy; strings and delegates are shared.
		/// </summary>
		public static object DeepClone(object obj, NCloneFlags rootFlags, NCloneFlags childFlags)
		{
			return Clone(obj, new Hashtable(new ReferenceComparer()));
		}

		/// <summary>Lets the reference holders that the object's fields hold create their non-serialized objects.</summary>
		public static void CreateNonSerializedObjects(object obj)
		{
			foreach(INReferenceHolder child in ChildHolders(obj))
				child.CreateNonSerializedObjects();
		}

		/// <summary>Passes the provider on to the reference holders that the object's fields hold.</summary>
		public static void UpdateReferences(object obj, INReferenceProvider provider)
		{
			foreach(INReferenceHolder child in ChildHolders(obj))
				child.UpdateReferences(provider);
		}

		private static ArrayList ChildHolders(object obj)
		{
			ArrayList holders = new ArrayList();
			for(Type t = obj.GetType(); t != null && t != typeof(object); t = t.BaseType)
			{
				foreach(FieldInfo field in t.GetFields(BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic | BindingFlags.DeclaredOnly))
				{
					if(field.IsDefined(typeof(NReferenceFieldAttribute), false))
						continue;

					INReferenceHolder holder = field.GetValue(obj) as INReferenceHolder;
					if(holder != null && holder != obj && !holders.Contains(holder))
						holders.Add(holder);
				}
			}
			return holders;
		}

		private static object Clone(object obj, Hashtable copies)
		{
			if(obj == null)
				return null;

			Type type = obj.GetType();
			if(type.IsPrimitive || type.IsEnum || obj is string || obj is Delegate || obj is Type)
				return obj;

			object copy = copies[obj];
			if(copy != null)
				return copy;

			Array array = obj as Array;
			if(array != null)
			{
				Array arrayCopy = (Array)array.Clone();
				copies[obj] = arrayCopy;
				if(!type.GetElementType().IsPrimitive)
				{
					for(int i = 0; i < array.Length; i++)
						arrayCopy.SetValue(Clone(array.GetValue(i), copies), i);
				}
				return arrayCopy;
			}

			copy = s_MemberwiseClone.Invoke(obj, null);
			if(!type.IsValueType)
				copies[obj] = copy;

			for(Type t = type; t != null && t != typeof(object); t = t.BaseType)
			{
				foreach(FieldInfo field in t.GetFields(BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic | BindingFlags.DeclaredOnly))
				{
					if(field.IsNotSerialized || field.IsDefined(typeof(NReferenceFieldAttribute), false))
					{
						field.SetValue(copy, field.FieldType.IsValueType ? Activator.CreateInstance(field.FieldType) : null);
						continue;
					}

					if(field.FieldType.IsPrimitive || field.FieldType.IsEnum)
						continue;

					field.SetValue(copy, Clone(field.GetValue(obj), copies));
				}
			}

			return copy;
		}

		private sealed class ReferenceComparer : IEqualityComparer
		{
			bool IEqualityComparer.Equals(object x, object y)
			{
				return ReferenceEquals(x, y);
			}

			int IEqualityComparer.GetHashCode(object obj)
			{
				return System.Runtime.CompilerServices.RuntimeHelpers.GetHashCode(obj);
			}
		}
	}
}

// Stands in for the object-copy helper of the outside Nevron.Utility library (NCloneHelper and its
// field-selection flags NCloneFields): a field-by-field deep copy and walks over reference holders.
using System;
using System.Collections.Generic;
using System.Reflection;
using System.Runtime.CompilerServices;
using System.Runtime.Serialization;

namespace Nevron.Utility
{
	/// <summary>
	/// Which fields of an object a copy takes.
	/// </summary>
	public enum NCloneFields
	{
		All,
		AllButNonSerialized
	}

	public static class NCloneHelper
	{
		public static object DeepClone(object obj)
		{
			return DeepClone(obj, NCloneFields.AllButNonSerialized, NCloneFields.AllButNonSerialized);
		}

		/// <summary>
		/// Copies the object graph, keeping shared and circular references. rootFields selects the
		/// fields taken from obj itself, nestedFields those of every object below it; a field left
		/// out keeps its default value. Fields marked NReferenceField are shared, not copied.
		/// </summary>
		public static object DeepClone(object obj, NCloneFields rootFields, NCloneFields nestedFields)
		{
			return new Copier(nestedFields).Copy(obj, rootFields);
		}

		/// <summary>
		/// Passes the provider to the reference holders in the object's own fields.
		/// </summary>
		public static void UpdateReferences(object obj, INReferenceProvider provider)
		{
			foreach (INReferenceHolder holder in Holders(obj))
			{
				holder.UpdateReferences(provider);
			}
		}

		public static void CreateNonSerializedObjects(object obj)
		{
			foreach (INReferenceHolder holder in Holders(obj))
			{
				holder.CreateNonSerializedObjects();
			}
		}

		static IEnumerable<INReferenceHolder> Holders(object obj)
		{
			foreach (FieldInfo field in Fields(obj.GetType()))
			{
				INReferenceHolder holder = field.GetValue(obj) as INReferenceHolder;
				if (holder != null && !field.IsDefined(typeof(NReferenceFieldAttribute), false))
				{
					yield return holder;
				}
			}
		}

		static IEnumerable<FieldInfo> Fields(Type type)
		{
			for (; type != null; type = type.BaseType)
			{
				foreach (FieldInfo field in type.GetFields(BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic | BindingFlags.DeclaredOnly))
				{
					yield return field;
				}
			}
		}

		sealed class Copier : IEqualityComparer<object>
		{
			public Copier(NCloneFields nestedFields)
			{
				m_NestedFields = nestedFields;
				m_Copies = new Dictionary<object, object>(this);
			}

			public object Copy(object obj, NCloneFields fields)
			{
				// Immutable values and wrappers of outside resources (GDI objects, controls) are shared.
				if (obj == null || obj is string || obj is MemberInfo || obj is Delegate || obj is MarshalByRefObject)
				{
					return obj;
				}
				Type type = obj.GetType();
				if (type.IsPrimitive || type.IsEnum)
				{
					return obj;
				}
				object copy;
				if (m_Copies.TryGetValue(obj, out copy))
				{
					return copy;
				}
				Array array = obj as Array;
				if (array != null)
				{
					Array arrayCopy = (Array)array.Clone();
					m_Copies[obj] = arrayCopy;
					int[] index = new int[array.Rank];
					for (int i = 0; i < array.Length; i++)
					{
						// The linear position i is spread over the dimensions, the last one fastest.
						for (int d = array.Rank - 1, rest = i; d >= 0; rest /= array.GetLength(d), d--)
						{
							index[d] = array.GetLowerBound(d) + rest % array.GetLength(d);
						}
						arrayCopy.SetValue(Copy(array.GetValue(index), m_NestedFields), index);
					}
					return arrayCopy;
				}
				copy = FormatterServices.GetUninitializedObject(type);
				m_Copies[obj] = copy;
				foreach (FieldInfo field in Fields(type))
				{
					if (field.IsNotSerialized && fields == NCloneFields.AllButNonSerialized)
					{
						continue;
					}
					object value = field.GetValue(obj);
					field.SetValue(copy, field.IsDefined(typeof(NReferenceFieldAttribute), false) ? value : Copy(value, m_NestedFields));
				}
				return copy;
			}

			bool IEqualityComparer<object>.Equals(object x, object y)
			{
				return ReferenceEquals(x, y);
			}

			int IEqualityComparer<object>.GetHashCode(object obj)
			{
				return RuntimeHelpers.GetHashCode(obj);
			}

			readonly NCloneFields m_NestedFields;
			readonly Dictionary<object, object> m_Copies;
		}
	}
}

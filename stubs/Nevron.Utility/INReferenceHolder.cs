// Stands in for the reference-holder contract of the outside Nevron.Utility library
// (INReferenceProvider, INReferenceHolder, NReferenceFieldAttribute).
using System;

namespace Nevron.Utility
{
	/// <summary>
	/// Supplies the objects that reference fields point at.
	/// </summary>
	public interface INReferenceProvider
	{
	}

	/// <summary>
	/// An object whose reference fields are bound to a provider and whose non-serialized
	/// objects are rebuilt after a copy.
	/// </summary>
	public interface INReferenceHolder
	{
		void UpdateReferences(INReferenceProvider provider);
		void CreateNonSerializedObjects();
		INReferenceProvider GetReferenceProvider();
	}

	/// <summary>
	/// Marks a field that refers to an outside object: copies share it and reference walks skip it.
	/// </summary>
	[AttributeUsage(AttributeTargets.Field)]
	public sealed class NReferenceFieldAttribute : Attribute
	{
	}
}

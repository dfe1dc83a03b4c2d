// Stands in for the attribute contracts of the outside Nevron.Utility library (INAttribute, INAttributeContainer).
namespace Nevron.Utility
{
	/// <summary>
	/// A named attribute (a style or format) that an object holds.
	/// </summary>
	public interface INAttribute
	{
		string AttributeName { get; }
	}

	/// <summary>
	/// An attribute made of other attributes, each reachable by its name.
	/// </summary>
	public interface INAttributeContainer
	{
		INAttribute[] Attributes { get; }
		void SetAttributeByName(string name, INAttribute attribute);
	}
}

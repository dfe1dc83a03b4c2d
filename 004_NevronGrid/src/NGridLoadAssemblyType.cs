/*
 * Declares an empty public class with only a parameterless constructor.
 */
namespace Nevron.Grid
{
	public class NGridLoadAssemblyType
	{
		public NGridLoadAssemblyType()
		{
		}
	}
}

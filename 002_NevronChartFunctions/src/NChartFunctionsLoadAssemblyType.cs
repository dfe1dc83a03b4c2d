using Nevron.Chart;
using Nevron.Chart.Functions;

namespace Nevron.Chart.Functions
{
	/// <summary>
	/// NChartFunctionsLoadAssemblyType is a class used to load the extended assembly.
	/// </summary>
	public class NChartFunctionsLoadAssemblyType
	{
		/// <summary>
		/// Construction
		/// </summary>
		public NChartFunctionsLoadAssemblyType()
		{
		}
	}
}

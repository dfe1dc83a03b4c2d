/*
 * Outcomes that a Parse call reports to its caller.
 */
namespace Nevron.Chart.Functions
{
	internal enum ParseResult
	{
		NoError		= 0,
		GoodBreak	= 1,
		BadEnd		= 2,
		BadBreak	= 3,
		Unknown		= 4
	}
}

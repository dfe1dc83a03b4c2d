/*
 * Leaf node for a numeric literal: it returns its value for every index and reports a lookback of
 * -1, which callers treat as one scalar result, not a series.
 */
using System;

namespace Nevron.Chart.Functions
{
	internal class ConstantNode : FunctionNode
	{
		// internal data members
		internal double value;

		// construction
		internal ConstantNode()
		{
			value = 0.0;
		}

		internal override Object GetAt(int index)
		{
			return value;
		}
		internal override void Validate()
		{
		}
		internal override int GetLookback()
		{
			return -1;
		}
		internal override bool HasSeriesInput()
		{
			return false;
		}
		internal override NDataSeries GetSeries(int count)
		{
			return null;
		}
	}
}

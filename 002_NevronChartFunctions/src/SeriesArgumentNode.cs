/*
 * Leaf node that reads values from an argument series: its lookback is the series length, and its
 * x-values are just the indices 0 to count-1.
 */
using System;
namespace Nevron.Chart.Functions
{

	internal class SeriesArgumentNode : FunctionNode
	{
		// internal data members
		internal NDataSeries source;

		// construction
		internal SeriesArgumentNode()
		{
			source = null;
		}

		internal override Object GetAt(int index)
		{
			return source.GetValueForIndex(index);
		}
		internal override void Validate()
		{
		}
		internal override int GetLookback()
		{
			return source.Count;
		}
		internal override bool HasSeriesInput()
		{
			return true;
		}
		internal override NDataSeries GetSeries(int count)
		{
			NDataSeries series = new NDataSeries(DataSeriesType.Normal, "");
			for(int i = 0; i < count; i++)
			{
				series.Add((double)i);
			}
			return series;
		}
	}
}

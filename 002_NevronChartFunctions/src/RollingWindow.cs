/*
 * Holds the values of a moving window: Init sets the period and empties it, Store fills it, and
 * Slide then drops the oldest value as it adds the newest. Sum, WeightedAverage, Min and Max read
 * the first period items and return DBNull if any of them is DBNull, so the window must hold at
 * least period values first.
 */
using System;
using System.Collections;

namespace Nevron.Chart.Functions
{
	internal class RollingWindow
	{
		// internal data
		private ArrayList values;
		internal int period;

		internal RollingWindow()
		{
			period = 0;
			values = new ArrayList();
		}

		internal void Init(int newPeriod)
		{
			period = newPeriod;
			values.Clear();
		}

		internal void Store(Object val)
		{
			values.Add(val);
		}

		/// <summary>
		/// Keeps the count unchanged, so once the window is filled, index 0 is always the oldest
		/// value.
		/// </summary>
		internal void Slide(Object val)
		{
			values.RemoveAt(0);
			values.Add(val);
		}

		internal Object GetAt(int index)
		{
			return values[index];
		}

		internal Object Sum()
		{
			double sum = 0;
			for(int i = 0; i < period; i++)
			{
				Object item = values[i];
				if(item == System.DBNull.Value)
				{
					return System.DBNull.Value;
				}

				sum += (double)item;
			}
			return sum;
		}

		internal Object WeightedAverage(int nIndex)
		{
			double weightedSum = 0;
			double weightSum = 0;
			// Weights rise by one from 1 to period, wherever the window is: with period 3 they are
			// 1, 2 and 3, with the newest value weighted most.
			nIndex = 1;
			for(int i = 0; i < period; i++)
			{
				Object item = values[i];
				if(item == System.DBNull.Value)
				{
					return System.DBNull.Value;
				}
				weightedSum += nIndex*(double)item;
				weightSum += nIndex;
				nIndex++;
			}
			// With period 3 and values 2, 4 and 6: (1*2 + 2*4 + 3*6) / (1+2+3) = 28/6, about 4.67.
			return weightedSum / weightSum;
		}

		internal Object Min()
		{
			double min = double.MaxValue;
			for(int i = 0; i < period; i++)
			{
				Object item = values[i];
				if(item == System.DBNull.Value)
				{
					return System.DBNull.Value;
				}
				if((double)item < min)
				{
					min = (double)item;
				}
			}
			return min;
		}

		internal Object Max()
		{
			double max = double.MinValue;
			for(int i = 0; i < period; i++)
			{
				Object item = values[i];
				if(item == System.DBNull.Value)
				{
					return System.DBNull.Value;
				}
				if((double)item > max)
				{
					max = (double)item;
				}
			}
			return max;
		}
	}
}

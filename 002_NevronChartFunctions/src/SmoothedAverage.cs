/*
 * Computes an exponentially smoothed average one value at a time, seeding it with the plain mean
 * of the first period values and restarting after any DBNull.
 */
using System;

namespace Nevron.Chart.Functions
{
	internal class SmoothedAverage
	{
		#region Internal Fields

		internal int period;
		internal Object lastValue;
		
		internal double multiplier;
		internal int startIndex;
		
		internal double sum;
		internal int processedCount;

		#endregion

		#region Constructor

		public SmoothedAverage(int period, bool modified)
		{
			this.period = period;
			// With period 9, modified gives a multiplier of 1/9, and otherwise 2/10 = 0.2.
			if (modified)
				this.multiplier = 1.0 / (double)this.period;
			else
				this.multiplier = 2.0/(1.0 + (double)this.period);

			this.lastValue = System.DBNull.Value;
			this.startIndex = -1;
			this.processedCount = 0;
			this.sum = 0;
		}

		#endregion

		#region Index Calculations

		public Object AddValue(Object obj)
		{
			if (obj == System.DBNull.Value)
			{
				// A DBNull restarts the seed: with period 3, a gap at count 5 makes counts 6 and 7
				// accumulate, and count 8 returns the mean of those three values.
				this.startIndex = this.processedCount;
				this.lastValue = System.DBNull.Value;
				this.sum = 0;
				this.processedCount++;
				return System.DBNull.Value;
			}
			else if (this.processedCount < this.period + this.startIndex)
			{
				this.sum += (double)obj;
				this.processedCount++;
				return System.DBNull.Value;
			}
			else if (this.processedCount == this.period + this.startIndex)
			{
				this.sum += (double)obj;
				this.lastValue = this.sum / (double)this.period;
			}
			else
				this.lastValue = (double)obj*this.multiplier + (double)this.lastValue*(1.0 - this.multiplier);
			this.processedCount++;
			return this.lastValue;
		}

		#endregion
	}
}

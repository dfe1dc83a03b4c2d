/*
 * Technical indicators are evaluated one index at a time over input series. Each class reads its
 * inputs through GetChild(n).GetAt(index), and any scalar parameter is read once in Initialize at
 * index 0. Rolling windows, smoothers and previous values carry state from one call to the next,
 * so GetAt relies on Initialize having run first and on indexes arriving in ascending order.
 * DBNull.Value marks a missing value: functions return it while warming up or when an input is
 * missing, and several reset their running state when that happens. Validate checks the child
 * count and which children are series or scalars, while GetLookback combines the children's
 * lookbacks.
 */
using System;

namespace Nevron.Chart.Functions
{
	#region CommodityChannelIndexFunction
	/// <summary>
	/// Oscillator over high (child 0), low (child 1), close (child 2) and a scalar period (child
	/// 3). It gives the distance of the typical price from its window mean, scaled by 0.015 times
	/// the mean absolute deviation.
	/// </summary>
	internal class CommodityChannelIndexFunction : LeadingInputNode  
	{
		/// <summary>
		/// Holds the most recent period typical prices. It is created here but sized only in
		/// Initialize.
		/// </summary>
		internal RollingWindow Window;
		public CommodityChannelIndexFunction() 
			:
	 		base()
		{
			Window = new RollingWindow();
		}

		/// <summary>
		/// Called before the user function is evaluated. 
		/// </summary>
		internal override void Initialize()  
		{
			base.Initialize();
			// The period child is a scalar, so reading index 0 gives its value. A missing period
			// falls back to a one-point window.
			object periodValue = GetChild(3).GetAt(0);
			if (periodValue == DBNull.Value)
			{
				Window.Init(1);
				return;
			}

		// The cast truncates toward zero and the result is clamped to at least 1, so 14.7 gives 14
		// and both 0 and -3 give 1.
		int period = Math.Max((int)(double)periodValue, 1);

			Window.Init(period);
		}
		/// <summary>
		/// Evaluates the expression at the given index.
		/// </summary>
		/// <param name="index">The index.</param>
		/// <returns>the result of the evaluation.</returns>
		internal override object GetAt(int index)
		{

			object high = GetChild(0).GetAt(index);
			object low = GetChild(1).GetAt(index);
			object close = GetChild(2).GetAt(index);

			// Typical price is (high + low + close) / 3, so 12, 8 and 10 give 10. If any part is
			// missing, DBNull is still pushed into the window so the window stays in step with the
			// index.
			object typicalPrice = DBNull.Value;
			if (high != DBNull.Value && low != DBNull.Value && close != DBNull.Value)
				typicalPrice = ((double)close + (double)low + (double)high) / 3;
			
			// The first period calls fill the window and later calls slide it. The window
			// therefore always holds the latest period entries.
			if (index < Window.period)
				Window.Store(typicalPrice);
			else
				Window.Slide(typicalPrice);


			if (typicalPrice == DBNull.Value)
				return DBNull.Value;

			// No value is produced until index reaches period - 1, the first call at which the
			// window is full.
			if (index+1 < Window.period)
				return DBNull.Value;

		//calculate the mean
			object sum = Window.Sum();
			// Sum can come back as DBNull, which is passed on as no result.
			if (sum == DBNull.Value)
				return DBNull.Value;

			double mean = (double)sum/Window.period;

		//calculate the mean deviation
			object item;
			double meanDeviation = 0;
			// DBNull entries are skipped in the deviation sum, but the sum is still divided by the
			// full period below.
			for (int i = 0; i < Window.period; i++)
			{
				item = Window.GetAt(i);
				if (item != DBNull.Value)
					meanDeviation += Math.Abs(mean-(double)item);
			}

			// A zero deviation means every typical price in the window equals the mean. Returning
			// DBNull avoids dividing by zero.
			if (meanDeviation == 0)
				return DBNull.Value;
			
			// Worked example for period 3 and typical prices 9, 10, 14: the mean is 11 and the
			// absolute deviations 2, 1, 3 sum to 6. That gives 0.015*6/3 = 0.03, and the result is
			// (14-11)/0.03 = 100.
			meanDeviation = 0.015*meanDeviation/Window.period;

			double result = ((double)typicalPrice-mean)/meanDeviation;

			return result;

			
		}

		internal override void Validate()
		{
			base.Validate();

			// Exactly four children are required: three series followed by a scalar period.
			if (Children.Count != 4)
				NFunctionException.Throw(this.GetType(), true);

			if (!GetChild(0).HasSeriesInput()) 
				NFunctionException.Throw(this.GetType(), false);

			if (!GetChild(1).HasSeriesInput()) 
				NFunctionException.Throw(this.GetType(), false);

			if (!GetChild(2).HasSeriesInput()) 
				NFunctionException.Throw(this.GetType(), false);

			if (GetChild(3).HasSeriesInput()) 
				NFunctionException.Throw(this.GetType(), false);
		}

		/// <summary>
		/// Uses the smallest lookback of the three price series. The scalar period child is not
		/// considered.
		/// </summary>
		internal override int GetLookback()
		{
			int lookback = GetChild(0).GetLookback();
			int secondLookback = GetChild(1).GetLookback();
			int thirdLookback = GetChild(2).GetLookback();
			if (secondLookback < lookback)
				lookback = secondLookback;

			if (thirdLookback < lookback)
				lookback = thirdLookback;

			return lookback;
		}

		
	}
	#endregion

	#region DetrendedPriceFunction
	/// <summary>
	/// Subtracts from each input value an average taken over the older part of a window. The Shift
	/// most recent entries are left out, which shifts the average back by period/2 + 1 points.
	/// </summary>
	internal class DetrendedPriceFunction : LeadingInputNode  
	{
		/// <summary>
		/// Holds period + Shift entries, so the averaged part is always exactly period entries
		/// long.
		/// </summary>
		internal RollingWindow Window;
		/// <summary>
		/// Number of window positions at the high end that are excluded from the average.
		/// </summary>
		internal int Shift;

		public DetrendedPriceFunction() 
			:
	 		base()
		{
			Window = new RollingWindow();
		}

		/// <summary>
		/// Called before the user function is evaluated. 
		/// </summary>
		internal override void Initialize()  
		{
			base.Initialize();

			object periodValue = GetChild(1).GetAt(0);
			// A missing period falls back to a window of 2 with Shift 1, so the average covers
			// only window position 0.
			if (periodValue == DBNull.Value)
			{
				Window.Init(2);
				Shift = 1;
				return;
			}
			
			int period = Math.Max((int)(double)periodValue, 1);

		//the shift is half the average length + 1
			Shift = period/2+1;
			// With period 10, Shift is 6 and the window is 16. With period 1, integer division
			// gives Shift 1 and a window of 2.
			Window.Init(period+Shift);
		}

		/// <summary>
		/// Evaluates the expression at the given index.
		/// </summary>
		/// <param name="index">The index.</param>
		/// <returns>the result of the evaluation.</returns>
		internal override object GetAt(int index)
		{

			object value = GetChild(0).GetAt(index);

			if (index < Window.period)
				Window.Store(value);
			else
				Window.Slide(value);


			// Output begins only once index reaches period + Shift - 1, when the window is full.
			if (index+1 < Window.period)
				return DBNull.Value;

		//calculate the forward shifted mean
			object item;
			double mean=0;
			// Averages window positions 0 through period - 1, skipping DBNull entries.
			for (int i = 0; i < Window.period-Shift; i++)
			{
				item = Window.GetAt(i);
				if (item != DBNull.Value)
					mean += (double)item;
			}
			// The divisor is always the period argument, even when some entries were skipped as
			// DBNull.
			mean/=(Window.period-Shift);

			// A missing current value still updates the window before DBNull is returned, so later
			// indexes stay aligned.
			if (value == DBNull.Value)
				return DBNull.Value;

			return (double)value-mean;

			
		}

		internal override void Validate()
		{
			base.Validate();

			if (Children.Count != 2)
				NFunctionException.Throw(this.GetType(), true);

			if (!GetChild(0).HasSeriesInput()) 
				NFunctionException.Throw(this.GetType(), false);

			if (GetChild(1).HasSeriesInput()) 
				NFunctionException.Throw(this.GetType(), false);
		}
	}
	#endregion

	#region RelativeChangeFunction
	/// <summary>
	/// Percentage change of each value relative to the first value of the current unbroken run of
	/// non-missing inputs.
	/// </summary>
	internal class RelativeChangeFunction : LeadingInputNode  
	{
		/// <summary>
		/// First non-missing value seen since Initialize or since the last missing input. DBNull
		/// means a new run starts at the next value.
		/// </summary>
		internal object BaseValue;

		/// <summary>
		/// Called before the user function is evaluated. 
		/// </summary>
		internal override void Initialize()  
		{
			base.Initialize();
			BaseValue = DBNull.Value;
		}
		/// <summary>
		/// Evaluates the expression at the given index.
		/// </summary>
		/// <param name="index">The index.</param>
		/// <returns>the result of the evaluation.</returns>
		internal override object GetAt(int index)
		{
			object value = GetChild(0).GetAt(index);

			// A missing input clears the base, so the next valid value starts a new run.
			if (value == DBNull.Value)
			{
				BaseValue = DBNull.Value;
				return DBNull.Value;
			}

			if (BaseValue == DBNull.Value)
			{
				BaseValue = value;
			}

			// The first value of a run gives 0. With a base of 50, a value of 55 gives
			// 100*(55-50)/50 = 10.
			return 100*((double)value-(double)BaseValue)/(double)BaseValue;
		}	

		internal override void Validate()
		{
			base.Validate();

			if (Children.Count != 1)
				NFunctionException.Throw(this.GetType(), true);

			if (!GetChild(0).HasSeriesInput()) 
				NFunctionException.Throw(this.GetType(), false);
		}
	}
	#endregion

	#region PercentChangeFunction
	/// <summary>
	/// Percent change between the current value and window position 0. It uses the Window inherited
	/// from WindowedNode.
	/// </summary>
	internal class PercentChangeFunction : WindowedNode  
	{
		
		/// <summary>
		/// Evaluates the expression at the given index.
		/// </summary>
		/// <param name="index">The index.</param>
		/// <returns>the result of the evaluation.</returns>
		internal override object GetAt(int index)
		{

			object value = GetChild(0).GetAt(index);

			// The comparison uses <=, so the window is stored for indexes 0 through period and
			// slid after that.
			if (index <= Window.period)
				Window.Store(value);
			else
				Window.Slide(value);

			// The first result comes at index period. Earlier indexes return DBNull.
			if (index+1 <= Window.period)
				return DBNull.Value;

			if (value == DBNull.Value)
				return DBNull.Value;

			object firstValue = Window.GetAt(0);

			if (firstValue == DBNull.Value)
				return DBNull.Value;

			// With a first value of 40 and a current value of 50, the result is 100*(50-40)/40 =
			// 25.
			return 100 * ((double)value-(double)firstValue)/(double)firstValue;
		}	

		internal override void Validate()
		{
			ValidateArguments(base.GetType());
		}
	}
	#endregion

	#region RangeDifferenceFunction
	/// <summary>
	/// Places the close within the highest-high to lowest-low range of the last period points.
	/// Children are close (0), high (1), low (2) and a scalar period (3). A close at the high gives
	/// 0 and a close at the low gives -100.
	/// </summary>
	internal class RangeDifferenceFunction : HighLowCloseNode  
	{
		/// <summary>
		/// The high and low windows are sized, stored and slid together. For that reason, only
		/// highWindow.period is checked in GetAt.
		/// </summary>
		private RollingWindow highWindow;
		private RollingWindow lowWindow;

		public RangeDifferenceFunction() 
			:
	 		base()
		{
			highWindow = new RollingWindow();
			lowWindow = new RollingWindow();
		}

		/// <summary>
		/// Called before the user function is evaluated. 
		/// </summary>
		internal override void Initialize()  
		{
			base.Initialize();
			int period = 1;
			object periodValue = GetChild(3).GetAt(0);
			if (periodValue != DBNull.Value)
			{
				// The cast truncates and the result is then clamped to at least 1.
				period = (int)(double)periodValue;
				period = Math.Max(1, period);
			}
			highWindow.Init(period);
			lowWindow.Init(period);
		}
		/// <summary>
		/// Evaluates the expression at the given index.
		/// </summary>
		/// <param name="index">The index.</param>
		/// <returns>the result of the evaluation.</returns>
		internal override object GetAt(int index)
		{
			object close = GetChild(0).GetAt(index);
			object high = GetChild(1).GetAt(index);
			object low = GetChild(2).GetAt(index);

			if (index < highWindow.period)
			{
				highWindow.Store(high);
				lowWindow.Store(low);
			}
			else
			{
				highWindow.Slide(high);
				lowWindow.Slide(low);
			}

			if (index+1 < highWindow.period)
				return DBNull.Value;

			if (close == DBNull.Value)
				return DBNull.Value;

			// Max and Min can return DBNull, which is passed on as no result.
			high = highWindow.Max();
			if (high == DBNull.Value)
				return DBNull.Value;

			low = lowWindow.Min();
			if (low == DBNull.Value)
				return DBNull.Value;

			double range = (double)high-(double)low;
			// A flat range would divide by zero, so DBNull is returned instead.
			if (range == 0)
				return DBNull.Value;

			// With a highest high of 20, a lowest low of 10 and a close of 12, the result is
			// -100*(20-12)/10 = -80.
			return -100*((double)high-(double)close)/range;
			
		}

		internal override void Validate()
		{
			ValidateArguments(this.GetType());
		}
	}
	#endregion

	#region StandardDeviationFunction
	/// <summary>
	/// Works in one of two modes chosen by the child count. With a series and a scalar period it
	/// gives a rolling deviation at each index. With only a series it computes one value for the
	/// whole series in Initialize and returns that value at every index.
	/// </summary>
	internal class StandardDeviationFunction : CompositeNode  
	{
		internal RollingWindow Window;
		/// <summary>
		/// Whole-series result for the one-child mode. It is set only in Initialize.
		/// </summary>
		internal object Result;

		public StandardDeviationFunction() 
			:
	 		base()
		{
			Window = new RollingWindow();
		}

		/// <summary>
		/// Called before the user function is evaluated. 
		/// </summary>
		internal override void Initialize()  
		{
			base.Initialize();

			if (Children.Count == 2)
			{
			//determine the size of the average
				object periodValue = GetChild(1).GetAt(0);
				if (periodValue == DBNull.Value)
				{
					Window.Init(1);
					return;
				}
			
				int period = Math.Max((int)(double)periodValue, 1);

				Window.Init(period);
			}
			else
			{
				object value;
				double sum = 0;
				double mean;
				int i;

				int count = 0;
				FunctionNode input = GetChild(0);

			//find the mean
				int length = input.GetLookback();
				
				for (i=0; i<length; i++)
				{
					value = input.GetAt(i);
					if (value != DBNull.Value)
					{
						sum += (double)value;
						count++;
					}
				}

				// With no non-missing values, the whole-series result is DBNull.
				if (count <= 0)
				{
					Result = DBNull.Value;
					return;
				}

				mean = sum/count;

				// The input is reinitialised before the second pass so that a stateful input
				// restarts from index 0 rather than continuing from the end of the first pass.
				input.Initialize();

				sum = 0;
				count = 0;

				for (i=0; i<length; i++)
				{
					value = input.GetAt(i);
					if (value != DBNull.Value)
					{
						sum += Math.Pow((double)value-mean, 2);
						count++;
					}
				}

				// With only one usable value, dividing by count - 1 would divide by zero, so the
				// result is 0.0.
				if (count <= 1)
				{
					Result = 0.0;
					return;
				}

			//adjusted sample variance
				sum /= count-1;

				// For values 2, 4, 6 the mean is 4 and the squared deviations 4, 0, 4 sum to 8.
				// Dividing by 2 gives 4, and the square root gives 2.
				Result = Math.Pow(sum, 0.5);
			}

		}
		/// <summary>
		/// Evaluates the expression at the given index.
		/// </summary>
		/// <param name="index">The index.</param>
		/// <returns>the result of the evaluation.</returns>
		internal override object GetAt(int index)
		{
			// One-child mode ignores the index and returns the precomputed value.
			if (Children.Count == 1)  
				return Result;

			object value = GetChild(0).GetAt(index);


			// Returns DBNull until the window fills. The index + 1 == period call stores the last
			// slot and produces the first result.
			if (index+1 < Window.period)
			{
				Window.Store(value);
				return DBNull.Value;
			}
			else if (index+1 == Window.period)
			{
				//the first average that we can calculate
				Window.Store(value);
			}
			else
				Window.Slide(value);

		//calculate the mean of the last N items first
			value = Window.Sum();
			if (value == DBNull.Value)
				return DBNull.Value;

			double mean = (double)value/Window.period;

		//calculate the squared deviations of the last N items
			object item;
			double squaredDeviations = 0;
			// The rolling form divides by period, unlike the whole-series form, which divides by
			// count - 1. For 2, 4, 6 it gives sqrt(8/3) ≈ 1.633.
			for (int i=0; i<Window.period; i++)
			{
				item = Window.GetAt(i);
				squaredDeviations += Math.Pow((double)item-mean, 2);
			}
			
			return Math.Sqrt(squaredDeviations/Window.period);

			
		}

		/// <summary>
		/// Only the two-child form reports series output.
		/// </summary>
		internal override bool HasSeriesInput()
		{
			if (Children.Count == 2)
				return true;

			return false;
		}

		
		internal override int GetLookback()
		{
			if (Children.Count == 2)
				return GetChild(0).GetLookback();

			// The one-child form returns -1 instead of a child's lookback.
			return -1;
		}
		
		internal override void Validate()
		{
			// Accepts one child, which must be a series, or two children, a series followed by a
			// scalar. Any other count throws.
			base.Validate();
			if (Children.Count == 1)
			{
				if (!GetChild(0).HasSeriesInput()) 
					NFunctionException.Throw(this.GetType(), false);
			}
			else if (Children.Count == 2)
			{
				if (!GetChild(0).HasSeriesInput()) 
					NFunctionException.Throw(this.GetType(), false);

				if (GetChild(1).HasSeriesInput()) 
					NFunctionException.Throw(this.GetType(), false);
			}
			else
				NFunctionException.Throw(this.GetType(), true);
		}

		

	}
	#endregion

	#region TrueStrengthIndexFunction
	/// <summary>
	/// Takes the difference of two series (children 0 and 1) and smooths it twice in a chain. It
	/// divides the single-smoothed value by the double-smoothed value and returns the sum of that
	/// ratio over a window. Children 2 and 3 are the scalar window and smoothing periods.
	/// </summary>
	internal class TrueStrengthIndexFunction : LeadingInputNode  
	{


		/// <summary>
		/// Holds the latest period ratios, and its Sum is the output.
		/// </summary>
		internal RollingWindow Window;
		/// <summary>
		/// Output of the first smoother is fed into the second, so the two must be called in this
		/// order on every index.
		/// </summary>
		internal SmoothedAverage FirstSmoother;
		internal SmoothedAverage SecondSmoother;
		
		public TrueStrengthIndexFunction() 
			:
	 		base()
		{
			Window = new RollingWindow();
		}

		/// <summary>
		/// Called before the user function is evaluated. 
		/// </summary>
		internal override void Initialize()  
		{
			base.Initialize();

			object periodValue = GetChild(2).GetAt(0);
			int period = 1;
			if (periodValue != DBNull.Value)
				period = Math.Max((int)(double)periodValue, 1);

			Window.Init(period);

			periodValue = GetChild(3).GetAt(0);
			int smoothingPeriod = 1;
			if (periodValue != DBNull.Value)
				smoothingPeriod = Math.Max((int)(double)periodValue, 1);

			// Both stages use the same smoothing period. They are rebuilt on every Initialize,
			// which discards earlier smoothing state.
			FirstSmoother = new SmoothedAverage(smoothingPeriod, false);
			SecondSmoother = new SmoothedAverage(smoothingPeriod, false);
		}
		/// <summary>
		/// Evaluates the expression at the given index.
		/// </summary>
		/// <param name="index">The index.</param>
		/// <returns>the result of the evaluation.</returns>
		internal override object GetAt(int index)
		{

			object first = GetChild(0).GetAt(index);
			object second = GetChild(1).GetAt(index);
			object difference = DBNull.Value;

			// A missing input leaves the difference as DBNull, and that DBNull is still passed to
			// the smoother.
			if (first != DBNull.Value && second != DBNull.Value)
				difference = (double)first-(double)second;

		//find the double smoothing
			object smoothed = FirstSmoother.AddValue(difference);
			object doubleSmoothed = SecondSmoother.AddValue(smoothed);
			
			// The ratio stays DBNull if either smoothed value is missing or the double-smoothed
			// value is zero.
			object ratio = DBNull.Value;
	        if (
				smoothed != DBNull.Value && 
				doubleSmoothed != DBNull.Value && 
				(double)doubleSmoothed != 0)
				ratio = (double)smoothed/(double)doubleSmoothed;
			
			if (index < Window.period)
				Window.Store(ratio);
			else
				Window.Slide(ratio);

			if (index+1 < Window.period)
			{
				return DBNull.Value;
			}

			// Returns the sum of the window, not its average. Ratios 1.2, 0.8 and 1.0 with period
			// 3 give 3.0.
			return Window.Sum();
		}

		internal override void Validate()
		{
			base.Validate();

			if (Children.Count != 4)
				NFunctionException.Throw(this.GetType(), true);

			if (!GetChild(0).HasSeriesInput()) 
				NFunctionException.Throw(this.GetType(), false);

			if (!GetChild(1).HasSeriesInput()) 
				NFunctionException.Throw(this.GetType(), false);

			if (GetChild(2).HasSeriesInput()) 
				NFunctionException.Throw(this.GetType(), false);

			if (GetChild(3).HasSeriesInput()) 
				NFunctionException.Throw(this.GetType(), false);
		}

		internal override int GetLookback()
		{
			// The shorter of the two lookbacks, so neither input is read past its end.
			int lookback = GetChild(0).GetLookback();
			int secondLookback = GetChild(1).GetLookback();
			if (secondLookback < lookback)
				lookback = secondLookback;

			return lookback;
		}

		
	}
	#endregion

	#region TripleSmoothedRocFunction
	/// <summary>
	/// Passes the input through three chained smoothers of the same period. It returns the
	/// fractional change between consecutive triple-smoothed values. Child 1 is the scalar period.
	/// </summary>
	internal class TripleSmoothedRocFunction : LeadingInputNode  
	{


		internal SmoothedAverage FirstSmoother;
		internal SmoothedAverage SecondSmoother;
		internal SmoothedAverage ThirdSmoother;
		/// <summary>
		/// Last triple-smoothed value. DBNull marks the start of a run, where only a value is
		/// recorded.
		/// </summary>
		internal object PreviousSmoothed;
		
		public TripleSmoothedRocFunction() 
			:
	 		base()
		{
		}

		/// <summary>
		/// Called before the user function is evaluated. 
		/// </summary>
		internal override void Initialize()  
		{
			base.Initialize();

			object periodValue = GetChild(1).GetAt(0);
			int period = 1;
			if (periodValue != DBNull.Value)
				period = Math.Max((int)(double)periodValue, 1);

			FirstSmoother = new SmoothedAverage(period, false);
			SecondSmoother = new SmoothedAverage(period, false);
			ThirdSmoother = new SmoothedAverage(period, false);

			PreviousSmoothed = DBNull.Value;
		}
		/// <summary>
		/// Evaluates the expression at the given index.
		/// </summary>
		/// <param name="index">The index.</param>
		/// <returns>the result of the evaluation.</returns>
		internal override object GetAt(int index)
		{

			object value = GetChild(0).GetAt(index);

		//find the triple smoothing
			object smoothed = FirstSmoother.AddValue(value);
			object doubleSmoothed = SecondSmoother.AddValue(smoothed);
			object tripleSmoothed = ThirdSmoother.AddValue(doubleSmoothed);
			
			// A missing smoothed value breaks the run, so the next valid value is stored without
			// producing a result.
			if (tripleSmoothed == DBNull.Value)
			{
				PreviousSmoothed = DBNull.Value;
				return DBNull.Value;
			}

			if (PreviousSmoothed == DBNull.Value)
			{
				PreviousSmoothed = tripleSmoothed;
				return DBNull.Value;
			}

			// The change is a fraction and is not scaled by 100. A previous value of 50 and a
			// current value of 51 give 0.02.
			double change = ((double)tripleSmoothed-(double)PreviousSmoothed)/(double)PreviousSmoothed;
			PreviousSmoothed = tripleSmoothed;
			
			return change;
		}

		internal override void Validate()
		{
			base.Validate();

			if (Children.Count != 2)
				NFunctionException.Throw(this.GetType(), true);

			if (!GetChild(0).HasSeriesInput()) 
				NFunctionException.Throw(this.GetType(), false);

			if (GetChild(1).HasSeriesInput()) 
				NFunctionException.Throw(this.GetType(), false);
		}

		internal override int GetLookback()
		{
			return GetChild(0).GetLookback();
		}

		
	}
	#endregion

	#region PercentDifferenceFunction
	/// <summary>
	/// Smooths the difference of two series (children 0 and 1) once. It returns the percent change
	/// of that smoothed value against window position 0, with the scalar ROC period in child 2 and
	/// the scalar smoothing period in child 3.
	/// </summary>
	internal class PercentDifferenceFunction : LeadingInputNode  
	{


		internal RollingWindow Window;
		/// <summary>
		/// Smooths the raw difference before it enters the window. It is rebuilt on every
		/// Initialize.
		/// </summary>
		internal SmoothedAverage Smoother;
		
		public PercentDifferenceFunction() 
			:
	 		base()
		{
			Window = new RollingWindow();
		}

		/// <summary>
		/// Called before the user function is evaluated. 
		/// </summary>
		internal override void Initialize()  
		{
			base.Initialize();

			object periodValue = GetChild(2).GetAt(0);
			int period = 1;
			if (periodValue != DBNull.Value)
				period = Math.Max((int)(double)periodValue, 1);

		//The size of the array for the ROC is Length+1
			Window.Init(period+1);

			periodValue = GetChild(3).GetAt(0);
			int smoothingPeriod = 1;
			if (periodValue != DBNull.Value)
				smoothingPeriod = Math.Max((int)(double)periodValue, 1);

			Smoother = new SmoothedAverage(smoothingPeriod, false);
		}
		/// <summary>
		/// Evaluates the expression at the given index.
		/// </summary>
		/// <param name="index">The index.</param>
		/// <returns>the result of the evaluation.</returns>
		internal override object GetAt(int index)
		{

			object first = GetChild(0).GetAt(index);
			object second = GetChild(1).GetAt(index);
			object difference = DBNull.Value;

			if (first != DBNull.Value && second != DBNull.Value)
				difference = (double)first-(double)second;

		//find the smoothing
			object smoothed = Smoother.AddValue(difference);
			
			// The window is stored for indexes 0 through period, period + 1 calls in all, and slid
			// after that.
			if (index < Window.period)
				Window.Store(smoothed);
			else
				Window.Slide(smoothed);
			
			object result = DBNull.Value;
			// No separate warm-up check is made here. The result is DBNull whenever the smoothed
			// or oldest value is missing or the oldest value is zero.
			object oldest = Window.GetAt(0);
	        if (
				smoothed != DBNull.Value && 
				oldest != DBNull.Value && 
				(double)oldest != 0)
				result = 100*((double)smoothed-(double)oldest)/(double)oldest;
			
			return result;
		}

		internal override void Validate()
		{
			base.Validate();

			if (Children.Count != 4)
				NFunctionException.Throw(this.GetType(), true);

			if (!GetChild(0).HasSeriesInput()) 
				NFunctionException.Throw(this.GetType(), false);

			if (!GetChild(1).HasSeriesInput()) 
				NFunctionException.Throw(this.GetType(), false);

			if (GetChild(2).HasSeriesInput()) 
				NFunctionException.Throw(this.GetType(), false);

			if (GetChild(3).HasSeriesInput()) 
				NFunctionException.Throw(this.GetType(), false);
		}

		/// <summary>
		/// Takes the larger of the two lookbacks, whereas the other two-series functions here take
		/// the smaller.
		/// </summary>
		internal override int GetLookback()
		{
			int lookback = GetChild(0).GetLookback();
			int secondLookback = GetChild(1).GetLookback();
			if (lookback < secondLookback)
				lookback = secondLookback;

			return lookback;
		}

		
	}
	#endregion

	#region EaseOfMovementFunction
	/// <summary>
	/// Multiplies the change in the high-low midpoint since the previous point by the current
	/// range, then divides by volume. Children are high (0), low (1) and volume (2), all series.
	/// </summary>
	internal class EaseOfMovementFunction : LeadingInputNode   
	{
		/// <summary>
		/// Midpoint of the previous valid point. DBNull means the next point only starts a new run.
		/// </summary>
		internal object PreviousMidpoint;

		/// <summary>
		/// Called before the user function is evaluated. 
		/// </summary>
		internal override void Initialize()  
		{
			base.Initialize();
			PreviousMidpoint = DBNull.Value;
		}
		/// <summary>
		/// Evaluates the expression at the given index.
		/// </summary>
		/// <param name="index">The index.</param>
		/// <returns>the result of the evaluation.</returns>
		internal override object GetAt(int index)
		{
			object high = GetChild(0).GetAt(index);
			object low = GetChild(1).GetAt(index);
			object volume = GetChild(2).GetAt(index);

			// Any missing input resets the run.
			if (volume == DBNull.Value || high == DBNull.Value || low == DBNull.Value)
			{
				PreviousMidpoint = DBNull.Value;
				return DBNull.Value;
			}

			double midpoint = ((double)high+(double)low)/2;

			// The first point of a run only records its midpoint.
			if (PreviousMidpoint == DBNull.Value)
			{
				PreviousMidpoint = midpoint;
				return DBNull.Value;
			}

			// Zero volume returns DBNull and clears the stored midpoint, so the following point
			// starts a new run instead of comparing across it.
			if ((double)volume == 0)
			{
				PreviousMidpoint = DBNull.Value;
				return DBNull.Value;
			}

			// If the previous midpoint is 10, high is 12 and low is 10, the midpoint is 11. With
			// volume 1000, the result is (11-10)*2/1000 = 0.002.
			double result = (midpoint - (double)PreviousMidpoint)*((double)high - (double)low)/(double)volume;

			PreviousMidpoint = midpoint;
			return result;
		}	

		internal override void Validate()
		{
			base.Validate();

			if (Children.Count != 3)
				NFunctionException.Throw(GetType(), true);

			if (!GetChild(0).HasSeriesInput()) 
				NFunctionException.Throw(GetType(), false);

			if (!GetChild(1).HasSeriesInput()) 
				NFunctionException.Throw(GetType(), false);

			if (!GetChild(2).HasSeriesInput()) 
				NFunctionException.Throw(GetType(), false);
		}
		internal override int GetLookback()
		{
			int lookback = GetChild(0).GetLookback();
			int secondLookback = GetChild(1).GetLookback();
			int thirdLookback = GetChild(2).GetLookback();
			if (secondLookback < lookback)
				lookback = secondLookback;

			if (thirdLookback < lookback)
				lookback = thirdLookback;

			return lookback;
		}

		
	}
	#endregion

	#region VolumeIndexFunctionBase
	/// <summary>
	/// Shared state and argument rules for the cumulative price/volume indexes below. Children are
	/// price (0), volume (1) and a scalar starting value (2). Derived GetAt methods update
	/// IndexValue from one point to the next and restore the starting value on any gap.
	/// </summary>
	internal class VolumeIndexFunctionBase : LeadingInputNode  
	{
		/// <summary>
		/// Volume at the last valid point. DBNull marks the start of a run.
		/// </summary>
		internal object PreviousVolume;
		/// <summary>
		/// Running index, held as a boxed double.
		/// </summary>
		internal object IndexValue;
		/// <summary>
		/// Price at the last valid point. DBNull marks the start of a run.
		/// </summary>
		internal object PreviousPrice;
		/// <summary>
		/// Called before the user function is evaluated. 
		/// </summary>
		internal override void Initialize()  
		{
			base.Initialize();
			// A missing starting value means the index starts at 0.0.
			object initialValue = GetChild(2).GetAt(0);
			if (initialValue == DBNull.Value)
				IndexValue = 0.0;
			else
				IndexValue = (double)initialValue;

			PreviousVolume = DBNull.Value;
			PreviousPrice = DBNull.Value;
		}
		/// <summary>
		/// Runs base.Validate and then checks for three children: two series and a scalar. The
		/// caller's type is passed so that exceptions name the concrete function.
		/// </summary>
		internal void ValidateArguments(Type type)
		{
			base.Validate();

			if (Children.Count != 3)
				NFunctionException.Throw(type, true);

			if (!GetChild(0).HasSeriesInput()) 
				NFunctionException.Throw(type, false);

			if (!GetChild(1).HasSeriesInput()) 
				NFunctionException.Throw(type, false);

			if (GetChild(2).HasSeriesInput()) 
				NFunctionException.Throw(type, false);
		}

		/// <summary>
		/// Uses the smaller lookback of the price and volume series. The scalar child is ignored.
		/// </summary>
		internal override int GetLookback()
		{
			int lookback = GetChild(0).GetLookback();
			int secondLookback = GetChild(1).GetLookback();
			if (secondLookback < lookback)
				lookback = secondLookback;

			return lookback;
		}

		
	}
	#endregion

	#region NegativeVolumeIndexFunction
	/// <summary>
	/// Changes the index by the price's fractional change, but only on points where volume falls
	/// below the previous point's volume. Otherwise the index carries over.
	/// </summary>
	internal class NegativeVolumeIndexFunction : VolumeIndexFunctionBase  
	{
		/// <summary>
		/// Evaluates the expression at the given index.
		/// </summary>
		/// <param name="index">The index.</param>
		/// <returns>the result of the evaluation.</returns>
		internal override object GetAt(int index)
		{
			object price = GetChild(0).GetAt(index);
			object volume = GetChild(1).GetAt(index);

			// A missing input restores the starting value and clears the previous price and
			// volume, so the index starts over after a gap.
			if (volume == DBNull.Value || price == DBNull.Value)
			{
				object initialValue = GetChild(2).GetAt(0);
				if (initialValue == DBNull.Value)
					IndexValue = 0.0;
				else
					IndexValue = (double)initialValue;

				PreviousVolume = DBNull.Value;
				PreviousPrice = DBNull.Value;
				return DBNull.Value;
			}

			// The first point of a run returns the current index unchanged and only records price
			// and volume.
			if (PreviousVolume == DBNull.Value || PreviousPrice == DBNull.Value)
			{
				PreviousVolume = volume;
				PreviousPrice = price;
				return IndexValue;
			}

			double result;
			// Equal or rising volume leaves the index unchanged.
			if ((double)volume < (double)PreviousVolume)
			{
				// With index 1000, a price move from 50 to 51 and falling volume, the result is
				// 1000 + 1000*0.02 = 1020.
				result = (double)IndexValue+(double)IndexValue*((double)price-(double)PreviousPrice)/(double)PreviousPrice;
				IndexValue = result;
			}
			else
				result = (double)IndexValue;

			// Price and volume are recorded on every valid point, whether or not the index
			// changed.
			PreviousPrice = price;
			PreviousVolume = volume;
			return result;
		}

		internal override void Validate()
		{
			ValidateArguments(GetType());
		}

		
	}
	#endregion

	#region PositiveVolumeIndexFunction
	/// <summary>
	/// Mirrors the negative index, but applies the price change only when volume rises above the
	/// previous point's volume.
	/// </summary>
	internal class PositiveVolumeIndexFunction : VolumeIndexFunctionBase  
	{
		/// <summary>
		/// Evaluates the expression at the given index.
		/// </summary>
		/// <param name="index">The index.</param>
		/// <returns>the result of the evaluation.</returns>
		internal override object GetAt(int index)
		{
			object price = GetChild(0).GetAt(index);
			object volume = GetChild(1).GetAt(index);

			// A missing input restores the starting value and starts a new run.
			if (volume == DBNull.Value || price == DBNull.Value)
			{
				object initialValue = GetChild(2).GetAt(0);
				if (initialValue == DBNull.Value)
					IndexValue = 0.0;
				else
					IndexValue = (double)initialValue;

				PreviousVolume = DBNull.Value;
				PreviousPrice = DBNull.Value;
				return DBNull.Value;
			}

			if (PreviousVolume == DBNull.Value || PreviousPrice == DBNull.Value)
			{
				PreviousVolume = volume;
				PreviousPrice = price;
				// The first point of a run returns the index unchanged.
				return IndexValue;
			}

			double result;
			// Equal or falling volume leaves the index unchanged.
			if ((double)volume > (double)PreviousVolume)
			{
				result = (double)IndexValue+(double)IndexValue*((double)price-(double)PreviousPrice)/(double)PreviousPrice;
				IndexValue = result;
			}
			else
				result = (double)IndexValue;

			PreviousPrice = price;
			PreviousVolume = volume;
			return result;
		}

		internal override void Validate()
		{
			ValidateArguments(GetType());
		}

	}
	#endregion

	#region OnBalanceVolumeFunction
	/// <summary>
	/// Adds the volume to the index when price rises, subtracts it when price falls, and leaves the
	/// index unchanged when price is equal.
	/// </summary>
	internal class OnBalanceVolumeFunction : VolumeIndexFunctionBase  
	{
		/// <summary>
		/// Evaluates the expression at the given index.
		/// </summary>
		/// <param name="index">The index.</param>
		/// <returns>the result of the evaluation.</returns>
		internal override object GetAt(int index)
		{
			object price = GetChild(0).GetAt(index);
			object volume = GetChild(1).GetAt(index);

			// A missing input restores the starting value and starts a new run.
			if (volume == DBNull.Value || price == DBNull.Value)
			{
				object initialValue = GetChild(2).GetAt(0);
				if (initialValue == DBNull.Value)
					IndexValue = 0.0;
				else
					IndexValue = (double)initialValue;

				PreviousVolume = DBNull.Value;
				PreviousPrice = DBNull.Value;
				return DBNull.Value;
			}

			if (PreviousVolume == DBNull.Value || PreviousPrice == DBNull.Value)
			{
				PreviousVolume = volume;
				PreviousPrice = price;
				return IndexValue;
			}

			double result;
			if ((double)price > (double)PreviousPrice)
			{
				// With an index of 0 and volume 500 on a rising price, the index becomes 500.
				result = (double)IndexValue+(double)volume;
				IndexValue = result;
			}
			else if ((double)price < (double)PreviousPrice)
			{
				result = (double)IndexValue-(double)volume;
				IndexValue = result;
			}
			else
				result = (double)IndexValue;

			PreviousPrice = price;
			PreviousVolume = volume;
			return result;
		}

		internal override void Validate()
		{
			ValidateArguments(GetType());
		}

	}
	#endregion

	#region PriceVolumeTrendFunction
	/// <summary>
	/// Adds the fractional price change times volume to the index on every valid point after the
	/// first point of a run.
	/// </summary>
	internal class PriceVolumeTrendFunction : VolumeIndexFunctionBase  
	{
		/// <summary>
		/// Evaluates the expression at the given index.
		/// </summary>
		/// <param name="index">The index.</param>
		/// <returns>the result of the evaluation.</returns>
		internal override object GetAt(int index)
		{
			object price = GetChild(0).GetAt(index);
			object volume = GetChild(1).GetAt(index);

			// A missing input restores the starting value and starts a new run.
			if (volume == DBNull.Value || price == DBNull.Value)
			{
				object initialValue = GetChild(2).GetAt(0);
				if (initialValue == DBNull.Value)
					IndexValue = 0.0;
				else
					IndexValue = (double)initialValue;

				PreviousVolume = DBNull.Value;
				PreviousPrice = DBNull.Value;
				return DBNull.Value;
			}

			if (PreviousVolume == DBNull.Value || PreviousPrice == DBNull.Value)
			{
				PreviousVolume = volume;
				PreviousPrice = price;
				return IndexValue;
			}

            // With price moving from 20 to 21 and volume 1000, the change is 0.05 and the index
            // grows by 50.
            double change = ((double)price-(double)PreviousPrice)/(double)PreviousPrice;
            double result = change*(double)volume+(double)IndexValue;

			IndexValue = result;
			PreviousPrice = price;
			PreviousVolume = volume;
			return result;
		}

		internal override void Validate()
		{
			ValidateArguments(GetType());
		}

	}
	#endregion

	#region CumulativeSlopeFunction
	/// <summary>
	/// Running sum of volume times the close's location in the high-low range. Children are close
	/// (0), high (1), low (2) and volume (3). A missing input or a zero range resets the sum to 0.
	/// </summary>
	internal class CumulativeSlopeFunction : LeadingInputNode  
	{
		/// <summary>
		/// Running total since Initialize or the last reset.
		/// </summary>
		internal double CumulativeValue;

		/// <summary>
		/// Called before the user function is evaluated. 
		/// </summary>
		internal override void Initialize() 
		{
			base.Initialize();
			CumulativeValue = 0;
		}
		/// <summary>
		/// Evaluates the expression at the given index.
		/// </summary>
		/// <param name="index">The index.</param>
		/// <returns>the result of the evaluation.</returns>
		internal override object GetAt(int index)
		{
			object closeValue = GetChild(0).GetAt(index);
			object highValue = GetChild(1).GetAt(index);
			object lowValue = GetChild(2).GetAt(index);
			object volumeValue = GetChild(3).GetAt(index);
			
			// A reset returns DBNull, and the next valid point starts accumulating again from 0.
			if (lowValue == DBNull.Value || highValue == DBNull.Value || closeValue == DBNull.Value || volumeValue == DBNull.Value)
			{
				CumulativeValue = 0;
				return DBNull.Value;
			}

			double close = (double)closeValue;
			double high = (double)highValue;
			double low = (double)lowValue;
			double volume = (double)volumeValue;

			double range = high - low;

			// A zero range would divide by zero, so it is treated like a gap.
			if (range == 0)
			{
				CumulativeValue = 0;
				return DBNull.Value;
			}

			// The factor runs from -1 with the close at the low to +1 with the close at the high.
			// With close 11, high 12, low 8 and volume 100, it is (22-20)/4 = 0.5, adding 50.
			double change = volume*((close + close - low - high)/range);

			CumulativeValue += change;
			return CumulativeValue;
		}	

		internal override void Validate()
		{
			base.Validate();

			if (Children.Count != 4)
				NFunctionException.Throw(GetType(), true);

			if (!GetChild(0).HasSeriesInput()) 
				NFunctionException.Throw(GetType(), false);

			if (!GetChild(1).HasSeriesInput()) 
				NFunctionException.Throw(GetType(), false);

			if (!GetChild(2).HasSeriesInput()) 
				NFunctionException.Throw(GetType(), false);

			if (!GetChild(3).HasSeriesInput()) 
				NFunctionException.Throw(GetType(), false);
		}

		internal override int GetLookback()
		{
			int lookback = GetChild(0).GetLookback();
			int secondLookback = GetChild(1).GetLookback();
			int thirdLookback = GetChild(2).GetLookback();
			int fourthLookback = GetChild(3).GetLookback();

			if (secondLookback < lookback)
				lookback = secondLookback;

			if (thirdLookback < lookback)
				lookback = thirdLookback;

			if (fourthLookback < lookback)
				lookback = fourthLookback;

			return lookback;
		}

	}
	#endregion

	#region RelativeStrengthIndexFunction
	/// <summary>
	/// Weights each rise or fall of the typical price by that point's volume and turns the
	/// positive-to-negative flow ratio into a 0 to 100 value. Children are high (0), low (1), close
	/// (2), volume (3) and a scalar period (4).
	/// </summary>
	internal class RelativeStrengthIndexFunction : LeadingInputNode  
	{


		/// <summary>
		/// Typical prices, one entry longer than VolumeWindow. Position i here is paired with
		/// VolumeWindow position i - 1.
		/// </summary>
		internal RollingWindow Window;
		/// <summary>
		/// Volumes for the last period points.
		/// </summary>
		internal RollingWindow VolumeWindow;
		
		public RelativeStrengthIndexFunction() 
			:
	 		base()
		{
			Window = new RollingWindow();
			VolumeWindow = new RollingWindow();
		}

		/// <summary>
		/// Called before the user function is evaluated. 
		/// </summary>
		internal override void Initialize()  
		{
			base.Initialize();

			object periodValue = GetChild(4).GetAt(0);
			// A missing period falls back to a single comparison between two typical prices.
			if (periodValue == DBNull.Value)
			{
				Window.Init(2);
				VolumeWindow.Init(1);
				return;
			}

			// The size is the truncated period + 1, with a minimum of 2, so period 14 gives
			// windows of 15 and 14.
			int size = Math.Max((int)((double)periodValue+1), 2);
			Window.Init(size);
			VolumeWindow.Init(size-1);
		}

		/// <summary>
		/// Evaluates the expression at the given index.
		/// </summary>
		/// <param name="index">The index.</param>
		/// <returns>the result of the evaluation.</returns>
		internal override object GetAt(int index)
		{
			object high = GetChild(0).GetAt(index);
			object low = GetChild(1).GetAt(index);
			object close = GetChild(2).GetAt(index);
			object volume = GetChild(3).GetAt(index);
			
			object typicalPrice = DBNull.Value;
			if (low != DBNull.Value && high != DBNull.Value && close != DBNull.Value)
				typicalPrice = ((double)close+(double)low+(double)high)/3;

			// A leading DBNull placeholder lets the longer price window fill on the same call as
			// the volume window. It also gives the first typical price no predecessor.
			if (index == 0)
				Window.Store(DBNull.Value);

			// Both windows are stored for indexes 0 through period - 1 and slid after that.
			if (index + 1 < Window.period)
			{
				Window.Store(typicalPrice);
				VolumeWindow.Store(volume);
			}
			else
			{
				Window.Slide(typicalPrice);
				VolumeWindow.Slide(volume);
			}

			// The first result comes at index period - 1, when both windows are full.
			if (index+2 < Window.period)
				return DBNull.Value;

			double positiveFlow = 0;
			double negativeFlow = 0;
			
			object previous = Window.GetAt(0), current;
			// Each step compares a typical price with its predecessor, using the volume of the
			// same point as the later price.
			for (int i = 1; i < Window.period; i++)
			{
				current = Window.GetAt(i);
				volume = VolumeWindow.GetAt(i-1);

				// A step with any missing part adds nothing, and the current value becomes the
				// next predecessor.
				if (previous == DBNull.Value || 
					current == DBNull.Value || 
					volume == DBNull.Value)
				{
					previous = current;
				}
				else
				{
					// Flow is the typical price times volume. Equal consecutive prices add to
					// neither side.
					if ((double)current > (double)previous)
						positiveFlow += (double)current * (double)volume;

					if ((double)current < (double)previous)
						negativeFlow += (double)current * (double)volume;

					previous = current;
				}
			}

			// With no negative flow the ratio is undefined. Positive flow alone returns 100, while
			// an all-flat window returns null.
			if (negativeFlow == 0)
			{
				if (positiveFlow == 0)
					return DBNull.Value;
				else
					return 100d;
			}

			double ratio = positiveFlow/negativeFlow;
			
			// With positive flow 300 and negative flow 100, the ratio is 3 and the result is 100 -
			// 100/4 = 75.
			double result = 100 - 100/(1+ratio);

			return result;
		}

		internal override void Validate()
		{
			base.Validate();

			if (Children.Count != 5)
				NFunctionException.Throw(this.GetType(), true);

			if (!GetChild(0).HasSeriesInput()) 
				NFunctionException.Throw(this.GetType(), false);

			if (!GetChild(1).HasSeriesInput()) 
				NFunctionException.Throw(this.GetType(), false);

			if (!GetChild(2).HasSeriesInput()) 
				NFunctionException.Throw(this.GetType(), false);

			if (!GetChild(3).HasSeriesInput()) 
				NFunctionException.Throw(this.GetType(), false);

			if (GetChild(4).HasSeriesInput()) 
				NFunctionException.Throw(this.GetType(), false);
		}

		/// <summary>
		/// Uses the smallest lookback of the four series. The scalar period child is ignored.
		/// </summary>
		internal override int GetLookback()
		{
			int lookback = GetChild(0).GetLookback();
			int secondLookback = GetChild(1).GetLookback();
			int thirdLookback = GetChild(2).GetLookback();
			int fourthLookback = GetChild(3).GetLookback();

			if (secondLookback < lookback)
				lookback = secondLookback;

			if (thirdLookback < lookback)
				lookback = thirdLookback;

			if (fourthLookback < lookback)
				lookback = fourthLookback;

			return lookback;
		}

		
	}
	#endregion

}

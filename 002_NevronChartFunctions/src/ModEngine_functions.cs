using System;
using System.Collections;
using Nevron.Chart;
using Nevron.Chart.Functions;

namespace Nevron.Chart.Functions
{

	/// <summary>
	/// Exponential smoothing primitive.
	/// </summary>
	internal class ExponentialSmoothingFunction : LeadingInputNode
	{
		#region Private

		// Previous value
		object previousValue;
		// Smoothing constant
		double smoothingFactor;

		#endregion

		#region Lifetime

		/// <summary>
		/// Default constructor.
		/// </summary>
		public ExponentialSmoothingFunction()
		{
		}

		#endregion

		#region Methods for Evaluating

		/// <summary>
		/// Reset the previous value and read the smoothing constant.
		/// </summary>
		internal override void Initialize()
		{
			base.Initialize();
			this.previousValue = DBNull.Value;
			// The constant is read once per evaluation from index 0. Validate guarantees that this
			// child is not a series.
			object constant = GetChild(1).GetAt(0);

			// Get the constant value.
			if (constant == DBNull.Value)
			{
				// A missing constant gives a factor of 0.
				this.smoothingFactor = 0;
				return;
			}

			this.smoothingFactor = (double)constant;

			// The factor is clamped to [0, 1]. A value of 0 repeats the previous average and a value
			// of 1 returns the current input.
			if (this.smoothingFactor < 0)
				this.smoothingFactor = 0;
			if (this.smoothingFactor > 1)
				this.smoothingFactor = 1;
		}
		/// <summary>
		/// Calculate value at index.
		/// </summary>
		/// <param name="index">Index.</param>
		/// <returns></returns>
		internal override object GetAt(int index)
		{
			// The last value.
			object includeCurrentPeriodSeries = this.previousValue;

			// Get the new value.
			object value = this.GetChild(0).GetAt(index);
			// The raw input is stored before the missing check, so a missing point also clears the
			// history. The next valid point is then returned unchanged.
			this.previousValue = value;

			if (value == DBNull.Value)
			{
				return DBNull.Value;
			}

			if (includeCurrentPeriodSeries == DBNull.Value)
			{
				// The first valid point after a start or a gap has nothing to blend with, so it
				// passes through as is.
				return value;
			}

			// The current input is blended with the previous average, which is kept for the next point.
			// For example, with a factor of 0.3, a previous average of 10 and a current value of 20,
			// the result is 0.3·20 + 0.7·10 = 13.
			return this.previousValue = this.smoothingFactor * (double)value + (1 - this.smoothingFactor) * (double)includeCurrentPeriodSeries;
		}
		/// <summary>
		/// Check the arguments for errors.
		/// </summary>
        internal override void Validate()
		{
			// Check the argument list.

			base.Validate();
			
			// There are exactly two arguments: a series and a constant smoothing factor.
			if (this.Children.Count != 2)
				NFunctionException.Throw(GetType(), true);

			if (!GetChild(0).HasSeriesInput())
				NFunctionException.Throw(GetType(), false);
			if (GetChild(1).HasSeriesInput())
				NFunctionException.Throw(GetType(), false);
		}

		#endregion
	}

	/// <summary>
	/// Cumulative sum primitive.
	/// </summary>
	internal class RunningSumFunction : LeadingInputNode
	{
		#region Private

		// The current val
		double runningTotal;

		#endregion

		#region Lifetime

		/// <summary>
		/// Default constructor.
		/// </summary>
		public RunningSumFunction()
		{
		}

		#endregion

		#region Methods for Evaluating

		/// <summary>
		/// Reset the running total.
		/// </summary>
		internal override void Initialize()
		{
			base.Initialize();
			// The total is reset on every Initialize so that repeated evaluations start from 0.
			this.runningTotal = 0;
		}
		/// <summary>
		/// Calculate value at index.
		/// </summary>
		/// <param name="index">Index.</param>
		/// <returns></returns>
		internal override object GetAt(int index)
		{
			object tempTime = this.GetChild(0).GetAt(index);

			if (tempTime == DBNull.Value)
			{
				return DBNull.Value;
			}
			// Missing points return missing and are left out of the total. The next valid point
			// continues from the last total. For example, 1, missing, 2 gives 1, missing, 3.
			this.runningTotal += (double)tempTime;

			return this.runningTotal;
		}
		/// <summary>
		/// Check the arguments for errors.
		/// </summary>
        internal override void Validate()
		{
			// Check the argument list.

			base.Validate();
			
			if (this.Children.Count != 1)
				NFunctionException.Throw(GetType(), true);

			if (!GetChild(0).HasSeriesInput())
				NFunctionException.Throw(GetType(), false);
		}

		#endregion
	}

	/// <summary>
	/// Mean primitive.
	/// </summary>
	internal class AverageFunction : WindowedFunctionBase
	{
		#region Private
		#endregion

		#region Lifetime

		/// <summary>
		/// Default constructor.
		/// </summary>
		public AverageFunction()
		{
		}

		#endregion

		#region Methods for Evaluating
		/// <summary>
		/// Calculate the value.
		/// </summary>
		internal override void Initialize()
		{
			base.Initialize();

			int valCount = 0;
			double valsToSum = 0;
			// Calculate the constant value.
			if (this.Children.Count == 1)
			{
				// With a single argument, the whole input is reduced once to a constant. GetAt
				// then returns this value for every index.
				int count = this.GetChild(0).GetLookback();
				for (int tempCount = 0; tempCount < count; tempCount++)
				{
					object value = GetChild(0).GetAt(tempCount);
					if (value != DBNull.Value)
					{
						valsToSum += (double)value;
						valCount++;
					}
				}
				if (valCount == 0)
				{
					CachedResult = DBNull.Value;
					return;
				}

				CachedResult = valsToSum / valCount;

			}
		}
		/// <summary>
		/// Calculate value at index.
		/// </summary>
		/// <param name="index">Index.</param>
		/// <returns></returns>
		internal override object GetAt(int index)
		{
			double valsToSum = 0;
			int valCount = 0;

			// Constant function.
			if (this.Children.Count == 1)
			{
				return this.CachedResult;
			}

			// Get the periods value.
			object value = this.GetChild(1).GetAt(0);

			if (value == DBNull.Value)
			{
				// A missing period falls back to the cached result. With two children nothing is
				// cached in Initialize, so this returns whatever CachedResult holds.
				return this.CachedResult;
			}


			// Get the periods

			int period = Math.Max((Int32)(double)value, 1);
			// Output index i covers the input block [i·period, i·period + period). For example,
			// with period 3, index 2 reads inputs 6, 7 and 8. Windows do not overlap.
			index *= period;

			// Calculate the mean;

			for (int tempCount = 0; tempCount < period; tempCount++)
			{
				value = GetChild(0).GetAt(index);
				if (value != DBNull.Value)
				{
					valsToSum += (double)value;
					valCount++;
				}
				index++;
			}
			// Missing points are skipped inside a window. Only a window with no valid point at all
			// gives a missing value.
			if (valCount == 0)
			{
				return DBNull.Value;
			}
			return valsToSum / valCount;
		}
		/// <summary>
		/// Check the arguments for errors.
		/// </summary>
        internal override void Validate()
		{
			// Check the argument list.
			ValidateArguments(GetType());
		}
		#endregion
	}

	/// <summary>
	/// Median primitive.
	/// </summary>
	internal class MedianFunction : WindowedFunctionBase
	{
		#region Private
		#endregion

		#region Lifetime

		/// <summary>
		/// Default constructor.
		/// </summary>
		public MedianFunction()
		{
		}

		#endregion

		#region Methods for Evaluating
		/// <summary>
		/// Calculate the value.
		/// </summary>
		internal override void Initialize()
		{
			base.Initialize();

			int valCount = 0;

			// Calculate the constant value.
			if (this.Children.Count == 1)
			{
				System.Collections.ArrayList tempArray = new System.Collections.ArrayList();

				int count = this.GetChild(0).GetLookback();
				for (Int32 tempCount = 0; tempCount < count; tempCount++)
				{
					object value = GetChild(0).GetAt(tempCount);
					if (value != DBNull.Value)
					{
						tempArray.Add((double)value);
						valCount++;
					}
				}
				if (valCount == 0)
				{
					CachedResult = DBNull.Value;
					return;
				}

				// ArrayList.Sort orders the boxed doubles ascending using their default comparer.
				tempArray.Sort();
				// With an odd count the middle element is the median. With an even count the two
				// central elements are averaged. For example, a count of 4 averages sorted items 1
				// and 2.
				if ((valCount % 2) == 1)
				{
					CachedResult = tempArray[valCount / 2];
				}
				else
				{
					CachedResult = ((double)tempArray[(valCount - 1) / 2] + (double)tempArray[(valCount - 1) / 2 + 1]) / 2;
				}
			}
		}
		/// <summary>
		/// Calculate value at index.
		/// </summary>
		/// <param name="index">Index.</param>
		/// <returns></returns>
		internal override object GetAt(int index)
		{
			int period;
			int valCount = 0;
			if (this.Children.Count == 1)
			{
				return this.CachedResult;
			}

			// Get the periods value.
			object value = GetChild(1).GetAt(0);

			if (value == DBNull.Value)
			{
				return this.CachedResult;
			}

			period = Math.Max((Int32)(double)value, 1);
			index *= period;

			System.Collections.ArrayList tempArray = new System.Collections.ArrayList();
			for (int tempCount = 0; tempCount < period; tempCount++)
			{
				value = GetChild(0).GetAt(index);
				if (value != DBNull.Value)
				{
					tempArray.Add((double)value);
					valCount++;
				}
				index++;
			}
			if (valCount == 0)
			{
				return DBNull.Value;
			}

			tempArray.Sort();
			// This is the same odd/even median rule as in Initialize, applied to one window.
			if ((valCount % 2) == 1)
			{
				return tempArray[valCount / 2];
			}
			else
			{
				return ((double)tempArray[(valCount - 1) / 2] + (double)tempArray[(valCount - 1) / 2 + 1]) / 2;
			}

		}
		/// <summary>
		/// Check the arguments for errors.
		/// </summary>
        internal override void Validate()
		{
			// Check the argument list.
			ValidateArguments(GetType());
		}
		#endregion
	}
	
	/// <summary>
	/// Min primitive.
	/// </summary>
	internal class WindowMinFunction : WindowedFunctionBase
	{
		#region Private
		#endregion

		#region Lifetime

		/// <summary>
		/// Default constructor.
		/// </summary>
		public WindowMinFunction()
		{
		}

		#endregion

		#region Methods for Evaluating
		/// <summary>
		/// Calculate the value.
		/// </summary>
		internal override void Initialize()
		{
			base.Initialize();
			object value;
			// The minimum starts at double.MaxValue. A window with no valid point is caught by the
			// count check, so this seed is never returned.
			double tempMin = double.MaxValue;
			int count;

			int valCount = 0;

			// Calculate the constant value.
			if (this.Children.Count == 1)
			{
				count = this.GetChild(0).GetLookback();
				for (int tempCount = 0; tempCount < count; tempCount++)
				{
					value = GetChild(0).GetAt(tempCount);
					if (value != DBNull.Value)
					{
						if ((double)value < tempMin)
						{
							tempMin = (double)value;
						}
						valCount++;
					}
				}
				if (valCount == 0)
				{
					CachedResult = DBNull.Value;
					return;
				}

				CachedResult = tempMin;

			}
		}
		/// <summary>
		/// Calculate value at index.
		/// </summary>
		/// <param name="index">Index.</param>
		/// <returns></returns>
		internal override object GetAt(int index)
		{
			object value;
			double tempMin = double.MaxValue;
			int period;
			int valCount = 0;

			// Constant function.
			if (this.Children.Count == 1)
			{
				return this.CachedResult;
			}

			// Get the periods value.
			value = this.GetChild(1).GetAt(0);

			if (value == DBNull.Value)
			{
				return this.CachedResult;
			}


			// Get the periods

			period = Math.Max((Int32)(double)value, 1);
			index *= period;

			// Find the minimum;
			for (int tempCount = 0; tempCount < period; tempCount++)
			{
				value = GetChild(0).GetAt(index);
				if (value != DBNull.Value)
				{
					if ((double)value < tempMin)
					{
						tempMin = (double)value;
					}
					valCount++;
				}

				index++;
			}

			if (valCount == 0)
			{
				return DBNull.Value;
			}
			return tempMin;
		}
		/// <summary>
		/// Check the arguments for errors.
		/// </summary>
        internal override void Validate()
		{
			// Check the argument list.
			ValidateArguments(GetType());
		}
		#endregion
	}
	
	/// <summary>
	/// Max primitive.
	/// </summary>
	internal class WindowMaxFunction : WindowedFunctionBase
	{
		#region Private
		#endregion

		#region Lifetime

		/// <summary>
		/// Default constructor.
		/// </summary>
		public WindowMaxFunction()
		{
		}

		#endregion

		#region Methods for Evaluating
		/// <summary>
		/// Calculate the value.
		/// </summary>
		internal override void Initialize()
		{
			base.Initialize();
			object value;
			// The maximum starts at double.MinValue, the most negative double, so any real value
			// replaces it.
			double tempMax = double.MinValue;
			int count;

			int valCount = 0;

			// Calculate the constant value.
			if (this.Children.Count == 1)
			{
				count = this.GetChild(0).GetLookback();
				for (int tempCount = 0; tempCount < count; tempCount++)
				{
					value = GetChild(0).GetAt(tempCount);
					if (value != DBNull.Value)
					{
						if ((double)value > tempMax)
						{
							tempMax = (double)value;
						}
						valCount++;
					}
				}
				if (valCount == 0)
				{
					CachedResult = DBNull.Value;
					return;
				}

				CachedResult = tempMax;

			}
		}
		/// <summary>
		/// Calculate value at index.
		/// </summary>
		/// <param name="index">Index.</param>
		/// <returns></returns>
		internal override object GetAt(int index)
		{
			object value;
			double tempMax = double.MinValue;
			int period;
			int valCount = 0;

			// Constant function.
			if (this.Children.Count == 1)
			{
				return this.CachedResult;
			}

			// Get the periods value.
			value = this.GetChild(1).GetAt(0);

			if (value == DBNull.Value)
			{
				return this.CachedResult;
			}


			// Get the periods

			period = Math.Max((Int32)(double)value, 1);
			index *= period;

			// Find the maximum;
			for (int tempCount = 0; tempCount < period; tempCount++)
			{
				value = GetChild(0).GetAt(index);
				if (value != DBNull.Value)
				{
					if ((double)value > tempMax)
					{
						tempMax = (double)value;
					}
					valCount++;
				}

				index++;
			}
			
			if (valCount == 0)
			{
				return DBNull.Value;
			}
			return tempMax;
		}
		/// <summary>
		/// Check the arguments for errors.
		/// </summary>
        internal override void Validate()
		{
			// Check the argument list.
			ValidateArguments(GetType());
		}
		#endregion
	}
	
	/// <summary>
	/// Sum primitive.
	/// </summary>
	internal class WindowSumFunction : WindowedFunctionBase
	{
		#region Private
		#endregion

		#region Lifetime

		/// <summary>
		/// Default constructor.
		/// </summary>
		public WindowSumFunction()
		{
		}

		#endregion

		#region Methods for Evaluating
		/// <summary>
		/// Calculate the value.
		/// </summary>
		internal override void Initialize()
		{
			base.Initialize();
			object value;
			double sumValue = 0;
			int count;

			int valCount = 0;

			// Calculate the constant value.
			if (this.Children.Count == 1)
			{
				count = this.GetChild(0).GetLookback();
				for (int tempCount = 0; tempCount < count; tempCount++)
				{
					value = GetChild(0).GetAt(tempCount);
					if (value != DBNull.Value)
					{
						sumValue += (double)value;
						valCount++;
					}
				}
				if (valCount == 0)
				{
					CachedResult = DBNull.Value;
					return;
				}

				CachedResult = sumValue;

			}
		}
		/// <summary>
		/// Calculate value at index.
		/// </summary>
		/// <param name="index">Index.</param>
		/// <returns></returns>
		internal override object GetAt(int index)
		{
			object value;
			double sumValue = 0;
			int period;
			int valCount = 0;

			// Constant function.
			if (this.Children.Count == 1)
			{
				return this.CachedResult;
			}

			// Get the periods value.
			value = this.GetChild(1).GetAt(0);

			if (value == DBNull.Value)
			{
				return this.CachedResult;
			}


			// Get the periods

			period = Math.Max((Int32)(double)value, 1);
			index *= period;

			// Sum the values;
			for (int tempCount = 0; tempCount < period; tempCount++)
			{
				value = GetChild(0).GetAt(index);
				if (value != DBNull.Value)
				{
					sumValue += (double)value;
					valCount++;
				}

				index++;
			}
			
			if (valCount == 0)
			{
				return DBNull.Value;
			}
			return sumValue;
		}
		/// <summary>
		/// Check the arguments for errors.
		/// </summary>
        internal override void Validate()
		{
			// Check the argument list.
			ValidateArguments(GetType());
		}
		#endregion
	}

	/// <summary>
	/// Pearson's correlation primitive.
	/// </summary>
	internal class CorrelationFunction : PairedWindowedFunctionBase
	{
		#region Private
		#endregion

		#region Lifetime

		/// <summary>
		/// Default constructor.
		/// </summary>
		public CorrelationFunction()
		{
		}

		#endregion

		#region Methods for Evaluating
		/// <summary>
		/// Calculate the value.
		/// </summary>
		internal override void Initialize()
		{
			base.Initialize();

			// Calculate the constant value.
			if (this.Children.Count == 2)
			{
				int valCount = 0;
				System.Collections.ArrayList yList = new System.Collections.ArrayList();
				System.Collections.ArrayList xList = new System.Collections.ArrayList();

				// GetLookback here is the shorter of the two inputs, so both children are read
				// within range.
				for (int tempCount = 0; tempCount < GetLookback(); tempCount++)
				{
					object yValue = GetChild(0).GetAt(tempCount);
					object xValue = GetChild(1).GetAt(tempCount);

					// A pair is used only when both points are present, so the two lists stay
					// aligned by position.
					if (yValue != DBNull.Value && xValue != DBNull.Value)
					{
						yList.Add((double)yValue);
						xList.Add((double)xValue);

						valCount++;
					}
				}
				if (valCount == 0)
				{
					CachedResult = DBNull.Value;
					return;
				}

				CachedResult = ComputeCorrelation(yList, xList, valCount);

			}
		}
		/// <summary>
		/// Calculate value at index.
		/// </summary>
		/// <param name="index">Index.</param>
		/// <returns></returns>
		internal override object GetAt(int index)
		{
			int valCount = 0;

			if (this.Children.Count == 2)
			{
				return this.CachedResult;
			}

			// Get the periods value.
			object value = this.GetChild(2).GetAt(0);

			if (value == DBNull.Value)
			{
				return this.CachedResult;
			}


			// Get the periods

			int period = Math.Max((Int32)(double)value, 1);
			index *= period;

			// Collect the value pairs;
			System.Collections.ArrayList xValues = new System.Collections.ArrayList();
			System.Collections.ArrayList yValues = new System.Collections.ArrayList();

			for (int tempCount = 0; tempCount < period; tempCount++)
			{
				value = GetChild(0).GetAt(index);
				object yValue = GetChild(1).GetAt(index);
				// Points where either series is missing are dropped together, which keeps the
				// pairs matched.
				if (value != DBNull.Value && yValue != DBNull.Value)
				{
					xValues.Add((double)value);
					yValues.Add((double)yValue);
					valCount++;
				}
				index++;
			}

			if (valCount == 0)
			{
				return DBNull.Value;
			}

			return ComputeCorrelation(xValues, yValues, valCount);
		}
		/// <summary>
		/// Check the arguments for errors.
		/// </summary>
        internal override void Validate()
		{
			ValidateArguments(GetType());
		}
		#region Private functions

		internal double ComputeCorrelation(System.Collections.ArrayList yList, System.Collections.ArrayList xList, int valCount)
		{

			// The first list's mean is paired with the first list's values below. The local names
			// do not match the parameter names, but each mean is used with its own list.
			double xMean = this.ComputeSum(yList) / valCount;

			double yMean = this.ComputeSum(xList) / valCount;

			// Population covariance over n, matching the variances below, which are also divided
			// by n.
			double yMeanSquare = this.ComputeCovariance2(yList, xList, xMean, yMean, valCount);

			double xVariance = 0;
			// Variance
			foreach (double xValue in yList)
			{
				xVariance += (xValue - xMean) * (xValue - xMean);
			}

			xVariance /= valCount;

			double yVariance = 0;
			// Variance
			foreach (double yValue in xList)
			{
				yVariance += (yValue - yMean) * (yValue - yMean);
			}

			yVariance /= valCount;

			// If either list is constant, the denominator is 0. The result is then reported as 0
			// correlation, not as a missing value.
			double denominator = Math.Sqrt(xVariance * yVariance);
			if (denominator == 0)
			{
				return 0;
			}

			// The result lies in [-1, 1] up to rounding.
			return yMeanSquare / denominator;
		}

		#endregion

		#endregion
	}

	/// <summary>
	/// Covariance primitive.
	/// </summary>
	internal class CovarianceFunction : PairedWindowedFunctionBase
	{
		#region Private
		#endregion

		#region Lifetime

		/// <summary>
		/// Default constructor.
		/// </summary>
		public CovarianceFunction()
		{
		}

		#endregion

		#region Public

		#endregion

		#region Methods for Evaluating
		/// <summary>
		/// Calculate the covariance.
		/// </summary>
		internal override void Initialize()
		{
			base.Initialize();

			// Calculate the constant value.
			if (this.Children.Count == 2)
			{
				int valCount = 0;
				System.Collections.ArrayList xList = new System.Collections.ArrayList();
				System.Collections.ArrayList yList = new System.Collections.ArrayList();

				for (int tempCount = 0; tempCount < GetLookback(); tempCount++)
				{
					object xValue = GetChild(0).GetAt(tempCount);
					object yValue = GetChild(1).GetAt(tempCount);

					if (xValue != DBNull.Value && yValue != DBNull.Value)
					{
						xList.Add((double)xValue);
						yList.Add((double)yValue);

						valCount++;
					}
				}
				if (valCount == 0)
				{
					CachedResult = DBNull.Value;
					return;
				}

				double xMean = this.ComputeSum(xList) / valCount;

				double yMean = this.ComputeSum(yList) / valCount;

				CachedResult = ComputeCovariance2(xList, yList, xMean, yMean, valCount);
			}
		}
		/// <summary>
		/// Calculate value at index.
		/// </summary>
		/// <param name="index">Index.</param>
		/// <returns></returns>
		internal override object GetAt(int index)
		{
			int valCount = 0;

			if (this.Children.Count == 2)
			{
				return this.CachedResult;
			}

			// Get the periods value.
			object value = this.GetChild(2).GetAt(0);

			if (value == DBNull.Value)
			{
				return this.CachedResult;
			}


			// Get the periods

			int period = Math.Max((Int32)(double)value, 1);
			index *= period;

			// Collect the value pairs;
			System.Collections.ArrayList xValues = new System.Collections.ArrayList();
			System.Collections.ArrayList yValues = new System.Collections.ArrayList();

			for (int tempCount = 0; tempCount < period; tempCount++)
			{
				value = GetChild(0).GetAt(index);
				object yValue = GetChild(1).GetAt(index);
				// Points where either series is missing are dropped together, which keeps the
				// pairs matched.
				if (value != DBNull.Value && yValue != DBNull.Value)
				{
					xValues.Add((double)value);
					yValues.Add((double)yValue);
					valCount++;
				}
				index++;
			}

			if (valCount == 0)
			{
				return DBNull.Value;
			}

			// The means are taken over the valid pairs only, not over the full window length.
			double xMean = this.ComputeSum(xValues) / valCount;
			double yMean = this.ComputeSum(yValues) / valCount;

			return ComputeCovariance2(xValues, yValues, xMean, yMean, valCount);
		}
		/// <summary>
		/// Check the arguments for errors.
		/// </summary>
        internal override void Validate()
		{
			// Check the argument list.
			ValidateArguments(GetType());
		}
		#endregion
	}

	#region Statistical
	/// <summary>
	/// Used for primitives that calculate various statistics
	/// </summary>
	internal class PairedWindowedFunctionBase:WindowedFunctionBase
	{
		#region Private
		#endregion

		#region Lifetime

		/// <summary>
		/// Default constructor.
		/// </summary>
		public PairedWindowedFunctionBase()
		{
		}

		#endregion

		#region Methods for Evaluating
		/// <summary>
		/// Calculate the covariance.
		/// </summary>
		/// <returns></returns>
		internal double ComputeCovariance2(System.Collections.ArrayList xList, System.Collections.ArrayList yList, double xMeanIn, double yMeanIn, int valCount)
		{
			// The lists must hold at least valCount doubles each, aligned pair by pair.
			double settingBaseline = 0;
			
			// Calculate the value at the index.
			for (int tempCount = 0; tempCount < valCount; tempCount++)
			{
				settingBaseline +=
					((double)xList[tempCount] - xMeanIn) *
					((double)yList[tempCount] - yMeanIn);
			}

			// This divides by n, which gives the population covariance, not the sample covariance.
			// For example, the pairs (1,2) and (3,6) have means 2 and 4, and the result is (-1·-2
			// + 1·2)/2 = 2.
			return settingBaseline / valCount;
		}

		/// <summary>
		/// Calculates sum values of an array list
		/// </summary>
		/// <param name="values">An array list containing the values.</param>
		internal double ComputeSum(System.Collections.ArrayList values)
		{
			double totalSum = 0;
			foreach (double value in values)
			{
				totalSum += value;
			}
			return totalSum;
		}

		/// <summary>
		/// Calculate the number of data points.
		/// </summary>
		internal override int GetLookback()
		{
			if (this.Children.Count == 2)
			{
				// Paired inputs are limited by the shorter of the two series.
				return Math.Min(GetChild(0).GetLookback(), GetChild(1).GetLookback());
			}
			else if (this.Children.Count == 3)
			{
				// The shorter input length.
				Int32 divisorVar = Math.Min(GetChild(0).GetLookback(), GetChild(1).GetLookback());

				// Get the period value.
				object value = this.GetChild(2).GetAt(0);

				if (value == DBNull.Value)
				{
					return divisorVar;
				}
				Int32 dataxis = Math.Max((Int32)(double)value, 1);
				// This is the shorter input length divided by the truncated period, as in the
				// single-series base.
				return divisorVar / dataxis;
			}
			// -1 is returned for any other child count, which ValidateArguments rejects.
			return -1;
		}
		/// <summary>
		/// Both forms produce a series; the windowed form has three children here, not two.
		/// </summary>
		internal override bool HasSeriesInput()
		{
			return this.Children.Count == 2 || this.Children.Count == 3;
		}
		/// <summary>
		/// Check the arguments for errors.
		/// </summary>
		internal void ValidateArguments(System.Type type)
		{
			
			base.Validate();

			// Two children are two series for the constant form. Three children add a non-series
			// period in child 2.
			if (this.Children.Count == 2)
			{
				if (!GetChild(0).HasSeriesInput())
					NFunctionException.Throw(type, false);
				if (!GetChild(1).HasSeriesInput())
					NFunctionException.Throw(type, false);
			}
			else if (this.Children.Count == 3)
			{
				if (!GetChild(0).HasSeriesInput())
					NFunctionException.Throw(type, false);
				if (!GetChild(1).HasSeriesInput())
					NFunctionException.Throw(type, false);
				if (GetChild(2).HasSeriesInput())
					NFunctionException.Throw(type, false);
			}
			else
			{
				NFunctionException.Throw(type, true);
			}
		}
		internal override NDataSeries GetSeries(int dataCount)
		{
			// The base would read child 1 as the period, so the x values come from the first series.
			if (this.Children.Count < 3)
			{
				return GetChild(0).GetSeries(dataCount);
			}

			// Get the n value.
			object value = GetChild(2).GetAt(0);

			if (value == DBNull.Value)
			{
				return GetChild(0).GetSeries(dataCount);
			}

			// This uses the same window-centre placement as WindowedFunctionBase, reading the
			// period from child 2.
			double timerNVal = Math.Max(Math.Floor((double)value), 1);

			double indexX = (timerNVal - 1) / 2;

			NDataSeries tempArray = new NDataSeries(DataSeriesType.Double, "");
			for (int tempCount = 0; tempCount < dataCount; tempCount++)
			{
				double valIn = indexX + tempCount * timerNVal;
				tempArray.Add(valIn);
			}

			return tempArray;
		}

		#endregion
	}


	/// <summary>
	/// Used for primitives that calculate sums and means
	/// </summary>
	internal class WindowedFunctionBase:CompositeNode
	{
		#region Private
		// Fixed constant value.
		internal object CachedResult;
		#endregion

		#region Lifetime

		/// <summary>
		/// Default constructor.
		/// </summary>
		public WindowedFunctionBase()
		{
		}

		#endregion

		#region Methods for Evaluating

		/// <summary>
		/// Check the arguments for errors.
		/// </summary>
		internal void ValidateArguments(System.Type type)
		{
			// One argument is the constant form and needs a series. Two arguments add a non-series
			// period. Any other count throws.
			base.Validate();

			if (this.Children.Count == 1)
			{
				if (!GetChild(0).HasSeriesInput())
					NFunctionException.Throw(type, false);
			}
			else if (this.Children.Count == 2)
			{
				if (!GetChild(0).HasSeriesInput())
					NFunctionException.Throw(type, false);
				if (GetChild(1).HasSeriesInput())
					NFunctionException.Throw(type, false);
			}
			else
			{
				NFunctionException.Throw(type, true);
			}
		}
		
		/// <summary>
		/// Calculate the number of data points.
		/// </summary>
		internal override int GetLookback()
		{
			if (this.Children.Count == 2)
			{
				// The input length.
				Int32 divisorVar = GetChild(0).GetLookback();

				// Get the period value.
				object value = this.GetChild(1).GetAt(0);

				if (value == DBNull.Value)
				{
					return divisorVar;
				}
				Int32 dataxis = Math.Max((Int32)(double)value, 1);
				// The number of output points is the input length divided by the period,
				// truncated. For example, 10 inputs with period 3 give 3 windows, and the tenth
				// input is never read.
				return divisorVar / dataxis;
			}
			// -1 is returned for the single-argument constant form.
			return -1;
		}
		/// <summary>
		/// Check whether the function produces a series.
		/// </summary>
		internal override bool HasSeriesInput()
		{
            // Only the windowed form with two children produces a series. The constant form
            // reports no series input.
            if (this.Children.Count == 2)
			{
				return true;
			}
            return false;
        }


		internal override NDataSeries GetSeries(int dataCount)
		{
			if (this.Children.Count < 2)
			{
				return base.GetSeries(dataCount);
			}

			// Get the n value.
			object value = this.GetChild(1).GetAt(0);

			if (value == DBNull.Value)
			{
				return base.GetSeries(dataCount);
			}

			// Each output point is placed at the centre of its window on the x axis. For example,
			// period 4 gives x values of 1.5, 5.5, 9.5 and so on.
			double timerNVal = Math.Max(Math.Floor((double)value), 1);

			double indexX = (timerNVal - 1) / 2;

			NDataSeries tempArray = new NDataSeries(DataSeriesType.Double, "");
			for (int tempCount = 0; tempCount < dataCount; tempCount++)
			{
				double valIn = indexX + tempCount * timerNVal;
				tempArray.Add(valIn);
			}

			return tempArray;
		}

		#endregion
	}
	#endregion

	#region Gamma functions

	/// <summary>
	/// Various gamma functions.
	/// </summary>
	internal class GammaFunctionBase:CompositeNode
	{
		#region Private
		#endregion

		#region Lifetime

		/// <summary>
		/// Default constructor.
		/// </summary>
		public GammaFunctionBase()
		{
		}

		#endregion

		#region Methods for Computing

		/// <summary>
		/// Compute gamma function.
		/// </summary>
		internal double ComputeGamma(double z)
		{
			// Whole-number z is computed exactly as (z - 1)!. For example, z = 5 multiplies 2·3·4
			// to give 24. The loop starts at 2 because multiplying by 1 changes nothing.
			if (z == (int)z)
			{
				int zTemp = (int)z;

				int valInner = zTemp - 1;

				// z = 1 gives 0! = 1. Callers reject z <= 0 before this point, so the loop never
				// sees a non-positive integer.
				if (valInner == 0)
				{
					return 1;
				}

				double t = 1;

				for (int tempCount = 2; tempCount < zTemp; tempCount++)
				{
					t *= tempCount;
				}

				return t;
			}

			// Non-integer z goes through exp(ln Γ), which keeps large intermediate values from
			// overflowing.
			return Math.Exp(this.ComputeLogGamma(z));
		}

		/// <summary>
		/// Compute log gamma function.
		/// </summary>
		/// <param name="z"></param>
		/// <returns></returns>
		internal double ComputeLogGamma(double z)
		{
			// Log gamma is defined here only for positive z. Zero and negative input give NaN
			// instead of throwing.
			if (z <= 0)
			{
				return double.NaN; 
			}
			double[] cof = new double[6];
			cof[0] = 76.18009172947146;
			cof[1] = -86.50532032941678;
			cof[2] = 24.01409824083091;
			cof[3] = -1.231739572450155;
			cof[4] = 0.001208650973866179;
			cof[5] = -0.000005395239384953;


			double i = z;
			double j = z;
			// This is a six-term series approximation of ln Γ(z) for z > 0. "temp" starts as z +
			// 5.5 and becomes (z + 5.5) - (z + 0.5)·ln(z + 5.5).
			double temp = j + 5.5;
			temp -= (j + 0.5) * Math.Log(temp);
			
			double ser = 1.000000000190015;

			for (int tempCount = 0; tempCount < 6; tempCount++)
			{
				// The pre-increment shifts the argument before each term, so the six coefficients
				// divide by z+1 through z+6 in turn.
				ser += cof[tempCount] / (i = (double)(++i));
			}

			double res = -temp + Math.Log(2.5066282746310007 * ser / j);

			return res;
		}
		#endregion
	}

	/// <summary>
	/// Beta primitive.
	/// </summary>
	internal class BetaFunction:GammaFunctionBase
	{
		#region Private
		#endregion

		#region Lifetime

		/// <summary>
		/// Default constructor.
		/// </summary>
		public BetaFunction()
		{
		}

		#endregion

		#region Methods for Evaluating
		/// <summary>
		/// Calculate values at index.
		/// </summary>
		/// <param name="index">Index.</param>
		/// <returns></returns>
		internal override object GetAt(int index)
		{
			// Get values.

			object priorStatisticDataXis = this.GetChild(0).GetAt(index);
			object observationInterPrior = this.GetChild(1).GetAt(index);
			

			// Check for errors.
			if (priorStatisticDataXis == DBNull.Value)
			{
				return DBNull.Value;
			}
			double xVal = (double)priorStatisticDataXis;
			// Non-positive arguments give a missing value, so ComputeGamma never receives them.
			if (xVal <= 0)
			{
				return DBNull.Value;
			}

			if (observationInterPrior == DBNull.Value)
			{
				return DBNull.Value;
			}
			double yVal = (double)observationInterPrior;
			if (yVal <= 0)
			{
				return DBNull.Value;
			}


			// B(x, y) = Γ(x)Γ(y)/Γ(x + y). For example, x = 2 and y = 3 give 1·2/24 ≈ 0.0833.
			return ComputeGamma(xVal) * ComputeGamma(yVal) / ComputeGamma(xVal + yVal);
		}
		/// <summary>
		/// Check the arguments for errors.
		/// </summary>
        internal override void Validate()
		{
			// Check the argument list.

			base.Validate();
			
			if (this.Children.Count != 2)
				NFunctionException.Throw(GetType(), true);

			if (this.GetChild(0).HasSeriesInput())
				NFunctionException.Throw(GetType(), false);

			if (this.GetChild(1).HasSeriesInput())
				NFunctionException.Throw(GetType(), false);
		}

		#endregion
	}

	/// <summary>
	/// Gamma primitive.
	/// </summary>
	internal class GammaFunction:GammaFunctionBase
	{
		#region Private
		#endregion

		#region Lifetime

		/// <summary>
		/// Default constructor.
		/// </summary>
		public GammaFunction()
		{
		}
		#endregion

		#region Methods for Evaluating
		/// <summary>
		/// Calculate values at index.
		/// </summary>
		/// <param name="index">Index.</param>
		/// <returns></returns>
		internal override object GetAt(int index)
		{
			// Get values.

			object percentile = this.GetChild(0).GetAt(index);
			

			// Check for errors.
			if (percentile == DBNull.Value)
			{
				return DBNull.Value;
			}
			double xVal = (double)percentile;

			if (xVal <= 0)
			{
				return DBNull.Value;
			}


			return ComputeGamma(xVal);
		}
		/// <summary>
		/// Check the arguments for errors.
		/// </summary>
        internal override void Validate()
		{
			// Check the argument list.

			base.Validate();
			
			if (this.Children.Count != 1)
				NFunctionException.Throw(GetType(), true);
	
			if (this.GetChild(0).HasSeriesInput())
				NFunctionException.Throw(GetType(), false);
		}

		#endregion
	}

	#endregion


	/// <summary>
	/// The sum function.
	/// </summary>
	internal class SumFunction:CompositeNode
	{
		#region Private
		#endregion

		#region Lifetime

		/// <summary>
		/// Default constructor.
		/// </summary>
		public SumFunction()
		{
		}

		#endregion

		#region Methods for Evaluating
		/// <summary>
		/// Add the given functions.
		/// </summary>
		/// <param name="index">Index.</param>
		/// <returns></returns>
		internal override object GetAt(int index)
		{
			// Get the values.
			object tempValue;
			double item = 0;

			bool arrayValues = true;

			foreach(FunctionNode f in this.Children)
			{
				tempValue = f.GetAt(index);
				// Note if the value is missing.
				if (tempValue == DBNull.Value)
				{
					// Every child is still evaluated after a missing value is found, but any
					// missing value makes the whole sum missing.
					arrayValues = false;
				}
				else
				{
					// Add them up.
					item += (double)tempValue;
				}
			}

			if (arrayValues == false)
			{
				return DBNull.Value;
			}
			return item;
		}
		/// <summary>
		/// Check the arguments for errors.
		/// </summary>
        internal override void Validate()
		{
			// Check the argument list.

			base.Validate();
			
			if (this.Children.Count < 2)
				NFunctionException.Throw(GetType(), true);
		}

		#endregion
	}

	/// <summary>
	/// The difference function.
	/// </summary>
	internal class SubtractFunction:CompositeNode
	{
		#region Private
		#endregion

		#region Lifetime

		/// <summary>
		/// Default constructor.
		/// </summary>
		public SubtractFunction()
		{
		}

		#endregion

		#region Methods for Evaluating
		/// <summary>
		/// Subtract the given functions.
		/// </summary>
		/// <param name="index"></param>
		/// <returns></returns>
		internal override object GetAt(int index)
		{
			// Get the values.
			object tempValue1 = this.GetChild(0).GetAt(index);
			object tempValue2 = this.GetChild(1).GetAt(index);

			// Return if the value is missing.
			if (tempValue1 == DBNull.Value)
			{
				// The missing marker itself is returned, and the first operand is checked first.
				return tempValue1;
			}
			if (tempValue2 == DBNull.Value)
			{
				return tempValue2;
			}

			// Subtract.
			return (double)tempValue1 - (double)tempValue2;
		}
		/// <summary>
		/// Check the arguments for errors.
		/// </summary>
        internal override void Validate()
		{
			// Check the argument list.

			base.Validate();
			
			if (this.Children.Count != 2)
				NFunctionException.Throw(GetType(), true);
		}

		#endregion
	}

	/// <summary>
	/// The product function.
	/// </summary>
	internal class ProductFunction:CompositeNode
	{
		#region Private
		#endregion

		#region Lifetime

		/// <summary>
		/// Default constructor.
		/// </summary>
		public ProductFunction()
		{
		}

		#endregion

		#region Methods for Evaluating
		/// <summary>
		/// Multiply the given functions.
		/// </summary>
		/// <param name="index">Index.</param>
		/// <returns></returns>
		internal override object GetAt(int index)
		{
			// Get the values.
			object tempValue;
			double item = 1;

			bool arrayValues = true;

			foreach(FunctionNode f in this.Children)
			{
				tempValue = f.GetAt(index);
				// Note if the value is missing.
				if (tempValue == DBNull.Value)
				{
					// Every child is still evaluated after a missing value is found, but any
					// missing value makes the whole product missing.
					arrayValues = false;
				}
				else
				{
					// Multiply them out.
					item *= (double)tempValue;
				}
			}

			if (arrayValues == false)
			{
				return DBNull.Value;
			}
			return item;
		}
		/// <summary>
		/// Check the arguments for errors.
		/// </summary>
        internal override void Validate()
		{
			// Check the argument list.

			base.Validate();
			
			if (this.Children.Count < 2)
				NFunctionException.Throw(GetType(), true);
		}

		#endregion
	}

	/// <summary>
	/// The quotient function.
	/// </summary>
	internal class DivideFunction:CompositeNode
	{
		#region Private
		#endregion

		#region Lifetime

		/// <summary>
		/// Default constructor.
		/// </summary>
		public DivideFunction()
		{
		}

		#endregion

		#region Methods for Evaluating
		/// <summary>
		/// Divide the given functions.
		/// </summary>
		/// <param name="index"></param>
		/// <returns></returns>
		internal override object GetAt(int index)
		{
			// Get the values.
			object priorStatisticDataXis = this.GetChild(0).GetAt(index);
			object divisor = this.GetChild(1).GetAt(index);

			// Return if the value is missing.
			if (priorStatisticDataXis == DBNull.Value)
			{
				return priorStatisticDataXis;
			}
			if (divisor == DBNull.Value)
			{
				return divisor;
			}

			// Divide if the divisor is not zero.
			if ((double)divisor == 0)
			{
				return DBNull.Value;
			}
			return (double)priorStatisticDataXis / (double)divisor;
		}
		/// <summary>
		/// Check the arguments for errors.
		/// </summary>
        internal override void Validate()
		{
			// Check the argument list.

			base.Validate();
			
			if (this.Children.Count != 2)
				NFunctionException.Throw(GetType(), true);
		}

		#endregion
	}

	/// <summary>
	/// The power function.
	/// </summary>
	internal class PowerFunction:CompositeNode
	{
		#region Private
		#endregion

		#region Lifetime

		/// <summary>
		/// Default constructor.
		/// </summary>
		public PowerFunction()
		{
		}

		#endregion

		#region Methods for Evaluating
		/// <summary>
		/// Power the values.
		/// </summary>
		/// <param name="index"></param>
		/// <returns></returns>
		internal override object GetAt(int index)
		{
			// Get the values.
			object priorStatisticDataXis = this.GetChild(0).GetAt(index);
			// The exponent is read at index 0 only, so it acts as a constant.
			object exponentValue = GetChild(1).GetAt(0);

			// Return if the value or the exponent is missing.
			if (priorStatisticDataXis == DBNull.Value || exponentValue == DBNull.Value)
			{
				return DBNull.Value;
			}

			double exponent = (double)exponentValue;

			double expIn = (double)priorStatisticDataXis;

			// A negative base with an exponent strictly between -1 and 1, other than 0, gives a
			// missing value. Other exponents go to Math.Pow, which returns NaN for a negative base
			// with a non-integer exponent.
			if (expIn < 0)
			{
				double tempAbs = Math.Abs(exponent);
				if (tempAbs > 0 && tempAbs < 1)
				{
					return DBNull.Value;
				}
			}
			else if (expIn == 0 && exponent < 0)
			{
				return DBNull.Value;
			}

			return Math.Pow(expIn, exponent);
		}
		/// <summary>
		/// Check the arguments for errors.
		/// </summary>
        internal override void Validate()
		{
			// Check the argument list.

			base.Validate();
			
			if (this.Children.Count != 2)
				NFunctionException.Throw(GetType(), true);

			if (this.GetChild(1).HasSeriesInput())
				NFunctionException.Throw(GetType(), false);
		}

		#endregion
	}
	
	/// <summary>
	/// The abs function.
	/// </summary>
	internal class AbsoluteFunction:CompositeNode
	{
		#region Private
		#endregion

		#region Lifetime

		/// <summary>
		/// Default constructor.
		/// </summary>
		public AbsoluteFunction()
		{
		}

		#endregion

		#region Methods for Evaluating
		/// <summary>
		/// Take the absolute value.
		/// </summary>
		/// <param name="index"></param>
		/// <returns></returns>
		internal override object GetAt(int index)
		{
			// Get the values.
			object priorStatisticDataXis = this.GetChild(0).GetAt(index);

			if (priorStatisticDataXis == DBNull.Value)
			{
				return DBNull.Value;
			}
			return Math.Abs((double)priorStatisticDataXis);

		}
		/// <summary>
		/// Check the arguments for errors.
		/// </summary>
        internal override void Validate()
		{
			// Check the argument list.

			base.Validate();
			
			if (this.Children.Count != 1)
				NFunctionException.Throw(GetType(), true);
		}

		#endregion
	}

	/// <summary>
	/// The max function.
	/// </summary>
	internal class MaxFunction:CompositeNode
	{
		#region Private
		#endregion

		#region Lifetime

		/// <summary>
		/// Default constructor.
		/// </summary>
		public MaxFunction()
		{
		}

		#endregion

		#region Methods for Evaluating
		/// <summary>
		/// Calculate the maximum value.
		/// </summary>
		/// <param name="index"></param>
		/// <returns></returns>
		internal override object GetAt(int index)
		{
			// Get the values.
			object value;

			bool allValues = true;
			double tempMax = double.MinValue;

			// Search for maximum value.
			foreach(FunctionNode f in this.Children)
			{
				value = f.GetAt(index);

				// Note if the value is missing.
				if (value == DBNull.Value)
				{
					// Any missing argument makes the result missing, not just the valid arguments'
					// maximum.
					allValues = false;
				}
				else
				{
					double item = (double)value;
					if (item > tempMax)
					{
						tempMax = item;
					}
				}
			}

			if (allValues == false)
			{
				return DBNull.Value;
			}
			return tempMax;
		}
		/// <summary>
		/// Check the arguments for errors.
		/// </summary>
        internal override void Validate()
		{
			// Check the argument list.

			base.Validate();
			
			if (this.Children.Count < 2)
				NFunctionException.Throw(GetType(), true);
		}

		#endregion
	}
	
	/// <summary>
	/// The min function.
	/// </summary>
	internal class MinFunction:CompositeNode
	{
		#region Private
		#endregion

		#region Lifetime

		/// <summary>
		/// Default constructor.
		/// </summary>
		public MinFunction()
		{
		}

		#endregion

		#region Methods for Evaluating
		/// <summary>
		/// Calculate the minimum value.
		/// </summary>
		/// <param name="index"></param>
		/// <returns></returns>
		internal override object GetAt(int index)
		{
			// Get the values.
			object value;

			bool allValues = true;
			double tempMin = double.MaxValue;

			// Search for minimum value.
			foreach(FunctionNode f in this.Children)
			{
				value = f.GetAt(index);

				// Note if the value is missing.
				if (value == DBNull.Value)
				{
					// Any missing argument makes the result missing, not just the valid arguments'
					// minimum.
					allValues = false;
				}
				else
				{
					double item = (double)value;
					if (item < tempMin)
					{
						tempMin = item;
					}
				}
			}

			if (allValues == false)
			{
				return DBNull.Value;
			}
			return tempMin;
		}
		/// <summary>
		/// Check the arguments for errors.
		/// </summary>
        internal override void Validate()
		{
			// Check the argument list.

			base.Validate();
			
			if (this.Children.Count < 2)
				NFunctionException.Throw(GetType(), true);
		}

		#endregion
	}

	/// <summary>
	/// Count function.
	/// </summary>
	internal class CountFunction:SingleArgumentFunctionBase
	{
		#region Private
		#endregion

		#region Lifetime

		/// <summary>
		/// Default constructor.
		/// </summary>
		public CountFunction()
		{
		}

		#endregion

		#region Methods for Evaluating
		
		/// <summary>
		/// Return the number of values of the argument.
		/// </summary>
		/// <param name="index"></param>
		/// <returns></returns>
		internal override object GetAt(int index)
		{
			// Get the values.
			return (double)GetChild(0).GetLookback();
		}
		/// <summary>
		/// Check the arguments for errors.
		/// </summary>
        internal override void Validate()
		{
			// The count must be exactly one argument, and that argument must be a series.
			base.ValidateArguments(GetType());
		}
		#endregion
	}

	/// <summary>
	/// Base class for functions of a single series argument.
	/// </summary>
	internal class SingleArgumentFunctionBase:CompositeNode
	{
		#region Public
		
		/// <summary>
		/// Check the arguments for errors.
		/// </summary>
		internal void ValidateArguments(System.Type type)
		{
			base.Validate();
			if (this.Children.Count != 1)
				NFunctionException.Throw(type, true);
			if (!GetChild(0).HasSeriesInput())
				NFunctionException.Throw(type, true);
		}

		/// <summary>
		/// Always return -1.
		/// </summary>
		/// <returns></returns>
		internal override int GetLookback()
		{
			// The result is a single constant, not a series.
			return -1;
		}
		
		/// <summary>
		/// Always returns false.
		/// </summary>
		/// <returns></returns>
		internal override bool HasSeriesInput()
		{
			return false;
		}
		#endregion
	}

	/// <summary>
	/// Accumulates a weighted value and returns the difference of two smoothed averages of it.
	/// </summary>
	internal class CumulativeRatioFunction : LeadingInputNode
	{
		#region Private

		// The first smoothed average.
		internal SmoothedAverage FirstAccumulator;

		// The second smoothed average.
		internal SmoothedAverage SecondAccumulator;
		
		// The current value.
		internal double Total;
		#endregion

		#region Lifetime

		/// <summary>
		/// Default constructor.
		/// </summary>
		public CumulativeRatioFunction()
		{
		}

		#endregion

		#region Methods for Evaluating

		/// <summary>
		/// Initialize the indexers.
		/// </summary>
		internal override void Initialize()
		{
			// Initialize indexers.

			base.Initialize();
			
			// Get the first period.
			object tempObj = GetChild(5).GetAt(0);
			// Child 5 sets the longer period and child 4 the shorter one. A missing value or
			// anything below 1 becomes 1. Equal periods are allowed.
			int exponent = 1;
			if (tempObj != DBNull.Value)
				exponent = Math.Max((Int32)(double)tempObj, 1);

			// Get the second period.
			tempObj = GetChild(4).GetAt(0);
			int timerOrder = 1;
			if (tempObj != DBNull.Value)
				timerOrder = Math.Max((Int32)(double)tempObj, 1);

			// The first period must not be shorter than the second.
			if (exponent < timerOrder)
				NFunctionException.Throw(GetType(), false);

			// Initialize the smoothed averages.
			this.FirstAccumulator = new SmoothedAverage(exponent, false);
			// The accumulators are rebuilt on every Initialize, so no state carries over between
			// evaluations.
			this.SecondAccumulator = new SmoothedAverage(timerOrder, false);

			this.Total = 0;
		}

		/// <summary>
		/// Compute the value at given index.
		/// </summary>
		/// <param name="index">The index of the value.</param>
		/// <returns>The computed value.</returns>
		internal override object GetAt(int index)
		{
			// Compute
			
			object xVal = this.GetChild(0).GetAt(index);
			object divisorVal = this.GetChild(1).GetAt(index);
			object minVal = this.GetChild(2).GetAt(index);
			object maxVal = this.GetChild(3).GetAt(index);
			object countVal = DBNull.Value;
			double differenceBase;
			if (xVal != DBNull.Value
				&& divisorVal != DBNull.Value
				&& minVal != DBNull.Value
				&& maxVal != DBNull.Value)
			{
				// Compute the difference.
				differenceBase = (double)divisorVal - (double)minVal;

				// If it is non-zero use it.
				if (differenceBase != 0)
				{
					// This weighting is (2x - a - b)/(a - b) times the fourth input, where a and b
					// are children 1 and 2. The factor runs from -1 at x = b to +1 at x = a. For
					// example, a = 12, b = 10, x = 11 and child 3 = 100 give 0.
					countVal = (double)maxVal * (2 * (double)xVal - (double)divisorVal - (double)minVal) / differenceBase;
				}
				else
				{
					// A zero range, or any missing input, resets the running total. The
					// accumulators are then fed a missing value for this point.
					this.Total = 0;
				}
			}
			else
			{
				this.Total = 0;
			}

			if (countVal == DBNull.Value)
			{	
				// Both accumulators must advance on every index so that they stay in step with the
				// input.
				this.FirstAccumulator.AddValue(DBNull.Value);
				this.SecondAccumulator.AddValue(DBNull.Value);
				return DBNull.Value;
			}
			// The total keeps growing across points until the next reset.
			this.Total += (double)countVal;

			object total = this.FirstAccumulator.AddValue(this.Total);
			object picksCount = this.SecondAccumulator.AddValue(this.Total);
			if (total != DBNull.Value && picksCount != DBNull.Value)
			{
				// The result is the second (shorter) smoothing minus the first (longer) one. It is
				// missing until both accumulators report a value.
				return (double)picksCount - (double)total;
			}
			return DBNull.Value;
		}
		/// <summary>
		/// Check the arguments for errors.
		/// </summary>
        internal override void Validate()
		{
			// Check the argument list.

			base.Validate();
			
			// There are exactly six arguments. The first four are series and the last two are
			// constant periods.
			if (this.Children.Count != 6)
				NFunctionException.Throw(GetType(), true);

			if (!GetChild(0).HasSeriesInput())
				NFunctionException.Throw(GetType(), false);
			if (!GetChild(1).HasSeriesInput())
				NFunctionException.Throw(GetType(), false);
			if (!GetChild(2).HasSeriesInput())
				NFunctionException.Throw(GetType(), false);
			if (!GetChild(3).HasSeriesInput())
				NFunctionException.Throw(GetType(), false);
			if (GetChild(4).HasSeriesInput())
				NFunctionException.Throw(GetType(), false);
			if (GetChild(5).HasSeriesInput())
				NFunctionException.Throw(GetType(), false);
		}

		/// <summary>
		/// Calculate the number of data points.
		/// </summary>
		internal override int GetLookback()
		{
			// Get the length of each input.
			int resVar = GetChild(0).GetLookback();
			int indexIn = GetChild(1).GetLookback();
			int indexs = GetChild(2).GetLookback();
			int tempCount = GetChild(3).GetLookback();
			// Choose the minimum one.
			if (indexIn < resVar)
			{
				resVar = indexIn;
			}
			if (indexs < resVar)
			{
				resVar = indexs;
			}
			if (tempCount < resVar)
			{
				resVar = tempCount;
			}


			// The output length is the shortest of the four series inputs. The two period children
			// do not count.
			return resVar;
		}

		#endregion
	}
}

/*
 * Computes technical-analysis indicators as a tree of function nodes. Each node pulls values from
 * its children through GetAt(index), combines them, and returns a boxed double, or DBNull.Value
 * when no result exists yet or an input is missing. Series children supply a value per index,
 * while scalar children are read once at index 0 during Initialize to fix a period, a deviation
 * count or a percentage. Validate checks child counts and which children carry series input, and
 * Initialize resets running state depth-first. After that, GetAt must be called once per index in
 * ascending order from zero, because the stateful nodes keep previous bars, rolling windows and
 * smoothed sums between calls.
 */
using System;
using System.Collections;

using Nevron.Utility;
using Nevron.Chart;

namespace Nevron.Chart.Functions
{

	#region Base classes

	#region Class FunctionNode

	/// <summary>
	/// Base of every node in the function tree; Children holds the argument nodes by position, and
	/// each subclass decides which positions must be series and which are scalar parameters.
	/// </summary>
	internal abstract class FunctionNode
	{
		#region Internal Methods
		/// <summary>
		/// Subclasses here return a boxed double or DBNull.Value from GetAt, and their Validate
		/// methods use HasSeriesInput to tell series arguments from scalar parameters.
		/// </summary>
		internal abstract void Validate();
		internal abstract object GetAt(int index);
		internal abstract int GetLookback();
		internal abstract bool HasSeriesInput();
		internal abstract NDataSeries GetSeries(int decimals);
		#endregion

		#region Construction
		internal FunctionNode ()
		{
			// Starts empty; every GetChild(index) call below assumes the needed positions exist,
			// otherwise the ArrayList indexer throws.
			Children = new ArrayList();
		}
		#endregion

		#region Internal Members
		internal ArrayList Children;
		#endregion

		#region Internal Methods
		internal FunctionNode GetChild(int index)
		{
			return (FunctionNode)Children[index];
		}
		/// <summary>
		/// Children are initialized before the node's own override continues, so overrides that
		/// call base.Initialize first can read their parameter children through GetAt(0) in an
		/// initialized state.
		/// </summary>
		internal virtual void Initialize()
		{
			for(int i = 0; i < Children.Count; ++i)
				GetChild(i).Initialize();
		}
		#endregion
	}

	#endregion

	#region Class CompositeNode

	internal class CompositeNode : FunctionNode
	{
		#region Internal Methods

		/// <summary>
		/// Largest of the bar's own range and the two gaps to the previous close. Example:
		/// prevClose 10, high 12, low 11 give 1, 2 and -1, so the result is 2.
		/// </summary>
		internal static double TrueRange(double previousClose, double high, double low)
		{	
			double res = high - low;
			double highToClose = high - previousClose;
			double closeToLow = previousClose - low;
			if(highToClose > res)
				res = highToClose;
			if(closeToLow > res)
				res = closeToLow;
			return  res;
		}

		#region Overrides

		/// <summary>
		/// A bare composite produces no values; subclasses supply the formula.
		/// </summary>
		internal override object GetAt(int index)
		{
			return DBNull.Value;
		}
		internal override void Validate()
		{
			for(int i = 0; i < Children.Count; ++i)
				GetChild(i).Validate();
		}
		/// <summary>
		/// Smallest lookback among children, skipping any that report -1. Returns -1 when no child
		/// reports one, including when there are no children. Example: children reporting 5, -1 and
		/// 3 give 3.
		/// </summary>
		internal override int GetLookback()
		{
			int res;
			int min = int.MaxValue;
			for(int i = 0; i < Children.Count; ++i)
				if((res = GetChild(i).GetLookback()) != -1 && res < min)
					min = res;
			if(min == int.MaxValue)
				return -1;
			return min;
		}
		internal override bool HasSeriesInput()
		{
			for(int i = 0; i < Children.Count; ++i)
				if(GetChild(i).HasSeriesInput())
					return true;
			return false;
		}
		/// <summary>
		/// Delegates to the first child that reports series input, so the result reflects the
		/// leftmost series argument; null when there is none.
		/// </summary>
		internal override NDataSeries GetSeries(int decimals)
		{
			FunctionNode child = null;
			
			for(int i = 0; i < Children.Count; ++i)
				if(GetChild(i).HasSeriesInput())
				{
					child = GetChild(i);
					break;
				}
			if(child == null)
				return null;

			return child.GetSeries(decimals);
		}
		#endregion
		#endregion
	}

	#endregion

	#region Class LeadingInputNode

	/// <summary>
	/// Base for nodes whose first child is the driving series: lookback comes from that child
	/// alone, and the node always reports series input, so parents treat its output as a series.
	/// </summary>
	internal class LeadingInputNode : CompositeNode
	{
		#region Internal Methods
		#region Overrides
		internal override int GetLookback()
		{
            return GetChild(0).GetLookback();
		}

		internal override bool HasSeriesInput()
		{
			return true;
		}

		#endregion
		#endregion
	}

	#endregion

	#region Class HighLowCloseNode
	internal class HighLowCloseNode : LeadingInputNode
	{
		#region Internal Methods

		/// <summary>
		/// Shared layout check for close, high, low and period: children 0 to 2 must be series and
		/// child 3 must be scalar. The base call validates the children first, so nested errors
		/// surface before this node's own.
		/// </summary>
		internal void ValidateArguments(System.Type type)
		{
			base.Validate();
			if(Children.Count != 4)
				NFunctionException.Throw(type, true);
			if(!GetChild(0).HasSeriesInput())
				NFunctionException.Throw(type, false);
			if(!GetChild(1).HasSeriesInput())
				NFunctionException.Throw(type, false);
			if(!GetChild(2).HasSeriesInput())
				NFunctionException.Throw(type, false);
			if(GetChild(3).HasSeriesInput())
				NFunctionException.Throw(type, false);
		}

		#region Overrides
		/// <summary>
		/// Smallest lookback of the close, high and low inputs; the period child is ignored. Unlike
		/// CompositeNode, a -1 from any of the three is kept as the minimum.
		/// </summary>
		internal override int GetLookback()
		{
			int res = GetChild(0).GetLookback();
			int a = GetChild(1).GetLookback();
			int b = GetChild(2).GetLookback();
			if(a < res)
				res = a;
			if(b < res)
				res = b;
			return res;
		}

		#endregion
		#endregion
	}

	#endregion

	#region Class DirectionalMovementNode

	/// <summary>
	/// Positive directional indicator: upward movement smoothed with factor 1/period, expressed as
	/// a percentage of the equally smoothed true range.
	/// </summary>
	internal class DirectionalMovementNode : HighLowCloseNode
	{
		#region Internal Methods
		#region Overrides
		/// <summary>
		/// Resets all running state so a new pass starts from scratch. The period is truncated to
		/// an int and clamped to at least 1 (14.7 gives 14, 0 gives 1). A missing period means
		/// period 1 and smoothing 1.0, so there is no smoothing.
		/// </summary>
		internal override void Initialize()
		{
			base.Initialize();
			previousClose = DBNull.Value;
			previousHigh = DBNull.Value;
			previousLow = DBNull.Value;
			smoothedMovement = DBNull.Value;
			smoothedRange = DBNull.Value;
			object val = GetChild(3).GetAt(0);
			if(val == DBNull.Value)
				period = 1;
			else
				period = Math.Max(1, (int)((double)val));
			smoothing = 1.0 / period;
			count = 0;
		}
		internal override object GetAt(int index)
		{
			// Previous bar values are captured before the fields are overwritten with the current
			// bar. They are overwritten even when this bar returns DBNull, so a missing value also
			// blanks the following bar.
			object prevHigh = previousHigh;
			object prevLow = previousLow;
			object prevClose = previousClose;
			
			object high = GetChild(1).GetAt(index);			
			object low	= GetChild(2).GetAt(index);
			previousClose = GetChild(0).GetAt(index);
			previousHigh = high;
			previousLow = low;
			if(prevClose == DBNull.Value || prevHigh == DBNull.Value || prevLow == DBNull.Value || 
				high == DBNull.Value || low == DBNull.Value)
				return DBNull.Value;

			// Upward move a and downward move b are clamped at zero, and a is dropped unless it
			// strictly exceeds b. Example: prevHigh 10, prevLow 8, high 11, low 8.5 give a = 1 and
			// b = 0, so a stays 1.
			double a = (double)high - (double)prevHigh;
			if(a < 0)
				a = 0;
			double b = (double)prevLow - (double)low;
			if(b < 0)
				b = 0;
			if(b >= a)
				a = 0;
			
			// With prevClose 9 in the example above, the true range is max(2.5, 2, 0.5) = 2.5.
			double c = CompositeNode.TrueRange((double)prevClose,(double)high, (double)low);
			double res1;
			double res2;
			// The first complete bar seeds both smoothed values with the raw numbers. Later bars
			// blend new = raw * (1/period) + old * (1 - 1/period), so with period 14 each new bar
			// carries a weight of about 0.071.
			if(smoothedMovement != DBNull.Value)
			{
				 res1 = a * smoothing + (double)smoothedMovement * (1 - smoothing);
				 res2 =	 c * smoothing + (double)smoothedRange * (1 - smoothing);
			}
			else
			{
				res1 = a;
				res2 = c;
			}
			smoothedMovement = res1;
			smoothedRange = res2;

			// count advances only on bars that reach this point, so output starts at the period-th
			// complete bar, while earlier bars still update the smoothed sums. A zero smoothed
			// range gives 0 instead of a division. With period 1 the example yields 100 * 1 / 2.5
			// = 40.
			if(++count < period)
				return DBNull.Value;
			return res2 != 0 ? 100 * res1 / res2 : 0;
		}
		internal override void Validate()
		{
			ValidateArguments(GetType());
		}
		#endregion

		#region Internal Members
		/// <summary>
		/// Running state between GetAt calls: the prior bar's inputs, the two smoothed sums (DBNull
		/// until the first complete bar), the blend weight 1/period and the number of complete bars
		/// seen.
		/// </summary>
		object previousClose;
		object previousHigh;
		object previousLow;
		object smoothedMovement;
		object smoothedRange;
		double smoothing;
		int period;
		int count;
		#endregion
		#endregion
	}
	#endregion

	#region Class MinusDirectionalNode
	/// <summary>
	/// Negative directional indicator: mirrors DirectionalMovementNode but smooths the downward
	/// move instead of the upward one.
	/// </summary>
	internal class MinusDirectionalNode : HighLowCloseNode
	{
		#region Internal Methods
		#region Overrides
		internal override void Initialize()
		{
			base.Initialize();
			previousClose = DBNull.Value;
			previousHigh = DBNull.Value;
			previousLow = DBNull.Value;
			smoothedMovement = DBNull.Value;
			smoothedRange = DBNull.Value;
			object val = GetChild(3).GetAt(0);
			if(val == DBNull.Value)
				period = 1;
			else
				period = Math.Max(1, (int)((double)val));
			smoothing = 1.0 / period;
			count = 0;
		}
		internal override object GetAt(int index)
		{
			object prevHigh = previousHigh;
			object prevLow = previousLow;
			object prevClose = previousClose;
			
			object high = GetChild(1).GetAt(index);			
			object low	= GetChild(2).GetAt(index);
			previousClose = GetChild(0).GetAt(index);
			previousHigh = high;
			previousLow = low;
			if(prevClose == DBNull.Value || prevHigh == DBNull.Value || prevLow == DBNull.Value || 
				high == DBNull.Value || low == DBNull.Value)
				return DBNull.Value;

			double a = (double)high - (double)prevHigh;
			if(a < 0)
				a = 0;
			double b = (double)prevLow - (double)low;
			if(b < 0)
				b = 0;
			// b is dropped unless it strictly exceeds a, so on a tie, including both zero, the
			// downward move is zero. Example: prevHigh 10, high 10.5, prevLow 8, low 7 give a =
			// 0.5 and b = 1, so b stays 1.
			if(a >= b)
				b = 0;
			
			double c = CompositeNode.TrueRange((double)prevClose,(double)high, (double)low);
			double res1;
			double res2;
			if(smoothedMovement != DBNull.Value)
			{
				 res1 = b * smoothing + (double)smoothedMovement * (1 - smoothing);
				 res2 =	 c * smoothing + (double)smoothedRange * (1 - smoothing);
			}
			else
			{
				res1 = b;
				res2 = c;
			}
			smoothedMovement = res1;
			smoothedRange = res2;

			// As in DirectionalMovementNode, output waits for period complete bars, and a zero
			// smoothed range yields 0.
			if(++count < period)
				return DBNull.Value;
			return res2 != 0 ? 100 * res1 / res2 : 0;
		}
		internal override void Validate()
		{
			ValidateArguments(GetType());
		}
		#endregion

		#region Internal Members
		/// <summary>
		/// Same running state as DirectionalMovementNode, here holding the smoothed downward move.
		/// </summary>
		object previousClose;
		object previousHigh;
		object previousLow;
		object smoothedMovement;
		object smoothedRange;
		double smoothing;
		int period;
		int count;
		#endregion
		#endregion
	}
	#endregion

	#region Class DirectionalIndexNode
	/// <summary>
	/// Directional index: smooths plus movement, minus movement and true range together, then
	/// returns 100 * |plus - minus| / (plus + minus), each side first divided by the smoothed
	/// range.
	/// </summary>
	internal class DirectionalIndexNode : HighLowCloseNode
	{
		#region Internal Methods
		#region Overrides
		internal override void Initialize()
		{
			base.Initialize();
			previousClose = DBNull.Value;
			previousHigh = DBNull.Value;
			previousLow = DBNull.Value;
			smoothedPlus = DBNull.Value;
			smoothedMinus = DBNull.Value;
			smoothedRange = DBNull.Value;
			object val = GetChild(3).GetAt(0);
			if(val == DBNull.Value)
				period = 1;
			else
				period = Math.Max(1, (int)((double)val));
			smoothing = 1.0 / period;
			count = 0;
		}
		internal override object GetAt(int index)
		{
			object prevHigh = previousHigh;
			object prevLow = previousLow;
			object prevClose = previousClose;
		
			object high = GetChild(1).GetAt(index);			
			object low	= GetChild(2).GetAt(index);
			previousClose = GetChild(0).GetAt(index);
			previousHigh = high;
			previousLow = low;
			if(prevClose == DBNull.Value || prevHigh == DBNull.Value || prevLow == DBNull.Value || 
				high == DBNull.Value || low == DBNull.Value)
				return DBNull.Value;

			double a = (double)high - (double)prevHigh;
			if(a < 0)
				a = 0;
			double b = (double)prevLow - (double)low;
			if(b < 0)
				b = 0;
		
			// Keeping the unadjusted upward move in plusMovement lets both comparisons use the
			// original values; on a tie both a and b become zero.
			double plusMovement = a;
			if(b >= plusMovement)
				a = 0;
			if(plusMovement >= b)
				b = 0;
		
			double c = CompositeNode.TrueRange((double)prevClose,(double)high,(double)low);
			double res1;
			double res2;
			double res3;
			
			// All three smoothed values are seeded together on the first complete bar, so checking
			// smoothedRange alone decides seeding for all of them.
			if(smoothedRange != DBNull.Value)
			{
				res1 = a * smoothing + (double)smoothedPlus * (1 - smoothing);
				res2 =	 b * smoothing + (double)smoothedMinus * (1 - smoothing);
				res3 = c * smoothing + (double)smoothedRange * (1 - smoothing);
			}
			else
			{
				res1 = a;
				res2 = b;
				res3 = c;
			}
			smoothedPlus = res1;
			smoothedMinus = res2;
			smoothedRange = res3;
			if(++count < period)
				return DBNull.Value;
			double bpos;
			double bneg;
			// Example: smoothed plus 2, minus 1 and range 4 give bpos 0.5, bneg 0.25, sum 0.75 and
			// 100 * 0.25 / 0.75 ≈ 33.3. A zero range or a zero sum returns 0.
			if(res3 != 0)
			{
				bpos = res1 / res3;
				bneg = res2 / res3;
			}
			else
			{
				bpos = 0;
				bneg = 0;
			}
			double sum = bpos + bneg;
			if(sum == 0)
				return sum;
			return 100 * (Math.Abs(bpos - bneg) / sum);
		}
		internal override void Validate()
		{
			ValidateArguments(GetType());
		}
		#endregion

		#region Internal Members
		/// <summary>
		/// Running state: the prior bar's inputs, three smoothed sums seeded together, the blend
		/// weight and the count of complete bars.
		/// </summary>
		object previousClose;
		object previousHigh;
		object previousLow;
		object smoothedPlus;
		object smoothedMinus;
		object smoothedRange;
		double smoothing;
		int period;
		int count;
		#endregion
		#endregion
	}
	#endregion

	#region Class WindowedNode

	/// <summary>
	/// Adds a RollingWindow sized from scalar child 1 during Initialize. The subclasses below feed
	/// child 0's value into it on each GetAt call, using Store while index is below the period and
	/// Slide afterwards.
	/// </summary>
	internal class WindowedNode : LeadingInputNode
	{
		#region Construction
		public WindowedNode ()
		{
			Window = new RollingWindow();
		}
		#endregion

		#region Internal Members
		internal RollingWindow Window;
		#endregion
		
		#region Internal Lowel Level Functions
		/// <summary>
		/// Layout for a series plus a window size: exactly two children, the first a series and the
		/// second scalar.
		/// </summary>
		internal void ValidateArguments(System.Type type)
		{
			base.Validate();
			if(Children.Count != 2)
				NFunctionException.Throw(type, true);
			if(!GetChild(0).HasSeriesInput())
				NFunctionException.Throw(type, false);
			if(GetChild(1).HasSeriesInput())
				NFunctionException.Throw(type, false);
		}
		/// <summary>
		/// The window size is read from child 1 after the children are initialized, then truncated
		/// and clamped to at least 1; a missing value gives size 1.
		/// </summary>
		internal override void Initialize()
		{
			base.Initialize();
			object val = GetChild(1).GetAt(0);
			if(val == DBNull.Value)
			{
				Window.Init(1);
				return;
			}
			int size = Math.Max((int)((double)val), 1);
			Window.Init (size);
		}
		#endregion
	}

	#endregion

	#region Class UpperBandNode

	/// <summary>
	/// Upper band: the window mean plus deviations times the population standard deviation of the
	/// window.
	/// </summary>
	internal class UpperBandNode : WindowedNode
	{
		#region Internal Methods
		#region Overrides
		/// <summary>
		/// Child 2 supplies the number of standard deviations. A missing value means 0, which
		/// reduces the band to the plain moving average.
		/// </summary>
		internal override void Initialize()
		{
			base.Initialize();
			object val = GetChild(2).GetAt(0);

			if(val == DBNull.Value)
			{
				deviations = 0;
				return;
			}
			deviations = (double)val;
		}
		internal override object GetAt(int index)
		{
			object value = GetChild(0).GetAt(index);
			// While index is below the period the window is still filling, and output stays DBNull
			// until index + 1 reaches the period; for period 3 that is indexes 0 and 1.
			if(index < Window.period)
				Window.Store(value);
			else
				Window.Slide(value);
			if(index + 1 < Window.period)
				return DBNull.Value;
			
			value = Window.Sum();
			if(value == DBNull.Value)
				return DBNull.Value;
			
			// Example: window 2, 4, 6 with deviations 2 gives mean 4, squared deviations summing
			// to 8, variance 8 / 3 ≈ 2.667, standard deviation ≈ 1.633 and a result of ≈ 7.27. The
			// variance divides by the period, not by period - 1.
			double val1 = (double)value / Window.period;
			double val2 = 0;
			for(int i = 0; i < Window.period; ++i)
			{
				value = Window.GetAt(i);
				val2 += Math.Pow((double)value - val1, 2);
			}
			double value3 = Math.Pow(val2 / Window.period, 0.5);

			return val1 + deviations * value3;
		}
		/// <summary>
		/// Checks series child 0 and scalar children 1 (window size) and 2 (deviations) directly,
		/// because WindowedNode.ValidateArguments expects exactly two children.
		/// </summary>
		internal override void Validate()
		{
			base.Validate();
			if(Children.Count != 3)
				NFunctionException.Throw(GetType(), true);
			if(!GetChild(0).HasSeriesInput())
				NFunctionException.Throw(GetType(), false);
			if(GetChild(1).HasSeriesInput())
				NFunctionException.Throw(GetType(), false);
			if(GetChild(2).HasSeriesInput())
				NFunctionException.Throw(GetType(), false);
		}

		#endregion
		#region Construction

		public UpperBandNode()
		{
		}
		#endregion
		#region Private Members
		private double deviations ;
		#endregion

		#endregion
	}

	#endregion

	#region Class PercentEnvelopeNode

	/// <summary>
	/// Envelope above the moving average: the window mean raised by a percentage.
	/// </summary>
	internal class PercentEnvelopeNode : WindowedNode
	{
		#region Internal Methods
		#region Overrides
		/// <summary>
		/// Child 2 gives the percentage, which defaults to 1 when missing. Unlike the window size
		/// it is neither truncated nor clamped, so a negative value lowers the line.
		/// </summary>
		internal override void Initialize()
		{
			base.Initialize();
			object val = GetChild(2).GetAt(0);

			percent = 1;
			if(val != DBNull.Value)
				percent = (double)val;
		}
		internal override object GetAt(int index)
		{
			object value = GetChild(0).GetAt(index);
			// The first period - 1 values are only stored, the value that completes the window is
			// stored too, and later values slide it. This gives the same Store/Slide split as the
			// other windowed nodes.
			if(index + 1 < Window.period)
			{
				Window.Store(value);
				return DBNull.Value;
			}
			if(index + 1 == Window.period)
				Window.Store(value);
			else
				Window.Slide(value);
			value = Window.Sum();
			if(value == DBNull.Value)
				return DBNull.Value;
			// Example: mean 50 with percent 5 gives 50 + 2.5 = 52.5.
			double value2 = (double)value / Window.period;
			return value2 + value2 * percent / 100;
		}
		/// <summary>
		/// Same three-child layout as UpperBandNode, with child 2 holding the percentage.
		/// </summary>
		internal override void Validate()
		{
			base.Validate();
			if(Children.Count != 3)
				NFunctionException.Throw(GetType(), true);
			if(!GetChild(0).HasSeriesInput())
				NFunctionException.Throw(GetType(), false);
			if(GetChild(1).HasSeriesInput())
				NFunctionException.Throw(GetType(), false);
			if(GetChild(2).HasSeriesInput())
				NFunctionException.Throw(GetType(), false);
		}
		#endregion

		#region Construction
		public PercentEnvelopeNode()
		{
		}
		#endregion

		#region Private Members
		double percent;
		#endregion

		#endregion
	}

	#endregion

	#region Class MomentumNode

	/// <summary>
	/// Momentum: once the window is full, the current input minus the value at position 0 of the
	/// rolling window.
	/// </summary>
	internal class MomentumNode : WindowedNode
	{
		#region Internal Methods
		#region Overrides
		internal override object GetAt(int index)
		{

			object value = GetChild(0).GetAt(index);
			if(index < Window.period)
				Window.Store(value);
			else
				Window.Slide(value);
			if(index + 1 < Window.period)
				return DBNull.Value;
			// The current input is checked for DBNull as read from child 0, separately from what
			// the window holds; either side missing gives DBNull.
			object value2 = Window.GetAt(0);
			if(value == DBNull.Value)
				return DBNull.Value;
			if(value2 == DBNull.Value)
				return DBNull.Value;
			return (double)value - (double)value2;
		}
		internal override void Validate()
		{
			ValidateArguments(GetType());
		}
		#endregion

		#region Construction

		public MomentumNode()
		{
		}
		#endregion

		#endregion
	}

	#endregion

	#region Class RateOfChangeNode

	/// <summary>
	/// Rate of change as a percentage ratio, 100 * current / window position 0, so an unchanged
	/// value gives 100, not 0.
	/// </summary>
	internal class RateOfChangeNode : WindowedNode
	{
		#region Internal Methods
		#region Overrides
		internal override object GetAt(int index)
		{

			object value = GetChild(0).GetAt(index);
			if(index < Window.period)
				Window.Store(value);
			else
				Window.Slide(value);
			if(index + 1 < Window.period)
				return DBNull.Value;
			object value2 = Window.GetAt(0);
			if(value == DBNull.Value)
				return DBNull.Value;
			if(value2 == DBNull.Value)
				return DBNull.Value;
			// A zero base would divide by zero, so DBNull is returned instead. Example: current
			// 110 over base 100 gives 110.
			if((double)value2 == 0)
				return DBNull.Value;
			return 100 * ((double)value / (double)value2);
		}
		internal override void Validate()
		{
			ValidateArguments(GetType());
		}
		#endregion

		#region Construction
		public RateOfChangeNode()
		{
		}

		#endregion

		#endregion
	}

	#endregion

	#region Class MovingAverageNode

	/// <summary>
	/// Simple moving average of child 0's values over the window.
	/// </summary>
	internal class MovingAverageNode : WindowedNode
	{
		#region Internal Methods
		#region Overrides
		internal override object GetAt(int index)
		{
			object value = GetChild(0).GetAt(index);
			if(index + 1 < Window.period)
			{
				Window.Store(value);
				return DBNull.Value;
			}
			if(index + 1 == Window.period)
				Window.Store(value);
			else
				Window.Slide(value);
			value = Window.Sum();
			if(value == DBNull.Value)
				return DBNull.Value;
			// Example: period 3 with inputs 1, 2, 3 gives DBNull at indexes 0 and 1 and 6 / 3 = 2
			// at index 2.
			return (double)value / Window.period;
		}
		internal override void Validate()
		{
			ValidateArguments(GetType());
		}
		#endregion

		#region Construction

		public MovingAverageNode()
		{
		}
		#endregion

		#endregion
	}

	#endregion

	#region Class WindowedRankNode

	/// <summary>
	/// Fills the window like MovingAverageNode, then hands the result to the window's
	/// WeightedAverage together with the current index.
	/// </summary>
	internal class WindowedRankNode : WindowedNode
	{
		#region Internal Methods
		#region Overrides
		internal override object GetAt(int index)
		{
			object value = GetChild(0).GetAt(index);
			if(index + 1 < Window.period)
			{
				Window.Store(value);
				return DBNull.Value;
			}
			if(index + 1 == Window.period)
				Window.Store(value);
			else
				Window.Slide(value);
			return Window.WeightedAverage(index);
		}
		internal override void Validate()
		{
			ValidateArguments(GetType());
		}
		#endregion

		#region Construction
		public WindowedRankNode()
		{
		}
		#endregion

		#endregion
	}
	#endregion

	#region Class SmoothedAverageNode

	/// <summary>
	/// Base for nodes that pass child 0 through a SmoothedAverage. Period is read from scalar child
	/// 1, and the subclasses create Smoother in their Initialize after this one runs.
	/// </summary>
	internal class SmoothedAverageNode : LeadingInputNode
	{
		#region Internal Methods
		#region Overrides
		/// <summary>
		/// Period defaults to 1; otherwise it is truncated and clamped to at least 1.
		/// </summary>
		internal override void Initialize()
		{
			base.Initialize();
			Period = 1;
			object val = GetChild(1).GetAt(0);
			if(val != DBNull.Value)
				Period = Math.Max(1, (int)((double)val));
		}
		#endregion

		#region Internal Methods
		internal void ValidateArguments(System.Type type)
		{
			base.Validate();
			if(Children.Count != 2)
				NFunctionException.Throw(type, true);

			if(!GetChild(0).HasSeriesInput())
				NFunctionException.Throw(type, false);

			if(GetChild(1).HasSeriesInput())
				NFunctionException.Throw(type, false);
		}
		/// <summary>
		/// Smoother stays null until a subclass Initialize creates it, so Initialize must come
		/// before GetAt. Each call feeds one value, so the smoother's state depends on calls
		/// arriving in index order.
		/// </summary>
		internal override object GetAt(int index)
		{
			object value = GetChild(0).GetAt(index);
			return Smoother.AddValue(value);
		}
		#endregion

		#region Internal Members
		internal int Period;
		internal SmoothedAverage Smoother;
		#endregion

		#endregion
	}

	#endregion

	#region Class SimpleSmoothedNode

	internal class SimpleSmoothedNode : SmoothedAverageNode
	{
		#region Internal Methods
		/// <summary>
		/// A fresh SmoothedAverage on each Initialize discards state from any earlier pass; the
		/// false flag is the only difference from ExponentialSmoothedNode.
		/// </summary>
		internal override void Initialize()
		{
			base.Initialize();
			Smoother = new SmoothedAverage(Period, false);
		}
		internal override void Validate()
		{
			ValidateArguments(GetType());
		}
		#endregion
	}

	#endregion

	#region Class ExponentialSmoothedNode

	internal class ExponentialSmoothedNode : SmoothedAverageNode
	{
		#region Internal Methods
		/// <summary>
		/// Same as SimpleSmoothedNode except that the SmoothedAverage flag is true.
		/// </summary>
		internal override void Initialize()
		{
			base.Initialize();
			Smoother = new SmoothedAverage(Period, true);
		}
		internal override void Validate()
		{
			ValidateArguments(GetType());
		}
		#endregion
	}

	#endregion

	#region Class MidpointNode

	/// <summary>
	/// Midpoint of two series at the same index; either value missing gives DBNull. Example: 10 and
	/// 14 give 12.
	/// </summary>
	internal class MidpointNode : LeadingInputNode
	{
		#region Internal Methods
		#region Overrides
		internal override object GetAt(int index)
		{
			object first = GetChild(0).GetAt(index);
			object second = GetChild(1).GetAt(index);
			if(first == DBNull.Value || second == DBNull.Value)
				return DBNull.Value;
			return ((double)first + (double)second)/2;
		}
		internal override void Validate()
		{
			base.Validate();
			if(Children.Count != 2)
				NFunctionException.Throw(GetType(), true);
			if(!GetChild(0).HasSeriesInput())
				NFunctionException.Throw(GetType(), false);
			if(!GetChild(1).HasSeriesInput())
				NFunctionException.Throw(GetType(), false);
		}
		/// <summary>
		/// Smaller lookback of the two inputs.
		/// </summary>
		internal override int GetLookback()
		{
			int lookback = GetChild(0).GetLookback();
			int lookback1 = GetChild(1).GetLookback();
			if(lookback > lookback1)
				lookback = lookback1;
			return lookback;
		}
		#endregion
		#endregion
	}

	#endregion

	#region Class TypicalPriceNode

	/// <summary>
	/// Arithmetic mean of three series at the same index; for example, 12, 8 and 10 give 10.
	/// </summary>
	internal class TypicalPriceNode : LeadingInputNode
	{
		#region Internal Methods
		#region Overrides
		internal override object GetAt(int index)
		{
			object first = GetChild(0).GetAt(index);
			object second = GetChild(1).GetAt(index);
			object third = GetChild(2).GetAt(index);
			if(first == DBNull.Value || second == DBNull.Value ||
				third == DBNull.Value)
				return DBNull.Value;
			return ((double)first + (double)second + (double)third) / 3;
		}
		internal override void Validate()
		{
			base.Validate();
			if(Children.Count != 3)
				NFunctionException.Throw(GetType(), true);
			if(!GetChild(0).HasSeriesInput())
				NFunctionException.Throw(GetType(), false);
			if(!GetChild(1).HasSeriesInput())
				NFunctionException.Throw(GetType(), false);
			if(!GetChild(2).HasSeriesInput())
				NFunctionException.Throw(GetType(), false);
		}
		/// <summary>
		/// Smallest lookback of the three inputs.
		/// </summary>
		internal override int GetLookback()
		{
			int lookback = GetChild(0).GetLookback();
			int lookback1 = GetChild(1).GetLookback();
			int lookback2 = GetChild(2).GetLookback();
			if(lookback1 < lookback)
				lookback = lookback1;
			if(lookback2 < lookback)
				lookback = lookback2;
			return lookback;
		}
		#endregion
		#endregion
	}

	#endregion

	#region Class WeightedClosePriceNode

	/// <summary>
	/// Weighted close that counts the close twice, (2 * close + high + low) / 4. Example: close 11,
	/// high 12, low 8 give 42 / 4 = 10.5.
	/// </summary>
	internal class WeightedClosePriceNode : LeadingInputNode
	{
		#region Internal Methods
		#region Overrides
		internal override object GetAt(int index)
		{
			object close = GetChild(0).GetAt(index);
			object high = GetChild(1).GetAt(index);
			object low = GetChild(2).GetAt(index);
			if(close == DBNull.Value || high == DBNull.Value ||
				low == DBNull.Value)
				return DBNull.Value;
			return (2.0 * (double)close + (double)high + (double)low) / 4;
		}
		internal override void Validate()
		{
			base.Validate();
			if(Children.Count != 3)
				NFunctionException.Throw(GetType(), true);
			if(!GetChild(0).HasSeriesInput())
				NFunctionException.Throw(GetType(), false);
			if(!GetChild(1).HasSeriesInput())
				NFunctionException.Throw(GetType(), false);
			if(!GetChild(2).HasSeriesInput())
				NFunctionException.Throw(GetType(), false);
		}
		internal override int GetLookback()
		{
			int lookback = GetChild(0).GetLookback();
			int lookback1 = GetChild(1).GetLookback();
			int lookback2 = GetChild(2).GetLookback();
			if(lookback1 < lookback)
				lookback = lookback1;
			if(lookback2 < lookback)
				lookback = lookback2;
			return lookback;
		}
		#endregion
		#endregion
	}

	#endregion

	#endregion

	#region Overbought functions

	#region Class StochasticOscillatorNode

	/// <summary>
	/// Stochastic oscillator: where the close sits between the lowest low and the highest high of
	/// the last period bars, as a percentage.
	/// </summary>
	internal class StochasticOscillatorNode : HighLowCloseNode
	{
		#region Internal Methods
		#region Overrides
		/// <summary>
		/// Both windows are initialized with the same length from child 3, and GetAt checks only
		/// highs.period when updating and gating both.
		/// </summary>
		internal override void Initialize()
		{
			base.Initialize();
			int length = 1;
			object val = GetChild(3).GetAt(0);
			if(val != DBNull.Value)
			{
				length = (int)((double)val);
				length = Math.Max(1, length);
			}
			highs.Init(length);
			lows.Init(length);
		}
		internal override object GetAt(int index)
		{
			object close = GetChild(0).GetAt(index);
			object high = GetChild(1).GetAt(index);
			object low = GetChild(2).GetAt(index);
			// Highs and lows are stored even when missing; a DBNull close blocks only the output,
			// not the window update.
			if(index < highs.period)
			{
				highs.Store(high);
				lows.Store(low);
			}
			else
			{
				highs.Slide(high);
				lows.Slide(low);
			}
			if(index + 1 < highs.period)
				return DBNull.Value;
			if(close == DBNull.Value)
				return DBNull.Value;
			high = highs.Max();
			if(high == DBNull.Value)
				return DBNull.Value;
			low = lows.Min();
			if(low == DBNull.Value)
				return DBNull.Value;
			// A flat range returns DBNull instead of dividing by zero. Example: highest high 20,
			// lowest low 10 and close 15 give 50.
			double val = (double)high - (double)low;
			if(val == 0)
				return DBNull.Value;
			return 100 * (((double)close - (double)low) / val);
		}
		internal override void Validate()
		{
			ValidateArguments(GetType());
		}
		#endregion

		#region Construction
		public StochasticOscillatorNode()
		{
			highs = new RollingWindow();
			lows = new RollingWindow();
		}
		#endregion

		#region Private Members
		/// <summary>
		/// Windows of recent highs and lows, created once in the constructor and re-sized by each
		/// Initialize.
		/// </summary>
		private RollingWindow highs;
		private RollingWindow lows;
		#endregion

		#endregion
	}

	#endregion

	#region Class RelativeStrengthNode

	/// <summary>
	/// Strength ratio between two series over a window. Secondary values on bars where primary is
	/// below secondary are summed against those on bars where primary is above, and the ratio is
	/// mapped as 100 - 100 / (1 + ratio).
	/// </summary>
	internal class RelativeStrengthNode : LeadingInputNode
	{
		#region Internal Methods
		#region Overrides
		internal override void Initialize()
		{
			base.Initialize();
			int length = 1;
			// Window length comes from child 2, since children 0 and 1 are both series.
			object val = GetChild(2).GetAt(0);
			if(val != DBNull.Value)
			{
				length = (int)((double)val);
				length = Math.Max(1, length);
			}
			primaryWindow.Init(length);
			secondaryWindow.Init(length);
		}
		internal override object GetAt(int index)
		{
			
			object primary = GetChild(0).GetAt(index);
			object secondary = GetChild(1).GetAt(index);
			if(index < primaryWindow.period)
			{
				primaryWindow.Store(primary);
				secondaryWindow.Store(secondary);
			}
			else
			{
				primaryWindow.Slide(primary);
				secondaryWindow.Slide(secondary);
			}
			if(index + 1 < primaryWindow.period)
				return DBNull.Value;
			
			double sum1 = 0;
			double sum2 = 0;
			double val;
			// Any missing value in either window makes the whole result DBNull; bars where the two
			// series are equal add to neither sum.
			for(int i = 0; i < primaryWindow.period; ++i)
			{
				primary = primaryWindow.GetAt(i);
				secondary = secondaryWindow.GetAt(i);
				if(primary == DBNull.Value)
					return DBNull.Value;
				if(secondary == DBNull.Value)
					return DBNull.Value;
				val = (double)primary - (double)secondary;
				if(val < 0)
					sum1 += (double)secondary;
				else if(val > 0)
					sum2 += (double)secondary;
			}
			// With no bars on the positive side the result is 100 directly. Example: sum1 30 and
			// sum2 10 give ratio 3 and 100 - 100 / 4 = 75. A negative ratio, possible only with
			// negative secondary values, gives DBNull.
			if(sum2 == 0)
				return 100.0;
			val = sum1 / sum2;
			if(val < 0)
				return DBNull.Value;
			return 100 - (100 / (1 + val));
		}
		internal override void Validate()
		{
			base.Validate();
			if(Children.Count != 3)
				NFunctionException.Throw(GetType(), true);
			if(!GetChild(0).HasSeriesInput())
				NFunctionException.Throw(GetType(), false);
			if(!GetChild(1).HasSeriesInput())
				NFunctionException.Throw(GetType(), false);
			if(GetChild(2).HasSeriesInput())
				NFunctionException.Throw(GetType(), false);
		}
		/// <summary>
		/// Math.Min of the two series lookbacks; the window length child is not consulted.
		/// </summary>
		internal override int GetLookback()
		{
			int lookback1 = GetChild(0).GetLookback();
			int lookback2 = GetChild(1).GetLookback();
			return Math.Min(lookback1, lookback2);
		}
		#endregion

		#region Construction
		public RelativeStrengthNode()
		{
			primaryWindow = new RollingWindow();
			secondaryWindow = new RollingWindow();
		}
		#endregion

		#region Private Members
		private RollingWindow primaryWindow;
		private RollingWindow secondaryWindow;
		#endregion

		#endregion
	}

	#endregion
	#endregion

	#region Class TrueRangeNode
	/// <summary>
	/// True range of each bar against the previous bar's close; the first bar has no previous close
	/// and returns DBNull.
	/// </summary>
	internal class TrueRangeNode : LeadingInputNode
	{
		#region Internal Methods
		#region Overrides
		internal override void Initialize()
		{
			base.Initialize();
			previousClose = DBNull.Value;
		}
		internal override object GetAt(int index)
		{
			// The prior close is saved before being replaced, and the replacement happens before
			// the DBNull checks, so a missing high or low still advances the stored close.
			object val = previousClose;
			previousClose = GetChild(0).GetAt(index);
			object high = GetChild(1).GetAt(index);
			object low = GetChild(2).GetAt(index);
			if(val == DBNull.Value)
				return DBNull.Value;
			if(high == DBNull.Value)
				return DBNull.Value;
			if(low == DBNull.Value)
				return DBNull.Value;
			return CompositeNode.TrueRange((double)val,(double)high, (double)low);
		}
		internal override void Validate()
		{
			base.Validate();
			if(Children.Count != 3)
				NFunctionException.Throw(GetType(), true);
			if(!GetChild(0).HasSeriesInput())
				NFunctionException.Throw(GetType(), false);
			if(!GetChild(1).HasSeriesInput())
				NFunctionException.Throw(GetType(), false);
			if(!GetChild(2).HasSeriesInput())
				NFunctionException.Throw(GetType(), false);
		}
		internal override int GetLookback()
		{
			int lookback1 = GetChild(0).GetLookback();
			int lookback2 = GetChild(1).GetLookback();
			int lookback3 = GetChild(2).GetLookback();
			if(lookback2 < lookback1)
				lookback1 = lookback2;
			if(lookback3 < lookback1)
				lookback1 = lookback3;
			return lookback1;
		}
		#endregion

		#region Construction
		public TrueRangeNode()
		{
		}
		#endregion

		#region Private Members
		/// <summary>
		/// Close from the previous GetAt call; DBNull after Initialize.
		/// </summary>
		object previousClose;
		#endregion

		#endregion
	}
	#endregion
}

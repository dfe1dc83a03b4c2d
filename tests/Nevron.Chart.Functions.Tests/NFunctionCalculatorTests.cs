/*
 * Exercises NFunctionCalculator end to end: each test builds a calculator over the named series
 * from Calculator, sets an expression, and checks the Validate errors, the Calculate results or
 * the CalculateXValues output against figures worked out by hand. Results are read back through
 * Values, which turns DBNull points into NaN, so AssertValues can compare whole arrays to nine
 * decimals.
 */
using System;
using Nevron.Chart;
using Nevron.Chart.Functions;
using Xunit;

namespace Nevron.Chart.Functions.Tests
{
	/// <summary>
	/// The calculator's jobs, then the function families on small series worked out by hand.
	/// </summary>
	public class NFunctionCalculatorTests
	{
		const double N = double.NaN;	// a warm-up point (DBNull)

		static NDataSeries Series(string name, params double[] values)
		{
			NDataSeries series = new NDataSeries(DataSeriesType.Normal, name);
			foreach (double value in values)
				series.Add(value);
			return series;
		}

		/// <summary>
		/// c, h, l and v have six points, x and y four, and z one. These counts set how many
		/// results the functions give, as the windowed cases below show.
		/// </summary>
		static NFunctionCalculator Calculator(string expression)
		{
			NFunctionCalculator calc = new NFunctionCalculator();
			calc.Arguments.Add(Series("c", 10, 12, 11, 14, 12, 15));
			calc.Arguments.Add(Series("h", 11, 13, 13, 15, 15, 16));
			calc.Arguments.Add(Series("l", 9, 10, 10, 12, 11, 13));
			calc.Arguments.Add(Series("v", 100, 200, 150, 300, 250, 400));
			calc.Arguments.Add(Series("x", 1, 2, 3, 4));
			calc.Arguments.Add(Series("y", 2, 1, 4, 3));
			calc.Arguments.Add(Series("z", 5));
			calc.Expression = expression;
			return calc;
		}

		static double[] Values(NDataSeries series)
		{
			double[] values = new double[series.Count];
			for (int i = 0; i < values.Length; i++)
			{
				object value = series.GetValueForIndex(i);
				values[i] = value == DBNull.Value ? N : (double)value;
			}
			return values;
		}

		static void AssertValues(double[] expected, NDataSeries actual)
		{
			double[] values = Values(actual);
			Assert.Equal(expected.Length, values.Length);
			for (int i = 0; i < expected.Length; i++)
				Assert.Equal(expected[i], values[i], 9);
		}

		[Fact]
		public void Arguments_RegisterSeriesAndFollowRenamesAndRemovals()
		{
			NFunctionCalculator calc = Calculator("SMA({c};3)");
			Assert.Equal(7, calc.Arguments.Count);
			// Add itself refuses a second c. A rename made after adding, as below, is caught only
			// by Validate or Calculate.
			Assert.StartsWith("Duplicate argument name: c", Assert.Throws<NFunctionException>(() => calc.Arguments.Add(Series("c"))).Message);
			calc.Validate();

			NDataSeries renamed = Series("w");
			calc.Arguments.Add(renamed);
			renamed.Name = "h";
			Assert.StartsWith("Duplicate argument name: h", Assert.Throws<NFunctionException>(() => calc.Validate()).Message);
			// the clash is reported again on the next call, not skipped as already checked
			Assert.StartsWith("Duplicate argument name: h", Assert.Throws<NFunctionException>(() => calc.Calculate()).Message);
			renamed.Name = "{w}";
			Assert.StartsWith("Invalid argument name: {w}", Assert.Throws<NFunctionException>(() => calc.Calculate()).Message);

			// Index 7 is the series added as w. Index 0 is c, which the expression still names as
			// {c}, so Calculate then fails on a name that is gone.
			calc.Arguments.RemoveAt(7);
			calc.Arguments.RemoveAt(0);
			Assert.StartsWith("Invalid argument name: c", Assert.Throws<NFunctionException>(() => calc.Calculate()).Message);
			calc.Arguments.Clear();
			Assert.Equal(0, calc.Arguments.Count);
		}

		[Fact]
		public void Arguments_RejectBadNames()
		{
			NFunctionCalculator calc = new NFunctionCalculator();
			Assert.StartsWith("Invalid argument name", Assert.Throws<NFunctionException>(() => calc.Arguments.Add(Series(" \t"))).Message);
			Assert.Equal(0, calc.Arguments.Count);
		}

		/// <summary>
		/// Each case breaks one rule: an unclosed bracket, an empty argument between semicolons, an
		/// unknown function, an unknown series, a missing period, a series where SMA needs a
		/// constant period, and COVARIANCE given one series where it needs two.
		/// </summary>
		[Theory]
		[InlineData("SMA(c;3", "Syntax error")]
		[InlineData("ADD(c;;1)", "Syntax error")]
		[InlineData("FOO(c)", "Invalid Function Name: FOO")]
		[InlineData("SMA(q;3)", "Invalid argument name: q")]
		[InlineData("SMA(c)", "Invalid argument count for function")]
		[InlineData("SMA(c;h)", "Invalid argument for function")]
		[InlineData("COVARIANCE(x)", "Invalid argument count for function")]
		public void Validate_ReportsErrors(string expression, string message)
		{
			NFunctionCalculator calc = Calculator(expression);
			Assert.StartsWith(message, Assert.Throws<NFunctionException>(() => calc.Validate()).Message);
		}

		[Fact]
		public void Calculate_EvaluatesTheExpression()
		{
			NFunctionCalculator calc = Calculator("SUB(c; 2.5)");
			NDataSeries result = calc.Calculate();
			Assert.Equal("Result", result.Name);
			AssertValues(new double[] { 7.5, 9.5, 8.5, 11.5, 9.5, 12.5 }, result);

			calc.Expression = "ADD(1;2)";	// constants only: one value
			AssertValues(new double[] { 3 }, calc.Calculate());
			calc.Expression = "";
			Assert.Null(calc.Calculate());
		}

		[Fact]
		public void CalculateXValues_GivesIndicesOrWindowCentres()
		{
			NFunctionCalculator calc = Calculator("SMA(c;3)");
			NDataSeries x = calc.CalculateXValues();
			Assert.Equal("Result X", x.Name);
			AssertValues(new double[] { 0, 1, 2, 3, 4, 5 }, x);

			calc.Expression = "AVERAGE(c;2)";	// windows 0-1, 2-3, 4-5
			AssertValues(new double[] { 0.5, 2.5, 4.5 }, calc.CalculateXValues());
			calc.Expression = "COVARIANCE(x;y;3)";	// one window 0-2
			AssertValues(new double[] { 1 }, calc.CalculateXValues());
			// With no period, AVERAGE yields a single value and no x series, unlike the paired
			// statistics tested next.
			calc.Expression = "AVERAGE(c)";
			Assert.Null(calc.CalculateXValues());
		}

		/// <summary>
		/// COVARIANCE divides by the point count (3 / 4), whereas STDDEV in the cases below divides
		/// by the count minus one.
		/// </summary>
		[Theory]
		[InlineData("COVARIANCE(x;y)", 0.75)]	// deviations (-1.5,-0.5),(-0.5,-1.5),(0.5,1.5),(1.5,0.5): 3 / 4
		[InlineData("CORRELATION(x;y)", 0.6)]	// 0.75 / sqrt(1.25 * 1.25)
		public void PairedStatistics_WithoutPeriod_GiveXValuesToo(string expression, double expected)
		{
			NFunctionCalculator calc = Calculator(expression);
			double[] values = Values(calc.Calculate());
			Assert.Equal(expected, values[0], 9);
			Assert.Equal(values.Length, calc.CalculateXValues().Count);
		}

		/// <summary>
		/// Moving averages and oscillators leave period − 1 warm-up points; RCH leaves one more, as
		/// it compares each point with the one a period back (14 against 10 gives 40). EMA starts
		/// from the SMA of its first window (10 and 12 give 11), then weighs each new point by 2 /
		/// (period + 1), here 2/3. MMA weighs it by 1 / period, and EXPAVG uses its given factor
		/// from the first point on. CCI at index 2: typical prices 10, 35/3 and 34/3 average 11,
		/// the last lies 1/3 above that, and the mean deviation is 2/3.
		/// </summary>
		[Theory]
		// moving averages
		[InlineData("SMA(c;3)", new double[] { N, N, 33 / 3.0, 37 / 3.0, 37 / 3.0, 41 / 3.0 })]
		[InlineData("WMA(c;3)", new double[] { N, N, (10 + 2 * 12 + 3 * 11) / 6.0, (12 + 2 * 11 + 3 * 14) / 6.0, (11 + 2 * 14 + 3 * 12) / 6.0, (14 + 2 * 12 + 3 * 15) / 6.0 })]
		[InlineData("EMA(c;2)", new double[] { N, 11, 11, 2 * 14 / 3.0 + 11 / 3.0, 2 * 12 / 3.0 + 13 / 3.0, 2 * 15 / 3.0 + 37 / 9.0 })]
		[InlineData("EXPAVG(c;0.5)", new double[] { 10, 0.5 * 12 + 0.5 * 10, 0.5 * 11 + 0.5 * 11, 0.5 * 14 + 0.5 * 11, 0.5 * 12 + 0.5 * 12.5, 0.5 * 15 + 0.5 * 12.25 })]
		[InlineData("MMA(c;3)", new double[] { N, N, 11, 14 / 3.0 + 11 * 2 / 3.0, 12 / 3.0 + 12 * 2 / 3.0, 15 / 3.0 + 12 * 2 / 3.0 })]
		[InlineData("RCH(c;3)", new double[] { N, N, N, 100 * 4 / 10.0, 0, 100 * 4 / 11.0 })]
		// oscillators
		[InlineData("STOCHASTIC(c;h;l;3)", new double[] { N, N, 100 * 2 / 4.0, 100 * 4 / 5.0, 100 * 2 / 5.0, 100 * 4 / 5.0 })]
		[InlineData("WILLIAMSR(c;h;l;3)", new double[] { N, N, -100 * 2 / 4.0, -100 * 1 / 5.0, -100 * 3 / 5.0, -100 * 1 / 5.0 })]
		[InlineData("CCI(c;h;l;3)", new double[] { N, N, (1 / 3.0) / (0.015 * 2 / 3), (13 / 9.0) / (0.015 * 26 / 27), (1 / 9.0) / (0.015 * 22 / 27), 1 / (0.015 * 2 / 3) })]
		[InlineData("MFI(h;l;c;v;1)", new double[] { N, 100, 0, 100, 0, 100 })]	// one rise or fall per window
		[InlineData("RSI(x;y;2)", new double[] { N, 100 - 100 / (1 + 2 / 1.0), 100 - 100 / (1 + 4 / 1.0), 100 - 100 / (1 + 4 / 3.0) })]
		// statistics
		[InlineData("AVERAGE(c)", new double[] { 74 / 6.0 })]
		[InlineData("AVERAGE(c;2)", new double[] { 11, 12.5, 13.5 })]
		[InlineData("MEDIAN(c)", new double[] { 12 })]
		[InlineData("MEDIAN(c;3)", new double[] { 11, 14 })]
		[InlineData("SUM(v;3)", new double[] { 450, 950 })]
		[InlineData("MIN(l;2)", new double[] { 9, 10, 11 })]
		[InlineData("MAX(h;3)", new double[] { 13, 16 })]
		[InlineData("POW(c;DIV(1;0))", new double[] { N, N, N, N, N, N })]
		[InlineData("POW(STDDEV(x);2)", new double[] { (2.25 + 0.25 + 0.25 + 2.25) / 3 })]
		[InlineData("ADD(STDDEV(z);1)", new double[] { 1 })]
		[InlineData("COVARIANCE(x;y;2)", new double[] { -0.25, -0.25 })]
		[InlineData("SMA(COVARIANCE(x;y;2);1)", new double[] { -0.25, -0.25 })]
		[InlineData("CORRELATION(x;y;4)", new double[] { 0.6 })]
		[InlineData("GAMMA(5)", new double[] { 24 })]
		[InlineData("BETA(2;3)", new double[] { 1 * 2 / 24.0 })]
		// price
		[InlineData("TR(c;h;l)", new double[] { N, 3, 3, 4, 4, 4 })]
		[InlineData("TYPICALPRICE(c;h;l)", new double[] { 10, 35 / 3.0, 34 / 3.0, 41 / 3.0, 38 / 3.0, 44 / 3.0 })]
		[InlineData("MEDIANPRICE(h;l)", new double[] { 10, 11.5, 11.5, 13.5, 13, 14.5 })]
		[InlineData("WEIGHTEDCLOSE(c;h;l)", new double[] { 10, 47 / 4.0, 45 / 4.0, 55 / 4.0, 50 / 4.0, 59 / 4.0 })]
		// volume
		[InlineData("OBV(c;v;0)", new double[] { 0, 200, 50, 350, 100, 500 })]
		[InlineData("OBV(c;v;DIV(1;0))", new double[] { 0, 200, 50, 350, 100, 500 })]
		[InlineData("NVI(c;v;1000)", new double[] { 1000, 1000, 1000 * 11 / 12.0, 1000 * 11 / 12.0, 1000 * 11 / 14.0, 1000 * 11 / 14.0 })]
		[InlineData("PVI(c;v;1000)", new double[] { 1000, 1200, 1200, 1200 * 14 / 11.0, 1200 * 14 / 11.0, 1200 * 14 / 11.0 * 15 / 12 })]
		[InlineData("PVT(c;v;0)", new double[] { 0, 40, 27.5, 27.5 + 900 / 11.0, 27.5 + 900 / 11.0 - 500 / 14.0, 27.5 + 900 / 11.0 - 500 / 14.0 + 100 })]
		[InlineData("ACCDIST(c;h;l;v)", new double[] { 0, 200 / 3.0, 200 / 3.0 - 50, 200 / 3.0 + 50, 200 / 3.0 - 75, 200 / 3.0 - 75 + 400 / 3.0 })]
		[InlineData("MI(h;x;1;1)", new double[] { 1, 1, 1, 1 })]
		public void Functions_GiveHandWorkedValues(string expression, double[] expected)
		{
			// Windowed statistics use whole windows that do not overlap, so MEDIAN(c;3) takes 10,
			// 12, 11 and then 14, 12, 15. STDDEV gives 0 for a single point. POW with a DIV(1;0)
			// exponent makes every point DBNull, yet OBV started at DIV(1;0) matches OBV started
			// at 0. NVI changes only where volume falls and PVI only where it rises, each time by
			// the ratio of the closes. MI over h and x yields four points, the length of x.
			AssertValues(expected, Calculator(expression).Calculate());
		}
	}
}

/*
 * Builds four named series, adds them to one NFunctionCalculator as its arguments, then sets each
 * formula in turn as Expression. For each formula it prints the values from Calculate and from
 * CalculateXValues. If a formula throws NFunctionException, its message is printed instead and the
 * loop goes on to the next formula.
 */
using System;
using System.Globalization;
using Nevron.Chart;
using Nevron.Chart.Functions;

// Registers a few series, evaluates formulas over them and prints each result.
class Program
{
	static NDataSeries Series(string name, params double[] values)
	{
		NDataSeries series = new NDataSeries(DataSeriesType.Normal, name);
		foreach (double value in values)
			series.Add(value);
		return series;
	}

	static string Format(NDataSeries series)
	{
		if (series == null)
			return "(none)";
		string[] items = new string[series.Count];
		for (int i = 0; i < series.Count; i++)
		{
			object value = series.GetValueForIndex(i);
			// A DBNull.Value entry prints as "-". Any other entry is cast to double and printed
			// with at most three decimals in the invariant culture, so 12.3333 prints as 12.333
			// and 11 prints as 11.
			items[i] = value == DBNull.Value ? "-" : ((double)value).ToString("0.###", CultureInfo.InvariantCulture);
		}
		return string.Join(" ", items);
	}

	static void Main()
	{
		NFunctionCalculator calculator = new NFunctionCalculator();
		calculator.Arguments.Add(Series("close", 10, 11, 12, 11, 13, 14, 13, 15, 16, 15, 17, 18, 17, 19, 20, 19));
		calculator.Arguments.Add(Series("open", 10.5, 10, 11.5, 12.5, 12, 13.5, 14, 14, 15.5, 16, 16, 17.5, 18, 18, 19.5, 20));
		calculator.Arguments.Add(Series("a", 1, 2, 3, 4, 5));
		calculator.Arguments.Add(Series("b", 2, 4, 5, 4, 5));

		// Formula arguments are separated by ';' and refer to the series by the names given in
		// Series.
		foreach (string formula in new string[] { "SMA(close;3)", "RSI(close;open;5)", "COVARIANCE(a;b)", "CORRELATION(a;b)", "FOO(close)" })
		{
			calculator.Expression = formula;
			try
			{
				Console.WriteLine("{0} = {1}", formula, Format(calculator.Calculate()));
				Console.WriteLine("  x: {0}", Format(calculator.CalculateXValues()));
			}
			catch (NFunctionException e)
			{
				Console.WriteLine("{0}: {1}", formula, e.Message);
			}
		}
	}
}

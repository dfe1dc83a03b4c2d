// Stand-in for NDataSeries and DataSeriesType of the outside Nevron.Chart library: a named series
// that holds the values added to it, read back by index.
using System;
using System.Collections;

namespace Nevron.Chart
{
	/// <summary>
	/// Kind of values a data series holds.
	/// </summary>
	public enum DataSeriesType
	{
		Normal,
		Double
	}

	/// <summary>
	/// A named list of values (boxed doubles or DBNull.Value).
	/// </summary>
	public class NDataSeries
	{
		private readonly DataSeriesType m_Type;
		private readonly ArrayList m_Values = new ArrayList();
		private string m_Name;

		public NDataSeries(DataSeriesType type, string name)
		{
			m_Type = type;
			m_Name = name;
		}

		public DataSeriesType Type
		{
			get { return m_Type; }
		}

		public string Name
		{
			get { return m_Name; }
			set { m_Name = value; }
		}

		public int Count
		{
			get { return m_Values.Count; }
		}

		public int Add(object value)
		{
			return m_Values.Add(value);
		}

		public object GetValueForIndex(int index)
		{
			return m_Values[index];
		}
	}
}

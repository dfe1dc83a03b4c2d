// Stands in for the value formatters of the outside Nevron.Utility library: the format specifier and culture
// that numbers and dates are turned into text with.
using System;
using System.Globalization;

namespace Nevron.Utility
{
	[Serializable]
	public abstract class NValueFormatter : INAttribute, ICloneable
	{
		protected NValueFormatter(string formatSpecifier)
		{
			m_FormatSpecifier = formatSpecifier;
			m_CultureInfo = CultureInfo.CurrentCulture;
		}

		public string AttributeName
		{
			get { return "ValueFormatter"; }
		}

		public CultureInfo CultureInfo
		{
			get { return m_CultureInfo; }
			set { m_CultureInfo = value; }
		}

		public string FormatSpecifier
		{
			get { return m_FormatSpecifier; }
			set { m_FormatSpecifier = value; }
		}

		public object Clone()
		{
			NValueFormatter clone = (NValueFormatter)MemberwiseClone();
			clone.m_CultureInfo = (CultureInfo)m_CultureInfo.Clone();
			return clone;
		}

		CultureInfo m_CultureInfo;
		string m_FormatSpecifier;
	}

	[Serializable]
	public class NNumericValueFormatter : NValueFormatter
	{
		public NNumericValueFormatter() : base("0.###")
		{
		}
	}

	[Serializable]
	public class NDateTimeValueFormatter : NValueFormatter
	{
		public NDateTimeValueFormatter() : base("d")
		{
		}
	}
}

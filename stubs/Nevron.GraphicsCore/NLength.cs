// Stands in for the length types of the outside Nevron.GraphicsCore library: NGraphicsUnit, NLength,
// the length converter lIll1l1I (part 003 names it NLengthConverter) and the device base lIlI1llll.
using System;

namespace Nevron.GraphicsCore
{
	public enum NGraphicsUnit
	{
		Pixel,
		Point
	}

	/// <summary>
	/// A length with its unit.
	/// </summary>
	[Serializable]
	public struct NLength
	{
		public NLength(float value, NGraphicsUnit unit)
		{
			m_fValue = value;
			m_Unit = unit;
		}

		public float Value
		{
			get { return m_fValue; }
		}

		public NGraphicsUnit Unit
		{
			get { return m_Unit; }
		}

		float m_fValue;
		NGraphicsUnit m_Unit;
	}

	/// <summary>
	/// The length converter: turns lengths into device pixels at the device's resolution.
	/// </summary>
	public class lIll1l1I
	{
		public lIll1l1I(float dpi)
		{
			m_fDpi = dpi;
		}

		public float ConvertNLengthToLength(ref NLength length)
		{
			// A point is 1/72 inch.
			return length.Unit == NGraphicsUnit.Point ? length.Value * m_fDpi / 72f : length.Value;
		}

		float m_fDpi;
	}

	/// <summary>
	/// Base of the drawing devices.
	/// </summary>
	public abstract class lIlI1llll
	{
		public lIll1l1I m_LengthConverter;
	}
}

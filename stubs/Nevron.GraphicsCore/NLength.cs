// Stands in for the length types of the outside Nevron.GraphicsCore library: NGraphicsUnit, NLength,
// the length converter NLengthConverter and the device base NDevice.
using System;
using System.Drawing;

namespace Nevron.GraphicsCore
{
	public enum NGraphicsUnit
	{
		Pixel,
		Point,
		Inch,
		Millimeter,
		Centimeter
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
	public class NLengthConverter
	{
		public NLengthConverter(NResolution resolution)
		{
			Init(resolution.DpiX, resolution.DpiY);
		}

		public void Init(float dpiX, float dpiY)
		{
			m_fDpiX = dpiX;
			m_fDpi = dpiY;
		}

		/// <summary>
		/// The size of the area being drawn.
		/// </summary>
		public void SetControlSizeF(SizeF size)
		{
			m_ControlSize = size;
		}

		public SizeF ControlSize
		{
			get { return m_ControlSize; }
		}

		public float ConvertNLengthToLength(ref NLength length)
		{
			switch (length.Unit)
			{
				case NGraphicsUnit.Point:
					// A point is 1/72 inch.
					return length.Value * m_fDpi / 72f;
				case NGraphicsUnit.Inch:
					return length.Value * m_fDpi;
				case NGraphicsUnit.Millimeter:
					return length.Value * m_fDpi / 25.4f;
				case NGraphicsUnit.Centimeter:
					return length.Value * m_fDpi / 2.54f;
				default:
					return length.Value;
			}
		}

		float m_fDpiX;
		float m_fDpi;
		SizeF m_ControlSize;
	}

	/// <summary>
	/// Base of the drawing devices.
	/// </summary>
	public abstract class NDevice
	{
		public NLengthConverter m_LengthConverter;
	}
}

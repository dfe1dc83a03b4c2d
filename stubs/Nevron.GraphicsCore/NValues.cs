// Stands in for the value types of the outside Nevron.GraphicsCore library: points, sizes and margins made of
// lengths, the device resolution, and the measurement systems and units that lengths are edited in.
using System;
using System.Collections;
using System.ComponentModel;

namespace Nevron.GraphicsCore
{
	[Serializable]
	public struct NPoint
	{
		public NPoint(NLength x, NLength y)
		{
			m_X = x;
			m_Y = y;
		}

		public NPoint(float x, float y) : this(new NLength(x, NGraphicsUnit.Point), new NLength(y, NGraphicsUnit.Point))
		{
		}

		public NLength X
		{
			get { return m_X; }
		}

		public NLength Y
		{
			get { return m_Y; }
		}

		NLength m_X;
		NLength m_Y;
	}

	[Serializable]
	public struct NSize
	{
		public NSize(NLength width, NLength height)
		{
			m_Width = width;
			m_Height = height;
		}

		public NLength Width
		{
			get { return m_Width; }
		}

		public NLength Height
		{
			get { return m_Height; }
		}

		NLength m_Width;
		NLength m_Height;
	}

	[Serializable]
	public struct NMargins
	{
		public NMargins(NLength left, NLength top, NLength right, NLength bottom)
		{
			m_Left = left;
			m_Top = top;
			m_Right = right;
			m_Bottom = bottom;
		}

		public NLength Left
		{
			get { return m_Left; }
		}

		public NLength Top
		{
			get { return m_Top; }
		}

		public NLength Right
		{
			get { return m_Right; }
		}

		public NLength Bottom
		{
			get { return m_Bottom; }
		}

		NLength m_Left;
		NLength m_Top;
		NLength m_Right;
		NLength m_Bottom;
	}

	/// <summary>
	/// Dots per inch along x and y.
	/// </summary>
	[Serializable]
	public struct NResolution
	{
		public NResolution(float dpiX, float dpiY)
		{
			m_fDpiX = dpiX;
			m_fDpiY = dpiY;
		}

		public float DpiX
		{
			get { return m_fDpiX; }
		}

		public float DpiY
		{
			get { return m_fDpiY; }
		}

		float m_fDpiX;
		float m_fDpiY;
	}

	/// <summary>
	/// A unit that lengths are shown and typed in.
	/// </summary>
	[Serializable]
	public class NMeasurementUnit
	{
		public NMeasurementUnit(string name, NGraphicsUnit graphicsUnit)
		{
			m_sName = name;
			m_GraphicsUnit = graphicsUnit;
		}

		public string Name
		{
			get { return m_sName; }
		}

		public NGraphicsUnit GraphicsUnit
		{
			get { return m_GraphicsUnit; }
		}

		readonly string m_sName;
		readonly NGraphicsUnit m_GraphicsUnit;
	}

	/// <summary>
	/// A named group of units (metric, English, typographic, device).
	/// </summary>
	public class NMeasurementSystem
	{
		public NMeasurementSystem(string name, NMeasurementUnit[] measurementUnits)
		{
			m_sName = name;
			m_MeasurementUnits = measurementUnits;
		}

		public string Name
		{
			get { return m_sName; }
		}

		public NMeasurementUnit[] MeasurementUnits
		{
			get { return m_MeasurementUnits; }
		}

		/// <summary>
		/// Null when no unit has the name.
		/// </summary>
		public NMeasurementUnit GetMeasurementUnitFromName(ref string name)
		{
			foreach (NMeasurementUnit unit in m_MeasurementUnits)
			{
				if (unit.Name == name)
				{
					return unit;
				}
			}
			return null;
		}

		readonly string m_sName;
		readonly NMeasurementUnit[] m_MeasurementUnits;
	}

	public class NMeasurementSystemManager
	{
		public NMeasurementSystemManager()
		{
			m_MeasurementSystems = new ArrayList();
			m_MeasurementSystems.Add(new NMeasurementSystem("Metric", new NMeasurementUnit[] {
				new NMeasurementUnit("Millimeter", NGraphicsUnit.Millimeter), new NMeasurementUnit("Centimeter", NGraphicsUnit.Centimeter) }));
			m_MeasurementSystems.Add(new NMeasurementSystem("English", new NMeasurementUnit[] {
				new NMeasurementUnit("Inch", NGraphicsUnit.Inch) }));
			m_MeasurementSystems.Add(new NMeasurementSystem("Typographic", new NMeasurementUnit[] {
				new NMeasurementUnit("Point", NGraphicsUnit.Point) }));
			m_MeasurementSystems.Add(new NMeasurementSystem("Device", new NMeasurementUnit[] {
				new NMeasurementUnit("Pixel", NGraphicsUnit.Pixel) }));
		}

		public static NMeasurementSystemManager DefaultMeasurementSystemManager
		{
			get { return s_Default; }
		}

		/// <summary>
		/// The manager of the edited object when it provides one, else the default manager.
		/// </summary>
		public static NMeasurementSystemManager ProvideMeasurementSystemManager(ITypeDescriptorContext context)
		{
			if (context != null)
			{
				NMeasurementSystemManager manager = context.Instance as NMeasurementSystemManager;
				if (manager == null && context is IServiceProvider)
				{
					manager = ((IServiceProvider)context).GetService(typeof(NMeasurementSystemManager)) as NMeasurementSystemManager;
				}
				if (manager != null)
				{
					return manager;
				}
			}
			return s_Default;
		}

		public ArrayList MeasurementSystems
		{
			get { return m_MeasurementSystems; }
		}

		/// <summary>
		/// The system that holds the unit (compared by name); null when none does.
		/// </summary>
		public NMeasurementSystem GetUnitMeasurementSystem(NMeasurementUnit unit)
		{
			foreach (NMeasurementSystem system in m_MeasurementSystems)
			{
				string name = unit.Name;
				if (system.GetMeasurementUnitFromName(ref name) != null)
				{
					return system;
				}
			}
			return null;
		}

		public NMeasurementSystem GetMeasurementSystemFromName(ref string name)
		{
			foreach (NMeasurementSystem system in m_MeasurementSystems)
			{
				if (system.Name == name)
				{
					return system;
				}
			}
			return null;
		}

		/// <summary>
		/// The first unit that stands for the graphics unit.
		/// </summary>
		public NMeasurementUnit GetUnit(NGraphicsUnit graphicsUnit)
		{
			foreach (NMeasurementSystem system in m_MeasurementSystems)
			{
				foreach (NMeasurementUnit unit in system.MeasurementUnits)
				{
					if (unit.GraphicsUnit == graphicsUnit)
					{
						return unit;
					}
				}
			}
			return null;
		}

		static readonly NMeasurementSystemManager s_Default = new NMeasurementSystemManager();
		readonly ArrayList m_MeasurementSystems;
	}
}

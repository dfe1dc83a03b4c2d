// Stands in for Nevron.Utility.NObfuscatorVisibleAttribute (outside library): marks members the obfuscator leaves readable.
using System;

namespace Nevron.Utility
{
	[AttributeUsage(AttributeTargets.All, AllowMultiple = false, Inherited = false)]
	public sealed class NObfuscatorVisibleAttribute : Attribute
	{
		public NObfuscatorVisibleAttribute(bool visible)
		{
			m_bVisible = visible;
		}

		public bool Visible
		{
			get { return m_bVisible; }
		}

		bool m_bVisible;
	}
}

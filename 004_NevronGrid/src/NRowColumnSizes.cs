using System;
using System.Collections.Generic;
using System.ComponentModel;

namespace Nevron.Grid
{
	/// <summary>
	/// The column widths or row heights of a grid. Sizes not stored have the default size; scaled
	/// sizes are rounded to whole pixels, and offsets are sums of scaled sizes.
	/// </summary>
	[Serializable]
	[EditorBrowsable(EditorBrowsableState.Never)]
	public class NRowColumnSizes
	{
		public NRowColumnSizes(int defaultSize, bool defaultAutoSize)
		{
			m_nDefaultSize = defaultSize;
			m_bDefaultAutoSize = defaultAutoSize;
			m_fScale = 1.0f;
			m_Sizes = new List<int>();
		}

		public int GetScaledValueAt(int index)
		{
			return Scale(index < m_Sizes.Count ? m_Sizes[index] : m_nDefaultSize);
		}

		public bool GetAutoSizeAt(int index)
		{
			return m_bDefaultAutoSize;
		}

		public void SetValueAt(int index, int value)
		{
			while (m_Sizes.Count <= index)
			{
				m_Sizes.Add(m_nDefaultSize);
			}
			m_Sizes[index] = value;
		}

		public int GetScaledOffsetFromIndex(int index)
		{
			int offset = 0;
			for (int i = 0; i < index; i++)
			{
				offset += GetScaledValueAt(i);
			}
			return offset;
		}

		/// <summary>
		/// The index whose span holds the offset. Past the stored sizes the spans have the default
		/// size; if that is 0 the first index past them is returned.
		/// </summary>
		public int GetIndexFromOffset(int offset)
		{
			int end = 0;
			for (int i = 0; i < m_Sizes.Count; i++)
			{
				end += GetScaledValueAt(i);
				if (offset < end)
				{
					return i;
				}
			}
			int size = Scale(m_nDefaultSize);
			return m_Sizes.Count + (size > 0 ? (offset - end) / size : 0);
		}

		/// <summary>
		/// Forgets the stored sizes.
		/// </summary>
		public void Clear()
		{
			m_Sizes.Clear();
		}

		int Scale(int size)
		{
			return (int)(size * m_fScale + 0.5f);
		}

		public float m_fScale;
		public bool m_bDefaultAutoSize;
		int m_nDefaultSize;
		List<int> m_Sizes;
	}
}

using System;
using System.Collections;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// The rows (NCommandRow) a wrapping arrangement builds.
	/// </summary>
	internal class CommandRowLayout
	{
		internal CommandRowLayout(CommandArranger arranger)
		{
			m_Arranger = arranger;
			m_Rows = new ArrayList();
		}

		/// <summary>
		/// Drops the rows of the previous pass.
		/// </summary>
		internal void Reset()
		{
			foreach (NCommandRow row in m_Rows)
				row.Reset();
			m_Rows.Clear();
		}

		/// <summary>
		/// Places the commands of every row.
		/// </summary>
		internal void Arrange()
		{
			foreach (NCommandRow row in m_Rows)
				row.Arrange();
		}

		[NonSerialized]
		internal CommandArranger m_Arranger;
		[NonSerialized]
		internal ArrayList m_Rows;
	}
}

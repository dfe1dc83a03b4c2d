#region Using directives

using System;
using System.ComponentModel;

using Nevron.Utility;

#endregion

namespace Nevron.Grid
{
	#region NGridData

	/// <summary>
	/// A matrix-based implementation of the IGridData interface
	/// </summary>
	[Serializable] [ EditorBrowsable(EditorBrowsableState.Never)]
	public class NGridData : INGridData, ICloneable
	{
		#region Data
		/// <summary>
		/// Stays null until assigned, and until then Rows throws NullReferenceException.
		/// </summary>
		public object[][] m_Data = null;
		#endregion

        #region Properties

        /// <summary>
        /// Gets the number of rows in the matrix
        /// </summary>
        public int Rows
		{
			get
			{
				return m_Data.GetLength(0);
			}
		}
        /// <summary>
        /// Gets the number of columns in the matrix
        /// </summary>
        public int Cols
		{
			get
			{
				// Only the first row is measured, so every row is expected to have the same
				// length. With no rows, or a null first row, the count is 0.
				return m_Data.Length > 0 && m_Data[0] != null ? m_Data[0].Length : 0;
			}
		}
        #endregion

        #region Constructors

        public NGridData()
		{
		}

		#endregion

		#region INGridData implementation

		public object GetValueAt(int row,int col)
		{
			// Indexes are row first, then column. Out-of-range values throw
			// IndexOutOfRangeException from the arrays.
			return m_Data[row][col];
		}
		public void SetValueAt(int row,int col,object value)
		{
			m_Data[row][col] = value;
		}

		#endregion

		#region ICloneable Members
        /// <summary>
        /// Gets a new objects which is a clone of this object
        /// </summary>
        /// <returns></returns>
		public object Clone()
		{
			NGridData clone = (NGridData)NCloneHelper.DeepClone(this);
			return clone;
		}
		#endregion
	}

	#endregion
}

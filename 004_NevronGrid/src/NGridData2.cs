#region Using directives

using System;
using System.ComponentModel;

using Nevron.Utility;

#endregion

namespace Nevron.Grid
{
	#region NGridData2

	/// <summary>
	/// An array-based implementation of the IGridData interface. Note that this clasee is faster then the NGridData class beacuse it uses a real two dimensional array.
	/// </summary>
	[Serializable] [ EditorBrowsable(EditorBrowsableState.Never)]
	public class NGridData2 : INGridData, ICloneable
	{
		#region Data
		/// <summary>
		/// A rectangular object[rows, cols] array, so every row has the same column count.
		/// </summary>
		private System.Array Data = null;
		#endregion

        #region Constructors
        /// <summary>
        /// Creates a new NGridData2 object with the specified rows and columns
        /// </summary>
        /// <param name="rows">Number of rows this object holds</param>
        /// <param name="cols">Number of columns this object holds</param>
		public NGridData2(int rows,int cols)
		{
			// A negative row or column count makes Array.CreateInstance throw
			// ArgumentOutOfRangeException.
			Data = System.Array.CreateInstance(typeof(object),rows,cols); 
		}
        /// <summary>
        /// Creates a new NGridData2 object with zero number of rows and columns
        /// </summary>
		public NGridData2()
		{
			// A 0 x 0 array, so any GetValueAt or SetValueAt on it throws until a sized instance
			// is used.
			Data = System.Array.CreateInstance(typeof(object),0,0); 
		}
        #endregion

        #region Properties
        /// <summary>
        /// Gets the number of rows 
        /// </summary>
        public int Rows
		{
			get{return Data.GetLength(0);}
		}
        /// <summary>
        /// Gets the number of columns
        /// </summary>
        public int Cols
		{
			// This is valid even with zero rows, unlike a count taken from a first row.
			get{return Data.GetLength(1);}
		}
        #endregion

		#region INGridData Members

        /// <summary>
        /// Gets the value of a specific cell
        /// </summary>
        /// <param name="row">Cell row</param>
        /// <param name="col">Cell columns</param>
        /// <returns></returns>
		public object GetValueAt(int row,int col)
		{
			return Data.GetValue(row,col);
		}
        /// <summary>
        /// Sets the value of a specific cell
        /// </summary>
        /// <param name="row">Cells row</param>
        /// <param name="col">Cell column</param>
        /// <param name="value">Value to set</param>
        public void SetValueAt(int row, int col, object value)
		{
			// Array.SetValue takes the value first and then the indices, the reverse of this
			// method's parameters.
			Data.SetValue(value,row,col);
		}

        #endregion

		#region ICloneable Members

        /// <summary>
        /// Gets a clone of this object
        /// </summary>
        /// <returns></returns>
		public object Clone()
		{
			NGridData2 clone = (NGridData2)NCloneHelper.DeepClone(this);
			return clone;
		}
        #endregion
    }
	#endregion
}

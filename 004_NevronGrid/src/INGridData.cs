namespace Nevron.Grid
{
	/// <summary>
	/// The cell values a grid shows, addressed by row and column.
	/// </summary>
	public interface INGridData
	{
		int Rows { get; }
		int Cols { get; }
		object GetValueAt(int row, int col);
		void SetValueAt(int row, int col, object value);
	}
}

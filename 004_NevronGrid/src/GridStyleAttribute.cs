namespace Nevron.Grid
{
	/// <summary>
	/// Keys of an NStyle; each names the style renderer that takes the value.
	/// </summary>
	public enum GridStyleAttribute
	{
		BackgroundFillStyle,
		HorizontalBorderStyle,
		VerticalBorderStyle,
		OuterLeftBorderStyle,
		OuterRightBorderStyle,
		OuterTopBorderStyle,
		OuterBottomBorderStyle,
		Control,
		FontStyle,
		FontSize,
		FontName,
		CellAlignment,
		CellControl
	}

	/// <summary>
	/// How merged cells take part in measuring.
	/// </summary>
	public enum MergeCellsAutoSize
	{
		None,
		ExpandLastCellInRange
	}

	/// <summary>
	/// A cell's place in the merged cells: alone, the top-left cell of a merged range, or covered by
	/// that range.
	/// </summary>
	public enum CellType
	{
		Single,
		Master,
		Covered
	}

	/// <summary>
	/// The grid only stores this mode; no layout reads it.
	/// </summary>
	public enum BoundsMode
	{
	}
}

/*
 * Captures a size change as the old size, the new size, a per-axis difference and a per-axis
 * grow/shrink hint, all computed once in the constructor.
 */
using System.Drawing;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// Describes how a size changes.
	/// </summary>
	public enum SizeHint
	{
		None		= 0,
		Increase	= 1,
		Decrease	= 2
	}

	/// <summary>
	/// Holds information about a resize operation.
	/// </summary>
	public struct NResizeInfo
	{
		public Size OldSize;
		public Size NewSize;
		public SizeHint WidthSizeHint;
		public SizeHint HeightSizeHint;
		public Size Difference;

		public NResizeInfo(Size oldSize, Size newSize)
		{
			OldSize = oldSize;
			NewSize = newSize;
			Difference = new Size(newSize.Width - oldSize.Width, newSize.Height - oldSize.Height);
			// The sign of the difference picks the hint: going from 100x50 to 80x50 gives a
			// Difference of (-20, 0), so the width hint is Decrease and the height hint is None.
			WidthSizeHint = Difference.Width > 0 ? SizeHint.Increase : (Difference.Width < 0 ? SizeHint.Decrease : SizeHint.None);
			HeightSizeHint = Difference.Height > 0 ? SizeHint.Increase : (Difference.Height < 0 ? SizeHint.Decrease : SizeHint.None);
		}
	}
}

/*
 * A value type that carries a tab strip's layout and appearance settings.
 */
using System.Drawing;
using System.Windows.Forms;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// Holds the layout and appearance settings of a tab strip.
	/// </summary>
	public struct NTabInfo
	{
		public NTabInfo(TabAlign align, TabStyle style, NPalette palette)
		{
			// Copies the static Default first, so every field except the three arguments starts
			// from whatever Default holds.
			this = Default;
			Align = align;
			Style = style;
			Palette = palette;
		}

		public TabAlign Align;
		public TabStyle Style;
		public TabFitMode FitMode;
		public TextOrientation TextOrientation;
		public TabTextVisibility TextVisibility;
		public int Height;
		public int FirstTabOffset;
		public int TabSpace;
		public int SelectedTabOffset;
		public int CurveWidth;
		public Size ImageSize;
		public ImageList ImageList;
		public NPalette Palette;
		public bool HotTrack;
		public NTabStrip Parent;
		/// <summary>
		/// This is a mutable static, so changing it changes what later constructor calls start
		/// from.
		/// </summary>
		public static NTabInfo Default;
	}
}

using System.Drawing;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// What a tab needs to measure its text: the graphics, the font and the string format.
	/// </summary>
	public struct NMeasureStringInfo
	{
		public Graphics Graphics;
		public Font Font;
		public StringFormat StringFormat;

		public NMeasureStringInfo(Graphics g, Font font, StringFormat format)
		{
			Graphics = g;
			Font = font;
			StringFormat = format;
		}
	}
}

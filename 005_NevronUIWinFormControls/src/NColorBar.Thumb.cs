using System.Drawing;
using System.Windows.Forms;

namespace Nevron.UI.WinForm.Controls
{
	public partial class NColorBar
	{
		/// <summary>
		/// Draws the thumb: a triangle under the colour rectangle (beside it, for a vertical bar) pointing at the
		/// thumb position, in the text colour of the parent's palette or of the global one.
		/// </summary>
		protected internal virtual void DrawThumb(Graphics g, Rectangle r)
		{
			Point[] points = m_Orientation == Orientation.Horizontal
				? new Point[] { new Point(r.Left, r.Bottom), new Point(r.Right, r.Bottom), new Point(r.Left + r.Width / 2, r.Top) }
				: new Point[] { new Point(r.Right, r.Top), new Point(r.Right, r.Bottom), new Point(r.Left, r.Top + r.Height / 2) };

			NPalette palette = NControlHelper.GetParentPalette(this);
			if (palette == null)
				palette = NUIManager.m_Palette;

			SolidBrush b = NUIRenderer.SharedBrush;
			b.Color = palette.m_ColorTable.m_ControlText.Color;
			g.FillPolygon(b, points);
		}
	}
}

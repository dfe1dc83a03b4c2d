using System.Drawing;
using System.Windows.Forms;

namespace Nevron.UI.WinForm.Controls
{
	public partial class NWaitingBarRenderer
	{
		/// <summary>
		/// Places the moving block of the waiting bar: it starts Position pixels into the client area and is
		/// WaitSize long. The part that runs past the end wraps round to the start as the overlap rectangle,
		/// which is empty otherwise.
		/// </summary>
		protected virtual void GetWaitingRect(NWaitingBarRenderInfo info)
		{
			Rectangle clip = info.ClientRectangle;
			NWaitingBarProperties props = info.Properties;
			bool horizontal = props.m_Orientation == Orientation.Horizontal;
			int length = horizontal ? clip.Width : clip.Height;
			int start = props.m_iWaitPos;
			int size = props.m_iWaitSize;
			int current = System.Math.Max(0, System.Math.Min(size, length - start));
			int overlap = System.Math.Min(length, size - current);

			if (horizontal)
			{
				info.m_WaitingCurrent = new Rectangle(clip.Left + start, clip.Top, current, clip.Height);
				info.m_WaitingOverlap = overlap > 0 ? new Rectangle(clip.Left, clip.Top, overlap, clip.Height) : Rectangle.Empty;
			}
			else
			{
				info.m_WaitingCurrent = new Rectangle(clip.Left, clip.Top + start, clip.Width, current);
				info.m_WaitingOverlap = overlap > 0 ? new Rectangle(clip.Left, clip.Top, clip.Width, overlap) : Rectangle.Empty;
			}
		}
	}
}

using System.Drawing;
using System.Windows.Forms;

namespace Nevron.UI.WinForm.Controls
{
	public partial class NButtonBaseInfo
	{
		/// <summary>
		/// The information of the button: 16x16 images, 4 pixels of padding and a focus rect by default.
		/// </summary>
		public NButtonBaseInfo(ButtonBase parent)
		{
			m_Parent = parent;
			m_OldState = InteractiveState.Default;
			m_ImageSize = new Size(16, 16);
			m_Offset = 4;
			m_bshowFocusRect = m_bshowFocusRectDefault = true;
		}
	}
}

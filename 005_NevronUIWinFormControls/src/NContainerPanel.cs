using System.ComponentModel;
using System.Windows.Forms;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// A double-buffered panel that fills its parent and scrolls its contents: a band's container
	/// panel. The tab strip host uses one, undocked and unscrolled, for its buttons.
	/// </summary>
	[ToolboxItem(false)]
	[EditorBrowsable(EditorBrowsableState.Never)]
	public class NContainerPanel : Panel
	{
		public NContainerPanel()
		{
			SetStyle(ControlStyles.AllPaintingInWmPaint | ControlStyles.DoubleBuffer, true);
			Dock = DockStyle.Fill;
			AutoScroll = true;
		}
	}
}

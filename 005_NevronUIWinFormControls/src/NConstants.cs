/*
 * Holds Win32 window message codes, and one virtual-key code, as compile-time constants, so that
 * message handlers can compare Message.Msg against names instead of raw numbers.
 */
namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// Window message identifiers the controls handle.
	/// </summary>
	internal sealed class NConstants
	{
		/// <summary>
		/// With a private constructor no instance can be created; the members are read only as
		/// constants.
		/// </summary>
		private NConstants()
		{
		}

		public const int WM_DESTROY = 0x0002;
		public const int WM_PAINT = 0x000F;
		public const int WM_ERASEBKGND = 0x0014;
		public const int WM_ACTIVATEAPP = 0x001C;
		public const int WM_WINDOWPOSCHANGING = 0x0046;
		public const int WM_NCDESTROY = 0x0082;
		public const int WM_NCCALCSIZE = 0x0083;
		public const int WM_NCPAINT = 0x0085;
		public const int WM_NCACTIVATE = 0x0086;
		public const int WM_MOUSEMOVE = 0x0200;
		public const int WM_LBUTTONDOWN = 0x0201;
		public const int WM_LBUTTONUP = 0x0202;
		public const int WM_LBUTTONDBLCLK = 0x0203;
		public const int WM_MOUSELEAVE = 0x02A3;
		/// <summary>
		/// The NC messages concern the window's non-client area, its frame and caption, rather than
		/// the client area.
		/// </summary>
		public const int WM_NCMOUSEMOVE = 0x00A0;
		public const int WM_NCLBUTTONDOWN = 0x00A1;
		public const int WM_NCRBUTTONDOWN = 0x00A4;
		public const int WM_KEYDOWN = 0x0100;
		public const int WM_KEYUP = 0x0101;
		public const int WM_CHAR = 0x0102;
		public const int WM_SYSKEYDOWN = 0x0104;
		public const int WM_SYSCHAR = 0x0106;
		public const int WM_SYSCOMMAND = 0x0112;
		public const int WM_RBUTTONDOWN = 0x0204;
		public const int WM_MOUSEWHEEL = 0x020A;
		/// <summary>
		/// This is a virtual-key code, not a message number: the Win32 value for the Alt key.
		/// </summary>
		public const int VKEY_MENU = 0x12;
	}
}

// Stands in for Nevron.Utility.NUser32 and its hook delegates (outside library): the user32 calls the controls make.
// There is no user32 under Mono, so each call does its work through WinForms (the windows are WinForms controls,
// found by Control.FromHandle) or System.Drawing. Calls that WinForms has no equivalent for (window hooks, native
// window procedures, the raw message queue) return the neutral value, so the hooks stay idle.
using System;
using System.Drawing;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Threading;
using System.Windows.Forms;
using System.Windows.Forms.VisualStyles;

namespace Nevron.Utility
{
	public delegate int MessageHookProc(int code, IntPtr wparam, ref Message m);
	public delegate int MouseHookProc(int code, IntPtr wparam, ref NWin32.MOUSEHOOKSTRUCT hook);
	public delegate int LowLevelMouseHookProc(int code, IntPtr wparam, ref NWin32.MSLLHOOKSTRUCT hook);
	public delegate int CallWndProcHookProc(int code, IntPtr wparam, ref NWin32.CWPSTRUCT cwp);
	public delegate int ShellHookProc(int code, IntPtr wparam, IntPtr lparam);
	public delegate int KeyboardHookProc(int code, IntPtr wparam, IntPtr lparam);
	public delegate int WindowProcedure(IntPtr hwnd, int msg, IntPtr wparam, IntPtr lparam);
	public delegate bool EnumThreadWindowsCallback(IntPtr hwnd, IntPtr lparam);

	public static class NUser32
	{
		#region Constants

		public const int AC_SRC_OVER = 0x00;
		public const int AC_SRC_ALPHA = 0x01;
		public const int DT_CALCRECT = 0x0400;
		public const int HTCAPTION = 2;
		public const int MA_NOACTIVATE = 3;
		public const int SW_HIDE = 0;
		public const int SW_SHOWNOACTIVATE = 4;
		public const int WM_MOUSEACTIVATE = 0x0021;
		public const int WM_NCHITTEST = 0x0084;
		public const uint WS_POPUP = 0x80000000;
		public const int WS_EX_TOPMOST = 0x00000008;
		public const int WS_EX_TRANSPARENT = 0x00000020;
		public const int WS_EX_TOOLWINDOW = 0x00000080;
		public const int WS_EX_LAYERED = 0x00080000;
		const int WM_PRINT = 0x0317;

		public enum UpdateLayeredWindowFlags
		{
			ULW_COLORKEY = 0x01,
			ULW_ALPHA = 0x02,
			ULW_OPAQUE = 0x04
		}

		#endregion

		#region Structures

		[StructLayout(LayoutKind.Sequential)]
		public struct MSG
		{
			public IntPtr hwnd;
			public int msg;
			public IntPtr wParam;
			public IntPtr lParam;
			public int time;
			public NWin32.POINT pt;
		}

		[StructLayout(LayoutKind.Sequential)]
		public struct PAINTSTRUCT
		{
			public IntPtr hdc;
			public int fErase;
			public NWin32.RECT rcPaint;
			public int fRestore;
			public int fIncUpdate;
			[MarshalAs(UnmanagedType.ByValArray, SizeConst = 32)]
			public byte[] rgbReserved;
		}

		[StructLayout(LayoutKind.Sequential, Pack = 1)]
		public struct BLENDFUNCTION
		{
			public byte BlendOp;
			public byte BlendFlags;
			public byte SourceConstantAlpha;
			public byte AlphaFormat;
		}

		#endregion

		#region Messages

		/// <summary>
		/// A device context for painting the window's client area; EndPaint releases it.
		/// </summary>
		public static IntPtr BeginPaint(IntPtr hwnd, ref PAINTSTRUCT ps)
		{
			Control c = Control.FromHandle(hwnd);
			if (c == null)
				return IntPtr.Zero;
			Graphics g = c.CreateGraphics();
			ps.hdc = g.GetHdc();
			ps.rcPaint.right = c.ClientSize.Width;
			ps.rcPaint.bottom = c.ClientSize.Height;
			s_PaintGraphics[ps.hdc] = g;
			return ps.hdc;
		}

		public static bool EndPaint(IntPtr hwnd, ref PAINTSTRUCT ps)
		{
			Graphics g;
			if (!s_PaintGraphics.TryGetValue(ps.hdc, out g))
				return false;
			s_PaintGraphics.Remove(ps.hdc);
			g.ReleaseHdc(ps.hdc);
			g.Dispose();
			return true;
		}

		static readonly System.Collections.Generic.Dictionary<IntPtr, Graphics> s_PaintGraphics = new System.Collections.Generic.Dictionary<IntPtr, Graphics>();

		public static int SendMessage(IntPtr hwnd, int msg, int wparam, int lparam)
		{
			return SendMessage(hwnd, msg, new IntPtr(wparam), new IntPtr(lparam));
		}

		/// <summary>
		/// Delivers the message to the window procedure of the control. WM_PRINT into a memory DC draws the control
		/// into the bitmap selected there.
		/// </summary>
		public static int SendMessage(IntPtr hwnd, int msg, IntPtr wparam, IntPtr lparam)
		{
			Control c = Control.FromHandle(hwnd);
			if (c == null)
				return 0;

			if (msg == WM_PRINT)
			{
				bool owned;
				Bitmap bmp = NGdi32.GetBitmap(wparam, out owned);
				if (bmp == null)
					return 0;
				c.DrawToBitmap(bmp, new Rectangle(0, 0, Math.Min(bmp.Width, c.Width), Math.Min(bmp.Height, c.Height)));
				if (owned)
					bmp.Dispose();
				return 0;
			}

			Message m = Message.Create(hwnd, msg, wparam, lparam);
			c.WindowTarget.OnMessage(ref m);
			return (int)m.Result.ToInt64();
		}

		/// <summary>
		/// Makes the window recompute its frame (non-client area), as SetWindowPos with SWP_FRAMECHANGED does.
		/// </summary>
		public static void SendNCCalcSize(IntPtr hwnd)
		{
			Control c = Control.FromHandle(hwnd);
			if (c != null)
				typeof(Control).GetMethod("UpdateStyles", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(c, null);
		}

		/// <summary>
		/// The raw message queue belongs to WinForms here: no message is taken out of it.
		/// </summary>
		public static bool PeekMessage(ref MSG msg, IntPtr hwnd, int filterMin, int filterMax, int remove)
		{
			return false;
		}

		/// <summary>
		/// Lets WinForms process the pending messages itself and returns false with no message taken (msg.msg stays 0).
		/// </summary>
		public static bool GetMessage(ref MSG msg, IntPtr hwnd, int filterMin, int filterMax)
		{
			Application.DoEvents();
			msg = new MSG();
			return false;
		}

		/// <summary>
		/// Waits up to the timeout for input; returns WAIT_TIMEOUT.
		/// </summary>
		public static int MsgWaitForMultipleObjects(int count, int handles, bool waitAll, int milliseconds, int wakeMask)
		{
			Thread.Sleep(Math.Min(milliseconds, 10));
			return 0x102;
		}

		public static bool TranslateMessage(ref MSG msg)
		{
			return false;
		}

		public static int DispatchMessage(ref MSG msg)
		{
			return SendMessage(msg.hwnd, msg.msg, msg.wParam, msg.lParam);
		}

		public static void PostQuitMessage(int exitCode)
		{
			Application.ExitThread();
		}

		#endregion

		#region Hooks and window procedures (idle)

		public static IntPtr SetWindowsHookEx(int hookType, Delegate hook, IntPtr module, int threadId)
		{
			return IntPtr.Zero;
		}

		public static bool UnhookWindowsHookEx(IntPtr hook)
		{
			return false;
		}

		public static int CallNextHookEx<T>(IntPtr hook, int code, IntPtr wparam, ref T lparam)
		{
			return 0;
		}

		public static int CallNextHookEx(IntPtr hook, int code, IntPtr wparam, IntPtr lparam)
		{
			return 0;
		}

		public static IntPtr SetWindowLong(IntPtr hwnd, int index, WindowProcedure proc)
		{
			return IntPtr.Zero;
		}

		public static IntPtr SetWindowLong(IntPtr hwnd, int index, IntPtr value)
		{
			return IntPtr.Zero;
		}

		public static int CallWindowProc(IntPtr proc, IntPtr hwnd, int msg, IntPtr wparam, IntPtr lparam)
		{
			return 0;
		}

		#endregion

		#region Windows

		/// <summary>
		/// GWL_STYLE (-16) and GWL_EXSTYLE (-20) are read from the control's CreateParams.
		/// </summary>
		public static int GetWindowLong(IntPtr hwnd, int index)
		{
			Control c = Control.FromHandle(hwnd);
			if (c == null || (index != -16 && index != -20))
				return 0;
			CreateParams cp = (CreateParams)typeof(Control).GetProperty("CreateParams", BindingFlags.Instance | BindingFlags.NonPublic).GetValue(c, null);
			return index == -16 ? cp.Style : cp.ExStyle;
		}

		public static IntPtr GetParent(IntPtr hwnd)
		{
			Control c = Control.FromHandle(hwnd);
			return c != null && c.Parent != null ? c.Parent.Handle : IntPtr.Zero;
		}

		public static IntPtr GetActiveWindow()
		{
			Form f = Form.ActiveForm;
			return f != null ? f.Handle : IntPtr.Zero;
		}

		/// <summary>
		/// The control of the open forms that has the mouse captured.
		/// </summary>
		public static IntPtr GetCapture()
		{
			foreach (Form f in Application.OpenForms)
			{
				Control c = FindCapture(f);
				if (c != null)
					return c.Handle;
			}
			return IntPtr.Zero;
		}

		static Control FindCapture(Control c)
		{
			if (c.Capture)
				return c;
			foreach (Control child in c.Controls)
			{
				Control found = FindCapture(child);
				if (found != null)
					return found;
			}
			return null;
		}

		public static IntPtr GetFocus()
		{
			for (Control c = Form.ActiveForm; c != null; c = c is ContainerControl ? ((ContainerControl)c).ActiveControl : null)
			{
				if (c.Focused)
					return c.Handle;
			}
			return IntPtr.Zero;
		}

		/// <summary>
		/// Focuses the control of the handle; returns the handle that had the focus.
		/// </summary>
		public static IntPtr SetFocus(IntPtr hwnd)
		{
			IntPtr old = GetFocus();
			Control c = Control.FromHandle(hwnd);
			if (c != null)
				c.Focus();
			return old;
		}

		/// <summary>
		/// The deepest visible control of the open forms under the screen point.
		/// </summary>
		public static IntPtr WindowFromPoint(NWin32.POINT pt)
		{
			Point p = new Point(pt.x, pt.y);
			for (int i = Application.OpenForms.Count - 1; i >= 0; i--)
			{
				Control c = Application.OpenForms[i];
				if (!c.Visible || !c.Bounds.Contains(p))
					continue;
				for (Control child = c; child != null; child = child.GetChildAtPoint(child.PointToClient(p), GetChildAtPointSkip.Invisible))
					c = child;
				return c.Handle;
			}
			return IntPtr.Zero;
		}

		public static bool GetWindowRect(IntPtr hwnd, ref NWin32.RECT rc)
		{
			Control c = Control.FromHandle(hwnd);
			if (c == null)
				return false;
			Rectangle r = c.Parent == null ? c.Bounds : c.Parent.RectangleToScreen(c.Bounds);
			rc.left = r.Left;
			rc.top = r.Top;
			rc.right = r.Right;
			rc.bottom = r.Bottom;
			return true;
		}

		/// <summary>
		/// WinForms keeps no update region that can be read: the rectangle is left empty.
		/// </summary>
		public static bool GetUpdateRect(IntPtr hwnd, ref NWin32.RECT rc, bool erase)
		{
			rc = new NWin32.RECT();
			return false;
		}

		/// <summary>
		/// Maps count points (two for a RECT) from the client area of one window to another's; IntPtr.Zero is the screen.
		/// </summary>
		public static int MapWindowPoints(IntPtr from, IntPtr to, ref NWin32.RECT rc, int count)
		{
			Control cFrom = Control.FromHandle(from);
			Control cTo = Control.FromHandle(to);
			Point p1 = new Point(rc.left, rc.top);
			Point p2 = new Point(rc.right, rc.bottom);
			if (cFrom != null)
			{
				p1 = cFrom.PointToScreen(p1);
				p2 = cFrom.PointToScreen(p2);
			}
			if (cTo != null)
			{
				p1 = cTo.PointToClient(p1);
				p2 = cTo.PointToClient(p2);
			}
			rc.left = p1.X;
			rc.top = p1.Y;
			if (count > 1)
			{
				rc.right = p2.X;
				rc.bottom = p2.Y;
			}
			return 0;
		}

		/// <summary>
		/// SW_HIDE hides the control, any other command shows it. Returns whether it was visible.
		/// </summary>
		public static bool ShowWindow(IntPtr hwnd, int cmd)
		{
			Control c = Control.FromHandle(hwnd);
			if (c == null)
				return false;
			bool wasVisible = c.Visible;
			// A parentless control (not a form) starts with Visible set though its window was never shown,
			// so it is hidden first for the show to take effect.
			if (cmd != SW_HIDE && c.Parent == null && !(c is Form))
				c.Visible = false;
			c.Visible = cmd != SW_HIDE;
			return wasVisible;
		}

		/// <summary>
		/// Shows the control (hides it with AW_HIDE, 0x10000) at once; WinForms has no window animation.
		/// </summary>
		public static bool AnimateWindow(IntPtr hwnd, int time, int flags)
		{
			if (Control.FromHandle(hwnd) == null)
				return false;
			ShowWindow(hwnd, (flags & 0x10000) == 0 ? SW_SHOWNOACTIVATE : SW_HIDE);
			return true;
		}

		/// <summary>
		/// Takes the mouse capture from the control of the open forms that has it.
		/// </summary>
		public static bool ReleaseCapture()
		{
			Control c = Control.FromHandle(GetCapture());
			if (c != null)
				c.Capture = false;
			return true;
		}

		/// <summary>
		/// Whether windows can have drop shadows: the system's drop-shadow setting.
		/// </summary>
		public static bool CanHaveShadow()
		{
			return SystemInformation.IsDropShadowEnabled;
		}

		public static bool EnumThreadWindows(int threadId, EnumThreadWindowsCallback callback, IntPtr lparam)
		{
			foreach (Form f in Application.OpenForms)
			{
				if (f.IsHandleCreated && !callback(f.Handle, lparam))
					return false;
			}
			return true;
		}

		/// <summary>
		/// Shows the bitmap selected into hdcSrc in the window at the given place and size. WinForms has no per-pixel
		/// alpha for a window, so the picture is drawn onto it as it is.
		/// </summary>
		public static bool UpdateLayeredWindow(IntPtr hwnd, IntPtr hdcDst, ref NWin32.POINT dst, ref NWin32.SIZE size, IntPtr hdcSrc, ref NWin32.POINT src, int key, ref BLENDFUNCTION blend, int flags)
		{
			Control c = Control.FromHandle(hwnd);
			bool owned;
			Bitmap bmp = NGdi32.GetBitmap(hdcSrc, out owned);
			if (c == null || bmp == null)
				return false;
			c.Bounds = new Rectangle(dst.x, dst.y, size.cx, size.cy);
			using (Graphics g = c.CreateGraphics())
				g.DrawImage(bmp, -src.x, -src.y);
			if (owned)
				bmp.Dispose();
			return true;
		}

		#endregion

		#region Painting

		public static IntPtr GetDC(IntPtr hwnd)
		{
			return NGdi32.OpenDC(hwnd);
		}

		public static IntPtr GetWindowDC(IntPtr hwnd)
		{
			return NGdi32.OpenDC(hwnd);
		}

		public static int ReleaseDC(IntPtr hwnd, IntPtr hdc)
		{
			return NGdi32.CloseDC(hdc) ? 1 : 0;
		}

		/// <summary>
		/// Draws (or with DT_CALCRECT measures) the text with the font and colour selected into the DC. The DT_ flags
		/// have the values of TextFormatFlags. Returns the height of the text.
		/// </summary>
		public static int DrawText(IntPtr hdc, string text, int count, ref NWin32.RECT rc, int flags)
		{
			NGdi32.DC dc = NGdi32.GetDC(hdc);
			if (count >= 0 && count < text.Length)
				text = text.Substring(0, count);
			TextFormatFlags tff = (TextFormatFlags)(flags & ~DT_CALCRECT);
			Font font = FontFromHandle(dc.Font);

			using (font)
			using (Graphics g = dc.Graphics != null ? null : Graphics.FromHdc(hdc))
			{
				Graphics target = dc.Graphics ?? g;
				if ((flags & DT_CALCRECT) != 0)
				{
					Size s = TextRenderer.MeasureText(target, text, font, new Size(rc.right - rc.left, rc.bottom - rc.top), tff);
					rc.right = rc.left + s.Width;
					rc.bottom = rc.top + s.Height;
					return s.Height;
				}
				Rectangle r = Rectangle.FromLTRB(rc.left, rc.top, rc.right, rc.bottom);
				TextRenderer.DrawText(target, text, font, r, ColorTranslator.FromWin32(dc.TextColor), tff);
				return TextRenderer.MeasureText(target, text, font, r.Size, tff).Height;
			}
		}

		/// <summary>
		/// The font of a font handle. Mono's System.Drawing cannot read a handle back (Font.FromHfont fails), so
		/// there the default font stands in for every handle.
		/// </summary>
		static Font FontFromHandle(IntPtr hfont)
		{
			if (hfont != IntPtr.Zero && s_bFontHandlesReadable)
			{
				try
				{
					return Font.FromHfont(hfont);
				}
				catch (Exception)
				{
					s_bFontHandlesReadable = false;
				}
			}
			return (Font)Control.DefaultFont.Clone();
		}

		static bool s_bFontHandlesReadable = true;

		#endregion

		#region Misc

		public static int GetBitsPerPixel()
		{
			return Screen.PrimaryScreen.BitsPerPixel;
		}

		/// <summary>
		/// The name of the visual style in use, empty when the application draws without one.
		/// </summary>
		public static string GetCurrentTheme()
		{
			return VisualStyleRenderer.IsSupported ? VisualStyleInformation.DisplayName : string.Empty;
		}

		public static int LoWord(IntPtr value)
		{
			return (short)(value.ToInt64() & 0xFFFF);
		}

		public static int HiWord(IntPtr value)
		{
			return (short)((value.ToInt64() >> 16) & 0xFFFF);
		}

		public static int RGB(int r, int g, int b)
		{
			return (r & 0xFF) | ((g & 0xFF) << 8) | ((b & 0xFF) << 16);
		}

		#endregion
	}
}

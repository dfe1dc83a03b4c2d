// Stands in for Nevron.Utility.NUxTheme (outside library): the visual-style (uxtheme) calls. Mono's WinForms draws with
// no visual style, so theme data never opens (IntPtr.Zero) and every call on it returns the failure HRESULT and draws nothing.
using System;

namespace Nevron.Utility
{
	public static class NUxTheme
	{
		const int E_FAIL = unchecked((int)0x80004005);

		public static IntPtr OpenThemeData(IntPtr hwnd, string classList)
		{
			return IntPtr.Zero;
		}

		public static int CloseThemeData(IntPtr theme)
		{
			return E_FAIL;
		}

		public static int DrawThemeBackground(IntPtr theme, IntPtr hdc, int part, int state, ref NWin32.RECT rc, IntPtr clip)
		{
			return E_FAIL;
		}

		public static int DrawThemeParentBackground(IntPtr hwnd, IntPtr hdc, ref NWin32.RECT rc)
		{
			return E_FAIL;
		}

		public static int DrawThemeText(IntPtr theme, IntPtr hdc, int part, int state, string text, int count, int flags, int flags2, ref NWin32.RECT rc)
		{
			return E_FAIL;
		}

		public static int GetThemePartSize(IntPtr theme, IntPtr hdc, int part, int state, ref NWin32.RECT rc, int sizeType, ref NWin32.SIZE size)
		{
			return E_FAIL;
		}

		public static int GetThemeColor(IntPtr theme, int part, int state, int propId, out int color)
		{
			color = 0;
			return E_FAIL;
		}
	}
}

// Stands in for Nevron.Utility.NGdi32 (outside library): the GDI calls the controls make. There is no gdi32 under Mono,
// so each call does its work through System.Drawing: a device context wraps a Graphics (or, for a memory DC, the bitmap
// selected into it), and regions, brushes and bitmaps made here live in a handle table. A call on a GDI object that
// System.Drawing cannot reach (a raster operation, a pattern brush, a region of the system) returns the neutral value.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Windows.Forms;

namespace Nevron.Utility
{
	public static class NGdi32
	{
		public const int BS_SOLID = 0;
		public const int BS_PATTERN = 3;
		public const int PATINVERT = 0x005A0049;
		const int PATCOPY = 0x00F00021;

		[StructLayout(LayoutKind.Sequential)]
		public struct LOGBRUSH
		{
			public int lbStyle;
			public int lbColor;
			public uint lbHatch;
		}

		/// <summary>
		/// A device context: the Graphics it draws on (null for a memory DC) and the objects and text state selected into it.
		/// </summary>
		internal class DC
		{
			public Graphics Graphics;
			public bool Memory;
			public IntPtr Bitmap;
			public IntPtr Font;
			public IntPtr Brush;
			public int TextColor;
			public int BkMode = 2; // OPAQUE
		}

		public static IntPtr CreateCompatibleDC(IntPtr hdc)
		{
			DC dc = new DC();
			dc.Memory = true;
			return Add(dc);
		}

		public static bool DeleteDC(IntPtr hdc)
		{
			return s_Objects.Remove(hdc);
		}

		/// <summary>
		/// The handle is the bitmap's own GDI+ image, which is what an HBITMAP is under libgdiplus, so Image.FromHbitmap
		/// on it copies the bitmap as drawn.
		/// </summary>
		public static IntPtr CreateCompatibleBitmap(IntPtr hdc, int width, int height)
		{
			Bitmap bmp = new Bitmap(Math.Max(width, 1), Math.Max(height, 1));
			FieldInfo native = typeof(Image).GetField("nativeObject", BindingFlags.NonPublic | BindingFlags.Instance);
			if (native == null)
				return Add(bmp);
			IntPtr h = (IntPtr)native.GetValue(bmp);
			s_Objects[h] = bmp;
			return h;
		}

		public static IntPtr CreateRectRgn(int left, int top, int right, int bottom)
		{
			return Add(new Region(Rectangle.FromLTRB(left, top, right, bottom)));
		}

		public static IntPtr CreateBrushIndirect(ref LOGBRUSH lb)
		{
			// a pattern brush names its bitmap by a handle System.Drawing cannot read back
			if (lb.lbStyle != BS_SOLID)
				return IntPtr.Zero;
			return Add(new SolidBrush(ColorTranslator.FromWin32(lb.lbColor)));
		}

		/// <summary>
		/// Combines the regions src1 and src2 into dest. Returns the region kind (1 empty, 2 simple, 3 complex), 0 on error.
		/// </summary>
		public static int CombineRgn(IntPtr dest, IntPtr src1, IntPtr src2, int mode)
		{
			Region r1 = Find(src1) as Region;
			Region r2 = Find(src2) as Region;
			if (!(Find(dest) is Region) || r1 == null || (r2 == null && mode != 5))
				return 0;

			Region r = r1.Clone();
			switch (mode)
			{
				case 1: r.Intersect(r2); break;
				case 2: r.Union(r2); break;
				case 3: r.Xor(r2); break;
				case 4: r.Exclude(r2); break;
			}
			((Region)s_Objects[dest]).Dispose();
			s_Objects[dest] = r;

			using (Matrix m = new Matrix())
			{
				int scans = r.GetRegionScans(m).Length;
				return scans == 0 ? 1 : (scans == 1 ? 2 : 3);
			}
		}

		public static bool DeleteObject(IntPtr handle)
		{
			object o = Find(handle);
			if (o == null || o is DC)
				return false;
			((IDisposable)o).Dispose();
			return s_Objects.Remove(handle);
		}

		/// <summary>
		/// Selects a bitmap, brush or region made here, a bitmap into a memory DC, or else a font. Returns the object it replaces.
		/// </summary>
		public static IntPtr SelectObject(IntPtr hdc, IntPtr handle)
		{
			DC dc = GetDC(hdc);
			object o = Find(handle);
			IntPtr old;

			if (o is Region)
			{
				SelectClipRgn(hdc, handle);
				return new IntPtr(2);
			}
			if (o is Brush)
			{
				old = dc.Brush;
				dc.Brush = handle;
			}
			else if (o is Bitmap || dc.Memory)
			{
				old = dc.Bitmap;
				dc.Bitmap = handle;
			}
			else
			{
				old = dc.Font;
				dc.Font = handle;
			}
			return old;
		}

		public static int SelectClipRgn(IntPtr hdc, IntPtr hrgn)
		{
			Graphics g = GetDC(hdc).Graphics;
			if (g == null)
				return 0;
			if (hrgn == IntPtr.Zero)
			{
				g.ResetClip();
				return 2;
			}
			Region r = Find(hrgn) as Region;
			if (r == null)
				return 0;
			g.Clip = r;
			return 2;
		}

		public static int GetClipBox(IntPtr hdc, ref NWin32.RECT rc)
		{
			Graphics g = GetDC(hdc).Graphics;
			if (g == null)
				return 0;
			Rectangle r = Rectangle.Round(g.ClipBounds);
			rc.left = r.Left;
			rc.top = r.Top;
			rc.right = r.Right;
			rc.bottom = r.Bottom;
			return 2;
		}

		/// <summary>
		/// Paints the rectangle with the selected brush. Only PATCOPY has a System.Drawing equivalent.
		/// </summary>
		public static bool PatBlt(IntPtr hdc, int x, int y, int width, int height, int rop)
		{
			DC dc = GetDC(hdc);
			Brush brush = Find(dc.Brush) as Brush;
			if (rop != PATCOPY || dc.Graphics == null || brush == null)
				return false;
			dc.Graphics.FillRectangle(brush, x, y, width, height);
			return true;
		}

		public static int SetBkMode(IntPtr hdc, int mode)
		{
			DC dc = GetDC(hdc);
			int old = dc.BkMode;
			dc.BkMode = mode;
			return old;
		}

		public static int SetTextColor(IntPtr hdc, int color)
		{
			DC dc = GetDC(hdc);
			int old = dc.TextColor;
			dc.TextColor = color;
			return old;
		}

		#region Handle table

		/// <summary>
		/// Opens a DC on the window (the screen for IntPtr.Zero). The handle is the Graphics' own HDC, so that
		/// Graphics.FromHdc works on it.
		/// </summary>
		internal static IntPtr OpenDC(IntPtr hwnd)
		{
			Control c = Control.FromHandle(hwnd);
			DC dc = new DC();
			dc.Graphics = c != null ? c.CreateGraphics() : Graphics.FromHwnd(hwnd);
			IntPtr hdc = dc.Graphics.GetHdc();
			s_Objects[hdc] = dc;
			return hdc;
		}

		internal static bool CloseDC(IntPtr hdc)
		{
			DC dc = Find(hdc) as DC;
			if (dc == null || dc.Graphics == null)
				return false;
			s_Objects.Remove(hdc);
			dc.Graphics.ReleaseHdc(hdc);
			dc.Graphics.Dispose();
			return true;
		}

		/// <summary>
		/// The state of a DC. A DC not opened here (from Graphics.GetHdc) keeps its state in one loose entry per thread,
		/// which starts afresh whenever another such DC is used.
		/// </summary>
		internal static DC GetDC(IntPtr hdc)
		{
			DC dc = Find(hdc) as DC;
			if (dc != null)
				return dc;
			if (s_LooseDC == null || s_LooseHdc != hdc)
			{
				s_LooseDC = new DC();
				s_LooseHdc = hdc;
			}
			return s_LooseDC;
		}

		/// <summary>
		/// The bitmap selected into a memory DC, made here or by Bitmap.GetHbitmap.
		/// </summary>
		internal static Bitmap GetBitmap(IntPtr hdc, out bool owned)
		{
			DC dc = Find(hdc) as DC;
			owned = false;
			if (dc == null || dc.Bitmap == IntPtr.Zero)
				return null;
			Bitmap bmp = Find(dc.Bitmap) as Bitmap;
			if (bmp != null)
				return bmp;
			owned = true;
			return Image.FromHbitmap(dc.Bitmap);
		}

		internal static object Find(IntPtr handle)
		{
			object o;
			s_Objects.TryGetValue(handle, out o);
			return o;
		}

		static IntPtr Add(object o)
		{
			// odd values far above the small ones: the HDCs of Graphics.GetHdc are aligned pointers under Mono, never odd
			s_NextHandle += 2;
			IntPtr h = new IntPtr(s_NextHandle);
			s_Objects[h] = o;
			return h;
		}

		static readonly Dictionary<IntPtr, object> s_Objects = new Dictionary<IntPtr, object>();
		static int s_NextHandle = 0x7F000001;
		[ThreadStatic]
		static DC s_LooseDC;
		[ThreadStatic]
		static IntPtr s_LooseHdc;

		#endregion
	}
}

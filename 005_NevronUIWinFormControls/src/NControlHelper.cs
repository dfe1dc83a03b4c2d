/*
 * Static helpers for walking and arranging WinForms control trees and for reaching the underlying
 * Win32 windows. Most lookups climb the Parent chain starting from a control's parent, or recurse
 * through Controls depth-first. The palette and renderer lookups search for provider interfaces
 * this way and fall back to the top-level control. Other helpers call user32 through NUser32 to
 * read window styles and rectangles, map coordinates, find the managed control under a point or
 * holding focus, and send WM_SETREDRAW or WM_NCACTIVATE. BeginUpdate and EndUpdate must be paired,
 * since redraw stays off until EndUpdate runs.
 */
using System;
using System.Drawing;
using System.Collections;
using System.Windows.Forms;
using Nevron.Utility;

namespace Nevron.UI.WinForm.Controls
{
	public class NControlHelper
	{
		#region Static Methods
		/// <summary>
		/// Climbs to the ancestor that has no parent; a control without a parent is returned
		/// itself, and null gives null.
		/// </summary>
		public static Control GetTopLevelParent(Control c)
		{
			if (c == null)
			{
				return null;
			}

			Control parent = c.Parent;

			while(parent != null)
			{
				if (parent.Parent == null)
					break;

				parent = parent.Parent;
			}

			if (parent == null)
			{
				parent = c;
			}

			return parent;
		}

		/// <summary>
		/// Only ancestors are tested, not c itself.
		/// </summary>
		public static bool HasParentOfType(Control c, Type t)
		{
			if (c == null)
			{
				return false;
			}

			Control parent = c.Parent;

			while(parent != null)
			{
				if(t.IsInstanceOfType(parent))
					return true;
				parent = parent.Parent;
			}
			
			return false;
		}

		/// <summary>
		/// Checks c against the WindowTypes list at the bottom of the class.
		/// </summary>
		public static bool IsWindow(Control c)
		{
			int count = WindowTypes.Length;
			for (int i = 0; i < count; i++)
			{
				if (WindowTypes[i].IsInstanceOfType(c))
				{
					return true;
				}
			}

			return false;
		}

		public static Rectangle GetDockPaintRect(Control parent, Control c)
        {
            Rectangle boundsOfThis = new Rectangle(0, 0, c.Width, c.Height);
            Rectangle boundsForPaint = c.RectangleToScreen(boundsOfThis);
            Rectangle parentControlBounds = parent.RectangleToClient(boundsForPaint);
            Rectangle virtualScreen = SystemInformation.VirtualScreen;
            
            parentControlBounds.X *= -1;
            parentControlBounds.Y *= -1;
            parentControlBounds.Size = virtualScreen.Size;
            return  virtualScreen;
        }

		/// <summary>
		/// The first INPaletteProvider found among the ancestors below the top level wins; the
		/// top-level control, or c itself if it has no parent, is checked last. A null control gets
		/// the global NUIManager palette, and a chain with no provider gives null.
		/// </summary>
		public static NPalette GetParentPalette(Control c)
		{
			if (c == null)
			{
				return NUIManager.m_Palette;
			}

			Control parent = c.Parent;

			while (parent != null)
			{
				if (parent.Parent == null)
					break;

				if (parent is INPaletteProvider)
				{
					return ((INPaletteProvider)parent).Palette;
				}
				
				parent = parent.Parent;
			}
			
			if (parent == null)
			{
				parent = c;
			}

			if (parent is INPaletteProvider)
			{
				return ((INPaletteProvider)parent).Palette;
			}

			return null;
		}

		/// <summary>
		/// Same search as GetParentPalette, but looking for INRendererProvider, and a null control
		/// gives null.
		/// </summary>
		public static NUIRenderer GetParentRenderer(Control c)
		{
			if (c == null)
			{
				return null;
			}

			Control parent = c.Parent;

			while (parent != null)
			{
				if (parent.Parent == null)
					break;

				if (parent is INRendererProvider)
				{
					return ((INRendererProvider)parent).Renderer;
				}
				
				parent = parent.Parent;
			}
			
			if (parent == null)
			{
				parent = c;
			}

			if (parent is INRendererProvider)
			{
				return ((INRendererProvider)parent).Renderer;
			}
			return null;
		}


		/// <summary>
		/// Prefers the application's active form and otherwise falls back to NUIManager.MainWindow.
		/// </summary>
		public static Control GetActiveControl()
		{
			Form frmActive = Form.ActiveForm;

			if (frmActive != null)
			{
				return frmActive;
			}

			return NUIManager.MainWindow;
		}

		/// <summary>
		/// Computes docked slots the way WinForms does, going from the last child to the first.
		/// Each edge-docked child takes a strip and shrinks the remaining rectangle. For example,
		/// in a 200x100 area a Top child of height 20 followed by a Left child of width 50 leaves
		/// (50,20,150,80) for the fill.
		/// </summary>
		public static void LayoutDockedControls(Control container)
		{
			Rectangle rc = container.DisplayRectangle;
			int left, top, right, bottom;
			left = rc.X;
			top = rc.Y;
			right = rc.X + rc.Width;
			bottom = rc.Y + rc.Height;

			int count = container.Controls.Count;
			int width = 0;
			int height = 0;
			Control middle = null;

			for (int i = count - 1; i >= 0; i--)
			{
				Control c = container.Controls[i];

				width = c.Width;
				height = c.Height;

				switch(c.Dock)
				{
					case DockStyle.Top:
						c.SetBounds(left, top, right - left, height, BoundsSpecified.None);
						top += c.Bounds.Height;
						break;

					case DockStyle.Bottom:
						bottom -= height;
						c.SetBounds(left, bottom, right - left, height, BoundsSpecified.None);
						break;

					case DockStyle.Left:
						c.SetBounds(left, top, width, bottom - top, BoundsSpecified.None);
						left += c.Bounds.Width;
						break;

					case DockStyle.Right:
						right -= width;
						c.SetBounds(right, top, width, bottom - top, BoundsSpecified.None);
						break;

					case DockStyle.Fill:
						if (!(c is MdiClient))
						{
							c.SetBounds(left, top, right - left, bottom - top, BoundsSpecified.None);
						}

						// Only the last Fill child visited, which is the lowest index, is placed
						// again after the loop with the final remaining rectangle; an MdiClient is
						// placed only there.
						middle = c;
						break;
				}
			}

			if (middle != null)
			{
				middle.SetBounds(left, top, right - left, bottom - top, BoundsSpecified.None);
			}
		}

		/// <summary>
		/// Bounds are in the parent's client coordinates; with no parent the source window is the
		/// desktop, so the rectangle is returned as-is.
		/// </summary>
		public static Rectangle BoundsToScreen(Control c)
		{
			Rectangle r = c.Bounds;
			NWin32.RECT rect = new NWin32.RECT();
			
			rect.left = r.X;
			rect.top = r.Y;
			rect.right = rect.left + r.Width;
			rect.bottom = rect.top + r.Height;
			// Maps both corners of the RECT from the parent's window to screen coordinates.
			NUser32.MapWindowPoints(c.Parent != null ? c.Parent.Handle : IntPtr.Zero, IntPtr.Zero, ref rect, 2);

			return Rectangle.FromLTRB(rect.left, rect.top, rect.right, rect.bottom);
		}

		/// <summary>
		/// Reads the WS_HSCROLL bit from the window style; reading Handle creates the window handle
		/// if it does not exist yet.
		/// </summary>
		public static bool HScroll(Control c)
		{
			int dwStyle = NUser32.GetWindowLong(c.Handle, -16 /*GWL_STYLE*/);
			return (dwStyle & 0x00100000 /*WS_HSCROLL*/) == 0x00100000;
		}

		public static bool VScroll(Control c)
		{
			int dwStyle = NUser32.GetWindowLong(c.Handle, -16 /*GWL_STYLE*/);
			return (dwStyle & 0x00200000 /*WS_VSCROLL*/) == 0x00200000;
		}

		/// <summary>
		/// Returns the nearest matching ancestor, excluding child itself.
		/// </summary>
		public static Control GetParentOfType(Control child, Type parentType)
		{
			if (child == null)
			{
				return null;
			}

			Control parent = child.Parent;

			while (parent != null)
			{
				if (parentType.IsInstanceOfType(parent))
				{
					return parent;
				}

				parent = parent.Parent;
			}

			return null;
		}

		/// <summary>
		/// The point is in screen coordinates; the native window under it is resolved to the
		/// nearest window that has a managed Control.
		/// </summary>
		public static Control ControlFromPoint(Point pt)
		{
			NWin32.POINT point = new NWin32.POINT();
			point.x = pt.X;
			point.y = pt.Y;

			IntPtr hWnd = NUser32.WindowFromPoint(point);
			return GetFirstManagedParent(hWnd);
		}

		
		/// <summary>
		/// Walks native parents until Control.FromHandle finds a wrapper, and returns null once the
		/// chain reaches a zero handle.
		/// </summary>
		public static Control GetFirstManagedParent(IntPtr hwnd)
		{
			Control c = Control.FromHandle(hwnd);
			while (c == null)
			{
				hwnd = NUser32.GetParent(hwnd);

				if (hwnd == IntPtr.Zero)
				{
					return null;
				}

				c = Control.FromHandle(hwnd);
			}
			return c;
		}

		public static Control FirstControlFromPoint(Point pt, Type type)
		{
			Control c = ControlFromPoint(pt);
			if (c == null)
			{
				return null;
			}
			// Only ancestors are searched, so the hit control itself is not returned even when it
			// matches type.
			return GetParentOfType(c, type);
		}

		/// <summary>
		/// Searches depth-first; with nested false, only direct children are checked.
		/// </summary>
		public static bool HasChildOfType(Control parent, Type controlType, bool nested)
		{
			if (parent == null)
			{
				return false;
			}

			int count = parent.Controls.Count;
			Control child;
			Control.ControlCollection collection = parent.Controls;

			for (int i = 0; i < count; i++)
			{
				child = collection[i];

				if (controlType.IsInstanceOfType(child))
				{
					return true;
				}

				if (nested)
				{
					bool found = HasChildOfType(child, controlType, nested);
					if (found)
					{
						return true;
					}

				}
			}

			return false;
		}

		public static bool HasVisibleChild(Control parent)
		{
			if (parent == null)
			{
				return false;
			}

			int count = parent.Controls.Count;
			Control child;
			Control.ControlCollection collection = parent.Controls;


			for (int i = 0; i < count; i++)
			{
				child = collection[i];
				
				if(child.Visible)
					return true;
			}

			return false;
		}

		public static void CopyChildControls(Control oldParent, Control newParent)
		{
			Control.ControlCollection col = oldParent.Controls;
			int count = col.Count;
			// The collection is copied into an array first, because adding a control to newParent
			// removes it from oldParent's collection and would shift the indexes.
			Control[] controls = new Control[count];
			col.CopyTo(controls, 0);
			Control c;

			for(int i = 0; i < count; i++)
			{
				c = controls[i];
				newParent.Controls.Add(c);
			}
		}
		
		/// <summary>
		/// Counts every matching ancestor, not just the nearest one.
		/// </summary>
		public static int GetParentTypeOccurances(Control child, Type parentType)
		{
			if (child == null)
			{
				return 0;
			}

			int t = 0;
			Control parent = child.Parent;

			while (parent != null)
			{
				if (parentType.IsInstanceOfType(parent))
				{
					t++;
				}

				parent = parent.Parent;
			}

			return t;
		}

		/// <summary>
		/// Results are in pre-order, so each matching child comes before its matching descendants.
		/// </summary>
		public static ArrayList GetChildrenOfType(Control parent, Type type, bool nested)
		{
			int count = parent.Controls.Count;
			Control c;
			ArrayList list = new ArrayList();
			for(int i = 0; i < count; i++)
			{
				c = parent.Controls[i];

				if (type.IsInstanceOfType(c))
				{
					list.Add(c);
				}

				if (nested)
				{
					list.AddRange(GetChildrenOfType(c, type, true));
				}

			}

			return list;
		}

		/// <summary>
		/// Resolves the Win32 focus window, which may belong to a native child, to the closest
		/// window that has a managed Control.
		/// </summary>
		public static Control GetFocusedControl()
		{
			IntPtr hwndFocus = NUser32.GetFocus();
			
			if (hwndFocus == IntPtr.Zero)
			{
				return null;
			}

			Control c = Control.FromHandle(hwndFocus);
			if (c != null)
			{
				return c;
			}

			for (IntPtr hwndParent = NUser32.GetParent(hwndFocus); hwndParent != IntPtr.Zero;
				hwndParent = NUser32.GetParent(hwndParent))
			{
				c = Control.FromHandle(hwndParent);
				if (c != null)
				{
					return c;
				}
			}

			return null;
		}

		/// <summary>
		/// Depth-first: selects and returns the first control that can be selected, and searches
		/// inside a child only when the child itself cannot be selected.
		/// </summary>
		public static Control ActivateChildControl(Control parent)
		{
			for (int i = 0; i < parent.Controls.Count; i++)
			{
				Control c = parent.Controls[i];

				if (c.CanSelect)
				{
					c.Select();
					return c;
				}

				Control activated = ActivateChildControl(c);
				if (activated != null)
				{
					return activated;
				}
			}
			return null;
		}

		public static Rectangle GetUpdateRect(Control control)
		{
			if (control == null)
			{
				return Rectangle.Empty;
			}
			NWin32.RECT rect = new NWin32.RECT();
			// Gets the pending update rectangle in client coordinates; false asks GetUpdateRect
			// not to erase the background.
			NUser32.GetUpdateRect(control.Handle, ref rect, false);
			return Rectangle.FromLTRB(rect.left, rect.top, rect.right, rect.bottom);
		}

		public static void InvalidateFrame(Control control, Rectangle bounds, int borderWidth)
		{
			if (control == null)
			{
				return;
			}

			// Invalidates only the ring between bounds and bounds inset by borderWidth, children
			// included. For example, bounds (0,0,100,50) with width 2 exclude (2,2,96,46).
			int twiceBorderWidth = 2 * borderWidth;
			Rectangle inner = new Rectangle(bounds.Left + borderWidth, 
				bounds.Top + borderWidth, 
				bounds.Width - twiceBorderWidth, 
				bounds.Height - twiceBorderWidth);

			Region r = new Region(bounds);
			r.Exclude(inner);
			
			control.Invalidate(r, true);
			r.Dispose();
		}

		public static Rectangle GetWindowRect(Control c)
		{
			if (c == null)
			{
				return Rectangle.Empty;
			}
			
			NWin32.RECT rc;
			rc = new NWin32.RECT();

			NUser32.GetWindowRect(c.Handle, ref rc);

			// Converts Win32 left/top/right/bottom to a Rectangle; the values are screen
			// coordinates that include the non-client area.
			return new Rectangle(rc.left, rc.top, rc.right - rc.left, rc.bottom - rc.top);
		}
	
		public static void BeginUpdate(Control c)
		{
			if (c == null)
			{
				return;
			}

			// WM_SETREDRAW with 0 stops the window from redrawing until EndUpdate turns it back
			// on.
			NUser32.SendMessage(c.Handle, 0x000B /*WM_SETREDRAW*/, 0, 0);
		}

		public static void EndUpdate(Control c, bool refresh)
		{
			if (c == null)
			{
				return;
			}

			// Turning redraw back on does not repaint by itself, which is why refresh invalidates
			// the control and its children.
			NUser32.SendMessage(c.Handle, 0x000B /*WM_SETREDRAW*/, -1, 0);
			if (refresh)
			{
				c.Invalidate(true);
			}
		}

		public static void EndUpdate(Control c, Rectangle invalid)
		{
			if (c == null)
			{
				return;
			}

			NUser32.SendMessage(c.Handle, 0x000B /*WM_SETREDRAW*/, -1, 0);
			c.Invalidate(invalid, true);
		}

		public static void NCRefresh(Control c, bool active)
		{
			if (c == null || c.Disposing)
			{
				return;
			}

			// WM_NCACTIVATE with wParam 1 draws the frame as active and with 0 as inactive.
			int f = (active == true) ? 1 : 0;

			// draw the updated window
			NUser32.SendMessage(c.Handle, NConstants.WM_NCACTIVATE, f, 0);
		}

		public static void NCActivate(Control c, bool active)
		{
			if (c == null || c.Disposing)
			{
				return;
			}

			int f = (active == true) ? 1 : 0;
	
			// draw the updated window
			NUser32.SendMessage(c.Handle, NConstants.WM_NCACTIVATE, f, 0);
		}
		#endregion

		#region Fields
		/// <summary>
		/// Types that IsWindow treats as window-like controls; the array is public and static.
		/// </summary>
		public static Type[] WindowTypes = new Type[]{typeof(TextBoxBase), typeof(ListBox), typeof(TreeView), typeof(ListView)};
		#endregion
	}
}

/*
 * Subclasses native windows to intercept Win32 messages for command bar forms, hosted controls,
 * bordered controls, MDI menus and the spin buttons of a numeric up-down control. Each class hooks
 * a window through NativeWindow, handles a few messages itself and passes the rest to the default
 * window procedure. Several classes call ReleaseHandle on destroy before default processing, which
 * detaches the subclass as the window goes away. BorderNativeWindow reserves a non-client border
 * and paints it, while SpinNativeWindow repaints the buttons and forwards mouse input to its
 * NNumericUpDown.
 */
using System;
using System.Drawing;
using System.Runtime.InteropServices;
using System.Windows.Forms;

namespace Nevron.UI.WinForm.Controls
{
	#region CommandBarsFormNativeWindow
	internal class CommandBarsFormNativeWindow : NativeWindow
	{
		#region Constructors

		internal CommandBarsFormNativeWindow(NCommandBarsManager manager)
		{
			m_Manager = manager;
			m_AllowDeactivate = true;
		}
		#endregion

		#region Overrides
		protected override void WndProc(ref Message m)
		{
			switch (m.Msg)
			{
				case NConstants.WM_DESTROY:
					this.ReleaseHandle ();
					base.WndProc (ref m);
					break;

				case NConstants.WM_NCACTIVATE:
					// A nonzero wParam tells the default handler to draw the caption as active, so
					// the form keeps its active look while m_AllowDeactivate is false.
					if (!m_AllowDeactivate)
						m.WParam = new IntPtr (1);
					base.WndProc (ref m);
					break;
					
				case NConstants.WM_ACTIVATEAPP :
					// Menus are closed on every application activation change, whether the
					// application is gaining or losing focus.
					m_Manager.CloseMenus (true);
					base.WndProc (ref m);
					break;

				default:
					base.WndProc (ref m);
					break;
			}
		}
		#endregion

		#region Fields
		internal NCommandBarsManager	m_Manager;
		internal bool					m_AllowDeactivate;
		#endregion
	}
	#endregion

	#region ControlHostNativeWindow
	internal class ControlHostNativeWindow : NativeWindow
	{
		#region Constructors

		internal ControlHostNativeWindow(NControlHostCommand comm)
		{
			this.m_Command = comm;
		}
		#endregion

		#region Overrides

		/// <summary>
		/// Destroy is checked first, so the handle is released even while the command is disposing.
		/// All other messages are dropped during disposal, and they are also dropped when
		/// FilterControlMessage returns true. The design-mode outline is drawn only after default
		/// painting, so it sits on top of the control's own drawing.
		/// </summary>
		protected override void WndProc(ref Message m)
		{
			// check if message is destroy
			if (m.Msg == NConstants.WM_DESTROY)
			{
				this.ReleaseHandle ();
				base.WndProc (ref m);
				return;
			}

			// check if command is disposing
			if (this.m_Command.m_bDisposing)
				return;

			// filter the message
			bool bFilter = this.m_Command.FilterControlMessage (ref m);
			if (bFilter)
				return;

			// call the default wnd proc
			base.WndProc (ref m);

			// draw tracker
			if (this.m_Command.m_bDesignMode && this.m_Command.m_Control != null)
			{
				System.Drawing.Graphics g = null;
				switch(m.Msg)
				{
					case NConstants.WM_PAINT:
						g = this.m_Command.m_Control.CreateGraphics ();
						Pen pen = new Pen (SystemColors.ControlText, 2);
						Rectangle rect = this.m_Command.m_Control.ClientRectangle;
						// The rectangle is inset by one pixel on each side so the two-pixel pen
						// stays inside the client area; for a 100x50 client, the outline is drawn
						// at (1,1,98,48).
						rect.X += 1;
						rect.Y += 1;
						rect.Width-= 2;
						rect.Height-= 2;
						g.DrawRectangle (pen, rect);
						g.Dispose ();
						break;
				}
			}
		}
		#endregion

		#region Fields
		internal NControlHostCommand m_Command;
		#endregion
	}
	#endregion

	#region BorderNativeWindow
	internal class BorderNativeWindow : NativeWindow
	{
		#region Constructors

		internal BorderNativeWindow(Control c)
		{
			this.m_Control = c;

			this.m_BorderWidth = 0;
			m_Active = true;
		}
		#endregion

		#region Overrides

		protected override void WndProc(ref Message m)
		{
			// With no control left to serve, the subclass detaches itself on the first message it
			// sees.
			if (this.m_Control == null)
			{
				this.ReleaseHandle ();
				base.WndProc (ref m);
				return;
			}

			switch(m.Msg)
			{
				case NConstants.WM_WINDOWPOSCHANGING:
					if (this.m_BorderWidth == 0)
					{
						base.WndProc (ref m);
						return;
					}
					Nevron.Utility.NWin32.WINDOWPOS wp = (Nevron.Utility.NWin32.WINDOWPOS)m.GetLParam (typeof (Nevron.Utility.NWin32.WINDOWPOS));
					// Setting SWP_FRAMECHANGED makes each move or resize trigger a fresh
					// WM_NCCALCSIZE, so the border width is reapplied. StructureToPtr writes the
					// edited struct back into the message memory.
					if ((wp.flags & SWP_FRAMECHANGED) == 0)
						wp.flags |= SWP_FRAMECHANGED;
					Marshal.StructureToPtr (wp, m.LParam, true);
					base.WndProc (ref m);
					return;

				case NConstants.WM_DESTROY:
					this.ReleaseHandle ();
					base.WndProc (ref m);
					return;

				case NConstants.WM_NCCALCSIZE:
					// A zero wParam means lParam points to a plain RECT rather than
					// NCCALCSIZE_PARAMS, so the struct is only read when wParam is nonzero.
					if (m.WParam.ToInt32 () == 0 || this.m_BorderWidth == 0)
					{
						base.WndProc (ref m);
						return;
					}

					Nevron.Utility.NWin32.NCCALCSIZE_PARAMS nccp = (Nevron.Utility.NWin32.NCCALCSIZE_PARAMS)m.GetLParam (typeof (Nevron.Utility.NWin32.NCCALCSIZE_PARAMS));
					// The client rectangle shrinks by the border width on each side; with a width
					// of 2 and a window spanning 0..100 horizontally, the client spans 2..98.
					nccp.rgc1.left   += this.m_BorderWidth;
					nccp.rgc1.right  -= this.m_BorderWidth;
					nccp.rgc1.top    += this.m_BorderWidth;
					nccp.rgc1.bottom -= this.m_BorderWidth;
					Marshal.StructureToPtr (nccp, m.LParam, true);
					base.WndProc (ref m);
					return;

				case NConstants.WM_NCPAINT:
					if (this.m_BorderWidth == 0)
					{
						base.WndProc (ref m);
						return;
					}
					// Default non-client painting runs first, and the border is then drawn over it
					// through the whole-window DC.
					base.WndProc (ref m);
					IntPtr hDC = Nevron.Utility.NUser32.GetWindowDC (m.HWnd);
					Graphics g = Graphics.FromHdc (hDC);
					// A renderer provider takes precedence over the palette path; if its Renderer
					// is not an NControlRenderer, no border is drawn.
					if (this.m_Control is INRendererProvider)
					{
						NControlRenderer renderer = ((INRendererProvider)this.m_Control).Renderer as NControlRenderer;
						if (renderer != null)
							renderer.DrawParentBorder (g);
					}
					else
						this.DrawBorder (g);
					g.Dispose ();
					Nevron.Utility.NUser32.ReleaseDC (m.HWnd, hDC);
					return;

				case NConstants.WM_NCDESTROY:
					this.ReleaseHandle ();
					base.WndProc (ref m);
					return;

				default:
					base.WndProc (ref m);
					return;
			}
		}
		#endregion

		#region Methods

		/// <summary>
		/// Draws only for controls that supply a palette. Width and height are reduced by one
		/// because DrawRectangle covers x through x+width inclusive.
		/// </summary>
		internal void DrawBorder (Graphics g)
		{
			if (!(this.m_Control is INPaletteProvider))
				return;

			NPalette palette = ((INPaletteProvider)this.m_Control).Palette;

			Color c1 = palette.m_ColorTable.m_ControlDark.Color;
			Color c2 = palette.m_ColorTable.m_Control.Color;

			Rectangle rect = new Rectangle (0, 0, m_Control.Width, m_Control.Height);
			rect.Width -= 1;
			rect.Height -= 1;

			BorderStyle3D style = BorderStyle3D.Flat;
			// With the XP theme in use, only a sunken 3D border is drawn; other styles add an
			// inner control-colored frame one pixel inside the 3D border.
			if (palette.IsXPThemeEnabled)
			{
				if (palette.m_UseThemes)
				{
					style = BorderStyle3D.Sunken;
					NUIRenderer.DrawBorder3D (g, rect, style, c2, c1);
					return;
				}
			}
			else if (palette.m_Style3D == Style3D.Light3D)
				style = BorderStyle3D.SunkenOuter;

			// The inner frame is drawn one pixel in, and the rectangle is then restored so the 3D
			// border lands on the outer edge.
			rect.Inflate (-1, -1);
			Pen pen = new Pen (palette.m_ColorTable.m_Control.Color);
			g.DrawRectangle (pen, rect);
			pen.Dispose ();
			rect.Inflate (1, 1);
			NUIRenderer.DrawBorder3D (g, rect, style, c2, c1);
		}
		#endregion

		#region Fields
		private const int	SWP_FRAMECHANGED = 0x0020;

		internal bool		m_Active;
		internal int		m_BorderWidth;
		internal Control	m_Control;
		#endregion
	}
	#endregion

	#region MdiMenuNativeWindow
	internal class MdiMenuNativeWindow : NativeWindow
	{
		internal MdiMenuNativeWindow (Control c)
		{
			// The control's handle is subclassed as soon as this object is constructed.
			this.AssignHandle (c.Handle);
		}

		protected override void WndProc(ref Message m)
		{
			switch (m.Msg)
			{
				// These two message ids are swallowed without any default processing.
				case 0x230 :
					return;
				case 0x234 :
					return;
			}
			base.WndProc (ref m);
		}
	}
	#endregion

	#region SpinNativeWindow
	/// <summary>
	/// Paints the spin buttons of a numeric up-down control.
	/// </summary>
	internal class SpinNativeWindow : NativeWindow 
	{
		internal SpinNativeWindow (NNumericUpDown parent)
		{
			m_Parent = parent;
			// The first child of the parent is taken as the spin-button control, and reading its
			// Handle creates the handle if needed.
			m_Control = m_Parent.Controls[0];
			AssignHandle(m_Control.Handle);
		}

		protected override void WndProc(ref Message m)
		{
			NPalette palette = m_Parent.m_Renderer.m_Palette;
			bool draw3D = palette.IsXPThemeEnabled;

			// When the XP theme is enabled, every message, including painting, goes to the default
			// procedure.
			if (draw3D)
			{
				base.WndProc (ref m);
				return;
			}

			switch(m.Msg)
			{
				case NConstants.WM_PAINT :

					Nevron.Utility.NUser32.PAINTSTRUCT ps = new Nevron.Utility.NUser32.PAINTSTRUCT ();
					// BeginPaint and EndPaint validate the update region so the paint is not
					// requested again, and the zero result marks it as handled.
					IntPtr hdc = Nevron.Utility.NUser32.BeginPaint (m.HWnd, ref ps);
					Graphics g = Graphics.FromHdc (hdc);
					g.Clear (m_Parent.m_Renderer.m_Palette.m_ColorTable.m_Control.Color);

					m_Parent.m_Renderer.DrawButton (g, m_Parent.m_UpButton);
					m_Parent.m_Renderer.DrawButton (g, m_Parent.m_DownButton);
					
					g.Dispose ();
					Nevron.Utility.NUser32.EndPaint (m.HWnd, ref ps);
					m.Result = IntPtr.Zero;

					break;

				case NConstants.WM_DESTROY :

					ReleaseHandle ();
					base.WndProc (ref m);
					break;
				case NConstants.WM_MOUSEMOVE :

					// Client coordinates are taken from the low and high words of lParam.
					int x = Nevron.Utility.NUser32.LoWord(m.LParam);
					int y = Nevron.Utility.NUser32.HiWord(m.LParam);

					MouseEventArgs mouseEventArgs = new MouseEventArgs (MouseButtons.None, 1, x, y, 0);
					m_Parent.OnSpinMouseMove (m_Control, mouseEventArgs);

					base.WndProc (ref m);
					break;

				case NConstants.WM_LBUTTONDOWN :

					x = Nevron.Utility.NUser32.LoWord(m.LParam);
					y = Nevron.Utility.NUser32.HiWord(m.LParam);

					mouseEventArgs = new MouseEventArgs (MouseButtons.Left, 1, x, y, 0);
					m_Parent.OnSpinMouseDown (m_Control, mouseEventArgs);

					base.WndProc (ref m);
					break;

				case NConstants.WM_LBUTTONUP :

					x = Nevron.Utility.NUser32.LoWord(m.LParam);
					y = Nevron.Utility.NUser32.HiWord(m.LParam);

					mouseEventArgs = new MouseEventArgs (MouseButtons.Left, 1, x, y, 0);
					m_Parent.OnSpinMouseUp (m_Control, mouseEventArgs);

					base.WndProc (ref m);
					break;

				case NConstants.WM_LBUTTONDBLCLK :

					x = Nevron.Utility.NUser32.LoWord(m.LParam);
					y = Nevron.Utility.NUser32.HiWord(m.LParam);

					// A double click is forwarded as a mouse down with a click count of 2, so the
					// second click of a quick pair still presses a button.
					mouseEventArgs = new MouseEventArgs (MouseButtons.Left, 2, x, y, 0);
					m_Parent.OnSpinMouseDown (m_Control, mouseEventArgs);

					base.WndProc (ref m);
					break;

				case NConstants.WM_MOUSELEAVE:

					m_Parent.OnSpinMouseLeave (m_Control, EventArgs.Empty);
					base.WndProc (ref m);
					break;

				case NConstants.WM_ERASEBKGND :
                
					// Background erasing is skipped, since WM_PAINT clears the area with the
					// control color anyway.
					m.Result = IntPtr.Zero;
					break;
				default :
					base.WndProc (ref m);
					break;
			}
		}

		internal NNumericUpDown m_Parent;
		internal Control			m_Control;
	}
	#endregion
}

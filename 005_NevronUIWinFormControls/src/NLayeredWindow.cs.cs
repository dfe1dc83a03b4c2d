using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using System.Security.Permissions;
using Nevron.Utility;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// A top level layered window that displays its background image with per pixel alpha.
	/// </summary>
	[ToolboxItem(false)]
	public class NLayeredWindow : Control
	{
		#region Fields

		internal bool			m_bMoveable;
		internal bool			m_bTransparent;
		internal bool			m_bTopMost;
		internal bool			m_bApplyNewBackgroundImage;
		
		#endregion
		
		#region Constructors

		/// <summary>
		/// Initializes a new instance of the <see cref="NLayeredWindow"/> class.
		/// </summary>
		public NLayeredWindow()
		{        
			// Layered windows need Windows 2000 or later; construction fails on earlier systems.
			if (!NUISystem.IsWin2KOrLater)
				throw new Exception("Current OS does not support layered windows...");
			
			// our own painting
			SetStyle(ControlStyles.UserPaint, true);

			// Support for redraw with the use of the Invalidate method
			SetStyle(ControlStyles.UserPaint | ControlStyles.DoubleBuffer 
				| ControlStyles.AllPaintingInWmPaint, true);
			SetStyle(ControlStyles.ResizeRedraw, true);

			// defaults
			m_bMoveable = false;
			m_bTransparent = false;
			m_bTopMost = false;
		}

		#endregion
		
		#region Create Params Override

		protected override CreateParams CreateParams
		{
			get
			{
				// A fresh CreateParams with no parent makes this an owner-less popup, whatever the
				// base control would set.
				CreateParams cp = new CreateParams();
				cp.Parent = IntPtr.Zero;
				cp.Style = unchecked((int)NUser32.WS_POPUP);
				// WS_EX_LAYERED is required for UpdateLayeredWindow; the tool window style keeps
				// it off the taskbar.
				cp.ExStyle = NUser32.WS_EX_TOOLWINDOW | NUser32.WS_EX_LAYERED;

				// For the topmost window
				if (m_bTopMost)
					cp.ExStyle |= NUser32.WS_EX_TOPMOST;

				// For transparant windows
				if (m_bTransparent)
					cp.ExStyle |= NUser32.WS_EX_TRANSPARENT;
				
				return cp;
			}
		}
		#endregion

		#region Event Overrides

		/// <summary>
		/// Painting is empty because the content is pushed through UpdateLayeredWindow, not
		/// WM_PAINT.
		/// </summary>
		protected override void OnPaint(PaintEventArgs e)
		{
		}

		protected override void OnPaintBackground(PaintEventArgs pevent)
		{
		}

		public override Image BackgroundImage
		{
			set
			{
				base.BackgroundImage = value;

				// Marks the image as pending so the next ShowWindow resizes the window and pushes
				// the new bitmap.
				m_bApplyNewBackgroundImage = true;
			}
		}

		/// <summary>
		/// Prevents activation on mouse clicks and lets a moveable window be dragged.
		/// </summary>
		protected override void WndProc(ref Message m)
		{
			switch (m.Msg)
			{
				case NUser32.WM_MOUSEACTIVATE:	// very important - do not activate
					// Clicks never activate this window, so focus stays in the window that had it.
					m.Result = (IntPtr)NUser32.MA_NOACTIVATE;
					break;
				case NUser32.WM_NCHITTEST:
					if (m_bMoveable) // pass WM_NCHIT test back to OS - will drag window then...
						m.Result = (IntPtr)NUser32.HTCAPTION;
					break;
				default:
					base.WndProc(ref m);
					break;
			}
		}

		#endregion

		#region Window Position

		/// <summary>
		/// Makes the window visible and positions it at the specified location.
		/// </summary>
		public virtual void ShowWindow(Point screenLocation)
		{
			Image backgroundImage = BackgroundImage;

			if(backgroundImage == null)
				return;
			
			// This is a little weird. By default, height is 0. If there's 
			// no background image, the window will not draw and will have a height of 0.
			// If the width of the balloon is 0, I assume that it was not shown.
			if(Size == Size.Empty || !Visible)
				// shows the window withou activating it (SW_SHOWNOACTIVATE)
				NUser32.ShowWindow(Handle, 4); 
			
			Location = screenLocation;
			
			// Without a new image only the position changes; the bitmap already on screen is kept.
			if(m_bApplyNewBackgroundImage == false)
				return;
			
			// The size must be set before UpdateWindow, which builds its bitmap from Width and
			// Height.
			Size = backgroundImage.Size;
			
			UpdateWindow();
			
			m_bApplyNewBackgroundImage = false;
		}

		#endregion

		#region Graphics

		protected virtual void PaintWindow(Graphics g, Bitmap graphicsBitmap)
		{
			Image backgroundImage = BackgroundImage;

			if (backgroundImage == null)
				return;

			g.DrawImage(backgroundImage, 0, 0, backgroundImage.Width, backgroundImage.Height);
		}

		internal void UpdateWindow()
		{
			// A 32 bit ARGB bitmap keeps the per pixel alpha that UpdateLayeredWindow blends with.
			Bitmap graphicsBitmap = new Bitmap(Width, Height, System.Drawing.Imaging.PixelFormat.Format32bppArgb);
			Graphics g = Graphics.FromImage(graphicsBitmap);
			
			PaintWindow(g, graphicsBitmap);

			SetBitmap(graphicsBitmap);

			g.Dispose();
			graphicsBitmap.Dispose();
		}
	
		internal void SetBitmap(Bitmap bmp)
		{
			Point start = Location;
			
			IntPtr screenDC = NUser32.GetDC(System.IntPtr.Zero);
			IntPtr memDC = NGdi32.CreateCompatibleDC(screenDC);
			// Passing a fully transparent background color keeps the alpha channel in the GDI
			// bitmap.
			IntPtr hBmp = bmp.GetHbitmap(Color.FromArgb(0));
			IntPtr oldBmp = NGdi32.SelectObject(memDC, hBmp);

			NWin32.SIZE size = new NWin32.SIZE();
			size.cx = Width;
			size.cy = Height;

			NWin32.POINT pointSource = new NWin32.POINT();
			pointSource.x = 0;
			pointSource.y = 0;
			NWin32.POINT topPos = new NWin32.POINT();
			topPos.x = start.X;
			topPos.y = start.Y;

			NUser32.BLENDFUNCTION blend = new NUser32.BLENDFUNCTION();
			blend.BlendOp = NUser32.AC_SRC_OVER;
			blend.SourceConstantAlpha = (byte) 255; // constant for all pixels, use 255 for per-pixel only
			blend.AlphaFormat = NUser32.AC_SRC_ALPHA; // 32bpp format is BGRA instead of RGBA
			blend.BlendFlags = 0;

			// updates the window with the new bitmap
			NUser32.UpdateLayeredWindow(Handle, screenDC, ref topPos, ref size, memDC, ref pointSource, new Int32(), ref blend, (int)NUser32.UpdateLayeredWindowFlags.ULW_ALPHA);

			// The old bitmap is selected back before the DC and bitmap are deleted, so no object
			// is freed while selected.
			NGdi32.SelectObject(memDC, oldBmp);
			NUser32.ReleaseDC(IntPtr.Zero, screenDC);
			NGdi32.DeleteObject(hBmp);
			NGdi32.DeleteDC(memDC);
		}

		#endregion
		
		#region Properties

		public virtual bool Moveable
		{
			get
			{
				return m_bMoveable;
			}
			set
			{
				m_bMoveable = value;
			}
		}

		public virtual bool Transparent
		{
			get
			{
				return m_bTransparent;
			}
			set
			{
				if (m_bTransparent == value)
					return;
				
				m_bTransparent = value;

				RecreateHandle();
			}
		}

		public virtual bool TopMost
		{
			get
			{
				return m_bTopMost;
			}
			set
			{
				if (m_bTopMost == value)
					return;

				m_bTopMost = value;

				RecreateHandle();
			}
		}

		#endregion
	}
}

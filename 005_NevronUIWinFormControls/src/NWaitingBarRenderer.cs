/*
 * Paints a waiting bar through three calls: border, background and moving rectangle. The
 * background is filled with the palette's dark control color. When the Windows default scheme is
 * themed and a window handle exists, the PROGRESS theme is drawn over the client area.
 * DrawWaitingRect first calls GetWaitingRect on the render info and then paints m_WaitingCurrent,
 * plus m_WaitingOverlap when that is not empty. The themed path uses theme parts; otherwise a
 * solid fill or a gradient is chosen by the properties' Style. NWaitingBarRenderInfo carries the
 * rectangles and the properties the renderer reads.
 */
namespace Nevron.UI.WinForm.Controls
{
	#region NWaitingBarRenderer
	/// <summary>
	/// Summary description for NWaitingBarRenderer.
	/// </summary>
	public partial class NWaitingBarRenderer : NUIRenderer
	{
		#region Constructors

		public NWaitingBarRenderer()
		{}


		#endregion

		#region Methods

		public virtual void DrawBorder(System.Drawing.Graphics g, NWaitingBarRenderInfo info)
		{
			System.Drawing.Rectangle r = info.m_RawBorderBounds;

			// GDI+ outlines span Width+1 by Height+1 pixels, so shrinking by one keeps the right
			// and bottom edges inside the raw bounds.
			r.Width--;
			r.Height--;

			System.Drawing.Color color = info.BorderColor;
			DrawBorder3D(g, r, info.BorderStyle, color, color);
		}
		public virtual void DrawBackground(System.Drawing.Graphics g, NWaitingBarRenderInfo info)
		{
			// Theming applies only when the scheme is WindowsDefault and themes are enabled.
			bool draw_themed = base.m_Palette.m_Scheme == ColorScheme.WindowsDefault && base.m_Palette.m_ThemeEnabled;

			// The flat fill always happens and is the only background when theming is off or there
			// is no handle, since theme drawing needs a window handle.
			g.Clear(m_Palette.m_ColorTable.m_ControlDark.Color);

			// theme rendering
			if (draw_themed && info.ControlHandle != System.IntPtr.Zero)
				DrawThemeBackground(info.ControlHandle, "PROGRESS", g, 
									1, 1, 
									info.ClientRectangle);
		}
		public virtual void DrawWaitingRect(System.Drawing.Graphics g, NWaitingBarRenderInfo info)
		{
			GetWaitingRect(info);
			bool draw_themed = base.m_Palette.m_Scheme == ColorScheme.WindowsDefault && base.m_Palette.m_ThemeEnabled;

			if (draw_themed)
			{
				DrawWaitingRectWinDef(g, info);
			}
			else
			{
				// Any style other than Gradient or Solid draws no waiting rectangle.
				switch(info.Properties.m_Style)
				{
					case ProgressBarStyle.Gradient:
						DrawWaitingRectGradient(g, info);
						break;
					case ProgressBarStyle.Solid:
						DrawWaitingRectSolid(g, info);
						break;
				}
			}

		}
		// draw helpers
		protected virtual void DrawWaitingRectSolid(System.Drawing.Graphics g, NWaitingBarRenderInfo info)
		{
			// Reuses the base renderer's shared brush by recoloring it on each call.
			m_Brush.Color = GetWaitingColor();

			g.FillRectangle(m_Brush, info.m_WaitingCurrent);

			if (info.m_WaitingOverlap != System.Drawing.Rectangle.Empty)
				g.FillRectangle(m_Brush, info.m_WaitingOverlap);
		}
		protected virtual void DrawWaitingRectGradient(System.Drawing.Graphics g, NWaitingBarRenderInfo info)
		{
            System.Drawing.Rectangle r = info.m_WaitingCurrent;
            System.Drawing.Rectangle overlap = info.m_WaitingOverlap;

			System.Drawing.Rectangle clip = info.ClientRectangle;

			int roomSize = 0;
			System.Drawing.Rectangle overlapClipRect;

			System.Drawing.Drawing2D.ColorBlend blend = GetBlend();
			System.Drawing.Drawing2D.LinearGradientBrush brush = null;

			// draw main gradient rect
			switch(info.Properties.m_Orientation)
			{
				case System.Windows.Forms.Orientation.Horizontal:

					// The gradient length is capped by the client size. For example, a
					// 20-pixel-wide client with WaitSize 30 gives roomSize 20, so the brush spans
					// 20 pixels from the current rectangle's left edge.
					roomSize = System.Math.Min(clip.Width, info.Properties.m_iWaitSize);
					// A zero-width current piece gets no brush and is not drawn.
					if (r.Width != 0)
					{
						r.Width = roomSize;
						brush = new System.Drawing.Drawing2D.LinearGradientBrush(r, System.Drawing.Color.Empty,
											System.Drawing.Color.Empty, 0f);
					}
					break;

				case System.Windows.Forms.Orientation.Vertical:
					roomSize = System.Math.Min(clip.Height, info.Properties.m_iWaitSize);
					if (r.Height != 0)
					{
						r.Height = roomSize;
						brush = new System.Drawing.Drawing2D.LinearGradientBrush(r, System.Drawing.Color.Empty,
														System.Drawing.Color.Empty, 90);
					}
					break;
			}

			if (brush != null)
			{ 
				brush.InterpolationColors = blend;
				// Fills the real current rectangle with a brush laid out over roomSize, so a piece
				// clipped at an edge shows only part of the gradient.
				g.FillRectangle(brush, info.m_WaitingCurrent);
				brush.Dispose();
			}


			brush = null;

			// draw the overlap rectangle
			switch (info.Properties.m_Orientation)
			{
				case System.Windows.Forms.Orientation.Horizontal:
					// With no overlap piece the method ends here.
					if (overlap.Width == 0)
							return;

					// The overlap brush ends at the overlap's right edge and runs backwards (180
					// degrees) across roomSize pixels, using the current rectangle's top and
					// height.
					overlapClipRect = new System.Drawing.Rectangle(overlap.Right - roomSize, r.Top,
																			roomSize, r.Height);

					brush = new System.Drawing.Drawing2D.LinearGradientBrush(overlapClipRect,
																			System.Drawing.Color.Empty,
																			System.Drawing.Color.Empty,
																			180);
					break;


				case System.Windows.Forms.Orientation.Vertical:
					if (overlap.Height == 0)
						return;

					overlapClipRect = new System.Drawing.Rectangle(r.Left, overlap.Bottom - roomSize,
																		r.Width, roomSize);

					brush = new System.Drawing.Drawing2D.LinearGradientBrush(overlapClipRect,
																			System.Drawing.Color.Empty,
																			System.Drawing.Color.Empty,270);
					break;
			}

			brush.InterpolationColors = blend;
			g.FillRectangle(brush, overlap);
			brush.Dispose();
		}
		protected virtual void DrawWaitingRectWinDef(System.Drawing.Graphics g, NWaitingBarRenderInfo info)
		{
			// Without a handle the themed path draws nothing for the moving rectangle.
			if (info.ControlHandle == System.IntPtr.Zero)
				return;

			// Horizontal and vertical bars use different part numbers of the PROGRESS theme class.
			int iPart = 0;

			switch(info.Properties.m_Orientation)
			{

				case System.Windows.Forms.Orientation.Horizontal:
					iPart = 3;
					break;
				case System.Windows.Forms.Orientation.Vertical:
					iPart = 4;
					break;
			}
			DrawThemeBackground(info.ControlHandle, "PROGRESS", g, 
									iPart, 1, 
									info.m_WaitingCurrent);

			if (info.m_WaitingOverlap != System.Drawing.Rectangle.Empty)
				DrawThemeBackground(info.ControlHandle, "PROGRESS", g, 
									iPart, 1, 
									info.m_WaitingOverlap);

		}
		// helper for drawing
		protected virtual System.Drawing.Drawing2D.ColorBlend GetBlend()
		{
			System.Drawing.Drawing2D.ColorBlend blend = new System.Drawing.Drawing2D.ColorBlend();
			float[] f = new float[3];

			// There are three stops: the dark control color at both ends and the waiting color at
			// the middle, so each piece fades in and back out.
			f[0] = 0; f[1] = 0.5f; f[2] = 1;

			System.Drawing.Color waitingColor = GetWaitingColor();
			System.Drawing.Color overlapColor = m_Palette.m_ColorTable.m_ControlDark.Color;


			System.Drawing.Color c1 = overlapColor;
			System.Drawing.Color c2 = waitingColor;
			System.Drawing.Color c3 = overlapColor;


			System.Drawing.Color[] col = new System.Drawing.Color[3] {c1, c2, c3};
			blend.Colors = col;
			blend.Positions = f;

			return blend;
		}
		protected virtual System.Drawing.Color GetWaitingColor()
		{
			// The waiting color is the palette's border color; subclasses can override it.
			return m_Palette.m_ColorTable.m_Border.Color;
		}
		#endregion
	}
	#endregion

	#region NWaitingBarRenderInfo
	/// <summary>
	/// Summary description for NWaitingBarRenderInfo.
	/// </summary>
	public class NWaitingBarRenderInfo : NControlBorderProviderRenderInfo
	{
		#region Fields

		/// <summary>
		/// m_WaitingCurrent is the visible moving piece; m_WaitingOverlap is a second piece that
		/// the renderer draws only when it is not Empty.
		/// </summary>
		internal System.Drawing.Rectangle	m_ControlRect;
		internal System.Drawing.Rectangle   m_WaitingCurrent;
		internal System.Drawing.Rectangle	m_WaitingOverlap;
		internal NWaitingBarProperties m_Props;
		#endregion

		#region Constructors
		/// <summary>
		/// A new info starts with both waiting rectangles Empty and its own default properties
		/// object.
		/// </summary>
		public NWaitingBarRenderInfo()
		{
			m_WaitingCurrent = System.Drawing.Rectangle.Empty;
			m_WaitingOverlap = System.Drawing.Rectangle.Empty;
			m_Props = new NWaitingBarProperties();
		}
		#endregion
		#region Public Properties
		[System.ComponentModel.Browsable(false)]
		public NWaitingBarProperties Properties
		{
			get{return m_Props;}
			set
			{
				// Rejecting null lets the renderer read Properties fields without null checks.
				if (value == null)
					throw new System.ArgumentException("You may not set null as NWaitingBarProperties.");

				m_Props = value;
			}
		}
		#endregion
	}
	#endregion
}

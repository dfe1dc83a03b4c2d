namespace Nevron.UI.WinForm.Controls
{
	using System;
	using System.Drawing;
	using System.Drawing.Drawing2D;
	using System.Windows.Forms;

	/// <summary>
	/// NProgressBarRenderer provides all necessary methods and properties to draw NProgressBar control.
	/// </summary>
	public class NProgressBarRenderer : NUIRenderer
	{
		#region Constructors

		/// <summary>
		/// Constructor.
		/// </summary>
		public NProgressBarRenderer()
		{
		}

		#endregion
		#region Public Methods

		/// <summary>
		/// Draws the border of the control.
		/// </summary>
		/// <param name="g">Graphics object to draw with.</param>
		/// <param name="info">Provides visual information.</param>
		public virtual void DrawBorder(Graphics g, NProgressBarRenderInfo info)
		{
			// Works on a copy, so the render info's raw border bounds are left unchanged.
			Rectangle r = info.m_RawBorderBounds;

			// Shrinks by one so edges drawn at Right and Bottom stay inside the raw area; a
			// 100-pixel-wide area gives Right = 99.
			r.Width -= 1;
			r.Height -= 1;

			// Top-left and bottom-right edges share one colour, so only the style passed on varies
			// the look.
			Color topLeftColor = info.m_BorderFillColor;
			Color bottomRightColor = info.m_BorderFillColor;

			DrawBorder3D(g, r, info.m_Style, topLeftColor, bottomRightColor);
		}
		/// <summary>
		/// Draws the background of the control.
		/// </summary>
		/// <param name="g">Graphics object to draw with.</param>
		/// <param name="info">Provides visual information.</param>
		public virtual void DrawBackground(Graphics g, NProgressBarRenderInfo info)
		{
			// This computes m_nProgress and m_ProgressBounds, so DrawProgress and the text methods
			// rely on DrawBackground having run first in the same paint.
			UpdateRenderInfo(info);
	
			bool bUseWinDef = m_Palette.m_Scheme == ColorScheme.WindowsDefault && m_Palette.m_ThemeEnabled;

			Color backColor = m_Palette.m_ColorTable.m_Window.Color;

			// draw background
			g.Clear(backColor); 
	
			// With no theme handle the themed path leaves only the plain cleared background.
			if(bUseWinDef && info.m_hTheme != IntPtr.Zero)
				DrawThemeBackground(info.m_hTheme, "PROGRESS", g, 1, 1, info.m_BackgroundBounds);
		}

		/// <summary>
		/// Draws the progress of the progress bar.
		/// </summary>
		/// <param name="g">Graphics object to draw with.</param>
		/// <param name="info">Provides visual information.</param>
		public virtual void DrawProgress(Graphics g, NProgressBarRenderInfo info)
		{
			// The themed path skips the Style switch and the dividers; only the text is drawn on
			// top.
			if(m_Palette.m_Scheme == ColorScheme.WindowsDefault && m_Palette.m_ThemeEnabled)
			{
				DrawProgressWinDef(g, info);
				DrawProgressText(g, info);
				return;
			}
			
			// A style other than Gradient or Solid draws no fill, but dividers and text still
			// follow.
			switch(info.m_RenderProperties.m_Style)
			{
				case ProgressBarStyle.Gradient:
					DrawProgressGradient(g, info);
					break;
				case ProgressBarStyle.Solid:
					DrawProgressSolid(g, info);
					break;
			}
			// Dividers go after the fill and before the text, so they cut the bar but never the
			// text.
			if(info.m_RenderProperties.m_Segments)
				DrawProgressSegments(g, info);
			DrawProgressText(g, info);
			
		}
		/// <summary>
		/// Draws the progress.
		/// </summary>
		/// <param name="g">Graphics object to draw with.</param>
		/// <param name="info">Provides visual information.</param>
		protected virtual void DrawProgressSolid(Graphics g, NProgressBarRenderInfo info)
		{
			m_Brush.Color = GetProgressColor();

			g.FillRectangle(m_Brush, info.m_ProgressBounds);
		}
		/// <summary>
		/// Draws the devider of the progress.
		/// </summary>
		/// <param name="g">Graphics object to draw with.</param>
		/// <param name="info">Provides visual information.</param>
		protected virtual void DrawProgressSegments(Graphics g, NProgressBarRenderInfo info)
		{
			int segmentLength = info.m_RenderProperties.m_SegmentStep;
			// Segment lengths under 4 draw no dividers at all.
			if(segmentLength < 4)
				return;

			Rectangle r = info.m_ProgressBounds;

			int start = 0;
			int end = 0;
			int top = r.Top;
			int left = r.Left;
			int right = r.Right - 1;
			int bottom = r.Bottom;

			// Dividers use the background colour, so they show as gaps in the bar.
			m_Pen.Color = m_Palette.m_ColorTable.m_Window.Color;


			switch (info.m_RenderProperties.m_Orientation)
			{
				case Orientation.Horizontal:
					// Each divider sits on the last pixel of a segment; with Left = 0 and length
					// 10 the lines fall at x = 9, 19, 29 and so on, up to and including Right - 1.
					start = r.Left + segmentLength;
					end = r.Right;
					while(start <= end)
					{
						g.DrawLine(m_Pen, start - 1, top, start - 1, bottom);
						start += info.m_RenderProperties.m_SegmentStep;
					}
					break;

				case Orientation.Vertical:
					// Vertical bars fill from the bottom, so dividers step upwards; with Bottom =
					// 100 and length 10 they fall at y = 91, 81 and so on, until start passes Top.
					start = r.Bottom - segmentLength;
					end = r.Top;
					while(start >= top)
					{
						g.DrawLine(m_Pen, left, start + 1, right, start + 1);
						start -= info.m_RenderProperties.m_SegmentStep;
					}
					break;

				default:
					break;
			}
		}
		/// <summary>
		/// Draws the progress using gradient blend for the animation.
		/// </summary>
		/// <param name="g">Graphics object to draw with.</param>
		/// <param name="info">Provides visual information.</param>
		protected virtual void DrawProgressGradient(Graphics g, NProgressBarRenderInfo info)
		{
			// The LinearGradientBrush can't fill a rect with zero width or zero height
			Rectangle bounds = info.m_ProgressBounds;
			if(bounds.Width == 0 || bounds.Height == 0)
				return;

			LinearGradientBrush brush;
			Orientation orientation = info.m_RenderProperties.m_Orientation;
			// Angle 0 for vertical and 90 for horizontal make the blend run across the bar's
			// thickness, not along its length. The empty end colours are replaced by the blend
			// below.
			if(orientation == Orientation.Vertical)
				brush = new LinearGradientBrush(bounds, Color.Empty, Color.Empty, 0f);
			else
				brush = new LinearGradientBrush(bounds, Color.Empty, Color.Empty, 90);
			// Set the blend
			brush.InterpolationColors = GetBlend();
			g.FillRectangle(brush, bounds);
			brush.Dispose();
		}
		/// <summary>
		/// Draws the progress using windows theme.
		/// </summary>
		/// <param name="g">Graphics object to draw with.</param>
		/// <param name="info">Provides visual information.</param>
		protected virtual void DrawProgressWinDef(Graphics g, NProgressBarRenderInfo info)
		{
			// Without a theme handle nothing is filled, and there is no fallback to the solid
			// fill.
			if(info.m_hTheme == IntPtr.Zero)
				return;

			int part = 0;
			
			Rectangle r = info.m_ProgressBounds;

			switch(info.m_RenderProperties.m_Orientation)
			{
				case Orientation.Horizontal:
					// Returns on an empty bar, and the vertical check also keeps the Bitmap below
					// from getting a zero size.
					if(r.Width == 0)
						return;
					part = 3;//PP_BAR = 3
					break;
				case Orientation.Vertical:
					if(r.Height == 0)
						return;
					part = 4;//PP_BARVERT = 4
					break;
				default:
					break;
			}

			if(info.m_RenderProperties.m_Orientation == Orientation.Horizontal)
			{
				DrawThemeBackground(info.m_hTheme, "PROGRESS", g, part, 1, info.m_ProgressBounds);
			}
			else if(info.m_RenderProperties.m_Orientation == Orientation.Vertical)
			{
				// Draw the theme into a bitmap and output it rotated
				Rectangle rDest = new Rectangle(0, 0, r.Width + 1, r.Height + 1);
						
				// The theme is drawn at the origin of a temporary bitmap, then copied into place
				// through a transform.
				Bitmap b = new Bitmap(r.Width, r.Height);
				Graphics gTmp = Graphics.FromImage(b);

				DrawThemeBackground(info.m_hTheme, "PROGRESS", gTmp, part, 1, rDest);

				Matrix saveTransform = g.Transform;
				Matrix m = new Matrix();
				// Rotating 180 degrees about (Right, Bottom) maps a point (x, y) to (Right - x,
				// Bottom - y), so the image lands back over r, turned upside down.
				m.Translate(r.Right, r.Bottom);
				m.Rotate(-180, MatrixOrder.Prepend);
				g.Transform = m;
				// Output the results to the screen
				g.DrawImage(b, new Rectangle(0, -1, r.Width + 1, r.Height + 1));
						
						
				gTmp.Dispose();
				b.Dispose();

				// Restores the saved transform so the text drawn next is not rotated.
				g.Transform = saveTransform;
			}

		}
		/// <summary>
		/// Draws the progress text.
		/// </summary>
		/// <param name="g">Graphics object to draw with.</param>
		/// <param name="info">Provides visual information.</param>
		protected virtual void DrawProgressText(Graphics g, NProgressBarRenderInfo info)
		{
			if(!info.m_RenderProperties.m_ShowText)
				return;

			// An empty rectangle comes back only when there is no font.
			Rectangle r = GetTextRect(g, info);
			if( r == Rectangle.Empty)
				return;

			// The string format is reused between calls, so the vertical flag is set or cleared
			// every time.
			if(info.m_RenderProperties.m_Orientation == Orientation.Vertical)
				m_StringFormat.FormatFlags |= StringFormatFlags.DirectionVertical;
			else
				m_StringFormat.FormatFlags &= ~StringFormatFlags.DirectionVertical;

			// With no custom text this shows the rounded percentage, for example "42%".
			string progressText = (info.m_RenderProperties.m_sText.Length == 0)? info.m_nProgress.ToString()+"%" : info.m_RenderProperties.m_sText;

			// One colour is enough when the text misses the bar, or when the style is Gradient.
			if(!info.m_ProgressBounds.IntersectsWith(r) || info.m_RenderProperties.m_Style == ProgressBarStyle.Gradient)
			{
				m_Brush.Color = m_Palette.m_ColorTable.m_ControlText.Color;
				g.DrawString(progressText, info.m_Font, m_Brush, r, m_StringFormat);
				return;
			}
			
			// First pass: only the part of the text over the filled bar is drawn, in the highlight
			// colour.
			g.SetClip(info.m_ProgressBounds);
			m_Brush.Color = GetTextHighlightColor();
			g.DrawString(progressText, info.m_Font, m_Brush, r, m_StringFormat);

			//set reverse clip for text part that is within the progress progress reigon
			Region devicerRegion = new Region(r);
			Rectangle intersection = Rectangle.Intersect(info.m_ProgressBounds, r);
			devicerRegion.Exclude( intersection );

			// Complement leaves the text rectangle minus the bar as the clip, so the second pass
			// paints only the text outside the bar.
			g.SetClip(devicerRegion, CombineMode.Complement);

			//draw text outside progress bounds
			m_Brush.Color = GetTextColor();
			g.DrawString(progressText, info.m_Font, m_Brush, r, m_StringFormat);
		}
		#endregion
		#region Protected Methods

		/// <summary>
		/// Gets a color blend that will be used for Gradient filling.
		/// </summary>
		/// <returns>ColorBlend.</returns>
		protected virtual ColorBlend GetBlend()
		{
			ColorBlend blend = new ColorBlend();

			// Progress colour at both edges and the background colour in the middle give a band
			// that fades towards the centre line.
			blend.Positions = new float[]{0.0f, 0.5f, 1.0f};
			Color progressBarColor = GetProgressColor();

			blend.Colors = new Color[]
				{
					progressBarColor,
					m_Palette.m_ColorTable.m_Window.Color,
					progressBarColor
				};

			return blend;
		}
		/// <summary>
		/// Gets the color that will be used to render the progress part.
		/// </summary>
		/// <returns>Color that will be used to render the progress part.</returns>
		protected virtual Color GetProgressColor()
		{
			return m_Palette.m_ColorTable.m_ControlDark.Color;
		}
		/// <summary>
		/// Gets the color that will be used to render not highlited part of the progress text.
		/// </summary>
		/// <returns>Color that will be used to render not highlited part of the progress text.</returns>
		protected virtual Color GetTextColor()
		{
			return m_Palette.m_ColorTable.m_ControlText.Color;
		}
		/// <summary>
		/// Gets the color that will be used to render the highlited part of the progress text.
		/// </summary>
		/// <returns>Color that will be used to render the highlited part of the progress text.</returns>
		protected virtual Color GetTextHighlightColor()
		{
			bool bUseLunaWinDef = m_Palette.m_Scheme == ColorScheme.WindowsDefault && m_Palette.m_ThemeEnabled;
			if(bUseLunaWinDef)
			{
				// In the themed mode the text inside the bar keeps the normal text colour.
				return m_Palette.m_ColorTable.m_ControlText.Color;
			}

			return m_Palette.m_ColorTable.m_HighlightText.Color;
		}
		/// <summary>
		/// Gets the client rectangle of the progress text.
		/// </summary>
		/// <param name="g">Graphics object to use for measurement.</param>
		/// <param name="info">Provides visual information.</param>
		/// <returns>The client rectangle of the progress text.</returns>
		protected virtual Rectangle GetTextRect(Graphics g, NProgressBarRenderInfo info)
		{
			if(info.m_Font == null)
				return Rectangle.Empty;
			
			if(info.m_RenderProperties.m_Orientation == Orientation.Vertical)
				m_StringFormat.FormatFlags |= StringFormatFlags.DirectionVertical;
			else
				m_StringFormat.FormatFlags &= ~StringFormatFlags.DirectionVertical;

			string progressText = (info.m_RenderProperties.m_sText.Length == 0)? info.m_nProgress.ToString()+"%" : info.m_RenderProperties.m_sText;

			Size textSize = NUIRenderer.MeasureText (g, progressText, info.m_Font, m_StringFormat);
			// Text is placed against the whole background, so it stays centred however far the bar
			// has filled.
			Rectangle progressBounds = info.m_BackgroundBounds;
			Rectangle textClientRect = Rectangle.Empty;

			int x = 0;
			int y = 0;
			int width = 0;
			int height = 0;
			switch(info.m_RenderProperties.m_Orientation)
			{
				case Orientation.Horizontal:
					// Centred and clamped to the left edge; in 100 pixels, 40-pixel text gives x =
					// Left + 30. Wider text starts at Left and is cut to the bounds width.
					x = Math.Max(progressBounds.Left, progressBounds.Left + (progressBounds.Width - textSize.Width)/2);
					y = progressBounds.Top;
					width = Math.Min(progressBounds.Width, textSize.Width);
					height = progressBounds.Height;
					break;

				case Orientation.Vertical:
					x = progressBounds.Left-2;
					y = Math.Max(progressBounds.Top, progressBounds.Top + (progressBounds.Height - textSize.Height)/2);
					width = progressBounds.Width ;
					height = Math.Min(progressBounds.Height, textSize.Height);
					break;
			}
	
			textClientRect = new Rectangle(x, y, width, height);
			return textClientRect;
		}
		protected void UpdateRenderInfo(NProgressBarRenderInfo info)
		{
			Rectangle rc = Rectangle.Empty;

			Rectangle ClientRectangle = info.m_BackgroundBounds;

			int range = info.m_RenderProperties.Maximum - info.m_RenderProperties.Minimum;
			int value = info.m_RenderProperties.Value - info.m_RenderProperties.Minimum;

			// Value is taken relative to Minimum; with Minimum 0, Maximum 200 and Value 50,
			// percent is 0.25 and m_nProgress is 25.
			float percent = (float)value / (float)range;

			info.m_nProgress = (int)Math.Round(percent * 100.0F);

			RectangleF managedProgressBounds = new RectangleF(ClientRectangle.Location, ClientRectangle.Size);
			bool bUseLunaWinDef = m_Palette.m_Scheme == ColorScheme.WindowsDefault && m_Palette.m_ThemeEnabled;
			if(bUseLunaWinDef)
			{
				// In the themed mode the bar is inset by 3 pixels on every side.
				managedProgressBounds.Inflate(-3, -3);
				ClientRectangle.Inflate(-3, -3);
			}


			switch (info.m_RenderProperties.m_Orientation)
			{
				case Orientation.Horizontal:		
					float managedWidth = percent * managedProgressBounds.Width;					
					rc = new Rectangle(
						ClientRectangle.Left, 
						ClientRectangle.Top, 
						(int)Math.Round(managedWidth), 
						ClientRectangle.Height
						);
					break;

				case Orientation.Vertical:
					// Vertical bars grow from the bottom; with height 100 at 25 percent, the bar
					// is 25 high and its top is Bottom - 25.
					float managedHeight = percent * managedProgressBounds.Height;
					int iHeight = (int)Math.Round(managedHeight);

					rc = new Rectangle(
						ClientRectangle.Left, 
						ClientRectangle.Bottom - iHeight,
						ClientRectangle.Width,
						iHeight);
					break;
			}

			info.m_ProgressBounds = rc;
		}
		#endregion
	}
}

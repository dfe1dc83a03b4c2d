/*
 * Paints a status bar: the client background, each panel's fill, image, text and border or
 * separator, and the size gripper. DrawPanel picks between a themed path (DrawPanelWinDef) and a
 * manual path that fills the panel's inner rectangle, then draws image, text and border in that
 * order. Panels hosting a control get only a border, and only when separators are on. GetTextRect
 * calls GetImageRect so the text starts to the right of the image. Both read the panel's inner
 * rectangle, measured text size and border offset. Drawing reuses the shared m_Brush and m_Pen by
 * setting their Color before each fill or line.
 */
using System;
using System.Drawing;
using System.Drawing.Text;
using System.Windows.Forms;
using System.Drawing.Drawing2D;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// Renders the status bar and its panels.
	/// </summary>
	public class NStatusBarRenderer : NControlRenderer
	{
		#region Constructors

		/// <summary>
		/// Text in the shared string format is near-aligned and is cut with an ellipsis character
		/// when it does not fit.
		/// </summary>
		public NStatusBarRenderer(NStatusBar sb) : base(sb) 
		{
			m_StringFormat.Alignment			= StringAlignment.Near;
			m_StringFormat.Trimming			= StringTrimming.EllipsisCharacter;
		}

		#endregion Constructors

		#region Protected Functions

		protected internal override void DrawParentBackground(Graphics g)
		{
			// Without a parent there is no client rectangle or color to use, so nothing is drawn.
			if(m_Parent == null)
				return;
            
			Rectangle rectClient = m_Parent.ClientRectangle;

			// With the Windows default scheme and themes on, the whole client area takes the themed
			// status bar background; otherwise it is cleared to the bar's own back color.
			if(m_Palette.m_Scheme == ColorScheme.WindowsDefault && m_Palette.m_ThemeEnabled)
				NUIRenderer.DrawThemeBackground(m_Parent.Handle, "STATUS", g, 4, 1, rectClient);
			else
				g.Clear(((NStatusBar)m_Parent).m_BackColor);				
		}

		#region Panels

		/// <summary>
		/// A panel that hosts a control draws none of its own content, because the control covers
		/// it. When XP themes are on, the whole panel goes to the themed path. Otherwise the back
		/// color is filled only when one is set, the image and text are drawn over it, and the
		/// border is drawn last so nothing overwrites it.
		/// </summary>
		protected internal virtual void DrawPanel(Graphics g, NStatusBarPanel panel)
		{
			// Draw control
			if(panel.m_Control != null)
			{
				if(panel.m_Parent != null && panel.m_Parent.m_bSeparators)
					DrawPanelBorder(g, panel);

				return;
			}
			
			// Style specific painting
			if(m_Palette.IsXPThemeEnabled)
			{
				DrawPanelWinDef(g, panel);
				return;
			}
			
			// Get the panel bounds
			NStatusBar sb = m_Parent as NStatusBar;
			if(sb == null)
				return;

			Rectangle rectPanel = panel.m_Inner;
			
			// Background
			if(panel.m_BackColor != Color.Empty)
			{
				m_Brush.Color = panel.m_BackColor;
				g.FillRectangle(m_Brush, rectPanel);
			}
			
			if(panel.m_Control == null)
			{
				DrawPanelImage(g, panel);
				DrawPanelText(g, panel);
			}

			DrawPanelBorder(g, panel);
		}

		/// <summary>
		/// Works from the outer m_Bounds, not m_Inner. The themed panel part is drawn for every
		/// panel except the last. With 3 panels, indexes 0 and 1 get it and index 2 keeps the bar
		/// background. Text is drawn before the image here.
		/// </summary>
		protected internal virtual void DrawPanelWinDef(Graphics g, NStatusBarPanel panel)
		{
			// Get the status bar
			NStatusBar sb = m_Parent as NStatusBar;
			if(sb == null)
				return;
			
			// Get the panel bounds
			Rectangle rectPanel = panel.m_Bounds;

            // Background 
			int iCount = sb.Panels.Count;
            if(panel.Index < iCount - 1)
				NUIRenderer.DrawThemeBackground(m_Parent.Handle, "STATUS", g, 1, 1, rectPanel);
						
			// Content
			if(panel.m_Control != null)
				return;
            
			// Text
			DrawPanelText(g, panel);

			// Image
			DrawPanelImage(g, panel);
		}

		/// <summary>
		/// Under XP themes the gripper takes the theme part's size, hugging the right edge at full
		/// bar height. Otherwise a 13-pixel strip is cleared to the bar color, and a 12x12 grip
		/// sits at the bottom-right. For example, Width 200 and Height 22 give a strip at x 187 and
		/// a grip at (187, 10, 12, 12).
		/// </summary>
		protected internal virtual void DrawGripper(Graphics g)
		{
			// Get the gripper
			NStatusBar sb = m_Parent as NStatusBar;
			if(sb == null)
				return;

			Rectangle rectBar = sb.ClientRectangle;

			// Determine the gripper rect
			Rectangle rectGripper;
			Size      szGripper;
			
			// Win XP
			if(m_Palette.IsXPThemeEnabled)
			{
				szGripper = NUIRenderer.GetThemePartSize(sb.Handle, g, "STATUS", 3, 1);
				rectGripper = new Rectangle(sb.Width - szGripper.Width, 0, szGripper.Width, rectBar.Height);
				NUIRenderer.DrawThemeBackground(sb.Handle, "STATUS", g, 3, 1, rectGripper);
				return;
			}
			
			// Other schemes
			rectGripper = new Rectangle(sb.Width - 13, 0, 13, rectBar.Height);
			m_Brush.Color = sb.m_BackColor;
			g.FillRectangle(m_Brush, rectGripper);

			// Gripper style
			GripperStyle gs;
			// Automatic resolves to raised dots under the Windows default scheme and to sunken lines
			// for every other scheme.
			if(sb.m_GripperStyle == GripperStyle.Automatic)
				gs = m_Palette.m_Scheme == ColorScheme.WindowsDefault ? GripperStyle.DotsRaised : GripperStyle.LinesSunken;
			else 
				gs = sb.m_GripperStyle;

			rectGripper = new Rectangle(sb.Width - 13, rectBar.Height - 12, 12, 12);
			NUIRenderer.DrawSizeGrip(g, rectGripper, m_Palette.m_ColorTable.m_Control.Color, gs);
		}

		protected internal virtual void DrawPanelBorder(Graphics g, NStatusBarPanel panel)
		{
			Rectangle rectPanel = panel.m_Inner;
			// Narrowing by one pixel keeps the right edge of the 3D border inside the panel.
			rectPanel.Width -= 1;

			NStatusBar parent = (NStatusBar)m_Parent;
			if(!parent.m_bSeparators)
			{
				NUIRenderer.DrawBorder3D(g, rectPanel, panel.m_b3DBorderStyle, m_Palette.m_ColorTable.m_Control.Color, m_Palette.m_ColorTable.m_ControlDark.Color);
				return;
			}

			// Last panel has no borders
			if(panel.Index == parent.Panels.Count - 1)
				return;

			// Separator
			rectPanel = panel.m_Bounds;
			
			Color clrBk = parent.BackColor;
			Color clrH  = NColorHelper.LightLight(clrBk);
			Color clrS  = NColorHelper.Dark(clrBk);
			
			// The separator is a dark line with a light line one pixel right and one pixel lower,
			// which gives the etched look. The inset of 3 to 4 pixels keeps the separator off the
			// bar's top and bottom edges.
			m_Pen.Color = clrS;
			g.DrawLine(m_Pen, rectPanel.Right - 1, rectPanel.Top + 3, rectPanel.Right - 1, rectPanel.Bottom - 4);
			
			m_Pen.Color = clrH;
			g.DrawLine(m_Pen, rectPanel.Right, rectPanel.Top + 4, rectPanel.Right, rectPanel.Bottom - 3);
		}

		/// <summary>
		/// Nothing is drawn for empty text, or when the text rectangle is under 10 pixels wide.
		/// </summary>
		protected internal virtual void DrawPanelText(Graphics g, NStatusBarPanel panel)
		{
			// Nothing to paint
			if(panel.Text.Length == 0)
				return;
            
			// Get the text rectangle
			Rectangle  rectText = GetTextRect(panel);

			// If the text rect is too small => panel not big enough to paint the text
			if(rectText.Width < 10)
				return;

			// Get the text color
			Color clrTextActual;
			// A disabled bar always uses grayed control text, even when the panel has its own fore
			// color. An enabled bar uses the panel color if one is set, else the palette's control
			// text color.
			if(panel.m_ForeColor != Color.Empty)
				clrTextActual = m_Parent.Enabled ? panel.m_ForeColor : m_Palette.m_ColorTable.m_ControlText.GetGrayed(-60);
			else
				clrTextActual = m_Parent.Enabled ? m_Palette.m_ColorTable.m_ControlText.Color : m_Palette.m_ColorTable.m_ControlText.GetGrayed(-60);

			// Render the text
			int textFlags = (int)(TextFormatFlags.EndEllipsis | TextFormatFlags.Left | TextFormatFlags.VerticalCenter | TextFormatFlags.SingleLine);
			NUIRenderer.DrawText(g, m_Parent.Font, rectText, panel.Text, clrTextActual, textFlags);
		}

		protected internal virtual void DrawPanelImage(Graphics g, NStatusBarPanel panel)
		{
			// Get the status bar
			NStatusBar sb = m_Parent as NStatusBar;
			if(sb == null)
				return;

			// Get the image
			Image image = panel.GetImage();
			if(image == null)
				return;

			// Image rectangle
			Rectangle rectImage = GetImageRect(panel);
			
			// Draw
			NUIRenderer.DrawImage(g, image, rectImage, !sb.Enabled, false);

			// Dispose
			if(panel.Icon != null)
				image.Dispose();
		}
		
		/// <summary>
		/// GetImage is called here only to test whether an image exists, so an icon-based image is
		/// disposed at once. The image is always laid out as 16x16 and centered vertically, plus
		/// one pixel. For example, inner Top 2 and Height 20 give iTop = 2 + 2 + 1 = 5.
		/// </summary>
		protected internal virtual Rectangle GetImageRect(NStatusBarPanel panel)
		{
			// Get the image
			Image image = panel.GetImage();
			if(image == null)
				return Rectangle.Empty;

			// Dispose
			if(panel.Icon != null)
				image.Dispose();

			// Calculate the image rect
			Rectangle rectPanel = panel.m_Inner;
			Size	  sizeText = panel.m_iTextSize;
			
			int iImageDimensions = 16;
			int iContentWidth = sizeText.Width + iImageDimensions;
			
			int iTop = rectPanel.Top + (rectPanel.Height - iImageDimensions) / 2 + 1;
			
			Rectangle rectImage = Rectangle.Empty;
			
			int iOffset = panel.m_2DBorder;
			
			switch(panel.Alignment)
			{
				case HorizontalAlignment.Left:
					rectImage = new Rectangle(rectPanel.Left + 3 + iOffset, iTop, iImageDimensions, iImageDimensions);
					break;
					
				case HorizontalAlignment.Center:
					// Center alignment centers the image plus text width together. Right alignment
					// ends that block 3 pixels and the border offset inside the right edge.
					rectImage = new Rectangle(rectPanel.Left + (rectPanel.Width - iContentWidth) / 2, iTop, iImageDimensions, iImageDimensions);
					break;
					
				case HorizontalAlignment.Right:
					rectImage = new Rectangle(rectPanel.Right - iContentWidth - 3 - iOffset, iTop, iImageDimensions, iImageDimensions);
					break;
			}

			// The shrunk rectangle clamps the result. X is at least the inner Left + 1, and the
			// width at most the inner width - 5.
			rectPanel.Y ++;
			rectPanel.X ++;
			rectPanel.Width--;
			rectPanel.Height--;
			rectImage.X = Math.Max(rectPanel.Left, rectImage.Left);
			rectImage.Width = Math.Min(rectPanel.Width - 4, rectImage.Width);

			return rectImage;
		}
		
		/// <summary>
		/// The inner rectangle is first shrunk 2 pixels on each side. The text then starts at the
		/// image's right edge when there is an image, else at the panel's left.
		/// </summary>
		protected internal virtual Rectangle GetTextRect(NStatusBarPanel panel)
		{
			// Panel rect
			Rectangle rectPanel = panel.m_Inner;
            rectPanel.Inflate(-2, 0);
			Rectangle rectText  = rectPanel;
			
			// Text size
			Size sizeText = panel.m_iTextSize;

			// Image rect
			Rectangle rectImage = GetImageRect(panel);

			int iTextLeftDefault = rectImage == Rectangle.Empty ? rectPanel.Left : rectImage.Right;
			// Left and Right alignment take image width + 6 off the text width to leave room for
			// the image.
			int iTextPaddingFromImage = rectImage == Rectangle.Empty ? 0 : rectImage.Width + 6;
			int iOffset = panel.m_2DBorder;

			switch(panel.Alignment)
			{
				case HorizontalAlignment.Left:
				{
					iTextLeftDefault += iOffset;
					rectText = new Rectangle(iTextLeftDefault, rectPanel.Top, rectPanel.Width - iTextPaddingFromImage, rectPanel.Height);
					break;
				}
				case HorizontalAlignment.Center:
				{
					// Equality with the panel's left means no image was found, so the text alone
					// is centered. For example, Left 12, Width 96 and text width 40 give a left of
					// 12 + 28 = 40.
					if(iTextLeftDefault == rectPanel.Left)
						iTextLeftDefault = rectPanel.Left + (rectPanel.Width - sizeText.Width) / 2;
					
					rectText = new Rectangle(iTextLeftDefault, rectPanel.Top, rectPanel.Width - (iTextLeftDefault - rectPanel.Left), rectPanel.Height);
					break;
				}
				case HorizontalAlignment.Right:
				{
					// With no image, right-aligned text ends 2 pixels inside the shrunk right
					// edge, then moves left by the border offset.
					if(iTextLeftDefault == rectPanel.Left)
						iTextLeftDefault = rectPanel.Right - sizeText.Width - 2;

					iTextLeftDefault -= iOffset;
					rectText = new Rectangle(iTextLeftDefault, rectPanel.Top, rectPanel.Width - iTextPaddingFromImage, rectPanel.Height);
					break;
				}
			}

			// The one-pixel shift and shrink match GetImageRect. The clamps keep the text from
			// starting left of the panel and from being wider than the panel.
			rectText.Y ++;
			rectText.X ++;
			rectText.Width--;
			rectText.Height--;
			rectText.X = Math.Max(rectPanel.Left, rectText.Left);
			rectText.Width = Math.Min(panel.Width, rectText.Width);
			return rectText;
		}

		
		#endregion

		#endregion Protected Functions
	}
}

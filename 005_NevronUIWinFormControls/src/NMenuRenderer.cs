using System;
using System.Windows.Forms;
using System.Drawing;
using System.Drawing.Drawing2D;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// Default visual style for menus.
	/// </summary>
	public class NMenuRenderer : NCommandRenderer
	{
		#region Fields

		/// <summary>
		/// Width of the left (image) column.
		/// </summary>
		internal int m_iColumnWidth;
		/// <summary>
		/// True while a dropped-down command is drawn without its highlight.
		/// </summary>
		internal bool m_bColumnMode;
		/// <summary>
		/// Right-aligned format of the shortcut text.
		/// </summary>
		internal StringFormat m_sfRight;

		#endregion

		#region Construction

		/// <summary>
		/// Class constructor.
		/// </summary>
		/// <param name="parent">Parent window.</param>
		public NMenuRenderer (NMenuWindow parent) : base(parent)
		{
			m_sfRight = new StringFormat ();
			m_sfRight.Alignment = StringAlignment.Far;
			m_sfRight.LineAlignment = StringAlignment.Center;
		}

		#endregion

		#region Public Properties

		/// <summary>
		/// Gets the left column width.
		/// </summary>
		public int LeftColumnWidth
		{
			get
			{
				return m_iColumnWidth;
			}
		}

		#endregion

		#region Public Methods

		// INHERITED
		/// <summary>
		/// Updates the visual structures used by the class. Must be called when the palette
		/// has changed.
		/// </summary>
		public override void Update ()
		{
			// Call base renderer first.
			base.Update ();

		    // Set the parent's background color
			m_Parent.BackColor = m_Palette.m_ColorTable.m_Menu.Color;
		}

		#endregion

		#region Protected Methods

		// INHERITED
		/// <summary>
		/// Creates the palette used by the renderer.
		/// </summary>
		protected override void CreatePaletteCore ()
		{
			m_Palette = new NMenuPalette ();
		}

		#region Drawing

		#region Background

		// INHERITED
		/// <summary>
		/// Draws the parent's background.
		/// </summary>
		/// <param name="g">Graphics object associated with the parent control.</param>
		protected internal override void DrawParentBackground (Graphics g)
		{
			// Only menu windows get the column background; any other parent is left unpainted.
			if (!(m_Parent  is NMenuWindow))
				return;
			
			// The column width is recomputed on every background paint, so the column below uses
			// the menu's current image size, owner-draw and column-break settings.
			UpdateColumnWidth ();

			NMenuWindow pWnd = (NMenuWindow)m_Parent ;
			// Clear the background.
			g.Clear (m_Palette.m_ColorTable.m_Menu.Color);

			// Paint the background image.
			if (pWnd.m_MenuOptions.m_BackgroundImageInfo.img != null)
				DrawParentBackgroundImage (g, pWnd);

			// A zero width means the menu keeps no image space (see UpdateColumnWidth), so only the
			// plain color and the background image are painted.
			if (m_iColumnWidth == 0 || pWnd.m_MenuOptions.m_ColOnLeft == false)
				return;
			
			// Get the column rectangle.
			Rectangle rColumn = new Rectangle (2, 2, m_iColumnWidth, pWnd.Height - 4);
			
			// The column gradient is horizontal.
			LinearGradientMode mode = LinearGradientMode.Horizontal;

			// Get the inflated rectangle.
			Rectangle rFinalColumn = rColumn;
			// The brush spans one pixel more on each side than the filled column, so its end
			// colors fall just outside the fill. Example: column width 26 at x 2 gives a brush
			// from x 1 to 29.
			rFinalColumn.Inflate (1, 0);
			// LinearGradientBrush throws for an empty rectangle, so a menu too short to hold the
			// column is skipped.
			if (rFinalColumn.Width == 0 || rFinalColumn.Height == 0)
				return;

			// Create a gradient brush.
			LinearGradientBrush gp = new LinearGradientBrush (
				rFinalColumn,
				m_Palette.m_ColorTable.m_ControlLight.Color,
				m_Palette.m_ColorTable.m_Control.Color,
				mode
				);

			// Fill the column.
			g.FillRectangle (gp, rColumn);
			gp.Dispose ();
		}

		#endregion

		#region Border

		// INHERITED
		/// <summary>
		/// Draws the parent's border.
		/// </summary>
		/// <param name="g">Graphics object associated with the parent control.</param>
		protected internal override void DrawParentBorder (Graphics g)
		{
			NMenuWindow pWnd = m_Parent  as NMenuWindow;
			// One pixel less than the window size, because DrawRectangle with a one-pixel pen
			// covers Width + 1 by Height + 1 pixels.
			Rectangle r = new Rectangle (0, 0, pWnd.Width - 1, pWnd.Height - 1);

			// Setup for drawing.
			m_Pen.Color = m_Palette.m_ColorTable.m_ControlBorder.Color;
			// Any other 3D style draws no border, but still gets the connecting line below.
			switch (m_Palette.m_Style3D)
			{
				case Style3D.Flat:
					// We are using the colors set by the user.
					g.DrawRectangle (m_Pen, r);
					break;
				case Style3D.Light3D:
					// We need to setup the colors by ourselves.
					NUIRenderer.DrawBorder3D (g, r, BorderStyle3D.RaisedInner, m_Palette.m_ColorTable.m_ControlLight.Color, m_Pen.Color);
					break;
			}
			// Draw the connecting line if needed.
			if (pWnd.m_Parent == null)
				return;
			// The connecting line is drawn only when the menu was dropped down from a toolbar
			// command and is currently open.
			if (!(pWnd.m_Parent.m_Parent is NToolbar))
				return;
			NCommand pCurCommand = pWnd.m_Parent;
			if (pCurCommand == null)
				return;
			if (!(pCurCommand.m_Parent  is NToolbar) || pWnd.m_Visible == false)
				return;
			// Get the command rectangle.
			r = pCurCommand.m_Parent .RectangleToScreen (pCurCommand.m_VisualState.m_Bounds);
			// Get the client coordinates of the rectangle.
			r = pWnd.RectangleToClient (r);
			
			// Get the window rectangle.			
			Rectangle rWindow = pWnd.ClientRectangle;

			// Build the coordinates.
			int nFromX = 0;
			int nToX = 0;
			int nFromY = 0;
			int nToY = 0;
			// The alignment picks which edge of the command rectangle the line runs along. The
			// line is drawn in the menu color, and its far end is clamped to 2 pixels inside the
			// client area. Example: Align.Top with the command at x 10 to 60 and a client right
			// edge of 40 draws from x 11 to 38.
			switch (pWnd.m_Alignment )
			{
				case Align.Bottom:
					nFromX = r.Left + 1;
					nToX = System.Math.Min (r.Right - 2, rWindow.Right - 2);
					nFromY = nToY = r.Bottom - 1;
					break;
				case Align.Right:
					nFromX = nToX = r.Right - 1;
					nFromY = r.Top + 1;
					nToY = System.Math.Min (r.Bottom - 2, rWindow.Bottom - 2);
					break;
				case Align.Left:
					nFromX = nToX = r.Left;
					nFromY = r.Top + 1;
					nToY = System.Math.Min (r.Bottom - 2, rWindow.Bottom - 2);
					break;
				case Align.Top:
					nFromX = r.Left + 1;
					nToX = System.Math.Min (r.Right - 2, rWindow.Right - 2);
					nFromY = nToY = r.Top;
					break;
			}

			// Draw the line.
			m_Pen.Color = m_Palette.m_ColorTable.m_Menu.Color;
			g.DrawLine (m_Pen, nFromX, nFromY, nToX, nToY);
		}

		#endregion

		#region Picture Methods

		// INHERITED
		/// <summary>
		/// Gets the rectangle where the arrow is to be drawn.
		/// </summary>
		/// <param name="comm">The command for which the arrow is to be drawn.</param>
		protected internal override Rectangle GetArrowRect (NCommand comm)
		{
			// Get the command rectangle.
			Rectangle rect = comm.m_VisualState.m_Bounds;

			// Get the width of the arrow.
			int nArrowWidth = m_Parent.m_iArrowWidth;

			// Build the left arrow rectangle.
			return new Rectangle (
				rect.Width - nArrowWidth,
				rect.Top + (rect.Height - nArrowWidth) / 2,
				nArrowWidth,
				nArrowWidth
				);

		}

		// INHERITED
		/// <summary>
		/// Draws the arrow.
		/// </summary>
		/// <param name="comm">The command for which the arrow is to be drawn.</param>
		/// <param name="g">Place to draw.</param>
		public override void DrawArrow (NCommand comm, Graphics g)
		{
			// Get the bounding rectangle.
			Rectangle rArrow = GetArrowRect (comm);

			// Defalte it
			rArrow.Inflate (-2, -2);

			// Offset it a little.
			rArrow.X += 2;

			// Make it smaller
			rArrow.Width /= 2;

			// Draw a right triangle.
			NUIRenderer.DrawArrow (g, rArrow, Direction.Right, m_Brush.Color);
		}

		#endregion

		#region DrawSeparator

		// INHERITED
		/// <summary>
		/// Draws a separator line for a separator command.
		/// </summary>
		/// <param name="comm">Command with params.m_eType == SEPARATOR.</param>
		/// <param name="g">Graphics object to use to draw with.</param>
		public override void DrawSeparator (NCommand comm, Graphics g)
		{                                                                                      
			// Get the command rectangle.
			Rectangle rect = comm.m_VisualState.m_Bounds;

			// Save the old color.
			Color oldColor = m_Pen.Color;

			// Determine if the Windows classic theme is enabled.
			bool bClassicTheme = m_Palette.IsWindowsClassicThemeEnabled;

			// Get the line offset.
			int nOffset = rect.Left + m_iColumnWidth + 4;
	
			// Gray shadow color.
			m_Pen.Color = m_Palette.m_ColorTable.m_ControlBorder.Color;
			// The separator sits 3 pixels above the command's top. It starts 4 pixels past the
			// image column and runs to the command's width. Under the classic theme a light line
			// one pixel lower gives an etched look.
			g.DrawLine (m_Pen, nOffset, rect.Top - 3, rect.Width, rect.Top - 3);
		
			// White shadow under the classic theme
			if (bClassicTheme)
			{
				m_Pen.Color = System.Drawing.SystemColors.ControlLightLight;
				g.DrawLine (m_Pen, nOffset, rect.Top - 2, rect.Width, rect.Top - 2);
			}

			// Restore it.
			m_Pen.Color = oldColor;
		}

		#endregion

		#region DrawCommandBackground

		// INHERITED
		/// <summary>
		/// Draws the command background.
		/// </summary>
		/// <param name="comm">Command for which the background is to be drawn.</param>
		/// <param name="g">Graphics for drawing.</param>
		public override void DrawCommandBackground (NCommand comm, Graphics g)
		{
			// Get command's rectangle.
			Rectangle rect = comm.m_VisualState.m_Bounds;

			// Call the suitable draw method.
			switch (comm.m_VisualState.m_State)
			{
				// States not listed here keep the background untouched; only the check mark below
				// may still be drawn.
				case CommandState.Hovered:
					m_Brush.Color = m_Palette.m_ColorTable.m_Highlight.Color;
				g.FillRectangle (m_Brush, rect);
				break;
				case CommandState.DroppedDown:
					// In column mode a dropped-down command gets neither a fill nor a check mark,
					// because this returns before the check-mark step.
					if (m_bColumnMode)
						return;
					m_Brush.Color = m_Palette.m_ColorTable.m_Highlight.Color;
				g.FillRectangle (m_Brush, rect);
				break;
			}

			// If checked, draw a checkmark
			if (comm.m_bChecked)
				DrawCheckMark (comm, g);
		}

		#endregion

		#region DrawCommandBorder

		// INHERITED
		/// <summary>
		/// Draws the command border.
		/// </summary>
		/// <param name="comm">Command for which the border is to be drawn.</param>
		/// <param name="g">Graphics for drawing.</param>
		public override void DrawCommandBorder (NCommand comm, Graphics g)
		{
			// Get command's rectangle.
			Rectangle r = comm.m_VisualState.m_Bounds;

			// Setup for further drawing.
			bool bToDraw = true;
			switch (comm.m_VisualState.m_State)
			{
				case CommandState.Default:
					bToDraw = false;
					break;
				case CommandState.Hovered:
					m_Pen.Color = m_Palette.m_ColorTable.m_SelectedBorder.Color;
					break;
				case CommandState.DroppedDown:
					// As with the background, column mode suppresses the border of a dropped-down
					// command.
					if (m_bColumnMode)
						return;
					m_Pen.Color = m_Palette.m_ColorTable.m_SelectedBorder.Color;
					break;
			}

			// Now draw cell borders
			if (!bToDraw)
				return;

			// Draw down and to the right
			r.Width  -=  1;
			// Shrinking by one keeps the one-pixel outline inside the command rectangle.
			r.Height  -=  1;
			g.DrawRectangle (m_Pen, r);
		}

		#endregion

		#region UpdateColumnWidth

		/// <summary>
		/// Updates the column width.
		/// </summary>
		internal void UpdateColumnWidth ()
		{
			// Get the parent..
			if (!(m_Parent  is NMenuWindow))
				return;
			NMenuWindow pWnd = (NMenuWindow)m_Parent ;

			// Get the image size.
			Size rc = pWnd.m_MenuOptions.m_szImageSize ;

			// Compute the column width.
			m_iColumnWidth = rc.Width + 10;

			// Owner-drawn menus get a double-width column, and GetImageRect shifts images right by
			// half of it. Example: 16-pixel images give 26, or 52 when owner drawn.
			if (pWnd.m_MenuOptions.m_ImageAndCheck)
				m_iColumnWidth = m_iColumnWidth * 2;
	
			// Without image space there is no need for a special column.
			if (!pWnd.m_MenuOptions.m_ImageSpace)
				m_iColumnWidth = 0;
		}

		#endregion

		#region DrawShortcut

		/// <summary>
		/// Draws the short-cut string.
		/// </summary>
		/// <param name="comm">Command for which the short-cut is to be drawn.</param>
		/// <param name="g">Graphics object to use for drawing.</param>
		protected internal virtual void DrawShortcut (NCommand comm, Graphics g)
		{
			// Get the shortcut rectangle.
			Rectangle rShortcut = GetShortcutRect (comm);

			// Draw the text.
			g.DrawString (
				comm.m_Properties.m_Shortcut.ToString (),
				m_Parent.Font,
				m_Brush,
				rShortcut,
				m_sfRight
				);
		}

		#endregion

		#region DrawCheckMark

		/// <summary>
		/// Draws a check-mark on the left of the command.
		/// </summary>
		/// <param name="comm">Command to draw check-mark for.</param>
		/// <param name="g">Graphics object to draw with.</param>
		protected internal virtual void DrawCheckMark (NCommand comm, Graphics g)
		{
			// Get the window.
			NMenuWindow pWnd = m_Parent  as NMenuWindow;

			// Get command's rectangle.
			Rectangle r = comm.m_VisualState.m_Bounds;

			// Initialize a rectangle that will be used for check drawing.
			bool bHasImage = comm.GetImage() != null;
			// The classic check box is a square whose side is the item height minus 3. Example: a
			// 22-pixel item gives a 19 by 19 box at one pixel in from the top-left.
			Rectangle rCheck = new Rectangle ();

			rCheck.X = r.Left + 1;
			rCheck.Y = r.Top + 1;
			rCheck.Height = r.Height - 3;
			rCheck.Width = r.Height - 3;

			// If there is no image, or an owner drawn popup is being drawn
			// we draw a old fashioned check mark.
			if (!bHasImage || pWnd.m_MenuOptions.m_ImageAndCheck)
			{
				// Owner-drawn menus always use the classic check, even when the command has an
				// image.
				DrawCheck (comm, g, rCheck);
				return;
			}

			// With an image, the frame keeps the check box height but takes the image width plus
			// 5, so it encloses the image drawn 4 pixels in.
			rCheck = GetImageRect (comm);
			rCheck = new Rectangle (r.Left + 1, r.Top + 1, rCheck.Width + 5, r.Height - 3);

			// States other than Default and Hovered get only the border, over whatever background
			// is already there.
			switch (comm.m_VisualState.m_State)				
			{		
				case CommandState.Default:
					FillCheck (g, rCheck, 0.0f);
					break;
				case CommandState.Hovered:
					FillPush (g, rCheck, 0.0f);
					break;				
			}

			// Draw a flat border.
			m_Pen.Color = m_Palette.m_ColorTable.m_SelectedBorder.Color;
			g.DrawRectangle (m_Pen, rCheck);
		}

		#endregion

		#region DrawCheck

		/// <summary>
		/// Draws a classic check mark.
		/// </summary>
		/// <param name="comm">Command to draw check-mark for.</param>
		/// <param name="g">Graphics object to draw with.</param>
		/// <param name="r">Check rectangle.</param>
		protected internal virtual void DrawCheck (NCommand comm, Graphics g, Rectangle r)
		{			
			Rectangle rInner = r;
			// The glyph is inset 6 pixels on every side. Example: a 19-pixel box leaves a 7 by 7
			// glyph area.
			rInner.Inflate (-6, -6);
			
			// Switch to the desired drawing method.			
			switch (comm.m_VisualState.m_State)				
			{		
				// Default uses the column color and inactive text color; every other state uses
				// the checked background and active text color.
				case CommandState.Default:
					m_Brush.Color = m_Palette.m_ColorTable.m_ControlLight.Color;
					g.FillRectangle (m_Brush, r);
					NUIRenderer.DrawCheckGlyph (g, rInner, m_Palette.m_ColorTable.m_MenuText.Color);
					m_Pen.Color = m_Palette.m_ColorTable.m_ControlBorder.Color;
					g.DrawRectangle (m_Pen, r);
					break;
				default:
					m_Brush.Color = m_Palette.m_ColorTable.m_CheckedLight.Color;
					g.FillRectangle (m_Brush, r);
					NUIRenderer.DrawCheckGlyph (g, rInner, m_Palette.m_ColorTable.m_HighlightText.Color);
					m_Pen.Color = m_Palette.m_ColorTable.m_SelectedBorder.Color;
					g.DrawRectangle (m_Pen, r);
					break;							
			}
		}

		#endregion

		#region DrawParentBackgroundImage

		/// <summary>
		/// Draws the parent's background image.
		/// </summary>
		/// <param name="g">Graphics to draw with.</param>
		/// <param name="menu">Window that is drawing the background.</param>
		protected internal virtual void DrawParentBackgroundImage (Graphics g, NMenuWindow menu)
		{
			// Get the region to paint in.
			Rectangle r = menu.ClientRectangle;
			r.Inflate (-1, -1);
			// With the column drawn, the image area starts past the column and one more pixel in
			// at top and bottom. Example: a 200 by 100 client with a 26-pixel column gives (28, 2,
			// 170, 96).
			if (menu.m_MenuOptions.m_ColOnLeft)
			{
				r.Y += 1;
				r.Height -= 2;
				r.X += m_iColumnWidth + 1;
				r.Width -= m_iColumnWidth + 2;
			}
			// Paint it.
			menu.m_MenuOptions.m_BackgroundImageInfo.rDrawRect = r;
			NUIRenderer.DrawImage (g, menu.m_MenuOptions.m_BackgroundImageInfo);
		}

		#endregion

		#region GetShortcutRect

		/// <summary>
		/// Gets the rectangle into which the short-cut text is to be drawn.
		/// </summary>
		/// <param name="pCmd">Command for which this rectangle is requested.</param>
		/// <returns>The short-cut rectangle.</returns>
		protected internal virtual Rectangle GetShortcutRect (NCommand pCmd)
		{
			// Get the size of the shortcut.
			Size szShortcut = pCmd.m_VisualState.m_ShortcutSize;

			// An empty measured size means there is no shortcut text, and callers get a zero-width
			// rectangle.
			if (szShortcut == Size.Empty)
				return Rectangle.Empty;

			//	Get the command's rectangle.
			Rectangle rMenuItemRect = pCmd.m_VisualState.m_Bounds;

			// The shortcut is right-aligned to the item width, leaving 2 pixels free, or the full
			// arrow width when a submenu arrow is drawn. Example: item width 200 and shortcut
			// width 50 without an arrow gives x 148.
			int nArrowOffset = 2;
	                      
			// If ever there is an arrow, position it before it.
	        if (pCmd.ShouldShowArrow ())                
	                nArrowOffset = m_Parent.m_iArrowWidth;                                     
	        	                                                                                             
			//	Now calculate the shortcut rectangle.
			return new Rectangle (rMenuItemRect.Width - szShortcut.Width - nArrowOffset,
								  rMenuItemRect.Top,
								  szShortcut.Width,
								  rMenuItemRect.Height
								  );			
		}

		#endregion

		#region GetImageRect

		// INHERITED
		/// <summary>
		/// Gets the rectangle in which the image is to be restricted.
		/// </summary>
		/// <param name="comm">Command for which the image is to be fetched.</param>
		/// <returns>Size of the image rectangle.</returns>
		protected internal override Rectangle GetImageRect (NCommand comm)
		{
			// Get the size of the image.
			Size szImage = ((NMenuWindow)m_Parent).m_MenuOptions.m_szImageSize;

			// Get the bounding rectangle of the command.
			Rectangle rMenuItemRect = comm.m_VisualState.m_Bounds;

			// Set values for image offset.
			int nxOffset = 4;
			// The image is centred vertically. Example: a 22-pixel item and a 16-pixel image give
			// an offset of 3.
			int nyOffset = (rMenuItemRect.Height - szImage.Height) / 2;

			NMenuWindow pMenu = m_Parent as NMenuWindow;

			// Get the offset.
			int x = comm.m_VisualState.m_Bounds.Left + nxOffset;

			// If this is owner drawn, move the image by half the column width.
			if (pMenu.m_MenuOptions.m_ImageAndCheck)
				x += m_iColumnWidth / 2;
			int y = comm.m_VisualState.m_Bounds.Top +  nyOffset;

			Rectangle rImageRect = new Rectangle (new Point (x, y), szImage);
			return rImageRect;
		}

		#endregion

		#region GetTextRect

		// INHERITED
		/// <summary>
		/// Gets the rectangle in which the text is to be restricted.
		/// </summary>
		/// <param name="comm">The command for which the action is to be fetched.</param>
		/// <returns>Text rectangle.</returns>
		protected internal override Rectangle GetTextRect (NCommand comm)
		{
			// Get the text size.
			Size textSize = comm.m_VisualState.m_TextSize;
			// Get the command rectangle.
			Rectangle r = comm.m_VisualState.m_Bounds;

			// If there is no short-cut string, return the text rectangle.
			if (comm.m_Properties.m_Shortcut.IsEmpty())
				return new Rectangle (m_iColumnWidth + 4, r.Top, textSize.Width + 8, r.Height);
			
			// Get the shortcut string rectangle.
			Rectangle shortcutRect = GetShortcutRect (comm);

			// Get the available width in the command rectangle.
			int nAvailableWidth = (r.Width - shortcutRect.Width) - m_iColumnWidth - 12;

			// Build the rectangle in which the text will be restricted.
			int x = m_iColumnWidth + (nAvailableWidth - textSize.Width) / 2;
			// With a shortcut, the text is centred in the width left between the column and the
			// shortcut. Example: width 200, shortcut 50, column 26 and text 60 leave 112 pixels,
			// giving x 26 + 26 = 52.
			Rectangle textRect = new Rectangle (x, r.Top, textSize.Width + 8, r.Height);
			return textRect;
		}

		#endregion

		#region UpdateTextBrush

		// INHERITED
		/// <summary>
		/// Updates the text brush.
		/// </summary>
		/// <param name="comm">Command to update text brush for.</param>
		protected internal override void UpdateTextBrush (NCommand comm)
		{
			// Switch to the appropriate text color.
			if (!comm.m_bEnabled)
			{
				// Disabled commands always use a grayed inactive color, whatever their state.
				m_Brush.Color = m_Palette.m_ColorTable.m_MenuText.GetGrayed (-60);
				return;
			}
			switch (comm.m_VisualState.m_State)
			{
				case CommandState.Default:
					m_Brush.Color = m_Palette.m_ColorTable.m_MenuText.Color;
					break;
				case CommandState.Pushed:
				case CommandState.Hovered:
					m_Brush.Color = m_Palette.m_ColorTable.m_HighlightText.Color;
					break;
				// In column mode a dropped-down command keeps the inactive color, matching its
				// unfilled background.
				case CommandState.DroppedDown:
					m_Brush.Color = m_bColumnMode ? m_Palette.m_ColorTable.m_MenuText.Color : m_Palette.m_ColorTable.m_HighlightText.Color;
					break;
			}
		}

		#endregion

		#region DrawText

		// INHERITED
		/// <summary>
		/// Draws the given command's text.
		/// </summary>
		/// <param name="comm">Command for which to draw the text.</param>
		/// <param name="g">Graphics object to use.</param>
		public override void DrawText (NCommand comm, Graphics g)
		{
			// Call base.
			base.DrawText (comm, g);
			
			// Draw the short-cut string.
			if (!comm.m_Properties.m_Shortcut.IsEmpty())
				DrawShortcut (comm, g);
		}

		#endregion

		#endregion

		#endregion
	}
}

/*
 * Paints command bars and the commands on them: the parent's background, caption, border and
 * gripper, and for each command its separator, background, border, image, text and arrow, plus
 * drag marks and chevrons. What gets drawn is chosen from the palette's color scheme, its XP-theme
 * flag and Style3D, the command's visual state and checked/enabled flags, and the parent's
 * CommandLayout. The pen, the brush and m_SF are reused by every method, so each draw sets the
 * colors it needs first, and several methods put back what they changed. The base class returns
 * empty text, image and arrow rectangles and draws no arrow, so real command layout comes from
 * overrides. A nested subclass differs only in skipping the parent border.
 */
using System;
using System.Drawing;
using System.Drawing.Design;
using System.Drawing.Drawing2D;
using System.Windows.Forms;
using System.Windows.Forms.Design;
using System.Drawing.Imaging;

namespace Nevron.UI.WinForm.Controls
{
	// ***********************************************************************
	/// <summary>
	/// Provides painting and layout facilities for the <see cref="NCommand"/> class.
	/// </summary>
	// ***********************************************************************
	public class NCommandRenderer : NControlRenderer
	{
		#region Construction

		/// <summary>
		/// Default constructor.
		/// </summary>
		/// <param name="parent"></param>
		public NCommandRenderer(NCommandParent parent) : base(parent)
		{
			// Kept as NCommandParent so that layout, caption and command lookups need no cast.
			// Dispose sets it to null, and the draw methods that check for null then do nothing.
			m_Parent = parent;
			// Copies the shared default format, so the alignment and flag changes made by
			// UpdateStringFormat and DrawCaption stay inside this renderer.
			m_SF = new StringFormat(NUIRenderer.DefaultStringFormat);
		}

		#endregion

		#region Fields
		
		/// <summary>
		/// Marked NonSerialized so the owning control is not pulled in when the renderer is
		/// serialized.
		/// </summary>
		[NonSerialized]	internal	NCommandParent	m_Parent;
		/// <summary>
		/// Refreshed on every DrawCommand call, from whether the parent's command collection
		/// returns a command for the Hovered state.
		/// </summary>
		internal bool m_bHasHovered;
		/// <summary>
		/// One format shared by DrawText and DrawCaption. UpdateStringFormat rewrites it before
		/// each text draw.
		/// </summary>
		internal StringFormat m_SF;

		#endregion

		#region Methods

		#region Drawing

		/// <summary>
		/// Draws the room that is outside of the commands on the render surface.
		/// </summary>
		/// <param name="g">Grapics as obtained from the Paint event handler.</param>
		protected internal override void DrawParentBackground(Graphics g)
		{
			if (m_Parent == null)
				return;

			// The themed path paints the whole client area through the visual-styles API. The
			// standard path paints a gradient or a flat fill below the caption.
			if(m_Palette.IsXPThemeEnabled)
				DrawXPParentBackground(g);		
			else
				DrawStandardParentBackground(g);

			// The caption is drawn after the background so that it is not painted over.
			if(m_Parent.m_bShowCaption)
				DrawCaption(g);
		}

		/// <summary>
		/// Draws the border of the extenders control.
		/// </summary>
		/// <param name="g">Graphics as obtained from the Paint event handler.</param>
		protected internal override void DrawParentBorder(Graphics g)
		{
			// The pen is shared, so its color is saved here and put back at the end.
			Color old = m_Pen.Color;
			m_Pen.Color = m_Palette.m_ColorTable.m_Control.Dark;
			Rectangle rect = m_Parent.ClientRectangle;
			// Only the bottom and right edges are drawn, one pixel inside the client rectangle,
			// which leaves an edge on those two sides only.
			g.DrawLine(m_Pen, rect.Left, rect.Bottom - 1, rect.Right, rect.Bottom - 1);
			g.DrawLine(m_Pen, rect.Right - 1, rect.Top, rect.Right - 1, rect.Bottom - 1);
			m_Pen.Color = old;
		}
		
		/// <summary>
		/// Draws a command.
		/// </summary>
		/// <param name="comm">The command to be drawn.</param>
		/// <param name="g">Graphics object to be used.</param>
		public virtual void DrawCommand(NCommand comm, Graphics g)
		{
			if (m_Parent == null)
				return;
			
			// The brush is set here as well as in DrawText, so that any override which draws text
			// from m_Brush sees the state's color.
			UpdateTextBrush(comm);
			m_bHasHovered = m_Parent.m_Commands[CommandState.Hovered] != null;
			//Designing
			if (comm.m_bSelected)
			{
				// A command selected at design time takes its own path with a selection frame and
				// skips the normal border logic.
				DrawDesigning(comm, g);
				return;
			}

			//Typical drawing

			//Separator
			if (comm.m_Properties.m_bBeginGroup)
				DrawSeparator(comm, g);

			//Background and border
			bool draw_backgorund = comm.m_bEnabled || comm.m_bChecked;

			// A disabled command gets a background and border only while it is checked. Otherwise
			// only its image and text are drawn, and they appear grayed.
			if (draw_backgorund)
			{
				DrawCommandBackground(comm, g);
				DrawCommandBorder(comm, g);
			}
			
			//Image
			if (comm.m_VisualState.m_Style != CommandStyle.Text)
				DrawImage(comm, g);

			//Text
			if (comm.m_VisualState.m_Style != CommandStyle.Image)
				DrawText(comm, g);

			//Arrow if command has dropdown
			if (comm.ShouldShowArrow())
				DrawArrow(comm, g);
		}

		/// <summary>
		/// Draws a command at design time.
		/// </summary>
		/// <param name="comm">The command to be drawn.</param>
		/// <param name="g">Graphics object to be used.</param>
		protected internal virtual void DrawDesigning(NCommand comm, Graphics g)
		{
			//Separator
			if (comm.m_Properties.m_bBeginGroup)
				DrawSeparator(comm, g);

			// Unlike DrawCommand, a checked but disabled command gets no background here, and no
			// border is drawn at all. The selection frame below takes the border's place.
			if (comm.m_bEnabled)
				DrawCommandBackground(comm, g);

			//Image
			if (comm.m_VisualState.m_Style != CommandStyle.Text)
				DrawImage(comm, g);

			//Text
			if (comm.m_VisualState.m_Style != CommandStyle.Image)
				DrawText(comm, g);

			//Arrow if command has dropdown
			if (comm.ShouldShowArrow())
				DrawArrow(comm, g);

			// A 2-pixel frame is drawn on a rectangle inset by one pixel, so the whole stroke
			// falls inside the command's bounds.
			Pen pen = new Pen(SystemColors.ControlText, 2.0f);
			Rectangle rect = comm.m_VisualState.m_Bounds;
			rect.Inflate(-1, -1);
			g.DrawRectangle(pen, rect);
		}

		/// <summary>
		/// Draws the command image.
		/// </summary>
		/// <param name="comm">Command to be drawn.</param>
		/// <param name="g">Graphics object to be used.</param>
		public virtual void DrawImage(NCommand comm, Graphics g)
		{		
			// After Dispose the parent is null and nothing is drawn.
			if (m_Parent == null)
				return;

			Image img = comm.GetImage();

			if (img == null)
				return;

			// Uses GetImageRect, which returns an empty rectangle in this class, so placement
			// depends on a derived renderer.
			Rectangle r = GetImageRect(comm);

			// The image shifts one pixel right and down while pushed, but only in the
			// Windows-default scheme or Light3D style. DrawText applies the same test, so image
			// and text move together.
			bool button_pressed = 
				(m_Palette.m_Scheme == ColorScheme.WindowsDefault || m_Palette.m_Style3D == Style3D.Light3D) &&
				comm.m_VisualState.m_State == CommandState.Pushed;

			if(button_pressed)
				r.Offset(1, 1);
			
			// Fading applies only in the Default state, so the image shows in full color once it
			// is hovered or pushed.
			bool gray_image = comm.m_VisualState.m_State == CommandState.Default && comm.m_Properties.m_bFadeImage;
			//The image is never grayed in design mode
			if (comm.m_bSelected)
				gray_image = false;
			// The shadow shows only while the command is hovered or dropped down. In that case the
			// enabled state is not consulted.
			bool draw_shadow = comm.m_Properties.m_bImageShadow && 
				(comm.m_VisualState.m_State == CommandState.Hovered || comm.m_VisualState.m_State == CommandState.DroppedDown);

			if(draw_shadow)
			{
				// The first copy, one pixel down-right, is drawn with the disabled flag set, as
				// the shadow. The -2,-2 offset then leaves the real image one pixel up-left of its
				// rectangle. For an image rectangle at (10,10), the shadow lands at (11,11) and
				// the image at (9,9).
				r.Offset(1, 1);
				NUIRenderer.DrawImage(g, img, r, true, false);

				r.Offset(-2, -2);
				NUIRenderer.DrawImage(g, img, r, false, false);
			}
			else
				NUIRenderer.DrawImage(g, img, r, !comm.m_bEnabled, gray_image);			
		}

		/// <summary>
		/// Draws the command text.
		/// </summary>
		/// <param name="comm">Command that needs painting.</param>
		/// <param name="g">Graphics object to be used.</param>
		public virtual void DrawText(NCommand comm, Graphics g)
		{
			if (m_Parent == null)
				return;

			// The direction flag must match the current layout before measuring and drawing.
			// Vertical layouts also force Near alignment.
			UpdateStringFormat();
			UpdateTextBrush(comm);
			Rectangle rect = GetTextRect(comm);
			
			bool button_pressed = 
				(m_Palette.m_Scheme == ColorScheme.WindowsDefault || m_Palette.m_Style3D == Style3D.Light3D) &&
				comm.m_VisualState.m_State == CommandState.Pushed;

			if(button_pressed)
				rect.Offset(1, 1);

			// Text is drawn with the parent's font and the brush color chosen by UpdateTextBrush.
			g.DrawString(comm.m_Properties.m_sText, m_Parent.Font, m_Brush, rect, m_SF);
		}
		
		/// <summary>
		/// Draws the command background.
		/// </summary>
		/// <param name="comm">Command that needs painting.</param>
		/// <param name="g">Graphics object to be used.</param>
		public virtual void DrawCommandBackground(NCommand comm, Graphics g)
		{
			// The Windows-default scheme has its own routine, which may defer to the visual-styles
			// renderer.
			if (m_Palette.m_Scheme == ColorScheme.WindowsDefault)
			{
				DrawCommandBackgroundWinDef(comm, g);
				return;
			}

			Rectangle rect = comm.m_VisualState.m_Bounds;
			LinearGradientMode mode = LinearGradientMode.Vertical;
			
			switch (comm.m_VisualState.m_State)
			{
				// Unchecked commands in the Default state get no fill, so the parent background
				// shows through.
				case CommandState.Default:
					if (comm.m_bChecked)
						FillCheck(g, rect, mode);
					break;
				case CommandState.Hovered:
					// A checked command that is hovered looks pushed. So does one with subcommands
					// while the parent runs a hook loop, which keeps an open menu's header
					// highlighted as pushed as the pointer moves across it.
					if (comm.m_bChecked)
						FillPush(g, rect, mode);
					else if (m_Parent is INHookProvider && ((INHookProvider)m_Parent).LoopEntered && comm.m_Commands.Count > 0)
						FillPush(g, rect, mode);
					else
						FillHover(g, rect, mode);
					break;
				case CommandState.Pushed:
					FillPush(g, rect, mode);
					// When an arrow is shown, the arrow area is painted again with the hover fill
					// on top of the pushed fill, so the two parts of a split button look
					// different.
					if (comm.ShouldShowArrow())
					{
						rect = GetArrowRect(comm);
						FillHover(g, rect, mode);
					}
					break;
				case CommandState.DroppedDown:
					FillDefault(g, rect, mode);
					break;
			}
		}

		/// <summary>
		/// Draws the command backround in Windows Standard appearance.
		/// </summary>
		/// <param name="comm"></param>
		/// <param name="g"></param>
		protected internal virtual void DrawCommandBackgroundWinDef(NCommand comm, Graphics g)
		{
			Rectangle rect = comm.m_VisualState.m_Bounds;
			LinearGradientMode mode = LinearGradientMode.Vertical;

			// Without themes, only DroppedDown gets a fill. The other states rely on the 3D
			// borders drawn in DrawCommandBorder.
			if(!m_Palette.m_XPThemesEnabled)
			{
				if(comm.m_VisualState.m_State == CommandState.DroppedDown)				
					FillDefault(g, rect, mode);
				return;
			}

			// Part and state index the "TOOLBAR" theme class. State 0 is kept for an unchecked
			// command in the Default state.
			int part = 1;
			int state = 0;
			switch (comm.m_VisualState.m_State)
			{
				case CommandState.Default:				
					if(comm.m_bChecked)
						state = 5; //TS_CHECKED
					break;
				case CommandState.Hovered:					
					if(comm.m_bChecked)
						state = 6; //TS_HOTCHECKED
					else
						state = 2; //TS_HOT
					break;
				case CommandState.DroppedDown:
					// DroppedDown does not use part 1; it passes part -1 with state 0.
					part = -1;					
					break;
				case CommandState.Pushed:
					state = 3; //TS_PRESSED;
					break;
			}
			NUIRenderer.DrawThemeBackground(m_Parent.Handle, "TOOLBAR", g, part, state, rect);
		}

		/// <summary>
		/// Draws the separator bar within the command.
		/// </summary>
		/// <param name="comm">Command that needs painting.</param>
		/// <param name="g">Graphics object to be used.</param>
		public virtual void DrawSeparator(NCommand comm, Graphics g)
		{
			// A command moved into the overflow area has no place on the bar, so its separator is
			// skipped.
			if(comm.m_VisualState.m_bHiddenOverflow)
				return;

			Rectangle command_rect = comm.m_VisualState.m_Bounds;

			Rectangle parent_rect = m_Parent.ClientRectangle;
			Rectangle sepnext;
			Color lighter = m_Palette.m_ColorTable.m_Control.LightLight;
			Color dark = m_Palette.m_ColorTable.m_Control.Dark;
			CommandLayout mode = m_Parent.m_CommandLayout;

			// Each case draws a dark line and then a light line one pixel further on, 4 and 3
			// pixels before the command's leading edge, which gives an etched groove. Single-row
			// and single-column layouts span the parent with 4 and 6 pixel margins. Wrapping
			// layouts span only the row that holds the command.
			switch (mode) 
			{
				case CommandLayout.HorizontalSingleRow			: 
					m_Pen.Color = dark;
					g.DrawLine(m_Pen, command_rect.Left - 4, 4, command_rect.Left - 4, parent_rect.Height - 6);
					m_Pen.Color = lighter;
					g.DrawLine(m_Pen, command_rect.Left - 3, 4, command_rect.Left - 3, parent_rect.Height - 6);
					break;
				case CommandLayout.VerticalMaxWidth		:
				case CommandLayout.VerticalSingleColumn		: 
					m_Pen.Color = dark;
					g.DrawLine(m_Pen, 4, command_rect.Top - 4, parent_rect.Width - 6, command_rect.Top - 4);
					m_Pen.Color = lighter;
					g.DrawLine(m_Pen, 4, command_rect.Top - 3, parent_rect.Width - 6, command_rect.Top - 3);
					break;
				case CommandLayout.HorizontalWrapping		: 
					NCommandRow command_layout = m_Parent.m_Layout.FindRow(comm);
					
					// If the command's row is not found, no separator is drawn.
					if (command_layout == null)
						return;

					sepnext = new Rectangle(command_layout.m_Location, command_layout.m_Size);
					m_Pen.Color = dark;
					g.DrawLine(m_Pen, command_rect.Left - 4, sepnext.Top + 4, command_rect.Left - 4, sepnext.Bottom - 4);
					m_Pen.Color = lighter;
					g.DrawLine(m_Pen, command_rect.Left - 3, sepnext.Top + 4, command_rect.Left - 3, sepnext.Bottom - 4);
					break;
				case CommandLayout.VerticalWrapping			: 
					command_layout = m_Parent.m_Layout.FindRow(comm); 
					
					if (command_layout == null)
						return;
					
					sepnext = new Rectangle(command_layout.m_Location, command_layout.m_Size);
					m_Pen.Color = dark;
					// The line runs from Left+3 to Right-4, not 4 and 4 as in the other cases, so
					// its ends sit slightly differently from the other layouts.
					g.DrawLine(m_Pen, sepnext.Left + 3, command_rect.Top - 4, sepnext.Right - 4, command_rect.Top - 4);
					m_Pen.Color = lighter;
					g.DrawLine(m_Pen, sepnext.Left + 3, command_rect.Top - 3, sepnext.Right - 4, command_rect.Top - 3);
					break; 
			}
		}

		/// <summary>
		/// Draws the mark where a dragged command will be dropped.
		/// </summary>
		protected internal virtual void DrawDragMark(Graphics g, Rectangle rect)
		{
			// The brush is created for this call and freed by using, so the shared m_Brush keeps
			// its color.
			using(SolidBrush brush = new SolidBrush(m_Palette.m_ColorTable.m_ControlText.Color))
				g.FillRectangle(brush, rect);
		}

		/// <summary>
		/// Draws the command border.
		/// </summary>
		/// <param name="comm">Command that needs painting.</param>
		/// <param name="g">Graphics object to be used.</param>
		public virtual void DrawCommandBorder(NCommand comm, Graphics g)
		{
			Rectangle rect = comm.m_VisualState.m_Bounds;

			bool draw_border = false;
			// This border color is the default, and the cases below may change it. The shared pen
			// keeps whatever color is set last.
			m_Pen.Color = m_Palette.m_ColorTable.m_Border.Color;

			if (m_Palette.m_Scheme == ColorScheme.WindowsDefault)
			{
				if(m_Palette.m_XPThemesEnabled)
				{
					// With themes on, the themed background already shows most states, so a border
					// is added only when dropped down.
					draw_border = comm.m_VisualState.m_State == CommandState.DroppedDown;
				}
				else
				{
					// Without themes, these states draw a classic 3D edge directly and leave
					// draw_border false. Only DroppedDown falls through to the palette border
					// below.
					switch (comm.m_VisualState.m_State)
					{
						case CommandState.Default:
							if(comm.m_bChecked)
								ControlPaint.DrawBorder3D(g, rect, Border3DStyle.SunkenOuter);
							break;
						case CommandState.Hovered:
							if(comm.m_bChecked)
								ControlPaint.DrawBorder3D(g, rect, Border3DStyle.SunkenOuter);
							else
								ControlPaint.DrawBorder3D(g, rect, Border3DStyle.RaisedInner);
							break;
						case CommandState.Pushed:
							ControlPaint.DrawBorder3D(g, rect, Border3DStyle.SunkenOuter);
							break;
						case CommandState.DroppedDown:
							draw_border = true;
							break;
					}
				}
			}
			else
			{
				switch (comm.m_VisualState.m_State)
				{
					case CommandState.Default:
						m_Pen.Color = m_Palette.m_ColorTable.m_Border.Color;
						if(comm.m_bChecked)
							draw_border = true;
						break;
					// Pushed and hovered share the selected-border color. A checked command in the
					// Default state uses the plain border color.
					case CommandState.Pushed:
					case CommandState.Hovered:
						draw_border = true;
						m_Pen.Color = m_Palette.m_ColorTable.m_SelectedBorder.Color;
						break;
					case CommandState.DroppedDown:
						draw_border = true;
						m_Pen.Color = m_Palette.m_ColorTable.m_Border.Color;
						break;
				}
			}
			
			if(draw_border)
			{			
				// Width and height are reduced by one so that the right and bottom strokes fall
				// inside the bounds. For example, 23x22 bounds give a 22x21 outline.
				rect.Width -= 1;
				rect.Height -= 1;
				NUIRenderer.DrawBorder3D(g, rect, GetBorderStyle(comm), m_Palette.m_ColorTable.m_ControlLight.Color, m_Pen.Color);
			}
		}
		
		/// <summary>
		/// Draws the arrow that opens the drop down 
		/// </summary>
		/// <param name="comm">Command that needs painting.</param>
		/// <param name="g">Graphics object to be used.</param>
		public virtual void DrawArrow(NCommand comm, Graphics g)
		{
			// This class draws no arrow. DrawCommand and DrawDesigning still call it whenever
			// ShouldShowArrow is true, so an arrow appears only when an override supplies it.
			return;
		}
	
		/// <summary>
		/// Draws the caption on the parent, if the parent itsef is a command.
		/// </summary>
		/// <param name="g"></param>
		protected internal virtual void DrawCaption(Graphics g)
		{
			// When the parent holds a caption command, twice the caption height is kept free at
			// the right for it. For example, a caption height of 16 on a 200-pixel-wide parent
			// gives 200-32-1 = 167 pixels of text width; without a caption command it gives 183.
			NCommand caption = m_Parent.m_Commands[LoadType.Caption];
			int	indent = m_Parent.m_iCaptionHeight;
			if (caption != null)
				indent *= 2;
			// The band is one pixel taller than the caption height and spans the full width.
			Rectangle rect = new Rectangle(0, 0, m_Parent.Width, m_Parent.m_iCaptionHeight + 1);
			m_Brush.Color = m_Palette.m_ColorTable.m_Caption.Color ;
			g.FillRectangle(m_Brush, rect);
			SmoothingMode old_smoothing = g.SmoothingMode;
			g.SmoothingMode = SmoothingMode.AntiAlias;
			// m_SF is shared with DrawText, so alignment and flags are saved here and restored
			// after drawing.
			StringAlignment saved_alignment = m_SF.Alignment;
			StringFormatFlags saved_flags = m_SF.FormatFlags;
			m_SF.Alignment = StringAlignment.Near;
			// Clearing NoClip keeps the title inside the narrowed rectangle, so it cannot run into
			// the space kept for the caption command.
			m_SF.FormatFlags &= ~StringFormatFlags.NoClip;
			rect.Width = m_Parent.Width - indent - 1;
			m_Brush.Color = m_Palette.m_ColorTable.m_CaptionText.Color ;
			try
			{
				// If the bold font cannot be created or used, the catch draws the title in the
				// parent's own font.
				Font bold = new Font ("Tahoma", m_Parent.Font.SizeInPoints, FontStyle.Bold);
				g.DrawString(m_Parent.ToString(), bold, m_Brush, rect, m_SF);
				bold.Dispose();
			}
			catch
			{
				g.DrawString(m_Parent.ToString(), m_Parent.Font, m_Brush, rect, m_SF);
			}
			m_SF.Alignment = saved_alignment;
			m_SF.FormatFlags = saved_flags;
			g.SmoothingMode = old_smoothing;
		}

		/// <summary>
		/// Draws the grabber strip of the parent control.
		/// </summary>
		/// <param name="g">Graphics to be used in the drawing process.</param>
		/// <param name="r">Rectangle in which the gripper mus be drawn. It is the setting of the gripper own area however. Must be normalized before the drawing.</param>
		protected internal virtual void DrawGripper(Graphics g, Rectangle r)
		{
			Rectangle spot;
			switch (m_Parent.m_CommandLayout)
			{
				case CommandLayout.HorizontalSingleRow		: 
				case CommandLayout.HorizontalWrapping		:
					// Light and dark dots are each 2x2 pixels, 4 pixels apart, with the dark row
					// one pixel up and left of the light one, so each dot looks raised. In
					// horizontal layouts the dots run down the strip. For a 25-pixel-high parent
					// with r.Top 0, light dots start at Y 6, 10, 14 and 18, and dark dots at 5, 9,
					// 13 and 17.
					spot = new Rectangle(r.Left + 4, r.Top + 6, 2, 2);
					m_Brush.Color = m_Palette.m_ColorTable.m_Control.LightLight;
					// The loop limit comes from the parent's height, not from r, so the dots reach
					// almost to the parent's bottom edge.
					while (spot.Y < m_Parent.Height - 5) 
					{
						g.FillRectangle(m_Brush, spot);
						spot.Offset(0, 4);
					}
					spot = new Rectangle(r.Left + 3, r.Top + 5, 2, 2);
					m_Brush.Color = m_Palette.m_ColorTable.m_Control.DarkDark;
					while (spot.Y < m_Parent.Height - 6) 
					{
						g.FillRectangle(m_Brush, spot);
						spot.Offset(0, 4);
					}
					break;
				case CommandLayout.VerticalMaxWidth		:
				case CommandLayout.VerticalSingleColumn		:
				case CommandLayout.VerticalWrapping			:
					// In vertical layouts the dots run across the strip, and the parent's width
					// minus 5 is the limit for both rows.
					spot = new Rectangle(r.Left + 5, r.Top + 5, 2, 2);
					m_Brush.Color = m_Palette.m_ColorTable.m_Control.LightLight;
					while (spot.X < m_Parent.Width - 5) 
					{
						g.FillRectangle(m_Brush, spot);
						spot.Offset(4, 0);
					}
					spot = new Rectangle(r.Left + 4, r.Top + 4, 2, 2);
					m_Brush.Color = m_Palette.m_ColorTable.m_Control.DarkDark;
					while (spot.X < m_Parent.Width - 5) 
					{
						g.FillRectangle(m_Brush, spot);
						spot.Offset(4, 0);
					}
					break;
			}
		}

		#endregion

		#region Measurment

		/// <summary>
		/// Returns the command's text box.
		/// </summary>
		/// <param name="comm">Command whose box is needed.</param>
		/// <returns>Command's text box.</returns>
		protected internal virtual Rectangle GetTextRect(NCommand comm)
		{
			// An empty rectangle in this class. DrawText draws into whatever this returns.
			return Rectangle.Empty;
		}

		/// <summary>
		/// Returns the command's gripper rectangle.
		/// </summary>
		/// <returns>Command's gripper rectangle.</returns>
		protected internal virtual Rectangle GetGripperRect()
		{
			Rectangle gripper_rect = Rectangle.Empty;
			// The strip lies along the leading edge: GRIPPER_SIZE wide at the left in horizontal
			// layouts, and GRIPPER_SIZE high at the top in vertical ones. Any other layout value
			// gives an empty rectangle.
			switch (m_Parent.m_CommandLayout)
			{
				case CommandLayout.HorizontalSingleRow		: 
				case CommandLayout.HorizontalWrapping		: 
					gripper_rect = new Rectangle(0, 0, NCommandConstants.GRIPPER_SIZE, m_Parent.Height);
					break;
				case CommandLayout.VerticalMaxWidth		:
				case CommandLayout.VerticalSingleColumn		:
				case CommandLayout.VerticalWrapping			: 
					gripper_rect = new Rectangle(0, 0, m_Parent.Width, NCommandConstants.GRIPPER_SIZE);
					break;
			}

			return gripper_rect;
		}

		/// <summary>
		/// Returns the command's image box.
		/// </summary>
		/// <param name="comm">Command whose box is needed.</param>
		/// <returns>Command's image box.</returns>
		protected internal virtual Rectangle GetImageRect(NCommand comm)
		{
			// An empty rectangle in this class. DrawImage places the image where this points.
			return Rectangle.Empty;
		}						   
		
		/// <summary>
		/// Returns the command's dropdown arrow rectangle.
		/// </summary>
		/// <param name="comm">Command whose box is needed.</param>
		/// <returns>Command's dropdown arrow rectangle.</returns>
		protected internal virtual Rectangle GetArrowRect(NCommand comm)
		{
			// An empty rectangle in this class. The pushed-state hover fill in
			// DrawCommandBackground uses it for the arrow area.
			return Rectangle.Empty;
		}

		#endregion

		#region UpdateBrushes

		/// <summary>
		/// Sets the shared brush for a command's text: GrayText when disabled, whatever the state.
		/// The Windows-default scheme keeps ControlText when hovered or pushed, and other schemes
		/// use HighlightText there.
		/// </summary>
		protected internal virtual void UpdateTextBrush(NCommand comm)
		{
			if (!comm.m_bEnabled)
			{
				m_Brush.Color = SystemColors.GrayText;
				return;
			}
			
			bool winDef = m_Palette.m_Scheme == ColorScheme.WindowsDefault;

			switch (comm.m_VisualState.m_State )
			{
				case CommandState.Default:
				case CommandState.DroppedDown:
					m_Brush.Color = m_Palette.m_ColorTable.m_ControlText.Color;
					break;
				case CommandState.Pushed:
				case CommandState.Hovered:
					m_Brush.Color = winDef ? m_Palette.m_ColorTable.m_ControlText.Color : m_Palette.m_ColorTable.m_HighlightText.Color;
					break;
			}
		}

		/// <summary>
		/// Horizontal layouts and VerticalMaxWidth only clear the vertical flag and leave Alignment
		/// as it was. Single-column and vertical-wrapping layouts set the flag and Near alignment.
		/// </summary>
		protected internal virtual void UpdateStringFormat()
		{
			switch (m_Parent.m_CommandLayout)
			{
				case CommandLayout.HorizontalSingleRow		: 
				case CommandLayout.HorizontalWrapping		:  
				case CommandLayout.VerticalMaxWidth		: 
					m_SF.FormatFlags &= ~StringFormatFlags.DirectionVertical;
					break;
				case CommandLayout.VerticalSingleColumn		:
				case CommandLayout.VerticalWrapping			:
					m_SF.FormatFlags |= StringFormatFlags.DirectionVertical;
					m_SF.Alignment = StringAlignment.Near;
					break;
			}
		}

		#endregion

		#region Helpers
		
		protected virtual void DrawStandardParentBackground(Graphics g)
		{
			LinearGradientMode mode = LinearGradientMode.Vertical;
			Rectangle rect;

			int caption_height = 0;
			// The filled area starts below the caption. Its height is still the full parent
			// height, so the part below the client area is left to clipping.
			if(m_Parent.m_bShowCaption)
				caption_height += m_Parent.m_iCaptionHeight;

			switch (m_Parent.m_CommandLayout)
			{
				case CommandLayout.VerticalSingleColumn		:
				case CommandLayout.VerticalWrapping			:
					// Vertical single-column and wrapping bars shade from left to right. Every
					// other layout, VerticalMaxWidth included, keeps the top-to-bottom gradient.
					mode = LinearGradientMode.Horizontal;
					break;
			}
		
			rect = new Rectangle(0, caption_height , m_Parent.Width, m_Parent.Height);
			
			// GDI+ will not build a LinearGradientBrush from an empty rectangle, so a zero-sized
			// parent skips painting.
			if(rect.Width == 0 || rect.Height == 0)
				return;

			// Standard gradient
			if (m_Palette.m_Scheme == ColorScheme.WindowsDefault && !m_Palette.m_XPThemesEnabled)
			{
				// The classic scheme without themes uses a flat blend of Control and
				// ControlLightLight instead of a gradient.
				m_Brush.Color = NColorHelper.CalculateColor(SystemColors.Control, SystemColors.ControlLightLight, 190);
				g.FillRectangle(m_Brush, rect);
				return;
			}

			Color dark = m_Palette.m_ColorTable.m_ControlLight.Color ;
			Color light = m_Palette.m_ColorTable.m_ControlDark.Color ;

			LinearGradientBrush lgb = new LinearGradientBrush(rect, dark, light, mode);
			// m_Blend, from the base class, sets how colors are spread along the gradient.
			lgb.Blend = m_Blend;
			g.FillRectangle(lgb, rect);
			lgb.Dispose();
		}

		protected virtual void DrawXPParentBackground(Graphics g)
		{
			Rectangle clipping = m_Parent.ClientRectangle;
			// Inside an NToolbarDock the dock's own themed background is painted through.
			// Otherwise a "REBAR" theme part is painted with no window handle.
			bool in_toolbar = m_Parent.Parent is NToolbarDock;

			if(in_toolbar)
			{
				NUIRenderer.DrawThemeParentBackground(m_Parent.Handle, g, clipping);
			}
			else
			{
				NUIRenderer.DrawThemeBackground(IntPtr.Zero, "REBAR", g, 6, 1, clipping);
			}
		}
		
		/// <summary>
		/// Disposes objects used by this instance of NCommandRenderer.
		/// </summary>
		/// <param name="disposing"></param>
		protected override void Dispose(bool disposing)
		{
			// Only the parent reference is dropped here. The shared drawing objects are left to
			// the base Dispose.
			if(disposing)
			{
				m_Parent = null;
			}
			base.Dispose(disposing);
		}

		/// <summary>
		/// Maps palette style and command state to the border style used by DrawCommandBorder. Flat
		/// is always flat; any other style except Light3D gives None. Under Light3D, hovered and
		/// dropped-down commands look raised, pushed and checked ones sunken, and unchecked Default
		/// ones have no border.
		/// </summary>
		internal BorderStyle3D GetBorderStyle(NCommand comm)
		{
			switch (m_Palette.m_Style3D)
			{
				case Style3D.Flat:
					return BorderStyle3D.Flat;
				case Style3D.Light3D:
					switch (comm.m_VisualState.m_State)
					{
						case CommandState.Default:
							if (comm.m_bChecked)
								return BorderStyle3D.SunkenOuter;
							else
								return BorderStyle3D.None;
						case CommandState.Hovered:
							return BorderStyle3D.RaisedInner;
						case CommandState.Pushed:
							return BorderStyle3D.SunkenOuter;
						case CommandState.DroppedDown:
							return BorderStyle3D.RaisedInner;
					}
					break;
			}

			return BorderStyle3D.None;
		}
	
#region Chevron

		internal void DrawChevron(Graphics g, NPendantCommand chevron)
		{
			// Simple chevrons are painted like ordinary commands. Others get a gradient clipped to
			// the chevron's path.
			if (chevron.IsSimple())
			{
				DrawSimpleChevron(g, chevron);
				return;
			}

			Rectangle rect = chevron.m_VisualState.m_Bounds;
			// An empty bounds rectangle would make the gradient brush throw, so nothing is drawn.
			if (rect.Width == 0 || rect.Height == 0)
				return;
			// The clip is saved and restored around the fill, so the arrows drawn afterwards are
			// not limited to the path.
			GraphicsState old = g.Save();

			g.SetClip(chevron.m_Path);

			LinearGradientMode mode = GradientMode;
			// Default uses a gradient from ControlDark to Control.Dark along the layout's
			// direction. Hovered and dropped-down reuse the command fills. Pushed gets no fill
			// here.
			if(chevron.m_VisualState.m_State == CommandState.Default)
			{
				LinearGradientBrush bkg =  new LinearGradientBrush(rect, m_Palette.m_ColorTable.m_ControlDark.Color, m_Palette.m_ColorTable.m_Control.Dark, mode);
				g.FillRectangle(bkg, rect);
				bkg.Dispose();
			}
			else if (chevron.m_VisualState.m_State == CommandState.Hovered)
				FillHover(g, rect, mode);
			else if (chevron.m_VisualState.m_State == CommandState.DroppedDown)
				FillPush(g, rect, mode);
			
			g.Restore(old);
			DrawChevronArrows(g, chevron);
		}

		internal void DrawSimpleChevron(Graphics g, NPendantCommand chevron)
		{
			// Reuses the normal command background and border, so a simple chevron follows the
			// same state and scheme rules as a button.
			DrawCommandBackground(chevron, g);

			//Border
			DrawCommandBorder(chevron, g);

			//Brush color
			switch (chevron.m_VisualState.m_State)
			{
				// Sets the shared brush before the arrows are drawn: CaptionText in Default,
				// ControlText when hovered or dropped down.
				case CommandState.Default:
					m_Brush.Color = m_Palette.m_ColorTable.m_CaptionText.Color ;
					break;
				case CommandState.Hovered:
				case CommandState.DroppedDown:
					m_Brush.Color = m_Palette.m_ColorTable.m_ControlText.Color ;
					break;
			}

			DrawChevronArrows(g, chevron);
		}

		internal void DrawChevronArrows(Graphics g, NPendantCommand comm)
		{
			Rectangle r = comm.m_VisualState.m_Bounds;
			Rectangle r0 = r;
			bool simple = comm.IsSimple();
			
			// The arrow box starts 3 pixels inside the chevron on every side.
			r0.Inflate(-3, -3);

			if (simple)
			{
				//Draw the arrow pointing down
				int left = r0.Width;
				// The box is forced to an even width so its half-height arrow stays symmetric. For
				// 21x21 bounds, r0 is 15 wide, which becomes 14; its height becomes 7, and it
				// moves down 4 and right 1.
				if ((left & 1) != 0)
					left--;
				r0.Width = left;
				r0.Height = (left / 2);
				r0.Y += (left / 3);
				r0.X += 1;
				DrawArrow(g, r0, Direction.Bottom);
				return;
			}

			// A vertical bar's chevron points right, and a horizontal bar's points down.
			bool vert = comm.IsVertical();
			Direction arrow_direction = vert ? Direction.Right : Direction.Bottom;
			//Draw the arrow in the direction depending on the orientation
			if (vert)
			{
				// In the vertical case, an even height sets the arrow and its width is half of it.
				// X is placed 4 pixels in from the far edge, counting from zero and not from
				// r.Left. For 24-pixel-high bounds, r0 is 18 high and 9 wide.
				int side = r0.Height;
				if ((side & 1) != 0)
					side--;
				r0.Height = side;
				r0.Width = (side /2);
				r0.X = r.Width - r0.Width - 4;
			}
			else
			{
				int side = r0.Width;
				if ((side & 1) != 0)
					side --;
				r0.Width = side;
				r0.Height = (side / 2);
				r0.Y = r.Height - r0.Height - 4;
				r0.X += 1;
			}
			
			// Each arrow is drawn twice: first in white, one pixel down-right, then in black at
			// the true spot, which gives a light shadow. The bar beside it is drawn the same way.
			r0.Offset(1, 1);
			m_Brush.Color = Color.White;
			DrawArrow(g, r0, arrow_direction);
			r0.Offset(-1, -1);
			m_Brush.Color = Color.Black;
			DrawArrow(g, r0, arrow_direction);
		
			//Draw the line beside the arrow
			m_Pen.Color = Color.White;
			if (vert)
				g.DrawLine(m_Pen, r0.Left - 2, r0.Top + 1, r0.Left - 2, r0.Bottom);
			else
				g.DrawLine(m_Pen, r0.Left, r0.Y - 2, r0.Right - 1, r0.Y - 2);

			m_Pen.Color = Color.Black;

			if (vert)
				g.DrawLine(m_Pen, r0.Left - 3, r0.Top + 1, r0.Left - 3, r0.Bottom);
			else
				g.DrawLine(m_Pen, r0.Left, r0.Y - 3, r0.Right - 1, r0.Y - 3);

			// The extra pair of small arrows, at both ends of the chevron, shows only when
			// commands are hidden.
			if (!comm.HasHiddenCommands)
				return;
			
			if (vert)
			{
				arrow_direction = Direction.Bottom;
				// In vertical bars the extra arrows are 4x2 and point down, one near the top and
				// one near the bottom of the chevron.
				r0 = new Rectangle(r.Left + 4, r.Top + 4, 4, 2);
				r0.Offset(1, 1);
				m_Brush.Color = Color.White;
				DrawArrow(g, r0, arrow_direction);
				r0.Offset(-1, -1);
				m_Brush.Color = Color.Black;
				DrawArrow(g, r0, arrow_direction);
				
				r0 = new Rectangle(r.Left + 4, r.Bottom - 5, 4, 2);
				r0.Offset(1, 1);
				m_Brush.Color = Color.White;
				DrawArrow(g, r0, arrow_direction);
				r0.Offset(-1, -1);
				m_Brush.Color = Color.Black;
				DrawArrow(g, r0, arrow_direction);
			}
			else
			{
				arrow_direction = Direction.Right;
				// In horizontal bars the extra arrows are 2x4 and point right, one near each side.
				r0 = new Rectangle(r.Left + 3, r.Top + 4, 2, 4);
				r0.Offset(1, 1);
				m_Brush.Color = Color.White;
				DrawArrow(g, r0, arrow_direction);
				r0.Offset(-1, -1);
				m_Brush.Color = Color.Black;
				DrawArrow(g, r0, arrow_direction);
				
				r0 = new Rectangle(r.Right - 5, r.Top + 4, 2, 4);
				r0.Offset(1, 1);
				m_Brush.Color = Color.White;
				DrawArrow(g, r0, arrow_direction);
				r0.Offset(-1, -1);
				m_Brush.Color = Color.Black;
				DrawArrow(g, r0, arrow_direction);
			}
		}

		/// <summary>
		/// Gives the gradient direction used for chevron fills. A null parent, which is the case
		/// after Dispose, yields Horizontal.
		/// </summary>
		internal LinearGradientMode GradientMode 
		{ 
			get 
			{ 
				if (m_Parent == null)
					return LinearGradientMode.Horizontal;	
			
				switch (m_Parent.m_CommandLayout)
				{
					case CommandLayout.HorizontalSingleRow		: 
					case CommandLayout.HorizontalWrapping		: 
					case CommandLayout.VerticalMaxWidth		:
						return LinearGradientMode.Vertical ;	
					default :
						break;
				}
				return LinearGradientMode.Horizontal;	
			}
		}

#endregion
		#endregion
		#endregion
	}

	/// <summary>
	/// A variant used where the parent's edge lines are not wanted. All other painting is inherited
	/// unchanged.
	/// </summary>
	internal class NCommandRendererNoBorder : NCommandRenderer
	{
		internal NCommandRendererNoBorder(NCommandParent parent) : base(parent)
		{
		}

		/// <summary>
		/// Draws nothing, so neither the bottom nor the right edge line appears.
		/// </summary>
		protected internal override void DrawParentBorder(Graphics g)
		{
			return;
		}
	}
}

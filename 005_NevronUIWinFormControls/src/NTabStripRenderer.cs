/*
 * Renders one tab of a tab strip at a time. DrawTab first runs UpdateFromTab, which caches the tab
 * and derives its bounds, text direction and gradient angle. It then paints the background, text,
 * image, border and focus rectangle in that order, or hands the same steps to DrawTabWinDef when
 * the palette scheme is WindowsDefault. The fields m_Tab, m_TabBounds, m_TextBounds,
 * m_TextTransform and m_fBrushAngle, and the shared m_StringFormat, m_Brush and m_Pen, are
 * rewritten as each tab is drawn, so the helpers only make sense right after UpdateFromTab has run
 * for the same tab. Background and border steps branch on tab style (Standard, Buttons,
 * MultiDocument), strip alignment, and the palette's 3D style or theme flag. DrawClientBorder and
 * DrawClientWinDefBorder draw the strip's client edge from the NTabInfo passed to them rather than
 * from the cached tab.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;


namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// This class is a base class for all tab strip renderer classes, that take care of
	/// rendering NTabStrip control object.
	/// </summary>
	public partial class NTabStripRenderer : NControlRenderer
    {
		#region Fields

		/// <summary>
		/// Gradient angle in degrees for the standard tab background, set by UpdateFromTab from the
		/// alignment: 270 for Top, 90 for Bottom, 180 for Left, 0 for Right.
		/// </summary>
		protected float m_fBrushAngle;
		/// <summary>
		/// Tab being drawn, cached by UpdateFromTab. Most helpers read it directly and depend on
		/// DrawTab having returned early for a null tab.
		/// </summary>
		protected NTab m_Tab;
		/// <summary>
		/// Bounds used by the standard-style painting: the rounded bounds of the tab's path for
		/// Standard tabs, otherwise the tab's own m_Bounds.
		/// </summary>
		protected Rectangle m_TabBounds;
		/// <summary>
		/// Layout rectangle for the text: the tab's text rect for horizontal text, or a rect at the
		/// origin with width and height swapped for vertical text drawn through m_TextTransform.
		/// </summary>
		protected Rectangle m_TextBounds;
		/// <summary>
		/// Maps m_TextBounds onto the tab's text rect; it stays identity for horizontal text, and
		/// DrawTabText uses that to choose the plain draw call.
		/// </summary>
		protected Matrix m_TextTransform;

		#endregion

		#region Constructors

		/// <summary>
		/// Sets up centred, untrimmed, single-line text. Later only the DirectionVertical flag is
		/// toggled per tab by UpdateFromTab, and UpdateTextTransform reads that flag to decide
		/// whether to rotate.
		/// </summary>
		public NTabStripRenderer()
		{
			m_fBrushAngle = 0;
			m_TabBounds = Rectangle.Empty;

			// Allocated once and reset for every tab by UpdateTextTransform.
			m_TextTransform = new Matrix();

			m_StringFormat.Alignment = StringAlignment.Center;
			m_StringFormat.LineAlignment = StringAlignment.Center;
			m_StringFormat.Trimming = StringTrimming.None;
			m_StringFormat.FormatFlags = StringFormatFlags.NoWrap;
		}

		#endregion

		#region Protected Methods

		protected override void CreatePaletteCore()
		{
			// The tab-control palette supplies the color table, scheme, 3D style and theme flag
			// that the draw methods branch on.
			m_Palette = new NTabControlPalette();
		}

		/// <summary>
		/// A null tab returns before anything is cached, leaving the previous tab's state in place;
		/// DrawTab then returns without drawing.
		/// </summary>
		protected virtual void UpdateFromTab(NTab tab)
		{
			if (tab == null)
				return;

			// cache the tab
			m_Tab = tab;

			// update the tab bounds
			if (tab.m_Info.Style == TabStyle.Standard)
			{
				// Standard tabs have a shaped outline, so their bounds come from the path's float
				// bounds rounded to integers, e.g. path bounds (10.4, 2.6, 60.6, 20.2) become (10,
				// 3, 61, 20).
				m_TabBounds = System.Drawing.Rectangle.Round(m_Tab.m_Path.GetBounds());
			}
			else
			{
				m_TabBounds = m_Tab.m_Bounds;
			}

			// udpate the text related data
			switch (m_Tab.m_Info.Align)
			{
				case TabAlign.Top:
				case TabAlign.Bottom:
					// On top and bottom strips the text is horizontal unless Vertical is chosen
					// explicitly; Automatic counts as horizontal.
					switch (m_Tab.m_Info.TextOrientation)
					{
						case TextOrientation.Automatic:
						case TextOrientation.Horizontal:
							m_StringFormat.FormatFlags &= ~StringFormatFlags.DirectionVertical;
							break;
						case TextOrientation.Vertical:
							m_StringFormat.FormatFlags |= StringFormatFlags.DirectionVertical;
							break;
					}

					// The angle feeds the gradient in DrawTabStandardBackground, giving a vertical
					// axis on top and bottom strips.
					m_fBrushAngle = m_Tab.m_Info.Align == TabAlign.Top ? 270f : 90f;
					break;
				case TabAlign.Left:
				case TabAlign.Right:
					// On left and right strips Automatic counts as vertical, so the text follows
					// the tab's long side unless Horizontal is chosen.
					switch (m_Tab.m_Info.TextOrientation)
					{
						case TextOrientation.Automatic:
						case TextOrientation.Vertical:
							m_StringFormat.FormatFlags |= StringFormatFlags.DirectionVertical;
							break;
						case TextOrientation.Horizontal:
							m_StringFormat.FormatFlags &= ~StringFormatFlags.DirectionVertical;
							break;
					}

					// Left and right strips get a horizontal gradient axis, so on every side it
					// runs across the strip.
					m_fBrushAngle = m_Tab.m_Info.Align == TabAlign.Left ? 180f : 0f;
					break;
			}
		}
		/// <summary>
		/// Vertical text is drawn upright into m_TextBounds and turned onto the tab's text rect:
		/// bottom to top on left tabs, top to bottom elsewhere. Horizontal text needs no transform.
		/// </summary>
		protected virtual void UpdateTextTransform()
		{
			Rectangle r = m_Tab.m_TextRect;
			// Reset first so a rotation from the previous tab never carries over to this one.
			m_TextTransform.Reset();
			if ((m_StringFormat.FormatFlags & StringFormatFlags.DirectionVertical) == 0)
			{
				m_TextBounds = r;
				return;
			}

			// Example: a text rect (10, 5, 16, 60) gives bounds (0, 0, 60, 16). On a left tab the
			// origin moves to (10, 65), and the -90 degree turn makes the 60-pixel side run up to
			// y 5 while the 16-pixel side spans x 10 to 26.
			m_TextBounds = new Rectangle(0, 0, r.Height, r.Width);
			if (m_Tab.m_Info.Align == TabAlign.Left)
			{
				m_TextTransform.Translate(r.Left, r.Bottom);
				m_TextTransform.Rotate(-90f);
			}
			else
			{
				// Here the origin is the rect's top-right corner and the 90 degree turn makes the
				// text's height extend leftward, back over the rect.
				m_TextTransform.Translate(r.Right, r.Top);
				m_TextTransform.Rotate(90f);
			}
		}
		/// <summary>
		/// Chooses the text color into m_Brush. A disabled strip gives grayed ControlText;
		/// otherwise the color depends on selection, tab style and hover. Hover counts only when
		/// HotTrack is on.
		/// </summary>
		protected virtual void UpdateTextBrush()
		{
			if (m_Tab == null)
				return;

			if (!m_Tab.m_Info.Parent.Enabled)
			{
				// The disabled check comes first, so it overrides selection and hover.
				m_Brush.Color = m_Palette.m_ColorTable.m_ControlText.GetGrayed(-100);
			}
			else
			{
				bool isWindowsDefault = m_Palette.m_Scheme == ColorScheme.WindowsDefault;

				bool hold = m_Tab.m_bHovered && m_Tab.m_Info.HotTrack;

				if (m_Tab.m_bSelected)
				{
					switch (m_Tab.m_Info.Style)
					{
						case TabStyle.Standard:
						case TabStyle.MultiDocument:
							m_Brush.Color = m_Palette.m_ColorTable.m_ControlText.Color;
							return;

						case TabStyle.Buttons:
							// Selected button tabs use the DarkDark shade of the control text.
							m_Brush.Color = m_Palette.m_ColorTable.m_ControlText.DarkDark;
							return;
					}
				}
				else
				{
					switch (m_Tab.m_Info.Style)
					{
						case TabStyle.Standard:
							m_Brush.Color = m_Palette.m_ColorTable.m_ControlText.Color;
							return;
						
						case TabStyle.Buttons:
							// Under the WindowsDefault scheme, unselected button tabs ignore hover
							// and keep the control text color.
							if (isWindowsDefault)
							{
								m_Brush.Color = m_Palette.m_ColorTable.m_ControlText.Color;
								return;
							}

							m_Brush.Color = hold ? m_Palette.m_ColorTable.m_Highlight.Color : m_Palette.m_ColorTable.m_ControlText.Color;
							return;
						
						case TabStyle.MultiDocument:
							// Unselected multi-document tabs use the Light control text shade and
							// switch to the Dark window text shade only when hot.
							m_Brush.Color = hold ? m_Palette.m_ColorTable.m_WindowText.Dark : m_Palette.m_ColorTable.m_ControlText.Light;
							return;
					}
				}
			}
		}
		/// <summary>
		/// Returns false when the text rect is under 2 pixels in either direction, or when the tab,
		/// shrunk by one pixel per side, is 20 pixels or less along the text direction. An
		/// alignment or orientation outside the listed cases also returns false.
		/// </summary>
		protected virtual bool ShouldDrawText()
		{
			// if the text rect is too small, do not draw the text
			Rectangle rTextRect = m_Tab.m_TextRect;
			if (rTextRect.Width < 2 || rTextRect.Height < 2)
				return false;

			Rectangle rTemp = m_Tab.m_Bounds;
			// Example: a top tab 22 wide shrinks to 20, so its horizontal text is skipped; at 23
			// wide it shrinks to 21 and the text is drawn.
			rTemp.Inflate(-1, -1);

			switch (m_Tab.m_Info.Align)
			{
				case TabAlign.Top:
				case TabAlign.Bottom:
					switch(m_Tab.m_Info.TextOrientation)
					{
						case TextOrientation.Automatic:
						case TextOrientation.Horizontal:
							return rTemp.Width > 20;
						case TextOrientation.Vertical:
							return rTemp.Height > 20;
					}
					break;
				case TabAlign.Left:
				case TabAlign.Right:
					switch (m_Tab.m_Info.TextOrientation)
					{
						case TextOrientation.Automatic:
						case TextOrientation.Vertical:
							return rTemp.Height > 20;
						case TextOrientation.Horizontal:
							return rTemp.Width > 20;
					}
					break;
			}

			return false;
		}

		/// <summary>
		/// Sets the brush color and the transform, then draws the tab text with the parent strip's
		/// font. Horizontal text goes straight into the tab's text rect; vertical text goes into
		/// the swapped m_TextBounds through the rotation.
		/// </summary>
		protected virtual void DrawTabText(Graphics g)
		{
			this.UpdateTextBrush();
			UpdateTextTransform();

			// the text format flags
			const int nFormatFlags = 32804;

			// if the transform is identity, use the draw string method
			if (m_TextTransform.IsIdentity)
			{
				NUIRenderer.DrawText(
					g,
					m_Tab.m_Info.Parent.Font,
					m_Tab.m_TextRect, 
					m_Tab.m_sText, 
					m_Brush.Color, 
					nFormatFlags);
			}
			else
			{
				// The transformed call takes m_TextBounds, which sits at the origin, because
				// m_TextTransform supplies the position on the tab.
				NUIRenderer.DrawTextTransformed(
					g,
					m_Tab.m_Info.Parent.Font,
					m_TextBounds,
					m_Tab.m_sText,
					m_Brush.Color,
					nFormatFlags,
					m_TextTransform);
			}
		}

		/// <summary>
		/// Draws nothing when the tab has no image rect or no image. Otherwise it passes to the
		/// image draw call whether the parent strip is disabled.
		/// </summary>
		protected virtual void DrawTabImage(Graphics g)
		{
			// no icon
			if (m_Tab.m_ImageRect == Rectangle.Empty)
				return;

			Image image = m_Tab.GetImage();
			if (image == null)
				return;

			// draw the icon
			NUIRenderer.DrawImage(g, image, m_Tab.m_ImageRect, !m_Tab.m_Info.Parent.Enabled, false);
		}

		/// <summary>
		/// Draws a dotted rectangle only for the selected tab, and only when the strip shows focus
		/// rects and currently has focus. The graphics state is saved and restored around the clip.
		/// </summary>
		protected virtual void DrawTabFocusRect(Graphics g)
		{
			NTabStrip tabStrip = m_Tab.m_Info.Parent;
			if (tabStrip == null)
				return;

			bool drawFocusRect =
				tabStrip.m_bShowFocusRect &&
				m_Tab.m_bSelected &&
				tabStrip.Focused;

			if(!drawFocusRect)
				return;

			// get the focus rectangle
			Rectangle rFocusRect = GetTabFocusRect();

			// cache the state of the graphics
			GraphicsState state = g.Save();

			// set the clipping
			g.SetClip(rFocusRect);

			// draw the focus rect
			rFocusRect.Width -= 1;
			rFocusRect.Height -= 1;

			// draw the rect
			m_Pen.DashStyle = DashStyle.Dot;
			m_Pen.Color = m_Palette.m_ColorTable.m_ControlText.Color;
			// Width and height were reduced by one above because DrawRectangle covers Width+1 by
			// Height+1 pixels; without that, the right and bottom edges would fall outside the
			// clip.
			g.DrawRectangle(m_Pen, rFocusRect);
			// The pen is shared by every helper, so its dash style goes back to solid before later
			// borders use it.
			m_Pen.DashStyle = DashStyle.Solid;

			// restore the state of the graphics
			g.Restore(state);
		}

		/// <summary>
		/// Border dispatch for the non-WindowsDefault path; a style outside the three listed draws
		/// no border.
		/// </summary>
		protected internal virtual void DrawTabBorder(Graphics g)
		{
			switch (m_Tab.m_Info.Style)
			{
				case TabStyle.Standard:
					DrawTabStandardBorder(g);
					break;
				case TabStyle.Buttons:
					DrawTabButtonsBorder(g);
					break;
				case TabStyle.MultiDocument:
					DrawTabMultiDocBorder(g);
					break;
			}
		}
		/// <summary>
		/// Draws the standard tab outline with antialiasing and restores the caller's smoothing
		/// mode at the end. Flat style strokes the whole path in DarkDark. Light3D draws light and
		/// dark edges per alignment, with quarter arcs at the rounded corners.
		/// </summary>
		protected internal virtual void DrawTabStandardBorder(Graphics g)
		{
			SmoothingMode mode = g.SmoothingMode;
			g.SmoothingMode = SmoothingMode.AntiAlias;

			Rectangle rect = m_TabBounds;

			int nCurveWidth = m_Tab.m_Info.CurveWidth;

			int nBottom, nRight;

			switch (m_Palette.m_Style3D)
			{
				case Style3D.Flat:

					m_Pen.Color = m_Palette.m_ColorTable.m_Control.DarkDark;
					g.DrawPath(m_Pen, m_Tab.m_Path);

					// Unselected bottom tabs get an extra line along their top edge, and
					// unselected right tabs one along their left edge.
					if (!m_Tab.m_bSelected)
					{
						switch (m_Tab.m_Info.Align)
						{
							case TabAlign.Bottom:
								g.DrawLine(m_Pen, rect.Left + 1, rect.Top, rect.Right - 1, rect.Top);
								break;
							case TabAlign.Right:
								g.DrawLine(m_Pen, rect.Left, rect.Top + 1, rect.Left, rect.Bottom - 1);
								break;
						}
					}

					break;
				case Style3D.Light3D:

					Color baseColor = m_Palette.m_ColorTable.m_Control.Color;
					Color light = NColorHelper.LightLight(baseColor);
					Color dark = NColorHelper.DarkDark(baseColor);

					switch (m_Tab.m_Info.Align)
					{
						case TabAlign.Top:
							m_Pen.Color = light;
							g.DrawPath(m_Pen, m_Tab.m_Path);
							// Top tabs stroke the path in the light color, then add a dark right
							// edge. For a selected tab that edge stops 3 pixels above the bottom
							// instead of 1, e.g. with bottom 30 it ends at 27 when selected and 29
							// otherwise.
							nBottom = (m_Tab.m_bSelected) ? rect.Bottom - 3 : rect.Bottom - 1;
							m_Pen.Color = dark;
							g.DrawLine(m_Pen, rect.Right, rect.Top + nCurveWidth, rect.Right, nBottom);
							break;
						case TabAlign.Bottom:
							m_Pen.Color = light;
							g.DrawLine(m_Pen, rect.Left, rect.Top, rect.Left, rect.Bottom - nCurveWidth - 1);
							// Arcs are drawn only when CurveWidth is positive. Each arc's bounding
							// square is 2 * CurveWidth, so a curve width of 4 gives an 8 by 8
							// square anchored at the corner.
							if (nCurveWidth > 0)
								g.DrawArc(m_Pen, rect.Left, rect.Bottom - 2 * nCurveWidth, 2 * nCurveWidth, 2 * nCurveWidth, 180, -90);
							m_Pen.Color = dark;
							g.DrawLine(m_Pen, rect.Left + nCurveWidth, rect.Bottom, rect.Right - nCurveWidth, rect.Bottom);
							if (nCurveWidth > 0)
								g.DrawArc(m_Pen, rect.Right - 2 * nCurveWidth, rect.Bottom - 2 * nCurveWidth, 2 * nCurveWidth, 2 * nCurveWidth, 90, -90);
							g.DrawLine(m_Pen, rect.Right, rect.Bottom - nCurveWidth, rect.Right, rect.Top);
							break;
						case TabAlign.Left:
							m_Pen.Color = light;
							g.DrawLine(m_Pen, rect.Right, rect.Top, rect.Left + nCurveWidth, rect.Top);
							if (nCurveWidth > 0)
								g.DrawArc(m_Pen, rect.Left, rect.Top, 2 * nCurveWidth, 2 * nCurveWidth, -90, -90);
							g.DrawLine(m_Pen, rect.Left, rect.Top + nCurveWidth, rect.Left, rect.Bottom - nCurveWidth);
							if (nCurveWidth > 0)
								g.DrawArc(m_Pen, rect.Left, rect.Bottom - 2 * nCurveWidth, 2 * nCurveWidth, 2 * nCurveWidth, 180, -90);
							// On left tabs the dark bottom edge ends 3 pixels short of the right
							// side for a selected tab and 1 pixel short otherwise, as with the top
							// case.
							nRight = (m_Tab.m_bSelected) ? rect.Right - 3 : rect.Right - 1;
							m_Pen.Color = dark;
							g.DrawLine(m_Pen, rect.Left + nCurveWidth, rect.Bottom, nRight, rect.Bottom);
							break;
						case TabAlign.Right:
							m_Pen.Color = light;
							g.DrawLine(m_Pen, rect.Left, rect.Top, rect.Right - nCurveWidth, rect.Top);
							if (nCurveWidth > 0)
								g.DrawArc(m_Pen, rect.Right - 2 * nCurveWidth, rect.Top, 2 * nCurveWidth, 2 * nCurveWidth, -90, 90);
							m_Pen.Color = dark;
							g.DrawLine(m_Pen, rect.Right, rect.Top + nCurveWidth, rect.Right, rect.Bottom - nCurveWidth);
							if (nCurveWidth > 0)
								g.DrawArc(m_Pen, rect.Right - 2 * nCurveWidth, rect.Bottom - 2 * nCurveWidth, 2 * nCurveWidth, 2 * nCurveWidth, 0, 90);
							g.DrawLine(m_Pen, rect.Left + 1, rect.Bottom, rect.Right - nCurveWidth, rect.Bottom);
							break;
					}

					break;
			}

			g.SmoothingMode = mode;
		}

		/// <summary>
		/// Draws the button-style frame, then a separator just past the tab's far edge unless the
		/// next tab is selected. Flat style frames only selected or hot tabs. Light3D draws
		/// SunkenOuter for the selected tab and RaisedInner for the others.
		/// </summary>
		protected internal virtual void DrawTabButtonsBorder(Graphics g)
		{
			// cache the rect
			Rectangle rTabRect = m_Tab.m_Bounds;

			// cache selected and hot info
			bool isSelected = m_Tab.m_bSelected;
			bool isNextSelected = m_Tab.m_bNextSelected;
			bool isHot = m_Tab.m_bHovered && m_Tab.m_Info.HotTrack;

			// The rect shrinks by one because DrawRectangle covers Width+1 pixels; the separator
			// offsets below are measured from this reduced rect.
			rTabRect.Width -= 1;
			rTabRect.Height -= 1;

			m_Pen.Color = m_Palette.m_ColorTable.m_Control.DarkDark;

			switch (m_Palette.m_Style3D)
			{
				case Style3D.Flat:

					if (isSelected  || isHot)
						g.DrawRectangle(m_Pen, rTabRect);
					
					break;
				case Style3D.Light3D:

					BorderStyle3D border3D = (isSelected) ? BorderStyle3D.SunkenOuter : BorderStyle3D.RaisedInner;
					NUIRenderer.DrawBorder3D(g, rTabRect, border3D, m_Palette.m_ColorTable.m_Control.Color, m_Palette.m_ColorTable.m_Control.DarkDark);

					break;
			}

			// and then draw the separator
			if (isNextSelected)
				return;

			switch (m_Tab.m_Info.Align)
			{
				case TabAlign.Top:
				case TabAlign.Bottom:
					switch (m_Palette.m_Style3D)
					{
						case Style3D.Flat:
							m_Pen.Color = m_Palette.m_ColorTable.m_Control.DarkDark;
							g.DrawLine(
								m_Pen, 
								rTabRect.Right + 3, 
								rTabRect.Top + 2, 
								rTabRect.Right + 3, 
								rTabRect.Bottom - 2);
							break;

						case Style3D.Light3D:
							m_Pen.Color = m_Palette.m_ColorTable.m_Control.LightLight;
							g.DrawLine(
								m_Pen, 
								rTabRect.Right + 4, 
								rTabRect.Top + 2, 
								rTabRect.Right + 4, 
								rTabRect.Bottom - 2);
							m_Pen.Color = m_Palette.m_ColorTable.m_Control.DarkDark;
							g.DrawLine(
								m_Pen, 
								rTabRect.Right + 3, 
								rTabRect.Top + 2, 
								rTabRect.Right + 3, 
								rTabRect.Bottom - 2);
							break;
					}
					break;

				case TabAlign.Left:
				case TabAlign.Right:
					// Left and right strips place the same separator horizontally below the tab, 3
					// and 4 pixels past the reduced bottom edge.
					switch (m_Palette.m_Style3D)
					{
						case Style3D.Flat:
							m_Pen.Color = m_Palette.m_ColorTable.m_Control.DarkDark;
							g.DrawLine(
								m_Pen, 
								rTabRect.Left + 2, 
								rTabRect.Bottom + 3, 
								rTabRect.Right - 2, 
								rTabRect.Bottom + 3);
							break;

						case Style3D.Light3D:
							m_Pen.Color = m_Palette.m_ColorTable.m_Control.LightLight;
							g.DrawLine(
								m_Pen, 
								rTabRect.Left + 2, 
								rTabRect.Bottom + 4, 
								rTabRect.Right - 2, 
								rTabRect.Bottom + 4);
							m_Pen.Color = m_Palette.m_ColorTable.m_Control.DarkDark;
							g.DrawLine(
								m_Pen, 
								rTabRect.Left + 2, 
								rTabRect.Bottom + 3, 
								rTabRect.Right - 2, 
								rTabRect.Bottom + 3);
							break;
					}
					break;
			}

		}
		/// <summary>
		/// An unselected multi-document tab gets only a thin divider on its leading edge, dropped
		/// when the previous tab is selected. The selected tab gets light leading edges and dark
		/// trailing edges. The WindowsDefault border path also uses this method when no theme is
		/// active.
		/// </summary>
		protected internal virtual void DrawTabMultiDocBorder(Graphics g)
		{
			// cache the rect
			Rectangle rTabRect = m_Tab.m_Bounds;
			
			// cache colors
			Color baseColor = m_Palette.m_ColorTable.m_Control.Color;
			Color light = NColorHelper.LightLight(baseColor);
			Color dark = NColorHelper.DarkDark(baseColor);
			Color lineColor = m_Palette.m_ColorTable.m_Control.DarkDark;

			// cache selected info
			bool isSelected = m_Tab.m_bSelected;
			bool isPrevSelected = m_Tab.m_bPrevSelected;

			switch (m_Tab.m_Info.Align)
			{
				case TabAlign.Top:
					if (!isSelected)
					{
						if (!isPrevSelected)
						{
							m_Pen.Color = lineColor;

							// The divider sits one pixel before the tab's left edge and is inset
							// from top and bottom; e.g. bounds (40, 0, 80, 20) give a line at x 39
							// from y 2 to 16.
							g.DrawLine(m_Pen, rTabRect.Left - 1, rTabRect.Top + 2, rTabRect.Left - 1, rTabRect.Bottom - 4);
						}
					}
					else
					{
						m_Pen.Color = light;
						g.DrawLine(m_Pen,rTabRect.Left, rTabRect.Bottom, rTabRect.Left, rTabRect.Top);
						g.DrawLine(m_Pen, rTabRect.Left, rTabRect.Top, rTabRect.Right, rTabRect.Top);

						m_Pen.Color = dark;
						g.DrawLine(m_Pen,rTabRect.Right, rTabRect.Top + 1, rTabRect.Right, rTabRect.Bottom - 1);
					}
					break;
				case TabAlign.Bottom:
					if (!isSelected)
					{
						if (!isPrevSelected)
						{
							m_Pen.Color = lineColor;

							g.DrawLine(m_Pen, rTabRect.Left - 1, rTabRect.Top + 4, rTabRect.Left - 1, rTabRect.Bottom - 3);
						}
					}
					else
					{
						m_Pen.Color = light;
						g.DrawLine(m_Pen, rTabRect.Left, rTabRect.Bottom - 1, rTabRect.Left, rTabRect.Top);

						m_Pen.Color = dark;
						g.DrawLine(m_Pen, rTabRect.Right, rTabRect.Top, rTabRect.Right, rTabRect.Bottom - 1);
						g.DrawLine(m_Pen, rTabRect.Left, rTabRect.Bottom - 1, rTabRect.Right, rTabRect.Bottom - 1);
					}
					break;
				case TabAlign.Left:
					if (!isSelected)
					{
						if (!isPrevSelected)
						{
							m_Pen.Color = lineColor;

							g.DrawLine(m_Pen, rTabRect.Left + 1, rTabRect.Top, rTabRect.Right - 4, rTabRect.Top);
						}
					}
					else
					{
						m_Pen.Color = light;
						// Selected left tabs draw their top edge one pixel above the bounds, and
						// the right-strip branch does the same.
						g.DrawLine(m_Pen, rTabRect.Left, rTabRect.Top - 1, rTabRect.Right, rTabRect.Top - 1);
						g.DrawLine(m_Pen, rTabRect.Left, rTabRect.Top - 1, rTabRect.Left, rTabRect.Bottom);

						m_Pen.Color = dark;
						g.DrawLine(m_Pen,rTabRect.Left,rTabRect.Bottom,rTabRect.Right,rTabRect.Bottom);
					}
					break;
				case TabAlign.Right:
					if (!isSelected)
					{
						if (!isPrevSelected)
						{
							m_Pen.Color = lineColor;

							g.DrawLine(m_Pen, rTabRect.Left + 3, rTabRect.Top, rTabRect.Right - 1, rTabRect.Top);
						}
					}
					else
					{
						m_Pen.Color = light;
						g.DrawLine(m_Pen, rTabRect.Left, rTabRect.Top - 1, rTabRect.Right - 1, rTabRect.Top - 1);

						m_Pen.Color = dark;
						g.DrawLine(m_Pen,rTabRect.Right - 1, rTabRect.Top - 1, rTabRect.Right - 1, rTabRect.Bottom);
						g.DrawLine(m_Pen,rTabRect.Left, rTabRect.Bottom, rTabRect.Right - 1, rTabRect.Bottom);
					}
					break;
			}
		}

		/// <summary>
		/// Border dispatch for the WindowsDefault scheme. Standard and Buttons get their own
		/// classic 3D borders, and MultiDocument reuses DrawTabMultiDocBorder.
		/// </summary>
		protected internal virtual void DrawTabWinDefBorder(Graphics g)
		{
			// Do not draw the normal border if the theme != off
			if (m_Palette.m_ThemeEnabled)
				return;

			switch (m_Tab.m_Info.Style)
			{
				case TabStyle.Standard:
					DrawTabWinDefStandardBorder(g);
					break;
				case TabStyle.MultiDocument:
					DrawTabMultiDocBorder(g);
					break;
				case TabStyle.Buttons:
					DrawTabWinDefButtonsBorder(g);
					break;
			}
		}
		/// <summary>
		/// Builds a classic 3D tab edge from four shades of the control color. The top and left
		/// sides are drawn light (LightLight, then Light one pixel inside), and the right and
		/// bottom sides dark (0.7 Dark outside, 0.3 Dark inside), with 2-pixel diagonal corners.
		/// </summary>
		protected internal virtual void DrawTabWinDefStandardBorder(Graphics g)
		{
			Rectangle rTabBounds = m_TabBounds;
			Color baseColor = m_Palette.m_ColorTable.m_Control.Color;
			Color light = ControlPaint.Light(baseColor, 0.4f);
			Color lightLight = ControlPaint.LightLight(baseColor);
			Color dark = ControlPaint.Dark(baseColor, 0.3f);
			Color darkDark = ControlPaint.Dark(baseColor, 0.7f);

			int nDraw3DOffset;

			switch (m_Tab.m_Info.Align)
			{
				
				case TabAlign.Top:
					// A selected top tab shortens its lightLight left edge and its right edges by
					// SelectedTabOffset + 1, and a sizing grip adds 2 more, even for unselected
					// tabs. Example: offset 2 with a grip gives 5, so the right edges stop at
					// Bottom - 5.
					nDraw3DOffset = (m_Tab.m_bSelected) ? m_Tab.m_Info.SelectedTabOffset + 1 : 0;
					if (m_Tab.m_Info.Parent.m_bShowSizingGrip)
						nDraw3DOffset += 2;

					m_Pen.Color = lightLight;
					g.DrawLine(m_Pen, rTabBounds.Left, rTabBounds.Bottom - nDraw3DOffset + 1, rTabBounds.Left, rTabBounds.Top + 2);
					g.DrawLine(m_Pen, rTabBounds.Left, rTabBounds.Top + 2, rTabBounds.Left + 2, rTabBounds.Top);
					g.DrawLine(m_Pen, rTabBounds.Left + 2, rTabBounds.Top, rTabBounds.Right - 2, rTabBounds.Top);

					m_Pen.Color = light;
					g.DrawLine(m_Pen, rTabBounds.Left + 1, rTabBounds.Bottom, rTabBounds.Left + 1, rTabBounds.Top + 2);
					g.DrawLine(m_Pen, rTabBounds.Left + 2, rTabBounds.Top + 1, rTabBounds.Right - 2, rTabBounds.Top + 1);

					m_Pen.Color = darkDark;
					g.DrawLine(m_Pen, rTabBounds.Right - 1, rTabBounds.Top + 1, rTabBounds.Right, rTabBounds.Top + 2);
					g.DrawLine(m_Pen, rTabBounds.Right, rTabBounds.Top + 2, rTabBounds.Right, rTabBounds.Bottom - nDraw3DOffset);
					m_Pen.Color = dark;
					g.DrawLine(m_Pen, rTabBounds.Right - 1, rTabBounds.Top + 2, rTabBounds.Right - 1, rTabBounds.Bottom - nDraw3DOffset);
					
					break;

				case TabAlign.Bottom:
					m_Pen.Color = lightLight;
					g.DrawLine(m_Pen, rTabBounds.Left, rTabBounds.Top, rTabBounds.Left, rTabBounds.Bottom - 2);
					g.DrawLine(m_Pen, rTabBounds.Left, rTabBounds.Bottom - 2, rTabBounds.Left + 2, rTabBounds.Bottom);

					m_Pen.Color = light;
					g.DrawLine(m_Pen, rTabBounds.Left + 1, rTabBounds.Top, rTabBounds.Left + 1, rTabBounds.Bottom - 2);

					m_Pen.Color = dark;
					g.DrawLine(m_Pen, rTabBounds.Left + 2, rTabBounds.Bottom - 1, rTabBounds.Right - 2, rTabBounds.Bottom - 1);
					g.DrawLine(m_Pen, rTabBounds.Right - 1, rTabBounds.Bottom - 2, rTabBounds.Right - 1, 0);

					m_Pen.Color = darkDark;
					g.DrawLine(m_Pen, rTabBounds.Left + 2, rTabBounds.Bottom, rTabBounds.Right - 2, rTabBounds.Bottom);
					g.DrawLine(m_Pen, rTabBounds.Right - 2, rTabBounds.Bottom, rTabBounds.Right, rTabBounds.Bottom - 2);
					g.DrawLine(m_Pen, rTabBounds.Right, rTabBounds.Bottom - 2, rTabBounds.Right, 2);
					break;

				case TabAlign.Left:
					// Left and right strips add the grip's 2 pixels only when the tab is selected.
					nDraw3DOffset = (m_Tab.m_bSelected) ? m_Tab.m_Info.SelectedTabOffset : 0;
					if (m_Tab.m_Info.Parent.m_bShowSizingGrip && m_Tab.m_bSelected)
						nDraw3DOffset += 2;

					m_Pen.Color = lightLight;
					// The lightLight top edge and the dark bottom edges stop nDraw3DOffset short
					// of the right side.
					g.DrawLine(m_Pen, rTabBounds.Right - nDraw3DOffset, rTabBounds.Top, rTabBounds.Left + 2, rTabBounds.Top);
					g.DrawLine(m_Pen, rTabBounds.Left + 2, rTabBounds.Top, rTabBounds.Left, rTabBounds.Top + 2);
					g.DrawLine(m_Pen, rTabBounds.Left, rTabBounds.Top + 2, rTabBounds.Left, rTabBounds.Bottom - 2);

					m_Pen.Color = light;
					g.DrawLine(m_Pen, rTabBounds.Left + 2, rTabBounds.Top + 1, rTabBounds.Right , rTabBounds.Top + 1);
					g.DrawLine(m_Pen, rTabBounds.Left + 1, rTabBounds.Top + 2, rTabBounds.Left + 1, rTabBounds.Bottom - 2);

					m_Pen.Color = dark;
					g.DrawLine(m_Pen, rTabBounds.Left + 2, rTabBounds.Bottom - 1, rTabBounds.Right - nDraw3DOffset, rTabBounds.Bottom - 1);

					m_Pen.Color = darkDark;
					g.DrawLine(m_Pen, rTabBounds.Left + 1, rTabBounds.Bottom - 1, rTabBounds.Left + 2, rTabBounds.Bottom);
					g.DrawLine(m_Pen, rTabBounds.Left + 2, rTabBounds.Bottom, rTabBounds.Right - nDraw3DOffset, rTabBounds.Bottom);

					break;

				case TabAlign.Right:
					
					nDraw3DOffset = (m_Tab.m_bSelected) ? m_Tab.m_Info.SelectedTabOffset : 0;
					if (m_Tab.m_Info.Parent.m_bShowSizingGrip && m_Tab.m_bSelected)
						nDraw3DOffset += 2;

					m_Pen.Color = lightLight;
					g.DrawLine(m_Pen, rTabBounds.Left + 2, rTabBounds.Top, rTabBounds.Right - 2, rTabBounds.Top);
					g.DrawLine(m_Pen, rTabBounds.Right - 2, rTabBounds.Top, rTabBounds.Right, rTabBounds.Top + 2);

					m_Pen.Color = light;
					g.DrawLine(m_Pen, rTabBounds.Left + 1, rTabBounds.Top + 1, rTabBounds.Right - 2, rTabBounds.Top + 1);

					m_Pen.Color = dark;
					g.DrawLine(m_Pen, rTabBounds.Right - 1, rTabBounds.Top + 2, rTabBounds.Right - 1, rTabBounds.Bottom - 2);
					g.DrawLine(m_Pen, rTabBounds.Left, rTabBounds.Bottom - 1, rTabBounds.Right - 2, rTabBounds.Bottom - 1);

					m_Pen.Color = darkDark;
					g.DrawLine(m_Pen, rTabBounds.Right, rTabBounds.Top + 2, rTabBounds.Right, rTabBounds.Bottom - 2);
					g.DrawLine(m_Pen, rTabBounds.Right, rTabBounds.Bottom - 2, rTabBounds.Right - 2, rTabBounds.Bottom);
					g.DrawLine(m_Pen, rTabBounds.Right - 2, rTabBounds.Bottom, rTabBounds.Left + 2, rTabBounds.Bottom);
					break;
			}
		}

		/// <summary>
		/// Draws a raised classic border after widening the rect 2 pixels on both sides across the
		/// strip; e.g. a top tab at Y 0, height 20 becomes Y -2, height 24.
		/// </summary>
		protected internal virtual void DrawTabWinDefMultiDocBorder(Graphics g)
		{
			// cache the rect
			Rectangle rTabRect = m_Tab.m_Bounds;

			// Expand the tab rect, due to the fact that 
			// the dark shadow was cut
			switch (m_Tab.m_Info.Align)
			{
				case TabAlign.Top:
				case TabAlign.Bottom:
					rTabRect.Y		-= 2;
					rTabRect.Height	+= 4;
					break;
				case TabAlign.Left:
				case TabAlign.Right:
					rTabRect.X		-= 2;
					rTabRect.Width	+= 4;
					break;
			}
			
			ControlPaint.DrawBorder3D(g, rTabRect, Border3DStyle.Raised);
		}

		/// <summary>
		/// Draws a classic sunken frame for the selected button and a raised one for the others.
		/// Unless the next tab is selected, it then adds a dark and a light separator 2 and 3
		/// pixels past the far edge, drawn with system pens rather than palette colors.
		/// </summary>
		protected internal virtual void DrawTabWinDefButtonsBorder(Graphics g)
		{
			// cache the rect
			Rectangle rTabRect = m_Tab.m_Bounds;

			// cache next selected info
			bool isNextSelected = m_Tab.m_bNextSelected;

			if (m_Tab.m_bSelected)
				ControlPaint.DrawBorder3D(g, rTabRect, Border3DStyle.Sunken);
			else
				ControlPaint.DrawBorder3D(g, rTabRect, Border3DStyle.Raised);

			// and then draw the separator
			if (isNextSelected)
				return;

			switch (m_Tab.m_Info.Align)
			{
				case TabAlign.Top:
				case TabAlign.Bottom:
					g.DrawLine(SystemPens.ControlDarkDark, rTabRect.Right + 2, rTabRect.Top + 2, rTabRect.Right + 2, rTabRect.Bottom - 2);
					g.DrawLine(SystemPens.ControlLightLight, rTabRect.Right + 3, rTabRect.Top + 2, rTabRect.Right + 3, rTabRect.Bottom - 2);  
					break;
				case TabAlign.Left:
				case TabAlign.Right:
					g.DrawLine(SystemPens.ControlDarkDark, rTabRect.Left + 2, rTabRect.Bottom + 2, rTabRect.Right - 2, rTabRect.Bottom + 2);
					g.DrawLine(SystemPens.ControlLightLight, rTabRect.Left + 2, rTabRect.Bottom + 3, rTabRect.Right - 2, rTabRect.Bottom + 3);
					break;
			}
		}

		/// <summary>
		/// Background dispatch for the non-WindowsDefault path; a style outside the three listed
		/// paints no background.
		/// </summary>
		protected virtual void DrawTabBackground(Graphics g)
		{
			switch (m_Tab.m_Info.Style)
			{
				case TabStyle.Standard:
					DrawTabStandardBackground(g);
					break;
				case TabStyle.Buttons:
					DrawTabButtonsBackground(g);
					break;
				case TabStyle.MultiDocument:
					DrawTabMultiDocBackground(g);
					break;
			}
		}
		/// <summary>
		/// Fills the standard tab with a two-color gradient clipped to the tab's path, in the
		/// direction of m_fBrushAngle. The zero-size check matters because a LinearGradientBrush
		/// cannot be built on an empty rectangle.
		/// </summary>
		protected virtual void DrawTabStandardBackground(Graphics g)
		{

			if (m_TabBounds.Width == 0 || m_TabBounds.Height == 0)
				return;

			// get the colors
			Color lightColor = Color.Empty;
			Color darkColor = Color.Empty;

			// Selected tabs blend Control into Window, hot-tracked ones LightLight into
			// ControlLight, and the rest Window into ControlDark.
			if (m_Tab.m_bSelected)
			{
				lightColor = m_Palette.m_ColorTable.m_Control.Color;
				darkColor = m_Palette.m_ColorTable.m_Window.Color;
				
				m_Brush.Color = m_Palette.m_ColorTable.m_ControlText.Color;
			}
			else if (m_Tab.m_Info.HotTrack && m_Tab.m_bHovered)
			{
				lightColor = m_Palette.m_ColorTable.m_Control.LightLight;
				darkColor = m_Palette.m_ColorTable.m_ControlLight.Color;

				m_Brush.Color = m_Palette.m_ColorTable.m_Highlight.Color;
			}
			else
			{
				lightColor = m_Palette.m_ColorTable.m_Window.Color;
				darkColor = m_Palette.m_ColorTable.m_ControlDark.Color;

				m_Brush.Color = m_Palette.m_ColorTable.m_ControlText.Color;
			}

			// cache the graphics clip
			Region previousClipRegion = g.Clip;

			// set the clip region
			g.SetClip(m_Tab.m_Path);

			Rectangle rGradientRect = m_TabBounds;

			LinearGradientBrush pGradientBrush = new LinearGradientBrush(
				rGradientRect,
				lightColor,
				darkColor,
				m_fBrushAngle);

			// fill the rectangle
			g.FillRectangle(pGradientBrush, m_TabBounds);

			// dispose the gradient brush
			pGradientBrush.Dispose();

			// restore the graphics clip
			g.Clip = previousClipRegion;
		}
		/// <summary>
		/// Selected tabs are filled with a lightened strip back color. Unselected tabs get the
		/// plain back color, plus a hover fill when hot-tracked.
		/// </summary>
		protected virtual void DrawTabButtonsBackground(Graphics g)
		{
			Color backColor = m_Tab.m_Info.Parent.BackColor;
			// cache the tab rect
			Rectangle rTabRect = m_Tab.m_Bounds;

			if (m_Tab.m_bSelected)
			{
				// set the backColor as selected.
				backColor = ControlPaint.LightLight(backColor);
				m_Brush.Color = ControlPaint.LightLight(backColor);
				g.FillRectangle(m_Brush, m_Tab.m_Bounds);
			}
			else
			{
				m_Brush.Color = backColor;
				g.FillRectangle(m_Brush, rTabRect);
				
				bool isHot = m_Tab.m_bHovered && m_Tab.m_Info.HotTrack;

				if (!isHot)
					return;

				// The hover fill angle is 90 degrees for top and bottom strips and 0 for left and
				// right.
				float fAngle = 0;
				switch (m_Tab.m_Info.Align)
				{
					case TabAlign.Top:
					case TabAlign.Bottom:
						fAngle = 90f;
						break;
				}
				FillHover(g, rTabRect, fAngle);
			}
		}
		protected virtual void DrawTabMultiDocBackground(Graphics g)
		{
			// cache the tab rect
			Rectangle rTabRect = m_Tab.m_Bounds;

			// get the back color
			Color backColorWindow = m_Tab.m_Info.Parent.BackColor;

			// Selected multi-document tabs take the palette control color; the rest use the
			// strip's BackColor.
			m_Brush.Color = (m_Tab.m_bSelected) ? m_Palette.m_ColorTable.m_Control.Color : backColorWindow;
			g.FillRectangle(m_Brush, rTabRect);
		}

		/// <summary>
		/// Paints the themed tab part using the strip's window handle. Top tabs are drawn in place.
		/// Other alignments are drawn upright into a temporary bitmap and placed through a
		/// rotation, so the themed image is turned to match the strip's side.
		/// </summary>
		protected virtual void DrawTabThemeBackground(Graphics g)
		{
			NTabStrip tabStrip = m_Tab.m_Info.Parent;
			if (tabStrip == null)
				return;
			
			// cache the tab rect
			Rectangle rTabRect = (m_Tab.m_Info.Style == TabStyle.MultiDocument ) ? 
				m_Tab.m_Bounds : m_TabBounds;

			// TabRect can have negative values where it overlaps the left edge of the
			// tab strip. The GDI+ draws in such a way that we have to adjust the
			// TabRect to (0, 0), if it is negative one.
			rTabRect.X = Math.Max(0, rTabRect.X);
			rTabRect.Y = Math.Max(0, rTabRect.Y);

			// The state is picked from selection first, then hot-tracked hover, then the default,
			// and is overridden whenever the parent strip is disabled.
			int nPartID = 1;
			int nStateID;
			if (m_Tab.m_bSelected)
				nStateID = 3;
			else if (m_Tab.m_bHovered && m_Tab.m_Info.HotTrack)
				nStateID = 2;
			else
				nStateID = 0;

			nStateID = (m_Tab.m_Info.Parent.Enabled) ? nStateID : 4;

			// Top tabs grow one pixel up and down and are drawn straight onto g.
			if (m_Tab.m_Info.Align == TabAlign.Top)
			{
				// draw the top tab control
				rTabRect.Inflate(0, 1);
				if (m_Tab.m_Info.Parent != null)
					NUIRenderer.DrawThemeBackground(tabStrip.Handle, "TAB", g, nPartID, nStateID, rTabRect);
			}
			else
			{
				// Make a transform for rotating
				Matrix savedMatrix = g.Transform;

				// The rect of the bitmap has to have width and height
				// inverted, because of the matrix rotation
				Rectangle bmpRect = new Rectangle(0, 0, 1, 1);
				Rectangle tabRect = new Rectangle(0, 0, 1, 1);
				Matrix rotMatrix = new Matrix();

				switch (m_Tab.m_Info.Align)
				{
					case TabAlign.Left:
						rTabRect.Inflate(1, 0);
						// Left tabs use a bitmap with the tab's width and height swapped, placed
						// from the tab's bottom-left with a -90 degree turn. Example: a tab (0,
						// 30, 24, 80) inflates to (-1, 30, 26, 80), giving an 80 by 26 bitmap
						// placed from (-1, 110).
						bmpRect = new Rectangle(0, 0, rTabRect.Height, rTabRect.Width);
						tabRect = bmpRect;
						rotMatrix.Translate((float)rTabRect.Left, (float)rTabRect.Bottom);
						rotMatrix.Rotate(-90f);
						
						break;
					case TabAlign.Right:
						rTabRect.Inflate(1, 0);
						// Right tabs use the same swap, but turn 90 degrees about the tab's
						// top-right corner.
						bmpRect = new Rectangle(0, 1, rTabRect.Height, rTabRect.Width);
						tabRect = new Rectangle(0, 1, rTabRect.Height, rTabRect.Width);
						rotMatrix.Translate((float)rTabRect.Right, (float)rTabRect.Top);
						rotMatrix.Rotate(90);
						
						break;
					// Bottom tabs keep the unswapped size and are turned 180 degrees about their
					// bottom-right corner, so the top-style image appears upside down.
					case TabAlign.Bottom:
						rTabRect.Inflate(0, 1);
						bmpRect = new Rectangle(0, 0, rTabRect.Width, rTabRect.Height);
						tabRect = new Rectangle(0, 1, rTabRect.Width, rTabRect.Height);
						rotMatrix.Translate((float)rTabRect.Right, (float)rTabRect.Bottom);
						rotMatrix.Rotate(-180f);
						
						break;
				}

				// Create a helper Bitmap which will hold the background paint
				// in correct orientation.
				Bitmap bmpHelper = new Bitmap(bmpRect.Width, bmpRect.Height);
				Graphics bmpGraph = Graphics.FromImage(bmpHelper);

				NUIRenderer.DrawThemeBackground(tabStrip.Handle, "TAB", bmpGraph, nPartID, nStateID, bmpRect);

				// set the transform
				g.Transform = rotMatrix;

				// Draw the help bitmap.
				g.DrawImage(bmpHelper, tabRect);

				// Restore the matrix
				g.Transform = savedMatrix;

				// Free memory
				bmpGraph.Dispose();
				bmpHelper.Dispose();
			}
		}
		/// <summary>
		/// Draws the themed button part one pixel larger than the tab on each side, with a state
		/// chosen from selection, hot-tracked hover or a disabled strip. Unless the next tab is
		/// selected, it then adds a light and a dark separator.
		/// </summary>
		protected virtual void DrawTabThemeButtonsBackground(Graphics g)
		{
			// cache the rect
			Rectangle rTabRect = m_Tab.m_Bounds;

			rTabRect.Inflate(1, 1);
			int nPartID = 1;
			int nStateID;
			if (m_Tab.m_bSelected)
				nStateID = 3;
			else if (m_Tab.m_bHovered && m_Tab.m_Info.HotTrack)
				nStateID = 2;
			else
				nStateID = 1;

			nStateID = (m_Tab.m_Info.Parent.Enabled) ? nStateID : 5;

			NUIRenderer.DrawThemeBackground(m_Tab.m_Info.Parent.Handle, "BUTTON", g, nPartID, nStateID, rTabRect);

			bool isNextSelected = m_Tab.m_bNextSelected;
			if (isNextSelected)
				return;

			// The rect shrinks back to the tab bounds so the separator offsets match those of
			// DrawTabWinDefButtonsBorder.
			rTabRect.Inflate(-1, -1);

			switch (m_Tab.m_Info.Align)
			{
				case TabAlign.Top:
				case TabAlign.Bottom:
					m_Pen.Color = m_Palette.m_ColorTable.m_Control.LightLight;
					g.DrawLine(m_Pen, rTabRect.Right + 3, rTabRect.Top + 2, rTabRect.Right + 3, rTabRect.Bottom - 2);

					m_Pen.Color = m_Palette.m_ColorTable.m_Control.DarkDark;
					g.DrawLine(m_Pen, rTabRect.Right + 2, rTabRect.Top + 2, rTabRect.Right + 2, rTabRect.Bottom - 2);

					break;
				case TabAlign.Left:
				case TabAlign.Right:
					m_Pen.Color = m_Palette.m_ColorTable.m_Control.LightLight;
					g.DrawLine(m_Pen, rTabRect.Left + 2, rTabRect.Bottom + 3, rTabRect.Right - 2, rTabRect.Bottom + 3);

					m_Pen.Color = m_Palette.m_ColorTable.m_Control.DarkDark;
					g.DrawLine(m_Pen, rTabRect.Left + 2, rTabRect.Bottom + 2, rTabRect.Right - 2, rTabRect.Bottom + 2);

					break;
			}
		}

		/// <summary>
		/// Backgrounds for the WindowsDefault scheme. With a theme, Standard and MultiDocument use
		/// the themed tab part and Buttons the themed button part. Without a theme, Standard tabs
		/// fill m_TabBounds shrunk by one pixel, MultiDocument fills by selection, and Buttons
		/// paints no background.
		/// </summary>
		protected virtual void DrawTabWinDefBackground(Graphics g)
		{
			Color baseColor = m_Palette.m_ColorTable.m_Control.Color;
			switch (m_Tab.m_Info.Style)
			{
				case TabStyle.Standard:
				{
					if (m_Palette.m_ThemeEnabled)
					{
						DrawTabThemeBackground(g);
						return;
					}

					m_Brush.Color = baseColor;
					
					// Shrink the standard tab, because of the customize offset
					Rectangle rTabBounds = m_TabBounds;
					rTabBounds.Inflate(-1, -1);
					
					g.FillRectangle(m_Brush, rTabBounds);

					break;
				}
				case TabStyle.Buttons:
				{
					if (m_Palette.m_ThemeEnabled)
					{
						DrawTabThemeButtonsBackground(g);
						return;
					}
					break;
				}
				case TabStyle.MultiDocument:
				{
					if (m_Palette.m_ThemeEnabled)
					{
						DrawTabThemeBackground(g);
						return;
					}

					Color backColorWindow = m_Tab.m_Info.Parent.BackColor;
					
					m_Brush.Color = (m_Tab.m_bSelected) ? baseColor : backColorWindow;
					
					Rectangle rTabRect = m_Tab.m_Bounds;
					g.FillRectangle(m_Brush, rTabRect);

					break;
				}
			}
		}

		/// <summary>
		/// Insets the bounds by 2 for every style, and trims Standard tabs further per alignment.
		/// Example: a top tab (0, 0, 60, 24) becomes (2, 2, 56, 20), then (3, 2, 54, 17).
		/// </summary>
		protected virtual Rectangle GetTabFocusRect()
		{
			// cache the tab rect
			Rectangle rFocusRect = m_TabBounds;
			rFocusRect.Inflate(-2, -2);

			if(m_Tab.m_Info.Style != TabStyle.Standard)
				return rFocusRect;

			switch(m_Tab.m_Info.Align)
			{
				case TabAlign.Top:
					rFocusRect.Inflate(-1, 0);
					rFocusRect.Height -=3;
					break;
				case TabAlign.Bottom:
					rFocusRect.Inflate(-1, 0);
					rFocusRect.Height -= 2;
					// Bottom tabs move the top down 3 but lose only 2 of height, so the bottom
					// edge moves down one pixel.
					rFocusRect.Y += 3;
					break;
				case TabAlign.Left:
					rFocusRect.Inflate(0, -1);
					rFocusRect.Width -= 2;
					break;
				case TabAlign.Right:
					rFocusRect.Inflate(0, -1);
					rFocusRect.X += 2;
					rFocusRect.Width -= 2;
					break;
			}

			// return the focus rect
			return rFocusRect;
		} 
		#endregion

		#region Rednering

		/// <summary>
		/// Public entry point for one tab. UpdateFromTab must run first because every later step
		/// reads the cached tab and bounds. The order background, text, image, border, focus rect
		/// lets each layer paint over the one before.
		/// </summary>
		public virtual void DrawTab(NTab tab, Graphics g)
		{
			this.UpdateFromTab(tab);
			if (tab == null)
				return;

			// The WindowsDefault scheme takes the classic or themed path instead, running the same
			// layers.
			if (m_Palette.m_Scheme == ColorScheme.WindowsDefault)
			{
				this.DrawTabWinDef(g);
				return;
			}

			this.DrawTabBackground(g);

			if (this.ShouldDrawText())
				this.DrawTabText(g);

			this.DrawTabImage(g);
			
			this.DrawTabBorder(g);
			
			this.DrawTabFocusRect(g);
		}
		
		/// <summary>
		/// Same layer order as DrawTab, but with the WindowsDefault background and border. It
		/// relies on UpdateFromTab having already run, which DrawTab ensures.
		/// </summary>
		internal void DrawTabWinDef(Graphics g)
		{
			this.DrawTabWinDefBackground(g);

			if (this.ShouldDrawText())
				this.DrawTabText(g);

			this.DrawTabImage(g);
			
			this.DrawTabWinDefBorder(g);

			this.DrawTabFocusRect(g);
		}

		/// <summary>
		/// Draws one line along an edge of r chosen by alignment: the bottom for Top, the top for
		/// Bottom, the right for Left, the left for Right. WindowsDefault without a theme goes to
		/// the classic two-line version, and a themed WindowsDefault palette uses DarkDark.
		/// Otherwise Flat uses DarkDark except for MultiDocument; that case and Light3D pick a
		/// light color on top and left strips and a dark one on bottom and right.
		/// </summary>
		internal void DrawClientBorder(Graphics g, Rectangle r, NTabInfo info)
		{
			bool isWindowsDefault = m_Palette.m_Scheme == ColorScheme.WindowsDefault;
			bool isWindowsTheme   = isWindowsDefault && m_Palette.m_ThemeEnabled;

			if (isWindowsDefault && !m_Palette.m_ThemeEnabled)
			{
				this.DrawClientWinDefBorder(g, r, info);
				return;
			}

			Color baseColor = m_Palette.m_ColorTable.m_Control.Color;
			Color lineColor = m_Palette.m_ColorTable.m_Control.DarkDark;

			Style3D style = m_Palette.m_Style3D;
			switch (style)
			{
				case Style3D.Flat:
				{
					if (isWindowsTheme)
					{
						m_Pen.Color = lineColor;
					}
					else
					{
						switch (info.Style)
						{
							case TabStyle.MultiDocument:
							{
								switch (info.Align)
								{
									case TabAlign.Top:						
									case TabAlign.Left:
										m_Pen.Color = isWindowsTheme ? lineColor : NColorHelper.LightLight(baseColor);
										break;
									case TabAlign.Bottom:
									case TabAlign.Right:
										m_Pen.Color = isWindowsTheme ? lineColor : NColorHelper.DarkDark(baseColor);
										break;
								}
								break;
							}
							default:
							{
								m_Pen.Color = lineColor;
								break;
							}
						}
					}
					break;
				}
					
				case Style3D.Light3D:
				{
					if (isWindowsTheme)
					{
						m_Pen.Color = lineColor;
					}
					else
					{
						switch (info.Align)
						{
							case TabAlign.Top:						
							case TabAlign.Left:
								m_Pen.Color = NColorHelper.LightLight(baseColor);
								break;
							case TabAlign.Bottom:
							case TabAlign.Right:
								m_Pen.Color = NColorHelper.DarkDark(baseColor);
								break;
						}
					}	
					break;
				}
			}

			switch (info.Align)
			{
				case TabAlign.Top:

					// Top and Left place the line from r's size rather than its Bottom or Right;
					// for r (0, 0, 200, 26) the Top line runs at y 25.
					g.DrawLine(m_Pen, r.Left, r.Height - 1, r.Right, r.Height - 1);
					break;

				case TabAlign.Bottom:

					g.DrawLine(m_Pen, r.Left, r.Top, r.Right, r.Top);
					break;

				case TabAlign.Left:

					g.DrawLine(m_Pen, r.Width - 1, 0, r.Width - 1, r.Height);
					break;

				case TabAlign.Right:

					g.DrawLine(m_Pen, r.Left, r.Top, r.Left, r.Bottom);
					break;
			}
		}
		/// <summary>
		/// Draws a classic two-pixel client edge. Top and Left get a light pair (LightLight, then
		/// Light), and Bottom and Right a dark pair (0.3 Dark, then 0.7 Dark), each at the edge of
		/// r chosen by alignment.
		/// </summary>
		internal void DrawClientWinDefBorder(Graphics g, Rectangle r, NTabInfo info)
		{
			Color baseColor = m_Palette.m_ColorTable.m_Control.Color;
			Color light = ControlPaint.Light(baseColor, 0.4f);
			Color lightLight = ControlPaint.LightLight(baseColor);
			Color dark = ControlPaint.Dark(baseColor, 0.3f);
			Color darkDark = ControlPaint.Dark(baseColor, 0.7f);

			switch (info.Align)
			{
				case TabAlign.Top:

					m_Pen.Color = lightLight;
					g.DrawLine(m_Pen, r.Left, r.Bottom - 2, r.Right, r.Bottom - 2);
					m_Pen.Color = light;
					g.DrawLine(m_Pen, r.Left, r.Bottom - 1, r.Right, r.Bottom - 1);
					break;

				case TabAlign.Bottom:

					m_Pen.Color = dark;
					g.DrawLine(m_Pen, r.Left, r.Top, r.Right, r.Top);
					m_Pen.Color = darkDark;
					g.DrawLine(m_Pen, r.Left, r.Top + 1, r.Right, r.Top + 1);
					break;
					
				case TabAlign.Left:

					m_Pen.Color = lightLight;
					g.DrawLine(m_Pen, r.Right - 2, r.Top, r.Right - 2, r.Bottom);
					m_Pen.Color = light;
					g.DrawLine(m_Pen, r.Right - 1, r.Top, r.Right - 1, r.Bottom);
					break;

				case TabAlign.Right:
					m_Pen.Color = dark;
					g.DrawLine(m_Pen, r.Left, r.Top, r.Left, r.Bottom);
					m_Pen.Color = darkDark;
					g.DrawLine(m_Pen, r.Left + 1, r.Top, r.Left + 1, r.Bottom);
					break;
			}
		}

		#endregion
    }
}

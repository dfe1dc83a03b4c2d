using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;


namespace Nevron.UI.WinForm.Controls
{
	#region NButtonRenderer
	/// <summary>
	/// A NButtonRender is implementing the rendering for NButton and NRadioButton controls.
	/// This class is overriden by more specific NButtonRenderer classes.
	/// </summary>
	public class NButtonRenderer : NControlRenderer
	{
		#region Constructors

		/// <summary>
		/// Constructor that takes the button this renderer is serving.
		/// </summary>
		internal NButtonRenderer(ButtonBase button) : base(button)
		{
			// Set the string format flags used when drawing button, check box and radio box texts.
			m_StringFormat.Trimming = StringTrimming.None;
			// FitBlackBox lets glyph overhangs extend past the layout rectangle. Clearing NoWrap
			// makes wrapping the default, and DrawText sets the flag again for each call.
			m_StringFormat.FormatFlags |= StringFormatFlags.FitBlackBox;
			m_StringFormat.FormatFlags &= ~StringFormatFlags.NoWrap;
		}
		#endregion

		#region Control and Border Painting
		/// <summary>
		/// Draws the parent border.
		/// </summary>
		/// <param name="g">The graphics instance in which the parnent border is drawn.</param>
		protected internal override void DrawParentBorder(Graphics g)
		{
			if(this.m_Parent == null)
			{
				return;
			}
			
			INControlBorderProvider provider = m_Parent as INControlBorderProvider;
			// A zero-width border draws nothing. The check also keeps width below from becoming
			// -1.
			if(provider == null || provider.Border.m_BorderWidth == 0)
			{
				return;
			}
			
			NControlBorder border = provider.Border;
			
			Rectangle r = new Rectangle(0, 0, this.m_Parent.Width - 1, this.m_Parent.Height - 1);
			
			// The outer one-pixel ring belongs to the 3D border. Any extra border width is filled
			// by one back-color rectangle placed at the innermost ring. For m_Width = 3, it is
			// drawn inset by 2.
			int width = border.m_BorderWidth - 1;
			
			if (width > 0)
			{
				r.Inflate(-width, -width);
				this.m_Pen.Color = this.m_Parent.BackColor;
				g.DrawRectangle(m_Pen, r);
				// The rectangle is restored to the full outline before the 3D border is drawn.
				r.Inflate(width, width);
			}
			
			BorderStyle3D borderStyle = border.m_Style;
			// A Default style defers to the style the providing control declares.
			if(borderStyle == BorderStyle3D.Default)
			{
				borderStyle = provider.DefaultBorderStyle;
			}
			
			Color baseColor = border.BaseColor;
			
			// An empty border color falls back to the palette color, and the pen keeps the chosen
			// color for both branches below.
			this.m_Pen.Color = border.m_BaseColor == Color.Empty ? this.m_Palette.m_ColorTable.m_Border.Color : border.m_BaseColor;
			if(border.m_InteractiveBorder)
			{
				DrawInteractiveBorder(g, borderStyle, r, m_Parent.BackColor, baseColor, this.m_Pen.Color, provider.IsBorderHot);
			}
			else
			{			
				DrawBorder3D(g, r, borderStyle, border.BaseColor, m_Pen.Color);
			}
		}
		#endregion

		#region Image Drawing
		/// <summary>
		/// Draws the IButtonBase's image.
		/// </summary>
		/// <param name="g">The graphics in which the button's image is drawn.</param>
		/// <param name="info">The NButtonRenderInfo instance containing the rendering info required.</param>
		public virtual void DrawImage(Graphics g, NButtonBaseInfo info)
		{
			Image image = info.GetImage();
			if(image == null)
			{
				return;
			}
			
			Rectangle imageRect = info.GetImageRect();
			
			// The shift effect applies only to a pressed button under the WindowsDefault scheme or
			// the Light3D style, and only when the info enables it. DrawText repeats the same
			// rule, so image and text move together.
			bool movePic = false;
			if( info.m_OldState == InteractiveState.Pressed )
			{
				if( m_Palette.m_Scheme == ColorScheme.WindowsDefault )
				{
					movePic = true;
				}
				else
				{
					Style3D style = m_Palette.m_Style3D;
					if( style == Style3D.Light3D )
					{
						movePic = true;
					}
				}
			}
			movePic = movePic && info.TextOffset;
			
			if(movePic)
			{
				// Pressed content is shifted by one pixel right and down to look pushed in.
				imageRect.Offset(1, 1);
			}
			
			DrawImage(g, image, imageRect, !this.m_Parent.Enabled, false);
		}
		#endregion

		#region Text Drawing		
		/// <summary>
		/// Draws the IButtonBase's text.
		/// </summary>
		/// <param name="g">The graphics in which the button's text is drawn.</param>
		/// <param name="info">The NButtonRenderInfo instance containing the rendering info required.</param>
		public virtual void DrawText(Graphics g, NButtonBaseInfo info)
		{
			// A button with no text draws nothing, and the shared format flags are left unchanged.
			if(((Control)info.m_Parent).Text.Length == 0)
			{
				return;
			}
			
			
			// m_StringFormat is shared state, so NoWrap is set or cleared on every call rather
			// than relying on an earlier value.
			if( info.m_bWrapText )
			{
				m_StringFormat.FormatFlags &= ~StringFormatFlags.NoWrap;
			}
			else
			{
				m_StringFormat.FormatFlags |= StringFormatFlags.NoWrap;
			}
			
			
			// With highlighting on, a hovered or pressed button uses the highlight text color,
			// except under WindowsDefault, which keeps the normal text color.
			bool kieStyle = m_Palette.m_Scheme == ColorScheme.WindowsDefault;
			switch(info.m_OldState)
			{
				case InteractiveState.Hovered :
				case InteractiveState.Pressed :
					if(info.HighlightText)
					{
						m_Brush.Color = kieStyle ? m_Palette.m_ColorTable.m_ControlText.Color : m_Palette.m_ColorTable.m_HighlightText.Color;
					}
					else
					{
						m_Brush.Color = m_Palette.m_ColorTable.m_ControlText.Color;
					}
					break;
				
				default:
					m_Brush.Color = m_Palette.m_ColorTable.m_ControlText.Color;
					break;
			}


			bool movePic = false;
			if( info.m_OldState == InteractiveState.Pressed )
			{
				if( m_Palette.m_Scheme == ColorScheme.WindowsDefault )
				{
					movePic = true;
				}
				else
				{
					Style3D style = m_Palette.m_Style3D;
					if( style == Style3D.Light3D )
					{
						movePic = true;
					}
				}
			}
			
			Rectangle r = info.GetTextRect();			
			movePic = movePic && info.TextOffset;
			if (movePic)
			{
				r.Offset(1, 1);
			}
			
			// The disabled color is set last so that it overrides any state color chosen above.
			if(!m_Parent.Enabled)
			{
				m_Brush.Color = NColorHelper.ToGrayScale(m_Palette.m_ColorTable.m_ControlText.Color, 0.5f);
			}
			
			g.DrawString(((Control)info.m_Parent).Text, ((Control)info.m_Parent).Font, m_Brush, r, m_StringFormat);
		}
		#endregion
		
		#region Focus Rect Drawing
		/// <summary>
		/// Draws the button base focus rect.
		/// </summary>
		/// <param name="g">The graphics instance in which the the button base focus rect is drawn.</param>
		/// <param name="info">The NButtonRenderInfo instance containing the rendering info required.</param>
		public virtual void DrawFocusRect(Graphics g, NButtonBaseInfo info, bool textOnly)
		{
			Rectangle r;
			if(textOnly)
			{
				r = info.GetTextRect();
				// The focus rectangle follows the measured text height rather than the full layout
				// rectangle when the text is shorter.
				r.Height = Math.Min(r.Height, info.m_Dimension.Height);
			}
			else
			{
				r = info.GetPaintRect();
			}
			r.Inflate(1, 1);
			// Only the whole-button rectangle is reduced by one, for DrawRectangle's extra pixel
			// on the right and bottom.
			if(!textOnly)
			{
				r.Width -= 1;
				r.Height -= 1;
			}
			// The clip keeps the inflated rectangle from drawing outside the client area. The clip
			// is not reset here, so it stays in effect on g for the caller.
			g.SetClip(m_Parent.ClientRectangle);
			m_Pen.DashStyle = DashStyle.Dot;
			m_Pen.Color = m_Palette.m_ColorTable.m_ControlText.Color;
			g.DrawRectangle(m_Pen, r);
			// The pen is shared, so its dash style is put back to Solid for the next user.
			m_Pen.DashStyle = DashStyle.Solid;
		}
		#endregion

		#region Background Painting
		/// <summary>
		/// Draws the IButtonBase's background.
		/// </summary>
		/// <param name="g">The graphics in which the button's background is drawn.</param>
		/// <param name="info">The NButtonRenderInfo instance containing the rendering info required.</param>
		public virtual void DrawBackground(Graphics g, NButtonBaseInfo info)
		{
			if( m_Palette.m_Scheme == ColorScheme.WindowsDefault )
			{
				DrawWindowsDefaultBackground(g, info);
				return;
			}

			LinearGradientMode mode = LinearGradientMode.Vertical;
			Rectangle r = m_Parent.ClientRectangle;
			
			// States without a case here leave the background unpainted.
			switch(info.m_OldState)
			{
				case InteractiveState.Default :
					FillDefault(g, r, mode);
					break;
					
				case InteractiveState.Hovered :
					FillHover(g, r, mode);
					break;

				case InteractiveState.Pressed :
					FillPush(g, r, mode);
					break;
			}
		}

		/// <summary>
		/// Draws the background of a IToggleButton or NRadioButton.
		/// </summary>
		/// <param name="g">The graphics instance in which the background is drawn.</param>
		/// <param name="info">The NButtonRenderInfo instance containing the rendering info required.</param>
		/// <param name="state">The CheckState of the IToggleButton or NRadioButton.</param>
		protected internal virtual void DrawCheckBackground(Graphics g, NButtonBaseInfo info, CheckState state)
		{
			// An unchecked toggle looks like an ordinary button, so the normal background and
			// border are used.
			if(state == CheckState.Unchecked)
			{
				this.DrawBackground(g, info);
				this.DrawBorder(g, info);
				return;
			}
			
			Rectangle r = m_Parent.ClientRectangle;
			
			// The rectangle above is unused on this branch; the WindowsDefault helper reads the
			// client rectangle itself.
			if(m_Palette.m_Scheme == ColorScheme.WindowsDefault)
			{
				DrawCheckBackgroundWinDef(g, info, state);
				return;
			}
			
			
			switch(state)
			{
				case CheckState.Checked :
					switch(info.m_OldState)
					{
						case InteractiveState.Default :
							FillCheck(g, r, LinearGradientMode.Vertical);
							break;
						
						case InteractiveState.Hovered :
							FillPush(g, r, LinearGradientMode.Vertical);
							break;
						
						case InteractiveState.Pressed :
							FillCheck(g, r, LinearGradientMode.Vertical);
							break;
					}
					
					break;
				
				case CheckState.Indeterminate :
					switch(info.m_OldState)
					{
						case InteractiveState.Default :
							// Clear fills the whole graphics surface, not only r.
							g.Clear(m_Palette.m_ColorTable.m_Highlight.LightLight);
							break;
						
						case InteractiveState.Hovered :
							FillHover(g, base.m_Parent.ClientRectangle, LinearGradientMode.Vertical);
							break;
						
						case InteractiveState.Pressed :
							FillPush(g, r, LinearGradientMode.Vertical);
							break;
					}
					break;
			}
			// The size is reduced by one so that the flat border's right and bottom lines stay
			// inside the client area.
			r.Width -= 1;
			r.Height -= 1;
			DrawBorder3D(g, r, BorderStyle3D.Flat, m_Palette.m_ColorTable.m_Control.Color, m_Palette.m_ColorTable.m_Border.Color);
		}

		/// <summary>
		/// Draws the background of a IToggleButton or NRadioButton that uses the Windows Default ColorScheme.
		/// </summary>
		/// <param name="g">The graphics instance in which the background is drawn.</param>
		/// <param name="info">The NButtonRenderInfo instance containing the rendering info required.</param>
		/// <param name="state">The CheckState of the IToggleButton or NRadioButton.</param>
		protected internal virtual void DrawCheckBackgroundWinDef(Graphics g, NButtonBaseInfo info, System.Windows.Forms.CheckState state)
		{	
			// Without themes, the look comes only from the 3D border style. The indeterminate
			// state also clears the surface to a lighter control color first.
			if(!m_Palette.m_ThemeEnabled)
			{
				Border3DStyle border = Border3DStyle.Adjust;
				switch(state)
				{
					case CheckState.Indeterminate :
						border = Border3DStyle.Flat;
						g.Clear(m_Palette.m_ColorTable.m_Control.Light);
						break;
					
					case CheckState.Checked :
						border = Border3DStyle.Flat;
						break;
					
					case CheckState.Unchecked :
						border = info.m_OldState == InteractiveState.Pressed ? Border3DStyle.Flat : Border3DStyle.RaisedInner;
						break;
				}
				ControlPaint.DrawBorder3D(g, m_Parent.ClientRectangle, border);
			}
			else
			{
				// The two numbers are the theme part and state passed with the "BUTTON" class.
				// Disabled always takes precedence over the check and interaction states.
				int state1 = 1;
				int state2 = 0;
				if (!this.m_Parent.Enabled)
				{
					state2 = 4;
				}
				else
				{
					// Unchecked leaves state2 at 0 and has no case here, but DrawCheckBackground
					// sends unchecked toggles elsewhere before reaching this method.
					switch(state)
					{
						case CheckState.Checked :
							switch(info.m_OldState)
							{
								case InteractiveState.Default :
								case InteractiveState.Pressed :
									state2 = 3;
									break;
								
								case InteractiveState.Hovered :
									state2 = 2;
									break;
							}
							break;
						
						case CheckState.Indeterminate :
							switch(info.m_OldState)
							{
								case InteractiveState.Default :
									state2 = 5;
									break;
								
								case InteractiveState.Pressed :
									state2 = 3;
									break;
								
								case InteractiveState.Hovered :
									state2 = 2;
									break;
							}
							break;
					}
				}
				
				Rectangle r = m_Parent.ClientRectangle;				
				DrawThemeBackground(this.m_Parent.Handle, "BUTTON", g, state1, state2, r);
			}
		}

		/// <summary>
		/// Draws the IButtonBase's background, that uses the Windows Default ColorScheme.
		/// </summary>
		/// <param name="g">The graphics in which the the IButtonBase's background is drawn.</param>
		/// <param name="info">The NButtonRenderInfo instance containing the rendering info required.</param>
		protected internal virtual void DrawWindowsDefaultBackground(Graphics g, NButtonBaseInfo info)
		{
			if(!m_Palette.m_ThemeEnabled)
			{
				Rectangle r = this.m_Parent.ClientRectangle;
				// A default button gets the full raised border at rest; hover raises any button.
				Border3DStyle border = info.m_bEnsureDefault ? Border3DStyle.Raised : Border3DStyle.RaisedInner;
				switch(info.m_OldState)
				{
					case InteractiveState.Hovered:
						border = Border3DStyle.Raised;
						break;
					
					case InteractiveState.Pressed:
						r.Width -= 1;
						r.Height -= 1;
						g.DrawRectangle(SystemPens.ControlText, r);
						// A pressed button gets a dark outline, and a second inner outline only
						// when it has focus. Both paths return before the 3D border is drawn.
						if(!m_Parent.Focused)
						{
							return;
						}
						r.Inflate(-1, -1);
						g.DrawRectangle(SystemPens.ControlDarkDark, r);
						return;
				}
				ControlPaint.DrawBorder3D(g, r, border);
			}
			else
			{
				Rectangle r = m_Parent.ClientRectangle;
				
				int state1 = 1;
				int state2 = 0;
				
				switch(info.m_OldState)
				{
					case InteractiveState.Default :
						if(info.m_bEnsureDefault)
						{
							state2 = 5;
						}
						else
						{
							state2 = 1;
						}			
						break;
				
					case InteractiveState.Pressed:
						state2 = 3;			
						break;
				
					case InteractiveState.Hovered:						
						state2 = 2;			
						break;
				}
				
				// Disabled replaces whatever state the switch chose.
				if(!m_Parent.Enabled)
				{
					state2 = 4;
				}
				
				DrawThemeBackground(m_Parent.Handle, "BUTTON", g, state1, state2, r);
			}
		}
		#endregion				

		#region Border Drawing
		/// <summary>
		/// Draws the IButtonBase's border.
		/// </summary>
		/// <param name="g">The graphics in which the IButtonBase's border is drawn.</param>
		/// <param name="info">The NButtonRenderInfo instance containing the rendering info required.</param>
		public virtual void DrawBorder(Graphics g, NButtonBaseInfo info)
		{
			Rectangle r = m_Parent.ClientRectangle;
			
			// The rectangle is read before this return, but only the non-WindowsDefault path uses
			// it.
			if(m_Palette.m_Scheme == ColorScheme.WindowsDefault)
			{
				return;
			}
			
			r.Width -= 1;
			r.Height -= 1;
			m_Pen.Color = m_Palette.m_ColorTable.m_Border.Color;

			BorderStyle3D borderStyle = BorderStyle3D.Flat;
			if(m_Palette.m_Style3D == Style3D.Light3D)
			{
				switch(info.m_OldState)
				{
					case InteractiveState.Default:
					case InteractiveState.Hovered:
						// Under Light3D a default button is drawn sunken and any other button
						// raised, while a pressed button is flat. Other styles always draw flat.
						borderStyle = info.m_bEnsureDefault ? BorderStyle3D.Sunken : BorderStyle3D.Raised;
						break;
				
					case InteractiveState.Pressed:						
						borderStyle = BorderStyle3D.Flat;
						break;
				}
			}
			DrawBorder3D(g, r, borderStyle, m_Palette.m_ColorTable.m_Control.Color, m_Pen.Color);

			// Flat3D marks the default button with a second outline one pixel inside.
			if(info.m_bEnsureDefault && m_Palette.m_Style3D == Style3D.Flat)
			{
				r.Inflate(-1, -1);
				g.DrawRectangle(m_Pen, r);
			}
		}
		#endregion

		#region Disabled State
		/// <summary>
		/// Draws the disabled appearance of an IButtonBase.
		/// </summary>
		/// <param name="g">The graphics instance in which the IButtonBase disabled appearance is drawn.</param>
		/// <param name="info">The instance containing the drawing information.</param>
		public virtual void DrawButtonDisabled(Graphics g, NButtonBaseInfo info)
		{		
			// The background is grayed by 30 and the text by 100 from their palette colors.
			Color kieColor = m_Palette.m_ColorTable.m_Control.GetGrayed(-30);
			Color dtColor = m_Palette.m_ColorTable.m_ControlText.GetGrayed(-100);
			Rectangle r = m_Parent.ClientRectangle;
			
			bool drawBorder = true;
			
			if(m_Palette.m_Scheme == ColorScheme.WindowsDefault)
			{
				if(m_Palette.m_ThemeEnabled)
				{
					DrawThemeBackground(m_Parent.Handle, "BUTTON", g, 1, 4, r);
				}
				else
				{
					g.Clear(kieColor);
					ControlPaint.DrawBorder3D(g, r, Border3DStyle.RaisedInner);
				}
				// The WindowsDefault paths draw their own frame, so the palette border below is
				// skipped.
				drawBorder = false;
			}
			else
			{
				g.Clear(kieColor);
			}

			Image image = info.GetImage();
			if(image != null)
			{
				Rectangle imageRect = info.GetImageRect();
				NUIRenderer.DrawImage(g, image, imageRect, true, false);
			}

			if(m_Parent.Text.Length > 0)
			{						
				// The shared format flags are set here for the same reason as in DrawText.
				if( info.m_bWrapText )
				{
					m_StringFormat.FormatFlags &= ~StringFormatFlags.NoWrap;
				}
				else
				{
					m_StringFormat.FormatFlags |= StringFormatFlags.NoWrap;
				}
				
				Rectangle textRect = info.GetTextRect();
				m_Brush.Color = dtColor;
				g.DrawString(m_Parent.Text, m_Parent.Font, m_Brush, textRect, m_StringFormat);
			}

			if(!drawBorder)
			{
				return;
			}
			// DrawBorder is virtual, so a derived renderer's border runs here too.
			this.DrawBorder(g, info);
		}
		#endregion

		#region Toggle Buttons Mark Drawing
		/// <summary>
		/// Draws the check glyph of an IToggleButton or NRadioButton.
		/// </summary>
		/// <param name="g">The graphics instance in which the glyph is drawn.</param>
		/// <param name="info">The instance containing the drawing information.</param>
		protected internal virtual void DrawCheckGlyph(Graphics g, NButtonBaseInfo info)
		{
			if(m_Palette.m_Scheme == ColorScheme.WindowsDefault)
			{
				DrawCheckGlyphWinDef(g, info);
				return;
			}
			
			if(!m_Parent.Enabled)
			{
				DrawCheckGlyphDisabled(g, info);
				return;
			}
			
			Rectangle r = info.GetCheckRect();
			// mr is the area for the check mark: one pixel narrower and shorter, moved one pixel
			// right, then inset by two on each side. A 13x13 check rect gives mr = (x+3, y+2, 8,
			// 8).
			Rectangle mr = r;			
			mr.Width -= 1;
			mr.X += 1;
			mr.Height -= 1;
			mr.Inflate(-2, -2);			
			switch(info.m_OldState)
			{
				case InteractiveState.Default :
					this.m_Brush.Color = this.m_Palette.m_ColorTable.m_Window.Color;
					this.m_Pen.Color = this.m_Palette.m_ColorTable.m_Border.Color;
					// At rest, an indeterminate box gets the same light fill that
					// DrawCheckBackground uses for the indeterminate state.
					if(info.CheckState == CheckState.Indeterminate)
					{
						this.m_Brush.Color = this.m_Palette.m_ColorTable.m_Highlight.LightLight;
					}
					break;			
				
				case InteractiveState.Hovered :
					this.m_Brush.Color = this.m_Palette.m_ColorTable.m_Highlight.Color;
					this.m_Pen.Color = this.m_Palette.m_ColorTable.m_HighlightText.Color;
					break;
			
				case InteractiveState.Pressed :
					this.m_Brush.Color = this.m_Palette.m_ColorTable.m_PressedLight.Color;
					this.m_Pen.Color = this.m_Palette.m_ColorTable.m_HighlightText.Color;
					break;
			}
			g.FillRectangle(this.m_Brush, r);
			
			
			bool drawCheckMark = true;
			CheckState check = info.CheckState;
			switch(check)
			{
				case CheckState.Unchecked :
					drawCheckMark = false;
					break;

				case CheckState.Indeterminate :
					// The indeterminate mark is the check glyph drawn in a grayed version of the
					// state's pen color.
					this.m_Pen.Color = NColorHelper.ToGrayScale(this.m_Pen.Color, 0.5f);
					break;
			}
			
			if(drawCheckMark)
			{
				NUIRenderer.DrawCheckGlyph(g, mr, m_Pen.Color);
			}			
			// Under Light3D the box is sunken; other styles use the Flat border style.
			BorderStyle3D borderStyle = m_Palette.m_Style3D == Style3D.Light3D ? BorderStyle3D.SunkenOuter : BorderStyle3D.Flat;

			DrawBorder3D(g, r, borderStyle, m_Palette.m_ColorTable.m_Control.Color, m_Palette.m_ColorTable.m_Border.Color);
		}
		
		/// <summary>
		/// Draws the disabled check glyph of an IToggleButton or NRadioButton.
		/// </summary>
		/// <param name="g">The graphics instance in which the check glyph is drawn.</param>
		/// <param name="info">The instance containing the drawing information.</param>
		protected internal virtual void DrawCheckGlyphDisabled(Graphics g, NButtonBaseInfo info)
		{
			Color dtColor = NColorHelper.ToGrayScale(m_Palette.m_ColorTable.m_ControlText.Color, 0.5f);
			Rectangle r = info.GetCheckRect();
			Rectangle mr = r;			
			mr.Width -= 1;
			mr.X += 1;
			mr.Height -= 1;
			mr.Inflate(-2, -2);
			
			m_Brush.Color = m_Palette.m_ColorTable.m_Control.Color;
			
			g.FillRectangle(m_Brush, r);
			
			bool drawCheckMark = true;
			System.Windows.Forms.CheckState check = info.CheckState;
			if(check == CheckState.Unchecked)
			{
				drawCheckMark = false;
			}

			if(drawCheckMark)
			{
				NUIRenderer.DrawCheckGlyph(g, mr, dtColor);
			}		
			m_Pen.Color = dtColor;			
			g.DrawRectangle(m_Pen, r);
		}

		/// <summary>
		/// Draws the check glyph of an IToggleButton or NRadioButton, that uses the Windows Default ColorScheme.
		/// </summary>
		/// <param name="g">The graphics instance in which the glyph is drawn.</param>
		/// <param name="info">The instance containing the drawing information.</param>
		protected internal virtual void DrawCheckGlyphWinDef(Graphics g, NButtonBaseInfo info)
		{
			if(m_Palette.m_ThemeEnabled)
			{
				info.DrawThemeCheckMark(g);
			}
			else
			{
				System.Windows.Forms.CheckState check = info.CheckState;
				ButtonState kieState = ButtonState.Normal;
				Rectangle r = info.GetCheckRect();

				// An indeterminate box is drawn with DrawMixedCheckBox and returns early, so the
				// Pushed flag below never applies to it.
				switch(check)
				{
					case CheckState.Checked :
						kieState |= ButtonState.Checked;
						break;
			
					case CheckState.Unchecked :
						kieState &= ~ButtonState.Checked;
						break;
			
					case CheckState.Indeterminate :
						kieState |= ButtonState.Checked;
						if(!m_Parent.Enabled)
						{
							kieState |= ButtonState.Inactive;
						}					
						ControlPaint.DrawMixedCheckBox(g, r, kieState);
						return;
				}
			
				if(info.m_OldState == InteractiveState.Pressed)
				{
					kieState |= ButtonState.Pushed;
				}
			
				if(!m_Parent.Enabled)
				{
					kieState |= ButtonState.Inactive;
				}
			
				ControlPaint.DrawCheckBox(g, r, kieState);
			}
		}

		/// <summary>
		/// Draws the check glyph of an NRadioButton.
		/// </summary>
		/// <param name="g">The graphics instance in which the glyph is drawn.</param>
		/// <param name="info">The instance containing the drawing information.</param>
		protected internal virtual void DrawRadioGlyph(Graphics g, NButtonBaseInfo info)
		{
			if(m_Palette.m_Scheme == ColorScheme.WindowsDefault)
			{
				DrawRadioGlyphWinDef(g, info);
				return;
			}
			
			if(!m_Parent.Enabled)
			{
				DrawRadioGlyphDisabled(g, info);
				return;
			}
			
			Rectangle r = info.GetCheckRect();
			r.Width -= 1;
			r.Height -= 1;
			Rectangle cr = r;
			// The bullet is inset by three pixels on each side of the circle. For a 12x12 circle
			// that gives a 6x6 bullet.
			cr.Inflate(-3, -3);

			// Anti-aliasing gives smooth circles. The previous smoothing mode is restored at the
			// end, because the Graphics belongs to the caller.
			SmoothingMode prevMode = g.SmoothingMode;
			g.SmoothingMode = SmoothingMode.AntiAlias;

			switch(info.m_OldState)
			{
				case InteractiveState.Default :
					this.m_Brush.Color = this.m_Palette.m_ColorTable.m_Window.Color;
					this.m_Pen.Color = this.m_Palette.m_ColorTable.m_Border.Color;
					break;
			
				case InteractiveState.Hovered :
					this.m_Brush.Color = this.m_Palette.m_ColorTable.m_Highlight.Color;
					this.m_Pen.Color = this.m_Palette.m_ColorTable.m_ControlText.Color;
					break;
			
				case InteractiveState.Pressed :
					this.m_Brush.Color = this.m_Palette.m_ColorTable.m_PressedLight.Color;
					this.m_Pen.Color = this.m_Palette.m_ColorTable.m_ControlText.Color;
					break;
			}
			g.FillEllipse(m_Brush, r);			
			
			// Only Checked shows the bullet; there is no indeterminate radio mark.
			bool drawGlyph = info.CheckState == CheckState.Checked;
			if(drawGlyph)
			{
				this.m_Brush.Color = this.m_Palette.m_ColorTable.m_ControlText.Color;
				g.FillEllipse(m_Brush, cr);
			}
			
			BorderStyle3D borderStyle = m_Palette.m_Style3D == Style3D.Light3D ? BorderStyle3D.SunkenOuter : BorderStyle3D.Flat;			
			DrawEllipseBorder3D(g, r, borderStyle, m_Palette.m_ColorTable.m_Control.Color, m_Palette.m_ColorTable.m_Border.Color);

			g.SmoothingMode = prevMode;
		}


		/// <summary>
		/// Draws the check glyph of an NRadioButton, that uses the Windows Default ColorScheme.
		/// </summary>
		/// <param name="g">The graphics instance in which the glyph is drawn.</param>
		/// <param name="info">The instance containing the drawing information.</param>
		protected internal virtual void DrawRadioGlyphWinDef(Graphics g, NButtonBaseInfo info)
		{
			if(m_Palette.m_ThemeEnabled)
			{
				info.DrawThemeRadioMark(g);
			}
			else
			{
				System.Windows.Forms.CheckState check = info.CheckState;
				ButtonState kieState = ButtonState.Normal;
				Rectangle r = info.GetCheckRect();
			
				// Indeterminate has no case and is drawn as unchecked.
				switch(check)
				{
					case CheckState.Checked :
						kieState |= ButtonState.Checked;
						break;
			
					case CheckState.Unchecked :
						kieState &= ~ButtonState.Checked;
						break;
				}
			
				if(info.m_OldState == InteractiveState.Pressed)
				{
					kieState |= ButtonState.Pushed;
				}
			
				if(!m_Parent.Enabled)
				{
					kieState |= ButtonState.Inactive;
				}
			
				ControlPaint.DrawRadioButton(g, r, kieState);
			}
		}


		/// <summary>
		/// Draws the disabled chack glyph of an NRadioButton.
		/// </summary>
		/// <param name="g">The graphics instance in which the glyph is drawn.</param>
		/// <param name="info">The instance containing the drawing information.</param>
		protected internal virtual void DrawRadioGlyphDisabled(Graphics g, NButtonBaseInfo info)
		{			
			Color bgkColor = ControlPaint.Light(m_Palette.m_ColorTable.m_Control.LightLight);			
			Color dtColor = m_Palette.m_ColorTable.m_Control.Light;
			
			m_Brush.Color = bgkColor;
					
			Rectangle r = info.GetCheckRect();
			r.Width -= 1;
			r.Height -= 1;
			Rectangle cr = r;
			cr.Inflate(-3, -3);

			SmoothingMode prevMode = g.SmoothingMode;
			g.SmoothingMode = SmoothingMode.AntiAlias;

			g.FillEllipse(m_Brush, r);
			
			bool drawBullet = info.CheckState == CheckState.Checked;
			if(drawBullet)
			{		
				m_Brush.Color = dtColor;				
				g.FillEllipse(m_Brush, cr);
			}
			
			BorderStyle3D borderStyle = m_Palette.m_Style3D == Style3D.Light3D ? BorderStyle3D.SunkenOuter : BorderStyle3D.Flat;			
			DrawEllipseBorder3D(g, r, borderStyle, m_Palette.m_ColorTable.m_Control.Color, dtColor);
			
			g.SmoothingMode = prevMode;
		}
		#endregion
	}
	#endregion
}

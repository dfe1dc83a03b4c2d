/*
 * Paints an NScrollBar background and its NScrollBarButton parts with the parent's palette.
 * DrawParentBackground fills the bar. While the mouse is held on the track before or after the
 * thumb, and the pointer is still over that area, it also highlights the track. DrawButton paints
 * each button. Under the WindowsDefault scheme it hands off to DrawButtonWindowsDefault, which
 * switches to the visual-style routines DrawThemeButton and DrawThemeThumb when theming is on.
 * Otherwise DrawButton draws the fill, the border and either the arrow or the thumb gripper, using
 * colours from the overridable Get...Color helpers. The shared m_Brush and m_Pen are recoloured
 * before each use instead of being created per call.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// Summary description for NScrollBarRenderer.
	/// </summary>
	public class NScrollBarRenderer : NControlRenderer
	{
		#region Constructors

		public NScrollBarRenderer(NScrollBar bar):base(bar)
		{
		}
		#endregion

		#region Overrides

		protected internal override void DrawParentBackground(Graphics g)
		{
			NScrollBar bar			= m_Parent as NScrollBar;

			// Native visual-style drawing is used only for the WindowsDefault scheme with theming
			// enabled; every other case clears to the palette's light control colour.
			bool _useVisualStyles		= m_Palette.Scheme == ColorScheme.WindowsDefault && m_Palette.ThemeEnabled;

			// The theme part depends on orientation: a top-left button pointing Left marks a
			// horizontal bar, and any other direction is drawn with the vertical part.
			int _state, part			= bar.m_TopLeftButton.m_Direction == Direction.Left ? 5 : 7 ;

			// A disabled bar gets only its background and never the track highlight.
			if (bar.Enabled == false)
			{
				if (!_useVisualStyles)
				{
					g.Clear(m_Palette.m_ColorTable.m_Control.Light);
				}
				else
				{
					_state				= 4; //TS_DISABLED
								   
					NUIRenderer.DrawThemeBackground(bar.Handle, "SCROLLBAR", g, part, _state, bar.ClientRectangle);
				}

				return;
			}

			// Should we show the thumb track
			bool showTrack				= bar.m_HitState == ScrollBarHitTest.BeforeThumbPressed || 
											bar.m_HitState == ScrollBarHitTest.AfterThumbPressed;

			if (!_useVisualStyles)
			{
				g.Clear(m_Palette.m_ColorTable.m_Control.Light);
			}
			else
			{
				_state					= bar.Enabled ? 1 /*normal*/: 2; 

				NUIRenderer.DrawThemeBackground(bar.Handle, "SCROLLBAR", g, part, _state, bar.ClientRectangle);

			}

			// The track is highlighted only during a page click, that is, while the hit state is
			// BeforeThumbPressed or AfterThumbPressed.
			if (!showTrack)
				return;

			///////////////////////////////////
			//
			// We must paint the track
			//
			Rectangle track			= bar.GetThumbTrackRect();

			// GetThumbTrackRect gives the area between the arrow button and the thumb on the
			// pressed side; if the pointer has left that area, the plain background stays.
			if (track.Contains(bar.PointToClient(Control.MousePosition)) == false)
				return;

			if (!_useVisualStyles)
			{
				m_Brush.Color			= m_Palette.m_ColorTable.m_Control.Dark;
				
				g.FillRectangle(m_Brush, track);
			}
			else
			{
				_state				= 3;

				NUIRenderer.DrawThemeBackground(bar.Handle, "SCROLLBAR", g, part, _state, track);
			}

		}
		#endregion

		#region Public Methods

		public virtual void DrawButton(Graphics g, NScrollBarButton button)
		{
			NScrollBar n			= m_Parent as NScrollBar;

			// WindowsDefault takes its own path, so the Style3D handling below applies only to
			// other schemes.
			if (m_Palette.Scheme == ColorScheme.WindowsDefault)
			{
				DrawButtonWindowsDefault(g, button);
				return;
			}

			Rectangle r				= button.m_Rect;	

			// Draw background
			if (!n.Enabled)
			{
				// Disabled buttons use one grayed control colour whatever their state.
				m_Brush.Color		= m_Palette.m_ColorTable.m_Control.GetGrayed(-30);
			}
			else
			{
				m_Brush.Color = GetBackgroundColor(button);
			}

			g.FillRectangle(m_Brush, r);

			// Draw border
			BorderStyle3D borderStyle		= BorderStyle3D.None;
			bool offsetArrow				= false;

			// Flat gives a flat border in every state. Light3D gives a raised inner border, except
			// for a pressed arrow button, which turns sunken and has its arrow shifted. Any other
			// Style3D keeps BorderStyle3D.None.
			switch(m_Palette.Style3D)
			{
				case Style3D.Flat:
				{	
					borderStyle				= BorderStyle3D.Flat;
					break;
				}
				case Style3D.Light3D:
				{
					switch(button.m_State)
					{
						case InteractiveState.Default:
						case InteractiveState.Hovered:
						{
							borderStyle			= BorderStyle3D.RaisedInner;
							break;
						}
						case InteractiveState.Pressed:
						{
							borderStyle			= button.m_IsThumb ? BorderStyle3D.RaisedInner : BorderStyle3D.SunkenOuter;

							offsetArrow			= !button.m_IsThumb;
							break;
						}
					}
					break;
				}
			}

			m_Pen.Color					= GetBorderColor(borderStyle);

			// The border rectangle is one pixel narrower and shorter than the filled area.
			r.Width						-= 1;
			r.Height					-= 1;

			NUIRenderer.DrawBorder3D(g, r, borderStyle, m_Pen.Color, m_Pen.Color);
			
			// The thumb has no arrow; it gets a gripper drawn over its border instead.
			if (button.m_IsThumb)
			{
				DrawThumbGripper(g, button);
				return;
			}

			// The arrow colour is set on the shared m_Brush just before DrawArrow, which takes no
			// colour argument.
			if (!n.Enabled)
				m_Brush.Color		= m_Palette.m_ColorTable.m_ControlText.GetGrayed(-100);
			else
				m_Brush.Color = GetArrowColor(button);

			Rectangle ar				= button.m_ArrowRect;

			if (offsetArrow)
			{
				ar.Offset(1,1);
			}

			DrawArrow(g, ar, button.m_Direction);
		}
		/// <summary>
		/// Classic, unthemed painting that uses ControlPaint borders and system colours.
		/// </summary>
		public virtual void DrawButtonWindowsDefault(Graphics g, NScrollBarButton button)
		{
			NScrollBar n			= m_Parent as NScrollBar;

			Rectangle r				= button.m_Rect;

			//
			// If we have Use Visual Styles = ON in WinXP then use native drawing
			//
			if (m_Palette.ThemeEnabled)
			{
				DrawThemeButton(g, button);
				return;
			}

			Rectangle ar				= button.m_ArrowRect;

			if (!m_Parent.Enabled)
			{
				m_Brush.Color		= m_Palette.m_ColorTable.m_Control.GetGrayed(-30);

				g.FillRectangle(m_Brush, r);
			}
			else
			{
				g.FillRectangle(SystemBrushes.Control, r);
			}

			// NOTE: This code is a bit strange but we would like the scrollbar exactly match the windows one

			switch(button.m_State)
			{
				// Default is RaisedInner while the mouse is over the bar and Raised otherwise,
				// while Hovered is always Raised. A pressed arrow button gets a flat border and a
				// shifted arrow; a pressed thumb stays Raised.
				case InteractiveState.Default:
				{
					if (n.m_MouseOver)
					{
						ControlPaint.DrawBorder3D(g, r, Border3DStyle.RaisedInner);
					}
					else
					{
						ControlPaint.DrawBorder3D(g,r, Border3DStyle.Raised);
					}

					break;
				}
				case InteractiveState.Hovered:
				{
					ControlPaint.DrawBorder3D(g,r, Border3DStyle.Raised);
					break;
				}
				case InteractiveState.Pressed:
				{
					if (!button.m_IsThumb)
					{
						ControlPaint.DrawBorder3D(g, r, Border3DStyle.Flat);
						ar.Offset(1,1);
					}
					else
					{
						ControlPaint.DrawBorder3D(g, r, Border3DStyle.Raised);
					}
					break;
				}
			}

			// The thumb stops here, so this classic path draws no gripper, unlike DrawButton.
			if (button.m_IsThumb) 
				return;

			// Now draw the arrow

			Color c		= m_Palette.m_ColorTable.m_ControlText.Color;

			// A disabled arrow darkens the text colour by passing a negative amount to
			// IncreaseBrightness.
			m_Brush.Color		= m_Parent.Enabled ? c : NColorHelper.IncreaseBrightness(c, -100);
			
			DrawArrow(g, ar, button.m_Direction);
		}
		/// <summary>
		/// Maps the button's direction and interactive state to a theme state for the arrow-button
		/// part. Only Default tells enabled and disabled apart. A button whose direction is None
		/// keeps state 0.
		/// </summary>
		public virtual void DrawThemeButton(Graphics g, NScrollBarButton button)
		{
			if (button.m_IsThumb)
			{
				DrawThemeThumb(g, button);
				return;
			}
			
			int part		= 1;
			int	_state		= 0;
			bool enabled	= m_Parent.Enabled;
			Rectangle r		= button.m_Rect;	
			
			switch(button.m_Direction)
			{
				case Direction.Left:
				{
					switch(button.m_State)
					{
						case InteractiveState.Default:
						{
							_state	= enabled ? 9 /*left normal*/ : 12 /*left disabled*/; 
							break;
						}
						case InteractiveState.Hovered:
						{
							_state 	= 10;//left hover;
							break;
						}
						case InteractiveState.Pressed:
						{
							_state	= 11; //left pressed;
							break;
						}
					}
					break;
				}
				case Direction.Right:
				{
					switch(button.m_State)
					{
						case InteractiveState.Default:
						{
							_state	= enabled ? 13 /*right normal*/ : 16 /*right disabled*/; 
							break;
						}
						case InteractiveState.Hovered:
						{
							_state 	= 14;//right hover;
							break;
						}
						case InteractiveState.Pressed:
						{
							_state	= 15; //right pressed;
							break;
						}
					}
					break;
				}
				case Direction.Top:
				{
					switch(button.m_State)
					{
						case InteractiveState.Default:
						{
							_state	= enabled ? 1 /*up ARROWBTN normal*/ : 4 /*up ARROWBTN disabled*/; 
							break;
						}
						case InteractiveState.Hovered:
						{
							_state 	= 2;//up ARROWBTN hover;
							break;
						}
						case InteractiveState.Pressed:
						{
							_state	= 3; //up ARROWBTN pressed;
							break;
						}
					}
					break;
				}
				case Direction.Bottom:
				{
					switch(button.m_State)
					{
						case InteractiveState.Default:
						{
							_state	= enabled ? 5 /*down ARROWBTN normal*/ : 8 /*down ARROWBTN disabled*/; 
							break;
						}
						case InteractiveState.Hovered:
						{
							_state 	= 6;//down ARROWBTN hover;
							break;
						}
						case InteractiveState.Pressed:
						{
							_state	= 7; // down ARROWBTN pressed;
							break;
						}
					}
					break;
				}
			}

			NUIRenderer.DrawThemeBackground(m_Parent.Handle, "SCROLLBAR", g, part, _state, r);
		}
		/// <summary>
		/// Draws the thumb body and then a second theme layer. The second layer is drawn only when
		/// the thumb is longer than 12 pixels along the bar: its width for horizontal bars, its
		/// height when the direction is Top. Example: a 10-pixel horizontal thumb gets only the
		/// body, while a 20-pixel one gets both layers.
		/// </summary>
		public virtual void DrawThemeThumb(Graphics g, NScrollBarButton button)
		{
			int part			= 2;
			int arrow			= 8;
			int _state			= 0;
			int arrState		= 1;

			bool _enabled		= m_Parent.Enabled;
			Rectangle r			= button.m_Rect;	
			bool wide			= r.Width > 12 ;


			Direction dir		= button.m_Direction;

			// The part and layer values set above serve horizontal thumbs; a Top thumb switches to
			// the vertical values and measures length by height.
			if (dir == Direction.Top)
			{
				part			= 3;
				arrow			= 9;
				wide			= r.Height > 12 ;
			}

			switch(button.m_State)
			{
				case InteractiveState.Default:
				{
					arrState	= _state = _enabled ? 1 : 4;
					break;
				}
				case InteractiveState.Hovered:
				{
					arrState	= _state = _enabled ? 2 : 4;
					break;
				}
				case InteractiveState.Pressed:
				{
					arrState	= _state = _enabled ? 3 : 4 /*thumb pressed*/;
					break;
				}
			}

			NUIRenderer.DrawThemeBackground(m_Parent.Handle, "SCROLLBAR", g, part, _state, r);
		
			if (wide)
				NUIRenderer.DrawThemeBackground(m_Parent.Handle, "SCROLLBAR", g, arrow, arrState, r);
		}
		#endregion

		#region Protected Internal Methods
		/// <summary>
		/// Hovered uses the highlight colour, Pressed uses pressed-light, and any other state uses
		/// the control colour.
		/// </summary>
		protected internal virtual Color GetBackgroundColor(NScrollBarButton button)
		{
			switch(button.m_State)
			{
				case InteractiveState.Hovered:
				{
					return m_Palette.m_ColorTable.m_Highlight.Color;
				}
				case InteractiveState.Pressed:
				{
					return m_Palette.m_ColorTable.m_PressedLight.Color;
				}
				default:
				{
					return m_Palette.m_ColorTable.m_Control.Color;
				}
			}
		}
		/// <summary>
		/// Only flat borders use the border colour; raised, sunken and None borders use the control
		/// colour.
		/// </summary>
		protected internal virtual Color GetBorderColor(BorderStyle3D style)
		{
			if (style == BorderStyle3D.Flat)
			{
				return m_Palette.m_ColorTable.m_Border.Color;
			}

			return m_Palette.m_ColorTable.m_Control.Color;
		}
		protected internal virtual Color GetArrowColor(NScrollBarButton button)
		{
			switch(button.m_State)
			{
				case InteractiveState.Hovered:
				case InteractiveState.Pressed:
				{
					return m_Palette.m_ColorTable.m_HighlightText.Color;
				}
				default:
				{
					return m_Palette.m_ColorTable.m_ControlText.Color;
				}
			}

		}
		/// <summary>
		/// Draws an 8x8 grip centred in the thumb as four light lines two pixels apart, each
		/// followed by a dark line offset by one pixel. Example: a horizontal thumb at x=20 that is
		/// 30 pixels wide gives gr.Left = 20+11 = 31. The light lines fall at x 31, 33, 35 and 37,
		/// and the dark ones at 32, 34, 36 and 38. Thumbs 12 pixels long or shorter, and directions
		/// other than Left or Top, get no grip.
		/// </summary>
		public virtual void DrawThumbGripper(Graphics g, NScrollBarButton button)
		{
			Rectangle r		= button.m_Rect;
			Rectangle gr	= new Rectangle(r.Left + (r.Width - 8)/2, r.Top + (r.Height - 8)/2, 8,8);
				
			Color cd		= NColorHelper.Dark(m_Palette.m_ColorTable.m_Control.Color);
			Color cl		= NColorHelper.LightLight(m_Palette.m_ColorTable.m_Control.Color);

			int x1, y1;

			switch(button.m_Direction)
			{
				case Direction.Left:
				{
					if (r.Width <= 12)
					{
						return;
					}

					// Light lines run from one pixel above the grip to one pixel above its bottom;
					// the dark set below is shifted one pixel right and down.
					x1			= gr.Left;
					y1			= gr.Top - 1;

					int x2		= gr.Left;
					int y2		= gr.Bottom - 1;

					m_Pen.Color		= cl;

					for(int i = 0; i < 4; i++)
					{
						g.DrawLine(m_Pen, x1, y1, x2, y2);
						x1		+= 2;
						x2		+= 2;
					}

					x1			= gr.Left + 1;
					y1			= gr.Top;

					x2			= gr.Left + 1;
					y2			= gr.Bottom;

					m_Pen.Color		= cd;

					for(int i = 0; i < 4; i++)
					{
						g.DrawLine(m_Pen, x1, y1, x2, y2);
						x1		+= 2;
						x2		+= 2;
					}

					return;
				}
				case Direction.Top:
				{
					if (r.Height <= 12)
					{
						return;
					}

					// Same pattern turned sideways: horizontal lines stepping down by two pixels.
					x1			= gr.Left - 1;
					y1			= gr.Top;

					int x2		= gr.Right - 1;
					int y2		= gr.Top;

					m_Pen.Color		= cl;

					for(int i = 0; i < 4; i++)
					{
						g.DrawLine(m_Pen, x1, y1, x2, y2);
						y1		+= 2;
						y2		+= 2;
					}

					x1			= gr.Left;
					y1			= gr.Top + 1;

					x2			= gr.Right;
					y2			= gr.Top + 1;

					m_Pen.Color		= cd;

					for(int i = 0; i < 4; i++)
					{
						g.DrawLine(m_Pen, x1, y1, x2, y2);
						y1		+= 2;
						y2		+= 2;
					}
					return;
				}
			}

		}
		#endregion
	}
}

/*
 * Paints a tab control's outer border and its tab strip's scroll and close buttons, picking a look
 * from the palette's color scheme, theme flag and 3D style. The renderer wraps the tab control
 * passed to its constructor and keeps it in the inherited m_Parent, which the border and arrow
 * code cast back to NTabControl. Button painting happens in two calls: a decrement or increment
 * call draws the button background or frame, and DrawArrow draws the glyph on top. Colors come
 * from the shared palette, and the inherited m_Pen and m_Brush are reused by setting their colors
 * before each draw.
 */
namespace Nevron.UI.WinForm.Controls
{

public class NTabControlRenderer : NTabStripRenderer
{
	public NTabControlRenderer(NTabControl tab)
	{
		m_Parent = tab;
	}

	protected internal override void DrawParentBorder(System.Drawing.Graphics g)
	{
		NTabControl tab = (NTabControl)m_Parent;
		System.Drawing.Rectangle rect = tab.GetBorderRectangle();
		// Clipping to the client rectangle keeps the border inside the control.
		g.SetClip(tab.ClientRectangle);
		
		// Under the default scheme, an unthemed control gets a raised 3D border and a themed one
		// gets a plain line in the border color. Other schemes use a flat border unless the
		// palette asks for Light3D, which gives a raised outer edge.
		if(m_Palette.m_Scheme == ColorScheme.WindowsDefault)
		{
			if(!m_Palette.m_ThemeEnabled)
			{
				NUIRenderer.DrawBorder3D(g, rect, BorderStyle3D.Raised, m_Palette.m_ColorTable.m_Control.Color, m_Palette.m_ColorTable.m_Border.Color);
			}
			else
			{
				m_Pen.Color = m_Palette.m_ColorTable.m_Border.Color;
				g.DrawRectangle(m_Pen, rect);
			}
		}
		else
		{
			BorderStyle3D style = BorderStyle3D.Flat;
			switch(m_Palette.m_Style3D)
			{
				case Style3D.Flat:
					style = BorderStyle3D.Flat;
					break;
				case Style3D.Light3D:
					style = BorderStyle3D.RaisedOuter;
					break;
				default:
					break;
			}

			NUIRenderer.DrawBorder3D(g, rect, style, m_Palette.m_ColorTable.m_Control.Color, m_Palette.m_ColorTable.m_Border.Color);
		}
	}
	public System.Drawing.Rectangle ParentBorderRect
	{
		get
		{
			// Same rectangle that DrawParentBorder paints.
			return ((NTabControl)m_Parent).GetBorderRectangle();
		}
	}
	internal void DrawDecrementButton(NTabStripButton btn, System.Drawing.Graphics g)
	{
		// Disabled buttons get no background.
		if(!btn.Enabled)
			return;

		System.Drawing.Rectangle rc = btn.ClientRectangle;
		if(m_Palette.m_Scheme == ColorScheme.WindowsDefault && m_Palette.m_ThemeEnabled)
		{
			// uiType stays 0 in the normal state, becomes 2 when hovered and 3 when pressed.
			int iState = 1;
			int uiType = 0;
			rc.Width -= 1;
			rc.Height -= 1;
            
			switch(btn.m_Info.m_OldState)
			{
				case InteractiveState.Hovered:
					uiType = 2;
					break;
				case InteractiveState.Pressed:
					uiType = 3;
					break;
                    
				default:
					break;
			}
            
			NUIRenderer.DrawThemeBackground(btn.Handle, "BUTTON", g, iState, uiType, rc);
		}
		else
		{
			// Without theming only the hovered and pressed states are filled, and a normal button
			// keeps its existing background.
			switch(btn.m_Info.m_OldState)
			{
				case InteractiveState.Hovered:
					FillHover(g, rc, System.Drawing.Drawing2D.LinearGradientMode.Vertical);
					break;
                    
				case InteractiveState.Pressed:
					FillPush(g, rc, System.Drawing.Drawing2D.LinearGradientMode.Vertical);
					break;
                    
				default:
					break;
			}
		}
	}
	internal void DrawIncrementButton(NTabStripButton btn, System.Drawing.Graphics g)
	{
		if(!btn.Enabled)
			return;

		System.Drawing.Rectangle rc = btn.ClientRectangle;
		if(m_Palette.m_Scheme == ColorScheme.WindowsDefault)
		{
			// A themed default-scheme increment button draws no frame here.
			if(m_Palette.m_ThemeEnabled)
				return;

			System.Windows.Forms.Border3DStyle style = System.Windows.Forms.Border3DStyle.Raised;

			switch(btn.m_Info.m_OldState)
			{
				case InteractiveState.Hovered:
					style = System.Windows.Forms.Border3DStyle.RaisedInner;
					break;
				case InteractiveState.Pressed:
					style = System.Windows.Forms.Border3DStyle.SunkenOuter;
					break;
				default:
					break;
			}
			System.Windows.Forms.ControlPaint.DrawBorder3D(g, rc, style);
		}
		else
		{
			rc.Width -= 1;
			rc.Height -= 1;
			
			// Other schemes stay flat except Light3D, where hover raises the inner edge and a
			// press sinks the outer edge.
			BorderStyle3D uiStyle = BorderStyle3D.Flat;
			
			switch(m_Palette.m_Style3D)
			{
				case Style3D.Light3D:
					switch(btn.m_Info.m_OldState)
					{
						case InteractiveState.Hovered:
							uiStyle = BorderStyle3D.RaisedInner;
							break;
						case InteractiveState.Pressed:
							uiStyle = BorderStyle3D.SunkenOuter;
							break;
						default:
							break;
					}
					break;
			}

			m_Pen.Color = m_Palette.m_ColorTable.m_Border.Color;
			NUIRenderer.DrawBorder3D(g, rc, uiStyle, m_Palette.m_ColorTable.m_Control.Color, m_Palette.m_ColorTable.m_Border.Color);
		}
	}
	internal void DrawArrow(NTabStripButton btn, System.Drawing.Graphics g)
	{
		NTabControl tabControl = (NTabControl)m_Parent;
		Direction dir;
		System.Drawing.Rectangle rcArrow = btn.ClientRectangle;
		// Inset by 4, then round each side up to even: a 17x17 button gives 9x9 and then 10x10.
		rcArrow.Inflate(-4, -4);
		rcArrow.Width += rcArrow.Width % 2;
		rcArrow.Height += rcArrow.Height % 2;
		
		//Decide on color
		System.Drawing.Color clr = m_Palette.m_ColorTable.m_ControlText.Color;
		// Disabled buttons dim the text color by 100 brightness.
		clr = btn.Enabled ? clr : NColorHelper.IncreaseBrightness(clr, -100);

		//We have a close button
		if(btn.m_ButtonStyle == TabStripButton.Close)
		{
			// Close buttons shrink one more pixel and draw an X with no direction.
			rcArrow.Width -= 1;
			rcArrow.Height -= 1;
			NUIRenderer.DrawX(g, rcArrow, clr);
			return;
		}

		//Decide on direction
		dir = Direction.None;

		TabAlign align = tabControl.m_TabStripHost.m_TabStrip.m_TabAlign;
		switch(align)
		{
			case TabAlign.Left:
			case TabAlign.Right:
				// Vertical strips point arrows up or down: height 10 moves Y down 2 and halves to
				// 5.
				rcArrow.Y = rcArrow.Top + rcArrow.Height / 4;

				switch(btn.m_ButtonStyle)
				{
					case TabStripButton.LeftScroll:
						dir = Direction.Top;
						break;
					case TabStripButton.RightScroll:
						dir = Direction.Bottom;
						rcArrow.X += 1;
						break;
					default:
						break;
				}

				rcArrow.Height /= 2;
				break;
			case TabAlign.Top:
			case TabAlign.Bottom:

				switch(btn.m_ButtonStyle)
				{
					case TabStripButton.LeftScroll:
						dir = Direction.Left;
						break;
					case TabStripButton.RightScroll:
						dir = Direction.Right;
						break;
					default:
						break;
				}

				// Horizontal strips point left or right, shift X by a quarter width, halve the
				// width and lift one pixel.
				rcArrow.X = rcArrow.Left + rcArrow.Width / 4;
				rcArrow.Width /= 2;
				rcArrow.Y -= 1;
				break;
		}

		// The color goes into the shared brush before the rectangle-and-direction DrawArrow
		// overload is called.
		m_Brush.Color = clr;
		DrawArrow(g, rcArrow, dir);
	}
}
}

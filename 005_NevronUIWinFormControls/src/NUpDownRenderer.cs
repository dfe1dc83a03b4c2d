/*
 * Paints the spin buttons of an up-down control from the palette's colour table. DrawButton picks
 * the fill, pen colour and border style from the button's interactive state, fills the button,
 * draws the arrow and then the border. When the palette does not use themes, it hands off to
 * DrawButtonWindowsDefault, which draws system 3D borders or, with theming enabled, the visual
 * style SPIN part. The shared m_Brush and m_Pen are recoloured at each step, so their colours
 * carry over between calls.
 */
using System.Security.Permissions;
using System.Windows.Forms;	
using System.Drawing;
using System.Drawing.Design;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// Renders the spin buttons of up-down controls.
	/// </summary>
	public class NUpDownRenderer : NControlRenderer
	{
		#region Constructors
		public NUpDownRenderer(UpDownBase parent) : base(parent)
		{}
		#endregion

		#region Protected Methods

		protected internal override void DrawParentBackground(Graphics g)
		{
			g.Clear(m_Palette.m_ColorTable.m_Control.Color);
		}
		protected internal virtual void DrawButton(Graphics g, NSpinButton button)
		{
			// Without themes, the whole button goes through the Windows default path and none of
			// the colour logic below runs.
			if (m_Palette.UseThemes == false)
			{
				DrawButtonWindowsDefault(g, button);
				return;
			}
			
			Rectangle btn_bounds = button.ButtonBounds;
			
			BorderStyle3D border_style		= BorderStyle3D.Flat;
			Rectangle draw_bounds			= button.ArrowBounds;
			
			InteractiveState state = button.State;
	  
			switch (state)
			{
				case InteractiveState.Default:
				{
					m_Brush.Color			= m_Palette.m_ColorTable.m_Control.Color;
					m_Pen.Color				= m_Palette.m_ColorTable.m_Border.Color;
					border_style			= BorderStyle3D.RaisedInner;
					break;
				}
				case InteractiveState.Hovered:
				{
					m_Brush.Color			= m_Palette.m_ColorTable.m_HighlightLight.Color;
					m_Pen.Color				= m_Palette.m_ColorTable.m_SelectedBorder.Color;
					border_style			= BorderStyle3D.RaisedInner;
					break;
				}
				case InteractiveState.Pressed :
				{
					// Under Light3D only the arrow moves, 1 pixel right and down; the fill and the
					// border stay where they are.
					if(m_Palette.Style3D == Style3D.Light3D)
						draw_bounds.Offset(1,1);

					m_Brush.Color			= m_Palette.m_ColorTable.m_PressedLight.Color;
					m_Pen.Color				= m_Palette.m_ColorTable.m_SelectedBorder.Color;
					border_style			= BorderStyle3D.SunkenOuter;
					break;
				}
			}
			
			if (m_Parent.Enabled == false)
			{
				m_Brush.Color			= m_Palette.m_ColorTable.m_Control.GetGrayed(-30);
			}

			g.FillRectangle(m_Brush, btn_bounds);

			// Draw arrow
			m_Brush.Color = m_Palette.m_ColorTable.m_ControlText.Color;
				
			if (m_Parent.Enabled == false)
			{
				m_Brush.Color = m_Palette.m_ColorTable.m_ControlText.GetGrayed(-100);
			}

			DrawArrow(g, draw_bounds, button.Direction);

			// Draw border

			Style3D s = m_Palette.Style3D;

			// Flat style overrides the border style chosen by the state but keeps the pen colour
			// chosen by the state.
			if (s == Style3D.Flat)
			{
				border_style = BorderStyle3D.Flat;
			}
			
			// Subtract 1 so we get the right border.
			btn_bounds.Width --;
			// For example, a 16x10 button is bordered as 15x9.
			btn_bounds.Height --;

			NUIRenderer.DrawBorder3D(g, btn_bounds, border_style, m_Palette.m_ColorTable.m_Control.Color, m_Pen.Color);
		}
		protected internal virtual void DrawButtonWindowsDefault(Graphics g, NSpinButton button)
		{
			Rectangle btn_bounds = button.ButtonBounds;
			Rectangle draw_bounds;
			
			if (m_Palette.ThemeEnabled == false)
			{
				switch (button.State)
				{
					case InteractiveState.Default :
					case InteractiveState.Hovered :
					{
						ControlPaint.DrawBorder3D(g, btn_bounds, Border3DStyle.RaisedInner);
						break;
					}
					case InteractiveState.Pressed:
					{
						ControlPaint.DrawBorder3D(g, btn_bounds, Border3DStyle.SunkenOuter);
						break;
					}
				}
			
				m_Brush.Color = m_Palette.m_ColorTable.m_ControlText.Color;

				draw_bounds = button.ArrowBounds;
				
				DrawArrow(g, draw_bounds, button.Direction);
			
				return;
			}
			else
			{
				// Draw using themes
				int part    = (button.Direction == Direction.Top) ? 1 : 2;
  
				int state = 1; // Normal
  
				switch (button.State)
				{
					case InteractiveState.Hovered :
					{
						state = 2; // Hot
						break;
					}
					case InteractiveState.Pressed :
					{
						state = 3; // Pressed
						break;
					}
				}

				Rectangle bounds = button.ButtonBounds;

				if (m_Parent.Enabled == false)
				{
					state = 4;
				}
				
				// The part is 1 for the up button and 2 otherwise, and a disabled parent forces
				// state 4 whatever the hover state is. The window handle comes from the parent's
				// first child control, so the parent needs at least one child.
				NUIRenderer.DrawThemeBackground(m_Parent.Controls[0].Handle, "SPIN", g, part, state, bounds);
			}
		}
		#endregion
	}
}

/*
 * Skins the spin buttons of a numeric up-down. The constructor finds the native button child and
 * hooks its paint and mouse events. On each paint that child's client area is split into two
 * NSpinButton halves, which NUpDownRenderer draws over it. Mouse events only update the two
 * buttons' states and repaint the child, while the native control still changes the value. The
 * palette lives in the renderer, and ApplyPalette copies its window colours onto the control.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// A numeric up-down whose edit part takes the palette's colours and whose spin buttons NUpDownRenderer
	/// draws over the native ones; the native buttons still change the value.
	/// </summary>
	public class NNumericUpDown : NumericUpDown, INPaletteProvider
	{
		public NNumericUpDown()
		{
			m_Renderer = new NUpDownRenderer(this);
			m_UpButton = new NSpinButton(Direction.Top);
			m_DownButton = new NSpinButton(Direction.Bottom);

			// the spin buttons are the child that is not the edit box
			foreach (Control c in Controls)
			{
				if (!(c is TextBox))
					m_Spin = c;
			}
			m_Spin.Paint += new PaintEventHandler(OnSpinPaint);
			m_Spin.MouseDown += new MouseEventHandler(OnSpinMouseDown);
			m_Spin.MouseMove += new MouseEventHandler(OnSpinMouseMove);
			m_Spin.MouseUp += new MouseEventHandler(OnSpinMouseUp);
			m_Spin.MouseLeave += new EventHandler(OnSpinMouseLeave);

			// Null applies the renderer's current palette without copying, so the colours match it
			// from the start.
			ApplyPalette(null);
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing)
				m_Renderer.Dispose();
			base.Dispose(disposing);
		}

		#region Spin buttons

		void OnSpinPaint(object sender, PaintEventArgs e)
		{
			// The bounds are recomputed on every paint so they follow resizing, and the down half
			// takes the odd pixel: a height of 21 gives the up button rows 0-9 and the down button
			// rows 10-20.
			Size size = m_Spin.ClientSize;
			m_UpButton.SetBounds(new Rectangle(0, 0, size.Width, size.Height / 2));
			m_DownButton.SetBounds(new Rectangle(0, size.Height / 2, size.Width, size.Height - size.Height / 2));
			m_Renderer.DrawButton(e.Graphics, m_UpButton);
			m_Renderer.DrawButton(e.Graphics, m_DownButton);
		}

		protected internal virtual void OnSpinMouseDown(object sender, MouseEventArgs e)
		{
			// A held left button shows the half under the pointer as pressed, so dragging into the
			// other half moves the pressed look there.
			SetSpinStates(e.Location, e.Button == MouseButtons.Left ? InteractiveState.Pressed : InteractiveState.Hovered);
		}

		protected internal virtual void OnSpinMouseMove(object sender, MouseEventArgs e)
		{
			SetSpinStates(e.Location, e.Button == MouseButtons.Left ? InteractiveState.Pressed : InteractiveState.Hovered);
		}

		protected internal virtual void OnSpinMouseUp(object sender, MouseEventArgs e)
		{
			SetSpinStates(e.Location, InteractiveState.Hovered);
		}

		protected internal virtual void OnSpinMouseLeave(object sender, EventArgs e)
		{
			// The point (-1, -1) lies outside both halves, which start at 0, so both buttons
			// return to Default.
			SetSpinStates(new Point(-1, -1), InteractiveState.Default);
		}

		/// <summary>
		/// The button under the point takes the state, the other returns to Default.
		/// </summary>
		void SetSpinStates(Point pt, InteractiveState state)
		{
			m_UpButton.State = m_UpButton.ButtonBounds.Contains(pt) ? state : InteractiveState.Default;
			m_DownButton.State = m_DownButton.ButtonBounds.Contains(pt) ? state : InteractiveState.Default;
			m_Spin.Invalidate();
		}

		#endregion

		#region INPaletteProvider

		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public NPalette Palette
		{
			get { return m_Renderer.m_Palette; }
			set
			{
				if (value == null)
					throw new ArgumentException("You may not assign null as Palette.");
				// The new palette takes the old inheritance, so assigning a palette leaves
				// PaletteInheritance unchanged.
				value.m_Inheritance = m_Renderer.m_Palette.m_Inheritance;
				m_Renderer.m_Palette = value;
				ApplyPalette(null);
			}
		}

		[DefaultValue(PaletteInheritance.All)]
		public PaletteInheritance PaletteInheritance
		{
			get { return m_Renderer.m_Palette.m_Inheritance; }
			set { m_Renderer.m_Palette.m_Inheritance = value; }
		}

		public virtual void ApplyPalette(NPalette palette)
		{
			// The palette is copied into the renderer's own instance rather than replacing it.
			if (palette != null)
				m_Renderer.m_Palette.Copy(palette);
			BackColor = m_Renderer.m_Palette.m_ColorTable.m_Window.Color;
			ForeColor = m_Renderer.m_Palette.m_ColorTable.m_WindowText.Color;
			// The child is repainted because the renderer draws the buttons from this palette.
			m_Spin.Invalidate();
		}

		#endregion

		internal NUpDownRenderer m_Renderer;
		internal NSpinButton m_UpButton;
		internal NSpinButton m_DownButton;
		internal Control m_Spin;
	}

	/// <summary>
	/// One spin button of an NNumericUpDown: its bounds, the bounds of its arrow, its direction and state.
	/// </summary>
	public class NSpinButton
	{
		internal NSpinButton(Direction direction)
		{
			m_Direction = direction;
		}

		internal void SetBounds(Rectangle bounds)
		{
			m_ButtonBounds = bounds;
			// Inflate(-2, -1) insets the arrow: bounds of 16 by 10 give a 12 by 8 arrow area at
			// offset (2, 1).
			m_ArrowBounds = Rectangle.Inflate(bounds, -2, -1);
		}

		public Rectangle ButtonBounds
		{
			get { return m_ButtonBounds; }
		}

		public Rectangle ArrowBounds
		{
			get { return m_ArrowBounds; }
		}

		public Direction Direction
		{
			get { return m_Direction; }
		}

		public InteractiveState State
		{
			get { return m_State; }
			set { m_State = value; }
		}

		Rectangle m_ButtonBounds;
		Rectangle m_ArrowBounds;
		readonly Direction m_Direction;
		InteractiveState m_State;
	}
}

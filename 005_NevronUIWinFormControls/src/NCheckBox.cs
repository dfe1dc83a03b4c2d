using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// A check box that draws its glyph with the palette (NUIRenderer.DrawCheckBox) and its text in the palette's
	/// control text colour, on the palette's control colour or, with TransparentBackground, on its parent.
	/// </summary>
	public class NCheckBox : CheckBox, INPaletteProvider
	{
		public NCheckBox()
		{
			SetStyle(ControlStyles.UserPaint | ControlStyles.AllPaintingInWmPaint | ControlStyles.DoubleBuffer
				| ControlStyles.SupportsTransparentBackColor, true);
			m_Palette = new NUIPalette();
			ApplyPalette(null);
		}

		[DefaultValue(false)]
		public bool TransparentBackground
		{
			get { return m_bTransparentBackground; }
			set
			{
				m_bTransparentBackground = value;
				ApplyPalette(null);
			}
		}

		protected override void OnPaint(PaintEventArgs e)
		{
			NToggleButtonPainter.Paint(this, e.Graphics, m_Palette, Checked ? ButtonState.Checked : ButtonState.Normal, false);
		}

		#region INPaletteProvider

		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public NPalette Palette
		{
			get { return m_Palette; }
			set
			{
				m_Palette = NControlPalette.Replace(m_Palette, value);
				ApplyPalette(null);
			}
		}

		[DefaultValue(PaletteInheritance.All)]
		public PaletteInheritance PaletteInheritance
		{
			get { return m_Palette.m_Inheritance; }
			set { m_Palette.m_Inheritance = value; }
		}

		public virtual void ApplyPalette(NPalette palette)
		{
			NToggleButtonPainter.ApplyColors(this, m_Palette, palette, m_bTransparentBackground);
		}

		#endregion

		internal NPalette m_Palette;
		internal bool m_bTransparentBackground;
	}

	/// <summary>
	/// A radio button drawn like NCheckBox, with NUIRenderer.DrawRadioButton.
	/// </summary>
	public class NRadioButton : RadioButton, INPaletteProvider
	{
		public NRadioButton()
		{
			SetStyle(ControlStyles.UserPaint | ControlStyles.AllPaintingInWmPaint | ControlStyles.DoubleBuffer
				| ControlStyles.SupportsTransparentBackColor, true);
			m_Palette = new NUIPalette();
			ApplyPalette(null);
		}

		[DefaultValue(false)]
		public bool TransparentBackground
		{
			get { return m_bTransparentBackground; }
			set
			{
				m_bTransparentBackground = value;
				ApplyPalette(null);
			}
		}

		protected override void OnPaint(PaintEventArgs e)
		{
			NToggleButtonPainter.Paint(this, e.Graphics, m_Palette, Checked ? ButtonState.Checked : ButtonState.Normal, true);
		}

		#region INPaletteProvider

		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public NPalette Palette
		{
			get { return m_Palette; }
			set
			{
				m_Palette = NControlPalette.Replace(m_Palette, value);
				ApplyPalette(null);
			}
		}

		[DefaultValue(PaletteInheritance.All)]
		public PaletteInheritance PaletteInheritance
		{
			get { return m_Palette.m_Inheritance; }
			set { m_Palette.m_Inheritance = value; }
		}

		public virtual void ApplyPalette(NPalette palette)
		{
			NToggleButtonPainter.ApplyColors(this, m_Palette, palette, m_bTransparentBackground);
		}

		#endregion

		internal NPalette m_Palette;
		internal bool m_bTransparentBackground;
	}

	/// <summary>
	/// The painting that NCheckBox and NRadioButton share.
	/// </summary>
	internal static class NToggleButtonPainter
	{
		/// <summary>
		/// Copies the given palette, if any, into the button's own and colours the button from it.
		/// </summary>
		internal static void ApplyColors(ButtonBase button, NPalette own, NPalette palette, bool transparent)
		{
			if (palette != null)
				own.Copy(palette);
			button.BackColor = transparent ? Color.Transparent : own.m_ColorTable.m_Control.Color;
			button.ForeColor = own.m_ColorTable.m_ControlText.Color;
			button.Invalidate();
		}

		/// <summary>
		/// Draws the glyph (13 pixels, vertically centred) on the left and the text beside it, over the background
		/// that OnPaintBackground laid (the parent's, when the back colour is transparent).
		/// </summary>
		internal static void Paint(ButtonBase button, Graphics g, NPalette palette, ButtonState state, bool radio)
		{
			if (!button.Enabled)
				state |= ButtonState.Inactive;

			Rectangle glyph = new Rectangle(0, (button.Height - 13) / 2, 13, 13);
			if (radio)
				NUIRenderer.DrawRadioButton(g, palette, glyph, state, false);
			else
				NUIRenderer.DrawCheckBox(g, palette, glyph, state, false);

			Rectangle text = Rectangle.FromLTRB(glyph.Right + 4, 0, button.Width, button.Height);
			TextRenderer.DrawText(g, button.Text, button.Font, text,
				button.Enabled ? button.ForeColor : NColorHelper.ToGrayScale(palette.m_ColorTable.m_ControlText.Color, 0.5f),
				TextFormatFlags.Left | TextFormatFlags.VerticalCenter | TextFormatFlags.WordBreak);

			if (button.Focused)
				ControlPaint.DrawFocusRectangle(g, text);
		}
	}

	/// <summary>
	/// The palette handling that the part's standard controls (NCheckBox, NRadioButton, NTextBox, NListBox)
	/// share; each keeps a palette of its own.
	/// </summary>
	internal static class NControlPalette
	{
		/// <summary>
		/// The palette assigned in place of the current one keeps the current one's inheritance.
		/// </summary>
		internal static NPalette Replace(NPalette current, NPalette value)
		{
			if (value == null)
				throw new ArgumentException("You may not assign null as Palette.");
			value.m_Inheritance = current.m_Inheritance;
			return value;
		}

		/// <summary>
		/// Copies the given palette, if any, into the control's own and gives the control its window colours.
		/// </summary>
		internal static void ApplyWindowColors(Control c, NPalette own, NPalette palette)
		{
			if (palette != null)
				own.Copy(palette);
			c.BackColor = own.m_ColorTable.m_Window.Color;
			c.ForeColor = own.m_ColorTable.m_WindowText.Color;
		}
	}
}

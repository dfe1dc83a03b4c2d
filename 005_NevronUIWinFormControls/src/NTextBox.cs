using System;
using System.ComponentModel;
using System.Windows.Forms;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// A text box in the palette's colours. With InputMode NumericInteger it accepts only an integer: other
	/// characters are refused as they are typed, and a text that is no integer keeps the focus and shows
	/// ErrorMessage.
	/// </summary>
	public class NTextBox : TextBox, INPaletteProvider
	{
		public NTextBox()
		{
			m_Palette = new NUIPalette();
			ApplyPalette(null);
		}

		[DefaultValue(TextBoxInputMode.Default)]
		public TextBoxInputMode InputMode
		{
			get { return m_InputMode; }
			set { m_InputMode = value; }
		}

		[DefaultValue(null)]
		public string ErrorMessage
		{
			get { return m_sErrorMessage; }
			set { m_sErrorMessage = value; }
		}

		protected override void OnKeyPress(KeyPressEventArgs e)
		{
			if (m_InputMode == TextBoxInputMode.NumericInteger && !char.IsControl(e.KeyChar) && !char.IsDigit(e.KeyChar)
				&& !(e.KeyChar == '-' && SelectionStart == 0))
				e.Handled = true;
			base.OnKeyPress(e);
		}

		protected override void OnValidating(CancelEventArgs e)
		{
			int value;
			if (m_InputMode == TextBoxInputMode.NumericInteger && !int.TryParse(Text, out value))
			{
				e.Cancel = true;
				if (!string.IsNullOrEmpty(m_sErrorMessage))
					MessageBox.Show(this, m_sErrorMessage);
			}
			base.OnValidating(e);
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
			NControlPalette.ApplyWindowColors(this, m_Palette, palette);
		}

		#endregion

		internal NPalette m_Palette;
		internal TextBoxInputMode m_InputMode;
		internal string m_sErrorMessage;
	}
}

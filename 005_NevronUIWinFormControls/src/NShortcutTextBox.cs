using System;
using System.Windows.Forms;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// A text box that records the key combination pressed in it into a shortcut and shows it as text.
	/// </summary>
	[System.ComponentModel.ToolboxItem(false)]
	internal class NShortcutTextBox : NTextBox
	{
		internal NShortcutTextBox(NShortcut shortcut)
		{
			m_Shortcut = shortcut;
			ReadOnly = true;
			BackColor = System.Drawing.SystemColors.Window;
			Text = shortcut.IsEmpty() ? "" : shortcut.ToString();
		}

		/// <summary>
		/// Takes every key (Tab and arrows too) as part of the combination.
		/// </summary>
		protected override bool IsInputKey(Keys keyData)
		{
			return true;
		}

		/// <summary>
		/// Modifier keys alone change nothing; any other key with the modifiers held becomes the shortcut.
		/// </summary>
		protected override void OnKeyDown(KeyEventArgs e)
		{
			e.Handled = true;
			e.SuppressKeyPress = true;
			switch(e.KeyCode)
			{
				case Keys.ShiftKey:
				case Keys.ControlKey:
				case Keys.Menu:
					return;
			}
			SetKeys(e.KeyCode, e.Modifiers);
		}

		internal void SetKeys(Keys key, Keys modifiers)
		{
			m_Shortcut.m_Key = key;
			m_Shortcut.m_Modifier = modifiers;
			Text = m_Shortcut.ToString();
		}

		internal NShortcut m_Shortcut;
	}
}

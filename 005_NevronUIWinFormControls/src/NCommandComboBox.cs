using System;
using System.Windows.Forms;
using Nevron.Utility;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// A combo box hosted in a command parent; while its list is open a hook routes the keys to it
	/// and tells it whether the menus around it are to close as well.
	/// </summary>
	internal class NCommandComboBox : NComboBox
	{
		/// <summary>
		/// Moves the list's selection with the arrow key and reports the change.
		/// </summary>
		internal void OnVKArrow(Message m)
		{
			NUser32.SendMessage(m_List.Handle, m.Msg, m.WParam, m.LParam);
			SelectedIndex = m_List.SelectedIndex;
		}

		/// <summary>
		/// Closes the list and keeps the current item.
		/// </summary>
		internal void OnVKEscape()
		{
			m_bCloseMenus = false;
			ExitLoop();
		}

		/// <summary>
		/// Takes the list's item and closes the list and the menus around the combo.
		/// </summary>
		internal void OnVKReturn()
		{
			m_bCloseMenus = true;
			SelectedIndex = m_List.SelectedIndex;
			ExitLoop();
		}

		/// <summary>
		/// True when closing the list closes the menus around the combo too.
		/// </summary>
		internal bool m_bCloseMenus;
		/// <summary>
		/// The combo's edit window, when it has one; input to it leaves the list open.
		/// </summary>
		internal Control m_Edit;
	}
}

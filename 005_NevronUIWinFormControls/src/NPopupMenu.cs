using System;
using System.Collections;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// Keeps track of the menu windows that are shown.
	/// </summary>
	internal sealed class NPopupMenu
	{
		private NPopupMenu()
		{
		}

		#region Methods
		internal static void Add(NMenuWindow menu)
		{
			if(!s_Menus.Contains(menu))
				s_Menus.Add(menu);
		}
		internal static void Remove(NMenuWindow menu)
		{
			s_Menus.Remove(menu);
		}
		/// <summary>
		/// Tells whether any menu window is on screen.
		/// </summary>
		internal static bool IsAnyShown()
		{
			for(int i = s_Menus.Count - 1; i >= 0; i--)
			{
				NMenuWindow menu = (NMenuWindow)s_Menus[i];
				if(menu.IsDisposed)
					s_Menus.RemoveAt(i);
				else if(menu.m_Visible && menu.Visible)
					return true;
			}
			return false;
		}
		#endregion

		#region Fields
		private static ArrayList s_Menus = new ArrayList();
		#endregion
	}
}

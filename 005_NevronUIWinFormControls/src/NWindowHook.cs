using System;
using System.Windows.Forms;

namespace Nevron.UI.WinForm.Controls
{
	#region NWindowHook
	/// <summary>
	/// The modal filter a hook provider hands out; windows chained to it (sub-menus opened from
	/// the provider) count as its own open menus.
	/// </summary>
	public class NWindowHook : NModalFilter
	{
		/// <summary>
		/// Chains a window opened by the provider, so input to it doesn't close the loop.
		/// </summary>
		public void AddChainedWindow(Control window)
		{
			AddOpenMenu(window);
		}
	}
	#endregion
}

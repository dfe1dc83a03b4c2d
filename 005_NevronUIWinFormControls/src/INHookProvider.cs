using System.Security.Permissions;
using System.Windows.Forms;
using Nevron.UI.WinForm.Controls;

namespace Nevron.UI.WinForm.Controls
{
	#region Interfaces
	/// <summary>
	/// Interface that needs to be implemented by commands that
	/// provide Hook objects that need to work as command.
	/// </summary>
	public interface INHookProvider
	{
		/// <summary>
		/// Gets the hook that is used to wrap the unmanaged window.
		/// </summary>
		NWindowHook Hook
		{
			// Read-only; the provider owns the hook.
			get;
		}
		/// <summary>
		/// Specifies when the loop is entered.
		/// </summary>
		bool LoopEntered
		{
			// True while the message loop is running.
			get;
		}
		/// <summary>
		/// Will enter the loop which will manage all the window messages.
		/// </summary>
		void EnterLoop();
		/// <summary>
		/// Will exit the loop.
		/// </summary>
		void ExitLoop();
	}

	#endregion
}

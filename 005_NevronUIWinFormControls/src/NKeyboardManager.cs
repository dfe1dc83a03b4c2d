using System.Drawing;
using System.Windows.Forms;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// Keeps the command parent whose message loop has the keyboard, for the parents that get a
	/// mouse press while that loop runs.
	/// </summary>
	internal sealed class NKeyboardManager
	{
		/// <summary>
		/// Makes the parent the one the keyboard goes to while its loop runs.
		/// </summary>
		internal static void Create(NCommandParent parent)
		{
			s_Parent = parent;
		}
		/// <summary>
		/// Ends keyboard handling for the parent, if it is the current one.
		/// </summary>
		internal static void Destroy(NCommandParent parent)
		{
			if (s_Parent == parent)
				s_Parent = null;
		}
		internal static bool IsCreated()
		{
			return s_Parent != null;
		}
		/// <summary>
		/// Returns the command of the looping parent under the pressed point (screen position), or
		/// null.
		/// </summary>
		internal static NCommand OnMouseDown(MouseEventArgs e)
		{
			if (s_Parent == null || s_Parent.m_Commands == null)
				return null;
			Point pt = s_Parent.PointToClient(Control.MousePosition);
			return s_Parent.m_Commands[pt];
		}
		/// <summary>
		/// Removes the tooltip of the looping parent.
		/// </summary>
		internal static void ExitToolTips()
		{
			if (s_Parent != null && s_Parent.m_TooltipManager != null)
				s_Parent.m_TooltipManager.RemoveTooltip();
		}

		static NCommandParent s_Parent;
	}
}

using System;
using System.Drawing;
using System.Windows.Forms;

namespace Nevron.UI.WinForm.Controls
{
	#region NMenuMouseTool class
	/// <summary>
	/// Mouse handling of a menu window: a release over an enabled command without a submenu clicks
	/// it, even when the press happened elsewhere (as when a context menu opens on mouse down).
	/// </summary>
	internal class NMenuMouseTool : NMouseTool
	{
		//constructors
		internal NMenuMouseTool(NCommandParent parent)
			:
			base(parent)
		{
		}

		/// <summary>
		/// A menu window is shown only while its loop or its owner is active, so it always follows
		/// the mouse.
		/// </summary>
		internal override bool IsFormActive()
		{
			return true;
		}
		/// <summary>
		/// The mouse belongs to another tool while a command is dragged in customize mode.
		/// </summary>
		internal bool IsCaptured()
		{
			return m_Parent.Capture && IsInCustomizeMode();
		}
		internal override NCommand OnMouseUp(MouseEventArgs e)
		{
			m_Parent.ClearCapture();

			NCommand comm = m_Parent.m_Commands[new Point(e.X, e.Y)];
			if(comm == null || !comm.m_VisualState.m_bVisible || !comm.m_bEnabled)
				return null;
			// Commands with a submenu open it on hover; they are never clicked.
			if(comm.m_Commands.Count > 0)
				return null;

			m_Parent.SetCommandState(comm, CommandState.Hovered);
			return comm;
		}
	}
	#endregion
}

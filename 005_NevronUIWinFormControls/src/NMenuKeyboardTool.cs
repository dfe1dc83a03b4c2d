/*
 * Turns arrow, Enter and Escape keys into navigation inside an open menu window. Each handler
 * reads the hovered command from the parent's command list. It then moves the highlight with
 * SelectCommand, opens a submenu and highlights its first item, or closes menus. Left and Right
 * can also step to the neighbouring dropped-down command in the owning row.
 */
using System;
using System.Windows.Forms;

namespace Nevron.UI.WinForm.Controls
{
	#region NMenuKeyboardTool class
	internal class NMenuKeyboardTool : NKeyboardTool
	{
		//constructor
		internal NMenuKeyboardTool(NCommandParent parent)
			:
			base(parent)
		{
		}

		internal override void ProcessEnter()
		{
			NCommand comm = m_Parent.m_Commands[CommandState.Hovered];
			if (comm == null)
				return;

			if (comm.m_Commands.Count > 0)
			{
				m_Parent.SetCommandState(comm, CommandState.DroppedDown);
				SelectCommand(comm.m_Commands[0]);
			}
			else
			{
				// Commands that do not auto-close are clicked without calling ExitLoop on the
				// top-level parent.
				if (!comm.m_Properties.m_bAutoClose)
				{
					comm.PerformClick();
					return;
				}
				// For auto-closing commands, ExitLoop on the top-level hook provider is called
				// before PerformClick.
				NCommandParent par = comm.TopLevelParent;
				if (par is INHookProvider)
					((INHookProvider)par).ExitLoop();

				comm.PerformClick();
			}
		}
		internal override void ProcessUp()
		{
			// IndexOfPrevious returns -1 when there is no earlier command to reach; the highlight
			// then stays where it is.
			int index = m_Parent.m_Commands.IndexOfPrevious(CommandState.Hovered, LoadType.Default); 
			if (index == -1)
				return;

			SelectCommand(m_Parent.m_Commands[index]);
		}
		internal override void ProcessDown()
		{
			int index = m_Parent.m_Commands.IndexOfNext(CommandState.Hovered, LoadType.Default);
			if (index == -1)
				return;

			SelectCommand(m_Parent.m_Commands[index]);
		}
		internal override void ProcessRight()
		{
			NCommand comm = m_Parent.m_Commands[CommandState.Hovered];
			if (comm != null && comm.m_Commands.Count > 0 && comm.m_VisualState.m_bVisible)
			{
				m_Parent.SetCommandState(comm, CommandState.DroppedDown);
				SelectCommand(comm.m_Commands[0]);
				return;
			}

			// With no submenu to open, Right does nothing in a root menu (null ParentCommand).
			// Otherwise it moves past the dropped-down command in the top-level command's row.
			NMenuWindow mnu = m_Parent as NMenuWindow;
			if (mnu.ParentCommand == null)
				return;

			NCommand parComm = m_Parent.m_Commands[0].TopLevelCommand;
			if (parComm == null)
				return;

			int index = parComm.m_Parent.m_Commands.IndexOfNext(CommandState.DroppedDown, LoadType.Default);
			if (index == -1)
				return;

			NCommand next = parComm.m_Parent.m_Commands[index];
			if (next.m_Commands.Count > 0)
			{
				parComm.m_Parent.SetCommandState(next, CommandState.DroppedDown);
				SelectCommand(next.m_Commands[0]);
			}
			else
			{
				// A sibling without children gets no drop-down, so the current one is cleared and
				// the sibling is only highlighted.
				parComm.m_Parent.ClearDropped(parComm);
				SelectCommand(next);
			}
		}
		internal override void ProcessLeft()
		{
			NMenuWindow mnu = m_Parent as NMenuWindow;
			NCommand parComm = mnu.ParentCommand;
			if (parComm == null)
				return;

			// In a cascaded submenu, Left closes that level and highlights the command that opened
			// it. Only menus dropped from a toolbar step to the previous toolbar item.
			if (!(parComm.m_Parent is NToolbar))
			{
				parComm.CloseMenu();
				SelectCommand(parComm);
				return;
			}

			int index = parComm.m_Parent.m_Commands.IndexOfPrevious(CommandState.DroppedDown, LoadType.Default);
			if (index == -1)
				return;

			NCommand next = parComm.m_Parent.m_Commands[index];
			if (next.m_Commands.Count > 0)
			{
				parComm.m_Parent.SetCommandState(next, CommandState.DroppedDown);
				SelectCommand(next.m_Commands[0]);
			}
			else
			{
				parComm.m_Parent.ClearDropped(parComm);
				SelectCommand(next);
			}
		}
		internal override void ProcessEscape()
		{
			NMenuWindow mnu = m_Parent as NMenuWindow;
			// In a root menu, Escape ends the hook loop. In a submenu it closes just that level.
			if (mnu.ParentCommand == null)
			{
				if (mnu is INHookProvider)
					((INHookProvider)mnu).ExitLoop();
				
				return;
			}

			NCommand comm = mnu.ParentCommand;
			comm.CloseMenu();
			SelectCommand(comm);
		}
	}
	#endregion
}

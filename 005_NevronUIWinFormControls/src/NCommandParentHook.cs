/*
 * Runs the modal command loop of an NCommandParent through two hooks. The mouse hook ends the loop
 * on a double-click, or on any other non-move mouse event, unless it is on the parent, in an
 * NMenuWindow or under a PropertyGrid. The message filter sends Return, Escape and other key downs
 * to the keyboard handler of the deepest dropped-down parent. It swallows stray keyboard input and
 * ends the loop on clicks and system input. While m_bDisposing is set, both hooks stop acting on
 * messages.
 */
using System;
using System.Windows.Forms;
using System.Drawing.Drawing2D;

using Nevron.Utility;
using Nevron.Utility.NWin32;
namespace Nevron.UI.WinForm.Controls
{
	#region NCommandParentHook
	internal class NCommandParentHook 
        : NWindowHook
    {
		#region Constructors
			internal NCommandParentHook(NCommandParent parent)
			{
				m_Parent = parent;
			}
		#endregion
		#region Overrides
			protected override int WndProcPreview(int code, IntPtr wparam, ref CWPSTRUCT cwp)
			{
                if (m_Parent.m_bDisposing)
                    return base.WndProcPreview (code, wparam, ref cwp);;

				int m = cwp.msg;
				// Leaving the application ends the loop. The form holding the manager's parent
				// control is then sent message 0x0085 with wParam 1.
				if (m == NConstants.WM_ACTIVATEAPP )
				{
					INHookProvider client = null;
                    client = m_Parent as INHookProvider;
                    client.ExitLoop();

                    // We need to make sure commandbarsmanager is not null - there was one weird case with the Main Menu where
                    // it was null at some point.
                    if (m_Parent.m_Manager !=null && m_Parent.m_Manager.m_ParentControl !=null)
                    {
                        Form f = m_Parent.m_Manager.m_ParentControl.FindForm();
                        if (f != null)
                            NUser32.SendMessage(f.Handle, 0x0085, (IntPtr)1, IntPtr.Zero);
                    }
				}
				return base.WndProcPreview (code, wparam, ref cwp);
			}
			protected override int PreviewMouse(int code, IntPtr wparam, ref MOUSEHOOKSTRUCT hook)
			{
				if(m_Parent.m_bDisposing)
				{
					((INHookProvider)m_Parent).ExitLoop();
					// While disposing, the loop ends and 0 is returned without calling the base
					// hook.
					return 0;
				}
				
				int msg = wparam.ToInt32();
				if( msg == NConstants.WM_MOUSEMOVE || msg == NConstants.WM_NCMOUSEMOVE )
					return base.PreviewMouse (code, wparam, ref hook);

				if(hook.hwnd == m_Parent.Handle)
					return base.PreviewMouse (code, wparam, ref hook);
				
				//WM_LBUTTONDBLCLK, WM_RBUTTONDBLCLK
				if( msg == 0x0203 || msg == 0x0206 )
				{
					((INHookProvider)m_Parent).ExitLoop();
					return base.PreviewMouse (code, wparam, ref hook);
				}
				
				Control control = Control.FromHandle(hook.hwnd);	
				Control watermark = NControlHelper.GetTopLevelParent(control);
				
                // Events in a menu window or inside a PropertyGrid keep the loop running. Every
                // other non-move event ends it, but the base hook still runs.
                if( watermark is NMenuWindow )
					return base.PreviewMouse (code, wparam, ref hook);
				
				bool bHasPropertyGrid = NControlHelper.HasParentOfType(control, typeof(PropertyGrid));
				if( bHasPropertyGrid )
					return base.PreviewMouse (code, wparam, ref hook);

				((INHookProvider)m_Parent).ExitLoop();
				return base.PreviewMouse (code, wparam, ref hook);
			}
			#region PreFilterMessage
			public override bool PreFilterMessage(ref Message m)
			{
			
				if(!base.PreFilterMessage(ref m))
					return false;

				Control	height	   = Control.FromHandle(m.HWnd);
				// Combo boxes handle their own input.
				if(height is NComboBox)
				   return false;
				Keys keys		= (Keys)m.WParam.ToInt32();
				bool bIsKeyDown	= m.Msg == NConstants.WM_KEYDOWN;
				
				// On the parent's own window, only key downs are processed further.
				if(m.HWnd == m_Parent.Handle && !bIsKeyDown)
					return false;
				
				bool bIsVK		= bIsKeyDown && (
					keys == Keys.Return || 
					keys == Keys.Escape );
				Control	watermark	= NControlHelper.GetTopLevelParent(height);
				bool f = m_Parent.Contains(height);
				// The target is inside the parent or inside a menu window. Return and Escape go to
				// the keyboard handler, or are swallowed while customizing. After handling, they
				// are swallowed if the loop has ended and passed on if it still runs. Everything
				// else passes.
				if(f == true || (ContainsMenu(watermark)==true))
				{
					if(bIsVK)
					{
						if(m_Parent.IsCustomizing == true)
							return true;
						KbdLowlevelInput(m);
						if(LoopEntered == false)
							return true;
					}
					return false;
				}
				
				// Key downs aimed anywhere else always go to the keyboard handler and are
				// swallowed.
				if(bIsKeyDown)
				{
					if(m_Parent.IsCustomizing == true)
						return true;
					KbdLowlevelInput(m);
					return true;
				}

				switch(m.Msg)
				{
					case NConstants.WM_MOUSEMOVE:
					case 0x02A3:
						//mouse moved
						return true;
					case NConstants.WM_NCLBUTTONDOWN:
					case NConstants.WM_NCRBUTTONDOWN:
					case NConstants.WM_LBUTTONDOWN:
					case NConstants.WM_RBUTTONDOWN:
					case 0x0207:
						//WM_MBUTTONDOWN
						((INHookProvider)m_Parent).ExitLoop();
						// The loop ends first. GetMouseFiltered then decides whether the click is
						// delivered.
						return GetMouseFiltered(m);
					
					case NConstants.WM_SYSKEYDOWN:
						// When wParam equals VKEY_MENU, the manager's m_bActivateMenu is cleared,
						// if there is a manager, before the loop ends.
						if(m.WParam.ToInt32() == NConstants.VKEY_MENU)
						{
							if(m_Parent.m_Manager != null)
								m_Parent.m_Manager.m_bActivateMenu = false;
						}
						((INHookProvider)m_Parent).ExitLoop();
						return true;
					// Other keyboard messages outside the parent are swallowed.
					case NConstants.WM_KEYUP:
					case NConstants.WM_CHAR:
					case 0x0103:
						//WM_DEADCHAR
					case NConstants.WM_SYSCHAR:
						//catch 
						return true;

					// System commands end the loop but are still delivered.
					case NConstants.WM_SYSCOMMAND:
						((INHookProvider)m_Parent).ExitLoop();
						return false;
					default:
						return false;
				}
			}
			#endregion
			#endregion
		#region Member Functions
			/// <summary>
			/// Walks down the chain of commands in the DroppedDown state. Example: the parent has A
			/// dropped, A has B dropped and B has none; the result is B.m_Commands.m_Parent. With
			/// nothing dropped, m_Parent itself is returned.
			/// </summary>
			internal NCommandParent GetDropDownParent()
			{
				NCommand tmp = m_Parent.m_Commands[CommandState.DroppedDown];
				if(tmp == null)
					return m_Parent;

				while(true)
				{
					NCommand child = tmp.m_Commands[CommandState.DroppedDown];
					
					if(child == null)
						return tmp.m_Commands.m_Parent;
					else
						tmp = child;
				}
			}

			/// <summary>
			/// Key downs are translated by the m_kb handler of whichever parent is currently the
			/// deepest dropped-down one, not always by m_Parent.
			/// </summary>
			internal void KbdLowlevelInput(Message m)
			{
				//translate the keystroke
				NCommandParent targetParent	= GetDropDownParent();
				if(targetParent == null)
					return;
				targetParent.m_kb.OnKeyDown(m);
			}
		#endregion
		#region Data
			/// <summary>
			/// The parent whose loop is run. Its disposing flag, commands, manager and handle are
			/// read by both hooks.
			/// </summary>
			internal NCommandParent m_Parent;
		#endregion
	}
	#endregion
}

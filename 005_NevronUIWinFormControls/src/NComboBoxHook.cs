/*
 * Runs while the combo's drop-down list is in its loop and decides which input reaches other
 * windows. Messages for the combo, its list, the list's parent or, while m_bEnterLoop is set, the
 * list's top-level control pass through unchanged. Other input is swallowed, forwarded to the list
 * or used to end the loop. A change of application activation also ends the loop. FilterMessage
 * and PreFilterMessage share one decision, so the hook path and the filter path agree.
 */
using System;
using System.IO;
using System.Windows.Forms;
using System.Drawing.Drawing2D;

using Nevron.Utility;
using Nevron.Utility.NWin32;
using Nevron.UI.WinForm.Controls;
namespace Nevron.UI.WinForm.Controls
{
	#region NComboBoxHook
	internal class NComboBoxHook
		: NWindowHook
		{
		/// <summary>
		/// The combo whose drop-down this hook guards. Its list, handles and loop flag are read
		/// here, and ExitLoop is called on it.
		/// </summary>
		internal NComboBox m_Combo;

		internal NComboBoxHook(NComboBox combo)
		{
			m_Combo  = combo;
		}
		#region Overrides

		protected override int WndProcPreview(int code, IntPtr wparam, ref CWPSTRUCT cwp)
		{
			int m = cwp.msg;
			// wParam is not checked, so the loop ends whether the application is gaining or losing
			// activation.
			if(m == NConstants.WM_ACTIVATEAPP)
			{
				m_Combo.ExitLoop();
			}
			return base.WndProcPreview (code, wparam, ref cwp);
		}
		protected override bool FilterMessage( ref NUser32.MSG m)
		{
			// Wraps the raw MSG so both entry points reach the same PreFilterMessage logic.
			Message msg = Message.Create(m.hwnd, m.msg, m.wParam, m.lParam);
			return PreFilterMessage(ref msg);
		}
		public override bool PreFilterMessage(ref Message m)
		{
			if(!base.PreFilterMessage (ref m))
				return false;
			if(m.HWnd == m_Combo.Handle)
				return false;

			// height is the WinForms control owning the target window, and control is its
			// top-level parent. control is used only to test whether a click landed in an
			// NMenuWindow.
			Control	height	    = Control.FromHandle(m.HWnd);
			Control	control	    = NControlHelper.GetTopLevelParent(height);

			if(m.HWnd == m_Combo.m_List.Handle)
				return false;
			if(m_Combo.m_List.Parent != null && m.HWnd == m_Combo.m_List.Parent.Handle)
				return false;
			if(m_Combo.m_bEnterLoop && m_Combo.m_List.TopLevelControl != null && m.HWnd == m_Combo.m_List.TopLevelControl.Handle)
				return false;

			switch(m.Msg)
			{
				// Mouse moves over other windows are swallowed, so they get no hover input while
				// the list is open.
				case 0x0200:
				case 0x02a3:
					//mouse moved
					return true;
				case 0xa1:
				case 0xa4:
				case 0x201:
				case 0x204:
					//WM_NCLBUTTONDOWN
					//WM_NCRBUTTONDOWN
					//WM_LBUTTONDOWN
					//WM_RBUTTONDOWN
					m_Combo.ExitLoop();
					// Every click elsewhere ends the loop. The click is swallowed only when it
					// lands in an NMenuWindow; a click anywhere else is still delivered.
					return (control is NMenuWindow);
					
				case 0x0104:
					//WM_SYSKEYDOWN
				case 0x0112:
					//WM_SYSCOMMAND
					m_Combo.ExitLoop();
					return false;
				case 0x020A:
					//WM_MOUSEWHEEL
					NUser32.SendMessage(m_Combo.m_List.Handle, m.Msg, m.WParam, m.LParam);
					return true;
				case 0x0100:
					switch(m.WParam.ToInt32())
					{
						case (int)Keys.Up :
						case (int)Keys.Down :
							// The key goes to the list first so the list moves its selection. The
							// list's index is then copied to the combo; for example, Down with the
							// list at 2 leaves both at 3.
							NUser32.SendMessage(m_Combo.m_List.Handle, m.Msg, m.WParam, m.LParam);
							m_Combo.SelectedIndex = m_Combo.m_List.SelectedIndex;
							return true;
						// Escape ends the loop without copying the list's index again. Enter ends
						// it and commits the index.
						case (int)Keys.Escape :
							m_Combo.ExitLoop();
							return true;
						case (int)Keys.Enter:
							m_Combo.ExitLoop();
							m_Combo.SelectedIndex = m_Combo.m_List.SelectedIndex;
							return true;
						// Any other key down is swallowed, so typing never reaches other windows
						// while the loop runs.
						default:
							return true;
					}	
				default:
					return false;
			}
		}
		#endregion
	}
	#endregion
}

/*
 * Guards the drop-down loop of an NCommandComboBox that may have an edit part. It differs from the
 * plain combo hook in two ways. Before each ExitLoop it sets m_Combo.m_bCloseMenus, which is true
 * except when a click lands in an NMenuWindow. Arrow, Escape and Enter keys are handed to the
 * combo's OnVK handlers rather than handled here. Messages for the combo, its list, the list's
 * parent and the edit pass through.
 */
using System;
using System.Windows.Forms;
using System.Drawing.Drawing2D;

using Nevron.Utility;
using Nevron.Utility.NWin32;
using Nevron.UI.WinForm.Controls;

namespace Nevron.UI.WinForm.Controls
{
	#region NCommandComboBoxHook
	internal class NCommandComboBoxHook 
        : NWindowHook
		{
			internal NCommandComboBox m_Combo;

			internal NCommandComboBoxHook(NCommandComboBox parent)
			{
				m_Combo = parent;
			}
			#region Overrides

			protected override int WndProcPreview(int code, IntPtr wparam, ref CWPSTRUCT cwp)
			{
				int m = cwp.msg;
				if(m == NConstants.WM_ACTIVATEAPP)
				{
					// Activation changes always set the flag before ending the loop.
					m_Combo.m_bCloseMenus = true;
					m_Combo.ExitLoop();
				}
				return base.WndProcPreview (code, wparam, ref cwp);
			}
			public override bool PreFilterMessage(ref Message m)
			{
				if(!base.PreFilterMessage(ref m))
					return false;
				// Message 0xC09B is filtered for every window, ahead of the handle checks.
				if(m.Msg == 0xC09B)
					return true;

				if(m.HWnd == m_Combo.Handle)
					return false;

				Control	height	    = Control.FromHandle(m.HWnd);
				Control	watermark   = NControlHelper.GetTopLevelParent(height);
				if(m.HWnd == m_Combo.m_List.Handle)
					return false;
				if(m_Combo.m_List.Parent != null && m.HWnd == m_Combo.m_List.Parent.Handle)
					return false;
				// Messages to the edit pass through, so typed keys reach it instead of the
				// WM_KEYDOWN branch below.
				if(m_Combo.m_Edit != null && m.HWnd == m_Combo.m_Edit.Handle)
					return false;

				switch(m.Msg)
				{
					case NConstants.WM_MOUSEMOVE:
					case 0x02A3:
						//mouse moved
						return true;
					// Activation and mouse-activation messages for other windows are swallowed.
					case 0x0006:
						//WM_ACTIVATE
					case 0x0021:
						//WM_MOUSEACTIVATE
						return true;
					case NConstants.WM_NCLBUTTONDOWN:
					case NConstants.WM_NCRBUTTONDOWN:
					case NConstants.WM_LBUTTONDOWN:
					case NConstants.WM_RBUTTONDOWN:
						
						// In an NMenuWindow: the flag is false and the click is swallowed.
						// Elsewhere: the flag is true and the click is delivered.
						m_Combo.m_bCloseMenus = !(watermark is NMenuWindow);
						m_Combo.ExitLoop();
						return (watermark is NMenuWindow);
						
					case NConstants.WM_SYSKEYDOWN:
					case NConstants.WM_SYSCOMMAND:
						m_Combo.m_bCloseMenus = true;
						m_Combo.ExitLoop();
						return false;
					case NConstants.WM_MOUSEWHEEL:
						NUser32.SendMessage(m_Combo.m_List.Handle, m.Msg, m.WParam, m.LParam);
						return true;
					case NConstants.WM_KEYDOWN:
						switch(m.WParam.ToInt32())
						{
							case 0x26:
								//Up Arrow
							case 0x28:
								//Down Arrow
								m_Combo.OnVKArrow( m );
								return true;
							case (int)Keys.Escape :
								m_Combo.OnVKEscape();
								return true;

							case (int)Keys.Enter:
								m_Combo.OnVKReturn();
								return true;

							default:
								// Other key downs are swallowed, as in the plain combo hook.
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

/*
 * Keeps the open menus of an NCommandBarsManager in step with input. Menus close on a change of
 * application activation, on non-client clicks, and on system keys and system commands; those
 * messages are still delivered. Messages to toolbars and docks pass untouched. Any other message
 * to a control inside the manager's parent control, or inside that control's form, is filtered
 * out.
 */
using System;
using System.Windows.Forms;
using System.Drawing.Drawing2D;
using System.ComponentModel.Design;

using Nevron.Utility;
using Nevron.Utility.NWin32;
using Nevron.UI.WinForm.Controls;
namespace Nevron.UI.WinForm.Controls
{
	#region NCommandBarsHook
	internal class NCommandBarsHook 
        : NWindowHook
		{
			internal NCommandBarsManager m_Manager;

			public NCommandBarsHook(NCommandBarsManager manager)
			{
				m_Manager = manager;
			}
			#region Overrides
			protected override int WndProcPreview(int code, IntPtr wparam, ref CWPSTRUCT cwp)
			{
				int m = cwp.msg;
				if(m == NConstants.WM_ACTIVATEAPP)
				{
					m_Manager.CloseMenus(false);
				}
				return base.WndProcPreview (code, wparam, ref cwp);
			}
			public override bool PreFilterMessage(ref Message m)
			{
				if(!base.PreFilterMessage(ref m))
					return false;

				Control control = Control.FromHandle(m.HWnd);

				// Windows without a WinForms control are never filtered.
				if(control == null)
					return false;
				// Toolbar and dock input passes, so toolbars stay usable while menus are open.
				if(IsToolbarControl(control))
					return false;

				switch(m.Msg)
				{
					case NConstants.WM_NCLBUTTONDOWN:
					case NConstants.WM_NCRBUTTONDOWN:
						m_Manager.CloseMenus(false);
						return false;

					case NConstants.WM_SYSKEYDOWN:
					case NConstants.WM_SYSCOMMAND:
						m_Manager.CloseMenus(false);
						return false;
				}

				// A message reaching here is swallowed only if its target lies in the parent
				// control or its form. Otherwise it passes, including when no form is found.
				if(m_Manager.m_ParentControl.Contains(control))
					return true;
				Form form = m_Manager.m_ParentControl.FindForm();
				if(form == null)
					return false;
				if(form.Contains(control))
					return true;
				return false;
			}
			#endregion
			#region Hook Utility Methods
			/// <summary>
			/// Returns true when c lies inside any dock, is a toolbar, or lies inside one. Equality
			/// is tested separately because Control.Contains checks descendants only.
			/// </summary>
			internal bool IsToolbarControl(Control c)
			{
				foreach(NToolbarDock dock in m_Manager.m_arrDocks)
				{
					if(dock.Contains(c))
						return true;
				}

				foreach(NToolbar bar in m_Manager.m_arrToolbars)
				{
					if(bar == c)
						return true;
					if(bar.Contains(c))
						return true;
				}

				return false;
			}
			#endregion
	}
	#endregion
}

using System;
using System.Windows.Forms;
using System.ComponentModel;
using System.Collections;
using System.Runtime.InteropServices;

using Nevron.Utility;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// Allows message filtering while the application is executing a modal loop.
	/// </summary>
	/// <remarks>
	/// The NModalFilter class allows you to interact with the application even when a modal state occurs.
	/// </remarks>
	[EditorBrowsable(EditorBrowsableState.Never)]
	public class NModalFilter : IMessageFilter, IDisposable
	{
		#region IMessageFilter Members

		/// <summary>
		/// Filters the messages while the modal loop is running. Returns false for the messages that are let through.
		/// </summary>
		public virtual bool PreFilterMessage(ref Message m)
		{
			// Only focus, paint, hit-test, timer and hover/leave messages pass through (return
			// false). Everything else, including mouse and keyboard input, returns true. With
			// AddFilter the Application loop drops those messages, and this class's own loop skips
			// dispatching them.
			switch (m.Msg)
			{
				case 0x0007: // WM_SETFOCUS
				case 0x0008: // WM_KILLFOCUS
				case 0x000F: // WM_PAINT
				case 0x0084: // WM_NCHITTEST
				case 0x0113: // WM_TIMER
				case 0x02A0: // WM_NCMOUSEHOVER
				case 0x02A1: // WM_MOUSEHOVER
				case 0x02A2: // WM_NCMOUSELEAVE
				case 0x02A3: // WM_MOUSELEAVE
				{
					return false;
				}
				default:
					return true;
			}
		}

		#endregion

		#region Hook handlers

		/// <summary>
		/// Handles calls to the WH_GETMESSAGE style hook
		/// </summary>
		[NonSerialized]
		internal MessageHookProc m_MessagePreviewHandler;

		/// <summary>
		/// Handles calls to the WH_MOUSE style hook
		/// </summary>
		[NonSerialized]
		internal MouseHookProc m_MousePreviewHandler;

		/// <summary>
		/// Handles calls to the WH_MOUSE_LL style hook
		/// </summary>
		[NonSerialized]
		internal LowLevelMouseHookProc m_LowMousePreviewHandler;

		/// <summary>
		/// Handles calls to the WH_CALLWNDPROC style hook
		/// </summary>
		[NonSerialized]
		internal CallWndProcHookProc m_WndProcHandler;

		/// <summary>
		/// Handles calls to the WH_SHELL style hook
		/// </summary>
		[NonSerialized]
		internal ShellHookProc m_ShellHandler;

		/// <summary>
		/// Handles calls to the WH_KEYBOARD style hook
		/// </summary>
		[NonSerialized]
		internal KeyboardHookProc m_KeyboardHandler;

		/// <summary>
		/// Provides windows hooking for the current active form, which is being examined to support our hooks
		/// </summary>
		[NonSerialized]
		internal WindowProcedure m_ActiveFormWindowProc;

		[NonSerialized]
		internal IntPtr m_MsgFilterHook;
		[NonSerialized]
		internal IntPtr m_LowMsgHook;
		[NonSerialized]
		internal IntPtr m_MsgPreviewHook;
		[NonSerialized]
		internal IntPtr m_WndProcHook;
		[NonSerialized]
		internal IntPtr m_ShellHook;
		[NonSerialized]
		internal IntPtr m_KbrdHook;
		[NonSerialized]
		internal HookFlags m_CurrentHooks;
		[NonSerialized]
		internal bool m_bHooked;
		[NonSerialized]
		internal bool m_bInLoop;
		[NonSerialized]
		internal bool m_bQuitLoop;

		[NonSerialized]
		internal ArrayList m_MouseFilteredHwnds;
		[NonSerialized]
		internal ArrayList m_OpenMenus;

		#endregion

		#region Fields

		internal IntPtr m_ActiveFormWindowProcOld;
		internal Control m_ActiveForm;
		internal bool m_bActiveFormHooked;
		internal bool m_bDisposed;

		private static int RunningModalLoops;

		#endregion

		#region Construction

		/// <summary>
		/// Allows message filtering while the execution of the current modal state
		/// </summary>
		public NModalFilter()
		{
			m_bHooked = false;

			// The delegates are created once and held in fields for the object's lifetime, because
			// native hooks keep calling them after SetWindowsHookEx returns.
			m_MessagePreviewHandler   = new MessageHookProc(PreviewMessage);
			m_MousePreviewHandler     = new MouseHookProc(PreviewMouse);
			m_LowMousePreviewHandler  = new LowLevelMouseHookProc(PreviewLowMouse);
			m_WndProcHandler		  = new CallWndProcHookProc(WndProcPreview);
			m_ShellHandler			  = new ShellHookProc(ShellPreview);
			m_KeyboardHandler		  = new KeyboardHookProc(KeyboardPreview);
			m_ActiveFormWindowProc    = new WindowProcedure(FormWindowProc);

			m_CurrentHooks			  = HookFlags.None;

			m_MouseFilteredHwnds	  = new ArrayList();
			m_OpenMenus				  = new ArrayList();
		}

		#endregion

		// Static
		/// <summary>
		/// Gets the number of modal loops that are currently running
		/// </summary>
		public static int RunningLoops
		{
			get
			{
				return RunningModalLoops;
			}
		}

		/// <summary>
		/// Gets whether this filter has entered its modal loop
		/// </summary>
		protected bool LoopEntered
		{
			get
			{
				return m_bInLoop;
			}
		}

		~NModalFilter()
		{
			// Do not re-create Dispose clean-up code here.
			// Calling Dispose(false) is optimal in terms of
			// readability and maintainability.
			Dispose(false);
		}
		public void Dispose()
		{
			Dispose(true);
			GC.SuppressFinalize(this);
		}
		protected void Dispose(bool disposing)
		{
			// Check to see if Dispose has already been called.
			if (!m_bDisposed)
			{
				// The flag is set before cleanup, so repeated calls do nothing. The finalizer
				// path, where disposing is false, performs no cleanup at all.
				m_bDisposed = true;
				if (disposing)
				{
					// Dispose managed resources.
					PerformDispose();
				}
			}
		}

		/// <summary>
		/// The order matters. The filter, hooks and window procedure are all removed before the
		/// delegates they call are released below.
		/// </summary>
		protected virtual void PerformDispose()
		{
			RemoveFilter();
			UnhookAll();
			ResetActiveForm();

			m_ActiveForm                = null;
			m_KbrdHook					= IntPtr.Zero;
			m_ShellHook					= IntPtr.Zero;
			m_WndProcHook				= IntPtr.Zero; 
			m_MsgPreviewHook			= IntPtr.Zero;
			m_LowMsgHook				= IntPtr.Zero;
			m_MsgFilterHook				= IntPtr.Zero;
			m_ActiveFormWindowProcOld   = IntPtr.Zero;

			m_MessagePreviewHandler  = null;
			m_MousePreviewHandler    = null;
			m_LowMousePreviewHandler = null;
			m_WndProcHandler	     = null;
			m_ShellHandler			 = null;
			m_KeyboardHandler		 = null;
			m_ActiveFormWindowProc   = null;

			m_CurrentHooks			 = HookFlags.None;

			m_MouseFilteredHwnds.Clear();
		}
		
		#region Hook handlers

		/// <summary>
		/// Handles message preview for the WH_GETMESSAGE hook object
		/// </summary>
		protected virtual int PreviewMessage(int code, IntPtr wparam, ref Message m)
		{
			// A zero handle means the hook was removed or never installed, so there is nothing to
			// chain to. Exceptions are swallowed so they never unwind into the native hook chain.
			if (m_MsgPreviewHook == IntPtr.Zero)
				return 0;

			try
			{
				return NUser32.CallNextHookEx(m_MsgPreviewHook, code, wparam, ref m);
			}
			catch
			{
				return 0;
			}
		}
		/// <summary>
		/// Handles mouse preview for the WH_MOUSE hook object
		/// </summary>
		protected virtual int PreviewMouse(int code, IntPtr wparam, ref NWin32.MOUSEHOOKSTRUCT hook)
		{
			if (m_MsgFilterHook == IntPtr.Zero)
				return 0;

			try
			{
				return NUser32.CallNextHookEx(m_MsgFilterHook, code, wparam, ref hook);
			}
			catch
			{
				return 0;
			}
		}
		/// <summary>
		/// Handles mouse preview for the WH_MOUSE_LL hook object
		/// </summary>
		protected virtual int PreviewLowMouse(int code, IntPtr wparam, ref NWin32.MSLLHOOKSTRUCT hook)
		{
			if (m_LowMsgHook == IntPtr.Zero)
				return 0;

			try
			{
				return NUser32.CallNextHookEx(m_LowMsgHook, code, wparam, ref hook);
			}
			catch
			{
				return 0;
			}
		}
		/// <summary>
		/// Handles message preview for the WH_CALLWNDPROC hook object
		/// </summary>
		protected virtual int WndProcPreview(int code, IntPtr wparam, ref NWin32.CWPSTRUCT cwp)
		{
			if (m_WndProcHook == IntPtr.Zero)
				return 0;

			try
			{
				return NUser32.CallNextHookEx(m_WndProcHook, code, wparam, ref cwp);
			}
			catch
			{
				return 0;
			}
		}
		/// <summary>
		/// Handles shell preview for the WH_SHELL hook object
		/// </summary>
		protected virtual int ShellPreview(int code, IntPtr wparam, IntPtr lparam)
		{
			
			if (m_ShellHook == IntPtr.Zero)
				return 0;

			try
			{
				return NUser32.CallNextHookEx(m_ShellHook, code, wparam, lparam);
			}
			catch
			{
				return 0;
			}
		}
		/// <summary>
		/// Handles keyboard preview for the WH_KEYBOARD hook object
		/// </summary>
		protected virtual int KeyboardPreview(int code, IntPtr wparam, IntPtr lparam)
		{
			if (m_KbrdHook == IntPtr.Zero)
				return 0;

			try
			{
				return NUser32.CallNextHookEx(m_KbrdHook, code, wparam, lparam);
			}
			catch
			{
				return 0;
			}
		}
		/// <summary>
		/// The propriety window procedure which controls the current active window messages
		/// </summary>
		protected virtual int FormWindowProc(IntPtr hwnd, int msg, IntPtr wparam, IntPtr lparam)
		{
			// Keep the caption drawn as active
			if (msg == NConstants.WM_NCACTIVATE)
			{
				// WM_NCACTIVATE with wParam 1 draws the caption as active. Forcing it keeps the
				// form looking active while focus moves to popup windows.
				wparam = new IntPtr(1);
			}

			if (msg == NConstants.WM_DESTROY)
			{
				// The saved procedure is put back so it handles this and every later message.
				NUser32.SetWindowLong(hwnd, -4, m_ActiveFormWindowProcOld); // GWL_WNDPROC
				m_ActiveForm = null;
				m_bActiveFormHooked = false;
			}

			// Every message goes to the procedure saved in ProvideForActiveForm.
			return NUser32.CallWindowProc(m_ActiveFormWindowProcOld, hwnd, msg, wparam, lparam);
		}

		#endregion

		#region Hooking

		/// <summary>
		/// Creates a message hook to intercept messages, that are unknown to the application
		/// </summary>
		public void PreviewMessageHook()
		{
			// The flag guard stops a second install from overwriting, and so losing, the handle of
			// the first hook.
			if ((m_CurrentHooks & HookFlags.Message) != HookFlags.None)
				return;

			// The hook is scoped to the thread given by NUIManager.ThreadID, so no module handle
			// is passed. The flag below is set whatever SetWindowsHookEx returns; a zero handle
			// makes PreviewMessage skip chaining.
			m_MsgPreviewHook = NUser32.SetWindowsHookEx
				(
					3, // WH_GETMESSAGE
					m_MessagePreviewHandler, 
					IntPtr.Zero,
					NUIManager.ThreadID
				);

			m_CurrentHooks |= HookFlags.Message;
		}
		
		/// <summary>
		/// Creates a mouse hook to intercept messages, that are unknown to the application
		/// </summary>
		public void MouseHook()
		{
			if ((m_CurrentHooks & HookFlags.Mouse) != HookFlags.None)
				return;

			m_MsgFilterHook = NUser32.SetWindowsHookEx
				(
					7, // WH_MOUSE
					m_MousePreviewHandler, 
					IntPtr.Zero,
					NUIManager.ThreadID
				);

			m_CurrentHooks |= HookFlags.Mouse;
		}
		/// <summary>
		/// Creates a low level mouse hook to intercept messages, that are unknown to the application
		/// </summary>
		public void LowMouseHook()
		{
			if ((m_CurrentHooks & HookFlags.LowMouse) != HookFlags.None)
				return;

			// A low-level mouse hook is not bound to one thread (thread id 0), so it needs a
			// module instance handle.
			IntPtr hInst = Marshal.GetHINSTANCE(this.GetType().Module);

			m_LowMsgHook = NUser32.SetWindowsHookEx
				(
					14, // WH_MOUSE_LL
					m_LowMousePreviewHandler, 
					hInst,
					0
				);

			m_CurrentHooks |= HookFlags.LowMouse;
		}
		/// <summary>
		/// Creates a WndProc hook to intercept messages, that are unknown to the application
		/// </summary>
		public void WndProcHook()
		{
			if ((m_CurrentHooks & HookFlags.WndProc) != HookFlags.None)
				return;

			m_WndProcHook = NUser32.SetWindowsHookEx
				(
					4, // WH_CALLWNDPROC
					m_WndProcHandler,
					IntPtr.Zero,
					NUIManager.ThreadID
				);

			m_CurrentHooks |= HookFlags.WndProc;
		}
		/// <summary>
		/// Creates a shell hook to intercept messages, that are unknown to the application
		/// </summary>
		public void ShellHook()
		{
			if ((m_CurrentHooks & HookFlags.Shell) != HookFlags.None)
				return;

			m_ShellHook = NUser32.SetWindowsHookEx
				(
					10, // WH_SHELL
					m_ShellHandler,
					IntPtr.Zero,
					NUIManager.ThreadID
				);

			m_CurrentHooks |= HookFlags.Shell;
		}
		/// <summary>
		/// Creates a keyboard hook to intercept messages, that are unknown to the application
		/// </summary>
		public void KeyboardHook()
		{
			if ((m_CurrentHooks & HookFlags.Keyboard) != HookFlags.None)
				return;

			m_KbrdHook = NUser32.SetWindowsHookEx
				(
					2, // WH_KEYBOARD
					m_KeyboardHandler,
					IntPtr.Zero,
					NUIManager.ThreadID
				);

			m_CurrentHooks |= HookFlags.Keyboard;
		}

		/// <summary>
		/// Removes the message preview hook
		/// </summary>
		public void PreviewMessageUnhook()
		{
			if ((m_CurrentHooks & HookFlags.Message) == HookFlags.None)
				return;

			// The handle is cleared after unhooking so a late call into the handler stops
			// chaining.
			NUser32.UnhookWindowsHookEx(m_MsgPreviewHook);

			m_MsgPreviewHook = IntPtr.Zero;
			m_CurrentHooks &= ~HookFlags.Message;
		}
		/// <summary>
		/// Removes the mouse message preview hook
		/// </summary>
		public void MouseUnhook()
		{
			if ((m_CurrentHooks & HookFlags.Mouse) == HookFlags.None)
				return;

			NUser32.UnhookWindowsHookEx(m_MsgFilterHook);

			m_MsgFilterHook = IntPtr.Zero;
			m_CurrentHooks &= ~HookFlags.Mouse;
		}
		/// <summary>
		/// Removes the low mouse message preview hook
		/// </summary>
		public void LowMouseUnhook()
		{
			if ((m_CurrentHooks & HookFlags.LowMouse) == HookFlags.None)
				return;

			NUser32.UnhookWindowsHookEx(m_LowMsgHook);

			m_LowMsgHook = IntPtr.Zero;
			m_CurrentHooks &= ~HookFlags.LowMouse;
		}
		/// <summary>
		/// Removes the WndProc message preview hook
		/// </summary>
		public void WndProcUnhook()
		{
			if ((m_CurrentHooks & HookFlags.WndProc) == HookFlags.None)
				return;

			NUser32.UnhookWindowsHookEx(m_WndProcHook);

			m_WndProcHook = IntPtr.Zero;
			m_CurrentHooks &= ~HookFlags.WndProc;
		}
		/// <summary>
		/// Removes the shell message preview hook
		/// </summary>
		public void ShellUnhook()
		{
			if ((m_CurrentHooks & HookFlags.Shell) == HookFlags.None)
				return;

			NUser32.UnhookWindowsHookEx(m_ShellHook);

			m_ShellHook = IntPtr.Zero;
			m_CurrentHooks &= ~HookFlags.Shell;
		}
		/// <summary>
		/// Removes the keyboard message preview hook
		/// </summary>
		public void KeyboardUnhook()
		{
			if ((m_CurrentHooks & HookFlags.Keyboard) == HookFlags.None)
				return;

			NUser32.UnhookWindowsHookEx(m_KbrdHook);

			m_KbrdHook = IntPtr.Zero;
			m_CurrentHooks &= ~HookFlags.Keyboard;
		}

		/// <summary>
		/// Unhooks any preview hooks that are currently being exercised.
		/// </summary>
		public void UnhookAll()
		{
			if ((m_CurrentHooks & HookFlags.Message) != HookFlags.None)
				PreviewMessageUnhook();
			if ((m_CurrentHooks & HookFlags.Mouse) != HookFlags.None)
				MouseUnhook();
			if ((m_CurrentHooks & HookFlags.WndProc) != HookFlags.None)
				WndProcUnhook();
			if ((m_CurrentHooks & HookFlags.Message) != HookFlags.None)
				PreviewMessageUnhook();
			if ((m_CurrentHooks & HookFlags.LowMouse) != HookFlags.None)
				LowMouseUnhook();
			if ((m_CurrentHooks & HookFlags.Shell) != HookFlags.None)
				ShellUnhook();
			if ((m_CurrentHooks & HookFlags.Keyboard) != HookFlags.None)
				KeyboardUnhook();

			m_CurrentHooks = HookFlags.None;
		}

		#endregion
		
		#region Run

		/// <summary>
		/// Starts the message loop to accept messages
		/// </summary>
		public void BeginMessageLoop()
		{
			// Let this modal loop to provide the windows hooking for the current active form
			ProvideForActiveForm();

			m_bInLoop   = true;
			m_bQuitLoop = false;
			// This counter is static, so it counts loops across all instances; nested loops each
			// add one. EndMessageLoop decrements it.
			RunningModalLoops++;

			NUser32.MSG msg = new NUser32.MSG();
			Message m;
			
			// Pending messages are processed once before the loop takes over.
			Application.DoEvents();

			// Enter the message loop of this object and loop until done
			try
			{
				while (!m_bQuitLoop)
				{
					// If no message is available in the queue, wait for one
					if (!NUser32.PeekMessage(ref msg, IntPtr.Zero, 0, 0, 0))
					{
						// With nothing queued, this waits instead of spinning, so the blocking
						// GetMessage below is reached with the thread idle.
						NUser32.MsgWaitForMultipleObjects(1, 0, true, 100, 255); 
					}

					// If a message is available process it, if WM_QUIT is posted end the loop
					if (!NUser32.GetMessage(ref msg, IntPtr.Zero, 0, 0)) 
					{
						// End the loop
						if (msg.msg == 0x0012) // WM_QUIT
						{
                            // GetMessage has consumed WM_QUIT, so it is posted again with the same
                            // exit code to let the enclosing message loop end as well. Hooks and
                            // the form's window procedure are restored first because this path
                            // returns without going through EndMessageLoop.
                            UnhookAll();
                            ResetActiveForm();
							NUser32.PostQuitMessage(msg.wParam.ToInt32());
							m_bQuitLoop = true;
							return;
						}
						else
						{
							// GetMessage returned false for something other than WM_QUIT; the
							// message is skipped.
							continue;
						}
					}

					// If the filter did not handle the message just process it the normal way
					m = Message.Create(msg.hwnd, msg.msg, msg.wParam, msg.lParam);
					// A true result means the message is swallowed; only messages the filter lets
					// through are translated and dispatched.
					bool b = PreFilterMessage(ref m);
					if (!b)
					{
						NUser32.TranslateMessage(ref msg);
						NUser32.DispatchMessage(ref msg);
					}
				}
			}
			catch(Exception)
			{
				// As on WM_QUIT, hooks and the form's window procedure are restored here; the
				// caller's EndMessageLoop still lowers the loop count.
				m_bQuitLoop = true;
				UnhookAll();
				ResetActiveForm();
			}
		}
		/// <summary>
		/// Ends the modal state of the application
		/// </summary>
		public void EndMessageLoop()
		{
			// Pending paints are flushed while the subclassed procedure is still installed.
			Control parent = m_ActiveForm;
			if (parent != null)
				parent.Update();
			parent = null;

			// The loop sees this flag at its next iteration, after the message it is processing.
			m_bQuitLoop = true;
			UnhookAll();
			ResetActiveForm();

			// Make sure any messages in the queue are processed
			Application.DoEvents();

			// Menus are cleared here, so tracking never outlives the modal state.
			m_OpenMenus.Clear();
			RunningModalLoops--;
			m_bInLoop = false;
		}

		/// <summary>
		/// Called to filter each message in the loop
		/// </summary>
		protected virtual bool FilterMessage(ref NUser32.MSG m)
		{
			// This applies the same rule as PreFilterMessage to a raw MSG.
			Message msg = Message.Create(m.hwnd, m.msg, m.wParam, m.lParam);
			return PreFilterMessage(ref msg);
		}

		/// <summary>
		/// Installs a function to filter windows messages.
		/// </summary>
		public void AddFilter()
		{
			if (m_bHooked)
				return;

			m_bHooked = true;
			// Registering makes PreFilterMessage apply to the Application message loop as well.
			// m_bHooked prevents registering twice.
			Application.AddMessageFilter(this);
		}
		/// <summary>
		/// Removes a message filter function.
		/// </summary>
		public void RemoveFilter()
		{
			if (!m_bHooked)
				return;

			m_bHooked = false;
			Application.RemoveMessageFilter(this);
		}

		/// <summary>
		/// Checks whether the message is addressed to one of the currently mouse filtered windows
		/// </summary>
		protected internal virtual bool GetMouseFiltered(Message m)
		{
			if (m_MouseFilteredHwnds.Count == 0)
				return false;

			foreach (IntPtr c in m_MouseFilteredHwnds)
			{
				if (m.HWnd == c)
					return true;
			}
			return false;
		}

		#endregion

		internal void ProvideForActiveForm()
		{
			// This guard prevents subclassing twice. A second call would save this class's own
			// procedure as the "old" one, and FormWindowProc would then call itself.
			if (m_bActiveFormHooked)
				return;

			Form form = Form.ActiveForm;
			Control control = null;
			// When no WinForms form is active, the native active window is used, but only if a
			// managed control owns that handle.
			if (form == null)
			{
				IntPtr hwnd = NUser32.GetActiveWindow();
				control = Control.FromHandle(hwnd);
			}
			else
				control = form;

			if (control == null)
				return;

			try
			{
				m_ActiveForm = control;
				// GWL_WNDPROC subclasses the window. The previous procedure is kept so
				// ResetActiveForm can put it back. The delegate stays referenced in a field so it
				// is not collected while native code still calls it.
				m_ActiveFormWindowProcOld = NUser32.SetWindowLong(control.Handle, -4, m_ActiveFormWindowProc); // GWL_WNDPROC
				m_bActiveFormHooked = true;
			}
			catch{}
		}

		internal void ResetActiveForm()
		{
			if (!m_bActiveFormHooked)
				return;

			if (m_ActiveForm == null)
				return;

			try
			{
				// The saved procedure is written back before the form is repainted and released.
				// If this throws, the form stays marked as hooked.
				NUser32.SetWindowLong(m_ActiveForm.Handle, -4, m_ActiveFormWindowProcOld); // GWL_WNDPROC
				m_ActiveForm.Update();
				m_ActiveForm = null;

				m_bActiveFormHooked = false;
			}
			catch{}
		}

		internal void AddOpenMenu(Control menu)
		{
			// A menu is recorded at most once, so a single RemoveOpenMenu always drops it.
			if (!m_OpenMenus.Contains(menu))
				m_OpenMenus.Add(menu);
		}
		internal void RemoveOpenMenu(Control menu)
		{
			if (m_OpenMenus.Contains(menu))
				m_OpenMenus.Remove(menu);
		}

		internal bool ContainsMenu(Control c)
		{
			return m_OpenMenus.Contains(c);
		}
	}
}

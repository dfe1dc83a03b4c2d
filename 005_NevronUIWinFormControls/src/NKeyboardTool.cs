using System;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Windows.Forms;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// Represents a class that manages keyboard operations for a command parent.
	/// </summary>
	internal class NKeyboardTool:IDisposable
	{
		#region Constructors

		/// <summary>
		/// NKeyboardTool's constructor type 0.
		/// </summary>
		/// <param name="parent"></param>
		internal NKeyboardTool(NCommandParent parent)
		{
			m_Parent = parent;

			m_Events = new EventHandlerList();
		}
		#endregion

		#region IDisposable Members
		~NKeyboardTool()
		{
			Dispose(false);
		}
		public void Dispose()
		{
			Dispose(true);
			System.GC.SuppressFinalize(this);
		}
		protected void Dispose(bool disposing)
		{
			// Dispose runs once; a second call or the finalizer after Dispose does nothing.
			if(m_bDisposed)
				return;

			m_bDisposed = true;

			// Managed objects such as the handler list are touched only from Dispose, not from the
			// finalizer.
			if(disposing)
			{
				if(m_Events != null)
				{
					m_Events.Dispose();
				}
				PerformDispose();
			}
		}

		protected virtual void PerformDispose()
		{
		}
		#endregion

		#region Internal Events
		internal event KeyEventHandler KeyDown
		{
			add
			{
				m_Events.AddHandler(EventKeyDown, value);
			}
			remove
			{
				m_Events.RemoveHandler(EventKeyDown, value);
			}
		}
		#endregion

		#region Internal Methods

		internal void OnKeyDown(Message m)
		{
			// The message is kept in a static field, so it is shared by all instances and holds
			// only the latest key.
			LastMessage = m;

			KeyEventHandler kh = (KeyEventHandler)(m_Events[EventKeyDown]);
			if(kh != null)
			{
				// Handlers get the key code combined with the current modifier keys; setting
				// Handled skips the built-in navigation.
				KeyEventArgs ke = new KeyEventArgs((Keys)((int)m.WParam) | Control.ModifierKeys);
				kh(this, ke);
				if (ke.Handled)
					return;
			}

			switch(m.WParam.ToInt32())
			{
				case (int)Keys.Down:
					ProcessDown();
					return;
				case (int)Keys.Up:
					ProcessUp();
					return;
				case (int)Keys.Left:
					ProcessLeft();
					return;
				case (int)Keys.Right:
					ProcessRight();
					return;
				case ((int)Keys.Enter):
					ProcessEnter();
					return;
				case (int)Keys.Escape:
					ProcessEscape();
					return;
				default:
					// Any other key code is cast to a char and tried as a mnemonic, so letters
					// match by their virtual-key value.
					char ch = (char)m.WParam.ToInt32();
					ProcessMnemonic(ch);
					return;
			}
		}
		/// <summary>
		/// Selectes the specified command.
		/// </summary>
		/// <param name="comm"></param>
		internal void SelectCommand(NCommand comm)
		{
			// Commands whose flag is off, or that have no parent, cannot be selected.
			if(!comm.m_Properties.m_bSelectable)
				return;

			if(comm.m_Parent == null)
				return;
			
			// Only one command stays hovered: the previously hovered one is cleared first.
			NCommand Select = comm.m_Parent.m_Commands[CommandState.Hovered];

			if(Select != null)
				comm.m_Parent.ClearHovered(Select);

			// Check special commands
			comm.m_VisualState.m_State = CommandState.Hovered;

			if(comm is NControlHostCommand)
				((NControlHostCommand)comm).OnSelect();

			comm.m_Parent.Invalidate(comm.m_VisualState.m_Bounds, true);
		}
		/// <summary>
		/// Processes the enter key.
		/// </summary>
		internal virtual void ProcessEnter(){}
		/// <summary>
		/// Processes the down key.
		/// </summary>
		internal virtual void ProcessDown(){}
		/// <summary>
		/// Processes the up key.
		/// </summary>
		internal virtual void ProcessUp(){}
		/// <summary>
		/// Processes the left key.
		/// </summary>
		internal virtual void ProcessLeft(){}
		/// <summary>
		/// Processes the right key.
		/// </summary>
		internal virtual void ProcessRight(){}
		/// <summary>
		/// Processes the escape key.
		/// </summary>
		internal virtual void ProcessEscape(){}
		/// <summary>
		/// Processes a mnemonic character.
		/// </summary>
		/// <param name="ch"></param>
		internal virtual void ProcessMnemonic(char ch)
		{
			NCommand Command = null;
			int count = m_Parent.m_Commands.Count;

			bool bFound = false;
			int i;
			// The first command with a matching mnemonic wins; later duplicates are never reached.
			for(i = 0; i < count; i++)
			{
				Command = m_Parent.m_Commands[i];
				if(Control.IsMnemonic(ch, Command.m_Properties.m_sText))
				{
					bFound = true;
					break;
				}
			}

			if(!bFound)
				// None of the commands have a matching mnemonic.
				return;
				
			// Set the dropped state of dropable commands
			if(Command.m_Commands.Count > 0)
			{
				Command.m_Parent.SetCommandState(Command, CommandState.DroppedDown);
				return;
			}
			
			// Exit the menu loop and perform the command
			NCommandParent TopParent = Command.TopLevelParent;

			// Get the hook provider
			if(TopParent is INHookProvider)
			{
				// The menu loop is left before PerformClick so the click runs after the menu has
				// closed.
				INHookProvider mp = (INHookProvider)TopParent;
				mp.ExitLoop();
			}

			Command.PerformClick();
		}
		#endregion

		#region Internal Fields
		internal bool m_bDisposed;
		[NonSerialized]
		internal NCommandParent m_Parent;
		static internal Message LastMessage;
		private static object EventKeyDown;
		#endregion

		static NKeyboardTool()
		{
			EventKeyDown = new object();
		}

		#region Properties
		[NonSerialized]
		internal System.ComponentModel.EventHandlerList m_Events;
		#endregion
	}
}

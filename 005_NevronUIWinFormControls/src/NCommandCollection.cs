using System;
using System.Collections;
using System.Drawing;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// Represents the commands of a command parent or the child commands of a command.
	/// </summary>
	[Serializable]
	public class NCommandCollection : NNotifyingCollection
	{
		#region Constructors
		/// <summary>
		/// Constructs the child collection of a command.
		/// </summary>
		public NCommandCollection(NCommand owner) : base(typeof(NCommand))
		{
			m_OwnerCommand = owner;
		}
		/// <summary>
		/// Constructs the command collection of a command parent.
		/// </summary>
		public NCommandCollection(NCommandParent parent) : base(typeof(NCommand))
		{
			m_Parent = parent;
		}
		#endregion

		#region Public methods
		public int Add(NCommand command)
		{
			return List.Add(command);
		}
		public void AddRange(NCommand[] commands)
		{
			foreach (NCommand command in commands)
				Add(command);
		}
		public void Insert(int index, NCommand command)
		{
			List.Insert(index, command);
		}
		public void Remove(NCommand command)
		{
			if(List.Contains(command))
				List.Remove(command);
		}
		public bool Contains(NCommand command)
		{
			return List.Contains(command);
		}
		public int IndexOf(NCommand command)
		{
			return List.IndexOf(command);
		}
		/// <summary>
		/// Gets the commands whose kind shares a flag with the given kind, optionally only the
		/// visible ones.
		/// </summary>
		public ArrayList GetCommands(LoadType kind, bool visibleOnly)
		{
			ArrayList list = new ArrayList();
			foreach(NCommand command in InnerList)
			{
				if((command.m_Kind & kind) == 0)
					continue;
				if(visibleOnly && !command.m_VisualState.m_bVisible)
					continue;
				list.Add(command);
			}
			return list;
		}
		/// <summary>
		/// Gets the commands hidden because they did not fit in the parent.
		/// </summary>
		public ArrayList CreateList()
		{
			ArrayList list = new ArrayList();
			foreach(NCommand command in InnerList)
			{
				if(command.m_VisualState.m_bHiddenOverflow)
					list.Add(command);
			}
			return list;
		}
		/// <summary>
		/// Gets the command that holds the mouse capture (is pressed), or null.
		/// </summary>
		public NCommand GetCapture()
		{
			foreach(NCommand command in InnerList)
			{
				if(command.m_VisualState.m_bPressed)
					return command;
			}
			return null;
		}
		/// <summary>
		/// Gets the index of the next selectable (visible, enabled) command of the given kind
		/// after the command in the given state, wrapping around; -1 if there is none.
		/// </summary>
		public int IndexOfNext(CommandState state, LoadType kind)
		{
			return IndexOfSelectable(state, kind, 1);
		}
		/// <summary>
		/// Gets the index of the previous selectable command of the given kind before the command
		/// in the given state, wrapping around; -1 if there is none.
		/// </summary>
		public int IndexOfPrevious(CommandState state, LoadType kind)
		{
			return IndexOfSelectable(state, kind, -1);
		}
		/// <summary>
		/// Returns every command to the default state.
		/// </summary>
		public void ResetStates()
		{
			foreach(NCommand command in InnerList)
			{
				command.m_VisualState.m_State = CommandState.Default;
				command.m_VisualState.m_bPressed = false;
			}
		}
		#endregion

		#region Overrides
		protected override void OnInsertComplete(int index, object value)
		{
			NCommand command = (NCommand)value;
			command.m_ParentCollection = this;
			if(m_Parent != null)
				command.m_Parent = m_Parent;
			base.OnInsertComplete(index, value);
		}
		protected override void OnRemoveComplete(int index, object value)
		{
			Detach((NCommand)value);
			base.OnRemoveComplete(index, value);
		}
		#endregion

		#region Implementation
		private void Detach(NCommand command)
		{
			if(command.m_ParentCollection == this)
				command.m_ParentCollection = null;
			if(m_Parent != null && command.m_Parent == m_Parent)
				command.m_Parent = null;
		}
		private int IndexOfSelectable(CommandState state, LoadType kind, int step)
		{
			int count = InnerList.Count;
			if(count == 0)
				return -1;

			NCommand current = this[state];
			int start = current == null ? (step > 0 ? -1 : count) : InnerList.IndexOf(current);
			for(int i = 1; i <= count; i++)
			{
				int index = ((start + i * step) % count + count) % count;
				NCommand command = (NCommand)InnerList[index];
				if(command == current)
					continue;
				if((command.m_Kind & kind) != 0 && command.m_VisualState.m_bVisible && command.m_bEnabled && command.m_Properties.m_bSelectable)
					return index;
			}
			return -1;
		}
		#endregion

		#region Properties
		public NCommand this[int index]
		{
			get
			{
				return (NCommand)List[index];
			}
		}
		/// <summary>
		/// Gets the first command in the given state, or null.
		/// </summary>
		public NCommand this[CommandState state]
		{
			get
			{
				foreach(NCommand command in InnerList)
				{
					if(command.m_VisualState.m_State == state)
						return command;
				}
				return null;
			}
		}
		/// <summary>
		/// Gets the first command of the given kind, or null.
		/// </summary>
		public NCommand this[LoadType kind]
		{
			get
			{
				foreach(NCommand command in InnerList)
				{
					if(command.m_Kind == kind)
						return command;
				}
				return null;
			}
		}
		/// <summary>
		/// Gets the visible command whose bounds contain the point, or null.
		/// </summary>
		public NCommand this[Point pt]
		{
			get
			{
				foreach(NCommand command in InnerList)
				{
					if(command.m_VisualState.m_bVisible && command.m_VisualState.m_Bounds.Contains(pt))
						return command;
				}
				return null;
			}
		}
		#endregion

		#region Fields
		[NonSerialized]
		internal NCommand m_OwnerCommand;
		[NonSerialized]
		internal NCommandParent m_Parent;
		#endregion
	}
}

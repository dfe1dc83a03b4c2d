/*
 * Drives drag-and-drop of commands onto a command parent. OnDragEnter and OnDragOver accept only
 * NCommand or NCommandContext data and choose Move or Copy; OnDragOver also opens or closes
 * hovered submenus and calls DrawDragMark, which through GetDragMark, UpdateDropIndex and the
 * layout-specific FindDropIndex methods sets m_DropIndex and m_DropAfter from the mouse position
 * and returns the insertion bar. OnDragDrop then copies or moves the command to that index,
 * wrapped in a designer transaction with change notifications when the manager is in design mode.
 * m_DropIndex, m_DropAfter, m_Effect, m_TargetEmpty and m_DragRect carry state between these
 * calls.
 */
using System;
using System.Collections;
using System.Drawing;
using System.ComponentModel.Design;
using System.Windows.Forms;
using System.Windows.Forms.Design;

namespace Nevron.UI.WinForm.Controls
{
	#region NDragDropTool
	/// <summary>
	/// Represents a class that provides drag-drop functionality for a command parent.
	/// </summary>
	internal class NDragDropTool
	{
		#region Constructors
		/// <summary>
		/// NDragDropTool's constructor type 0.
		/// </summary>
		/// <param name="parent"></param>
		internal NDragDropTool(NCommandParent parent)
		{
			m_Parent = parent;
			m_DropIndex = -1;
			m_DragRect = Rectangle.Empty;
		}
		#endregion

		#region Internal Methods

		/// <summary>
		/// Called when the control is entered with the mouse during a drag-drop operation.
		/// </summary>
		/// <param name="e"></param>
		internal void OnDragEnter(DragEventArgs e)
		{
			// Only the first data format offered is examined.
			object o = e.Data.GetData(e.Data.GetFormats()[0]);
			
			m_TargetEmpty = false;

			if(!(o is NCommand) && !(o is NCommandContext))
			{
				e.Effect = DragDropEffects.None;
				return;
			}

			// If only Copy is allowed the effect is Copy; otherwise it is Move, with Copy added
			// while Ctrl is held, so it can be Move | Copy.
			if(e.AllowedEffect == DragDropEffects.Copy)
			{
				e.Effect = e.AllowedEffect;
			}
			else
			{
				e.Effect = DragDropEffects.Move;
				
				if((Control.ModifierKeys & Keys.Control) != 0)
				{
					e.Effect |= DragDropEffects.Copy;
				}
			}
			m_Effect = e.Effect;
		}
		/// <summary>
		/// Called when the control is exited with the mouse during a drag-drop operation.
		/// </summary>
		internal void OnDragLeave()
		{
			m_DropIndex = -1;

			// The old mark is saved before clearing so its area can still be invalidated and
			// erased.
			Rectangle dragRect = this.m_DragRect;

			this.m_DragRect = Rectangle.Empty;

			m_Parent.Invalidate(dragRect, true);
			m_Parent.Update();
		}
		/// <summary>
		/// Called when the control is hadovered with the mouse during a drag-drop operation.
		/// </summary>
		/// <param name="e"></param>
		internal void OnDragOver(DragEventArgs e)
		{
			object o = e.Data.GetData(e.Data.GetFormats()[0]);

			if(!(o is NCommand) && !(o is NCommandContext))
			{
				e.Effect = DragDropEffects.None;
				return;
			}

			NCommand Command = null;

			if(o is NCommand)
				Command = o as NCommand;

			if(e.AllowedEffect == DragDropEffects.Copy)
			{
				e.Effect = e.AllowedEffect;
			}
			else
			{
				e.Effect = DragDropEffects.Move;
				
				if((Control.ModifierKeys & Keys.Control) != 0)
				{
					e.Effect |= DragDropEffects.Copy;
				}
			}
			
			m_Effect = e.Effect;
			
			// Drag event coordinates are in screen space, so they are converted before hit-testing
			// commands.
			Point ptClient = m_Parent.PointToClient(new Point(e.X, e.Y));

			NCommand target = m_Parent.m_Commands[ptClient];
			if(target == null)
			{
				DrawDragMark(Command);
				return;
			}
			
			// Hovering an enabled, customizable command with children, other than the dragged one,
			// opens it; hovering the dragged command or a non-customizable one closes it if it is
			// dropped down.
			if(target.m_Commands.Count > 0)
			{
				if((target != Command) && target.m_Properties.m_bCustomizable)
				{
					if(target.m_bEnabled)
						m_Parent.SetCommandState(target, CommandState.DroppedDown);
				}
				else if(target.m_VisualState.m_State == CommandState.DroppedDown)
				{
					m_Parent.ClearDropped(target);
				}
			}
			else
			{
				// Hovering a command without children closes any open submenu.
				NCommand Dropped = m_Parent.m_Commands[CommandState.DroppedDown];
				
				if(Dropped != null)
				{
					m_Parent.ClearDropped(Dropped);
				}
			}

			DrawDragMark(Command);
		}
		/// <summary>
		/// Called when the control is dropped with the mouse during a drag-drop operation.
		/// </summary>
		/// <param name="e"></param>
		internal void OnDragDrop(DragEventArgs e)
		{
			object o = e.Data.GetData(e.Data.GetFormats()[0]);

			// The argument is neither a command nor a context, or there is no drop position
			bool invalidArgData = (!(o is NCommand) && !(o is NCommandContext)) || (m_DropIndex == -1 && m_TargetEmpty == false);

			// m_DropIndex is -1 with m_TargetEmpty false when GetDragMark found no allowed
			// position; an empty target sets m_TargetEmpty in UpdateDropIndex, so that drop passes
			// and the next step turns -1 into 0.
			if(invalidArgData)
			{
				e.Effect = DragDropEffects.None;
				m_Effect = e.Effect;
				return;
			}

			m_DropIndex = Math.Max(m_DropIndex, 0);

			NCommand Command = null;
			if(o is NCommand)
				Command = o as NCommand;

			// Clear the drag mark;
			// m_DragRect is the client coordinates of the last captured drag mark
			Rectangle dragRect = this.m_DragRect;
			this.m_DragRect = Rectangle.Empty;
			
			m_Parent.Invalidate(dragRect, true);

			// Get the parent of the draged command if any
			NCommandParent DragParent = null;
		
			if(Command != null)
				DragParent = Command.m_Parent;

			// Suspend the command parent if the command is over it
			if(DragParent == m_Parent)
				m_Parent.Suspend = true;

			// Clear the dropped command
			NCommand Dropped = m_Parent.m_Commands[CommandState.DroppedDown];

			// Any dropped-down command is reset to Default before the collection changes.
			if(Dropped != null)
				m_Parent.SetCommandState(Dropped, CommandState.Default);

			// Get a writeable style flag
			bool bWriteStyle = (m_Parent.m_Manager != null) && m_Parent.m_Manager.IsDesignMode;
	
			// Notify changing
			IDesignerHost Host			= null;
			DesignerTransaction trans	= null;
			IComponentChangeService changeService	= null;

			// Changing notifications go to the target and the source parent before the change,
			// changed notifications after it, and the transaction commits last.
			if(bWriteStyle)
			{
				Host = m_Parent.RequestDependentService(typeof(IDesignerHost)) as IDesignerHost;
				trans = Host.CreateTransaction("Drag-drop command");

				changeService = m_Parent.RequestDependentService(typeof(IComponentChangeService)) as IComponentChangeService;

				changeService.OnComponentChanging(m_Parent, null);

				if(DragParent != null)
					changeService.OnComponentChanging(DragParent, null);
			}

			// The Copy bit wins, so a Move | Copy effect from holding Ctrl copies.
			if((e.Effect & DragDropEffects.Copy) != 0)
				CopyCommand(o);
			else
				MoveCommand(Command);

			m_Effect = DragDropEffects.None;
			e.Effect = m_Effect;

			// The layout is refreshed when the command moved within this parent or the parent is a
			// menu window; the suspend count is reset to zero first.
			if(DragParent == m_Parent || m_Parent is NMenuWindow)
			{
				if(m_Parent.m_nSuspendCount != 0)
					m_Parent.m_nSuspendCount = 0;
		
				m_Parent.UpdateCommands(true, true);
			}

			// Cleared so the next drag starts with no drop position.
			m_DropIndex = -1;

			if(bWriteStyle)
			{
				changeService.OnComponentChanged(m_Parent, null, null, null);

				if(DragParent != null)
					changeService.OnComponentChanged(DragParent, null, null, null);

				trans.Commit();
			}
		}

		/// <summary>
		/// A context produces a new command and a command is cloned; dropping after shifts the
		/// index by one, so a drop after index 2 inserts at 3.
		/// </summary>
		internal void CopyCommand(object o)
		{
			NCommand Command;

			if(o is NCommandContext)
				Command = NCommand.FromContext(o as NCommandContext);
			else
				Command = (o as NCommand).Clone() as NCommand;

			if(m_DropAfter)
				m_DropIndex++;

			m_Parent.m_Commands.Insert(m_DropIndex, Command);

			if(m_Parent is NMenuWindow)
				m_Parent.ApplyStyle(Command);
		}

		internal void MoveCommand(NCommand command)
		{
			// A command not held in any collection is left where it is.
			if(command.m_ParentCollection == null)
				return;

			int oldIndex = command.m_ParentCollection.IndexOf(command);

			bool bSameOwner = command.m_ParentCollection == m_Parent.m_Commands;

			if(bSameOwner)
			{
				// The collection's m_SuspendCount is raised around the remove and insert and
				// lowered again afterwards.
				command.m_ParentCollection.m_SuspendCount ++;

				command.m_ParentCollection.Remove(command);

				// After removing, indices above the old slot shift down by one. Moving index 1 to
				// before index 4 gives 4 - 1 = 3 after the shift, which lands it just before
				// the former item 4.
				if(oldIndex >= m_DropIndex)
					m_DropIndex = m_DropAfter ? (m_DropIndex + 1) : m_DropIndex;
				else
					m_DropIndex = m_DropAfter ? m_DropIndex : (m_DropIndex - 1);

				m_Parent.m_Commands.Insert(m_DropIndex, command);

				if(m_Parent is NMenuWindow)
					m_Parent.ApplyStyle(command);

				command.m_ParentCollection.m_SuspendCount --;
			}
			else
			{
				// Removing from another collection does not shift indices here; the index is then
				// clamped to 0..Count, so dropping after the last of 5 commands gives 5 and
				// appends.
				m_DropIndex = m_DropAfter ? m_DropIndex + 1 : m_DropIndex;

				command.m_ParentCollection.Remove(command);

				m_DropIndex = Math.Min(m_DropIndex, m_Parent.m_Commands.Count);
				m_DropIndex = Math.Max(m_DropIndex, 0);

				m_Parent.m_Commands.Insert(m_DropIndex, command);

				if(m_Parent is NMenuWindow)
					m_Parent.ApplyStyle(command);
			}
		}
		/// <summary>
		/// Disposes the manager's selected command and refreshes its parent; if it began a group,
		/// the following command takes over the group start, but only when its index is from 2 up
		/// to the second to last.
		/// </summary>
		internal void DeleteDraggedCommand()
		{
			// Check if there is a command dropping into the toolbox
			NCommand command = null;

			if(m_Parent.m_Manager != null)
				command = m_Parent.m_Manager.m_SelectedCommand;

			if(command == null)
				return;

			// Remove the command fron the outside parent and dispose of it
			NCommandParent parent = command.m_Parent;

			int index = (parent != null) ? parent.m_Commands.IndexOf(command) : -1;

			if(index > 1 && index < parent.m_Commands.Count - 1)
			{
				NCommand next = parent.m_Commands[index + 1];
			
				if(command.m_Properties.m_bBeginGroup)
					next.m_Properties.m_bBeginGroup = true;
			}

			command.Dispose();

			if(parent != null)
				parent.UpdateCommands(true, true);
		}
		#endregion

		#region Internal Methods

		/// <summary>
		/// Returns the insertion bar for the current mouse position, or an empty rectangle when a
		/// command dragged within this parent would land in a rejected position. With no drop index
		/// the bar is centered: a horizontal layout 100 wide and 24 high gives (48, 2, 6, 20).
		/// Otherwise it is 6 pixels thick and starts 4 pixels before the left or right edge (top or
		/// bottom in vertical layouts) of the command at m_DropIndex: a left edge of 40 gives x 36.
		/// </summary>
		internal Rectangle GetDragMark(NCommand command)
		{
			// Initialize the return rect
			Rectangle result = new Rectangle();

			// Set the rectangle for the current command
			UpdateDropIndex();

			if(command != null)
			{
				if(command.m_Parent == m_Parent)
				{
					if(IsValidDropPosition(command) == false)
					{
						m_DropIndex = -1;
						return result;
					}
				}
			}

			if(m_DropIndex == -1)
			{
				switch(m_Parent.m_CommandLayout)
				{
					case CommandLayout.HorizontalSingleRow: 
					case CommandLayout.HorizontalWrapping:
						result = new Rectangle(m_Parent.Width / 2 - 2, 2, 6, m_Parent.Height - 4);
						break;
					case CommandLayout.VerticalMaxWidth:
					case CommandLayout.VerticalSingleColumn: 
						result = new Rectangle(2, m_Parent.Height / 2 - 2, m_Parent.Width - 4, 6);
						break;
					case CommandLayout.VerticalWrapping: 
						result = new Rectangle(2, m_Parent.Height / 2 - 2, m_Parent.Width - 4, 6);
						break;
				}
				return result;
			}

			NCommand Command = m_Parent.m_Commands[m_DropIndex];

			Rectangle rect = Command.m_VisualState.m_Bounds;

			switch(m_Parent.m_CommandLayout)
			{
				case CommandLayout.HorizontalSingleRow:
					if(m_DropAfter)
						result = new Rectangle(rect.Right - 4, rect.Top, 6, rect.Height);
					else
						result = new Rectangle(rect.Left - 4, rect.Top, 6, rect.Height);
					break;
				case CommandLayout.HorizontalWrapping:
					if(m_DropAfter)
						result = new Rectangle(rect.Right - 4, rect.Top, 6, rect.Height);
					else
						result = new Rectangle(rect.Left - 4, rect.Top, 6, rect.Height);
					break;
				case CommandLayout.VerticalMaxWidth:
				case CommandLayout.VerticalSingleColumn:
					if(m_DropAfter)
						result = new Rectangle(rect.Left, rect.Bottom - 4, rect.Width, 6);
					else
						result = new Rectangle(rect.Left, rect.Top - 4, rect.Width, 6);
					break;
				
				case CommandLayout.VerticalWrapping:
					if(m_DropAfter)
						result = new Rectangle(rect.Left, rect.Bottom - 4, rect.Width, 6);
					else
						result = new Rectangle(rect.Left, rect.Top - 4, rect.Width, 6);
					break;
			}

			return result;
		}
		/// <summary>
		/// Calculates a Drag Rectangle and draws it.
		/// </summary>
		internal void DrawDragMark(NCommand command)
		{
			// Calculate the drag rectangle
			Rectangle DragMark = GetDragMark(command);

			// Check if we have to redraw
			if(DragMark == Rectangle.Empty)
			{
				// An empty mark only erases a previously drawn one, and only once, since
				// m_DragRect becomes empty.
				if(m_DragRect != Rectangle.Empty)
				{
					m_Parent.Invalidate(m_DragRect, true);
					m_DragRect = DragMark;
				}
				return;
			}

			// Draw the drag mark
			m_Parent.Invalidate(m_DragRect, true);
			// Both the old and the new rectangles are invalidated so the old bar is erased and the
			// new one painted.
			m_DragRect = DragMark;
			m_Parent.Invalidate(m_DragRect, true);
		}
		/// <summary>
		/// Always allows the drop when the manager has no selected command or the command comes
		/// from another parent. With n the command's own index: drop index n is allowed only for
		/// copying after; drop index n + 1 is allowed when dropping after, or for a copy before;
		/// drop index n - 1 is allowed only when dropping before.
		/// </summary>
		internal bool IsValidDropPosition(NCommand command)
		{
			if(m_Parent.m_Manager.m_SelectedCommand == null)
				return true;
				
			if(m_Parent != command.m_Parent)
				return true;

			int n = m_Parent.m_Commands.IndexOf(command);

			if(n == m_DropIndex)
				return ((m_Effect & DragDropEffects.Copy) != 0) && m_DropAfter;
			
			if(n == m_DropIndex - 1)
			{
				if(m_DropAfter)
					return true;
				else
					return (m_Effect & DragDropEffects.Copy) != 0;
			}

			if(n == m_DropIndex + 1)
				return !m_DropAfter;
			
			return true;		
		}
		/// <summary>
		/// An empty command list sets -1 and m_TargetEmpty; otherwise the search uses the live
		/// cursor position, Control.MousePosition, rather than the event point.
		/// </summary>
		internal void UpdateDropIndex()
		{
			ArrayList commands = m_Parent.m_Commands.GetCommands(LoadType.Default, false);
      
			int count = commands.Count;

			if(count == 0)
			{
				m_DropIndex = -1;
				m_TargetEmpty = true;
				return;
			}		

			m_DropAfter = false;
			m_DropIndex = -1;
		
			// get the pointer in client coordinates
			Point ptClient = m_Parent.PointToClient(Control.MousePosition);

			switch(m_Parent.m_CommandLayout)
			{
				case CommandLayout.HorizontalSingleRow:
					FindDropIndexHorizontal(commands, ptClient);
					return;
				case CommandLayout.VerticalMaxWidth:
				case CommandLayout.VerticalSingleColumn:
					FindDropIndexVertical(commands, ptClient);
					return;
				case CommandLayout.HorizontalWrapping:
					FindDropIndexHorizontalWrapping(commands, ptClient);
					return;
				case CommandLayout.VerticalWrapping:
					FindDropIndexVerticalWrapping(commands, ptClient);
					return;
			}
			return;
		}
		/// <summary>
		/// Takes the first command whose right edge reaches the pointer and drops after it when the
		/// pointer is right of its middle: bounds from 40 with width 20 give a middle of 50, so x
		/// 55 drops after. Indices stored are positions in m_Parent.m_Commands, not in the list
		/// passed in.
		/// </summary>
		internal void FindDropIndexHorizontal(System.Collections.ArrayList commands, Point pt)
		{
			NCommand Command;
			Rectangle rect;
			
			for(int i = 0, count = commands.Count; i < count; i++)
			{
				Command = commands[i] as NCommand;

				rect = Command.m_VisualState.m_Bounds;

				int n = m_Parent.m_Commands.IndexOf(Command);

				m_DropIndex = n;

				if(rect.Right >= pt.X)
				{
					// Get the middle x
					int middle = rect.Left + rect.Width / 2;

					// Check whether it's on the right
					if(middle < pt.X)
						m_DropAfter = true;

					return;
				}
			}

			Command = commands[commands.Count - 1] as NCommand;

			rect = Command.m_VisualState.m_Bounds;

			int m = m_Parent.m_Commands.IndexOf(Command);

			m_DropIndex = m;

			if(pt.X <= rect.Right)
				m_DropIndex = 0;
			else
				m_DropAfter = true;
		}
		/// <summary>
		/// The first command whose bottom reaches the pointer identifies the row, which
		/// FindDropIndexInRow then scans horizontally.
		/// </summary>
		internal void FindDropIndexHorizontalWrapping(System.Collections.ArrayList commands, Point pt)
		{
			NCommand Command;
			Rectangle rect;

			for(int i = 0, count = commands.Count; i < count ; i++)
			{
				Command = commands[i] as NCommand;
				rect = Command.m_VisualState.m_Bounds;

				int n = m_Parent.m_Commands.IndexOf(Command);

				m_DropIndex = n;

				if(rect.Bottom >= pt.Y)
				{
					FindDropIndexInRow(Command, pt);
					return;
				}
			}

			Command = commands[commands.Count - 1] as NCommand;

			rect = Command.m_VisualState.m_Bounds;

			int m = m_Parent.m_Commands.IndexOf(Command);

			m_DropIndex = m;

			if(pt.X <= rect.Right)
				m_DropIndex = 0;
			else
				m_DropAfter = true;			
		}
		/// <summary>
		/// The first command whose right edge reaches the pointer identifies the column, which
		/// FindDropIndexInColumn then scans vertically.
		/// </summary>
		internal void FindDropIndexVerticalWrapping(System.Collections.ArrayList commands, Point pt)
		{
			NCommand Command;
			Rectangle rect;

			for(int i = 0, count = commands.Count; i < count ; i++)
			{
				Command = commands[i] as NCommand;
				rect = Command.m_VisualState.m_Bounds;

				int n = m_Parent.m_Commands.IndexOf(Command);

				m_DropIndex = n;

				if(rect.Right >= pt.X)
				{
					FindDropIndexInColumn(Command, pt);
					return;
				}
			}

			Command = commands[commands.Count - 1] as NCommand;

			rect = Command.m_VisualState.m_Bounds;

			int m = m_Parent.m_Commands.IndexOf(Command);

			m_DropIndex = m;

			if(pt.Y <= rect.Bottom)
				m_DropIndex = 0;
			else
				m_DropAfter = true;
		}
		/// <summary>
		/// Same search as the horizontal one on the y axis: the first command whose bottom reaches
		/// the pointer, after it when the pointer is below its middle.
		/// </summary>
		internal void FindDropIndexVertical(System.Collections.ArrayList commands, Point pt)
		{
			NCommand Command;
			Rectangle rect;

			for(int i = 0, count = commands.Count; i < count; i++)
			{
				Command = commands[i] as NCommand;

				rect = Command.m_VisualState.m_Bounds;

				int n = m_Parent.m_Commands.IndexOf(Command);

				m_DropIndex = n;

				if(rect.Bottom >= pt.Y)
				{
					int middle = rect.Top + rect.Height / 2;

					if(middle < pt.Y)
						m_DropAfter = true;

					return;
				}
			}

			Command = commands[commands.Count - 1] as NCommand;

			rect = Command.m_VisualState.m_Bounds;

			int m = m_Parent.m_Commands.IndexOf(Command);

			m_DropIndex = m;

			if(pt.Y <= rect.Bottom)
				m_DropIndex = 0;
			else
				m_DropAfter = true;
		}
		#endregion
		/// <summary>
		/// Walks visible commands from start while they stay in the same row; on reaching the next
		/// row it drops after the previous index, so if index 6 starts a new row the result is
		/// index 5, after. Running past the end also drops after.
		/// </summary>
		internal void FindDropIndexInRow(NCommand start, Point pt)
		{
			int index = m_Parent.m_Commands.IndexOf(start);

			NCommandRow row = m_Parent.m_Layout.FindRow(start);

			for(int i = index; i < m_Parent.m_Commands.Count;i++)
			{
				NCommand Command = m_Parent.m_Commands[i];

				if(Command.m_VisualState.m_bVisible)
				{
					m_DropIndex = i;

					if(m_Parent.m_Layout.FindRow(Command) != row)
					{
						m_DropIndex = i - 1;
						break;
					}
					else
					{
						Rectangle rect = Command.m_VisualState.m_Bounds;

						if(rect.Right >= pt.X)
						{
							// Get the middle x
							int evenSmaller = rect.Left + rect.Width / 2;

							// Check whether it's on the right
							if(evenSmaller < pt.X)
								m_DropAfter = true;

							return;
						}
					}
				}
			}

			m_DropAfter = true;
		}
		/// <summary>
		/// Unlike the row version, this walk does not skip commands that are not visible.
		/// </summary>
		internal void FindDropIndexInColumn(NCommand start, Point pt)
		{
			int index = m_Parent.m_Commands.IndexOf(start);

			NCommandRow row = m_Parent.m_Layout.FindRow(start);

			for(int i = index, max = m_Parent.m_Commands.Count; i< max; i++)
			{
				NCommand Command = m_Parent.m_Commands[i];

				m_DropIndex = i;

				if(!(m_Parent.m_Layout.FindRow(Command) == row))
				{
					m_DropIndex = i - 1;
					break;
				}
				else
				{
					Rectangle rect = Command.m_VisualState.m_Bounds;

					if(rect.Bottom >= pt.Y)
					{
						// Get the middle y
						int evenSmaller = rect.Top + rect.Height / 2;

						// Check whether it's below
						if(evenSmaller < pt.Y)
							m_DropAfter = true;

						return;
					}
				}
			}

			m_DropAfter = true;
		}
	#region Internal Fields
		
		[NonSerialized]
		internal NCommandParent    m_Parent;
		// Drag rectangle
		[NonSerialized]
		internal Rectangle		   m_DragRect;
		/// <summary>
		/// Position in m_Parent.m_Commands; -1 means no drop position.
		/// </summary>
		[NonSerialized]
		internal int m_DropIndex;
		/// <summary>
		/// True to insert after the command at m_DropIndex rather than before it.
		/// </summary>
		[NonSerialized]
		internal bool			   m_DropAfter;
		/// <summary>
		/// Last effect chosen during the drag; read by IsValidDropPosition and reset to None after
		/// a drop.
		/// </summary>
		[NonSerialized]
		internal DragDropEffects m_Effect;

		// True if the target has no commands to drop between
		internal bool m_TargetEmpty;
	#endregion
	}
	#endregion
}

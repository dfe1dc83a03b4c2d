using System;
using System.Drawing;
using System.Windows.Forms;

namespace Nevron.UI.WinForm.Controls
{
	#region NMouseTool class
	internal class NMouseTool
	{
		// the command parent that owns this tool
		[NonSerialized]
		internal NCommandParent m_Parent;
		// the command that may be used for setting tooltips
		[NonSerialized]
		internal NCommand m_TooltipCommand;
		// this field is true if a dropped down command is clicked 2 times - 
		// on first click the droppeddown state is not cleared
		[NonSerialized]
		internal bool m_CanClearDroppedOnMouseUp;
		// true while a command of the parent shows its drop-down menu
		[NonSerialized]
		internal bool m_bPopupOpened;

		// constructors
		internal NMouseTool(NCommandParent parent)
		{
			m_Parent = parent;
			m_CanClearDroppedOnMouseUp = false;
		}

		// methods
		internal virtual bool IsFormActive()
		{
			if (m_Parent.IsCustomizing)
				return true;

			Form frame = null;
			if (m_Parent.m_Manager != null && m_Parent.m_Manager.ParentControl != null)
				frame = m_Parent.m_Manager.ParentControl.FindForm();
			else
				frame = m_Parent.FindForm();

			if (frame == null)
				return false;

			if (frame.ContainsFocus)
				return true;

			if (frame.Owner != null)
				frame = frame.Owner;

			// A hidden owner cannot hold focus, so it is treated as active rather than blocking
			// hover feedback.
			if (!frame.Visible)
				return true;

			return frame.ContainsFocus;
		}
		/// <summary>
		/// Moves are tracked (hover and tooltips) while the parent's form is active or the parent
		/// holds the capture.
		/// </summary>
		internal bool IsTrackingMouse()
		{
			return m_Parent.Capture || IsFormActive();
		}
		internal bool PopupOpened()
		{
			return m_bPopupOpened;
		}
		internal bool IsInCustomizeMode()
		{
			if (m_Parent.IsCustomizing)
				return true;
			
			if (m_Parent.IsInDesignMode)
				return true;

			if (m_Parent.m_Manager == null)
				return false;
			
			if (!NCommandBarsManager.s_bCustomizing)
				return false;
			
			return true;
		}
		
		internal virtual NCommand OnMouseMove(MouseEventArgs e)
		{
			if (IsInCustomizeMode())
			{
				if (e.Button == MouseButtons.Left)
					m_Parent.m_CustomizeTool.OnMouseMove(e);

				return null;
			}

			return ProcessHover(e);
		}
		internal virtual NCommand OnMouseDown(MouseEventArgs e)
		{
			// Any press stops the pending timer and releases capture before the button is checked,
			// so right and middle clicks also cancel them.
			m_Parent.m_Timer.Stop();
			m_Parent.ClearCapture();

			if (e.Button != MouseButtons.Left)
				return null;

			return ProcessMouseDown(e);
		}
		/// <summary>
		/// Returns the command to execute, or null; only a command released while pushed is
		/// returned.
		/// </summary>
		internal virtual NCommand OnMouseUp(MouseEventArgs e)
		{
			m_Parent.ClearCapture();

			Point pt = new Point(e.X, e.Y);
			NCommand comm = m_Parent.m_Commands[pt];

			if (comm == null || !comm.m_VisualState.m_bVisible)
				return null;

			if (!comm.m_VisualState.m_bVisible || !comm.m_bEnabled)
				return null;

			// drop down button
			if (comm.m_VisualState.m_State == CommandState.DroppedDown)
			{
				// The first mouse up after a drop-down opens keeps it open; the next one closes
				// it, so a single click does not open and close it at once.
				if (!m_CanClearDroppedOnMouseUp)
				{
					m_CanClearDroppedOnMouseUp = true;
					return null;
				}

				m_Parent.m_bClosingDroppedDownParent = false;
				m_Parent.SetCommandState(comm, CommandState.Default);
				m_CanClearDroppedOnMouseUp = false;
				return null;
			}
			
			// pushed button
			if (comm.m_VisualState.m_State == CommandState.Pushed)
			{
				m_Parent.SetCommandState(comm, CommandState.Default);
				return comm;
			}

			return null;
		}
		internal virtual NCommand ProcessHover(MouseEventArgs e)
		{
			Point pt = new Point(e.X, e.Y);

			// update the tooltip
			if (m_Parent.ShowTooltips)
				UpdateTooltip(pt);

			// cache the capture and hover commands
			NCommand comm;

			// if the m_Parent has capture set, get the command that is being pressed and 
			// set either pushed or hovered state
			if (m_Parent.Capture)
			{
				// While captured, only the captured command changes state: pushed while the
				// pointer is inside it, hovered when it leaves.
				comm = m_Parent.m_Commands.GetCapture();

				// return if the capture command is not found - this is not supposed to happen
				if (comm == null)
					return null;
				
				// hittest and set pushed and hovered state depending on the hit test
				if (comm.m_VisualState.m_Bounds.Contains(pt))
					m_Parent.SetCommandState(comm, CommandState.Pushed);
				else
					m_Parent.SetCommandState(comm, CommandState.Hovered);
				
				return null;
			}

			// retrieve the command under the mouse pointer
			comm = m_Parent.m_Commands[pt];

			// if the command is null, set the hovered state on the command currently being hovered
			if (comm == null)
			{
				// if this m_Parent has dropped down command, return at this point - this is when the m_Parent has 
				// dropped down command and the current subm_Parent is clicked
				if (m_Parent.m_bClosingDroppedDownParent)
					return null;

				// cache the current hovered command
				NCommand hovered = m_Parent.m_Commands[CommandState.Hovered];

				if (hovered != null)
				{
					// set the currently hovered command to normal
					m_Parent.SetCommandState(hovered, CommandState.Default);
				}

				return null;
			}
			
			// if the command is disabled or invisible, set the hovered state to null
			if (!comm.m_VisualState.m_bVisible || !comm.m_bEnabled)
			{
				NCommand hovered = m_Parent.m_Commands[CommandState.Hovered];

				// clear the hovered state of the currently hovered command, if any
				if (hovered != null)
					m_Parent.ClearHovered(hovered);

				return null;
			}

			// invalidate the bounds of this command if it is dropped down
			if (comm.m_VisualState.m_State == CommandState.DroppedDown)
			{
				m_Parent.Invalidate(comm.m_VisualState.m_Bounds);
				return null;
			}

			// set hovered state on the current command
			m_Parent.SetCommandState(comm, CommandState.Hovered);

			return comm;
		}
		internal virtual NCommand ProcessMouseDown(MouseEventArgs e)
		{
			Point pt = new Point(e.X, e.Y);

			// retrieve the command that is under the mouse position
			NCommand comm = m_Parent.m_Commands[pt];

			// if the command is not valid or it is disabled, return
			if (comm == null)
				return null;
			if (!comm.m_VisualState.m_bVisible || !comm.m_bEnabled)
				return null;

			// check whether the command wants the dropdown bounds
			bool bHit = comm.ShouldDropDown(pt, true);

			// if this is a normal button, set its state to pushed and return
			if (!bHit)
			{
				m_Parent.SetCommandState(comm, CommandState.Pushed);
				return comm;
			}

			// this is a drop down button. cache its dropped state and reverse it
			ToggleDropDown(comm);
			
			return comm;
		}
		/// <summary>
		/// While tooltips are tracked per command, the tooltip is reset only when the pointer
		/// reaches a different command, so moving within one command does not restart it.
		/// </summary>
		internal void UpdateTooltip(Point pt)
		{
			// do not support tooltips while capturing
			if (m_Parent.Capture)
			{
				m_Parent.m_TooltipManager.RemoveTooltip(false);
				return;
			}

			string str = null;

			// retrieve the command that is under the current hit point
			NCommand comm = m_Parent.m_Commands[pt];

			if (comm == null || comm.m_VisualState.m_State == CommandState.DroppedDown)
			{
				// remove the currently displaying tooltip if any
				m_Parent.m_TooltipManager.RemoveTooltip(true);
				m_TooltipCommand = null;
				return;
			}

			// cache the text of the command
			str = comm.GetTooltip();

			// if the command does not have tooltip, return at this point
			if (str.Length == 0)
			{
				m_TooltipCommand = null;
				m_Parent.m_TooltipManager.RemoveTooltip(true);
				return;
			}

			// if tooltips are not tracked per command, set the tooltip of the m_Parent and return
			if (!m_Parent.m_TooltipTool.ShowCommandTooltips)
			{
				if (str != null)
				{
					m_TooltipCommand = null;
					m_Parent.m_TooltipManager.SetTooltip(m_Parent, str);
				}
				return;
			}

			// if the command is already having a tooltip, just return
			if (comm == m_TooltipCommand)
				return;

			// cache the currently hovered comm
			m_TooltipCommand = comm;

			// show the tooltip
			if (str != null)
				m_Parent.m_TooltipManager.SetTooltip(m_Parent, str);
		}
		internal void ToggleDropDown(NCommand comm)
		{
			// if the command is dropped down, return at this point - 
			// this will be executed on the next mouse up
			if (comm.m_VisualState.m_State == CommandState.DroppedDown)
				m_CanClearDroppedOnMouseUp = true;
			else
				m_Parent.SetCommandState(comm, CommandState.DroppedDown);
		}
	}
	#endregion

	#region NToolbarLoopMouseTool class
	/// <summary>
	/// Mouse handling while a toolbar runs its own loop; hover follows the pointer and clicks fire
	/// on mouse up.
	/// </summary>
	internal class NToolbarLoopMouseTool : NMouseTool
	{
		//constructors
		internal NToolbarLoopMouseTool(NCommandParent parent)
			:
			base(parent)
		{
		}

		/// <summary>
		/// Inside the toolbar loop the form is always treated as active.
		/// </summary>
		internal override bool IsFormActive()
		{
			return true;
		}
		internal override NCommand OnMouseMove(MouseEventArgs e)
		{
			if (IsInCustomizeMode())
			{
				if (e.Button == MouseButtons.Left)
					m_Parent.m_CustomizeTool.OnMouseMove(e);

				return null;
			}

			Point pt = new Point(e.X, e.Y);

			// update the tooltip
			if (m_Parent.ShowTooltips)
				UpdateTooltip(pt);

			// retrieve the command that is under the mouse position
			NCommand comm = m_Parent.m_Commands[pt];

			// if the command is not valid or it is disabled, return
			if (comm == null || !comm.m_bEnabled)
				return null;

			// unhover the currently hovered command
			NCommand hovered = m_Parent.m_Commands[CommandState.Hovered];
			// The old hover is cleared before the visibility check, so moving over an invisible
			// command still removes it.
			if (hovered != null && hovered != comm)
				m_Parent.ClearHovered(hovered);

			// if the command is invisible, do not process anything
			if (!comm.m_VisualState.m_bVisible)
				return null;
			
			// invalidate the bounds of this command and return
			if (comm.m_VisualState.m_State == CommandState.DroppedDown)
			{
				m_Parent.Invalidate(comm.m_VisualState.m_Bounds);
				return null;
			}
			
			// hit another button
			m_Parent.SetCommandState(comm, CommandState.Hovered);
			
			return comm;
		}
		internal override NCommand OnMouseDown(MouseEventArgs e)
		{
			m_Parent.m_Timer.Stop();

			if (e.Button != MouseButtons.Left)
				return null;
			
			Point pt = new Point(e.X, e.Y);

			// retrieve the command under the cursor
			NCommand comm = m_Parent.m_Commands[pt];

			// if the command is not valid or it is disabled, return
			if (comm == null)
				return null;
			if (!comm.m_VisualState.m_bVisible || !comm.m_bEnabled)
				return null;

			// if the control wants to process the mouse down
			if (comm is NControlHostCommand)
			{
				((NControlHostCommand)comm).OnMouseDown(e);
				return null;
			}

			// the command toggles its drop down on mouse down
			if (comm.m_Properties.m_DropDownBehaviour == DropDownBehaviour.AlwaysDropDown)
			{
				if (comm.m_Commands.Count > 0)
				{
					m_Parent.SetCommandState(comm, CommandState.DroppedDown);
				}
				else // this is a command button
				{
					NCommand only = m_Parent.m_Commands[CommandState.DroppedDown];
				
					if (only != null)
						m_Parent.ClearDropped(only);

					m_Parent.SetCommandState(comm, CommandState.Default);
				}

				return null;
			}

			if (comm.m_Commands.Count == 0)
			{
				if (comm.m_VisualState.m_State != CommandState.Hovered)
					m_Parent.SetCommandState(comm, CommandState.Hovered);

				return comm;
			}

			if (comm.m_VisualState.m_State != CommandState.DroppedDown)
				m_Parent.SetCommandState(comm, CommandState.DroppedDown);
			
			return comm;
		}
		internal override NCommand OnMouseUp(MouseEventArgs e)
		{
			Point pt = new Point(e.X, e.Y);

			// retrieve the command that is under the mouse position
			NCommand comm = m_Parent.m_Commands[pt];

			// if the command is not valid or it is disabled, return
			if (comm == null || !comm.m_VisualState.m_bVisible || !comm.m_bEnabled)
				return null;

			// the command wants the mouse up
			if (comm is NControlHostCommand)
			{
				((NControlHostCommand)comm).OnMouseUp(e);
				return null;
			}

			// if this is a drop down command, return
			if (comm.m_Commands.Count > 0)
				return null;

			// send command!!!
			m_Parent.SetCommandState(comm, CommandState.Default);

			return comm;
		}
	}
	#endregion

	#region NToolbarKeyboardTool class
	internal class NToolbarKeyboardTool : NKeyboardTool
	{
		//constructors
		internal NToolbarKeyboardTool(NCommandParent parent)
			:
			base(parent)
		{
		}

		// methods
		internal override void ProcessLeft()
		{
			int index = m_Parent.m_Commands.IndexOfPrevious(CommandState.Hovered, LoadType.Default);
			if (index == -1)
				return;

			SelectCommand(m_Parent.m_Commands[index]);
		}
		internal override void ProcessRight()
		{
			int index = m_Parent.m_Commands.IndexOfNext(CommandState.Hovered, LoadType.Default);
			if (index == -1)
				return;

			SelectCommand(m_Parent.m_Commands[index]);
		}
		internal override void ProcessDown()
		{
			NCommand comm = m_Parent.m_Commands[CommandState.Hovered];
			if (comm is NControlHostCommand)
			{
				((NControlHostCommand)comm).OnKeyDown(Keys.Down);
				return;
			}
			
			// retrieve the command
			if (comm == null)
				return;

			// With false, the test only asks whether the command has a drop-down part; the pointer
			// position is not used.
			if (!comm.ShouldDropDown(Point.Empty, false))
				return;

			m_Parent.SetCommandState(comm, CommandState.DroppedDown);
			SelectCommand(comm.m_Commands[0]);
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
				// The loop ends before the click so the command runs outside it.
				NToolbar tb = comm.m_Parent as NToolbar;
				tb.ExitLoop();
				comm.PerformClick();
			}
		}
		internal override void ProcessEscape()
		{
			NToolbar tb = m_Parent as NToolbar;
			tb.ExitLoop();
		}
	}
	#endregion
}

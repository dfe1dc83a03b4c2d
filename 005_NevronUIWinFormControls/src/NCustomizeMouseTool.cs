/*
 * Handles mouse presses and moves on a command parent while its commands are being customized. A
 * press on a customizable command selects it, opens it if it has child commands, and records it as
 * the drag candidate; a press anywhere else closes menus or ends the hook loop. OnMouseMove starts
 * a drag-drop of that command once the pointer leaves a small square around the press point, and
 * ExitDragDrop clears its selection afterwards. m_bMouseDown and m_MouseDownPoint link OnMouseDown
 * to OnMouseMove, and m_DragCommand links both to ExitDragDrop.
 */
using System;
using System.Collections;
using System.Drawing;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Windows.Forms;
using System.Windows.Forms.Design;

namespace Nevron.UI.WinForm.Controls
{
	#region NMouseTool
	/// <summary>
	/// Represents a class that provides mouse functionality for a command parent.
	/// </summary>
	internal class NCustomizeMouseTool
	{
		#region Constructors

		/// <summary>
		/// NMouseTool's constructor type 0.
		/// </summary>
		/// <param name="parent"></param>
		internal NCustomizeMouseTool(NCommandParent parent)
		{
			m_Parent = parent;

			// With a threshold of 1 the dead zone in OnMouseMove is the 2x2 rectangle starting at
			// (downX - 1, downY - 1); Rectangle.Contains excludes its right and bottom edges, so
			// moving one pixel right or down starts a drag while one pixel left or up does not.
			m_DragThreshold = 1;
		}
		#endregion

		#region Internl Methods

		/// <summary>
		/// Called when the mouse is down.
		/// </summary>
		/// <param name="e"></param>
		/// <returns></returns>
		internal bool OnMouseDown(MouseEventArgs e)
		{
			Point pt = new Point(e.X, e.Y);

			NCommand Command = m_Parent.m_Commands[pt];

			// A press on empty space or on a non-customizable command closes menus through the
			// manager, or else exits the hook loop, and returns false.
			if((Command == null) || !Command.m_Properties.m_bCustomizable)
			{
				if(m_Parent.m_Manager != null)
				{
					m_Parent.m_Manager.CloseMenus(true);
				}
				else if(m_Parent is INHookProvider)
				{
					INHookProvider Provider = (INHookProvider)m_Parent;
					Provider.ExitLoop();
				}

				m_bMouseDown = false;

				return false;
			}

			m_bMouseDown = true;
			m_MouseDownPoint = pt;
			Command.m_bSelected = true;
			m_DragCommand = Command;

			if(m_Parent.m_Manager != null)
				m_Parent.m_Manager.SelectCommand(Command);

			m_Parent.Invalidate(Command.m_VisualState.m_Bounds, true);
			// Update repaints the invalidated bounds at once, before the command's state changes
			// below.
			m_Parent.Update();

			// An enabled command with children drops down; a leaf instead closes any other
			// dropped-down command, so at most one stays open.
			if(Command.m_Commands.Count > 0)
			{
				if(Command.m_bEnabled)
					m_Parent.SetCommandState(Command, CommandState.DroppedDown);
			}
			else
			{
				NCommand Dropped = m_Parent.m_Commands[CommandState.DroppedDown];
		
				if((Dropped != null) && (Dropped != Command))
					m_Parent.ClearDropped(Dropped);
			}

			SelectComponent(Command);

			return true;
		}
		/// <summary>
		/// Called when the mouse is moving.
		/// </summary>
		/// <param name="e"></param>
		/// <returns></returns>
		internal bool OnMouseMove(MouseEventArgs e)
		{
			if((m_bMouseDown == false))
				return false;
			
			if(m_Parent.m_bDesignMode)
				return false;
				
			Rectangle ThresholdRect = new Rectangle(m_MouseDownPoint.X - m_DragThreshold, m_MouseDownPoint.Y - m_DragThreshold, m_DragThreshold * 2, m_DragThreshold * 2);
	
			if(ThresholdRect.Contains(new Point(e.X, e.Y)))
				return false;

			NCommand Command = m_Parent.m_Commands[CommandState.DroppedDown];
		
			if(Command != null)
				m_Parent.ClearDropped(Command);

			// DoDragDrop does not return until the drop ends, so m_bMouseDown is cleared only
			// after the whole operation.
			m_Parent.DoDragDrop(m_DragCommand, DragDropEffects.Move | DragDropEffects.Copy);

			m_bMouseDown = false;

			return true;
		}		
		/// <summary>
		/// Selects the specified component in the designer, if any.
		/// </summary>
		/// <param name="component">component to select</param>
		internal void SelectComponent(Component component)
		{
			// Selection is pushed to the designer only in design mode and only when the top-level
			// parent supplies an ISelectionService.
			if(!m_Parent.m_bDesignMode)
				return;
				
			NCommandParent TopLevelParent = m_Parent.TopLevelParent;

			if(TopLevelParent == null)
				return;

			ISelectionService SelService = TopLevelParent.RequestDependentService(typeof(ISelectionService)) as ISelectionService;

			if(SelService == null)
				return;

			ArrayList Comp = new ArrayList();
			Comp.Add(component);

			// Set the selection.
			SelService.SetSelectedComponents(Comp, SelectionTypes.Replace);
		}
		/// <summary>
		/// Exits drag and drop.
		/// </summary>
		internal void ExitDragDrop()
		{
			if(m_DragCommand == null)
				return;
				
			m_DragCommand.m_bSelected = false;

			// A dropped-down command is closed through ClearDropped; otherwise only its bounds are
			// repainted to remove the selection look.
			if(m_DragCommand.m_VisualState.m_State == CommandState.DroppedDown)
				m_Parent.ClearDropped(m_DragCommand);
			else
				m_Parent.Invalidate(m_DragCommand.m_VisualState.m_Bounds, true);
		}


		#endregion

		#region Internal Fields
		
		[NonSerialized]
		internal NCommandParent    m_Parent;
		//Threshhold for drag and drop
		[NonSerialized]
		internal int m_DragThreshold;
		[NonSerialized]
		internal NCommand			m_DragCommand;
		[NonSerialized]
		internal bool m_bMouseDown;
		[NonSerialized]
		internal Point m_MouseDownPoint;
		#endregion
	}
	#endregion
}

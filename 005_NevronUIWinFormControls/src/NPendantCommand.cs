/*
 * Manages a toolbar's overflow button (the "pendant"), which marks the commands that don't fit
 * along the toolbar and offers a drop-down of toolbar options. Update lays out the overflow first,
 * then sets the button's bounds, then rebuilds its outline path. Opening the menu fills two
 * submenus: one holds checkable copies of the customizable commands and the other holds clones of
 * the commands listed as hidden. Closing the menu disposes and clears both submenus, so each
 * opening builds them fresh. Handlers on the copies feed visibility changes back to the original
 * commands through the m_Source link.
 */
using System;
using System.Drawing;
using System.Drawing.Imaging;
using System.Collections;
using System.Windows.Forms;
using System.Drawing.Drawing2D;
using System.ComponentModel.Design;
using System.ComponentModel.Design.Serialization;

using System.CodeDom;

using Nevron.Utility;

namespace Nevron.UI.WinForm.Controls
{
	[DesignerSerializer(typeof(NDummySerializer), typeof(CodeDomSerializer))]
	internal class NPendantCommand : NCommand
	{
		#region Constructors

		internal NPendantCommand()
		{
			// The pendant is a fixed system item: no arrow, not selectable, not customizable, and
			// its menu stays open after clicks.
			m_Properties.m_ShowArrow = ShowArrowStyle.Never;
			m_Kind = LoadType.Pendant;
			m_Properties.m_bAutoClose = false;
			m_Properties.m_bSelectable = false;
			m_bSystemCommand = true;
			m_Properties.m_bCustomizable = false;
			m_Path = new GraphicsPath();
			// Init adds the three fixed submenu entries; the per-toolbar entries under them are
			// added only while the menu is open.
			Init();
        }

        #endregion

        #region Fields

        /// <summary>
        /// These three commands are permanent children of this pendant's menu, and they hold the
        /// per-opening entries in their own m_Commands lists.
        /// </summary>
        [NonSerialized]
        internal NCommand m_AddRemoveCommand;
        [NonSerialized]
        internal NCommand m_HiddenCommand;
        [NonSerialized]
        internal NCommand m_CustomizeCommand;
        internal GraphicsPath m_Path;
        /// <summary>
        /// Set by Update_Horizontal and Update_Vertical when at least one command was pushed out
        /// for lack of room.
        /// </summary>
        internal bool m_bHasOverflow;
        #endregion

        #region Overrides

        protected internal override void OnPaint(Graphics g)
        {
            m_Parent.m_Renderer.DrawChevron(g, this);
        }

        protected internal override void ShowMenu(bool animate)
        {
            // Both submenus must be filled before base.ShowMenu builds the window; CloseMenu
            // empties them again afterwards.
            Update_Context();
            UpdateHiddenCommands();

            if (m_Parent.m_Manager != null)
            {
                // Without a manager the Customize entry keeps whatever enabled state it already
                // had.
                m_CustomizeCommand.m_bEnabled = m_Parent.m_Manager.m_bAllowCustomize;
            }

            base.ShowMenu(animate);
        }

        protected internal override NMenuWindow CreateMenu()
        {
            NMenuWindow menu = base.CreateMenu();

            // The cast result is used without a null check, so this assumes the parent is an
            // NDockingToolbar.
            NDockingToolbar dt = m_Parent as NDockingToolbar;

            // A toolbar whose dock style is None is floating, and the menu window is flagged to
            // match.
            menu.m_bFloating = dt.m_DockStyle == DockStyle.None;

            return menu;
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (m_Path != null)
                    m_Path.Dispose();

            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Undoes what ShowMenu added. Each entry is disposed, from last to first, and the lists
        /// are cleared afterwards, so nothing is left over for the next opening.
        /// </summary>
        protected internal override void CloseMenu()
        {
            base.CloseMenu();

            int count = m_AddRemoveCommand.m_Commands.Count;

            for (int i = count - 1; i >= 0; i--)
            {
                m_AddRemoveCommand.m_Commands[i].Dispose();
            }

            count = m_HiddenCommand.m_Commands.Count;

            for (int i = count - 1; i >= 0; i--)
            {
                m_HiddenCommand.m_Commands[i].Dispose();
            }

            m_AddRemoveCommand.m_Commands.Clear();
            m_HiddenCommand.m_Commands.Clear();

        }
        /// <summary>
        /// The point argument is ignored: the pendant's position always comes from GetBounds, which
        /// pins it to an edge of the toolbar.
        /// </summary>
        protected internal override void SetLocation(Point pt)
        {
            m_VisualState.m_Bounds = GetBounds();
        }

        #endregion

        #region Update_Layout

        protected internal override string GetTooltip()
        {
            return "Toolbar Options";
        }

        /// <summary>
        /// Walks the default commands left to right, adding up their widths from a start of 1
        /// pixel, or 1 plus GRIPPER_SIZE when a gripper is shown. Hidden commands don't advance
        /// i_X, so a narrower command later in the list can still fit after a wider one overflowed.
        /// </summary>
        internal void Update_Horizontal()
        {
            ArrayList commands = m_Parent.m_Commands.GetCommands(LoadType.Default, true);

            int i_CommandCount = commands.Count;
            m_bHasOverflow = false;

            NCommand command;
            Rectangle bounds;
            int i_X = 1;

            if (m_Parent.m_bShowGripper)
                i_X += NCommandConstants.GRIPPER_SIZE;


            for (int i = 0; i < i_CommandCount; i++)
            {
                command = commands[i] as NCommand;

                // Commands that are not customizable, or that the user switched off, are left out
                // of the running total, and their overflow flag is left as it was.
                if (command.m_Properties.m_bCustomizable == false || command.m_Properties.m_bVisible == false)
                    continue;

                bounds = command.m_VisualState.m_Bounds;

                // Each group start reserves a 6-pixel gap for the separator before the fit test.
                if (command.m_Properties.m_bBeginGroup)
                    i_X += 6;

                // The limit keeps room for the pendant plus 2 pixels. Example: toolbar width 200
                // and pendant width 12 give a limit of 186, so a 23-pixel command at i_X 170 ends
                // at 193 and overflows. Update calls this before SetLocation, so the pendant width
                // used is the one from the previous update.
                if ((i_X + bounds.Width > m_Parent.Width - m_VisualState.m_Bounds.Width - 2))
                {
                    command.m_VisualState.m_bHiddenOverflow = true;
                    command.SetVisibility(false, false);
                    m_bHasOverflow = true;
                    continue;
                }

                command.m_VisualState.m_bHiddenOverflow = false;
                command.SetVisibility(command.m_Properties.m_bVisible, false);

                if (command.m_VisualState.m_bVisible)
                    i_X += bounds.Width;
            }
        }

        /// <summary>
        /// Same algorithm as Update_Horizontal, using heights and the toolbar height in place of
        /// widths.
        /// </summary>
        internal void Update_Vertical()
        {
            ArrayList commands = m_Parent.m_Commands.GetCommands(LoadType.Default, true);

            int i_CommandCount = commands.Count;
            m_bHasOverflow = false;

            NCommand command;
            Rectangle bounds;
            int i_Y = 1;

            if (m_Parent.m_bShowGripper)
                i_Y += NCommandConstants.GRIPPER_SIZE;


            for (int i = 0; i < i_CommandCount; i++)
            {
                command = commands[i] as NCommand;

                if (command.m_Properties.m_bCustomizable == false || command.m_Properties.m_bVisible == false)
                    continue;

                bounds = command.m_VisualState.m_Bounds;

                if (command.m_Properties.m_bBeginGroup)
                    i_Y += 6;

                if ((i_Y + bounds.Height > m_Parent.Height - m_VisualState.m_Bounds.Height - 2))
                {
                    command.m_VisualState.m_bHiddenOverflow = true;
                    command.SetVisibility(false, false);
                    m_bHasOverflow = true;
                    continue;
                }

                command.m_VisualState.m_bHiddenOverflow = false;
                command.SetVisibility(command.m_Properties.m_bVisible, false);

                if (command.m_VisualState.m_bVisible)
                    i_Y += bounds.Height;
            }
        }

        /// <summary>
        /// While the parent's suspend count is nonzero the whole update is skipped. Layouts other
        /// than the two single-row or single-column ones skip the overflow pass but still get their
        /// bounds and path refreshed.
        /// </summary>
        internal void Update()
        {
            if (m_Parent.m_nSuspendCount != 0)
                return;

            switch (m_Parent.m_CommandLayout)
            {
                case CommandLayout.HorizontalSingleRow:
                    Update_Horizontal();
                    break;

                case CommandLayout.VerticalSingleColumn:
                    Update_Vertical();
                    break;
            }

            // Bounds must be set before UpdatePath, because the outline is built from
            // m_VisualState.m_Bounds.
            SetLocation(Point.Empty);
            UpdatePath();
        }

        #endregion

        #region Init

        internal void Init()
        {
            m_AddRemoveCommand = new NCommand();
            m_AddRemoveCommand.m_Properties.m_sText = "&Add/Remove Commands";
            m_AddRemoveCommand.m_Properties.m_bAutoClose = false;
            m_Commands.Add(m_AddRemoveCommand);

            m_HiddenCommand = new NCommand();
            m_HiddenCommand.m_Properties.m_sText = "&Hidden Commands";
            m_HiddenCommand.m_Properties.m_bAutoClose = false;
            m_Commands.Add(m_HiddenCommand);

            m_CustomizeCommand = new NCommand();
            m_CustomizeCommand.m_Properties.m_sText = "&Customize...";
            m_CustomizeCommand.m_Properties.m_bBeginGroup = true;
            m_CustomizeCommand.m_Properties.m_bAutoClose = false;
            m_CustomizeCommand.Click += new CommandEventHandler(OnCustomize);
            m_Commands.Add(m_CustomizeCommand);
        }
        internal void Update_Context()
        {
            // Builds one checkable copy per customizable default command for the Add/Remove
            // submenu.
            ArrayList commands = m_Parent.m_Commands.GetCommands(LoadType.Default, true);

            int i_CommandCount = commands.Count;

            NCommand command, copy;

            for (int i = 0; i < i_CommandCount; i++)
            {
                command = commands[i] as NCommand;

                if (command.m_Properties.m_bCustomizable == false)
                    continue;

                copy = new NCommand(command.m_Properties);

                // The copy itself is always shown; the original's visibility is shown through its
                // check mark.
                copy.m_Properties.m_bVisible = true;
                // Ampersands are removed so the original's access-key markers appear as plain text
                // in the list.
                copy.m_Properties.m_sText = copy.m_Properties.m_sText.Replace("&", "");
                copy.m_bChecked = command.m_Properties.m_bVisible;

                // OnToggleVisibility reads m_Source to find the toolbar command that a click
                // should show or hide.
                copy.m_Properties.m_Source = command;
                copy.m_Properties.m_Style = CommandStyle.ImageAndText;
                copy.m_Properties.m_DropDownBehaviour = DropDownBehaviour.NeverDropDown;

                copy.m_Properties.m_bAutoClose = false;

                copy.m_Properties.m_ShowArrow = ShowArrowStyle.Default;

                copy.m_VisualState.m_Style = CommandStyle.ImageAndText;
                copy.m_Properties.m_bCustomizable = false;

                copy.Click += new CommandEventHandler(OnToggleVisibility);

                m_AddRemoveCommand.m_Commands.Add(copy);
            }
            // The Reset entry is added after the command copies and starts a new group, so it
            // appears below them with a separator.
            if (m_Parent.m_bAllowReset)
            {
                copy = new NCommand();
                copy.m_Properties.m_bBeginGroup = true;
                copy.m_Properties.m_sText = "&Reset Toolbar";
                copy.Click += new CommandEventHandler(OnReset);
                m_AddRemoveCommand.m_Commands.Add(copy);
            }
        }

        internal void UpdateHiddenCommands()
        {
            if (m_Parent == null)
                return;

            // Wrapping and max-width layouts never push commands into overflow, so their flags are
            // cleared and the Hidden submenu is disabled.
            switch (m_Parent.m_CommandLayout)
            {
                case CommandLayout.HorizontalWrapping:
                case CommandLayout.VerticalMaxWidth:
                case CommandLayout.VerticalWrapping:
                    CleanOuterContainer();
                    return;

                case CommandLayout.HorizontalSingleRow:
                    // The overflow pass is rerun here so the hidden flags match the toolbar's
                    // current size before the clones are made.
                    Update_Horizontal();
                    break;

                case CommandLayout.VerticalSingleColumn:
                    Update_Vertical();
                    break;
            }

            ArrayList commands = m_Parent.m_Commands.CreateList();
            int i_Count = commands.Count;

            NCommand command, copy;

            for (int i = 0; i < i_Count; i++)
            {
                command = commands[i] as NCommand;

                // Clones are shown with image and text and cannot be dragged out of the menu.
                copy = command.CloneForPendant(command);
                copy.m_Properties.m_Style = CommandStyle.ImageAndText;
                copy.m_VisualState.m_Style = CommandStyle.ImageAndText;
                copy.m_bDraggable = false;
                m_HiddenCommand.m_Commands.Add(copy);
            }

            // With no clones the Hidden Commands entry is greyed out rather than removed.
            m_HiddenCommand.m_bEnabled = m_HiddenCommand.m_Commands.Count > 0;
        }

        #endregion

        #region Launch_Clean
        internal void OuterContainerShow()
        {
            // Clears the overflow flag on every command returned by CreateList.
            ArrayList commands = m_Parent.m_Commands.CreateList();
            int i_Count = commands.Count;
        
            NCommand command;

			for(int i = 0; i < i_Count; i++)
			{
				command = commands[i] as NCommand;	
				command.m_VisualState.m_bHiddenOverflow = false;	
			}

            m_Properties.m_sText = "6";
        }

		// Rebuilds the list of hidden items
        internal void OuterContainerHide()
        {
            // Disposes the current clones from last to first, then rebuilds the list so it matches
            // the toolbar's present state.
            for (int i = m_HiddenCommand.m_Commands.Count - 1; i >= 0; i--)
			{
				NCommand command = m_HiddenCommand.m_Commands[i];
				command.Dispose();
			}

            m_HiddenCommand.m_Commands.Clear();
           
            UpdateHiddenCommands();
            // Only the Hidden Commands entry's area on its parent is repainted.
            m_HiddenCommand.m_Parent.Invalidate(m_HiddenCommand.m_VisualState.m_Bounds);
        }

        internal void CleanOuterContainer()
        {
            // Walks the parent's full command collection by index rather than a filtered list, so
            // every command's overflow flag is reset.
            int i_Count = m_Parent.m_Commands.Count;

            NCommand command;

            for (int i = 0; i < i_Count; i++)
            {
                command = m_Parent.m_Commands[i];
                command.m_VisualState.m_bHiddenOverflow = false;
            }

            m_HiddenCommand.m_bEnabled = false;
        }
        
		// Returns the Bounds of the Corner
        protected internal virtual Rectangle GetBounds()
        {
            // Returns a 12-pixel strip at the far end of a docked toolbar, or a caption-sized
            // square when the toolbar floats. Example: a top-docked client area of 300x26 gives
            // (288, 0, 12, 26).
            NDockingToolbar dt = m_Parent as NDockingToolbar;

            if (dt == null)
                return Rectangle.Empty;

            Rectangle clientRect = dt.ClientRectangle;

            switch (dt.m_DockStyle)
            {
                case DockStyle.Top:
                case DockStyle.Bottom:
                    return new Rectangle(clientRect.Width - 12, 0, 12, clientRect.Height);

                case DockStyle.Left:
                case DockStyle.Right:
                    return new Rectangle(0, clientRect.Height - 12, clientRect.Width, 12);

                // Floating example: caption height 18 gives a 17x17 square, and a client width of
                // 150 with a 20-wide caption command puts it at x = 150 - 17 - 20 = 113, y = 1.
                case DockStyle.None:
                    int i_Width = m_Parent.m_iCaptionHeight - 1;
                    int i_X = clientRect.Width - i_Width;

                    NCommand caption = m_Parent.m_Commands[LoadType.Caption];

                    if (caption != null)
                        i_X -= caption.m_VisualState.m_Bounds.Width;
                    else
                        i_X -= 1;

                    return new Rectangle(i_X, 1, i_Width, i_Width);

            }

            return Rectangle.Empty;
        }
		// Checks if the toolbar is floating
        internal bool IsFloating()
        {
            NDockingToolbar dt = m_Parent as NDockingToolbar;
    		
    		return (dt.m_DockStyle == DockStyle.None);
        }
		// A floating toolbar draws the pendant as a simple drop-down button in its caption
        internal bool IsSimple()
        {
            return IsFloating();
        }
		// Whether some commands did not fit and are listed in the pendant's menu
        internal bool HasHiddenCommands
        {
            get
            {
                return m_bHasOverflow;
            }
        }
		// Checks if the Parent control is Vertical
        internal bool IsVertical()
        {
            NDockingToolbar dt = m_Parent as NDockingToolbar;
    		
            return (dt.m_DockStyle == DockStyle.Left || dt.m_DockStyle == DockStyle.Right);
        }

        /// <summary>
        /// Rebuilds the outline from m_VisualState.m_Bounds, so SetLocation has to run first. The
        /// vertical shape has a slanted notch along its top edge, and the horizontal shape has a
        /// pinched left edge.
        /// </summary>
        protected internal virtual void UpdatePath()
        {
            if (m_Parent == null)
                return;

            try
            {
                Rectangle rect = m_VisualState.m_Bounds;

                bool vertical = IsVertical();

                // Reset clears the previous outline so the segments don't pile up across updates.
                m_Path.Reset();

                if (vertical)
                {
                    m_Path.AddLine(rect.Left, rect.Top, rect.Left, rect.Bottom);
                    m_Path.AddLine(rect.Left, rect.Bottom, rect.Right, rect.Bottom);
                    m_Path.AddLine(rect.Right, rect.Bottom, rect.Right, rect.Top);
                    m_Path.AddLine(rect.Right, rect.Top, rect.Right - 4, rect.Top + 2);
                    m_Path.AddLine(rect.Right - 4, rect.Top + 2, rect.Left + 2, rect.Top + 2);
                    m_Path.AddLine(rect.Left + 2, rect.Top + 2, rect.Left, rect.Top);
                }
                else
                {
                    m_Path.AddLine(rect.Left, rect.Top, rect.Left + 1, rect.Top + 2);
                    m_Path.AddLine(rect.Left + 1, rect.Top + 2, rect.Left + 1, rect.Bottom - 3);
                    m_Path.AddLine(rect.Left + 1, rect.Bottom - 4, rect.Left - 1, rect.Bottom);
                    m_Path.AddLine(rect.Left, rect.Bottom, rect.Right, rect.Bottom);
                    m_Path.AddLine(rect.Right, rect.Bottom, rect.Right, rect.Top);
                    m_Path.AddLine(rect.Right, rect.Top, rect.Left, rect.Top);
                }
            }
            catch
            {
            }
        }

        #endregion

        #region Private

        private void OnCustomize(object sender, CommandEventArgs e)
        {
            // With no manager attached, clicking Customize does nothing.
            if (m_Parent.m_Manager == null)
                return;
            m_Parent.m_Manager.ShowEditor();
        }

        private void OnLinkedClick(object sender, CommandEventArgs e)
        {
            NCommand command = e.Command.m_Properties.m_Source as NCommand;

            command.PerformClick();
        }

        private void OnToggleVisibility(object sender, CommandEventArgs e)
        {
            NCommand copy = e.Command;
            NCommand command = copy.m_Properties.m_Source as NCommand;
            
            if (command == null)
                return;
            
            // The check mark is flipped first, and the original command's visibility then follows
            // the new check state.
            copy.Checked = !copy.Checked;

            if (copy.m_bChecked)
                command.m_Properties.m_bVisible = true;
            else
            {
                command.m_Properties.m_bVisible = false;
                // A command the user hides is no longer counted as overflow, so it does not show
                // up in the Hidden Commands list.
                command.m_VisualState.m_bHiddenOverflow = false;
            }

            command.SetVisibility(command.m_Properties.m_bVisible, true);

            // The toolbar layout is refreshed before OuterContainerHide, so the rebuilt hidden
            // list reflects the new visibility.
            m_Parent.UpdateCommands(true, true);
            OuterContainerHide();
        }

        private void OnReset(object sender, CommandEventArgs e)
        {
            m_Parent.Reset(true);
        }
        #endregion
    }
}

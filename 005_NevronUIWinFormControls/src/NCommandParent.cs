namespace Nevron.UI.WinForm.Controls
{
	#region Imports
	using System;
	using System.Collections;
	using System.Drawing;
	using System.ComponentModel;
	using System.ComponentModel.Design;
	using System.Windows.Forms;
	using System.Drawing.Design;
	using System.Drawing.Drawing2D;
	using System.Security.Permissions;
    using Nevron.Utility;
	#endregion
	
	/// <summary>
	/// Base class for NToolbar and NPopupToolbar.
	/// </summary>
    [ToolboxItem(false)]
    public abstract partial class NCommandParent : Control, 
        INImageListProvider, INRendererProvider, INPaletteProvider, INCommandCollection
    {
        #region Constructors
        /// <summary>
        /// Constructor used to create embedded parents. Embeded parents are parents 
        /// which are part of control like NMenu.
        /// </summary>
        /// <param name="manager"></param>
        public NCommandParent(NCommandBarsManager manager) : this ()
        {
           m_Manager = manager;
        }
        /// <summary>
        /// Simple non-parameters constructor.
        /// </summary>
        public NCommandParent() : base()
        {
            ///Check for #B license
			LicenseManager.IsValid(this.GetType());

            this.InitDefault();
            
            this.SetStyle(ControlStyles.UserPaint, true);
            this.SetStyle(ControlStyles.OptimizedDoubleBuffer, true);
            this.SetStyle(ControlStyles.DoubleBuffer, true);
            this.SetStyle(ControlStyles.ResizeRedraw, true);
            this.SetStyle(ControlStyles.SupportsTransparentBackColor, true);
            
            m_Timer = new Timer();
            m_Timer.Interval = NUIManager.MenuOptions.DropDownDelay ;
            m_Timer.Tick += new EventHandler(this.OnTimer);

            m_iInternalState = 0;
        }
		#endregion
		
		#region Methods

        #region Public
        /// <summary>
        /// Gets all the commands used in this command parent. Note that this method will
        /// not return hidden commands.
        /// </summary>
        /// <returns></returns>
        public ArrayList GetCommands()
        {
			return this.GetCommands(false);
        }
        /// <summary>
        /// Gets all the commands used in this command parent. Note that this method will
        /// not return hidden commands.
        /// </summary>
        /// <returns></returns>
        public ArrayList GetCommands(bool visibleOnly)
        {
            // Returns null rather than an empty list when this parent holds no command collection,
            // which CreateCommandsCore allows.
            if(m_Commands == null)
                return null;
            ArrayList list = new ArrayList();
            NCommand command;
            int count = m_Commands.Count;
            LoadType meaning = LoadType.Default;
            for(int i = 0 ; i < count ; i++)
            {
                command = m_Commands[i];
                // Only entries whose meaning shares a bit with LoadType.Default
                // are listed; entries of other meanings and their children are left out.
                if((command.m_Kind & meaning) == 0)
                    continue;
                // In visible-only mode a command is skipped when m_bHidden is false or it has no
                // parent, so m_bHidden set to true is what marks a command as shown.
                if(visibleOnly && (!command.m_VisualState.m_bVisible || command.m_Parent == null))
                    continue;
                list.Add(command);
				if(command.m_Commands.Count == 0)
					continue;
				// In visible-only mode the children of a command are listed only while it is
				// dropped down, so closed sub-menus add nothing.
				if(visibleOnly && command.m_VisualState.m_State != CommandState.DroppedDown)
					continue;
				list.AddRange(GetCommands(command, visibleOnly));
            }
            return list;
        }
		/// <summary>
		/// Walks the children of one command with the same filters as the public overload and
		/// recurses into their own children, giving a depth-first flat list. An empty list comes
		/// back when the command has no children.
		/// </summary>
		private ArrayList GetCommands(NCommand parent, bool visibleOnly)
		{
			ArrayList list = new ArrayList();
			if(parent.m_Commands.Count == 0)
				return list;
			NCommand command;
			int count = parent.m_Commands.Count;
            LoadType meaning = LoadType.Default;
			for(int i = 0 ; i < count ; i++)
			{
				command = parent.m_Commands[i];
                if((command.m_Kind & meaning) == 0)
                    continue;
				if(visibleOnly && (!command.m_VisualState.m_bVisible || command.m_Parent == null))
					continue;
				list.Add(command);
				if(command.m_Commands.Count == 0)
					continue;
				if(visibleOnly && command.m_VisualState.m_State != CommandState.DroppedDown)
					continue;
				list.AddRange(GetCommands(command, visibleOnly));
			}
			return list;
		}
        /// <summary>
        /// Applies the CommandStyle and image list to the commands.
        /// </summary>
        /// <param name="comm"></param>
        public virtual void ApplyStyle(NCommand comm)
        {
            //apply style
            if(comm.m_Properties.m_Style == CommandStyle.Default)
                comm.m_VisualState.m_Style = m_CommandStyle;
            else
                comm.m_VisualState.m_Style = comm.m_Properties.m_Style;
            
            //apply image list
            if(comm.m_Properties.m_ImageList == null)
                comm.m_Properties.m_ImageList = m_ImageList; 
        }
        /// <summary>
        /// Checks whether the parameters specified will be accepted for property change.
        /// </summary>
        /// <param name="propName">The name of the property which will be changed.</param>
        /// <param name="value">The new value for the property.</param>
        /// <returns></returns>
        public virtual bool CanAcceptPropertyChange(string propName, object value)
        {
            return true;
        }
        /// <summary>
        /// Handles shortcuts.
        /// </summary>
        public virtual bool ProcessShortcut(KeyEventArgs e)
        {
            
            if(m_Commands == null || m_Commands.Count == 0)
                return false;
            NCommand comm, result;
			int count = m_Commands.Count;
			for(int i = 0 ; i < count ; i++)
			{
				comm = m_Commands[i];
				// Only commands that are enabled and visible take part at the top level. Nested
				// commands found by the private overload are not checked for these flags.
				if(!comm.m_bEnabled || !comm.m_VisualState.m_bVisible)
					continue;
				// A shortcut matches only when both the key and the modifier set are equal; the
				// first match in collection order wins and is clicked.
				if(comm.m_Properties.m_Shortcut.m_Key == e.KeyCode && comm.m_Properties.m_Shortcut.m_Modifier == e.Modifiers)
				{
					comm.PerformClick();
					return true;
				}
				if(comm.m_Commands.Count == 0)
					continue;
				// Searches the sub-tree of this command depth-first; a nested match is clicked and
				// ends the search just like a top-level match.
				result = this.ProcessShortcut(e, comm);
				if(result == null)
					continue;
				result.PerformClick();
				return true;
			}
            return false;
        }
        /// <summary>
        /// Resets the state of the parent. After resetting command prameters are restored to
        /// their default values, and commands are restored to their default range if one
        /// is specified. Note that this method will throw a confirmation dialog before
        /// resetting the parent if the showConfirm parameter is true.
        /// </summary>
        /// <param name="showConfirm">Whether to show a dialog box asking for confirmation.</param>
		public virtual void Reset(bool showConfirm)
		{
			if(!m_bAllowReset)
				return;
            if(showConfirm)
            {
			    DialogResult result = MessageBox.Show("Are you sure you want to reset the state of the \"" + this.Text + 
				    "\" command parent?", "Nevron CommandBars", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Exclamation);
			    if(result != DialogResult.Yes)
				    return;
            }
			// Without a default range or a manager there is nothing to rebuild from, so reset only
			// restores each command's visibility from its style.
			if(m_iDefaultRangeID == -1 || m_Manager == null)
			{
				foreach(NCommand comm in m_Commands)
					comm.SetVisibility(comm.m_Properties.m_bVisible, false);
				this.UpdateCommands(true, true);
				return;
			}

			// Suspending here makes OnAfterInsertCommand and OnAfterRemoveCommand return early, so
			// the disposals and additions below do not each trigger a measure and arrange.
			this.Suspend = true;
			// The default command is taken out before the loop so it is not disposed with the
			// others.
			m_Commands.Remove(this.m_comDefaultCommand);
			int count = m_Commands.Count;
			//remove all commands managed by the bars manager
			for(int i = count - 1 ; i >= 0 ; i--)
				m_Commands[i].Dispose();
			ArrayList contexts = m_Manager.m_CommandManager.GetContextsByRangeID(m_iDefaultRangeID, true);
			NCommandContext context;
			NCommand temp;
			int tCount = contexts.Count;
			for(int i = 0 ; i < tCount ; i++)
			{
				context = contexts[i] as NCommandContext;
				// Only top-level contexts become commands here; nested contexts are not added by
				// this loop.
				if(!context.IsTopLevel)
					continue;
				temp = NCommand.FromContext(context);
				m_Commands.Add(temp);
				this.ApplyStyle(temp);
			}
			this.UpdateAfterReset();
			// Suspend must be released before UpdateCommands, which does nothing while the suspend
			// count is non-zero.
			this.Suspend = false;
			this.UpdateCommands(true, true);
		}
        /// <summary>
        /// Checks all the comands to see which are changed and refreshes only the changed commands.
        /// This will not measure the commands, and this will preserve commands states from 
        /// Pressed through Hot.
        /// </summary>
        public virtual void SmartRefresh()
        {
            if(m_Commands == null)
                return;
            int  nCount = m_Commands.Count;
            NCommand comm;

            Rectangle changed = Rectangle.Empty;
            int changeCount = 0;

            NCommandUIState state = NCommandUIState.Empty;
            LoadType meaning = LoadType.Default;
            for(int i = 0 ; i < nCount ; i++)
            {
                comm = m_Commands[i];
                //skip false commands
                if((comm.m_Kind & meaning) == 0 || !comm.m_VisualState.m_bVisible)
					continue;
                state.Reset();
                // When the style hint holds another NCommand, the UI state is queried on behalf of
                // that command and its context.
                state.Command = (comm.m_Properties.m_Source is NCommand) ? (NCommand)comm.m_Properties.m_Source : comm;
                state.Context = state.Command.m_Context;
				comm.OnQueryUIState(ref state);
                
                if(!state.Changed)
                    continue;
                // The first changed command sets the area and each later one grows it by union, so
                // one invalidation covers all changes. For example, changes at (0,0,20,20) and
                // (40,0,20,20) repaint (0,0,60,20).
                changed = (changeCount == 0) ? comm.m_VisualState.m_Bounds : Rectangle.Union(changed, comm.m_VisualState.m_Bounds);
                changeCount++;
            }
            if(changeCount == 0)
                return;
            this.Invalidate(changed, true);
            // Update forces the repaint to happen now instead of waiting for the message queue.
            this.Update();
        }
        /// <summary>
        /// Updates all command objects based on their properties and current state.
        /// </summary>
        /// <param name="measure">Indicates whether the commands should be measured.</param>
        /// <param name="refresh">Indicates whether the control should be invalidated.</param>
        public virtual void UpdateCommands(bool measure, bool refresh)
		{
            // Updates are skipped while disposing or while suspended; callers that suspend must
            // call this again after resuming.
            if(m_bDisposing || m_nSuspendCount != 0)
                return;
            if(measure)
                this.MeasureCommands();
            NCommand dropped;
			CommandLayout layout = m_CommandLayout;
			// In wrapping horizontal layout the arrangement decides the rows and thus the size, so
			// arrange comes first; in other layouts the size is set first and the commands are
			// arranged inside it.
			if(layout == CommandLayout.HorizontalWrapping)
			{
				m_Layout.Arrange();
				this.SetSize();
			}
			else
			{
				this.SetSize();
				m_Layout.Arrange();
			}
			if(refresh)
				this.Invalidate(true);
            // During a command drag an open drop-down is closed and opened again so its menu
            // follows the new layout; pendant commands are left as they are.
            if(m_Manager == null || !NCommandBarsManager.m_bDragging)
                return;
            dropped = m_Commands[CommandState.DroppedDown];
            if(dropped == null || dropped.m_Kind == LoadType.Pendant)
                return;
			this.ClearDropped(dropped);
            this.SetDropped(dropped);
		}
        /// <summary>
        /// Checks whether this parent contains a given NMenuWindow.
        /// </summary>
        /// <param name="menu"></param>
        /// <returns></returns>
        public virtual bool ContainsMenu(NMenuWindow menu)
        {
            if(m_Commands.Count == 0) 
                return false;
			// Only the dropped-down command can own an open menu. The check is shallow first, then
			// delegated to the menu's own Contains for nested menus.
			NCommand hovered = m_Commands[CommandState.DroppedDown];
			if(hovered == null)
				return false;
			if(hovered.m_Menu == menu)
				return true;
			return hovered.m_Menu.Contains( menu);
        }
        /// <summary>
        /// Invalidates the command so that it will redraw. This will also invalidate its spread outside.
        /// </summary>
        /// <param name="comm"></param>
        public virtual void InvalidateCommand(NCommand comm)
        {
            if(!this.m_Commands.Contains(comm))
                return;
            Rectangle rCommand = comm.m_VisualState.m_Bounds;
            this.Invalidate(rCommand, true);
        }
        #endregion

        #region Events
        /// <summary>
		/// Fired when a command hosted by this parent is clicked. Typically this event is fired only by a top level
		/// parents such as NToolbar and NContextMenu.
		/// </summary>
        [
		Description("Fired when a command hosted by this parent is clicked. Typically this event is fired only by " + 
		"a top level parents such as NToolbar and NContextMenu."),
        Category("Nevron.CommandParent")
        ]
		public event CommandEventHandler CommandClick 
        {
			add{Events.AddHandler(s_CommandClickKey , value);}
			remove{Events.RemoveHandler(s_CommandClickKey, value);}
		}
        /// <summary>
		/// Fired when a command hosted by this parent is about to display its drop-down menu. Typically this event is fired only by a top level
		/// parents such as NToolbar and NContextMenu.
		/// </summary>
        [
		Description("Fired when a command hosted by this parent is about to display its drop-down menu. Typically this event is fired only by " + 
		"a top level parents such as NToolbar and NContextMenu."),
        Category("Nevron.CommandParent")
        ]
		public event CommandEventHandler CommandPopup 
        {
			add{Events.AddHandler(s_CommandPopupKey , value);}
			remove{Events.RemoveHandler(s_CommandPopupKey, value);}
		}
        #endregion

        #region Protected
        /// <summary>
        /// Measures all the commands and saves their size to the NCommand.Bounds 
        /// property.
        /// </summary>
        protected internal virtual void MeasureCommands()
        {
            if(m_bDisposing)
                return;
            // The Graphics is created once for all measurements and released after
            // UpdateControlHosts.
            Graphics g = this.CreateGraphics();
            m_iMaxCommandWidth = 0;
            m_iMaxCommandHeight = 0;

			// The vertical text direction flag is cleared so measurement always uses horizontal
			// text.
			this.m_Renderer.m_SF.FormatFlags &= ~StringFormatFlags.DirectionVertical;
            NCommand comm;
            int iCount = m_Commands.Count;
            MeasureCommandEventArgs args = new MeasureCommandEventArgs(null,g);
            for(int i = 0 ; i < iCount ; i++)
            {
                comm = m_Commands[i];
                args.m_Command = comm;
                // Commands outside the Default meaning measure themselves. In design mode the
                // built-in measurement is always used, so user measure handlers do not run in the
                // designer.
                if((comm.m_Kind & LoadType.Default) == 0)//custom type
                    comm.OnMeasure(args);
                else if(m_bDesignMode)
					this.MeasureCommand(args);
                else if(comm.m_bOwnMeasure)
                    comm.OnMeasure(args);
                else
					this.MeasureCommand(args);
                comm.m_VisualState.m_Bounds.Size = args.m_Size;
                // The largest width and height seen are kept for the layout; they start from 0
                // each pass.
                m_iMaxCommandWidth = Math.Max(m_iMaxCommandWidth, comm.m_VisualState.m_Bounds.Width);
                m_iMaxCommandHeight = Math.Max(m_iMaxCommandHeight, comm.m_VisualState.m_Bounds.Height);
            }
            //measure control hosted in custom command types
            this.UpdateControlHosts();
            g.Dispose();
        }
        /// <summary>
        /// Measures all types of commands but custom ones. Custom commands are measured in their
        /// OnMeasure override.
        /// </summary>
        /// <param name="args"></param>
		protected internal virtual void MeasureCommand(MeasureCommandEventArgs args)
        {}
		/// <summary>
		/// If this parent hosts control host commands updates their size.
		/// </summary>
		protected virtual void UpdateControlHosts()
		{
			ArrayList list = m_Commands.GetCommands(LoadType.ControlHost, true);
            if(list.Count == 0)
                return;
			int count = list.Count;
			NControlHostCommand comm;
			for(int i = 0 ; i < count ; i++)
			{
				comm = list[i] as NControlHostCommand;
				if(comm.m_Properties.m_bVisible && comm.m_Control != null)
				{
					// In the designer a host set to Hide keeps its configured size instead of
					// being hidden or resized.
					if(this.DesignMode && comm.m_ExceedBounds == ExceedBoundsLogic.Hide)
					{
						comm.m_Control.Width = comm.m_iPrefWidth;
						comm.m_Control.Height = comm.m_iPrefHeight;
						continue;
					}
					//Fit contents or resize
					if(comm.m_ExceedBounds == ExceedBoundsLogic.None)
					{
						comm.m_Control.Width = comm.m_iPrefWidth;
						comm.m_Control.Height = comm.m_iPrefHeight;
						comm.SetVisibility(comm.m_Properties.m_bVisible, false);
						continue;
					}
					// What happens when a hosted control exceeds its bounds depends on the layout
					// direction. In vertical layouts Hide really hides it and Resize narrows it to
					// the maximum command width less 5. In horizontal layouts Hide leaves it
					// visible and Resize limits its height to the maximum command height less 5.
					switch(m_CommandLayout)
					{
                        case CommandLayout.VerticalSingleColumn:
						case CommandLayout.VerticalWrapping:
							//Hide or resize
							switch(comm.m_ExceedBounds)
							{
								case ExceedBoundsLogic.Hide:
									comm.SetVisibility(false, false);
									break;
								case ExceedBoundsLogic.Resize:
									// For example, with a maximum command width of 100 and a host
									// 120 wide, the width becomes 95; the height is the configured
									// height.
									comm.m_VisualState.m_Bounds.Width = Math.Min(m_iMaxCommandSize.Width - 5, comm.m_VisualState.m_Bounds.Width);
									comm.m_VisualState.m_Bounds.Height = comm.m_iPrefHeight;
									m_iMaxCommandWidth = Math.Max(m_iMaxCommandWidth, comm.m_VisualState.m_Bounds.Width);
									comm.m_Control.Size = comm.m_VisualState.m_Bounds.Size;
									break;
							}
							break;
						case CommandLayout.HorizontalSingleRow:
						case CommandLayout.HorizontalWrapping:
						case CommandLayout.VerticalMaxWidth:
							//Hide or resize
							switch(comm.m_ExceedBounds)
							{
								case ExceedBoundsLogic.Hide:
									comm.SetVisibility(comm.m_Properties.m_bVisible, false);
									break;
								case ExceedBoundsLogic.Resize:
									comm.m_VisualState.m_Bounds.Width = comm.m_iPrefWidth;
									comm.m_VisualState.m_Bounds.Height = Math.Min(m_iMaxCommandSize.Height - 5, comm.m_VisualState.m_Bounds.Height);
									m_iMaxCommandHeight = Math.Max(m_iMaxCommandHeight, comm.m_VisualState.m_Bounds.Height);
									comm.m_Control.Size = comm.m_VisualState.m_Bounds.Size;
									break;
							}
							break;
					}
				}
			}
		}
        /// <summary>
        /// Draws the specified command. This method is called by OnPaint but exists so custom parents can override.
        /// </summary>
        /// <param name="comm"></param>
        /// <param name="g"></param>
		protected virtual void DrawCommand(NCommand comm, Graphics g)
        {
            m_Renderer.DrawCommand(comm, g);
        }
        /// <summary>
        /// Sets the state of the command and invalidates as necessary.
        /// </summary>
        /// <param name="comm"></param>
        /// <param name="state"></param>
        protected internal virtual void SetCommandState(NCommand comm, CommandState state)
        {
            if(comm.m_VisualState.m_State == state)
                return;
            bool bWasHovered;
            bool bDesignMode;
            switch(state)
            {
                case CommandState.Hovered:
                    if(!comm.m_bEnabled)
                        return;
                    // The delay is read again on every hover, so a change to the global auto
                    // drop-down delay is picked up without recreating the parent.
                    m_Timer.Interval = NUIManager.MenuOptions.DropDownDelay ;
                    this.SetHovered(comm);
                    if(comm is NControlHostCommand)
						((NControlHostCommand)comm).OnSelect();
                    break;
                case CommandState.Pushed:
                    this.SetPushed(comm);
                    break;
                case CommandState.Default:
                    bWasHovered = (comm.m_VisualState.m_State == CommandState.Hovered);
                    this.SetDefault(comm);
                    if(bWasHovered)
                        comm.OnDeselect();
                    break;
                case CommandState.DroppedDown:
                    this.SetDropped(comm);
                    break;
                default:
                    break;
            }
            bDesignMode = false;
            // For control host commands the child controls are repainted only while the host is in
            // design mode.
            if(comm.m_Kind == LoadType.ControlHost)
                bDesignMode = ((NControlHostCommand)comm).m_bDesignMode;
            this.Invalidate(comm.m_VisualState.m_Bounds, bDesignMode);
        }
		/// <summary>
		/// Sets the size of the control based on the command views. This is invoked by UpdateCommands.
		/// </summary>
		protected internal virtual void SetSize()
		{
		}
        /// <summary>
        /// Sets the CommandLayout of the command parent and optically updates the commands.
        /// </summary>
        /// <param name="layout">New CommandLayout</param>
        /// <param name="update">Determines whether to update the commands.</param>
		protected internal virtual void SetLayout(CommandLayout layout, bool update)
		{
			m_CommandLayout = layout;
			if(update)
				this.UpdateCommands(true, true);
		}
        #endregion
        #region Private
        /// <summary>
        /// Occurs before the UpdateLayout method, and must be overrided in derived classes to set the criterion 
        /// for the supported commands.
        /// </summary>
        protected virtual void PreInit()
        {
            m_bAcceptCommandsSet = true;
        }
        /// <summary>
        /// Gets the minimum size of the control.
        /// </summary>
        /// <returns></returns>
		protected internal virtual Size GetMinSize()
		{
			return m_iMinCommandParentSize;
		}
        /// <summary>
        /// Occurs when the CommandDockManager is loaded.
        /// </summary>
		protected virtual void OnLoad()
		{
			this.UpdateCommands(true, true);
		}
        /// <summary>
        /// Checks whether this parent supports a command with the specified meaning.
        /// </summary>
        /// <param name="meaning"></param>
        /// <returns></returns>
        protected virtual bool GetCommandSupported(LoadType meaning)
        {
            return true;
        }
        /// <summary>
        /// Frees all reources associated with this toolbar.
        /// </summary>
		protected virtual void PerformDispose()
        {
            // Setting this flag first makes UpdateCommands, MeasureCommands, OnTimer and WndProc
            // do nothing during teardown.
            m_bDisposing = true;
            //remove ALL controls
			int count = this.Controls.Count - 1;
			for(int i = count ; i >= 0 ; i--)
				this.Controls.RemoveAt(i);

            // The command collection is disposed only when this parent owns it, not when it uses
            // an external one.
            if(m_bMyCommands)
                m_Commands.Dispose();
            if(m_Renderer != null)
                m_Renderer.Dispose();
            if(m_Timer != null)
                m_Timer.Dispose();
            if(m_TooltipManager != null)
                m_TooltipManager.Dispose();
            if(m_kb != null)
                m_kb.Dispose();
        }
        protected virtual NCommandRenderer CreateRendererCore()
        {
            return new NCommandRenderer(this);
        }
        protected virtual void CreateMouseToolCore()
        {
            m_Mouse = new NMouseTool(this);
        }
        /// <summary>
        /// Returns null when the derived class has not allowed a command set through PreInit.
        /// </summary>
        protected virtual NCommandCollection CreateCommandsCore()
        {
            //can return null
            if(!m_bAcceptCommandsSet)
                return null;
            return new NCommandCollection(this);
        }
        internal virtual void CreateDrag()
        {
            m_Drag = new NDragDropTool(this);
        }
		internal virtual void CreateTooltipsCore()
		{
			m_TooltipTool = new TooltipManager(this);
		}
		internal virtual void CreateKeyTool()
		{
		}
        internal virtual void CreateLayout()
        {
            m_Layout = new CommandArranger(this);
        }
		/// <summary>
		/// Sets the whether a command is hovered.
		/// </summary>
		/// <param name="comm"></param>
        protected virtual void SetHovered(NCommand comm)
        {
            // Only one command can be hovered at a time, so the previous one is cleared first.
            NCommand prev = m_Commands[CommandState.Hovered];
            //clear whatever is hovered
            if(prev != null && prev != comm)
                this.ClearHovered(prev);
            //ignore this state
            if(!comm.m_bEnabled)
                return;
			INHookProvider provider = null;
			if(this is  INHookProvider)
				provider = (INHookProvider)this;
			// Outside a menu loop hovering only highlights. Inside a loop, hovering either
			// restarts the auto drop-down timer or, without delay, drops the command down at once
			// when the cursor is over it.
			if(provider == null || !provider.LoopEntered)
			{
				comm.m_VisualState.m_State = CommandState.Hovered;
                comm.OnSelect();
			}
			else { ///Handle active loop #B
				NCommand submenuParent = m_Commands[CommandState.DroppedDown];
				//must do auto drop down delay
				if(m_bAutoDropDownDelay)
				{
					//reset the timer
					m_Timer.Stop();
					// Stop followed by Start restarts the interval, so the drop-down fires only
					// after the cursor rests on one command for the full delay.
					m_Timer.Start();
				}
				else
				{
					
					Point curPos = PointToClient(Control.MousePosition);
					//must popup the first window
					if(comm.m_VisualState.m_Bounds.Contains(curPos))
					{
						// Dropping down replaces the hover state, so the method returns before
						// marking the command hovered.
						this.SetCommandState(comm, CommandState.DroppedDown);
						return;
					}

					// Moving onto another command closes the menu that is open.
					if(submenuParent != comm)
						this.ClearDropped(submenuParent);
				}
				comm.m_VisualState.m_State = CommandState.Hovered;
				comm.OnSelect();
			}
        }
		/// <summary>
		/// Sets the whether a command is pressed.
		/// </summary>
		/// <param name="comm"></param>
		protected virtual void SetPushed(NCommand comm)
		{
			// Pushing a command always closes any open drop-down first.
			NCommand prev = m_Commands[CommandState.DroppedDown];
			//clear whatever is dropped down
			if(prev != null)
				this.ClearDropped(prev);
			comm.m_VisualState.m_bPressed = true;
			comm.m_VisualState.m_State = CommandState.Pushed;
		}
		/// <summary>
		/// Sets the whether a command is dropped down.
		/// </summary>
		/// <param name="comm"></param>
		protected virtual void SetDropped(NCommand comm)
		{
			// Only one command can be dropped down; the previous one is closed before this menu
			// opens.
			NCommand prev = m_Commands[CommandState.DroppedDown];
			//clear whatever is dropped down
			if(prev != null)
				this.ClearDropped(prev);
			comm.m_VisualState.m_State = CommandState.DroppedDown;
			bool bDesignMode = false;
			//drop the command menu down
            if(comm.m_Kind == LoadType.ControlHost)
                bDesignMode = ((NControlHostCommand)comm).m_bDesignMode;
            this.Invalidate(comm.m_VisualState.m_Bounds, bDesignMode);
			// The argument tells the menu whether no other menu was open just before.
			comm.ShowMenu(prev == null);
			m_Mouse.m_bPopupOpened = (comm.m_Menu != null);
		}
		/// <summary>
		/// Sets the whether a command is default.
		/// </summary>
		/// <param name="comm"></param>
		protected virtual void SetDefault(NCommand comm)
		{
			//before setting comm to stay, invalidate its contents
			if(comm.m_VisualState.m_State == CommandState.DroppedDown)
				this.ClearDropped(comm);
			else if(comm.m_VisualState.m_State == CommandState.Hovered)
				this.ClearHovered(comm);
			comm.m_VisualState.m_State = CommandState.Default;
			bool bDesignMode = false;
            if(comm.m_Kind == LoadType.ControlHost)
                bDesignMode = ((NControlHostCommand)comm).m_bDesignMode;
			this.Invalidate(comm.m_VisualState.m_Bounds, bDesignMode);
		}
        protected virtual void UpdateChildControl(Control c)
        {
            NUIManager.ApplyPalette(c, m_Renderer.m_Palette, false);
        }
        protected virtual void UpdateAfterReset()
        {}
		/// <summary>
		/// Clears whether a command is hovered.
		/// </summary>
		/// <param name="comm"></param>
		protected internal virtual void ClearHovered(NCommand comm)
		{
			//clear command
			comm.m_VisualState.m_State = CommandState.Default;
			bool bDesignMode = false;
			if(comm is NControlHostCommand)
			{
				((NControlHostCommand)comm).OnDeselect();
                bDesignMode = ((NControlHostCommand)comm).m_bDesignMode; ;
			}
			this.Invalidate(comm.m_VisualState.m_Bounds, bDesignMode);
		}
		/// <summary>
		/// Clears the dropdown state of the specified command or the dropped one.
		/// </summary>
		/// <param name="comm"></param>
		protected internal virtual void ClearDropped(NCommand comm)
		{
			// A command with no menu is left untouched; a null argument means the command that is
			// currently dropped down.
			if(comm != null && comm.m_Menu == null)
				return;
			if(comm == null)
				comm = m_Commands[CommandState.DroppedDown];
			if(comm == null)
				return;
			comm.m_VisualState.m_State = CommandState.Default;
			comm.CloseMenu();
			// Tells the mouse tool that no popup is open, so the next mouse up is handled as a
			// click.
			m_Mouse.m_bPopupOpened = false;
			this.Invalidate(comm.m_VisualState.m_Bounds, true);
		}
        /// <summary>
        /// Raises the CommandClick event.
        /// </summary>
        protected internal virtual void OnCommandClick(CommandEventArgs args)
        {
            CommandEventHandler cch = (CommandEventHandler)(Events[s_CommandClickKey]);
            if(cch != null)
                cch(this, args);
        }
        /// <summary>
        /// Raises the CommandPopup event.
        /// </summary>
        protected internal virtual void OnCommandPopup(CommandEventArgs args)
        {
            CommandEventHandler cph = (CommandEventHandler)(Events[s_CommandPopupKey]);
            if(cph != null)
                cph(this, args);
        }
        #endregion

        #region Overrides
        protected  override void Dispose( bool disposing )
        {
            if(disposing)
                this.PerformDispose();
            base.Dispose (disposing);
        }

        protected override void SetBoundsCore(int x, int y, int width, int height, BoundsSpecified specified)
        {
            // The control never becomes smaller than GetMinSize, whatever bounds are requested.
            Size m = this.GetMinSize();
            width = Math.Max(width, m.Width);
            height = Math.Max(height, m.Height);
            base.SetBoundsCore (x, y, width, height, specified);
        }
        protected override void OnPaint(PaintEventArgs e)
        {
            Rectangle rClip,//the clipping rectangle
                rPaint;//the gripper rectangle
            Rectangle rUpdate = e.ClipRectangle;
            Graphics g = e.Graphics;

			if(m_bHasBorder)
				m_Renderer.DrawParentBorder(g);

            NCommand comm;
            int iCount = m_Commands.Count;
			NCommandUIState state = NCommandUIState.Empty;
            for(int i = 0 ; i < iCount ; i++)
            {
                comm = m_Commands[i];
                // Hidden commands are not painted; each command is painted only if its area, grown
                // by 1 pixel and by 4 more when spread, meets the clip rectangle.
                if(!comm.m_VisualState.m_bVisible)
                    continue;

                rClip = comm.m_VisualState.m_Bounds;
                rClip.Inflate(1,1);
                if(!rClip.IntersectsWith(rUpdate))
                    continue;
                // Custom commands paint themselves. In design mode the renderer always draws, and
                // outside it commands whose caption changed paint themselves.
                if((comm.m_Kind & LoadType.Default) == 0)//custom type
                    comm.OnPaint(g);
                else if(m_bDesignMode)
					this.DrawCommand(comm, g);
                else if(comm.m_bOwnPaint)
                    comm.OnPaint(g);
                else
					this.DrawCommand(comm, g);
            }


			rPaint = m_Renderer.GetGripperRect();
			if(rPaint.IntersectsWith(rUpdate) && m_bShowGripper)
				m_Renderer.DrawGripper(g, rPaint);
            // The drop mark is drawn only during a command drag and only when the clip area
            // reaches it.
            if(!NCommandBarsManager.m_bDragging)
                return;

			if(!rUpdate.IntersectsWith(m_Drag.m_DragRect))
				return;
			m_Renderer.DrawDragMark(g, m_Drag.m_DragRect);
        }
        protected override void OnPaintBackground(PaintEventArgs e)
        {
            Graphics g = e.Graphics;
            if(m_BackgroundType == BackgroundType.ControlSpecific)
				m_Renderer.DrawParentBackground(g);
			else
				base.OnPaintBackground(e);
			if(m_bShowCaption)
				m_Renderer.DrawCaption(g);
        }

        protected override void OnControlAdded(ControlEventArgs e)
        {
            base.OnControlAdded(e);
            this.UpdateChildControl(e.Control);
        }
		
        protected override void OnMouseMove(MouseEventArgs e)
        {
            // The mouse tool sees move events only while it is tracking the mouse.
            if(!m_Mouse.IsTrackingMouse())
            {
				base.OnMouseMove(e);
                return;
            }
            m_Mouse.OnMouseMove(e);
            base.OnMouseMove (e);
        }
        protected override void OnMouseUp(MouseEventArgs e)
        {
            // Only a left-button release outside an open popup can click a command.
            if(e.Button != MouseButtons.Left)
            {
                base.OnMouseUp (e);
                return;
            }
            if(m_Mouse.PopupOpened())
            {
                base.OnMouseUp (e);
                return;
            }
            NCommand comm = m_Mouse.OnMouseUp(e);
            if(comm != null)
                comm.PerformClick();
            base.OnMouseUp (e);
        }
		protected override void OnMouseLeave(EventArgs e)
		{
			// Any tooltip is removed on leave, even when the mouse is not tracked.
			m_Mouse.m_TooltipCommand = null;
			m_TooltipManager.RemoveTooltip();
			if(!m_Mouse.IsTrackingMouse())
			{
				base.OnMouseLeave (e);
				return;
			}
            NCommand dropped;
			// In compatibility mode the hover stays when nothing is dropped down.
			if(m_bMouseLeaveCompatibility)
			{
				dropped = this.m_Commands[CommandState.DroppedDown];
				if(dropped == null)
				{
					base.OnMouseLeave (e);
					return;
				}
			}
			NCommand hovered = this.m_Commands[CommandState.Hovered];
			if(hovered != null)
				this.ClearHovered(hovered);
            base.OnMouseLeave (e);
		}
        public override ISite Site
        {
            get{return base.Site;}
            set
            {
                base.Site = value;
                // Design mode is taken to be on whenever the control has a site.
                m_bDesignMode = (value != null);
            }
        }
        protected override void OnHandleCreated(EventArgs e)
        {
			base.OnHandleCreated (e);
        }
        protected override void OnHandleDestroyed(EventArgs e)
        {
			base.OnHandleDestroyed (e);
			if(m_TooltipManager == null || m_TooltipManager.m_bDisposed)
				return;
			m_TooltipManager.RemoveTooltip();
        }
		protected override void OnFontChanged(EventArgs e)
		{
			base.OnFontChanged (e);
			if(m_bInit)
				this.UpdateCommands(true, true);
		}

        /// <summary>
        /// The drag effect and cancel flag are static, shared by all parents, and are reset after
        /// each drag. When the drop was neither accepted nor cancelled and the data is a command,
        /// the drag manager is told the command was dropped outside.
        /// </summary>
        public DragDropEffects DoDragDrop(object data, DragDropEffects allowedEffects)
        {
            DragDropEffects result = base.DoDragDrop(data, allowedEffects);
            bool bDestructed = NCommandParent.s_bDragDestructed;
            DragDropEffects effect = NCommandParent.s_DragEffect;
            //reset it to default
            NCommandParent.s_DragEffect = 0;
            NCommandParent.s_bDragDestructed = false;
            if(effect != 0 || bDestructed)
				return result;
            NCommand comm = data as NCommand;
            if(comm == null)
                return result;
			if(m_Drag != null)
				m_Drag.DeleteDraggedCommand();
            return result;
        }
        protected override void OnDragEnter(DragEventArgs e)
        {
            NCommandParent.s_DragEffect  = 0;
            m_Drag.OnDragEnter(e);
            base.OnDragEnter (e);
        }
        protected override void OnDragOver(DragEventArgs e)
        {
            m_Drag.OnDragOver(e);
            base.OnDragOver (e);
        }
        protected override void OnDragDrop(DragEventArgs e)
        {
            // The effect is kept so DoDragDrop can tell a completed drop from a drop elsewhere.
            NCommandParent.s_DragEffect = e.Effect;
            m_Drag.OnDragDrop(e);
            Cursor.Current = Cursors.Default;
            base.OnDragDrop(e);
        }
        protected override void OnQueryContinueDrag(QueryContinueDragEventArgs e)
        {
            if(e.Action == DragAction.Cancel)
                NCommandParent.s_bDragDestructed = true;
            base.OnQueryContinueDrag (e);
        }
        protected override void OnDragLeave(EventArgs e)
        {
            base.OnDragLeave (e);
            m_Drag.OnDragLeave();
        }
		public bool Focus()
		{
			NUser32.SetFocus(this.Handle);
			return true;
		}
        protected override void WndProc(ref Message m)
        {
            //check for disposed
            if(m_bDisposing)
            {
                base.WndProc (ref m);
                return;
            }
            switch(m.Msg)
            {
                // On 0x18 with a wParam of 1 the parent is loading: commands are updated and
                // m_bInit is set, which later lets font changes re-measure.
                case 0x18:
					if(((IntPtr)m.WParam).ToInt32() == 1)
					{
						this.OnLoad();
						m_bInit = true;
					}
                    base.WndProc (ref m);
                    break;
                // On 0x0082 the tooltip window is destroyed before the default handling.
                case 0x0082:
					//check for disposed
					if(m_TooltipManager != null && !m_TooltipManager.m_bDisposed)
						m_TooltipManager.RemoveTooltip();
                    base.WndProc (ref m);
                    break;
                default:
                    base.WndProc (ref m);
                    break;
            }
        }
        #endregion
        #region IPaletteProvider Members

        public virtual void ApplyPalette(NPalette palette)
        {
            if(palette != null)
				this.Palette.Copy(palette);
            NUIManager.UpdateChildControls(this, this.Palette);
            if(m_BackgroundType == BackgroundType.Transparent)
                this.BackColor = Color.Transparent;
            this.Invalidate(true);
        }
        [
        Description("Gets or sets a value which Palette value will be applied on a higher level Palette change."),
        Category("Nevron.PaletteProvider"),
        DefaultValue(PaletteInheritance.All)
        ]
        public virtual PaletteInheritance PaletteInheritance
        {
            get
            {
                return this.Palette.m_Inheritance;
            }
            set
            {
                this.Palette.m_Inheritance = value;
            }
        }
		#endregion
		#region IRendererProvider Members
		[
		Description("Gets or sets the renderer for this command parent."),
		DefaultValue(null),
		Browsable(false)
		]
		public NUIRenderer Renderer
		{
			set
			{
				// Only an NCommandRenderer is accepted; it takes over the palette colours and
				// inheritance of the current renderer.
				if(!(value is NCommandRenderer))
					throw new ArgumentException("The associated renderer must be a NCommandRenderer!");
                value.m_Palette.Copy(m_Renderer.m_Palette);
                value.m_Palette.m_Inheritance = m_Renderer.m_Palette.m_Inheritance;
				m_Renderer = value as NCommandRenderer;
				m_Renderer.m_Parent = this;
				this.Invalidate(true);
			}
			get
			{
				return m_Renderer;
			}
		}
		#endregion
		#region IPaletteProvider Members
        [
        Description("Gets or sets the NPalette used to render the control."),
        DesignerSerializationVisibility(DesignerSerializationVisibility.Content),
        Category("Nevron.PaletteProvider")
        ]
        public virtual NPalette Palette
        {
            get
            {
                return m_Renderer.m_Palette;
            }
            set
            {
				if(value == null)
					throw new ArgumentException("You may not assign null as Palette.");
                // The new palette keeps the inheritance setting of the one it replaces.
                value.m_Inheritance = m_Renderer.m_Palette.m_Inheritance;
                m_Renderer.m_Palette = value;
                this.Invalidate(true);
            }
        }
        [NObfuscatorVisible(false)]
        private bool ShouldSerializePalette()
        {
            return m_Renderer.m_Palette.ShouldSerialize();
        }
        #endregion
        #region Internal
        /// <summary>
        /// This method returns the form the toolbar belongs to. It can return null.
        /// </summary>
        /// <returns></returns>
        internal Form GetForm()
        {
            // With a manager attached, the form of the manager's container is used; otherwise the
            // owner chain is followed to the top-most owning form.
            if(this.m_Manager != null && this.m_Manager.m_ParentControl != null)
                return this.m_Manager.m_ParentControl.FindForm();
            Form form = this.FindForm();
            if(form == null)
                return null;
            for( ; form.Owner != null ; form = form.Owner)
			{}
            return form;
        }
        internal void ClearCapture()
        {
            NCommand comm = this.m_Commands.GetCapture();
            if(comm != null)
				comm.m_VisualState.m_bPressed = false;
        }
        internal void ClearToolTipText()
        {
            this.OnMouseLeave(EventArgs.Empty);
        }
        internal void RefreshDefaultCommands()
        {
            //only top-level commands are refreshed.
			int count = m_Commands.Count;
			NCommand cmd;
			for(int i = 0 ; i < count ; i++)
			{
				cmd = m_Commands[i];
				// Only top-level Normal commands whose style is Default get the new default style.
				if(cmd.m_Kind != LoadType.Normal || cmd.m_Properties.m_Style != CommandStyle.Default)
					continue;
				this.ApplyStyle(cmd);
			}
        }
		internal object RequestDependentService(Type type)
		{
			// Services come from the top-level parent when there is one.
			NCommandParent parent = this.TopLevelParent;
			if(parent != null)
				return parent.GetService(type);
			return this.GetService(type);
		}
        #endregion
        /// <summary>
        /// Depth-first search of the children of parent for the first command whose shortcut equals
        /// the key and modifiers. Returns null when none matches.
        /// </summary>
        private NCommand ProcessShortcut(KeyEventArgs e, NCommand parent)
        {
            NCommand comm, result;
			int count = parent.m_Commands.Count;
			for(int i = 0 ; i < count ; i++)
			{
				comm = parent.m_Commands[i];
				if(comm.m_Properties.m_Shortcut.m_Key == e.KeyCode && comm.m_Properties.m_Shortcut.m_Modifier == e.Modifiers)
					return comm;
				if(comm.m_Commands.Count == 0)
					continue;
				result = ProcessShortcut(e, comm);
				if(result == null)
					continue;
				return result;
			}
            return null;
        }
        /// <summary>
        /// Called on commands added and removed
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        protected virtual void OnAfterInsertCommand(object sender, EventArgs e)
        {
            if(m_bDisposing || m_nSuspendCount != 0)
                return;
            NCommand comm = sender as NCommand;

			// A command type this parent does not support is reported and removed again.
			if(!this.GetCommandSupported(comm.m_Kind))
			{
				MessageBox.Show("This command parent does not supports the \"" + comm.m_Kind +
					"\" command type");
				m_Commands.Remove(comm);
				return;
			}
            //Added 09.04.03 to apply the correct image list, style etc.
            this.ApplyStyle(comm);
            this.UpdateCommands(true, true);
        }
        protected virtual void OnAfterRemoveCommand(object sender, EventArgs e)
        {
            if(m_bDisposing || m_nSuspendCount != 0)
                return;
			this.UpdateCommands(true, true);
        }

		#region Timer
        protected virtual void OnTimer(object sender, EventArgs e)
		{
            if(m_bDisposing)
                return;
			// The timer stops when nothing is hovered. It drops down the hovered command if the
			// cursor is still over it; otherwise it closes any open drop-down and stops.
			NCommand comm = m_Commands[CommandState.Hovered];
			if(comm == null)
			{
				m_Timer.Stop();
				return;
			}
			Point p = this.PointToClient(Control.MousePosition);
			//must popup the first window
			if(comm.m_VisualState.m_Bounds.Contains(p))
			{
				this.SetCommandState(comm, CommandState.DroppedDown);
				return;
			}

			NCommand submenuParent = m_Commands[CommandState.DroppedDown];
			if(submenuParent != null)
				this.ClearDropped(submenuParent);

			m_Timer.Stop();
		}
        #endregion

		#region Properties
        #region Visual
        /// <summary>
        /// Gets or sets the image size for the command parent.
        /// </summary>
        [
        Description("Gets or sets the image size for the command parent."),
        Category("Nevron.CommandParent")
        ]
        public virtual Size ImageSize
        {
            get{return m_iImageSize;}
            set
            {
                m_iImageSize = value;
                UpdateCommands(true, true);
            }
        }
        [NObfuscatorVisible(false)]
        private bool ShouldSerializeImageSize()
        {
            return (m_iImageSize != new Size(16,16) );
        }
        /// <summary>
        /// Gets the prefferred size of this parent, calculated by its layout manager
        /// </summary>
		[ Browsable(false) ]
		public virtual Size PrefferedSize
		{
			get
			{
				if(m_Layout == null)
					return Size;
				return m_Layout.GetPrefferedSize();
			}
		}
        /// <summary>
        /// Gets or sets the command size for the command parent.
        /// </summary>
        [
        Description("Gets or sets the command size for the command parent."),
        Category("Nevron.CommandParent")
        ]
        public Size CommandSize
        {
            get{return m_iMinCommandParentSize;}
            set
            {
                // Both dimensions must be at least 4, for example Size(4, 4) is accepted and
                // Size(3, 10) throws.
                if(value.Width < 4 || value.Height < 4)
                    throw new ArgumentException("Minimum command size is Size(4, 4)!");
                m_iMinCommandParentSize = value;
                UpdateCommands(true, true);
            }
        }
        [NObfuscatorVisible(false)]
        protected virtual bool ShouldSerializeCommandSize()
        {
            return (m_iMinCommandParentSize != new Size(20,20) );
        }
		/// <summary>
		/// Gets or sets a value whether the command parent will display a tooltip when the mouse hovers a command.
		/// </summary>
		[
		Description("Gets or sets a value whether the command parent will display a tooltip when the mouse hovers a command."),
		Category("Nevron.CommandParent"),
		DefaultValue(true)
		]
		public virtual bool ShowTooltips
		{
			get{return m_bShowTooltips;}
			set
			{
				m_bShowTooltips = value;
			}
		}
        #endregion
        #region Functional
        /// <summary>
        /// Gets the collection of NCommand objects for the parent.
        /// </summary>
        [
        Description("Gets the collection of NCommand objects for the parent."),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Content),
        Category("Nevron.CommandParent")
        ]
        public virtual NCommandCollection Commands
        {
            get{return m_Commands;}
        }
        [NObfuscatorVisible(false)]
        private bool ShouldSerializeCommands()
        {
            return Commands.Count > 0;
        }
		/// <summary>
		/// Gets or sets the ImageList for the command parent. Note that if a NCommand object already has an assigned
		/// ImageList value it will keep it, otherwise it will get the value from its parent.
		/// </summary>
		[
		Description("Gets or sets the ImageList for the command parent. Note that if a NCommand object already has an assigned " + 
		"ImageList value it will keep it, otherwise it will get the value from its parent."),
		Category("Nevron.CommandParent"),
        DefaultValue(null)
		]
		public System.Windows.Forms.ImageList ImageList
		{
			get{return m_ImageList;}
			set
			{
				if(m_ImageList == value)
					return;
				m_ImageList = value;
				ArrayList commands = this.GetCommands(false);
				foreach(NCommand comm in commands)
				{
					if(!comm.m_Properties.m_bHasOwnImageList)
						comm.SetImageList(value);
				}
				UpdateCommands(true, true);
			}
		}
		internal bool Suspend
		{
			get{return m_nSuspendCount != 0;}
			set
			{
				// Suspend is a counter: each true adds one and each false removes one, so nested
				// suspends need matching releases.
				m_nSuspendCount += value ? (1) : (-1);
			}
		}
        /// <summary>
        /// Gets a flag indicating whether we are in design mode.
        /// </summary>
        internal bool DesignMode
        {
            get
            {
                return base.DesignMode;
            }
        }
        /// <summary>
        /// Gets a flag indicating whether we are in design mode.
        /// </summary>
        internal bool DesignModeHierarchy
        {
            get
            {
                if(base.DesignMode)
                    return true;
				NCommandParent parent = TopLevelParent;
				if(parent == null)
					return false;
				return parent.DesignMode;
            }
        }
		/// <summary>
		/// Gets or sets the default command range id for the toolbar. When such a range is specified the "Reset" method will populate all the commands from that range.
		/// </summary>
		[
		Description("Gets or sets the default command range id for the toolbar. When such a range is specified the \"Reset\" method will populate all the commands from that range."),
		Category("Nevron.CommandParent"),
		DefaultValue(-1)
		]
		public int DefaultRangeID
		{
			set
			{
				m_iDefaultRangeID = value;
			}
			get
			{
				return m_iDefaultRangeID;
			}
		}
		/// <summary>
		/// Gets or sets the default command style to be applied on commands with CommandStyle.Default
		/// </summary>
		[
		Description("Gets or sets the default command style to be applied on commands with CommandStyle.Default"),
		Category("Nevron.CommandParent"),
		DefaultValue(CommandStyle.Image)
		]
		public virtual CommandStyle DefaultCommandStyle
		{
			set
			{
				// Default is not accepted as the default command style.
				if(m_CommandStyle == value || value == CommandStyle.Default)
					return;
				m_CommandStyle = value;
                this.RefreshDefaultCommands();
				this.UpdateCommands(true, true);
			}
			get
			{
				return m_CommandStyle;
			}
		}
        /// <summary>
        /// Gets the current top level parent in the tree of parents.
        /// </summary>
        [ Browsable(false) ]
        public virtual NCommandParent TopLevelParent
        {
            get{return null;}
        }
        #endregion
        #region Inherited
        [EditorBrowsable(EditorBrowsableState.Never)]
        [Browsable(false)]
        public Color BackColor
        {
            get{return base.BackColor;}
            set{base.BackColor = value;}
        }
        [NObfuscatorVisible(false)]
        private bool ShouldSerializeBackColor()
        {
            return false;
        }
        [EditorBrowsable(EditorBrowsableState.Never)]
        [Browsable(false)]
        public Color ForeColor
        {
            get{return base.ForeColor;}
            set{base.ForeColor = value;}
        }
        [NObfuscatorVisible(false)]
        private bool ShouldSerializeForeColor()
        {
            return false;
        }
		#endregion
		#region Interface Properties
		/// <summary>
		/// Gets or sets a value whether the command parent can be reset - that is restoring its default
		/// set of command.
		/// </summary>
		[
		Description("Gets or sets a value whether the command parent can be reset - that is restoring its default set of commands."),
		Category("Nevron.CommandParent"),
		DefaultValue(true)
		]
		public virtual bool AllowReset
		{
			get
			{
				return m_bAllowReset;
			}
			set
			{
				m_bAllowReset = value;
			}
		}
		/// <summary>
		/// Gets or sets the current layout to be applied on commands.
		/// </summary>
		[
		Description("Gets or sets the current layout to be applied on commands."),
		Category("Nevron.CommandParent"),
		DefaultValue(CommandLayout.HorizontalSingleRow)
		]
		public virtual CommandLayout CommandLayout
		{
			get
			{
				return m_CommandLayout;
			}
			set
			{
				if(m_CommandLayout == value)
					return;
				this.SetLayout(value, true);
			}
		}
		/// <summary>
		/// Gets or sets a value whether there will be a delay when the parent has entered modal loop and
		/// a command which will bedropped down is hovered.
		/// </summary>
		[
		Description("Gets or sets a value whether there will be a delay when the parent has entered modal loop and " + 
		"a command which will bedropped down is hovered."),
		Category("Nevron.CommandParent"),
		DefaultValue(true)
		]
		public virtual bool AutoDropDownDelay
		{
			get
			{
				return m_bAutoDropDownDelay;
			}
			set
			{
				m_bAutoDropDownDelay = value;
			}
		}
		#region Renderer
        /// <summary>
        /// Gets or sets a value specifying how the control's background is rendered.
        /// </summary>
		[
		Description("Gets or sets a value specifying how the control's background is rendered."),
		Category("Nevron.CommandParent")
		]
		public virtual BackgroundType BackgroundType
		{
			get
			{
				return m_BackgroundType;
			}
			set
			{
				if(m_BackgroundType == value)
					return;
				m_BackgroundType = value;
                if(m_BackgroundType == BackgroundType.Transparent)
					this.BackColor = Color.Transparent;
                else 
					this.BackColor = m_Renderer.m_Palette.m_ColorTable.m_Control.Color;
                this.Invalidate(true);
			}
		}
        [NObfuscatorVisible(false)]
        protected virtual bool ShouldSerializeBackgroundType()
        {
            return (m_BackgroundType != BackgroundType.ControlSpecific);
        }
        /// <summary>
        /// Gets or sets a value specifying whether the control has border.
        /// </summary>
		[
		Description("Gets or sets a value specifying whether the control has border."),
		Category("Nevron.CommandParent")
		]
		public virtual bool HasBorder
		{
			get
			{
				return m_bHasBorder;
			}
			set
			{
				if(m_bHasBorder == value)
					return;
				m_bHasBorder = value;
				this.Invalidate(true);
			}
		}
        [NObfuscatorVisible(false)]
        protected virtual bool ShouldSerializeHasBorder()
        {
            // This serializes HasBorder when it differs from true.
            bool defValue = true;
            return (m_bHasBorder != defValue);
        }
		#endregion
		#endregion
		#endregion
		#endregion

		#region Fields
        internal Size m_iImageSize;
        internal Size m_iMinCommandParentSize;
        internal Size m_iMinCommandSize;
        internal Size m_iMaxCommandSize;
        internal int m_iArrowWidth;
		internal int m_iLayoutWidth, m_iLayoutHeight;
		internal int m_iMaxCommandWidth, m_iMaxCommandHeight;
		internal int m_iDefaultRangeID;
		
		internal bool m_bAllowReset;
		internal bool m_bShowGripper;
		internal bool m_bShowCaption;
		internal bool m_bMouseLeaveCompatibility;
		internal bool m_bInit = false;
		internal bool m_bAcceptCommandsSet;
		internal bool m_bAutoDropDownDelay;

		internal static bool s_bDragDestructed = false;
        internal static DragDropEffects s_DragEffect = 0;
		internal BackgroundType m_BackgroundType;
		internal bool m_bDrawBackground;
		internal bool m_bHasBorder;
		internal bool m_bShowTooltips;
        /// <summary>
        /// Flag indicating whether we have commands or we are using external commands.
        /// </summary>
        internal bool m_bMyCommands;
        internal bool m_bDisposing;
		internal int m_nSuspendCount = 0;        
		internal CommandStyle m_CommandStyle;
		internal CommandLayout m_CommandLayout;
        [NonSerialized]
        internal System.Windows.Forms.ImageList m_ImageList;
        [NonSerialized]
		internal NCommandRenderer m_Renderer;
        /// <summary>
        /// This is the collection of all commands.
        /// </summary>
        [NonSerialized]
		internal NCommandCollection m_Commands;
        /// <summary>
        /// This is the command bars manager handling all commands.
        /// </summary>
        [NonSerialized]
        internal NCommandBarsManager m_Manager;
        [NonSerialized]
        internal int m_iInternalState;
        /// <summary>
        /// Flag indicating whether the command parent is in design mode.
        /// </summary>
        [NonSerialized]
        internal bool m_bDesignMode = false;
        [NonSerialized]
		internal CommandArranger m_Layout;
        [NonSerialized]
        internal NMouseTool m_Mouse ;
        [NonSerialized]
        internal NDragDropTool m_Drag;
        [NonSerialized]
        internal TooltipManager m_TooltipTool;
        [NonSerialized]
        internal Timer m_Timer;
        [NonSerialized]
        internal NTooltip m_TooltipManager;
        [NonSerialized]
        internal NKeyboardTool m_kb = null;
        [NonSerialized]
        internal DefaultCommand m_comDefaultCommand = null;
        #endregion
		#region Events
        /// <summary>
        /// Key used as a key for the command click event delegate.
        /// </summary>
        static private object s_CommandClickKey = new object();
        /// <summary>
        /// Key used as a key for the popup event delegate.
        /// </summary>
        static private object s_CommandPopupKey = new object();
		#endregion

    }
}

/*
 * A standalone context menu that runs its own menu loop through an NCommandParentHook. Show
 * applies each command's style, shows the window, then enters the loop. EnterLoop installs the
 * hook and message filter; ExitLoop hides the window, clears hover and drop-down states, removes
 * the filter, ends the loop and raises Closed. As an INHookProvider it is the top-level parent of
 * its submenus, so their auto-close clicks end this loop.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using System.ComponentModel;
using System.Drawing.Drawing2D;
using System.Security.Permissions;
using Nevron.Utility;

namespace Nevron.UI.WinForm.Controls
{
    [EditorBrowsable(EditorBrowsableState.Never)]
    public class NNestedContextMenu : NMenuWindow, INHookProvider
    {
        #region Constructors

        public NNestedContextMenu()
        {
            // Both constructors create the hook, because Hook, EnterLoop and ExitLoop use it
            // unconditionally.
            m_Hook = new NCommandParentHook(this); 
        }
        public NNestedContextMenu(NCommandBarsManager manager) : base(manager)
        {
            m_Manager = manager;
            m_Hook = new NCommandParentHook(this); 
        }
        #endregion

        #region Fields
        [NonSerialized]
        internal NCommandParentHook m_Hook;
        [NonSerialized]
        internal Object m_LoopTag;
        [NonSerialized]
        internal bool m_InLoop;

        static readonly object EVENT_CLOSED = new object();
        #endregion

        #region Methods
 
        #region Public
        public override string ToString() 
        {
            return "Nevron.ContextMenu";
        }
        protected internal override void OnCommandClick(CommandEventArgs args)
        {
            // Auto-close commands end the loop before the base click handling runs.
            if(args.m_Command.m_Properties.m_bAutoClose)
                ExitLoop();

            base.OnCommandClick (args);
        }
        #endregion
        
        #region Protected

        #region Window
        protected override void PerformDispose() 
        {
            // Disposing an open menu first ends its loop, so the filter is removed and Closed is
            // raised.
            if(m_InLoop)
                ExitLoop();

            base.PerformDispose ();
        }
        protected override void PreInit()
        {
            // Unlike NMenuWindow, this menu sets the flag to true.
            m_bAcceptCommandsSet = true;
        }
        public override void Show(Point pt) 
        {
            foreach(NCommand comm in m_Commands)
            {
                ApplyStyle(comm);
            }
            // The window is measured, positioned and shown before the loop starts.
            base.Show (pt);
            EnterLoop();
        }
        #endregion
        
        #region Events
        public event EventHandler Closed 
        {
            add 
            {
                Events.AddHandler(EVENT_CLOSED, value);
            }
            remove 
            {
                Events.RemoveHandler(EVENT_CLOSED, value);
            }
        }
        #endregion

        #endregion
        #endregion

        #region INHook Members

        [Browsable(false)]
        public NWindowHook Hook 
        {
            get 
            {
                return m_Hook;
            }
        }
        [Browsable(false)]
        public bool LoopEntered 
        {
            get 
            {
                return m_InLoop;
            }
        }
        public virtual void EnterLoop()
        {
            if(m_bDisposing)
                return;

            // Re-entry is ignored, so the hook and filter are installed only once per loop.
            if(m_InLoop)
                return;

            // Mouse capture is released before the loop starts.
            NUser32.ReleaseCapture();

            m_InLoop = true;

            // Palettes are applied to child controls each time a loop starts, since they may have
            // been added after construction.
            foreach(Control c in Controls)
            {
                UpdateChildControl(c);
            }
            m_Hook.WndProcHook();
            // The filter also sees the messages the application loop pumps, where no hook runs.
            m_Hook.AddFilter();
            m_Hook.BeginMessageLoop();
        }
        public virtual void ExitLoop()
        {
            if(!m_InLoop)
                return;

            if(m_Shadow != null)
            {
                m_Shadow.Dispose();
                // The shadow is cleared so a later AddShadow or ExitLoop does not touch a disposed
                // window.
                m_Shadow = null;
            }
            NUser32.ShowWindow(Handle, SW_HIDE);

            m_LoopTag = null;

            NCommand comm = m_Commands[CommandState.DroppedDown];
            if(comm != null)
                ClearDropped(comm);

            comm = m_Commands[CommandState.Hovered];
            if(comm != null)
                ClearHovered(comm);

            m_Visible = false;
            m_bClosingDroppedDownParent = false;
            // The flags are reset before the loop ends, so LoopEntered already reads false by the
            // time Closed is raised.
            m_InLoop = false;
            m_Hook.RemoveFilter();
            m_Hook.EndMessageLoop();

            // Closed is raised last, after the window is hidden and the loop has ended.
            EventHandler eh = Events[EVENT_CLOSED] as EventHandler;
            if(eh != null)
                eh(this, EventArgs.Empty);
        }
        #endregion
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public override bool ShowTooltips 
        {
            get 
            {
                return m_bShowTooltips;
            }
            // Assignments are ignored, so tooltips stay as InitDefault left them (off).
            set 
            {
            }
        }
    }
}

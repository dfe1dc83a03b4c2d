/*
 * Coordinates a command bar framework around one host control: four edge docks, a collection of
 * docking and floating toolbars, a command manager holding contexts and ranges, a palette, and a
 * key combination that opens the customize editor. InitDefault builds this state in every
 * constructor; setting ParentControl then puts the docks and toolbars on the host and hooks the
 * host's events, and UpdateToolbars, retried from Application.Idle or the host's ParentChanged,
 * restores preferred rows and floats undocked toolbars. PreFilterMessage watches keyboard messages
 * for the active host and routes them to the editor shortcut, toolbar mnemonics, shortcuts and
 * Alt-key menu activation. Palette changes flow through OnPaletteChanged to
 * ApplyPaletteToChildren. Events are kept in the component's EventHandlerList under static keys
 * and raised by the internal On methods; the static flags are shared by every manager in the
 * process.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Collections;
using System.Drawing;
using System.Drawing.Design;
using System.Drawing.Drawing2D;
using System.Windows.Forms;
using System.Windows.Forms.Design;
using System.Security.Permissions;

using Nevron.Utility;

namespace Nevron.UI.WinForm.Controls
{
    //////////////////////////////////////////////////////////////////////////	
    // NCommandBarsManager
    /// <summary>A NCommandBarsManager creates a command and user interface 
    /// framework for dealing with commands, image lists, shortcuts and palettes.
    /// </summary>
    //////////////////////////////////////////////////////////////////////////	
    [Designer(typeof(NCommandBarsManagerDesigner))]
    [DefaultProperty("ImageList")]
    [ToolboxBitmap(typeof(NCommandBarsManager), "Resources.ToolboxBitmaps.NCommandBarsManager.bmp")]
    [LicenseProvider(typeof(NUILicenseProvider))]
    public class NCommandBarsManager : Component, INImageListProvider, INPaletteProvider, INShortcutProvider, INSerializable
    {
        #region Fields
        /// <summary>
        /// The four edge docks made by CreateDocks, stored in the order Left, Right, Top, Bottom;
        /// GetDock and GetDockUnderMouse scan them in that order.
        /// </summary>
        [NonSerialized]
        internal System.Collections.ArrayList m_arrDocks;
        /// <summary>
        /// Every toolbar the manager owns; across the file a toolbar whose m_DockStyle is None is
        /// treated as not sitting in any dock, and its Parent is refreshed or locked instead of a
        /// dock.
        /// </summary>
        [NonSerialized]
        internal NDockingToolbarCollection m_arrToolbars;
        [NonSerialized]
        internal NCommandManager m_CommandManager;
        /// <summary>
        /// Shared image list; the ImageList setter copies it into each context that has no image
        /// list of its own.
        /// </summary>
        [NonSerialized]
        internal ImageList m_ImageList;
        /// <summary>
        /// Created lazily by the ImageLists getter, which is why Clear and Dispose test it for null
        /// first.
        /// </summary>
        [NonSerialized]
        internal NImageListCollection m_arrImageLists;
        /// <summary>
        /// Read by ShowEditor at run time to show or hide the new, rename and delete toolbar
        /// buttons; the EditorConfig setter ignores null, so it stays set after InitDefault.
        /// </summary>
        internal NCommandBarsEditorConfig m_EditorConfig;
        /// <summary>
        /// Key combination compared by OnShortcut; InitDefault sets it to Ctrl+Shift+E, which
        /// ShouldSerializeShortcut treats as the default.
        /// </summary>
        internal NShortcut m_Shortcut;
        internal NPalette m_Palette;
        /// <summary>
        /// Armed by WM_SYSKEYDOWN when the menu bar is not in its loop and disarmed by any
        /// WM_KEYDOWN or WM_SYSCHAR; WM_SYSKEYUP opens the menu only while it is still armed, so
        /// Alt pressed and released alone activates the menu bar but Alt plus a letter does not.
        /// </summary>
        internal bool m_bActivateMenu;
        internal bool m_bAllowCustomize;
        /// <summary>
        /// Makes OnLoad restore the toolbar rows only on its first call.
        /// </summary>
        [NonSerialized]
        internal bool m_bLoaded;
        [NonSerialized]
        internal bool m_bReserved;
        /// <summary>
        /// Set by CreateDocks; OnParentControlDisposed recreates docks only if they were created
        /// before.
        /// </summary>
        [NonSerialized]
        internal bool m_bDocksCreated;
        /// <summary>
        /// True once ShowEditor has shown the form; OnShortcut and PreFilterMessage stop handling
        /// keys while it is set.
        /// </summary>
        [NonSerialized]
        internal bool m_bEditorShown;
        /// <summary>
        /// Set first thing in Dispose; RemoveToolbar and OnParentControlDisposed test it so late
        /// callbacks during teardown do nothing.
        /// </summary>
        [NonSerialized]
        internal bool m_bDisposed;
        [NonSerialized]
        internal ScrollableControl m_ParentControl;
        /// <summary>
        /// ShowEditor calls WndProcHook on it and, outside design mode, AddFilter.
        /// </summary>
        [NonSerialized]
        internal NCommandBarsHook m_Hook;
        [NonSerialized]
        internal NCommandBarsCustomizeForm m_CustomizeForm;
        /// <summary>
        /// Command currently selected for editing; SelectCommand replaces it and
        /// ClearSelectedCommand resets it.
        /// </summary>
        [NonSerialized]
        internal NCommand m_SelectedCommand;
        [NonSerialized]
        internal bool m_bLoadingLayout;
        internal bool m_bAllowRearrange;
        /// <summary>
        /// Static, so shared by all managers: once ShowEditor has set it, ShowEditor on any manager
        /// returns without showing a second editor.
        /// </summary>
        internal static bool s_bCustomizing;
        internal static bool s_bInDesignMode;
        internal static bool s_bRefreshDropped;
        internal static bool s_bNoAnimation;
        internal static bool m_bMsgBoxActive;
        internal static bool m_bDragging;
        internal static bool m_AnimateMenus;
        internal static bool m_DragsEnabled = true;
        #endregion

        #region Construction/Destruction

        /// <summary>
        /// InitDefault must run before the ParentControl setter, because SetParent walks m_arrDocks
        /// and m_arrToolbars, which InitDefault creates.
        /// </summary>
        public NCommandBarsManager(ContainerControl parent)
        {
            this.InitDefault();
            this.ParentControl = parent;
        }
        /// <summary>
        /// Without a host the docks stay unparented; UpdateToolbars, LayoutDocks and the dock loops
        /// of ApplyPalette return early until ParentControl is set.
        /// </summary>
        public NCommandBarsManager()
        {
            this.InitDefault();
        }
        /// <summary>
        /// Adding itself to the container ties the manager's lifetime to it: disposing the
        /// container disposes this component.
        /// </summary>
        [EditorBrowsable(EditorBrowsableState.Never)]
        public NCommandBarsManager(IContainer container)
        {
            this.InitDefault();
			container.Add(this);
        }

        #endregion
		
		#region Constants		
		/// <summary>
		/// Each key object's identity selects one entry in the component's EventHandlerList; the
		/// keys are static, but each manager keeps its own list.
		/// </summary>
		static private readonly object s_EventCommandContextExecuting = new object();
		static private readonly object s_EventCommandContextExecuted = new object();
		static private readonly object s_EventCommandClicked = new object();
        static private readonly object s_EventCommandPopup = new object();
        static private readonly object s_EventQueryCommandUIState = new object();

        /// <summary>
        /// Standard Win32 keyboard message codes tested in PreFilterMessage.
        /// </summary>
        private const int WM_KEYDOWN = 0x0100;
        private const int WM_SYSKEYDOWN = 0x0104;
        private const int WM_SYSKEYUP = 0x0105;
        private const int WM_SYSCHAR = 0x0106;
		#endregion	

		#region Events
        /// <summary>
        /// Handlers are kept in Events rather than a field; OnCommandContextExecuting raises it and
        /// reports false when a handler sets Cancel.
        /// </summary>
        [Description("Notifies that a command, sharing the specified context is abound to be executed. This event is useful if you want to prevent a command from being executed under certain conditions.")]
        [Category("Nevron.CommandBarsManager")]
		public event CommandContextCancelEventHandler CommandContextExecuting
		{
			add
			{
				this.Events.AddHandler(s_EventCommandContextExecuting, value);
			}
			remove
			{
				this.Events.RemoveHandler(s_EventCommandContextExecuting, value);
			}
		}

        /// <summary>
        /// Raised by OnCommandContextExecuted, which only reports whether any handler was attached.
        /// </summary>
        [Description("Notifies that a command, sharing the specified context has been executed.")]
        [Category("Nevron.CommandBarsManager")]
        public event CommandContextEventHandler CommandContextExecuted
		{
			add
			{
				this.Events.AddHandler(s_EventCommandContextExecuted, value);
			}
			remove
			{
				this.Events.RemoveHandler(s_EventCommandContextExecuted, value);
			}
		}

        /// <summary>
        /// Raised by OnCommandClicked; like the executed event, its raiser reports only whether a
        /// handler ran.
        /// </summary>
        [Description("Notifies that a command has been clicked.")]
        [Category("Nevron.CommandBarsManager")]
        public event CommandEventHandler CommandClicked
		{
			add
			{
				this.Events.AddHandler(s_EventCommandClicked, value);
			}
			remove
			{
				this.Events.RemoveHandler(s_EventCommandClicked, value);
			}
		}

        /// <summary>
        /// Raised by OnCommandPopup, which returns nothing.
        /// </summary>
        [Description("Notifies that a command is about to show its context menu.")]
        [Category("Nevron.CommandBarsManager")]
        public event CommandEventHandler CommandPopup
        {
            add
            {
                this.Events.AddHandler(s_EventCommandPopup, value);
            }
            remove
            {
                this.Events.RemoveHandler(s_EventCommandPopup, value);
            }
        }

        /// <summary>
        /// Raised by OnQueryCommandUIState, which copies the UI state a handler leaves in the event
        /// arguments back into the caller's state.
        /// </summary>
        [Category("Nevron.CommandBarsManager")]
        [Description("Fired just before the command is painted. Use this event if you want to dynamically update the command's state.")]
        public event QueryCommandUIStateEventHandler QueryCommandUIState
        {
            add
            {
                this.Events.AddHandler(s_EventQueryCommandUIState, value);
            }
            remove
            {
                this.Events.RemoveHandler(s_EventQueryCommandUIState, value);
            }
        }
		#endregion		

        #region Public Methods
        /// <summary> 
        /// Shows the customize dialog.
        /// </summary>
        public void ShowEditor()
        {	
            // Nothing happens while any manager is customizing, without a host, or when
            // AllowCustomize is false.
            if(s_bCustomizing || this.m_ParentControl == null || !this.m_bAllowCustomize)
                return;

            // Read once and used both for the owner check and to choose between the design-time
            // and run-time editor setup.
            bool bDesign = this.DesignMode;

            // At run time the editor needs an owning form and gives up without one; at design time
            // it is shown with a null owner.
            Form owner = this.m_ParentControl.FindForm();
            if(owner == null && !bDesign) 
                return;		
            
            // The static flag is set before the form is built, so a nested request through
            // OnShortcut or another manager returns at the first check.
            s_bCustomizing = true;
            m_CustomizeForm = new NCommandBarsCustomizeForm(this);		

            if(bDesign) 
            {
                // At design time the tab page at index 2 is dropped from the editor.
                m_CustomizeForm.m_TabControl.TabPages.RemoveAt(2);                
            }
            else
            {
                // At run time the editor configuration decides which toolbar management buttons
                // appear.
                m_CustomizeForm.m_btnNewToolbar.Visible = this.m_EditorConfig.m_bShowNewToolbar;
                m_CustomizeForm.m_btnRenameToolbar.Visible = this.m_EditorConfig.m_bShowRenameToolbar;
                m_CustomizeForm.m_btnDeleteToolbar.Visible = this.m_EditorConfig.m_bShowDeleteToolbar;
            }

            // Every toolbar accepts drops while the editor is open, and any toolbar still running
            // its menu loop leaves it first.
            foreach(NToolbar tb in this.m_arrToolbars)
            {
                tb.AllowDrop = true;

                if(tb.LoopEntered)
                    tb.ExitLoop();
            }

            // The editor is modeless: Show returns at once and m_bEditorShown marks that it is
            // open.
            m_CustomizeForm.Owner = owner;		
            m_CustomizeForm.Show();		
            m_bEditorShown = true;
            // The message filter is added only at run time; the window procedure hook is installed
            // in both modes.
            m_Hook.WndProcHook();		    		
            
            if(!this.DesignMode)
                m_Hook.AddFilter();
        }
        ///<summary>Returns the requested dock control.</summary>
        public NToolbarDock GetDock(DockStyle style)
        {
            // Linear scan of the four docks; returns the first with the requested style, or null
            // for a style no dock has, such as DockStyle.Fill, or after DisposeDocks has emptied
            // the list.
            for(int i = 0; i < this.m_arrDocks.Count; i++)
            {                
                NToolbarDock dock = this.m_arrDocks[i] as NToolbarDock;
                
                if(dock.Dock == style)
                    return dock;
            }
            return null;
        }
        /// <summary>
        /// Returns a collection of all items, contexts an toolbars, who implement the INShortcutProvider interface.
        /// </summary>		
        public System.Collections.ArrayList GetShortcutProviders()
        {	
            // A new list is built on each call in the order toolbars, contexts, commands, so
            // callers can change it without affecting the manager.
            System.Collections.ArrayList list = new System.Collections.ArrayList();		
            list.AddRange(this.m_arrToolbars); 
            list.AddRange(this.m_CommandManager.m_arrContexts);
            list.AddRange(this.m_CommandManager.GetAllCommands());
            return list; 		
        }
        ///<summary>Refreshes all command containers.</summary>
        public virtual void Refresh()
        {        
            // Floating toolbars are refreshed through their host window when they have one; hidden
            // ones and docked ones are skipped here because the dock loop below repaints the
            // docks.
            int count = this.m_arrToolbars.Count;

            for(int i = 0; i < count; i++)
            {
                NDockingToolbar tb = this.m_arrToolbars[i];
                if(tb.m_bHidden || tb.m_DockStyle != DockStyle.None) 
                    continue;
                
                if(tb.Parent == null)
                    tb.Refresh();
                else
                    tb.Parent.Refresh();
            }

            // Each dock is refreshed in turn, repainting the docked toolbars it holds.
            count = this.m_arrDocks.Count;
            for(int i = 0; i < count; i++)
            {
                NToolbarDock dock = (NToolbarDock)this.m_arrDocks[i];           
                dock.Refresh();
            }
        }
        ///<summary>Smart refreshes all command containers, visible on screen.</summary>
        public virtual void SmartRefresh()
        {
            // Only toolbars that are visible and not hidden get a smart refresh, docked or
            // floating alike.
            int count = this.m_arrToolbars.Count;

            for(int i = 0; i < count; i++)
            {
                NDockingToolbar tb = this.m_arrToolbars[i];
                if(tb.Visible && !tb.m_bHidden) tb.SmartRefresh();
            }
        }
        ///<summary>Resets the NCommandsBar Frameworks by clearing it.</summary>
        public virtual void Reset()
        {		
            // Reset does exactly what Clear does.
            this.Clear();		    
        }
        ///<summary>Clears all containers, ranges and image lists</summary>        
        public virtual void Clear()
        {
            // Toolbars, image lists, contexts and ranges are emptied; the docks, palette, shortcut
            // and host stay as they are.
            this.m_arrToolbars.Clear();            
            
            if(this.m_arrImageLists != null)
                this.m_arrImageLists.Clear();

            this.m_CommandManager.m_arrContexts.Clear();
            this.m_CommandManager.m_arrRanges.Clear();        
        }
        /// <summary>
        /// Calculates the size and position of the control docks.
        /// </summary>	
        public virtual void LayoutDocks()
        {		
            // Without a host there are no placed docks to lay out.
            if(this.m_ParentControl == null)
                return;
            
            // The host's redraw is locked around the row updates only when the global lock setting
            // is on, and the closing EndUpdate repaints the host once.
            if(NUIManager.LockParentUpdates)
                NControlHelper.BeginUpdate(this.m_ParentControl);

            int count = this.m_arrDocks.Count;
            for(int i = 0; i < count; i++)
            {		
                NToolbarDock dock = (NToolbarDock)this.m_arrDocks[i];    
                // Each dock recomputes its toolbar rows.
                dock.UpdateRows(false);
			}

            if(NUIManager.LockParentUpdates)
                NControlHelper.EndUpdate(this.m_ParentControl, true);
        }
        /// <summary>
        /// Suspends command bars layout.
        /// </summary>
        /// <remarks>
        /// EndUpdate must be called to resume retraw
        /// </remarks>
        public virtual void BeginUpdate()
        {		
            // Locks redraw on each dock and then on the host window of each floating toolbar;
            // EndUpdate unlocks the same controls in the same order, so the two calls must be
            // paired.
            int count = this.m_arrDocks.Count;
            for(int i = 0; i < count; i++)
            {
                NToolbarDock dock = (NToolbarDock)this.m_arrDocks[i];		
                NControlHelper.BeginUpdate(dock);		
            }

            count = this.m_arrToolbars.Count;
                        
            for(int i = 0; i < count; i++)
            {                
                NDockingToolbar tb = this.m_arrToolbars[i];
                if(tb.m_DockStyle != DockStyle.None)
                    continue;
                    
                NControlHelper.BeginUpdate(tb.Parent);                
            }
        }
        /// <summary>
        /// Resumes command bars layout.
        /// </summary>
        /// <param name="refresh">If True toolbars will be refreshed.</param>
        public virtual void EndUpdate(bool refresh)
        {		
            // Each control is unlocked without its own repaint; a single Refresh at the end covers
            // them all when refresh is true.
            int count = this.m_arrDocks.Count;
            for(int i = 0; i < count; i++)
            {
                NToolbarDock dock = (NToolbarDock)this.m_arrDocks[i];
                NControlHelper.EndUpdate(dock, false);		
            }

            count = this.m_arrToolbars.Count;

            for(int i = 0; i < count; i++)
            {
                NDockingToolbar tb = this.m_arrToolbars[i];
                if(tb.m_DockStyle != DockStyle.None) continue;
                NControlHelper.EndUpdate(tb.Parent, false);                
            }

            if(refresh) 
                this.Refresh();
        }
        /// <summary>
        /// Suspends the layout of all docks.
        /// </summary>
        public virtual void SuspendDocksLayout()
        {
            // Increments a per-dock counter, so nested suspends stack: two calls leave each count
            // at 2 and need two ResumeDocksLayout calls to bring it back to 0.
            int count = this.m_arrDocks.Count;
            for(int i = 0; i < count; i++)
            {
                NToolbarDock dock = (NToolbarDock)this.m_arrDocks[i];
                dock.m_LayoutSuspendCount++;
            }
        }
        /// <summary>
        /// Resumes the layout of all docks.
        /// </summary>
        /// <param name="performLayout">If True the dock rows will be updated.</param>
        public virtual void ResumeDocksLayout(bool performLayout)
        {
            // Each resume lowers the count by one and calls ApplyLayout on every dock; rows are
            // rebuilt only when performLayout is true.
            int count = this.m_arrDocks.Count;
            for(int i = 0; i < count; i++)
            {
                NToolbarDock dock = (NToolbarDock)this.m_arrDocks[i];
                dock.m_LayoutSuspendCount--;
                dock.ApplyLayout();

                if(performLayout)
                    dock.UpdateRows(false);
            }
        }
        #endregion		

        #region Private/Internal Methods		
        protected override void Dispose(bool disposing)
        {
            // Set before any teardown so that RemoveToolbar requests arriving while the toolbars
            // are disposed are ignored.
            this.m_bDisposed = true;

            if(disposing)
            {     
                // Registration with NUIManager made in InitDefault is undone only while the
                // application is still running.
                if(!NUIManager.ApplicationExitted)
                    NUIManager.UnregisterComponent(this);

                // An open customize editor is closed with the manager.
                if(m_bEditorShown && m_CustomizeForm != null)
                    m_CustomizeForm.Close();
            
                if(this.m_arrImageLists != null)
                    this.m_arrImageLists.Clear();     

                // Toolbars and docks are disposed only before application exit; contexts and
                // ranges are cleaned in both cases.
                if(!NUIManager.ApplicationExitted)
                {
                    this.m_arrToolbars.Dispose();
                    this.DisposeDocks();
                }
                    
                this.m_CommandManager.m_arrRanges.Clear();
                this.m_CommandManager.m_arrContexts.Dispose();
            }
            
            base.Dispose (disposing);
        }	

        internal void DisposeDocks()
        {		
            // When the host itself is being disposed, the docks are left to go with the host's own
            // child controls and the list is not cleared.
            if(this.m_ParentControl != null && this.m_ParentControl.Disposing)
                return;

            int count = this.m_arrDocks.Count;		
            for(int i = 0; i < count; i++)
            {
                NToolbarDock dock = (NToolbarDock)this.m_arrDocks[i];
                // Each dock is taken off the host before it is disposed; afterwards the list is
                // empty and GetDock returns null until CreateDocks runs again.
                if(this.m_ParentControl != null)
                    this.m_ParentControl.Controls.Remove(dock);

                dock.Dispose();  
            }		
            
            this.m_arrDocks.Clear();
        }
        /// <summary>
        /// With no handler the state passed by reference is left untouched; otherwise the handler
        /// works on the arguments' UI state, which is then copied back into the caller's state.
        /// </summary>
        protected internal virtual void OnQueryCommandUIState(ref NCommandUIState state) 
        {
            QueryCommandUIStateEventHandler handler = this.Events[s_EventQueryCommandUIState] as QueryCommandUIStateEventHandler;
            if(handler == null) return;
            
            QueryCommandUIStateEventArgs e = new QueryCommandUIStateEventArgs(state.Command, state);

            handler(this, e);

            state.Copy(e.UIState);
        }

		/// <summary>
		/// Returns true, meaning the command may run, when no handler is attached or the handlers
		/// leave Cancel false; a handler that sets e.Cancel to true makes it return false.
		/// </summary>
		protected internal virtual bool OnCommandContextExecuting(CommandContextCancelEventArgs e)
		{
			CommandContextCancelEventHandler handler = (CommandContextCancelEventHandler)this.Events[s_EventCommandContextExecuting];
			if(handler != null) 
			{
				handler(this, e);
				return !e.Cancel;				
			}

			return true;
		}
		/// <summary>
		/// The result reports only whether a handler was attached, not anything the handler
		/// decided.
		/// </summary>
		protected internal virtual bool OnCommandContextExecuted(CommandContextEventArgs e)
		{
			CommandContextEventHandler handler = (CommandContextEventHandler)this.Events[s_EventCommandContextExecuted];
			if(handler != null) 
			{
				handler(this, e);
				return true;
			}
			return false;
		}
		/// <summary>
		/// Same pattern as OnCommandContextExecuted: true only when at least one handler was
		/// invoked.
		/// </summary>
		protected internal virtual bool OnCommandClicked(CommandEventArgs e)
		{
			CommandEventHandler handler = (CommandEventHandler)this.Events[s_EventCommandClicked];
			if(handler != null) 
			{
				handler(this, e);
				return true;
			}
			return false;
		}
		/// <summary>
		/// Raised just before a command shows its context menu; nothing is reported back.
		/// </summary>
		protected internal virtual void OnCommandPopup(CommandEventArgs e)
		{
			CommandEventHandler handler = (CommandEventHandler)this.Events[s_EventCommandPopup];
			if(handler != null) 
                handler(this, e);			
		}		
        /// <summary>
        /// Ignored when no shortcut is set or the editor is already open.
        /// </summary>
        protected internal virtual bool OnShortcut(KeyEventArgs e)
        {
            if(this.m_Shortcut == null || this.m_bEditorShown) 
                return false;
            
            // Key and modifiers must match exactly: with the default Ctrl+Shift+E, pressing
            // Ctrl+Alt+Shift+E fails because Alt is in e.Modifiers.
            if(this.m_Shortcut.m_Key != e.KeyCode || this.m_Shortcut.m_Modifier != e.Modifiers)
                return false;
                        
		    // Returns true whenever the keys match, even if ShowEditor's own checks keep the
		    // editor closed, so the key press is consumed either way.
		    this.ShowEditor();
            return true;
        }		
		protected internal virtual void UpdateToolbars()
		{
			// Row positions need the host to be placed inside a parent, or to be a form; until then
			// this is a no-op and is retried from ParentChanged or Idle.
			if(this.m_ParentControl == null || (this.m_ParentControl.Parent == null && !(this.m_ParentControl is Form))) 
                return;
			            
            // Only docked toolbars with a preferred row are moved; -1 means the toolbar has no
            // preferred row.
            int count = this.m_arrToolbars.Count;            
            for(int i = 0; i < count; i++)
            {
                NDockingToolbar tb = this.m_arrToolbars[i];                
                if(tb.m_DockStyle == DockStyle.None || tb.m_nPrefferedRowIndex == -1) continue;
                tb.RowIndex = tb.m_nPrefferedRowIndex;
            }
			            
			// After the docked rows are set, toolbars still outside any dock are given floating
			// windows.
			this.RealizeFloatingToolbars();
		}		
		protected internal virtual void RealizeFloatingToolbars()
		{		            
            // Starts empty so the first toolbar is placed relative to the host's top-left corner;
            // each later one is placed relative to the previous one.
            Point pt = Point.Empty;

			int count = this.m_arrToolbars.Count;
			for(int i = 0; i < count; i++)
			{
				NDockingToolbar tb = this.m_arrToolbars[i];				
                // A toolbar that already floats in its own window keeps it.
                if(tb.m_DockStyle != DockStyle.None || tb.Parent is FloatingForm) 
                    continue;
                
				// Cascades the windows: with the host client origin at screen (100,200), a left
				// dock 30 wide and a top dock 50 high, the first toolbar goes to (140,260) and the
				// second to (180,320).
				pt = GetFloatingLocation(pt);
               
				// The toolbar is marked Top before MakeFloating, the same order FloatToolbar uses.
				tb.m_DockStyle = DockStyle.Top;
				tb.MakeFloating(pt, false); 
				tb.Visible = tb.Visible;
			}		
		}
        protected internal virtual void OnLoad()
        {
            // Guarded so toolbar rows are restored only on the first load.
            if(this.m_bLoaded) 
                return;
            
            this.m_bLoaded = true;
            this.RestoreToolbarRows();
        }

        internal NToolbarDock GetDockUnderMouse()
        {
            // Hidden docks are skipped; the first visible dock whose area holds the cursor wins,
            // in Left, Right, Top, Bottom order.
            NToolbarDock dock = null;
            
            for(int i = 0; i < this.m_arrDocks.Count; i++)
            {
                dock = this.m_arrDocks[i] as NToolbarDock;
                if(!dock.Visible ) 
                    continue;                
                
                // Dock bounds are in host coordinates, so they are converted to screen coordinates
                // to compare with Control.MousePosition.
                Rectangle rect = dock.Parent.RectangleToScreen(dock.Bounds);
                // The hot area grows on every side: bounds of 200 by 30 at (0,0) with an inflate
                // of 5 become 210 by 40 starting at (-5,-5).
                rect.Inflate(dock.m_HotAreaInflate, dock.m_HotAreaInflate);
                if(rect.Contains(Control.MousePosition))
                    return dock;
            }
            return null;
        }        
        internal void SetDockVisible(DockStyle style, bool visible)
        {
            // Without a host the docks are not shown, so there is nothing to change.
            if(this.m_ParentControl == null) 
                return;

            NToolbarDock dock = GetDock(style);
            
            // Hiding a dock first floats each of its toolbars at the screen point where it was
            // docked, so no toolbar disappears with the dock.
            if(!visible)
            {
                int k = dock.Controls.Count;
                // Walks backwards so indices not yet visited stay valid if floating a toolbar
                // takes it out of dock.Controls.
                for(int i = k - 1; i >= 0; i--)
                {
                    NDockingToolbar tb0 = dock.Controls[i] as NDockingToolbar;
                    Point pt = dock.PointToScreen(tb0.Location);
                    tb0.MakeFloating(pt, false);
                }
            }

            // Rows are rebuilt before the visibility changes.
            dock.UpdateRows(false);
            dock.Visible = visible;
        }
        internal Point GetFloatingLocation(Point pt)
        {
            // The host's client rectangle in screen coordinates gives the origin used when no
            // point is supplied.
            Rectangle rectRel = this.m_ParentControl.RectangleToScreen(this.m_ParentControl.ClientRectangle);

            // A supplied point of exactly (0,0) equals Point.Empty and is treated as no point, so
            // it also starts from the host's corner.
            Point ptRet = pt != Point.Empty ? pt : rectRel.Location;
            // The left dock's width and top dock's height plus a 10 pixel margin are added,
            // keeping the window clear of those docks.
            ptRet.X += this.GetDock(DockStyle.Left).Width + 10;
            ptRet.Y += this.GetDock(DockStyle.Top).Height + 10;

            return ptRet;
        }
		/// <summary>
		/// The caller's point is shifted by the left and top dock sizes plus margins before the
		/// toolbar is floated there.
		/// </summary>
		internal void FloatToolbar(NDockingToolbar tb, Point pt)
		{
			tb.m_DockStyle = DockStyle.Top;
			Point ptRel = this.GetFloatingLocation(pt);
			tb.MakeFloating(ptRel, false); 
			tb.Visible = tb.Visible;
		}
        internal void InitDefault()
        {            
			// Runs the license provider check for the manager type before any state is built.
			LicenseManager.IsValid(this.GetType());

            this.m_arrDocks = new System.Collections.ArrayList();           
            
            this.m_arrToolbars = new NDockingToolbarCollection(this);                       
            this.m_EditorConfig = new NCommandBarsEditorConfig();		           

            // Docks are created before the palette, shortcut, command manager and hook fields are
            // assigned.
            this.CreateDocks();
            this.m_Palette = new NUIPalette();
            // Later changes to the palette reach docks and floating toolbars through
            // OnPaletteChanged; the Palette setter moves this subscription to a new palette.
            this.m_Palette.PaletteChanged += new PaletteChangeEventHandler(OnPaletteChanged);
            this.m_Shortcut = new NShortcut(Keys.E, Keys.Control | Keys.Shift);
            this.m_CommandManager = new NCommandManager(this);
            this.m_Hook = new NCommandBarsHook(this);
            this.m_bActivateMenu = true;          
            this.m_bAllowCustomize = true;
            this.m_bAllowRearrange = true;
            
			// One-shot retry: OnApplicationIdle unsubscribes itself after its first call.
			Application.Idle += new EventHandler(OnApplicationIdle);
            // Registration is undone in Dispose while the application is still running.
            NUIManager.RegisterComponent(this);            
        }
        internal bool IsDesignMode { get { return this.DesignMode; } }
        /// <summary>
        /// Closes the open menus: every toolbar leaves its loop and drops its dropped-down command.
        /// </summary>
        internal void CloseMenus(bool refresh)
        {
            // Each toolbar leaves its menu loop, then dropped-down commands are closed while the
            // current selection is kept.
            foreach(NToolbar tb in this.m_arrToolbars)
                tb.ExitLoop();

            this.ClearDroppedCommands(false);

            if(refresh)
                this.Refresh();
        }
        internal object QueryService(Type type)
        {
            // Gives internal callers the component's GetService, which yields null when the
            // component is not sited.
            return this.GetService(type);
        }        
        internal void CreateDocks()
        {                        
            // Builds one dock per edge in the order Left, Right, Top, Bottom and appends each to
            // m_arrDocks; the docks are not parented here, SetParent does that.
            NToolbarDock left = new NToolbarDock(this);		        
            this.m_arrDocks.Add(left);
            left.Dock = DockStyle.Left;  
            // Each dock's renderer gets its own copy of the manager palette rather than a shared
            // reference.
            left.m_Renderer.m_Palette.Copy(this.m_Palette);

			NToolbarDock right = new NToolbarDock(this);		                    
            this.m_arrDocks.Add(right);
            right.Dock = DockStyle.Right;                
            right.m_Renderer.m_Palette.Copy(this.m_Palette);

            NToolbarDock top = new NToolbarDock(this);		                    
            this.m_arrDocks.Add(top);
            top.Dock = DockStyle.Top;
            top.m_Renderer.m_Palette.Copy(this.m_Palette);

            NToolbarDock bottom = new NToolbarDock(this);		                
            this.m_arrDocks.Add(bottom);
            bottom.Dock = DockStyle.Bottom;                        
            bottom.m_Renderer.m_Palette.Copy(this.m_Palette);

            m_bDocksCreated = true;           
        }
        internal void SetParent()
        {			
            // When the global lock setting is on, the host's redraw is held while all docks move,
            // and released with one repaint at the end.
            if(this.m_ParentControl != null && NUIManager.LockParentUpdates) 
				NControlHelper.BeginUpdate(this.m_ParentControl);

            foreach(NToolbarDock dock in this.m_arrDocks)
            {
                // A null host detaches every dock from its previous parent.
                dock.Parent = this.m_ParentControl;
                dock.UpdateRows(false);
            }

            // After the docks have their parent, the toolbars are attached to them.
            this.m_arrToolbars.AttachToolbars(false);

            if(this.m_ParentControl != null && NUIManager.LockParentUpdates) 
				NControlHelper.EndUpdate(this.m_ParentControl, true);
        }
        internal void AttachParentEvents()
        {
            // Host events are not hooked in design mode or without a host.
            if(this.DesignMode || this.m_ParentControl == null) 
                return;

            this.m_ParentControl.Disposed += new EventHandler(OnParentControlDisposed);
            this.m_ParentControl.ParentChanged += new EventHandler(OnParentControlParentChanged);
        }
        internal void DetachParentEvents()
        {
            if(this.DesignMode || this.m_ParentControl == null) 
				return;

            // Removal with new delegate instances works because delegates compare equal when
            // target and method match.
            this.m_ParentControl.Disposed -= new EventHandler(OnParentControlDisposed);
            this.m_ParentControl.ParentChanged -= new EventHandler(OnParentControlParentChanged);
        }        
        internal void SelectCommand(NCommand comm)
        {		
            bool bDesign = this.DesignMode;
            
            // Switching to a different command clears the old selection; when the new command sits
            // directly on a toolbar, any dropped-down menus are closed as well.
            if(this.m_SelectedCommand != null && this.m_SelectedCommand != comm)
            {   
                this.ClearSelectedCommand();
                
                if(comm.m_Parent is NToolbar)
                    this.ClearDroppedCommands(true);
            }			

            // The selection is recorded in all modes; only the run-time editor shows it.
            this.m_SelectedCommand = comm;		

            if(!this.m_bEditorShown || bDesign)
                return;
            
            if(this.m_CustomizeForm == null) 
                return;

            // The editor's property grid is pointed at the selected command.
            this.m_CustomizeForm.m_PropertyEditor.EditObject(comm);
        }
        internal void ClearDroppedCommands(bool clearSelection)
        {
            int count = this.m_arrToolbars.Count;           
            
            for(int i = 0; i < count; i++)
            {
                NDockingToolbar tb = this.m_arrToolbars[i];
                
                if(tb.m_Commands == null) 
                    return;
                
                // The indexer returns the toolbar's command in the DroppedDown state, or null when
                // none is dropped.
                NCommand comm = tb.m_Commands[CommandState.DroppedDown];                
                if(comm == null) 
                    continue;
                
                tb.ClearDropped(comm);                            
            }

            // When asked, the selection is cleared after all menus are closed.
            if(clearSelection) 
                this.ClearSelectedCommand();            
        }
        internal void ClearSelectedCommand()
        {    
            if(this.m_SelectedCommand == null)
                return;
            
            // The command loses its selected flag and the property grid is emptied.
            m_SelectedCommand.m_bSelected = false;            
            this.m_CustomizeForm.m_PropertyEditor.EditObject(null);            

            NCommandParent parent = this.m_SelectedCommand.m_Parent;
            if(parent == null)
                return;

            // Only the command's own bounds are invalidated, so just that spot repaints without
            // the selection mark.
            parent.Invalidate(this.m_SelectedCommand.m_VisualState.m_Bounds, true);
            this.m_SelectedCommand = null;
        }
		internal void SyncDockPalettes()
		{   
			foreach(NToolbarDock dock in this.m_arrDocks)
            {                                                
                // Dock palette events are suspended while the values are copied, so the copy
                // raises no change notifications; the dock and its child controls are then
                // repainted and updated explicitly.
                dock.m_Renderer.m_Palette.SuspendEvents = true;
                dock.m_Renderer.m_Palette.Copy(this.m_Palette);
                dock.m_Renderer.m_Palette.SuspendEvents = false;

                dock.Invalidate(true);
                NUIManager.UpdateChildControls(dock, this.m_Palette);
			}
		}
		internal void ApplyPaletteToChildren()
		{           
			// Called from OnPaletteChanged and the Palette setter; command colors are updated
			// first, then each dock, then only toolbars outside the docks.
			this.m_CommandManager.UpdateColors();
            
            foreach(NToolbarDock dock in this.m_arrDocks)
				dock.ApplyPalette(m_Palette);            

            int count = this.m_arrToolbars.Count;

            for(int i = 0; i < count; i++)
            {   
                NDockingToolbar tb = this.m_arrToolbars[i];
                if(tb.m_DockStyle == DockStyle.None) 
						tb.ApplyPalette(m_Palette);
            }
		}
		internal void ApplyDocksLayout()
		{		
            int count = this.m_arrDocks.Count;
            for(int i = 0; i < count; i++)
            {
                NToolbarDock dock = (NToolbarDock)this.m_arrDocks[i];		
                // Each dock applies its current layout without rebuilding rows.
                dock.ApplyLayout();
            }
		}
		internal void RemoveToolbar(NDockingToolbar tb)
		{				
			// Ignored once the manager or its toolbar collection has been disposed.
			if(this.m_bDisposed || this.m_arrToolbars.m_bDisposed) return;
	
			// The Contains test makes removing a toolbar that is not in the collection a no-op.
			if(this.m_arrToolbars.Contains(tb))
                this.m_arrToolbars.Remove(tb);
		}
        internal void RestoreToolbarRows()
        {      
            int count = this.m_arrToolbars.Count;           
            // Layout is suspended so assigning RowIndex to every toolbar does not relayout each
            // time; the resume with true rebuilds the rows once.
            this.SuspendDocksLayout();            
            
            for(int i = 0; i < count; i++)
            {
                NDockingToolbar tb = this.m_arrToolbars[i];                                                                                
                // Unlike UpdateToolbars, every toolbar is assigned its preferred row here,
                // including floating ones and those with -1.
                tb.RowIndex = tb.m_nPrefferedRowIndex;
            }

            this.ResumeDocksLayout(true);           
        }       
		internal void NotifyComponentChanged()
		{
            // The change service exists only when a designer hosts the component; without it
            // nothing is reported.
            IComponentChangeService ch = (IComponentChangeService)this.GetService(typeof(IComponentChangeService));
            if(ch == null)
                return;

            // Null member and values report a change to the whole component.
            ch.OnComponentChanged(this, null, null, null);
		}
        #endregion

        #region Event Handlers         
		private void OnApplicationIdle(object sender, EventArgs e)
		{
			// In design mode or without a host the handler removes itself without updating,
			// leaving a later update to ParentChanged or the ParentControl setter.
			if(this.DesignMode || this.m_ParentControl == null) 
			{
                Application.Idle -= new EventHandler(this.OnApplicationIdle);
                return;
            }

            this.UpdateToolbars();
            // Unsubscribed after one run, so the update happens at most once per subscription.
            Application.Idle -= new EventHandler(this.OnApplicationIdle);
		}
        private void OnParentControlParentChanged(object sender, EventArgs e)
        {
            // Only a host being placed into a parent triggers an update; a host being removed from
            // its parent is ignored.
            if(this.m_ParentControl.Parent == null)
                return;

            this.UpdateToolbars();
        }
		private void OnParentControlDisposed(object sender, EventArgs e)
		{
			// Docks are recreated after the host is disposed only if they existed before and the
			// manager itself is still alive.
			if(!m_bDocksCreated || m_bDisposed) return;			
			this.CreateDocks();            
		}			
        private void OnPaletteChanged(NPalette Palette, PaletteChangeEventArgs e)
        {
            // Any change raised by the current palette is pushed to commands, docks and floating
            // toolbars.
            this.ApplyPaletteToChildren();
        }
        #endregion	
        
        #region Public Properties		
        /// <summary>Sets or Gets the image list that the commands in the commands manger will use.</summary>		
        [Category("Nevron.CommandBarsManager")]
        [Description("Gets or sets the ImageList to apply to all abjects managed by the manager.")]       
        [TypeConverter(typeof(ReferenceConverter))]
		[DefaultValue(null)]
        public ImageList ImageList
        {
            get
            {
                return this.m_ImageList;
            }
            // Contexts with their own image list keep it; all others take the new value, including
            // null; contexts added later are not updated by this setter.
            set
            {             
                this.m_ImageList = value;                
                
                foreach(NCommandContext context in this.m_CommandManager.m_arrContexts)
                {
                    if(!context.m_Properties.m_bHasOwnImageList)                 
                        context.m_Properties.m_ImageList = value;
                }
            }
        }
        #endregion

        #region INPaletteProvider Members

		/// <summary>Applies the value of a Palette object to the current one.</summary>	
		public void ApplyPalette(NPalette palette)
		{
			// A null palette is ignored and nothing changes.
			if(palette == null)
				return;

			this.m_CommandManager.UpdateColors();
			// Events are suspended while values are copied, so the copy does not fire
			// OnPaletteChanged; docks and floating toolbars are updated explicitly below instead.
			this.m_Palette.SuspendEvents = true;

            // copy the values from the new palette
			Palette.Copy(palette);
			this.m_Palette.SuspendEvents = false;

			// Without a host the docks and floating toolbars are not shown, so the method returns
			// at this point; the loops below run only when a host is set.
			if(this.m_ParentControl == null)
                return;

			int count = this.m_arrDocks.Count;

			for(int i = 0; i < count; i++)
			{
				NToolbarDock dock = (NToolbarDock)m_arrDocks[i];                
                // Each dock's palette events are suspended while it takes the new values.
                dock.Palette.SuspendEvents = true;
				dock.ApplyPalette(palette);
                dock.Palette.SuspendEvents = false;
			}

			count = this.m_arrToolbars.Count;

			for(int i = 0; i < count; i++)
			{   
				NDockingToolbar tb = this.m_arrToolbars[i];
				// Docked toolbars are skipped; only toolbars outside the docks get the palette
				// here.
				if(tb.m_DockStyle != DockStyle.None) continue;				
				tb.ApplyPalette(Palette);
			}
		}
        /// <summary>Gets or sets which palette values will be applied on a higher level palette change.</summary>
        [DefaultValue(PaletteInheritance.All)]
        [Category("Nevron.PaletteProvider")]
        [Description("Gets or sets a value which Palette value will be applied on a higher level Palette change.")]
        public Nevron.UI.WinForm.Controls.PaletteInheritance PaletteInheritance
        {
            get
            {
                // The inheritance setting lives on the palette object, which is why the Palette
                // setter carries it over to a new palette.
                return this.Palette.m_Inheritance;
            }
            set
            {
               this.Palette.m_Inheritance = value;
            }
        }        
		/// <summary>Gets or sets the NPalette to be used for the entire framework.</summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]        
        [Description("Gets or sets the NPalette to be used for the entire framework.")]
        [Category("Nevron.PaletteProvider")]
        public NPalette Palette
        {
            get
            {
                return this.m_Palette;
            }
            set
            {
                // Null is rejected with ArgumentException, so m_Palette is never null after
                // InitDefault.
                if(value == null)                
                    throw new ArgumentException("You may not assign null as a Palette!");                

                // The new palette inherits the old palette's inheritance setting before it
                // replaces it.
                value.m_Inheritance = this.m_Palette.m_Inheritance;                
                // Unsubscribing the old palette stops its later changes from reaching this
                // manager.
                this.m_Palette.PaletteChanged -= new PaletteChangeEventHandler(OnPaletteChanged);
                this.m_Palette = value;				
                this.m_Palette.PaletteChanged += new PaletteChangeEventHandler(OnPaletteChanged);
                // The new palette is applied to commands, docks and floating toolbars, then
                // everything is repainted.
                this.ApplyPaletteToChildren();
                this.Refresh();
            }
        }
        /// <summary>
        /// Found by name through the designer's ShouldSerialize convention; the palette is written
        /// only when it reports values worth saving.
        /// </summary>
        [NObfuscatorVisible(false)]
        private bool ShouldSerializePalette() { return this.m_Palette.ShouldSerialize(); }		
		#endregion

		#region ILoopProcessor Members

        /// <summary> 
        /// Process the loops for all toolbars.
        /// </summary>
        [EditorBrowsable(EditorBrowsableState.Never)]       
        public bool PreFilterMessage(ref Message m)
        {
            // No keys are handled while the editor is open or while any window holds the mouse
            // capture.
            if(this.m_bEditorShown || NUser32.GetCapture() != IntPtr.Zero) 
                return false;

            if(this.m_ParentControl == null)
                return false;

            Control active = NControlHelper.GetActiveControl();

            if(active == null)
                return false;

            // Messages are handled only when the active control is the host or contains it, so
            // other windows' keys pass through.
            if(active != this.m_ParentControl && !active.Contains(this.m_ParentControl))
                return false;

            // For WM_SYSCHAR the parameter holds the character typed; for key messages it holds
            // the virtual key code.
            int code = m.WParam.ToInt32();

            switch(m.Msg)
            {                    
                case WM_KEYDOWN:                

                    // Any ordinary key press disarms Alt menu activation.
                    this.m_bActivateMenu = false;

                    // Keys without modifiers pass through untouched.
                    if(Control.ModifierKeys == Keys.None)
                        return false;

                    // Combines the virtual key with the current modifiers, so Ctrl+S becomes
                    // Keys.S | Keys.Control; the editor shortcut, toolbar shortcuts and command
                    // shortcuts are tried in that order and the first match consumes the message.
                    KeyEventArgs shortEvent = new KeyEventArgs((Keys)m.WParam | Control.ModifierKeys);
                    
                    if(this.OnShortcut(shortEvent)) return true;
                    if(this.m_arrToolbars.ProcessShortcut(shortEvent)) return true;
                    if(this.m_CommandManager.ProcessShortcut(shortEvent)) return true;
               
                    return false;               
    
                case WM_SYSCHAR:
                
                    // Alt plus a character disarms menu activation; toolbar mnemonics are tried
                    // before any shortcut.
                    this.m_bActivateMenu = false;

                    if(this.m_arrToolbars.ProcessMnemonic((char)code)) 
                        return true;

                    KeyEventArgs sysEvent = new KeyEventArgs((Keys)m.WParam | Control.ModifierKeys);
                    // check for shortcut editor activation

                    if(this.OnShortcut(sysEvent)) 
                        return true;  

                    if(this.m_arrToolbars.ProcessShortcut(sysEvent)) 
                        return true;  
                    
                    if(this.m_CommandManager.ProcessShortcut(sysEvent)) 
                        return true;
               
                    return false; 		                       
                               
                case WM_SYSKEYDOWN:
				
                    // Alt going down: if the menu bar is already in its loop, pressing Alt leaves
                    // the loop; otherwise activation is armed.
                    NMenuBar bar = this.m_arrToolbars.GetMenu();
                    
                    if(bar == null || !bar.Visible) return false;
                    if(bar.LoopEntered)
                    {
                        bar.ExitLoop();
                        this.m_bActivateMenu = false;
                        return false;
                    }
                    else
                        this.m_bActivateMenu = true;          
                    return false;

                case WM_SYSKEYUP:
				
                    // Alt released: a missing, empty or hidden menu bar lets the message through.
                    NMenuBar menu = this.m_arrToolbars.GetMenu();
				    
                    if(menu == null || menu.m_Commands.Count == 0 || !menu.Visible) 
                        return false;

                    // When activation was disarmed the key-up is swallowed; for Alt+F the sequence
                    // is SYSKEYDOWN arming, SYSCHAR disarming, then this return.
                    if(!this.m_bActivateMenu) 
                        return true;

                    // Pressing Alt alone selects the first menu command and starts the menu loop.
                    menu.m_kb.SelectCommand(menu.m_Commands[0]);		
                    
                    menu.EnterLoop();
                    return true;

                default:                
                    return false;                
                }
        }        
        #endregion
        
        #region Shortcut        
        [Category("Nevron.CommandBarsManager")]
        [Description("Gets or sets the keyboard shortcut combination used to trigger the \"Customize\" editor.")]
        public NShortcut Shortcut
        {
            get
            {
                return this.m_Shortcut;
            }
            set
            {
                // Any value is stored; OnShortcut treats null as no shortcut.
                this.m_Shortcut = value;
            }
        }
        [NObfuscatorVisible(false)]
        private bool ShouldSerializeShortcut()        
        {
            // Written only when the key differs from E or the modifiers are not exactly
            // Ctrl+Shift; Ctrl+E is written because its modifiers differ.
            if(this.m_Shortcut.m_Key != Keys.E) return true;
            Keys val = Keys.Control | Keys.Shift;
            if(this.m_Shortcut.m_Modifier != val) return true;

            return false;
        }   
        #endregion

        #region ISerializable Members
        [Browsable(false)] public string Description { get { return "NCommandBars Manager"; } }
        public virtual NSerializationData GetSerializationData()
        {
            // A new data object is made on each call, holding a reference to this manager rather
            // than copied values.
            NCommandBarsManagerData data = new NCommandBarsManagerData();
            data.Manager = this;

            return data;
        }	

        #endregion
        
        #region internal Properties	           
        [Browsable(false)]
        public NCommandManager CommandManager
        {
            get
            {
                return this.m_CommandManager;
            }
        }                
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public NCommandBarsEditorConfig EditorConfig 
        {
            get
            {
                return this.m_EditorConfig;
            }
            set
            {
                // Null is ignored, so ShowEditor can always read the configuration.
                if(value == null) return;
                this.m_EditorConfig = value;
            }
        }        
        #endregion	

        #region Public Properties		
        /// <summary>Gets the toolbar collection for the framework.</summary>		
		/// <value>The collection of toolbars associated with the framework.</value>
        [Category("Nevron.CommandBarsManager")]
        [Description("Gets the toolbar collection for the framework.")]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
        [Browsable(false)]
        public virtual NDockingToolbarCollection Toolbars
        {           
            get
            {
                return this.m_arrToolbars;
            }
        }		
		
        /// <summary>Gets or sets the control the docking framework will be on.</summary>		
        /// <value>Either a System.Windows.Forms.Form object or a viable container control.</value>
        /// <remarks>A manager can have only one ParentControl.</remarks>
		[Category("Nevron.CommandBarsManager")]
        [Description("Gets or sets the control the docking framework will be on.")]
        [TypeConverter(typeof(ReferenceConverter))]
        [DefaultValue(null)]
        public ScrollableControl ParentControl
        {
            get
            {
                return this.m_ParentControl;
            }
            set
            {
                // Setting the same host again does nothing.
                if(value == this.m_ParentControl) 
					return;

                // Events move from the old host to the new one, then SetParent places the docks
                // and toolbars on the new host.
                this.DetachParentEvents();
                this.m_ParentControl = value;
                this.AttachParentEvents();

                this.SetParent();

                // Row restoration runs at once only under the lock setting; otherwise it waits for
                // the idle or ParentChanged retry.
                if(NUIManager.LockParentUpdates)
                    this.UpdateToolbars();
            }
        }        
        /// <summary>Gets the collection of command contexts for the framework.</summary>
		/// <value>The collection of <see cref="T:Nevron.UI.WinForm.Controls.NCommandContext">NCommandContext</see> objects.</value>        
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
        [Category("Nevron.CommandBarsManager")]
        [Description("Gets the collection of command contexts for the framework.")]
        public virtual NCommandContextCollection Contexts
        {
            // The contexts live in the command manager; this property exposes that same
            // collection.
            get
            {
                return this.m_CommandManager.m_arrContexts;
            }
        }
        /// <summary>
        /// Contexts are written by the designer only when at least one exists.
        /// </summary>
        [NObfuscatorVisible(false)]
        private bool ShouldSerializeContexts() { return  this.m_CommandManager.m_arrContexts.Count > 0; }
        /// <summary>Gets the collection of command context ranges for the framework.</summary>
		/// <value>The collection of <see cref="T:Nevron.UI.WinForm.Controls.NRange">NRange</see> objects.</value>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
        [Category("Nevron.CommandBarsManager")]
        [Description("Gets the collection of command context ranges for the framework.")]
        public virtual NRangeCollection Ranges
        {
            get
            {
                return this.m_CommandManager.m_arrRanges;
            }
        }
        /// <summary>
        /// Ranges are written by the designer only when at least one exists.
        /// </summary>
        [NObfuscatorVisible(false)]
        private bool ShouldSerializeRanges() { return this.m_CommandManager.m_arrRanges.Count > 0; }        
        /// <summary>Gets or sets a value whether the user can move the toolbars to other rows.</summary>
        [DefaultValue(true)]
        [Category("Nevron.CommandBarsManager")]
        [Description("Gets or sets a value whether the user can move the toolbars to other rows.")]
        public bool AllowRearrange
        {
            get
            {
                return this.m_bAllowRearrange;
            }
            set
            {
                this.m_bAllowRearrange = value;
            }
        }
        /// <summary>Gets or Sets a value whether the Manager can enter "Customizing" mode.</summary>		
        [DefaultValue(true)]
        [Category("Nevron.CommandBarsManager")]
        [Description("Gets or sets a value whether the Manager can enter \"Customizing\" mode.")]
        public bool AllowCustomize
        {
            get
            {
                return this.m_bAllowCustomize;
            }
            set
            {
                // When false, ShowEditor returns early, although OnShortcut still consumes the
                // matching key.
                this.m_bAllowCustomize = value;
            }
        }        
        /// <summary>Gets whether the manager is entering "Customize" mode.</summary>		
        [Browsable(false)]
        public static bool Customizing
        {
            get
            {
                // Reflects the static flag ShowEditor sets, shared by all managers.
                return s_bCustomizing;
            }
        }		
        /// <summary>A collection of ImageList objects.</summary>      
		/// <value>A <see cref="T:Nevron.UI.WinForm.Controls.NImageListCollection">NImageListCollection</see> object.</value>
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public NImageListCollection ImageLists
        {
            get
            {
                // Created on first access, so reading this property never returns null.
                if(this.m_arrImageLists == null) 
                    this.m_arrImageLists = new NImageListCollection();

                return this.m_arrImageLists;
            }
        }
        #endregion       		
    }  
}

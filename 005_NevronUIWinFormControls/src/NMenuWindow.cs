/*
 * A popup window that lists commands vertically, used for submenus and context menus. Showing it
 * runs a fixed pipeline: measure each command, size the window (adding scroll arrows when it is
 * taller than the working area), arrange, choose a side of the parent command, position, then
 * ShowWindow. ShowWindow registers the window with the top-level hook and NPopupMenu, fits it on
 * screen, hides clipped commands, optionally animates it and adds a shadow. The window is a
 * topmost popup that refuses activation on clicks. Mouse-up clicks go through the menu mouse tool,
 * and a hover timer drops submenus down.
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
    [ToolboxItem(false)]
    public class NMenuWindow : NCommandParent
    {
        #region Constructors

        public NMenuWindow(NCommandBarsManager manager) : base(manager)
        {
        }
        public NMenuWindow() : base()
        {
        }
        #endregion

        #region Constants
        /// <summary>
        /// The style flags are consumed by CreateParams, and the AW_ flags are passed to
        /// AnimateWindow.
        /// </summary>
        internal const int WS_POPUP = unchecked((int)0x80000000);
        internal const int WS_EX_TOPMOST = 0x8;
        internal const int WS_EX_TOOLWINDOW = 0x80;
        internal const int WM_MOUSEACTIVATE = 0x21;
        internal const short SW_HIDE = 0;
        internal const short SW_SHOWNOACTIVATE = 4;
        internal const int AW_HOR_POSITIVE = 0x1;
        internal const int AW_HOR_NEGATIVE = 0x2;
        internal const int AW_VER_POSITIVE = 0x4;
        internal const int AW_VER_NEGATIVE = 0x8;
        internal const int AW_SLIDE = 0x40000;
        internal const int AW_BLEND = 0x80000;
        /// <summary>
        /// ScrollArrowHeight is the height of each arrow control and the distance commands shift
        /// down when scrolling starts. ScrollAreaHeight is the band at the top and bottom where
        /// commands are hidden.
        /// </summary>
        internal const int ScrollArrowHeight = 22;
        internal const int ScrollAreaHeight = 24;
        #endregion

        #region Fields
        [NonSerialized]
        internal ShadowWindow m_Shadow;
        [NonSerialized]
        internal NCommand m_Parent;
        [NonSerialized]
        internal NMenuScrollArrow m_UpArrow;
        [NonSerialized]
        internal NMenuScrollArrow m_DownArrow;
        /// <summary>
        /// Set by AdjustAlignment. It drives AdjustLocation, FitWindowInScreen and the direction of
        /// each animation.
        /// </summary>
        internal Align m_Alignment;
        internal bool m_AllowShadow;
        internal bool m_Visible;
        /// <summary>
        /// Set by SetSize when the content is too tall. It makes ShowWindow shift commands below
        /// the up arrow and makes HideCommands reserve the top and bottom bands.
        /// </summary>
        internal bool m_Scrolling;
        internal bool m_SolidBackground;
        internal bool m_Embedded;
        internal bool m_Active;
        /// <summary>
        /// True for the chevron menu of a floating toolbar.
        /// </summary>
        internal bool m_bFloating;
        /// <summary>
        /// Set by CreateParams to the main window when there is one, and used by FitWindowInScreen
        /// to convert embedded locations to screen coordinates.
        /// </summary>
        internal Control m_TopWindow;
        internal NMenuOptions m_MenuOptions;
        #endregion

        #region UI Overrides

        #region OnLoad
        protected override void OnLoad()
        {
        }
        #endregion

        #region CreateParams
        protected override CreateParams CreateParams
        {
            get
            {
                // In the designer the default parameters are kept, so the control is hosted like
                // an ordinary child.
                if(DesignMode)
                    return base.CreateParams;

                CreateParams create = base.CreateParams;

                // The style is replaced rather than combined, so only WS_POPUP is set.
                create.Style = WS_POPUP;
                
                Control main = NUIManager.MainWindow;
                if(main != null)
                {
                    // The main window becomes the owner, so the popup is tied to it instead of
                    // standing alone.
                    create.Parent = main.Handle;
                    m_TopWindow = main;
                }
                else
                {				
                    create.Parent = IntPtr.Zero;
                    m_TopWindow = null;
                }
                // Topmost keeps the menu above other windows; a tool window does not appear in the
                // taskbar.
                create.ExStyle = WS_EX_TOPMOST | WS_EX_TOOLWINDOW;
                return create;
            }
        }

        #endregion

        #region WndProc
        protected override void WndProc(ref Message m)
        {			
            switch(m.Msg)
            {
                case WM_MOUSEACTIVATE:
                   // Returning MA_NOACTIVATE without calling the base handler means a click does
                   // not activate the menu, so the previously focused window keeps focus.
                   const uint MA_NOACTIVATE  = 3;
                   m.Result = (IntPtr)MA_NOACTIVATE;
                   return;
            }
            base.WndProc (ref m);
        }
        #endregion

        #endregion

        #region Events
        protected override void OnParentChanged(EventArgs e)
        {
            base.OnParentChanged(e);
            // Unless the menu is explicitly embedded, a new parent is undone: the Embedded setter
            // detaches the window and makes it top-level again.
            if(!m_Embedded)
            {
                Embedded = false;
            }
        }
        protected override void UpdateChildControl(Control c)
        {
            if(c == null)
                return;
            // Child controls, such as hosted controls and scroll arrows, take on the menu
            // renderer's palette.
            NUIManager.ApplyPalette(c, m_Renderer.m_Palette, false);
        }

        #region Mouse Events
        protected override void OnMouseUp(MouseEventArgs e)
        {
            if(e.Button != MouseButtons.Left)
                return;

            // While the mouse tool holds capture, a release does not click a command here.
            if(MouseTool.IsCaptured())
                return;

            NCommand comm = MouseTool.OnMouseUp(e);

            if(comm == null)
                return;

            // Auto-close commands close the whole menu chain first, so their Click handlers run
            // with the menus hidden.
            if(comm.m_Properties.m_bAutoClose)
                OnExitLoopAll();

            comm.PerformClick();	
        }
        protected override void OnMouseDown(MouseEventArgs e)
        {
            if(MouseTool.IsCaptured())
            {
                m_CustomizeTool.OnMouseDown(e);
                return;
            }

            MouseTool.OnMouseDown(e);
        }
        protected override void OnMouseLeave(EventArgs e)
        {
            // A hosted control that has focus keeps its hovered command when the mouse leaves, so
            // typing into it is not interrupted.
            NCommand comm = m_Commands[CommandState.Hovered];
            if(comm is NControlHostCommand && ((NControlHostCommand)comm).Focused)
                return;

            base.OnMouseLeave(e);
            // After the base handling, the dropped-down command is repainted, because its look
            // depends on the hover state.
            comm = m_Commands[CommandState.DroppedDown];
            if(comm != null)
                Invalidate(comm.m_VisualState.m_Bounds);
        }
        #endregion

        #endregion

        #region Initialization
        protected override void PreInit()
        {
            // NNestedContextMenu sets this flag to true, so the two classes differ here.
            m_bAcceptCommandsSet = false;
        }
        protected override void InitDefault()
        {
            m_MenuOptions = new NMenuOptions();
            Font = SystemInformation.MenuFont;
            base.InitDefault();
            m_Visible = false;
            m_Active = true;
            // A shadow is allowed only when NUser32 reports that the system can draw one.
            m_AllowShadow = NUser32.CanHaveShadow();
            m_Alignment = Align.Default;
            m_bShowTooltips = false;
            // Commands are stacked in one column, and every item gets the width of the widest.
            m_CommandLayout = CommandLayout.VerticalMaxWidth;
            BackColor = SystemColors.Window;
            m_CommandStyle = CommandStyle.ImageAndText;
        }
        protected override void PerformDispose()
        {
            m_Visible = false;
            // The window leaves the popup list that ShowWindow added it to.
            NPopupMenu.Remove(this);
            if(m_Shadow != null)
                m_Shadow.Dispose();

            base.PerformDispose();
        }
        protected override NCommandRenderer CreateRendererCore()
        {
            return new NMenuRenderer(this);
        }
        internal override void CreateKeyTool()
        {
            m_kb = new NMenuKeyboardTool(this);
        }
        protected override void CreateMouseToolCore()
        {
            m_Mouse = new NMenuMouseTool(this);
        }
        #endregion

        #region Methods

        #region Public
        public override NCommandParent TopLevelParent 
        {
            get
            {
                // A submenu asks its parent command, which walks up the chain to the root bar or
                // context menu. A menu with no parent command is its own root. ShowWindow and
                // OnExitLoopAll rely on this.
                if(m_Parent != null)
                    return m_Parent.TopLevelParent;
                else
                    return this;
            }
        }
        protected internal virtual void Show(NCommand parent, bool animate)
        {
            // A solid background is used only when no background image is set in the options.
            m_SolidBackground = m_MenuOptions.m_BackgroundImageInfo.img == null;

            AllowDrop = (m_Manager != null && NCommandBarsManager.m_DragsEnabled);

            // The parent command must be set before the layout steps, because AdjustAlignment and
            // AdjustLocation read it.
            m_Parent = parent;
            
            // Measuring, sizing and arranging come first because alignment and location depend on
            // the final Width and Height.
            MeasureCommands();
            SetSize();
            m_Layout.Arrange();
            AdjustAlignment();
            AdjustLocation();
            ShowWindow(animate);
        }
        /// <summary>
        /// This is the context-menu path. Without a parent command AdjustAlignment returns at once,
        /// the point is clamped to the screen, and animation is always requested.
        /// </summary>
        public virtual void Show(Point pt)
        {
            MeasureCommands();
            SetSize();	
            m_Layout.Arrange();
            AdjustAlignment();	
            AdjustLocation(pt);
            ShowWindow(true);
        }
        #endregion

        #region Protected

        #region Commands
        protected internal override void SetSize()
        {
            // For example, a preferred size of 200x300 with a 1000-pixel-high working area gives
            // 204x304. A preferred height of 1000 fails the check (1004 > 1000), so the height
            // becomes 1000 and scrolling is switched on.
            Size size = m_Layout.GetPrefferedSize();
            Rectangle workingArea = SystemInformation.WorkingArea;

            // Four pixels are added to the width, and to the height when the height fits.
            size.Width += 4;
            if(size.Height + 4 <= workingArea.Height)
            {
                size.Height += 4;
                base.Size = size;
                return;
            }

            size.Height = workingArea.Height;
            base.Size = size;
            CreateScrollBars();
            m_Scrolling = true;

            // After scrolling is switched on, each command's visibility is reapplied from its own
            // visible flag.
            foreach(NCommand comm in m_Commands)
            {
                comm.SetVisibility(comm.m_Properties.m_bVisible, false);
            }
        }
        /// <summary>
        /// An item is the image column, the text with a margin of 4 and 8, the shortcut with a gap of
        /// 16 and the arrow wide, and at least as high as the command size of the options.
        /// </summary>
        protected internal override void MeasureCommand(MeasureCommandEventArgs args)
        {
            NCommand comm = args.m_Command;
            NMenuRenderer renderer = (NMenuRenderer)m_Renderer;
            // The column width must be refreshed before m_iColumnWidth is read below.
            renderer.UpdateColumnWidth();

            Size text = NUIRenderer.MeasureText(args.m_Graphics, comm.m_Properties.m_sText, Font, renderer.m_SF);
            Size shortcut = Size.Empty;
            if(!comm.m_Properties.m_Shortcut.IsEmpty())
                shortcut = NUIRenderer.MeasureText(args.m_Graphics, comm.m_Properties.m_Shortcut.ToString(), Font, renderer.m_sfRight);
            comm.m_VisualState.m_TextSize = text;
            comm.m_VisualState.m_ShortcutSize = shortcut;

            // For example, a column of 24, text 60 wide and an arrow 10 wide give 24+4+60+8+10 =
            // 106. A 40-pixel shortcut adds 16+40, for 162 in total. The height is the larger of
            // the option's command height and the text height plus 8.
            int width = renderer.m_iColumnWidth + 4 + text.Width + 8 + m_iArrowWidth;
            if(shortcut.Width > 0)
                width += 16 + shortcut.Width;
            args.m_Size = new Size(width, Math.Max(m_MenuOptions.m_szCommandSize.Height, text.Height + 8));
        }
        protected override void SetHovered(NCommand comm)
        {
            NCommand hovered = m_Commands[CommandState.Hovered];
            if(hovered != null)
                ClearHovered(hovered);

            // The timer restarts only when the hover moves to a different command, so the
            // drop-down delay counts from entering that command.
            if(hovered != comm)
            {
                m_Timer.Stop();
                m_Timer.Start();
            }

            comm.m_VisualState.m_State = CommandState.Hovered;

            // The open drop-down is repainted, because hovering another command changes how it is
            // drawn.
            NCommand dropped = m_Commands[CommandState.DroppedDown];
            if(dropped != null)
                Invalidate(dropped.m_VisualState.m_Bounds);
        }
        /// <summary>
        /// When the timer fires, the hovered command drops its submenu down if the mouse is still
        /// over it; otherwise any open drop-down is closed and the timer stops.
        /// </summary>
        protected override void OnTimer(object sender, EventArgs e)
        {
            // Ticks that arrive during disposal are ignored.
            if(m_bDisposing)
                return;

            NCommand hovered = m_Commands[CommandState.Hovered];
            if(hovered == null)
            {
                m_Timer.Stop();
                return;
            }

            Point pt = PointToClient(Control.MousePosition);
            // The mouse must still be inside the command's bounds, and the command must agree to
            // drop down at that point.
            if(hovered.m_VisualState.m_Bounds.Contains(pt) && hovered.ShouldDropDown(pt, false))
            {
                SetCommandState(hovered, CommandState.DroppedDown);
                return;
            }

            NCommand dropped = m_Commands[CommandState.DroppedDown];
            if(dropped != null)
                ClearDropped(dropped);

            m_Timer.Stop();
        }
        #endregion

        #region Window
        protected internal virtual bool ShouldAnimate() 
        {
            // Any child control, including the scroll arrows that SetSize adds, disables
            // animation, so scrolling menus are never animated. The same applies while the mouse
            // is captured.
            if(Controls.Count > 0 || MouseTool.IsCaptured())
                return false;
            else
                return NUIManager.m_MenuOptions.m_Animation != MenuAnimation.None;
        }
        protected internal virtual void ShowWindow(bool animate) 
        {
            // The window is registered with the top-level parent's hook when that parent provides
            // one, such as a nested context menu.
            NCommandParent top = TopLevelParent;
            if(top is INHookProvider)
                ((INHookProvider)top).Hook.AddChainedWindow(this);

            m_Visible = true;
            NPopupMenu.Add(this);

            // The window is fitted on screen before commands are moved or hidden, because those
            // steps use the final Height.
            FitWindowInScreen();
            
            if(m_Scrolling)
                MoveCommands(0, ScrollArrowHeight);		

            HideCommands();
            SmartRefresh();
            
            if(!animate || !ShouldAnimate())
            {
                // The window is shown without being activated, matching the WM_MOUSEACTIVATE
                // handling.
                NUser32.ShowWindow(Handle, SW_SHOWNOACTIVATE);
            }
            else
            {
                int time = NUIManager.m_MenuOptions.m_AnimLength;
                switch(NUIManager.m_MenuOptions.m_Animation)
                {
                    case MenuAnimation.Fade:
                        NUser32.AnimateWindow(Handle, time, AW_BLEND);
                        break;
                    case MenuAnimation.Slide:
                        SlideIn(time);
                        break;
                    case MenuAnimation.Scroll:
                        ScrollIn(time);
                        break;
                    case MenuAnimation.Unfold:
                        UnfoldIn(time);
                        break;
                }
            }
            
            // The shadow is added after the window is visible, whichever way it was shown.
            AddShadow();
        }

        internal void AddShadow() 
        {
            // Any earlier shadow is disposed first, so repeated calls do not stack shadows.
            if(m_Shadow != null)
                m_Shadow.Dispose();

            // A shadow needs the window's own permission, this menu's options and the global menu
            // options all enabled, and no mouse capture.
            if(!m_AllowShadow || !m_MenuOptions.m_Shadow || MouseTool.IsCaptured())
                return;

            if(!NUIManager.m_MenuOptions.m_Shadow)
                return;

            m_Shadow = new ShadowWindow(this);
            m_Shadow.ShowWindow();
        }

        #region Animations
        internal void SlideIn(int time) 
        {
            // The slide runs in the direction the menu opens: Default is treated like Right (left
            // to right), Left runs right to left, Bottom downward and Top upward.
            switch(m_Alignment) 
            {
                case Align.Default:
                case Align.Right:
                    NUser32.AnimateWindow(Handle, time, AW_SLIDE | AW_HOR_POSITIVE);
                    break;
                case Align.Left:
                    NUser32.AnimateWindow(Handle, time, AW_SLIDE | AW_HOR_NEGATIVE);
                    break;
                case Align.Bottom:
                    NUser32.AnimateWindow(Handle, time, AW_SLIDE | AW_VER_POSITIVE);
                    break;
                case Align.Top:
                    NUser32.AnimateWindow(Handle, time, AW_SLIDE | AW_VER_NEGATIVE);
                    break;
            }
        }
        internal void ScrollIn(int time) 
        {
            // The same direction mapping as SlideIn, but without AW_SLIDE, so AnimateWindow rolls
            // the window in.
            switch(m_Alignment) 
            {
                case Align.Default:
                case Align.Right:
                    NUser32.AnimateWindow(Handle, time, AW_HOR_POSITIVE);
                    break;
                case Align.Left:
                    NUser32.AnimateWindow(Handle, time, AW_HOR_NEGATIVE);
                    break;
                case Align.Bottom:
                    NUser32.AnimateWindow(Handle, time, AW_VER_POSITIVE);
                    break;
                case Align.Top:
                    NUser32.AnimateWindow(Handle, time, AW_VER_NEGATIVE);
                    break;
            }   
        }
        internal void UnfoldIn(int time) 
        {
            // Horizontal and vertical flags are combined, so the window unfolds diagonally from
            // the corner next to the parent command.
            switch(m_Alignment) 
            {
                case Align.Right:
                case Align.Bottom:
                case Align.Default:
                    NUser32.AnimateWindow(Handle, time, AW_SLIDE | AW_HOR_POSITIVE | AW_VER_POSITIVE);
                    break;
                case Align.Left:
                    NUser32.AnimateWindow(Handle, time, AW_SLIDE | AW_HOR_NEGATIVE | AW_VER_POSITIVE);
                    break;
                case Align.Top:
                    NUser32.AnimateWindow(Handle, time, AW_SLIDE | AW_HOR_POSITIVE | AW_VER_NEGATIVE);
                    break;
            }
        }
        #endregion

        #region Location
        protected internal virtual void AdjustLocation(Point pt) 
        {
            // For example, with a screen right edge of 1280 and a width of 200, X = 1200 becomes
            // 1080. Negative results are then clamped to 0.
            Rectangle screen = Screen.PrimaryScreen.WorkingArea;

            if(pt.X + Width > screen.Right)
                pt.X = screen.Right - Width;

            if(pt.Y + Height > screen.Bottom)
                pt.Y = screen.Bottom - Height;

            pt.X = Math.Max(pt.X, 0);
            pt.Y = Math.Max(pt.Y, 0);
            Location = pt;
        }
        protected internal virtual void AdjustLocation() 
        {
            if(m_Parent == null)
                return;

            // The parent command's bounds are converted to screen coordinates through the control
            // that owns that command.
            Rectangle bnds = m_Parent.m_Parent.RectangleToScreen(m_Parent.m_VisualState.m_Bounds);

            int left = 0;
            int top = 0;

            // Under a toolbar the menu overlaps the button by one pixel. Under another menu it
            // leaves a one-pixel gap: for Right alignment at bnds.Right = 300, that gives 299
            // versus 301.
            bool trans = m_Parent.m_Parent is NToolbar;

            switch(m_Alignment) 
            {
                case Align.Bottom:
                    left = bnds.Left;
                    top = bnds.Bottom - 1;
                    break;
                case Align.Right:
                    if(trans)
                        left = bnds.Right - 1;
                    else
                        left = bnds.Right + 1;
                    top = bnds.Top;
                    break;
                case Align.Left:
                    if(trans)
                        left = bnds.Left - Width + 1;
                    else
                        left = bnds.Left - Width - 1;
                    top = bnds.Top;
                    break;
                case Align.Top:
                    left = bnds.Left;
                    top = bnds.Top - Height + 1;
                    break;
            }

            Point pt = new Point(left, top);
            Location = pt;
        }
        protected internal virtual void AdjustAlignment() 
        {
            if(m_Parent == null)
                return;

            Rectangle screen = Screen.PrimaryScreen.WorkingArea;
            Rectangle bnds = m_Parent.m_VisualState.m_Bounds;
            bnds = m_Parent.m_Parent.RectangleToScreen(bnds);

            bool trans = m_Parent.m_Parent is NToolbar;

            if(trans) 
            {
                // On a horizontal toolbar the menu opens below if it fits; otherwise above if
                // there is room, otherwise left or right. For example, with a screen bottom of
                // 1000, a button at top 900 and 25 high, and a menu 200 high: 900+200+25 = 1125
                // exceeds 1000, and 900-200 = 700 > 1, so the menu opens above.
                switch(m_Parent.m_Parent.m_CommandLayout) 
                {
                    case CommandLayout.HorizontalSingleRow:
                    case CommandLayout.HorizontalWrapping:
                        if (bnds.Top + Height + bnds.Height > screen.Bottom) 
                        {
                            if(bnds.Top - Height > 1)
                                m_Alignment = Align.Top;
                            else if (bnds.Left + Width + bnds.Width > screen.Right) 
                                m_Alignment = Align.Left;
                            else
                                m_Alignment = Align.Right;
                        }
                        else
                        {
                            m_Alignment = Align.Bottom;
                        }
                        return;

                    case CommandLayout.VerticalMaxWidth:
                    case CommandLayout.VerticalSingleColumn:
                    case CommandLayout.VerticalWrapping:
                        // On a vertical toolbar the menu opens to the left when opening right
                        // would come within one button width of the screen edge.
                        if (bnds.Left + Width + bnds.Width > screen.Right - bnds.Width) 
                        {
                            m_Alignment = Align.Left;
                        }
                        else 
                        {
                            m_Alignment = Align.Right;
                        }
                        return;
                }
            }
            else 
            {
                // A submenu of a menu opens left when its right edge would come within the parent
                // command's width of the screen edge.
                if (bnds.Left + Width > screen.Right - bnds.Width) 
                {
                    m_Alignment = Align.Left;
                }
                else 
                {
                    m_Alignment = Align.Right;
                }
            }
        }
        protected internal virtual void FitWindowInScreen() 
        {
            //check if the window is partially off the screen; fit it within the screen
            Rectangle screen = Screen.PrimaryScreen.WorkingArea;
            
            Point pt = Bounds.Location;
            if(m_TopWindow != null && m_Embedded)
                pt = m_TopWindow.PointToScreen(pt);

            // Only the axis along the parent command is corrected. Side menus are pulled up, and
            // top or bottom menus are pulled left. Default alignment is not adjusted.
            switch(m_Alignment) 
            {
                case Align.Left:
                case Align.Right:
                    if(pt.Y + Height > screen.Bottom)
                        pt.Y = screen.Bottom - Height + 1;
                    break;

                case Align.Top:
                case Align.Bottom:
                    if(pt.X + Width > screen.Right)
                        pt.X = screen.Right - Width - 1;
                    break;
            }
            Location = pt;
        }
        #endregion

        #region Loop
        internal void OnExitLoopAll() 
        {
            // The loop is ended at the root parent so the whole chain of submenus closes together.
            NCommandParent parent = TopLevelParent;
            if(parent is INHookProvider)
                ((INHookProvider)parent).ExitLoop();
        }
        #endregion

        #region Scrolling
        internal void CreateScrollBars()
        {
            // Arrows of an earlier sizing are replaced.
            if(m_UpArrow != null)
            {
                m_UpArrow.Dispose();
                m_DownArrow.Dispose();
            }
            // up arrow for scrolling
            m_UpArrow = new NMenuScrollArrow(this, Direction.Top);
            m_UpArrow.Location = new System.Drawing.Point(1, 2);
            m_UpArrow.Height = ScrollArrowHeight;
            m_UpArrow.Width = Width - 2;
            // The up arrow starts disabled because commands begin at the top. MoveForScrolling
            // enables it later.
            m_UpArrow.Enabled = false;
            Controls.Add(m_UpArrow);

            // down arrow for scrolling
            m_DownArrow = new NMenuScrollArrow(this, Direction.Bottom);
            // For a 1000-pixel window the down arrow sits at y = 976 and spans to 998.
            m_DownArrow.Location = new  System.Drawing.Point(1, Height - ScrollAreaHeight);
            m_DownArrow.Height = ScrollArrowHeight;
            m_DownArrow.Width = Width - 2;
            Controls.Add(m_DownArrow);
        }   
        /// <summary>
        /// Every command is offset by scrollV. Any that enter the top or bottom band are hidden,
        /// and the arrow on the hidden side is enabled. For example, with Height 1000, a command
        /// moved to y = 10 is hidden and enables the up arrow; one at y = 960 that is 22 high ends
        /// at 982 &gt; 976, so it is hidden and enables the down arrow.
        /// </summary>
        internal void MoveForScrolling(int scrollV) 
        {
            Point loc;
            NCommand comm;
            Rectangle bnds;
            
            int comms = m_Commands.Count;

            bool bScrolledUp = false;
            bool bScrolledDown = false;

            for(int i = 0; i < comms; i++) 
            {
                comm = m_Commands[i];
                bnds = comm.m_VisualState.m_Bounds;
                loc = bnds.Location;
                loc.Offset(0, scrollV);
                comm.SetLocation(loc);

                bnds = comm.m_VisualState.m_Bounds;

                // Only commands flagged visible count toward enabling the arrows. Hidden ones fall
                // through and stay hidden.
                if(bnds.Y < ScrollAreaHeight && comm.m_Properties.m_bVisible) 
                {
                    comm.SetVisibility(false, false);
                    bScrolledUp = true;
                }
                else if(bnds.Y + bnds.Height > Height - ScrollAreaHeight && comm.m_Properties.m_bVisible) 
                {
                    comm.SetVisibility(false, false);
                    bScrolledDown = true;
                }
                else 
                {
                    comm.SetVisibility(comm.m_Properties.m_bVisible, false);
                }
            }

            m_UpArrow.Enabled = bScrolledUp;
            m_DownArrow.Enabled = bScrolledDown;
        }
        /// <summary>
        /// This matches the visibility rule of MoveForScrolling without moving anything or touching
        /// the arrows. When not scrolling the band is 0, so only commands that extend past the
        /// window are hidden.
        /// </summary>
        internal void HideCommands() 
        {
            NCommand comm; int top;
            int comms = m_Commands.Count;
            top = m_Scrolling ? ScrollAreaHeight : 0;
            for(int i = 0; i < comms; i++) 
            {
                comm = m_Commands[i];
                Rectangle bnds = comm.m_VisualState.m_Bounds;

                if (bnds.Y < top || bnds.Y + bnds.Height > Height - top) 
                {
                    comm.SetVisibility(false, false);
                }
                else 
                {
                    comm.SetVisibility(comm.m_Properties.m_bVisible, false);
                }	    
            }
        }
        internal void MoveCommands(int scrollH, int scrollV) 
        {
            Point loc;
            NCommand comm;

            int comms = m_Commands.Count;
            for(int i = 0; i < comms; i++) 
            {
                comm = m_Commands[i];
                loc = comm.m_VisualState.m_Bounds.Location;
                loc.Offset(scrollH, scrollV);
                comm.SetLocation(loc);
            }
        }
        #endregion
        #endregion

        #endregion
        #endregion

        #region Properties
        internal bool Embedded
        {
            get
            {
                return m_Embedded;
            }
            set
            {
                // Setting true only records the flag. Setting false while parented detaches the
                // window and makes it top-level again.
                m_Embedded = value;
                if(value || Parent == null)
                    return;

                Parent = null;
                SetTopLevel(true);
            }
        }
        public NMenuOptions MenuOptions
        {
            get
            {
                return m_MenuOptions;
            }
            set
            {
                m_MenuOptions = value;
            }
        }
        /// <summary>
        /// Read-only; the value comes from AdjustAlignment on each submenu show.
        /// </summary>
        public Align Alignment
        {
            get
            {
                return m_Alignment;
            }
        }
        /// <summary>
        /// The command whose submenu this window is; null for a context menu.
        /// </summary>
        public NCommand ParentCommand
        {
            get
            {
                return m_Parent;
            }
        }
        internal NMenuMouseTool MouseTool
        {
            get
            {
                // This cast holds because CreateMouseToolCore creates an NMenuMouseTool.
                // Subclasses that override that method must keep that type.
                return (NMenuMouseTool)m_Mouse;
            }
        }
        #endregion
    }
}

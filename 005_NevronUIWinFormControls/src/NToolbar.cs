using System;
using System.Drawing;
using System.Windows.Forms;
using System.ComponentModel;

using Nevron.Utility;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// NToolbar control is an implementation of a contextual command parent.
	/// </summary>
	[DesignerAttribute(typeof(NToolbarControlDesigner))]
	[ToolboxBitmap(typeof(NToolbar), "Resources.ToolboxBitmaps.NToolbar.bmp")]
	[ToolboxItem(true)]
	[LicenseProvider(typeof(NControlsLicenseProvider))]
	public class NToolbar : NCommandParent, INHookProvider
	{
		#region Construction / Destruction
		/// <summary>
		/// Constructs a new instance of the NToolbar class.
		/// </summary>
		public NToolbar():base()
		{}
		#endregion

		// Methods
		#region ToString
		/// <summary>
		/// Implementation of ToString.
		/// </summary>
		/// <returns></returns>
		public override string ToString()
		{
			// An empty Text falls back to a fixed display name.
			if(this.Text.Length == 0)
				return "Nevron Toolbar";
			
			return this.Text;
		}
		#endregion
		#region Initialization
		/// <summary>
		/// Called to initialize only default values.
		/// </summary>
		protected override void InitDefault()
		{
			base.InitDefault ();

			m_BackgroundType = BackgroundType.SolidColor;
			m_bShowCaption = false;
			m_bVertical = false;
			m_bAutoSize = true;
			m_Hook = new NCommandParentHook(this);

			m_MessageLoopEntered = false;	
			m_CommandStyle = CommandStyle.Image;
			m_iCaptionHeight = SystemInformation.ToolWindowCaptionHeight;
		}
		/// <summary>
		/// Overriden. Performs cleanup.
		/// </summary>
		/// <param name="disposing"></param>
		protected override void Dispose( bool disposing )
		{
			// Ends a running menu loop before base disposal so the hook is not left active on a
			// disposed control.
			if(disposing && m_MessageLoopEntered == true)
				ExitLoop();

			base.Dispose( disposing );		
		}
		#endregion
		#region OnResize Event Handler
		/// <summary>
		/// Overriden. The OnResize event.
		/// </summary>
		/// <param name="e"></param>
		protected override void OnResize(EventArgs e)
		{	
			base.OnResize (e);

			UpdateAfterResize();
		}
		#endregion
		#region CreateRendererCore
		/// <summary>
		/// Overriden. Creates a toolbar renderer.
		/// </summary>
		/// <returns></returns>
		protected override NCommandRenderer CreateRendererCore()
		{
			return new NToolbarRenderer(this);
		}
		#endregion
		#region CreateCommandsCore
		protected override NCommandCollection CreateCommandsCore()
		{
			return new NToolbarCommandCollection(this);
		}
		/// <summary>
		/// A toolbar is walked with the arrow keys while its loop runs.
		/// </summary>
		internal override void CreateKeyTool()
		{
			m_kb = new NToolbarKeyboardTool(this);
		}
		#endregion

		#region CanHavePendant
		/// <summary>
		/// Determines whether pendants are allowed.
		/// </summary>
		/// <returns>true if pendants are allowed, otherwise false</returns>
		protected internal virtual bool CanHavePendant()
		{
			return true;
		}
		#endregion

		#region GetMinSize
		/// <summary>
		/// Returns the minimum size for the command parent.
		/// </summary>
		/// <returns></returns>
		protected internal override Size GetMinSize()
		{
			// Example: with m_MinSize 20x20 and a caption height of 18, a captioned toolbar gets a
			// minimum of 38 (2*18+2) by 38.
			Size size = m_iMinCommandParentSize;

			if(m_bShowCaption == true)
			{
				size.Height += m_iCaptionHeight;
				size.Width = (2 * m_iCaptionHeight) + 2;
			}

			return size;
		}
		#endregion
		#region SetSize
		/// <summary>
		/// Automatically sets the size.
		/// </summary>
		protected internal override void SetSize()
		{			
			// Check for auto sizing
			if(ShouldUpdateOnResize() == false)
				return;

			// Border allowance on the cross axis is 6 pixels; the gap along the main axis starts
			// at 4 and grows by GRIPPER_SIZE when a gripper is shown.
			int nBorder = 1 + 1 + 2 + 2;	
			int nGap = 4;

			Size size = m_Layout.GetPrefferedSize();
			// The content size is capped by m_PreferedSize only when auto-sizing is off, so
			// auto-sizing lets the toolbar grow to fit its commands.
			if(m_bAutoSize == false)
			{
				size.Width = Math.Min(m_PreferedSize.Width, size.Width);
				size.Height = Math.Min(m_PreferedSize.Height, size.Height);
			}

			if(m_bShowGripper == true)
				nGap += NCommandConstants.GRIPPER_SIZE;

			switch(m_CommandLayout)
			{
				case CommandLayout.HorizontalSingleRow:				
					// Single-row and single-column layouts keep their current size when
					// auto-sizing is off, while wrapping layouts fall back to the preferred length
					// along the wrap axis.
					if(m_bAutoSize == false)
						return;

					size.Width  += nGap;
					size.Height += nBorder;
					break;
				case CommandLayout.HorizontalWrapping:					
					size.Height += nBorder;
					if(m_bAutoSize == true)
						size.Width  += nGap;
					else
						size.Width = m_PreferedSize.Width;
					break;
				case CommandLayout.VerticalSingleColumn:
					if(m_bAutoSize == false)
						return;

					size.Width  += nBorder;
					size.Height += nGap;
					break;
				case CommandLayout.VerticalWrapping:
					size.Width  += nBorder;
					if(m_bAutoSize == true)
					{
						// In vertical wrapping the height gets the border allowance, not nGap, and
						// the gripper is added separately.
						size.Height += nBorder;
						if(m_bShowGripper == true)
							size.Height += NCommandConstants.GRIPPER_SIZE;
					}
					else
						size.Height = m_PreferedSize.Height;
					break;
				case CommandLayout.VerticalMaxWidth:					
					if(m_bAutoSize == false)
						return;

					size.Width += nBorder;
					size.Height += nBorder;
					if(m_bShowGripper == true)
						size.Height += NCommandConstants.GRIPPER_SIZE;
					break;
			}	
			
			this.Size = size;
		}
		#endregion
		#region MeasureCommand
		/// <summary>
		/// A toolbar command holds its image cell (the image size plus 4) and its text (plus a
		/// margin of 8), whichever its style shows, and the arrow of a drop-down; it is at least
		/// the image size plus 6 each way. In the vertical column and wrapping layouts the text runs
		/// top to bottom, so the length goes along the height.
		/// </summary>
		protected internal override void MeasureCommand(MeasureCommandEventArgs args)
		{
			NCommand comm = args.m_Command;
			CommandStyle style = comm.m_VisualState.m_Style;

			Size text = Size.Empty;
			if(style != CommandStyle.Image && !string.IsNullOrEmpty(comm.m_Properties.m_sText))
				text = NUIRenderer.MeasureText(args.m_Graphics, comm.m_Properties.m_sText, Font, m_Renderer.m_SF);
			comm.m_VisualState.m_TextSize = text;

			Size image = Size.Empty;
			if(style != CommandStyle.Text && comm.GetImage() != null)
				image = new Size(m_iImageSize.Width + 4, m_iImageSize.Height + 4);

			int length = Math.Max(m_iImageSize.Width + 6, image.Width + (text.Width > 0 ? text.Width + 8 : 0));
			int thickness = Math.Max(m_iImageSize.Height + 6, Math.Max(image.Height, text.Height + 6));
			int arrow = comm.ShouldShowArrow() ? m_iArrowWidth : 0;

			if(m_CommandLayout == CommandLayout.VerticalSingleColumn || m_CommandLayout == CommandLayout.VerticalWrapping)
				args.m_Size = new Size(thickness + arrow, length);
			else
				args.m_Size = new Size(length + arrow, thickness);
		}
		#endregion
		#region SetDropped
		/// <summary>
		/// Sets the drop down state for the command comm.
		/// </summary>
		/// <param name="comm"></param>
		protected override void SetDropped(NCommand comm)
		{
			// Suppressed while a message box is active. Only the first drop-down of a loop enters
			// the message loop; switching from an already dropped command reuses the running loop,
			// so bHMenu is cleared below.
			bool bHMenu = !NCommandBarsManager.m_bMsgBoxActive;

			// At most one command is dropped down at a time; the previous one is reset to Default
			// and its menu closed before the new one is dropped.
			NCommand hovered = (NCommand)m_Commands[CommandState.DroppedDown];
			if(hovered != null)
			{
				bHMenu = false;
				hovered.m_VisualState.m_State = CommandState.Default;
				hovered.CloseMenu();
				m_Mouse.m_CanClearDroppedOnMouseUp = false;
				this.Invalidate(hovered.m_VisualState.m_Bounds, true);
			}			
			comm.m_VisualState.m_State = CommandState.DroppedDown;
			this.Invalidate(comm.m_VisualState.m_Bounds, true);
			// Forces the dropped state to paint before ShowMenu, since the custom message loop
			// that follows may delay normal painting.
			this.Update();

			comm.ShowMenu(bHMenu);

			if(bHMenu == true)
				this.EnterLoop();
		}
		#endregion
		#region ClearDropped
		/// <summary>
		/// Clears the dropped state. After that the command is rendered in the hovered
		/// state if the mouse is over its bounds.
		/// </summary>
		/// <param name="comm"></param>
		protected internal override void ClearDropped(NCommand comm)
		{
			base.ClearDropped (comm);

			// Close the active menu loop if any.
			if(m_MessageLoopEntered && !m_bContextPendantActive)
				ExitLoop();			
		}
		#endregion		
		#region OnMouseDown
		/// <summary>
		/// Overriden. MouseDown event handler.
		/// </summary>
		/// <param name="e"></param>
		protected override void OnMouseDown(MouseEventArgs e)
		{			
			if(this.Parent is FloatingForm)
				this.Parent.BringToFront();

			// A disposing toolbar ignores the press.
			if(m_bDisposing == true) 
				return;

			Point pit = new Point(e.X, e.Y);
			if(IsOverCaption(pit) == true)
			{				
				// A double click on the caption is left to OnDoubleClick; otherwise the press
				// starts a move.
				bool result = e.Clicks > 1;

				if(result == true)
					return;

		
				BeginMove(pit);
				base.OnMouseDown (e);
				return;
			}
			// Check for the left button, if right - skip the original message,
			// because a context menu will probably be displayed.
			else if(e.Button != MouseButtons.Left) 
			{	
				ExitLoop();
				base.OnMouseDown (e);
				return;
			}

			// Only handle the message if a command is clicked
			// note: dropped commands are removed from this list.				
			NCommand comm = m_Mouse.OnMouseDown(e);
			if(comm != null)
			{
				// A press on the already dropped command is ignored, so the open menu stays open
				// instead of closing and reopening.
				if(comm.m_VisualState.m_State == CommandState.DroppedDown)
					return;

				ExitLoop();
				base.OnMouseDown (e);
				return;
			}
				
			if(m_MessageLoopEntered == true)			
				ExitLoop();
				
			// A press on empty toolbar area ends any menu loop and starts a move.
			BeginMove(pit);
			base.OnMouseDown (e);
		}
		#endregion
		#region ProcessMnemonic
		/// <summary>
		/// Processes a mnemonic character.
		/// </summary>
		/// <param name="charCode"></param>
		/// <returns></returns>
		protected override bool ProcessMnemonic(char charCode)
		{
			// Mnemonics work only with Alt alone held; Alt+Shift or Alt+Ctrl return false.
			if(Control.ModifierKeys != Keys.Alt)
				return false;

			foreach(NCommand comm in m_Commands)
			{
                // Image-only commands are skipped because they show no text and so have no visible
                // mnemonic.
                if(comm.m_VisualState.m_bVisible == true && !string.IsNullOrEmpty(comm.m_Properties.m_sText) && comm.m_VisualState.m_Style != CommandStyle.Image)
                {
                    if(Control.IsMnemonic(charCode, comm.m_Properties.m_sText) == true)
                    {
                        // The first matching command wins: a command with a menu is dropped down,
                        // any other is clicked.
                        if(comm.ShouldDropDown(Point.Empty, false) == true)
                        {
                            SetCommandState(comm, CommandState.DroppedDown);
                            return true;
                        }
                        else
                        {
                            comm.PerformClick();
                            return true;
                        }
                    }
                }                
			}

			return false;
		}
		#endregion
		#region OnCommandClick
		/// <summary>
		/// Called when a command has been clicked.
		/// </summary>
		/// <param name="args"></param>
		protected internal override void OnCommandClick(CommandEventArgs args)
		{
			if(m_bDisposing == true)
				return;

			// Commands marked to close popups end the menu loop before the click is passed on.
			if(args.m_Command.m_Properties.m_bAutoClose == true)
				this.ExitLoop();

			base.OnCommandClick (args);
		}
		#endregion		

		#region ShouldSerializeBackgroundType
		[NObfuscatorVisible(false)]
		protected override bool ShouldSerializeBackgroundType()
		{
			return m_BackgroundType != BackgroundType.SolidColor;
		}
		#endregion

		#region Hook

		/// <summary>
		/// Returns the hook used to track windows messages over this NToolbar instance.
		/// </summary>
		[Browsable(false)]
		public NWindowHook Hook
		{
			get
			{
				return m_Hook;
			}
		}
		#endregion
		#region EnterLoop
		/// <summary>
		/// Enters a custom message loop.
		/// </summary>
		public void EnterLoop()
		{
			// The loop is never entered while a message box is active, and re-entry is ignored, so
			// repeated drop-downs do not nest loops.
			if(NCommandBarsManager.m_bMsgBoxActive == true)
				return;

			if(m_MessageLoopEntered)
				return;

			m_MessageLoopEntered = true;                        

			m_bContextPendantActive = true;
			// In design mode a mouse hook replaces the custom message loop; at run time the window
			// procedure hook is installed before the loop starts.
			if(this.DesignMode)
			{
				m_Hook.MouseHook();
				m_Hook.WndProcHook();
			}
			else
			{
				m_Hook.WndProcHook();
				m_Hook.BeginMessageLoop();
			}
		}
		#endregion
		#region ExitLoop
		/// <summary>
		/// Exits the custom message loop.
		/// </summary>
		public void ExitLoop()
		{
			// Does nothing during disposal or when no loop is running, so callers may invoke it
			// unconditionally.
			if(m_bDisposing == true)
				return;

			if(m_MessageLoopEntered == false)
				return;

			// With a pendant open while a message box is active, the floating context confirms
			// instead of clearing the dropped and hovered commands.
			if((m_Commands[CommandState.DroppedDown] is NPendantCommand) && (NCommandBarsManager.m_bMsgBoxActive == true))            
				m_Mouse.m_CanClearDroppedOnMouseUp = false;
			else
			{
				NCommand dropped = (NCommand)m_Commands[CommandState.DroppedDown];
				if(dropped != null)
					ClearDropped(dropped);

				NCommand hovered = (NCommand)m_Commands[CommandState.Hovered];
				if(hovered != null)
					ClearHovered(hovered);	
			}
			
			// The flags are reset before EndMessageLoop, so a nested ExitLoop reached from it
			// returns at the check above.
			m_MessageLoopEntered = false;
			m_bContextPendantActive = false;
			m_Hook.EndMessageLoop(); 			
		}
		/// <summary>
		/// Gets a value indicating whether the custom message loop has been entered.
		/// </summary>
		[Browsable(false)]
		public bool LoopEntered
		{
			get
			{
				return m_MessageLoopEntered;
			}
		}
		#endregion
		#region BeginMove
		/// <summary>
		/// For internal use only. Is called when the toolbar is initiating internal move operation.
		/// </summary>
		/// <param name="pt"></param>
		protected internal virtual void BeginMove(Point pt)
		{			
		}
		#endregion

		#region GetPrefferedSize
		/// <summary>
		/// For internal use only. Returns the preffered size of the command bag for a given client size.
		/// </summary>
		/// <param name="newSize"></param>
		/// <returns></returns>
		protected internal virtual Size GetPrefferedSize(Size newSize)
		{
			// Refreshes the default command list before arranging, so the wrapping uses current
			// commands.
			m_Commands.GetCommands (LoadType.Default, false);

			switch(m_CommandLayout)
			{
				case CommandLayout.HorizontalWrapping: 
					m_Layout.ArrangeHorizontalWrapping (newSize.Width);
					break;
				case CommandLayout.VerticalWrapping: 
					m_Layout.ArrangeVerticalWrapping (newSize.Height);
					break;
			}

			Size prefferedSize = m_Layout.GetPrefferedSize();	
			switch(m_CommandLayout)
			{
				case CommandLayout.HorizontalWrapping: 					
					// Example: without a gripper a wrapped horizontal layout 100 wide becomes 104
					// (2+2), but never narrower than the width requested.
					int cx = m_bShowGripper == true ? NCommandConstants.GRIPPER_SIZE : 2;
					prefferedSize.Width += (cx + 2);		
					prefferedSize.Width = Math.Max(prefferedSize.Width, newSize.Width);
					prefferedSize.Height += 5;
					break;
				case CommandLayout.VerticalWrapping: 
					int cy = m_bShowGripper == true ? NCommandConstants.GRIPPER_SIZE : 2;
					prefferedSize.Height += (cy + 2);		
					prefferedSize.Height = Math.Max(prefferedSize.Height, newSize.Height);
					prefferedSize.Width += 5;
					break;
			}
			
			return prefferedSize;
		}
		#endregion
		#region ShouldUpdateOnResize
		/// <summary>
		/// Should update the command bag layout after resize.
		/// </summary>
		/// <returns></returns>
		protected internal virtual bool ShouldUpdateOnResize()
		{
			// A nonzero lock count suspends resizing; then UpdateAfterResize only re-arranges.
			if(m_nSuspendCount != 0)
				return false;

			if(m_bVertical == true)
				return true;

			if(m_bAutoSize == true)
				return true;

			return false;
		}
		#endregion
		#region UpdateAfterResize
		/// <summary>
		/// Should update the command bag layout after resize.
		/// </summary>
		/// <returns></returns>
		protected internal virtual void UpdateAfterResize()
		{
			if(ShouldUpdateOnResize() == false)
			{
				m_Layout.Arrange();
				return;
			}

			switch(m_CommandLayout)
			{
				// Wrapping layouts arrange first because their size depends on the wrap result;
				// other layouts size first and then arrange within the new bounds.
				case CommandLayout.HorizontalWrapping: 
				case CommandLayout.VerticalWrapping: 
					m_Layout.Arrange();
					SetSize();
					break;
				default:
					SetSize();
					m_Layout.Arrange();
					break;
			}				
		}
		#endregion

		#region DetermineLayout
		internal void DetermineLayout()
		{
			// Left and right docking wrap horizontal toolbars into columns; other dock styles use
			// a single row or column.
			CommandLayout layout = CommandLayout.HorizontalSingleRow;
			switch(this.Dock)
			{
				case DockStyle.None:
				case DockStyle.Top:
				case DockStyle.Bottom:
					layout = m_bVertical == true ? CommandLayout.VerticalSingleColumn : CommandLayout.HorizontalSingleRow;
					break;
				case DockStyle.Left:
				case DockStyle.Right:
					layout = m_bVertical == true ? CommandLayout.VerticalMaxWidth : CommandLayout.HorizontalWrapping;
					break;
			}

			SetLayout(layout, true);
		}
		#endregion		

		// Properties
		#region TopLevelParent
		/// <summary>
		/// Gets the top level parent.
		/// </summary>
		public override NCommandParent TopLevelParent
		{
			get
			{
				return this;
			}
		}
		#endregion
		
		#region AutoSize
        /// <summary>
        /// Gets or sets a value whether the NToolbar will perform autosizing.
        /// </summary>
        [DefaultValue(true)]
		[Category("Nevron.Toolbar")]
        [Description("Gets or sets a value whether the NToolbar will perform autosizing.")]
        public virtual bool AutoSize
		{
			get
			{
				return m_bAutoSize;
			}
			set
			{
				if(m_bAutoSize == value)
					return;

				m_bAutoSize = value;

				// Turning auto-sizing off restores m_PreferedSize as the control size.
				if((value == true))				
					SetSize();								
				else
				// Restore the actual size.
				this.Size = m_PreferedSize;
			}
		}
		#endregion
		#region CaptionHeight
		/// <summary>
		/// Gets or sets the height of the caption.
		/// </summary>
		[Description("Gets or sets the height of the caption.")]
        [Category("Nevron.CommandParent")]
		public virtual int CaptionHeight
		{
			get
			{
				return m_iCaptionHeight;
			}
			set
			{
				if(m_iCaptionHeight == value)
					return;

				// Allowed range is the system tool window caption height through 50 pixels; values
				// outside it throw.
				if(value < SystemInformation.ToolWindowCaptionHeight)
					throw(new ArgumentException("Caption height may not be smaller than the sytem tool window caption height!"));

				if(value > 50)
					throw(new ArgumentException("Caption height may not be higher than 50 pixels!"));

				m_iCaptionHeight = value;

				// Commands are re-laid out only when the caption is shown, since otherwise the
				// height has no visible effect.
				if(m_bShowCaption == true)
					UpdateCommands(true, true);
			}
		}

        [NObfuscatorVisible(false)]
		private bool ShouldSerializeCaptionHeight()
		{
			// The system tool window caption height counts as the default, so only other heights
			// are serialized.
			return m_iCaptionHeight != SystemInformation.ToolWindowCaptionHeight;
		}
		#endregion
        #region HasGripper
		/// <summary>
		/// Gets or sets a value whether the NCommandParent will display a gripper.
		/// </summary>
		[Category("Nevron.CommandParent")]
        [DefaultValue(true)]
        [Description("Gets or sets a value whether the NCommandParent will display a gripper.")]
        public virtual bool HasGripper
		{
			get
			{
				return m_bShowGripper;
			}
			set
			{
				if(m_bShowGripper == value)
					return;

				m_bShowGripper = value;
				UpdateCommands(true, true);
			}
		}
		#endregion

		#region IsOverCaption
		/// <summary>
		/// Whether the point is on the gripper or the caption, but for its commands: the areas that move the toolbar.
		/// </summary>
		internal bool IsOverCaption(Point pt)
		{
			if(m_bShowGripper && m_Renderer.GetGripperRect().Contains(pt))
				return true;

			return m_bShowCaption && pt.Y < m_iCaptionHeight && m_Commands[pt] == null;
		}
		#endregion

		#region Fields
		[NonSerialized]
		internal NCommandParentHook				m_Hook;		
		internal bool						m_bContextPendantActive;
		internal bool						m_bFixedLayout;
		internal bool						m_MessageLoopEntered;
		internal bool						m_bVertical;
		internal bool						m_bAutoSize;
		internal Size						m_PreferedSize;
		#endregion
	}	
}

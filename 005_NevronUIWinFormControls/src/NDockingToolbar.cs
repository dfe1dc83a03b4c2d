#region Using directives

using System;
using System.Collections;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Drawing;
using System.Windows.Forms;
using Nevron.UI;
using Nevron.Utility;
using Nevron.UI.WinForm.Controls;

#endregion Using directives

namespace Nevron.UI.WinForm.Controls
{
	#region NDockingToolbar

	[Designer(typeof(NDockingToolbarDesigner))]
	[ToolboxItem(false)]
 	public class NDockingToolbar : NToolbar, INDockingControl, INShortcutProvider, INSerializable
	{
		#region Fields

		private const int WM_RBUTTONDOWN = 0x0204;

		[NonSerialized()]
		internal NToolbarDockRow m_Row;
		[NonSerialized()]
		internal int m_nPrefferedRowIndex;
		internal NShortcut m_Shortcut;
		internal bool m_bMoving;
		internal bool m_bAllowMakeFloating;
		internal bool m_bAllowMakeDocked;
		internal bool m_bAllowMakeLeft;
		internal bool m_bAllowMakeRight;
		internal bool m_bAllowMakeTop;
		internal bool m_bAllowMakeBottom;
		internal bool m_bAllowRename;
		internal bool m_bAllowHide;
		internal bool m_bAllowDelete;
		internal bool m_bAllowRearrange;
		internal System.Windows.Forms.DockStyle m_DockStyle;
		internal Tb_Dock m_DockStore;
		internal Tb_TbBounds m_RowStore;
		internal System.Drawing.Size m_PrefferedSize;
		internal System.Drawing.Point m_DefaultLocation;
		internal System.Drawing.Point m_StartMousePt;
		internal NPendantCommand m_PendantCommand;
		internal bool m_bHasPendantCommand;
		internal bool m_bHidden;
		internal bool m_bDropDownArrow;
		internal int m_nDropDownSpace;
		private DragFilter m_DragFilter;
		
		#endregion
		
		#region Constructors

		public NDockingToolbar(NCommandBarsManager manager)
		{
			m_Manager = manager;
		}
		public NDockingToolbar()
		{
		}
		#endregion
		
		#region NResource Overrides
		/// <summary>
		/// Performs object-specific tasks associated with freeing, releasing, or resetting unmanaged resources.
		/// </summary>
		protected override void PerformDispose()
		{
			base.PerformDispose();
			
			if(m_Manager != null)
			{
				// The manager is told first, so it drops this toolbar from its collections before
				// the floating parent goes away.
				m_Manager.RemoveToolbar(this);
			}

			// A floating toolbar owns its FloatingForm, so it disposes the form too. Docked
			// toolbars leave their parent alone.
			if(m_DockStyle == System.Windows.Forms.DockStyle.None)
			{
				System.Windows.Forms.Control parent = this.Parent;

				if(parent != null)
				{
					parent.Controls.Remove(this);
					parent.Dispose();
				}
			}
		}
		#endregion
		
		#region Overrides

		/// <summary>
		/// Re-adds the pendant command after a reset and recreates the close command of a floating toolbar.
		/// </summary>
		protected override void UpdateAfterReset()
		{
			// A reset can remove the pendant command from the command list, so it is put back and
			// repositioned when the property still asks for it.
			if(m_bHasPendantCommand && !m_Commands.Contains(m_PendantCommand))
			{
				m_Commands.Add(m_PendantCommand);

				LocatePendant();
			}
			
			if(m_DockStyle == System.Windows.Forms.DockStyle.None)
			{
				InitPendantCommand();
			}
		}
		/// <summary>
		/// Raises the <see cref="E:System.Windows.Forms.Control.Resize"/> event.
		/// </summary>
		/// <param name="e">An <see cref="T:System.EventArgs"/> that contains the event data.</param>
		protected override void OnResize(EventArgs e)
		{
			base.OnResize (e);
			
			// layout commands
			
			if(m_DockStyle == System.Windows.Forms.DockStyle.None)
				m_Layout.Arrange();
			
		}
		/// <summary>
		/// Raises the <see cref="E:System.Windows.Forms.Control.LocationChanged"/> event.
		/// </summary>
		/// <param name="e">An <see cref="T:System.EventArgs"/> that contains the event data.</param>
		protected override void OnLocationChanged(EventArgs e)
		{
			base.OnLocationChanged (e);

			// When the toolbar does not draw its background, or the background is transparent,
			// the dock area under the toolbar must be repainted after a move.
			bool stripesAreTransparent = !m_bDrawBackground;

			bool witTransparency = stripesAreTransparent || m_BackgroundType == BackgroundType.Transparent;
			if(!witTransparency)
				return;

			// if (this toolbar and the dock have the same parent and this toolbar is transparent or 
			// it draws its grip background as stripes, we need to update that dock
			if(m_Row == null || m_Row.Parent.m_LayoutSuspendCount > 0)
				return;

			m_Row.Parent.Update(m_Row.m_StopArea, true);
		}
		/// <summary>
		/// initialize member data
		/// </summary>
		protected override void InitDefault()
		{
			base.InitDefault ();
			// -1 means there is no preferred row.
			m_nPrefferedRowIndex 			  	   = -1;
			m_BackgroundType   						= BackgroundType.ControlSpecific;
			m_bHasBorder								   = true;
			// Keys.None for both keys means no shortcut, which ShouldSerializeShortcut relies on.
			m_Shortcut 		                           = new NShortcut(System.Windows.Forms.Keys.None, System.Windows.Forms.Keys.None);
			m_PendantCommand = new NPendantCommand();
			m_Row										   = null;
			HasPendantCommand					   = true;
			m_bAllowHide							   = true;
			m_bAllowDelete							   = true;
			m_bAllowRename							   = true;
			m_DockStore							      = new Tb_Dock(this);
			m_RowStore							      = new Tb_TbBounds(this);
			m_DockStyle								   = System.Windows.Forms.DockStyle.Top;
			m_bAllowMakeDocked						   = true;
			m_bAllowMakeFloating					   = true;
			m_bAllowRearrange						   = true;
			m_bAllowMakeLeft						      = true;
			m_bAllowMakeRight						      = true;
			m_bAllowMakeTop						      = true;
			m_bAllowMakeBottom						   = true;
			m_bShowGripper							   = true;
		}
		/// <summary>
		/// Computes the preffered size of the toolbar and applies it.
		/// </summary>
		protected internal override void SetSize()
		{
			// Commands hidden for lack of room count again: the preferred size holds all of them,
			// and the pendant hides again those that do not fit.
			foreach(NCommand comm in m_Commands.CreateList())
			{
				comm.m_VisualState.m_bHiddenOverflow = false;
				comm.SetVisibility(comm.m_Properties.m_bVisible, false);
			}
			LocatePendant();

			System.Drawing.Size size = m_Layout.GetPrefferedSize();
			
			int nMarginsH, nMarginsV;
			nMarginsH = nMarginsV = 2;
			
			switch(m_CommandLayout)
			{
				case CommandLayout.HorizontalSingleRow : 
				{
					if(m_bShowGripper)
						nMarginsH += NCommandConstants.GRIPPER_SIZE;
					if(m_bDropDownArrow)
						nMarginsV += m_nDropDownSpace;
							
					// The extra constant pixels cover the border in each layout. In the horizontal
					// layouts the gripper adds width; in the vertical layout it adds height.
					size.Width = Math.Max(m_iMinCommandParentSize.Width, size.Width + nMarginsH + 2);
					size.Height += nMarginsV + 3;
			
					if(m_bHasPendantCommand)
						size.Width += m_PendantCommand.m_VisualState.m_Bounds.Width;
				}
					break;
				case CommandLayout.HorizontalWrapping : 
				{
					if(m_bShowGripper)
						nMarginsH += NCommandConstants.GRIPPER_SIZE;
					if(m_bDropDownArrow)
						nMarginsV += m_nDropDownSpace;
							
					size.Width = Math.Max(m_iMinCommandParentSize.Width, size.Width + nMarginsH + 1);
					size.Height += nMarginsV + 1;
				}
					break;
				case CommandLayout.VerticalSingleColumn : 
				{
					if(m_bShowGripper)
						nMarginsV += NCommandConstants.GRIPPER_SIZE;
					if(m_bDropDownArrow)
						nMarginsV += m_nDropDownSpace;
							
					size.Width += nMarginsH + 3;
					size.Height = Math.Max(m_iMinCommandParentSize.Height, size.Height + nMarginsV + 2);
			
					if(m_bHasPendantCommand)
						size.Height += m_PendantCommand.m_VisualState.m_Bounds.Height;
				}
					break;
			}

			size.Width = Math.Max(m_iMinCommandParentSize.Width, size.Width);
			size.Height = Math.Max(m_iMinCommandParentSize.Height, size.Height);
			
			System.Drawing.Size oldSize = this.Size;
			
			m_PrefferedSize = size;

			// set preffered location
			SetBoundsCore(this.Left, this.Top, size.Width, size.Height, System.Windows.Forms.BoundsSpecified.All);

			// update a docking dock if the size was changed	
			if(m_DockStyle != System.Windows.Forms.DockStyle.None)
				UpdateRow(oldSize);
		}
		
		/// <summary>
		/// call this to begin a drag sequence
		/// </summary>
		/// <param name="pt"> a coordinate relative to the window</param>
		protected internal override void BeginMove(Point pt)
		{
			// When rearranging is disabled, no drag state is recorded and the cursor stays
			// unchanged.
			if(!m_bAllowRearrange)
				return;
			
			m_StartMousePt = pt;
			
			m_bMoving = true;
			Cursor = System.Windows.Forms.Cursors.SizeAll;

			// the row's drag starts from the press point
			if(m_Row != null)
				m_Row.m_DragHelper.OriginalDropPoint = m_Row.Parent.PointToClient(Control.MousePosition);

			if(m_DragFilter == null)
			{
				m_DragFilter = new DragFilter(this);
				Application.AddMessageFilter(m_DragFilter);
			}
		}

		/// <summary>
		/// The toolbar's window loses the mouse when it changes parent (floating or docking), so
		/// during a drag the mouse moves and the release that reach another window of the
		/// application go to the toolbar instead.
		/// </summary>
		private class DragFilter : IMessageFilter
		{
			internal DragFilter(NDockingToolbar tb)
			{
				m_Toolbar = tb;
			}

			public bool PreFilterMessage(ref Message m)
			{
				// WM_MOUSEMOVE and WM_LBUTTONUP; the toolbar's own go the usual way
				if((m.Msg != 0x0200 && m.Msg != 0x0202) || m.HWnd == m_Toolbar.Handle)
					return false;

				Point pt = m_Toolbar.PointToClient(Control.MousePosition);
				MouseEventArgs e = new MouseEventArgs(MouseButtons.Left, 0, pt.X, pt.Y, 0);
				// a move without the left button (MK_LBUTTON) ends the drag as its release does
				if(m.Msg == 0x0200 && ((int)m.WParam & 0x0001) != 0)
					m_Toolbar.OnMouseMove(e);
				else
					m_Toolbar.OnMouseUp(e);
				return true;
			}

			private NDockingToolbar m_Toolbar;
		}

		/// <summary>
		/// Drags the toolbar after BeginMove: a docked one moves within its dock (and may leave
		/// it), a floating one carries its window and docks on the dock under the mouse.
		/// </summary>
		protected override void OnMouseMove(MouseEventArgs e)
		{
			if(!m_bMoving || e.Button != MouseButtons.Left)
			{
				base.OnMouseMove(e);
				return;
			}

			if(m_DockStyle != DockStyle.None)
			{
				if(m_Row != null)
					m_Row.m_DragHelper.Drag(this);
				return;
			}

			FloatingForm form = Parent as FloatingForm;
			if(form == null)
				return;

			Point pt = Control.MousePosition;
			form.Location = new Point(pt.X - m_StartMousePt.X - Left, pt.Y - m_StartMousePt.Y - Top);

			NToolbarDock dock = m_Manager == null ? null : m_Manager.GetDockUnderMouse();
			if(dock != null)
				dock.PerformDock(this);
		}

		/// <summary>
		/// Updates the commands.
		/// </summary>
		/// <param name="measure">if set to <c>true</c> [measure].</param>
		/// <param name="refresh">if set to <c>true</c> [refresh].</param>
		public override void UpdateCommands(bool measure, bool refresh)
		{
			if(m_nSuspendCount != 0)
				return;
			
			if(measure)
				MeasureCommands();
			
			// Order matters. A wrapping layout must arrange first because its size depends on
			// where commands wrap, while single row or column layouts size first and then arrange
			// within that size.
			if(CommandLayout == CommandLayout.HorizontalWrapping)
			{
				m_Layout.Arrange();
				SetSize();
			}
			else
			{
				SetSize();
				m_Layout.Arrange();
			}
			
			UpdateRegion();

			if(Parent is FloatingForm)
			{
				((FloatingForm)Parent).SetSize();
				Parent.Invalidate(true);
			}
			else
			{
				if(m_Row != null)
				{ 
					if(measure)  
						m_Row.Parent.UpdateRows(true);
				}
			}
			

			if(refresh)
				Invalidate(true);
			

			// A dropped-down command is cleared and set again so its popup is repositioned after
			// the relayout. The pendant command is excluded from this.
			if( this.m_Manager != null && NCommandBarsManager.s_bRefreshDropped)
			{
				NCommand dropped = m_Commands[CommandState.DroppedDown];

				if (dropped != null && (dropped.m_Kind != LoadType.Pendant))
				{
					ClearDropped(dropped);
					SetDropped(dropped);
				}
			}
		}
		/// <summary>
		/// calls UpdateRegion and LocatePendant
		/// </summary>
		protected internal override void UpdateAfterResize()
		{
			UpdateRegion ();
			LocatePendant();
		}
		/// <summary>
		/// close a moving sequence
		/// </summary>
		/// <param name="e"></param>
		protected override void OnMouseUp(MouseEventArgs e)
		{
			Cursor = System.Windows.Forms.Cursors.Default;
			
			// Only the end of a drag commits the tracked location as the preferred layout
			// location.
			if(m_bMoving)
				DefaultLocation = m_DefaultLocation;

			// A dock that kept its size during the drag fits its rows again.
			if(m_bMoving && m_Row != null)
				m_Row.Parent.UpdateRows(true);

			if(m_DragFilter != null)
			{
				Application.RemoveMessageFilter(m_DragFilter);
				m_DragFilter = null;
			}
			
			m_bMoving = false;
			base.OnMouseUp (e);
		}
		/// <summary>
		/// close all other drop down commands on other toolbars
		/// </summary>
		/// <param name="e"></param>
		protected override void OnDragEnter(DragEventArgs e)
		{
			base.OnDragEnter (e);
			
			// close all other dropped commands
			foreach(NToolbar bar in m_Manager.Toolbars)
			{
				if(bar != this)
				{
					NCommand dropped = bar.m_Commands[CommandState.DroppedDown];
					if(dropped != null)
						bar.ClearDropped(dropped);
				}
			}
		}
		/// <summary>
		/// activate the parent form whenever the toolbar is activated by the mouse.<br></br>
		/// show the toolbars context menu whenever the right mouse button is pressed
		/// </summary>
		/// <param name="m"></param>
		protected override void WndProc(ref System.Windows.Forms.Message m)
		{
			switch(m.Msg)
			{	
				case NUser32.WM_MOUSEACTIVATE:
				{
					// In design mode the message goes straight to the base handler, so the
					// designer host form is not activated.
					if( DesignMode )
					{
						base.WndProc (ref m);
						return;
					}
					
					// Clicking a toolbar, including a floating one, activates the owner form
					// before the default handling runs.
					Form form = GetForm();
					if(form != null)
						form.Activate();

					base.WndProc (ref m);
				}
					break;
				case WM_RBUTTONDOWN:
				{
					// prevent floating toolbar being under a docking toolbar
					if(Parent is FloatingForm)
						Parent.BringToFront();

					// complete an interaction (menu, drop down)
					if(m_MessageLoopEntered)
						ExitLoop();
					else
					{
						// update by clearing the hover ( if any)
						NCommand hovered = m_Commands[CommandState.Hovered];
						if(hovered != null)
						{
							ClearHovered(hovered);
							Update();
						}
					}	
                    
					// show toolbars context menu
					if(m_Manager != null && !NPopupMenu.IsAnyShown())
						m_Manager.Toolbars.ShowContextMenu();
				}
					break;
				default :
					base.WndProc(ref m);
					break;
			}
		}

		protected override void OnDoubleClick(EventArgs e)
		{
			base.OnDoubleClick (e);

			Point pt = PointToClient(Control.MousePosition);

			// A double-click on a command is left to that command. Only a click on empty toolbar
			// area toggles between docked and floating.
			NCommand hit = m_Commands[pt];
			if(hit != null)
				return;
		
			// dock a floating toolbar, float a docked one
			DockStyle style = m_DockStyle;

			if(style == DockStyle.None)
			{
				if(m_bAllowMakeDocked)
					MakeDocked(true);
			}
			else
			{
				if(m_bAllowMakeFloating)
					MakeFloating(Control.MousePosition, false);
			}
		}
		#endregion
		
		#region Serialization

		[NObfuscatorVisible(false)]
		protected override bool ShouldSerializeBackgroundType()
		{
  			// ControlSpecific is the default set in InitDefault, so only other values are
  			// serialized.
  			return (m_BackgroundType != BackgroundType.ControlSpecific);
		}
		[NObfuscatorVisible(false)]
		protected override bool ShouldSerializeHasBorder()
		{
			// The border defaults to true in InitDefault, so it is serialized only when it has
			// been turned off.
			bool val = true;
			return (m_bHasBorder != val);
		}
		
		#endregion
		
		#region Public Properties

		[Category("Nevron.DockingControl")]
		[Description("Gets or sets a value whether the toolbar can be in a floating state.")]
		[DefaultValue(true)]
		public virtual bool CanFloat
		{
			get{ return m_bAllowMakeFloating; }
			set
			{
				m_bAllowMakeFloating = value;
			}
		}

		[Category("Nevron.DockingControl")]
		[Description("Gets or sets a value whether the toolbar can be in a docked state.")]
		[DefaultValue(true)]
		public virtual bool CanDock
		{
			get{ return m_bAllowMakeDocked; }
			set
			{
				m_bAllowMakeDocked = value;
			}
		}

		[Category("Nevron.DockingControl")]
		[Description("Gets or sets a value whether the toolbar can dock left.")]
		[DefaultValue(true)]
		public virtual bool CanDockLeft
		{
			get{ return m_bAllowMakeLeft; }
			set
			{
				m_bAllowMakeLeft = value;
			}
		}
		[Category("Nevron.DockingControl")]
		[Description("Gets or sets a value whether the toolbar can dock right.")]
		[DefaultValue(true)]
		public virtual bool CanDockRight
		{
			get{ return m_bAllowMakeRight; }
			set
			{
				m_bAllowMakeRight = value;
			}
		}
		[Category("Nevron.DockingControl")]
		[Description("Gets or sets a value whether the toolbar can dock top.")]
		[DefaultValue(true)]
		public virtual bool CanDockTop
		{
			get{ return m_bAllowMakeTop; }
			set
			{
				m_bAllowMakeTop = value;
			}
		}
		[Category("Nevron.DockingControl")]
		[Description("Gets or sets a value whether the toolbar can dock bottom.")]
		[DefaultValue(true)]
		public virtual bool CanDockBottom
		{
			get{ return m_bAllowMakeBottom; }
			set
			{
				m_bAllowMakeBottom = value;
			}
		}

		[Category("Nevron.Toolbar")]
		[Description("Gets the shorcut keyboard combination that gives the toolbar keyboard focus.")]
		[NRunTimeBrowsable(true)]
		public NShortcut Shortcut
		{
			get 
			{	
				return this.m_Shortcut;
			}
			set
			{
				m_Shortcut = value;
			}
		}
		[NObfuscatorVisible(false)]
		private bool ShouldSerializeShortcut()
		{
			return !m_Shortcut.IsEmpty();
		}
		#endregion
     
		#region INDockingControl Members

		[Browsable(false)]
		public string Description
		{
			get
			{
				// The text is prefixed so that toolbars can be told apart from other docking
				// controls in lists.
				return "Toolbar: " + this.Text;
			}
		}
		
		#endregion

		#region INSerializable Members

		public virtual NSerializationData GetSerializationData()
		{
			NDockingToolbarData data = new NDockingToolbarData();
			data.Toolbar = this;

			return data;
		}
		#endregion

		#region Internal Methods

		/// <summary>
		/// make floating toolbar
		/// </summary>
		protected internal virtual void MakeFloating(Point pt, bool undocking)
		{
			if(m_Manager == null || DesignMode)
				return;
			
			// relocate at cursor
			SizeF prevSize = (SizeF)this.Size;
			
			// Updates are suspended while the dock state, layout and parent window all change, so
			// no relayout runs on a half-switched toolbar.
			m_nSuspendCount++;

			// The docked position is stored before the dock style changes, so MakeDocked can
			// restore the same dock and row.
			m_DockStore.Save();
			
			m_DockStyle = System.Windows.Forms.DockStyle.None;
			
			m_CommandLayout = CommandLayout.HorizontalWrapping;
			
			m_bShowGripper = false;
			m_bDropDownArrow = true;
			// the caption row above the commands holds the drop-down arrow and the close command
			m_bShowCaption = true;
			m_nDropDownSpace = m_iCaptionHeight;
			
			InitPendantCommand();
			SetCommandKinds(false);
			
			// The manager collection is updated before the FloatingForm is created and becomes the
			// parent.
			m_Manager.Toolbars.DisposeFromRow(this, !undocking);
			
			FloatingForm form = new FloatingForm(((System.Windows.Forms.Control)m_Manager.m_ParentControl).FindForm(), this);
			
			// When a floating position was saved earlier and this is not a drag undock, the
			// toolbar reopens where it last floated instead of at the cursor.
			if(m_RowStore.m_bFloating && !undocking)
				pt = m_RowStore.m_ToolbarBounds.Location;

			form.Show(pt);
			
			// This runs after the form is shown, so the mouse-down offset is rescaled to the
			// floating size.
			CalcPercentDistance(prevSize);
			// the new parent unmapped the window, which ended its grab: take it again
			if(m_bMoving)
			{
				Capture = false;
				Capture = true;
			}

			// The floating toolbar is as long as it was docked, or as wide as when it last
			// floated, and wraps its commands within that width.
			Width = m_RowStore.m_bFloating && !undocking ? m_RowStore.m_Size.Width : (int)Math.Max(prevSize.Width, prevSize.Height);
			
			m_nSuspendCount--;
			UpdateCommands(true, true);
		}
		
		/// <summary>
		/// make docked toolbar
		/// </summary>
		/// <param name="restoreRow">whether to restore the stored row</param>
		protected internal virtual void MakeDocked(bool restoreRow)
		{
			// store size
			SizeF prevSize = (SizeF)this.Size;
			
			// The floating bounds are saved before the window is disposed. MakeFloating later
			// reads them to reopen at the same place.
			m_RowStore.Save();

			// hide and dispose the floating window
			FloatingForm parent = this.Parent as FloatingForm;
			// The window is hidden before the toolbar is removed and the window disposed, so the
			// empty frame is not painted in between.
			NUser32.ShowWindow(parent.Handle, NUser32.SW_HIDE);
			parent.Controls.Remove(this);
			parent.Dispose();
			
			// back to row
			m_bDropDownArrow = false;
			m_bShowCaption = false;
			m_bShowGripper = true;
			m_DockStore.Restore(restoreRow);
			
			// This disposes the Caption-type commands, reversing what InitPendantCommand added for
			// the floating state.
			InitCloseCommand();
			
			// restore offset
			CalcPercentDistance(prevSize);
		}

		protected internal virtual void DropOnDock(NToolbarDock dock)
		{
			if(m_Manager == null)
				return;

			// get a point associated with associated row, depending upon orientation
			NToolbarDock parentDock = dock;

			Point pt = parentDock.PointToClient(Control.MousePosition);
			
			NToolbarDockRow row = null;
		
			switch(parentDock.Dock)
			{
				case DockStyle.Top :
				case DockStyle.Bottom :
				{
					row = parentDock.FindRow(pt.Y, true);
				}
					break;
				case DockStyle.Left :
				case DockStyle.Right :
				{
					row = parentDock.FindColumn(pt.X, true);
				}
					break;
			}
			
			// No existing row matched the drop point, so a new row is created. When rows already
			// exist, it starts at the last row's location.
			if(row == null)
			{
				row = new NToolbarDockRow(parentDock);
				if(parentDock.m_Rows.Count > 0)
				{
					NToolbarDockRow prevRow = parentDock.m_Rows[parentDock.m_Rows.Count - 1] as NToolbarDockRow;
					row.m_StopArea.Location = prevRow.m_StopArea.Location;
				}
				parentDock.AddRow(row);
			}


			// The index is taken before the manager moves the toolbar, because the insert below
			// uses the position computed for the drop point.
			row.m_DragHelper.DropPoint = pt;
			int index = row.GetDropIndex();
			
			m_DockStyle = parentDock.Dock;

			// move toolbar from toolbars to dock
			m_Manager.Toolbars.AddToRow(parentDock, this, row, false);
			
			// add toolbar at the computed row
			m_Row.InsertToolbar(this, index);

			// The bar takes its docked size, keeps the drop position along the row, and a drag
			// goes on in the dock.
			UpdateCommands(true, true);
			DefaultLocation = new Point(pt.X - m_StartMousePt.X, pt.Y - m_StartMousePt.Y);
			parentDock.UpdateRows(true);
			// as in MakeFloating, the new parent ended the grab
			if(m_bMoving)
			{
				Capture = false;
				Capture = true;
			}
		}

		/// <summary>
		/// Is called when the size of the toolbar has changed to indicate whether the parent dock needs repaint
		/// </summary>
		/// <param name="prevSize"></param>
		internal void UpdateRow(System.Drawing.Size prevSize)
		{
			if(m_Row == null || m_DockStyle == System.Windows.Forms.DockStyle.None)
				return;
			
			bool update = false;

			switch(m_Row.Parent.Dock)
			{
				case DockStyle.Top :
				case DockStyle.Bottom :
				{
					update = (prevSize.Height != this.Height);
				}
					break;
				case DockStyle.Left :
				case DockStyle.Right :
				{
					update = (prevSize.Width != this.Width);
				}
					break;
			}
			
			if(update)
				m_Row.Parent.UpdateRows(false);
		}
		
		/// <summary>
		/// rescales the mouse down point from the previous size to the current size
		/// </summary>
		/// <param name="prevSize"></param>
		internal void CalcPercentDistance(System.Drawing.SizeF prevSize)
		{
			// save offset and use it to relocate when docked next
			float fRatioX = m_StartMousePt.X / prevSize.Width;
			float fRatioY = m_StartMousePt.Y / prevSize.Height;
			
			float width = this.Width;
			float height = this.Height;

			float fX = width * fRatioX;
			float fY = height * fRatioY;
			
			// compute new mouse down point
			int nX = (int)(Math.Floor(fX));
			int nY = (int)(Math.Floor(fY));
			
			// The result is clamped to 0..Width and 0..Height. A zero previous dimension gives an
			// infinite or NaN ratio here, and the cast result must not leave the toolbar bounds.
			nX = Math.Min(Width, nX);
			nX = Math.Max(0, nX);

			nY = Math.Min(Height, nY);
			nY = Math.Max(0, nY);

			m_StartMousePt.X = nX;
			m_StartMousePt.Y = nY;
			
		}
		internal void SetCommandKinds(bool normal)
		{
			ArrayList commands = m_Commands.GetCommands(LoadType.Default, true);
			
			NCommand c;
			for(int i = 0; i < commands.Count; i++)
			{
				c = commands[i] as NCommand;
				c.SetVisibility( c.m_Properties.m_bVisible, false);
			}
			
			if(m_bHasPendantCommand)
				m_PendantCommand.Update();
			
		}

		internal virtual void InitCloseCommand()
		{
			NCommand command;
			int i;
			
			// The loop walks backwards because disposing a command may remove it from
			// m_Commands, which would shift later indices.
			for(i = m_Commands.Count - 1; i >= 0; i--)							
			{
				command = m_Commands[i];
				
				if(command.m_Kind == LoadType.Caption)
					command.Dispose();
			}
		}
		internal virtual void InitPendantCommand()
		{
			// A close command is only added to floating toolbars that show the drop-down arrow and
			// are allowed to be hidden.
			if(!m_bDropDownArrow || !this.m_bAllowHide)
				return;
			CloseCommand command = new CloseCommand();
			command.m_Properties.m_sText = "r";
			command.Click += new CommandEventHandler(PendantCommand_Click);
			
			m_Commands.Add(command);
		}
		
		private void PendantCommand_Click(object sender, CommandEventArgs e)
		{
			// The close command only hides the toolbar through the Visible override; the toolbar
			// is not disposed.
			Visible = false;
		}

		internal void SetLocation(DockStyle style)
		{
			base.Dock = style;
		}
		internal bool _PublicProcessMnemonic(char ch)
		{
			return ProcessMnemonic(ch);
		}

		protected internal virtual void UpdateRegion()
		{
			System.Drawing.Rectangle rect = ClientRectangle;

			System.Drawing.Drawing2D.GraphicsPath path = new System.Drawing.Drawing2D.GraphicsPath();
			
			// A floating toolbar keeps a plain rectangular region. A docked one gets clipped
			// corners traced clockwise from the left edge.
			if(m_DockStyle == System.Windows.Forms.DockStyle.None)
			{
				path.AddRectangle(new Rectangle(rect.Left, rect.Top, rect.Width, rect.Height));
				Region = new Region(path);
				return;
			}
		
			switch(m_DockStyle)
			{
				case DockStyle.Top : 
				case DockStyle.Bottom : 
				{
					path.AddLine(rect.Left   ,   rect.Top + 2,   rect.Left   ,   rect.Bottom - 3);
					path.AddLine(rect.Left   ,   rect.Bottom - 3,   rect.Left + 2,   rect.Bottom);
					path.AddLine(rect.Left + 2,   rect.Bottom,   rect.Right - 2,   rect.Bottom);
					path.AddLine(rect.Right - 2,   rect.Bottom,   rect.Right,   rect.Bottom - 3);
					path.AddLine(rect.Right ,   rect.Bottom - 2,   rect.Right,   rect.Top + 2);
					path.AddLine(rect.Right ,   rect.Top + 2,   rect.Right - 1,   rect.Top );
					path.AddLine(rect.Right - 1,   rect.Top ,   rect.Left + 2,   rect.Top );
					path.AddLine(rect.Left + 2 ,   rect.Top ,   rect.Left,   rect.Top + 2);
				}
					break;
				case DockStyle.Left : 
				case DockStyle.Right : 
				{
					path.AddLine(rect.Left + 0 ,   rect.Top + 2,   rect.Left + 0,   rect.Bottom - 2);
					path.AddLine(rect.Left ,   rect.Bottom - 2,  rect.Left + 2,   rect.Bottom	);
					path.AddLine(rect.Left + 2,   rect.Bottom ,   rect.Right - 2,   rect.Bottom);
					path.AddLine(rect.Right - 2,   rect.Bottom ,   rect.Right,   rect.Bottom - 2);
					path.AddLine(rect.Right,   rect.Bottom - 2 ,   rect.Right,   rect.Top + 2);
					path.AddLine(rect.Right,   rect.Top + 2  ,   rect.Right - 2,   rect.Top );
					 path.AddLine(rect.Right - 1,   rect.Top  ,   rect.Left + 2,   rect.Top );
					 path.AddLine(rect.Left + 2,   rect.Top  ,   rect.Left,   rect.Top + 2);
				}
					break;
			}
				
			Region = new Region(path);
		}
		internal virtual void LocatePendant()
		{
			// the close command goes first, since the pendant is placed left of it
			NCommand close = m_Commands[LoadType.Caption];
			if(close != null)
				close.SetLocation(Point.Empty);

			if(m_PendantCommand == null || !m_Commands.Contains(m_PendantCommand))
				return;

			m_PendantCommand.SetLocation(Point.Empty);
			m_PendantCommand.UpdatePath();
		}
		#endregion

		#region Properties

		/// <summary>
		/// Gets or sets a value indicating whether the whole toolbar can auto size itself to preffered size
		/// </summary>
		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public override bool AutoSize
		{
			// The setter is ignored, so AutoSize is always true and the size always comes from
			// SetSize.
			set
			{}
			get{ return true; }
		}
		/// <summary>
		/// Gets or sets a value which indicates how will commands be layed-out (horizontally, vertically or wrapping horizontally)
		/// </summary>
		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[EditorBrowsable(EditorBrowsableState.Never)]
		public override CommandLayout CommandLayout
		{
			get{ return base.CommandLayout; }
			// The setter is ignored; the layout changes only through MakeFloating and docking.
			set
			{}
		}
		#endregion

		#region Docking Properties

		/// <summary>
		/// Gets or sets a value whether this toolbar is visible.
		/// </summary>
		public bool Visible
		{
			get
			{ 
				return base.Visible; 
			}
			set
			{
				// The toolbar's own setting; base.Visible also reads false while the form is hidden.
				m_bHidden = !value;

				// Without a parent there is no floating window or dock to update.
				if(Parent == null)
				{
					base.Visible = value; 
					return;
				}
				
				// close drop down
				if(!value)
				{
					NCommand dropped = m_Commands[CommandState.DroppedDown];
					
					if (dropped != null)
						ClearDropped(dropped);
				}

				switch(m_DockStyle)
				{
					case DockStyle.None : 
					{	
						if(value)
						{
							// bring forward
							if(Parent is FloatingForm)
								NUser32.ShowWindow((Parent as FloatingForm).Handle, NUser32.SW_SHOWNOACTIVATE);
						}
						else
						{
							// hide
							if(Parent is FloatingForm)
								Parent.Hide();
						}
						
						base.Visible = value;
					}
						break;
					default :
					{
						base.Visible = value; 
					
						if(m_Row == null)
							return;
					
						// let the dock handle things
						m_Row.Parent.UpdateRows(false);
					}
						break;
				}
				
			}
		}
		/// <summary>
		/// Gets or sets the side on which the toolbar is docked.
		/// </summary>
		public System.Windows.Forms.DockStyle Dock
		{
			set
			{
				// Setting the same value does nothing, so no remove and re-add occurs.
				if(m_DockStyle == value)
					return;
				
				// change only if owned by a manager
				if(m_Manager == null || m_Manager.Toolbars.IndexOf(this) == -1)
				{
					base.Dock = value;	
					m_DockStyle = value;
					return;
				}

				switch(value)
				{
					// Fill is rejected with a message box and the style is left unchanged.
					case DockStyle.Fill : 
						MessageBox.Show("DockStyle.Fill is not accepted!");
						return;
					case DockStyle.None : 
						// Floating is handled entirely by MakeFloating, which sets m_DockStyle
						// itself.
						if(!m_bAllowMakeFloating)
							return;
						MakeFloating(Control.MousePosition, false);
						return;
					case DockStyle.Top : 
						if(!m_bAllowMakeTop)
							return;
						break;
					case DockStyle.Bottom : 
						if(!m_bAllowMakeBottom)
							return;
						break;
					case DockStyle.Left : 
						if(!m_bAllowMakeLeft)
							return;
						break;
					case DockStyle.Right : 
						if(!m_bAllowMakeRight)
							return;
						break;
					default : 
						break;
				}

				// a floating toolbar leaves its window before it goes to the dock
				if(m_DockStyle == DockStyle.None && Parent is FloatingForm)
					MakeDocked(false);

				// set dock style
				m_DockStyle = value;

				// cant move if not already in toolbars
				if(m_Manager.Toolbars.IndexOf(this) == -1)
					return;
				
				// do move if already added to toolbars; the toolbar keeps its collection index
				m_Manager.Toolbars.DisposeFromRow(this, true);
				m_Manager.Toolbars.Place(this, m_Manager.Toolbars.IndexOf(this));

			}
			get{ return m_DockStyle; }
		}

		[Category("Nevron.DockingToolbar")]
		[Description("Gets or sets a value indicating whether the toolbar has a special pendant command.")]
		[DefaultValue(true)]
		public virtual bool HasPendantCommand
		{
			get{ return m_bHasPendantCommand; }
			set
			{
				// Turning the pendant on only sticks when CanHavePendant allows it; otherwise the
				// command is removed.
				if(value)
					value = CanHavePendant();
				
				m_bHasPendantCommand = value;

				if(m_bHasPendantCommand)
					m_Commands.Add(m_PendantCommand);
				else
					m_Commands.Remove(m_PendantCommand);

				LocatePendant();
			}
		}

		/// <summary>
		/// Gets or sets the preffered location of the toolbar. During a layout operation 
		/// the layout manager will alwasy try to achive each toolbar default location
		/// </summary>
		[Browsable(false)]
		[Description("Gets or sets the preffered location of the toolbar. During a layout operation the layout manager will always try to achieve each toolbar's default location.")]
		public System.Drawing.Point DefaultLocation
		{
			get{ return m_DefaultLocation; }
			set
			{
				m_DefaultLocation = value;
			}
		}

		[DefaultValue(-1)]
		[Description("Gets or sets the row index at which the toolbar is located.")]
		[Browsable(false)]
		public int RowIndex
		{
			set
			{
				m_nPrefferedRowIndex = value;
				
				if(value < 0)
					return;
				
				if(m_Manager == null || !m_Manager.AllowRearrange)
					return;
				
				// When the toolbar is already on the requested row, no rows are created or moved.
				// The preferred index has already been stored above.
				if(RowIndex == value ) 
					return;
				
				if(m_Row == null || m_DockStyle == DockStyle.None)
					return;

				NToolbarDock parentDock = m_Row.Parent;
				
				value = Math.Max(0, value);
				
				NToolbarDockRow row;

				// An index past the last row appends one new row rather than creating the gap
				// rows, so asking for row 7 on a dock with 2 rows puts the toolbar on row 2.
				if(value > parentDock.m_Rows.Count - 1)
				{
					row = new NToolbarDockRow(parentDock);
					parentDock.AddRow(row);
				}
				else
				{
					row = parentDock.m_Rows[value] as NToolbarDockRow;
					if(row == m_Row)
						return;

					// If either row is a menu row, which takes no other bar, the two rows are
					// switched whole instead of moving this toolbar between them.
					if(m_Row.m_IsMenu || row.m_IsMenu)
					{
						parentDock.SwitchRows(this.m_Row, row);
						return;
					}
				}
						
				// The toolbar is taken out of the old row before it is added to the new one, so it
				// never belongs to two rows. The dock relayout runs last, once both rows are
				// consistent.
				m_Row.RemoveCommandBar(this, false);
				row.AddCommandBar(this);

				parentDock.UpdateRows(false);
			}
			get
			{
				if(m_Row == null)
					return -1;
				// The index is recomputed from the parent dock each time, so it follows rows being
				// added, removed or switched; -1 means the toolbar is not in any row.
				return m_Row.Parent.m_Rows.IndexOf(m_Row);
			}
		}

		[DefaultValue(-1)]
		[Browsable(false)]
		[Description("Gets or sets the zero-based index of the preffered row(column) on which the toolbar is to be located.")]
		public int PrefferedRowIndex
		{
			set
			{
				if(m_nPrefferedRowIndex == value )
					return;
				m_nPrefferedRowIndex = value;
			}
			get{ return m_nPrefferedRowIndex; }
		}

		[Category("Nevron.DockingToolbar")]
		[DefaultValue(true)]
		[Description("Gets or sets a value whether the toolbar can be hidden either by pressing the \"Close\" command in floating state or by unchecking the toolbar from the editor.")]
		public bool AllowHide
		{
			set
			{
				m_bAllowHide = value;
			}
			get { return m_bAllowHide; }
		}

		[Category("Nevron.DockingToolbar")]
		[DefaultValue(true)]
		[Description("Gets or sets a value whether the toolbar can be deleted at run-time.")]
		public bool AllowDelete
		{
			set
			{
				m_bAllowDelete = value;
			}
			get { return m_bAllowDelete; }
		}

		[Category("Nevron.DockingToolbar")]
		[DefaultValue(true)]
		[Description("Gets or sets a value whether the toolbar can be renamed at run-time.")]
		public bool AllowRename
		{
			set
			{
				m_bAllowRename = value;
			}
			get { return m_bAllowRename; }
		}
		#endregion
	}
	#endregion
}

/*
 * Drop-down command whose menu shows a list box above a reset row, with list content, width,
 * description and commit action supplied by an NListBoxCommandContext. The constructor builds the
 * two fixed child commands: a host command wrapping the list, and a reset row that begins a new
 * group. Creating the menu clears and refills the list, and showing it selects item 0. Arrow and
 * page keys change the selection. Enter or a mouse-up commits through HandleOK, which exits the
 * hook loop, raises Executing on the context and passes the selection count to the context. Cloned
 * copies forward the commit to their source command. Each selection change rewrites the reset row
 * text, for example "Undo 3 Actions".
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Drawing.Design;
using Nevron.Utility;
using NListBoxItem = Nevron.UI.WinForm.Controls.NListBoxItem;
using Nevron.UI.WinForm.Controls;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// Specialized NListBoxCommand.
	/// </summary>
	public sealed class NListBoxCommand : NCommand
	{
		#region Fields
		/// <summary>
		/// List shown in the drop-down.
		/// </summary>
		internal NListBoxCore			m_List;
		internal NControlHostCommand	m_HostedControl;
		/// <summary>
		/// Row under the list that shows the description and selected count.
		/// </summary>
		internal NCommand				m_ResetCommand;
		#endregion

		#region Constructors
		/// <summary>
		/// Constructs a new NListBoxCommand.
		/// </summary>
		public NListBoxCommand()
		{
			m_List = new NListBoxCore();
			// Mouse-up and the Enter key both end in HandleOK.
			m_List.MouseUp += new MouseEventHandler(ListMouseUp);
			m_List.SelectedIndexChanged += new EventHandler(OnSelectionChanged);
			m_List.DrawMode = DrawMode.Normal;
			m_List.Border.Style = BorderStyle3D.None;

			//Construct the hosted control
			m_HostedControl = new NControlHostCommand();
			m_HostedControl.m_bExecuteOnMouseDown = true;
			m_HostedControl.m_bCanFocus = true;
			m_HostedControl.Measure += new MeasureCommandEventHandler(OnHostedControlMeasure);
			m_HostedControl.Properties.m_bImage = false;
			m_HostedControl.Properties.m_bText = false;
			// The preferred width serves only as the fallback in QueryListWidth when no list
			// context is set; the real size comes from OnHostedControlMeasure.
			m_HostedControl.m_iPrefWidth  = 200;
			m_HostedControl.m_iPrefHeight = 200;
			m_HostedControl.SetControl(m_List);

			// Children are added through m_Commands because the Commands property always throws.
			m_Commands.Add(m_HostedControl);
			m_ResetCommand = new NCommand();
			m_ResetCommand.m_bExecuteOnMouseDown = true;
			m_ResetCommand.Measure += new MeasureCommandEventHandler(OnResetMeasure);
			m_ResetCommand.Properties.m_bBeginGroup = true;
			m_ResetCommand.Properties.m_bImage = false;
			m_ResetCommand.Properties.m_bText  = false;
			
			m_Commands.Add(m_ResetCommand);
		}
		#endregion
		#region Object Model
		[
		DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), // This is done to prevent serialization.
		EditorBrowsable(EditorBrowsableState.Never),
		Browsable(false)
		]
		public override Nevron.UI.WinForm.Controls.NCommandCollection Commands
		{
			get
			{
				// The getter always throws, so the child commands stay fixed at the host and the
				// reset row.
				throw new ArgumentException("You do not have access to the command collection of the predefined NListBoxCommand!");
			}
		}
		#endregion

		#region Protected methods
		/// <summary>
		/// Default Clone for the commands in the context menu window.
		/// </summary>
		/// <param name="from">Command that needs to be cloned.</param>
		/// <returns>Cloned command.</returns>
		protected internal override NCommand CloneForPendant(NCommand from)
		{
			NListBoxCommand comm = this.Clone() as NListBoxCommand;
			// Marking the clone as not original and pointing m_Source back makes its
			// OnSelectionCommited forward to this command.
			comm.m_bIsOriginal = false;
			comm.m_Properties.m_Source = from;
			return comm;
		}

		#endregion

		#region Internal methods
		internal void HandleOK()
		{
			if(m_Parent == null)
				return;
			NCommandParent TopParent = TopLevelParent;
			// A commit happens only when the command sits in a parent whose top-level parent
			// implements INHookProvider.
			if(!(TopParent is INHookProvider))
				return;
			// The count is taken before ExitLoop and used after it.
			int iNumSelected = m_List.SelectedIndices.Count;
			((INHookProvider)TopParent).ExitLoop();
			if(m_Context != null)
			{
				CommandContextCancelEventArgs e = new CommandContextCancelEventArgs(m_Context);
				// Executing is raised directly here, with no enabled check; a cancel stops the
				// commit, but the loop has already been exited.
				m_Context.OnExecuting(e);
				if(e.m_Cancel)
					return;
			}
			// With nothing selected the menu closes without a commit.
			if(iNumSelected > 0)
			{
				OnSelectionCommited(iNumSelected);
			}
		}
		#endregion
		#region Serialization
		public override NSerializationData GetSerializationData()
		{
			NListBoxCommandData data = new NListBoxCommandData();
			data.Command = this;
			return data;
		}

		/// <summary>
		/// Returns a formatted copy of this object.
		/// </summary>
		/// <returns>Formatted copy of this object.</returns>
		public override object Clone()
		{
			NListBoxCommand comm = new NListBoxCommand();
			comm.m_Properties.Copy(this.m_Properties);
			comm.m_Context = this.m_Context;
			return comm;
		}
		#endregion
		#region Handlers
		private void OnResetMeasure(object sender, MeasureCommandEventArgs e)
		{
			// The reset row is as wide as the list and 24 pixels high.
			e.m_Size.Width = m_List.Width;
			e.m_Size.Height = 24;
		}

		private void OnHostedControlMeasure(object sender, MeasureCommandEventArgs e)
		{
			// Set the size of the list.
			int width  = Math.Max(150,QueryListWidth());
			// Height is 14 pixels per item capped at 150, and width is at least 150. For example,
			// 5 items give 70 and 20 items give 150. The base context's width of 0 becomes 150,
			// and no context gives 200.
			int height = m_List.Items.Count * 14;
			height     = Math.Min(150,height);
			Size List_size = new Size(width,height);
			m_List.Size = List_size;

			e.m_Size = m_List.Size;
		}
		
		/// <summary>
		/// Override the menu to be able to add key handling.
		/// </summary>
		/// <returns>The new menu window with the line command on it.</returns>
		protected internal override NMenuWindow CreateMenu()
		{
			NMenuWindow menu = base.CreateMenu();
			menu.KeyDown += new KeyEventHandler(OnMenuKeyDown);
			// The list is refilled every time the menu is created.
			PopulateList();
			return menu;
		}

		/// <summary>
		/// Override the show menu to ensure that the list selects its first item.
		/// </summary>
		/// <param name="animate">True if the menu should be shown using animation.</param>
		protected internal override void ShowMenu(bool animate)
		{
			base.ShowMenu (animate);
			if(m_List.Items.Count > 0)
				m_List.SetSelected(0, true);
		}
		
		private void PopulateList()
		{
			// Without a list context the list stays empty.
			m_List.Items.Clear();
			NListBoxCommandContext container = m_Context as NListBoxCommandContext;
			if(container == null)
				return;
			container.PopulateList(m_List);
		}
		
		private int QueryListWidth()
		{
			NListBoxCommandContext container = m_Context as NListBoxCommandContext;
			if(container == null)
				return this.m_HostedControl.m_iPrefWidth;
			return container.QueryListWidth(this.m_List);
		}
		
		private string QueryDescription()
		{
			NListBoxCommandContext container = m_Context as NListBoxCommandContext;
			if(container == null)
				return "Undo";
			string szRes = container.QueryDescription(this.m_List);
			if(szRes != null)
				return szRes;
			return "Undo";
		}
		
		private void OnSelectionCommited(int selectionCount)
		{
			// Try to call the handler if we are cloned.
			NListBoxCommand command;
			// A clone never calls a context itself; if its source is not an NListBoxCommand the
			// commit is dropped.
			if(!this.m_bIsOriginal)
			{
				command = m_Properties.m_Source as NListBoxCommand;
				if(command != null)
					command.OnSelectionCommited(selectionCount);
				return;
			}
			NListBoxCommandContext container = m_Context as NListBoxCommandContext;		
			if(container == null)
				return;
			container.OnSelectionCommited(selectionCount);
		}
		
		private void OnMenuKeyDown(object sender, KeyEventArgs e)
		{
			int iNumSel = m_List.SelectedIndices.Count;
			// The anchor is the last entry in SelectedIndices, or 0 when nothing is selected.
			int iAnchorIndex = 0;
			int iSelectIndex = 0;
			if(iNumSel > 0)
				iAnchorIndex = m_List.SelectedIndices[iNumSel - 1];
			int iVisibleCount = m_List.VisibleCount;
			int iTopIndex = m_List.TopIndex;
			int iBottomIndex = m_List.BottomIndex;
			try
			{
				switch(e.KeyCode)
				{
				case Keys.Down:
					// Down selects the item after the anchor, or item 0 when nothing is selected;
					// at the last item, for example anchor 4 of 5, it does nothing.
					if(iAnchorIndex + 1 < m_List.Items.Count)
					{
						if(iNumSel == 0)
							m_List.SetSelected(iAnchorIndex, true);
						else
							m_List.SetSelected(iAnchorIndex + 1, true);
					}
					e.Handled = true;
					break;
				case Keys.Up:
					if(iAnchorIndex > 0)
					{
						// Up deselects the anchor, shrinking the selection from its end, and
						// scrolls up one row when the anchor is the top visible item; at anchor 0
						// nothing changes.
						m_List.SetSelected(iAnchorIndex, false);
						if(iAnchorIndex == iTopIndex)
							m_List.TopIndex-=1;
					}
					e.Handled = true;
					break;
				case Keys.PageDown:
					// Example: anchor 2, 8 visible and 6 items give min(10, 5) = 5, so the
					// selection is extended from 2 to 5.
					iSelectIndex = Math.Min(iAnchorIndex + iVisibleCount, m_List.Items.Count - 1);
					m_List.ExtendSelection(iAnchorIndex, iSelectIndex);
					e.Handled = true;
					break;
				case Keys.PageUp:
					// Example: anchor 10, 8 visible and 20 items give a new anchor of 2,
					// SelectRange(3, 10) and TopIndex 2.
					iAnchorIndex = Math.Max(0, iAnchorIndex - iVisibleCount);
					m_List.SelectRange(iAnchorIndex + 1, Math.Min(iAnchorIndex + iVisibleCount, m_List.Items.Count - 1));
					m_List.TopIndex = Math.Max(0, iAnchorIndex);
					e.Handled = true;
					break;
				case Keys.Enter:
					// Enter is not marked handled.
					HandleOK();
					break;
				case Keys.Right:
					break;
				}
			}
			catch
			{
			}
			// Exceptions from the list calls are swallowed; Handled is set after each call, so a
			// throwing key stays unhandled.
			return;
		}
		
		private void ListMouseUp(object sender, MouseEventArgs e)
		{
			HandleOK();			
		}
		
		private void OnSelectionChanged(object sender, EventArgs e)
		{
			string sDescr				  = QueryDescription();
			// The row text is the description, a space, the selected count and "Actions", for
			// example "Undo 3 Actions".
			m_ResetCommand.m_Properties.m_sText = sDescr + " " + m_List.SelectedIndices.Count + " Actions";
			if(m_ResetCommand.m_Parent != null)
				m_ResetCommand.m_Parent.Invalidate(m_ResetCommand.m_VisualState.m_Bounds);
		}
		#endregion
	}
}

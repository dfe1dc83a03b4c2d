using System;
using System.Collections;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Drawing;
using System.Drawing.Design;
using System.Runtime.CompilerServices;
using System.Windows.Forms;

using Nevron.Utility;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// Represents a collection of NDockingToolbars owned by an NCommandBarsManager.
	/// </summary>
	[Editor(typeof(NDockingToolbarCollectionEditor), typeof(UITypeEditor))]
	public class NDockingToolbarCollection : 
		NCollectionBase, 
		INPropertyPageProvider, 
		IDisposable
	{	
		#region constructors/destructors

		/// <summary>
		/// Constructs a new NDockingToolbarCollection class.
		/// </summary>
		/// <param name="manager">Reference to the NCommandBarsManager that owns this collection.</param>
		public NDockingToolbarCollection(NCommandBarsManager manager)
		{
			m_CommandBarsManager = manager;
			m_ContextMenu		 = new NContextMenu(manager);
		}

		/// <summary>
		/// Returns a system generated destructor.
		/// </summary>
		~NDockingToolbarCollection()
		{
			Dispose(false);
		}

		#endregion

		#region public methods

		/// <summary>
		/// Appends an object to the end of the list.
		/// </summary>
		/// <param name="tb">The NDockingToolbar to be appended to the end of the collection. The value can be null.</param>
		/// <returns>The zero-based index at which the toolbar has been added. -1, if the toolbar has not been added.</returns>
		public int Add(NDockingToolbar tb)
		{
			// A toolbar already in the collection is rejected with -1, so it is never placed in a
			// dock row twice.
			if(List.Contains(tb))
				return -1;

			int index = List.Add(tb);
			Place(tb, index);

			return index;
		}

		/// <summary>
		/// Places a toolbar of the collection, at the given collection index, in the dock of its
		/// dock style.
		/// </summary>
		internal void Place(NDockingToolbar tb, int index)
		{
			// The toolbar is first taken out of any dock so that it can be placed again from
			// scratch below.
			tb.SetLocation(DockStyle.None);

			NToolbarDock p = m_CommandBarsManager.GetDock(tb.m_DockStyle);

			// When the toolbar's own dock style has no dock, such as a floating toolbar with
			// DockStyle.None, the top dock supplies the row.
			if(p == null)
				p = m_CommandBarsManager.GetDock(DockStyle.Top);

			NToolbarDockRow row;
						
			// The new toolbar's list index also picks its row: toolbar 2 reuses row 2 when the
			// dock has at least 3 rows, and otherwise gets a new row.
			if(index + 1 <= p.m_Rows.Count)
				row = p.m_Rows[index] as NToolbarDockRow;
			else
				row = new NToolbarDockRow(p);

			// The manager reference is set before AddToRow, which reads manager state such as the
			// image list and the palette.
			tb.m_Manager = m_CommandBarsManager;

			p.AddRow(row);
			// The toolbar takes a copy of the manager palette so that it is drawn like the other
			// bars.
			tb.m_Renderer.m_Palette.Copy(m_CommandBarsManager.m_Palette);

			AddToRow(p, tb, row, true);
		}

		/// <summary>
		/// Removes a NDockingToolbar object from the collection.
		/// </summary>
		/// <param name="tb">The NDockingToolbar to be removed.</param>
		public void Remove(NDockingToolbar tb)
		{
			// Toolbars that are not in the collection are ignored, so removing one twice is
			// harmless.
			if(!List.Contains(tb))
				return;

			// The toolbar leaves its dock row before it leaves the list, because DisposeFromRow
			// only acts on toolbars that Contains still finds.
			DisposeFromRow(tb, true);

			List.Remove(tb);
		}

		/// <summary>
		/// Returns the zero-based index of the first occurrence of the specified object in this collection.
		/// </summary>
		/// <param name="tb">NDockingToolbar to find in this collection.</param>
		/// <returns>The zero-based index of the first occurrence of the toolbar in the collection.</returns>
		public int IndexOf(NDockingToolbar tb)
		{
			return List.IndexOf(tb);
		}
		
		/// <summary>
		/// Copies the NDockingToolbars from this instance of the NDockingToolbarCollection to a new array.
		/// </summary>
		public NDockingToolbar[] ToArray()
		{
			return (NDockingToolbar[])InnerList.ToArray(typeof(NDockingToolbar));
		}		

		/// <summary>
		/// Returns an array of NDockingToolbars sorted by their captions.
		/// </summary>
		public NDockingToolbar[] ToArraySortedByText()
		{
			string[] texts			 = new string[Count];
			NDockingToolbar[] toolbars = ToArray();

			for(int i = 0; i < texts.Length; i++)
				texts[i] = toolbars[i].Text;

			// Sorting the captions moves the toolbars along with them, so the returned order is
			// alphabetical by Text.
			Array.Sort(texts, toolbars);

			return toolbars;
		}

		/// <summary>
		/// Determines whether the collection contains a specific value.
		/// </summary>
		public bool Contains(NToolbar tb)
		{
			return List.Contains(tb);
		}

		/// <summary>
		/// Returns the NMenuBar object from this collection or null if this collection does not contain a menu bar ojbect.
		/// </summary>
		public NMenuBar GetMenu()
		{
			foreach(NToolbar tb in this)
			{
				if(tb is NMenuBar)
					return tb as NMenuBar;
			}

			return null;
		}

		#endregion

		#region internal methods

		/// <summary>
		/// Finds the first toolbar whose shortcut matches the pressed key and modifiers, selects
		/// its first command if it has one, and starts its loop. The key is marked handled only on
		/// a match.
		/// </summary>
		internal bool ProcessShortcut(KeyEventArgs e)
		{
			NDockingToolbar tb = null;

			for(int i = 0, count = Count; i < count; i++)
			{
				tb = this[i];

				if(!tb.m_Shortcut.IsEmpty() && tb.m_Shortcut.Match(e))
				{
					if(tb.m_Commands.Count > 0)
						tb.m_kb.SelectCommand(tb.m_Commands[0]);

					e.Handled = true;
					tb.EnterLoop();

					return true;
				}
			}

			return false;
		}
		/// <summary>
		/// Rebuilds the context menu each time it opens: one checked entry per hideable toolbar,
		/// then a Customize entry. Nothing opens while a layout is loading or in design mode.
		/// </summary>
		internal void ShowContextMenu()
		{
			if(m_CommandBarsManager.m_bLoadingLayout 
				|| NCommandBarsManager.s_bInDesignMode)
					return;

			int count = m_ContextMenu.m_Menu.m_Commands.Count;

			// The old entries are disposed from the end so the loop does not skip any while the
			// list shrinks.
			for(int i = count - 1; i >= 0; i--)
				m_ContextMenu.m_Menu.m_Commands[i].Dispose();

			NCommand command;

			foreach(NDockingToolbar tb in ToArraySortedByText())
			{
				if(!tb.m_bAllowHide)
					continue;

				command = new NCommand();
					
				command.m_Properties.m_sText = tb.ToString();
				command.m_Properties.m_Source = tb;
				command.m_Properties.m_bImage = false;
				command.m_Properties.m_bBeginGroup = false;
				command.m_bChecked = !tb.m_bHidden;

				command.Click += new CommandEventHandler(OnShowToolBarClick);

				m_ContextMenu.Commands.Add(command);
			}				

			// When no toolbar can be hidden and the user may not customize, the menu would be
			// empty, so it is not shown.
			if(m_ContextMenu.m_Menu.m_Commands.Count == 0 
				&& !m_CommandBarsManager.m_bAllowCustomize)
				return;

			command = new NCommand();
				
			command.m_Properties.m_sText = "&Customize...";
			command.m_Properties.m_bImage = false;

			// The Customize entry is always added, but it is visible only when the user may change
			// the bars.
			command.m_Properties.m_bVisible = m_CommandBarsManager.m_bAllowCustomize;

			command.Click += new CommandEventHandler(OnCustomizeClick);
			command.m_Properties.m_bBeginGroup = true;

			m_ContextMenu.Commands.Add(command);

			m_ContextMenu.Show(Control.MousePosition);
		}
		/// <summary>
		/// Places a toolbar in a dock. A row that cannot take the toolbar (a menu row, or any
		/// row for a menu bar) is not used; a fresh row is inserted after it instead. A toolbar
		/// with DockStyle.None floats near the manager's parent control rather than joining the row.
		/// </summary>
		internal void AddToRow(NToolbarDock dock, NDockingToolbar tb, NToolbarDockRow row, bool layout)
		{
			if(!row.CanAddToolbar(tb))
			{
				int index = dock.m_Rows.IndexOf(row);

				row = new NToolbarDockRow(dock);
				dock.AddRow(row, index + 1);
			}

			switch(dock.Dock)
			{
				case DockStyle.Top:
				case DockStyle.Bottom:
					// Top and bottom docks lay their commands out in one row; left and right docks
					// use one column.
					tb.SetLayout(CommandLayout.HorizontalSingleRow, layout);
					break;

				case DockStyle.Left:
				case DockStyle.Right:
					tb.SetLayout(CommandLayout.VerticalSingleColumn, layout);
					break;

			}
            
			// The manager image list is only a default: it never replaces a toolbar's own list,
			// and it is not applied while a layout is loading.
			if(tb.m_ImageList == null 
				&& !m_CommandBarsManager.m_bLoadingLayout)
				tb.m_ImageList = m_CommandBarsManager.m_ImageList;

			if(tb.m_DockStyle == DockStyle.None)
			{
				// A floating position can only be computed once the manager has a parent control,
				// so without one the toolbar is left unplaced.
				if(m_CommandBarsManager.m_ParentControl == null)
					return;
				
				Rectangle r = m_CommandBarsManager.m_ParentControl.RectangleToScreen(
					m_CommandBarsManager.m_ParentControl.ClientRectangle);			
                
				tb.MakeFloating(r.Location, false);
			}
			else
			{
				row.AddCommandBar(tb);
				dock.Controls.Add(tb);

				if(layout)
					dock.UpdateRows(false);
			}
		}		
		/// <summary>
		/// Puts every docked toolbar back into its dock's controls, after the docks got a new
		/// parent.
		/// </summary>
		internal void AttachToolbars(bool layout)
		{
			foreach(NDockingToolbar tb in this)
			{
				if(tb.m_Row == null || tb.m_DockStyle == DockStyle.None)
					continue;

				NToolbarDock dock = tb.m_Row.Parent;
				if(!dock.Controls.Contains(tb))
					dock.Controls.Add(tb);
				if(layout)
					dock.UpdateRows(false);
			}
		}

		/// <summary>
		/// Takes a toolbar out of its row and out of its dock's controls. Toolbars that are not in
		/// the collection or have no row are left as they are.
		/// </summary>
		internal void DisposeFromRow(NDockingToolbar tb, bool layout)
		{
			if(!Contains(tb))
				return;
				
			NToolbarDockRow row = tb.m_Row;

			if(row == null)
				return;

			NToolbarDock dock = row.Parent;

			row.RemoveCommandBar(tb, layout);

			dock.Controls.Remove(tb);

			if(layout)
				dock.UpdateRows(false);
		}

		/// <summary>
		/// Each floating toolbar, one whose parent is an FloatingForm, saves its config before its
		/// popup is disposed. The toolbar is removed from the popup first, so disposing the popup
		/// does not take the toolbar with it.
		/// </summary>
		internal void DestroyFloatingBars(bool disposeBars)
		{
			foreach(NDockingToolbar tb in this)
			{	
				Control c = tb.Parent;
				
				if(!(c is FloatingForm))
					continue;

				tb.m_RowStore.Save();

				c.Controls.Remove(tb);
				c.Dispose();

				if(disposeBars)
					tb.Dispose();
			}
		}

		internal bool ProcessMnemonic(char charCode)
		{
			// The menu bar gets the mnemonic first. The other visible toolbars are tried
			// afterwards, and the menu bar is skipped then so it is not asked twice.
			NMenuBar menu = GetMenu();

			if(menu != null 
				&& menu._PublicProcessMnemonic(charCode))
					return true;

			foreach(NDockingToolbar tb in this)
			{
				if(tb.Visible
					&& !(tb is NMenuBar)
					&& tb._PublicProcessMnemonic(charCode))
						return true;
			}

			return false;
		}

		#endregion
		
		#region Event Dispatchers

		private void OnShowToolBarClick(object sender, CommandEventArgs e)
		{
			NCommand command = e.Command;

			// The check mark is toggled first, so the toolbar's visibility follows the new state
			// of the entry.
			command.Checked ^= true;
					
			NDockingToolbar tb = command.m_Properties.m_Source as NDockingToolbar;

			tb.Visible = command.m_bChecked;
		}
		private void OnCustomizeClick(object sender, CommandEventArgs e)
		{
			m_CommandBarsManager.ShowEditor();
		}

		#endregion

		#region Properties

		/// <summary>
		/// Gets the NDockingToolbar at the specified index location.
		/// </summary>
		[IndexerName("NDockingToolbar")]
		public NDockingToolbar this[int index]
		{
			// An item that is not an NDockingToolbar comes back as null instead of throwing.
			get{return List[index] as NDockingToolbar;}
		}

		/// <summary>
		/// Gets the first NDockingToolbar object whose Text is the given name.
		/// </summary>
		[IndexerName("NDockingToolbar")]
		public NDockingToolbar this[string name]
		{
			// Returns the first toolbar whose Text matches exactly, or null when none does.
			get
			{
				NDockingToolbar tb;

				for(int i = 0, count = Count; i < count; i++)
				{
					tb = (NDockingToolbar)List[i];

					if(tb.Text == name)
						return tb;
				}

				return null;
			}
		}

		#endregion

		#region Fields

		/// <summary>
		/// Reference to the parent CommandBarsManager.
		/// </summary>
		[NonSerialized]
		internal NCommandBarsManager m_CommandBarsManager;
		
		[NonSerialized]
		internal NContextMenu m_ContextMenu;

		#endregion
		
		#region INPropertyPageProvider Members

		public NPropertyPage PropertyPage
		{
			get
			{
				NToolbarCollectionPropertyPage page = new NToolbarCollectionPropertyPage(this);
				return page;
			}
		}
		#endregion

		#region Dispose
		/// <summary>
		/// Docked toolbars are disposed here. Floating ones are left to DestroyFloatingBars, which
		/// also disposes their popup windows.
		/// </summary>
		protected override void PerformDispose()
		{
			if(m_ContextMenu != null)
				m_ContextMenu.Dispose();

			// Dispose the contained toolbars.
			for(int i = 0, count = Count; i < count; i++)
			{
				NDockingToolbar tb = this[i];
				if(tb.m_DockStyle != DockStyle.None)
					tb.Dispose();
			}

			DestroyFloatingBars(true);
		}
		#endregion

		#region OnClear/OnInsert/OnRemove/OnSet

		/// <summary>
		/// Provides additional actions when clearing the contents of the System.Collections.CollectionBase
		/// instance.
		/// </summary>
		protected override void OnClear()
		{
			// destroy all floating toolbars here, so that when
			// the docks load their state from the config,
			// they know that there are no toolbars floating
			DestroyFloatingBars(true);

			base.OnClear();

			// When the collection is already disposed, the docks are not touched.
			if(m_bDisposed)
				return;

			int count = m_CommandBarsManager.m_arrDocks.Count;
			int rows  = 0;

			for(int i = 0; i < count; i++)
			{
				NToolbarDock dock = (NToolbarDock)m_CommandBarsManager.m_arrDocks[i];
				dock.Controls.Clear();

				rows	    = dock.m_Rows.Count;

				// These counters are raised while the rows are disposed, so the dock skips layout
				// and row upkeep. They are lowered again afterwards so each returns to its former
				// value.
				dock.m_LockCount++;
				dock.m_LayoutSuspendCount++;
				dock.m_LockCount++;

				// Rows are disposed from the end because disposing a row can remove it from
				// m_Rows.
				for(int j = rows - 1; j >= 0; j--)
				{
					NToolbarDockRow row = (NToolbarDockRow)dock.m_Rows[j];
					row.Dispose();
				}

				dock.m_LockCount--;
				dock.m_LockCount--;
				dock.m_LayoutSuspendCount--;
			}
		}

		#endregion

	}
}

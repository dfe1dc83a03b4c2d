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

			// The toolbar is first taken out of any dock so that it can be placed again from
			// scratch below.
			tb.Dock(DockStyle.None);

			NToolbarDock p = m_CommandBarsManager.GetDock(tb.m_DockStyle);

			// When the toolbar's own dock style has no dock, such as a floating toolbar with
			// DockStyle.None, the top dock supplies the row.
			if(p == null)
				p = m_CommandBarsManager.GetDock(DockStyle.Top);

			CommandBarRow row;
						
			// The new toolbar's list index also picks its row: toolbar 2 reuses row 2 when the
			// dock has at least 3 rows, and otherwise gets a new row.
			if(index + 1 <= p.m_Rows.Count)
				row = p.m_Rows[index] as CommandBarRow;
			else
				row = new CommandBarRow(p);

			// The manager reference is set before AddToRow, which reads manager state such as the
			// image list and the palette panel.
			tb.m_CommandBarsManager = m_CommandBarsManager;

			p.AddRow(row);
			// The toolbar takes a copy of the manager palette so that it is drawn like the other
			// bars.
			tb.m_Renderer.m_Palette.Copy(m_CommandBarsManager.m_Palette);

			AddToRow(p, tb, row, true);

			return index;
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

				if(e.Modifiers == tb.m_Shortcut.m_Modifiers && e.KeyCode == tb.m_Shortcut.m_KeyCode)
				{
					if(tb.m_Commands.Count > 0)
						tb.m_Layout.SelectCommand(tb.m_Commands[0]);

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
				if(!tb.m_bUserCanHide)
					continue;

				command = new NCommand();
					
				command.m_Params.m_sText = tb.ToString();
				command.m_Params.m_Tag  = tb;
				command.m_Params.m_bDraw = false;
				command.m_Params.m_bStartGroup = false;
				command.m_bChecked = tb.Visible;

				command.Click += new CommandEventHandler(OnShowToolBarClick);

				m_ContextMenu.Commands.Add(command);
			}				

			// When no toolbar can be hidden and the user may not customize, the menu would be
			// empty, so it is not shown.
			if(m_ContextMenu.m_Menu.m_Commands.Count == 0 
				&& !m_CommandBarsManager.m_bUserCanChange)
				return;

			command = new NCommand();
				
			command.m_Params.m_sText = "&Customize...";
			command.m_Params.m_bDraw = false;

			// The Customize entry is always added, but it is visible only when the user may change
			// the bars.
			command.m_bVisible = m_CommandBarsManager.m_bUserCanChange;

			command.Click += new CommandEventHandler(OnCustomizeClick);
			command.m_Params.m_bBeginGroup = true;

			m_ContextMenu.Commands.Add(command);

			m_ContextMenu.Show(Control.MousePosition);
		}
		/// <summary>
		/// Places a toolbar in a dock. A row that does not yet hold the toolbar is not used; a
		/// fresh row is inserted at its index instead. A toolbar with DockStyle.None floats near
		/// the palette panel rather than joining the row.
		/// </summary>
		internal void AddToRow(NToolbarDock dock, NDockingToolbar tb, CommandBarRow row, bool layout)
		{
			if(!row.Contains(tb))
			{
				int index = dock.m_Rows.IndexOf(row);

				row = new CommandBarRow(dock);
				dock.m_Rows.Insert(index, row);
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
				// A floating position can only be computed once the palette panel has a parent, so
				// an unparented panel leaves the toolbar unplaced.
				if(m_CommandBarsManager.m_PalettePanel.Parent == null)
					return;
				
				Rectangle r = m_CommandBarsManager.m_PalettePanel.Parent.RectangleToScreen(
					m_CommandBarsManager.m_PalettePanel.Bounds);			
                
				tb.MakeFloating(r.Location, false);
			}
			else
			{
				row.Add(tb);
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
				
			CommandBarRow row = tb.m_Row;

			if(row == null)
				return;

			NToolbarDock dock = row.m_Dock;

			row.Remove(tb, layout);

			dock.Controls.Remove(tb);

			if(layout)
				dock.UpdateRows(false);
		}

		/// <summary>
		/// Each floating toolbar, one whose parent is an NToolbarPopup, saves its config before its
		/// popup is disposed. The toolbar is removed from the popup first, so disposing the popup
		/// does not take the toolbar with it.
		/// </summary>
		internal void DestroyFloatingBars(bool disposeBars)
		{
			foreach(NDockingToolbar tb in this)
			{	
				Control c = tb.Parent;
				
				if(!(c is NToolbarPopup))
					continue;

				tb.Config.Save();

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
				&& menu.HandleMnemonic(charCode))
					return true;

			foreach(NDockingToolbar tb in this)
			{
				if(tb.Visible
					&& !(tb is NMenuBar)
					&& tb.HandleMnemonic(charCode))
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
					
			NDockingToolbar tb = command.m_Params.m_Tag as NDockingToolbar;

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

			int count = m_CommandBarsManager.m_Docks.Count;
			int rows  = 0;

			for(int i = 0; i < count; i++)
			{
				NToolbarDock dock = (NToolbarDock)m_CommandBarsManager.m_Docks[i];
				dock.Controls.Clear();

				rows	    = dock.m_Rows.Count;

				// These counters are raised while the rows are disposed, so the dock skips layout
				// and row upkeep. They are lowered again afterwards so each returns to its former
				// value.
				dock.m_alloc_rows++;
				dock.m_PreventLayout++;
				dock.m_Disposing++;

				// Rows are disposed from the end because disposing a row can remove it from
				// m_Rows.
				for(int j = rows - 1; j >= 0; j--)
				{
					CommandBarRow row = (CommandBarRow)dock.m_Rows[j];
					row.Dispose();
				}

				dock.m_alloc_rows--;
				dock.m_Disposing--;
				dock.m_PreventLayout--;
			}
		}

		#endregion

	}
}

/*
 * Manages one row of a toolbar dock: an ordered list of docking toolbars that share a common
 * thickness and are laid out along the dock edge. The parent dock owns the rows, and each bar
 * points back to its row through m_Row, which add, insert and remove keep in step. The drag
 * helper's DropPoint and DropDirection decide where a dragged bar lands in the row and where a
 * split-off row goes. A row holding a menu bar is flagged as a menu row and accepts no other bars
 * while it is not empty.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Collections;
using System.Windows.Forms;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// Represents a relative position inside a NToolbarDock
	/// </summary>
	[EditorBrowsable(EditorBrowsableState.Never)]
	public class NToolbarDockRow : IDisposable
	{
		#region Members

		[NonSerialized]
		internal NToolbarDock Parent;
		[NonSerialized]
		internal NToolbarRowLayout m_Layout;
		[NonSerialized]
		internal ToolbarDragInfo m_DragHelper;
		/// <summary>
		/// Order in this list is the order of bars along the dock edge; entries are read back as
		/// NDockingToolbar.
		/// </summary>
		[NonSerialized]
		internal ArrayList m_Bars;
		/// <summary>
		/// The row's rectangle inside the dock; it is emptied when no visible bar has a nonzero
		/// preferred size.
		/// </summary>
		[NonSerialized]
		internal Rectangle m_StopArea;
		/// <summary>
		/// Largest preferred height among visible bars, recomputed by OnInvalidateHeight; m_Width
		/// is the same for widths.
		/// </summary>
		[NonSerialized]
		internal int m_Height;
		[NonSerialized]
		internal int m_Width;
		/// <summary>
		/// Set by AddCommandBar when a menu bar joins; CanAddToolbar and SetSize branch on it.
		/// </summary>
		[NonSerialized]
		internal bool m_IsMenu;
		[NonSerialized]
		internal bool m_bDisposed;

		internal int m_VisibleBars;

		#endregion

		#region Construction

		internal NToolbarDockRow(NToolbarDock parent)
		{
			Parent = parent;
			m_Bars = new ArrayList();
			m_StopArea = Rectangle.Empty;
			m_Layout = new NToolbarRowLayout(this);
			m_DragHelper = new ToolbarDragInfo(this);

			// Starts at -1; nothing in this class changes it afterwards.
			m_VisibleBars = -1;
		}

		~NToolbarDockRow()
		{
			Dispose(false);
		}

		public void Dispose()
		{
			Dispose(true);
			GC.SuppressFinalize(this);
		} 

		/// <summary>
		/// Repeated calls return at once. An explicit dispose clears the bars and, unless the dock
		/// is already being disposed, detaches the row and relays the remaining rows. The finalizer
		/// path only sets the flag, because other managed objects may already be finalized.
		/// </summary>
		protected virtual void Dispose(bool disposing)
		{
			if(m_bDisposed)
				return;

			if(disposing)
			{
				m_Bars.Clear();
				if(!Parent.m_bDisposed)
				{
					Parent.RemoveRow(this);
					Parent.UpdateRows(false);
				}
			}
			m_bDisposed = true;
		}
		#endregion

		#region Parent New Row
        internal void ParentNewRow(NDockingToolbar tb, bool horizontal)
		{
			// A menu row is never split; it trades places with the row under the drop point
			// instead.
			if(m_IsMenu)
			{
				Parent.SwitchRows(this, Parent.GetRowFromPoint(m_DragHelper.DropPoint));
				return;
			}
			
			NToolbarDockRow row = ParentDockingRow(horizontal);
			if(row == null)
				return;
			
			this.RemoveCommandBar(tb, false);
			
			// The drop point is copied so that GetDropIndex in the target row places the bar where
			// the user released it.
			row.m_Layout.m_CachedSize = Parent.Size;
			row.m_DragHelper.DropPoint = m_DragHelper.DropPoint;
			row.m_DragHelper.OriginalDropPoint = m_DragHelper.DropPoint;
			Parent.m_bNoAutoSize = true;
			
			
			// No layout is performed here; the insert only updates the thickness.
			row.InsertCommandBar(tb, false);
		}

		internal NToolbarDockRow ParentDockingRow(bool horizontal)
		{
			NToolbarDockRow row, dropRow;
			int count = m_Bars.Count;
			dropRow = Parent.GetRowFromPoint(m_DragHelper.DropPoint);
			// With no row under the drop point and only this bar in the row, there is nowhere to
			// move, so null is returned.
			if(dropRow == null && count <= 1)
				return null;

			int index = 0;
			int rowIndex = Parent.m_Rows.IndexOf(this);
			// For a horizontal dock, before and after mean a drop above or below the row; for a
			// vertical dock, left or right of it. With neither flag set, index stays 0 and the new
			// row goes first.
			bool before = horizontal ? (m_DragHelper.DropDirection & Direction.Top) != 0 : (m_DragHelper.DropDirection & Direction.Left) != 0;
			bool after = horizontal ? (m_DragHelper.DropDirection & Direction.Bottom) != 0 : (m_DragHelper.DropDirection & Direction.Right) != 0;

			// Splitting a row that has several bars always creates a new row. For example, if this
			// row is at index 2 and the drop is after it, the new row goes to index 3, which is
			// clamped to the row count.
			if(count > 1)
			{
				row = new NToolbarDockRow(Parent);
				if(before)
					index = rowIndex;
				else if(after)
					index = Math.Min(Parent.m_Rows.Count, rowIndex + 1);

				Parent.AddRow(row, index);
				return row;
			}

			// A lone bar joins the row under the drop point, unless that is a menu row; then a new
			// row is made beside the menu row.
			if(dropRow == null || !dropRow.m_IsMenu)
				return dropRow;

			int dropRowIndex = Parent.m_Rows.IndexOf(dropRow);
			row = new NToolbarDockRow(Parent);
			if(before)
				index = dropRowIndex;
			else if(after)
				index = Math.Min(Parent.m_Rows.Count, dropRowIndex + 1);

			Parent.AddRow(row, index);
			return row;
		}

		#endregion

		#region Commands manipulation

		internal void AddCommandBar(NDockingToolbar tb)
		{
			// Duplicates are ignored. Only the cross-axis coordinate is aligned to the row; the
			// position along the row is left to the layout.
			if(m_Bars.IndexOf(tb) != -1)
				return;

			if(tb is NMenuBar)
				m_IsMenu = true;

			switch(Parent.Dock)
			{
				case DockStyle.Top:
				case DockStyle.Bottom:
					tb.Top = m_StopArea.Top;
					break;

				case DockStyle.Right:
				case DockStyle.Left:
					tb.Left = m_StopArea.Left;
					break;
			}

			m_Bars.Add(tb);
			tb.m_Row = this;
			OnInvalidateHeight();
			m_Layout.PerformLayout();
		}

        internal void RemoveCommandBar(NDockingToolbar tb, bool update)
		{
			if(!m_Bars.Contains(tb))
				return;
			
			m_Bars.Remove(tb);
			// The back-reference is cleared only if it still points here, since the bar may
			// already belong to another row.
			if(tb.m_Row == this)
				tb.m_Row = null;

			if(m_Bars.Count == 0)
			{
				// While the dock is locked, an empty row is kept instead of being removed.
				if(Parent.m_LockCount != 0)
					return;

				Parent.RemoveRow(this);
				if(update)
					Parent.UpdateRows(true);
			}
			else
			{
				OnInvalidateHeight();
				m_Layout.PerformLayout();
			}
		}

        internal void InsertCommandBar(NDockingToolbar tb, bool performLayout)
		{
			if(m_Bars.IndexOf(tb) != -1)
				return;

			//be sure that tb gets inserted at the correct position
			m_Bars.Insert(GetDropIndex(), tb);
			tb.m_Row = this;
			OnInvalidateHeight();

			if(performLayout)
				m_Layout.PerformLayout();
		}
	
		/// <summary>
		/// Puts the bar at the given place in the row (clamped), taking it out of its old place.
		/// </summary>
		internal void InsertToolbar(NDockingToolbar tb, int index)
		{
			m_Bars.Remove(tb);
			// The index is clamped after the removal. For example, with 3 bars left, index 7
			// appends the bar and -2 puts it first.
			m_Bars.Insert(Math.Max(0, Math.Min(index, m_Bars.Count)), tb);
			tb.m_Row = this;
			OnInvalidateHeight();
		}
	
		internal int GetBeforeLength(NDockingToolbar start)
		{
			// The widths of hidden bars are counted too. A bar not in the row gives index -1, so
			// the result is 0.
			int index = m_Bars.IndexOf(start), count = 0;
			
			for(int i = 0; i < index; i++)
			{
				 NDockingToolbar next = m_Bars[i] as NDockingToolbar;
				count += next.Width;
				
			}
			return count;
		}

        internal int GetTrailingLength(NDockingToolbar start)
		{
			// For a bar not in the row, the loop starts at 0 and sums every bar's width.
			int index = m_Bars.IndexOf(start), count = 0;
			for(int i = index + 1; i < m_Bars.Count; i++)
			{
				 NDockingToolbar next = m_Bars[i] as NDockingToolbar;
				count += next.Width;
			}
			return count;
		}

		internal int GetBeforeHeight(NDockingToolbar start)
		{
			int index = m_Bars.IndexOf(start), count = 0;
			
			for(int i = 0; i < index; i++)
			{
				NDockingToolbar next = m_Bars[i] as NDockingToolbar;
				count += next.Height;
				
			}
			return count;
		}

		internal int GetTrailingHeight(NDockingToolbar start)
		{
			int index = m_Bars.IndexOf(start), count = 0;
			for(int i = index + 1; i < m_Bars.Count; i++)
			{
				 NDockingToolbar next = m_Bars[i] as NDockingToolbar;
				count += next.Height;
			}
			return count;
		}

        /// <summary>
        /// Returns the position after the last visible bar whose center lies before the drop point.
        /// For example, bars at Left 0 (width 100) and Left 100 (width 80) have centers 50 and 140,
        /// so a drop at X 120 gives 1. An empty row gives 0.
        /// </summary>
        internal int GetDropIndex()
		{	
			int index = 0;
			
			for(int i = 0; i < m_Bars.Count; i++)
			{
				NDockingToolbar current = m_Bars[i] as NDockingToolbar;

				if(current.m_bHidden)
					continue;

				int halfWidth = current.Width/2, halfHeight = current.Height/2;
				switch(Parent.Dock)
				{
					case DockStyle.Top:
					case DockStyle.Bottom:
						if(current.Left + halfWidth < m_DragHelper.DropPoint.X)
							index = i + 1;
						break;
					case DockStyle.Left:
					case DockStyle.Right:
						if(current.Top + halfHeight < m_DragHelper.DropPoint.Y)
							index = i + 1;
						break;
				}
			}
			return index;
		}

		internal NDockingToolbar GetPrevious(NDockingToolbar tb)
		{
			int index = m_Bars.IndexOf(tb);

			if(index == -1)
				return null;

			if(index == 0)
				return null;

			// Hidden bars are skipped here, whereas GetNext returns the next bar even when it is
			// hidden.
			for(int i = index - 1; i >= 0; i--)
			{
				NDockingToolbar bar = m_Bars[i] as NDockingToolbar;
				if(!bar.m_bHidden)
					return bar;
			}

			return null;

		}

		internal NDockingToolbar GetNext(NDockingToolbar tb)
		{
			int index = m_Bars.IndexOf(tb);

			if(index == -1)
				return null;

			if(index == m_Bars.Count - 1)
				return null;

			return m_Bars[index + 1] as NDockingToolbar;
		}

		internal NDockingToolbar GetLast()
		{
			if(m_Bars.Count == 0)
				return null;

			int index = m_Bars.Count - 1;
			NDockingToolbar tb = m_Bars[index] as NDockingToolbar;

			return tb;
		}

		internal NToolbar GetFirst()
		{
			if(m_Bars.Count == 0)
				return null;

			return m_Bars[0] as NDockingToolbar;
		}

		public override string ToString()
		{
			return "Row index : " + Parent.m_Rows.IndexOf(this) + "menu: " + m_IsMenu;
		}
		#endregion

		#region Areas Manipulation

		internal bool CanAddToolbar(NToolbar tb)
		{
			// An empty row accepts anything. A menu bar needs a row of its own, and a menu row
			// takes no toolbars.
			if(m_Bars.Count == 0)
				return true;

			if(tb is NMenuBar)
				return false;

			return !m_IsMenu;

		}
	
		internal void SetSize(Size size)
		{
			if(m_Bars.Count == 0)
                return;

			if(m_IsMenu)
			{
				// A menu row holds its menu as the first bar; the menu is wrapped to the dock's
				// available length and the row takes the menu's size.
				NMenuBar menu = m_Bars[0] as NMenuBar;
				if(menu.m_bHidden)
				{
					m_StopArea = Rectangle.Empty;
					return;
				}

				switch(Parent.Dock)
				{
					case DockStyle.Left:
					case DockStyle.Right:
						menu.m_Layout.ArrangeVerticalWrapping(size.Height);
						break;
					case DockStyle.Top:
					case DockStyle.Bottom:
						menu.m_Layout.ArrangeHorizontalWrapping(size.Width);
						break;
				}
				menu.SetSize();
				m_StopArea.Size = menu.Size;
                return;
			}

			if(!OnInvalidateHeight())
				return;

			switch(Parent.Dock)
			{
				case DockStyle.Top:
				case DockStyle.Bottom:
					// The row spans the dock's full length and is as thick as its thickest bar
					// plus one pixel.
					m_StopArea.Size = new Size(size.Width, m_Height + 1);
					break;
				case DockStyle.Left:
				case DockStyle.Right:
					m_StopArea.Size = new Size(m_Width + 1, size.Height);
					break;
			}
		}

		internal void SetLocation(Point loc)
		{
			m_StopArea.Location = loc;

			foreach(NDockingToolbar tb in m_Bars)
			{
				// Each bar is pinned to the row's edge on the cross axis, and its DefaultLocation
				// keeps its along-row coordinate but records the new edge.
				Point toolbarLoc = tb.DefaultLocation;

				switch(Parent.Dock)
				{
					case DockStyle.Top:
					case DockStyle.Bottom:
						tb.Top = m_StopArea.Top;
						toolbarLoc.Y = tb.Top;
						break;
					case DockStyle.Left:
					case DockStyle.Right:
						tb.Left = m_StopArea.Left;
						toolbarLoc.X = tb.Left;
						break;
				}
				tb.DefaultLocation = toolbarLoc;
			}
		}

		internal bool OnInvalidateHeight()
		{
			m_Height = m_Width = 0;
			foreach(NDockingToolbar tb in m_Bars)
			{
				if(tb.m_bHidden)
					continue;
				Size size = tb.m_PrefferedSize;
				m_Width = Math.Max(m_Width, size.Width);
				m_Height = Math.Max(m_Height, size.Height);
			}
			// All bars hidden, or none with a size: the row occupies no space, and callers skip
			// sizing it.
			if(m_Height == 0 || m_Width == 0)
			{
				m_StopArea = Rectangle.Empty;
				return false;
			}

			bool redrawNeeded = false;
			// Every bar, hidden ones included, is stretched to the row's thickness. Commands are
			// remeasured only when the thickness changed, but each bar is rearranged.
			foreach(NDockingToolbar tb in m_Bars)
			{
				switch(Parent.Dock)
				{
					case DockStyle.Top:
					case DockStyle.Bottom:
						redrawNeeded = !(tb.Height == m_Height);
						tb.Height = m_Height;
						break;
					case DockStyle.Left:
					case DockStyle.Right:
						redrawNeeded = !(tb.Width == m_Width);
						tb.Width = m_Width;
						break;
				}
				if(redrawNeeded)
					tb.MeasureCommands();
				tb.m_Layout.Arrange();
			}
			return true;
		}

		#endregion


		#region Rearranging and hit testing
		internal void SwapCommandBars(NToolbar first, NToolbar second)
		{
			int index1 = m_Bars.IndexOf(first);
			int index2 = m_Bars.IndexOf(second);

			// Both bars must be in the row.
			m_Bars[index2] = first;
			m_Bars[index1] = second;
		}

		internal void Relocate(NToolbar tb, int index)
		{
			int index1 = m_Bars.IndexOf(tb);
			if(index1 == -1)
			{
				// A bar not yet in the row is appended and the index is ignored.
				m_Bars.Add(tb);
				return;
			}

			// The index is clamped to the existing positions, and the bar trades places with the
			// bar there instead of shifting the others.
			index = Math.Min(index, m_Bars.Count - 1);
			index = Math.Max(0, index);

			NToolbar temp = m_Bars[index] as NToolbar;
			m_Bars[index] = tb;
			m_Bars[index1] = temp;
		}

		internal void GetDropPoint(NDockingToolbar tb, ref Point point)
		{
			int beforeLength = GetBeforeLength(tb), trailingLength = GetTrailingLength(tb);

			// Keeps the bar clear of its neighbors. For example, with a dock width of 500, 100
			// before, 150 trailing and a bar width of 80, X is clamped to 100–270.
			point.X = Math.Min(Parent.Width - trailingLength - tb.Width, point.X);
			point.X = Math.Max(beforeLength, point.X);
		}

		internal void vGetDropPoints(NDockingToolbar tb, ref Point point)
		{
			int beforeHeight = GetBeforeHeight(tb), trailingHeight = GetTrailingHeight(tb);
			// This is the vertical counterpart of GetDropPoint, clamping Y between the heights of
			// the bars before and after the bar.
			point.Y = Math.Min(Parent.Height - trailingHeight - tb.Height, point.Y);
			point.Y = Math.Max(beforeHeight, point.Y);
		}
		#endregion
	}
}

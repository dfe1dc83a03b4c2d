using System;
using System.Drawing;
using System.Windows.Forms;

namespace Nevron.UI.WinForm.Controls
{
	#region NToolbarRowLayout
	/// <summary>
	/// Places and sizes the docking toolbars of one row along the dock's long side, keeping them in
	/// list order without overlap.
	/// </summary>
	internal class NToolbarRowLayout
	{
		#region Fields

		[NonSerialized]
		internal NToolbarDockRow				m_Row;
		[NonSerialized]
		internal NToolbarDock			m_Dock;

		// sizes of the relative virtual row that are updated in UpdateMeasures
		[NonSerialized]
		internal int					m_TotalWidth;
		[NonSerialized]
		internal int					m_TotalHeight;
		[NonSerialized]
		internal int					m_MinWidth;
		[NonSerialized]
		internal int					m_PrefWidth;

		// measures for the toolbars inside the row, that are updated in UpdateMeasures
		[NonSerialized]
		internal int					m_MaxWidth;
		[NonSerialized]
		internal int					m_MaxHeight;

		// cached size
		[NonSerialized]
		internal System.Drawing.Size	m_CachedSize;

		// Flags that indicate if the left or the width of a toolbar differ
		// from its requested left and its preferred width.
		[NonSerialized]
		internal bool					m_LeftChanged;
		[NonSerialized]
		internal bool					m_WidthChanged;

		#endregion

		#region Constructors

		//constructors
		internal NToolbarRowLayout(NToolbarDockRow row) 
		{
			m_Row = row;
			m_Dock = row.Parent;
		}

		#endregion

		#region Methods

		/// <summary>
		/// After start is moved, shifts the others so none overlap: toolbars before it move left as
		/// needed, toolbars after it move right as needed, each kept as near its requested left as
		/// possible.
		/// </summary>
		internal void MoveAroundHorizontal(NDockingToolbar start)
		{
			// return if there is only one toolbar in the row
			if (m_Row.m_Bars.Count == 1)
				return;

			// define some variables that will be used in the move process
			NDockingToolbar curr, next, prev;
			System.Windows.Forms.Control Parent = m_Dock;
			Point loc;

			// begin with the new Left and the old Top
			Point newLoc = new Point(0, start.Top);

			// get the index of the passed toolbar
			int startIndex = m_Row.m_Bars.IndexOf(start);

			// Begin with the toolbar cto the left, and stop at the first one - index : 0
			for (int i = startIndex - 1; i >= 0; i--)
			{
				// initialize the stuff
				curr = m_Row.m_Bars[i] as NDockingToolbar;
				loc = curr.DefaultLocation;
				next = m_Row.GetNext(curr);
				prev = m_Row.GetPrevious(curr);

				// The new left should be moved max to the relative next's left minus this toolbar's width
				// Move the toolbar nbext - to the left with nextLoc.Left - curr.Width, 
				// or i.e move the curr toolbar next to the next toolbar
				newLoc.X = System.Math.Min(next.Left - curr.Width, loc.X);

				// If the move of this toolbar is later limited by the previous toolbar
				// First condition : there is a previous toolbar
				// Second condition : the previous toolbar is so left that it will be overlapped
				// If it IS overlapped - bring it next to the previous toolbar
				if (prev != null && prev.Right > newLoc.X)
					newLoc.X = System.Math.Min(next.Left - curr.Width, prev.Right);

				// don't allow to get left of the start
				newLoc.X = System.Math.Max(0, newLoc.X);

				// apply the new Left to the toolbar
				curr.Left = newLoc.X;
			}

			// Begin with the toolbar cto the right, and stop at the last one - Count - 1 
			for (int i = startIndex + 1; i < m_Row.m_Bars.Count; i++)
			{
				// initialize the stuff
				curr = m_Row.m_Bars[i] as NDockingToolbar;
				loc = curr.DefaultLocation;
				next = m_Row.GetNext(curr);
				prev = m_Row.GetPrevious(curr);

				// The new left should be at least equal :
				// A.) to the desired loc which is loc.Left
				// B.) to the previous toolbar right -> prev.Right
				newLoc.X = System.Math.Max(prev.Right, loc.X);

				// if the desired position is eaten by the next toolbar
				// i.e. The next toolbar crosses with the curr toolbar with a dfifferent currentLoc,
				// try to position it next to the prev one
				// if it still, crosses the next one do the Position = Math.Min as above
				if (next != null && next.Left < newLoc.X + curr.Width)
					newLoc.X = prev.Right;

				// don't allow to get out of the right of the m_Parent
				newLoc.X = System.Math.Min(Parent.Width - curr.Width, newLoc.X);

				// apply the new Left to the toolbar
				curr.Left = newLoc.X;
			}
		}
		/// <summary>
		/// Same rules as MoveAroundHorizontal with Top, Height and Bottom replacing Left, Width and
		/// Right.
		/// </summary>
		internal void MoveAroundVertical(NDockingToolbar start)
		{
			// return if there is only one toolbar in the row
			if (m_Row.m_Bars.Count == 1)
				return;

			// define some variables that will be used in the move process
			NDockingToolbar curr, next, prev;
			System.Windows.Forms.Control Parent = m_Dock;
			Point loc;

			// begin with the new Left and the old Top
			Point newLoc = new Point(0, start.Top);

			// get the index of the passed toolbar
			int startIndex = m_Row.m_Bars.IndexOf(start);

			// Begin with the toolbar cto the left, and stop at the first one - index : 0
			for (int i = startIndex - 1; i >= 0; i--)
			{
				// initialize the stuff
				curr = m_Row.m_Bars[i] as NDockingToolbar;
				loc = curr.DefaultLocation;
				next = m_Row.GetNext(curr);
				prev = m_Row.GetPrevious(curr);

				// The new left should be moved max to the relative next's left minus this toolbar's width
				// Move the toolbar nbext - to the left with nextLoc.Left - curr.Width, 
				// or i.e move the curr toolbar next to the next toolbar
				newLoc.Y = System.Math.Min(next.Top - curr.Height, loc.Y);

				// If the move of this toolbar is later limited by the previous toolbar
				// First condition : there is a previous toolbar
				// Second condition : the previous toolbar is so left that it will be overlapped
				// If it IS overlapped - bring it next to the previous toolbar
				if (prev != null && prev.Bottom > newLoc.Y)
					newLoc.Y = System.Math.Min(next.Top - curr.Height, prev.Bottom);
				
				// don't allow to get left of the start
				newLoc.Y = System.Math.Max(newLoc.Y, 0);
				
				// apply the new Left to the toolbar
				curr.Top = newLoc.Y;
			}

			// Begin with the toolbar cto the right, and stop at the last one - Count - 1 
			for (int i = startIndex + 1; i < m_Row.m_Bars.Count; i++)
			{
				// initialize the stuff
				curr = m_Row.m_Bars[i] as NDockingToolbar;
				loc = curr.DefaultLocation;
				next = m_Row.GetNext(curr);
				prev = m_Row.GetPrevious(curr);

				// The new left should be at least equal :
				// A.) to the desired loc which is loc.Left
				// B.) to the previous toolbar right -> prev.Right
				newLoc.Y = System.Math.Max(prev.Bottom, loc.Y);

				// if the desired position is eaten by the next toolbar
				// i.e. The next toolbar crosses with the curr toolbar with a dfifferent currentLoc,
				// try to position it next to the prev one
				// if it still, crosses the next one do the Position = Math.Min as above
				if (next != null && next.Top < newLoc.Y + curr.Height)
					newLoc.Y = prev.Bottom;
				
				// don't allow to get out of the right of the m_Parent
				newLoc.Y = System.Math.Min(Parent.Height - curr.Height, newLoc.Y);
				
				// apply the new Left to the toolbar
				curr.Top = newLoc.Y;
			}
		}
		/// <summary>
		/// Walks right to left; each toolbar is capped by the left of the one after it and floored
		/// by GetMinLeft. Dock 500, last width 100, requested 450: Min(400, 450) gives 400, and the
		/// next toolbar is capped at 400.
		/// </summary>
		internal void LayoutHorizontal()
		{
			// loc accepts in which coordinates are based on the left
			Point loc = new Point(0, m_Row.m_StopArea.Y);

			// Paren's width
			int Width = m_Dock.Width;

			// Initialize different helper stuff - index is used in the loop
			// loc is modified to suit the row's measures like the ToolbarRow's bounds
			NDockingToolbar curr;
			Point currLoc;

			for (int i = m_Row.m_Bars.Count - 1; i >= 0; i--)
			{
				// Take the current toolbar from the list and analize its distance from the left
				// to the relative next toolbar's left minus this toolbar's width
				curr = m_Row.m_Bars[i] as NDockingToolbar;
				int myStart = m_Row.GetBeforeLength(curr);
				
				// cache the current stuff
				currLoc = curr.DefaultLocation;
				
				// This returns the next toolbar to the right of curr.
				// Its left determines a measure, 
				// which keeps the toolbar not to be moved beyond the next's left 
				m_Row.GetNext(curr);

				// This determines another measure, which keeps the prev that it 
				// doesn't overlap its right outside this toolbar's left.
				m_Row.GetPrevious(curr);

				// The next + prev newVale of Position is the minnimum of
				// A.) the difference between the Right and Width
				// B.) and the requested left -> currLoc.Left
				// Simple saing, this toolbar shouldn't move out of the right of the prev or the next
				// If currLoc.Left is less than the maximum, it is moved there
				loc.X = System.Math.Min(Width - curr.Width, currLoc.X);
				
				// Position should be at least equal to the left position of this toolbar
				loc.X = System.Math.Max(myStart, loc.X);
				
				// Apply the Left to this one
				curr.Left = loc.X;

				// The next toolbar from the current curr will have its right calculated from this toolbar,
				// instead from the Width variable;
				Width = curr.Left;
			}
		}
		/// <summary>
		/// Same as LayoutHorizontal along the vertical axis, with Width holding the dock's height.
		/// </summary>
		internal void LayoutVertical()
		{
			// loc accepts in which coordinates are based on the left
			Point loc = new Point(m_Row.m_StopArea.Left, 0);
			// Paren's width
			int Width = m_Dock.Height;
			
			// Initialize different helper stuff - index is used in the loop
			// loc is modified to suit the row's measures like the ToolbarRow's bounds
			NDockingToolbar curr;
			Point currLoc;
			
			for (int i = m_Row.m_Bars.Count - 1; i >= 0; i--)
			{
				// Take the current toolbar from the list and analize its distance from the left
				// to the relative next toolbar's left minus this toolbar's width
				curr = m_Row.m_Bars[i] as NDockingToolbar;
				int myStart = m_Row.GetBeforeHeight(curr);

				// cache the current stuff
				currLoc = curr.DefaultLocation;

				// This returns the next toolbar to the right of curr.
				// Its left determines a measure, 
				// which keeps the toolbar not to be moved beyond the next's left 
				m_Row.GetNext(curr);

				// This determines another measure, which keeps the prev that it 
				// doesn't overlap its right outside this toolbar's left.
				m_Row.GetPrevious(curr);

				// The next + prev newVale of Position is the minnimum of
				// A.) the difference between the Right and Width
				// B.) and the requested left -> currLoc.Left
				// Simple saing, this toolbar shouldn't move out of the right of the prev or the next
				// If currLoc.Left is less than the maximum, it is moved there
				loc.Y = System.Math.Min(Width - curr.Height, currLoc.Y);

				// Position should be at least equal to the left position of this toolbar
				loc.Y = System.Math.Max(myStart, loc.Y);
				// Apply the Left to this one
				curr.Top = loc.Y;

				// The next toolbar from the current curr will have its right calculated from this toolbar,
				// instead from the Width variable;
				Width = curr.Top;
			}
		}
		/// <summary>
		/// Extra width goes to toolbars from first to last, each up to its desired width. Dock 600,
		/// total 500, first toolbar 200 wanting 260: it grows to 260 and 40 remains.
		/// </summary>
		internal void ResizeHorizontal()
		{
			int deltaX = m_Dock.Width - m_TotalWidth;
			if (deltaX > 0)
			{
				NDockingToolbar curr;
				Size pref;
				int newSize;
				for (int i = 0; i < m_Row.m_Bars.Count && deltaX > 0; i++)
				{
					curr = m_Row.m_Bars[i] as NDockingToolbar;
					pref = curr.m_PrefferedSize;
					newSize = System.Math.Min(pref.Width, curr.Width + deltaX);
					deltaX -= newSize - curr.Width;
					curr.Width = newSize;
					curr.m_Layout.Arrange();
				}
			}
			else
			{
				// If the p Width is lesser than the measures of the toolbars,
				// Resize some of the toolbars -from last to first, each to its min

				NDockingToolbar curr;
				Size min;
				int newSize;
				// On shortfall, or exactly zero, toolbars shrink from last to first to no less
				// than their MinSize; the loop continues while deltaX is 0 and stops only when it
				// turns positive or the toolbars run out.
				for (int i = m_Row.m_Bars.Count - 1; deltaX <= 0 && i >= 0; i--)
				{
					curr = m_Row.m_Bars[i] as NDockingToolbar;
					min = curr.GetMinSize();
					newSize = System.Math.Max(min.Width, curr.Width + deltaX);
					deltaX += curr.Width - newSize;
					curr.Width = newSize;
					curr.m_Layout.Arrange();
				}
			}

		}
		/// <summary>
		/// Same as ResizeHorizontal with heights, returning early when the delta changes sign.
		/// </summary>
		internal void ResizeVertical()
		{
			int deltaY = m_Dock.Height - m_TotalHeight;
			if (deltaY > 0)
			{
				NDockingToolbar curr;
				Size pref;
				int newSize;
				for (int i = 0; i < m_Row.m_Bars.Count; i++)
				{
					curr = m_Row.m_Bars[i] as NDockingToolbar;
					pref = curr.m_PrefferedSize;
					newSize = System.Math.Min(pref.Height, curr.Height + deltaY);
					deltaY -= newSize - curr.Height;
					curr.Height = newSize;
					curr.m_Layout.Arrange();
					if (deltaY <= 0)
						return;
				}
			}
			else
			{
				// If the p Width is lesser than the measures of the toolbars,
				// Resize some of the toolbars -from last to first, each to its min

				NDockingToolbar curr;
				Size min;
				int newSize;
				for (int i = m_Row.m_Bars.Count - 1; i >= 0; i--)
				{
					curr = m_Row.m_Bars[i] as NDockingToolbar;
					min = curr.GetMinSize();
					newSize = System.Math.Max(min.Height, curr.Height + deltaY);
					deltaY += curr.Height - newSize;
					curr.Height = newSize;
					curr.m_Layout.Arrange();
					if (deltaY > 0)
						return;
				}
			}

		}
		/// <summary>
		/// Measures are refreshed before resizing so the delta uses current sizes, and resizing
		/// happens before layout so positions use the new widths.
		/// </summary>
		internal void PerformLayout()
		{
			// if the layout is suspended - skip
			if (m_Dock.m_LayoutSuspendCount > 0)
				return;

			// update its contents
			UpdateMeasures();

			switch (m_Dock.Dock)
			{
				case DockStyle.Top:
				case DockStyle.Bottom:
					ResizeHorizontal();
					LayoutHorizontal();
					break;

				case DockStyle.Left:
				case DockStyle.Right:
					ResizeVertical();
					LayoutVertical();
					break;
			}
		}
		
		/// <summary>
		/// Totals are reset on each call; m_MaxWidth and m_MaxHeight are not, so they keep the
		/// largest size ever seen.
		/// </summary>
		internal void UpdateMeasures()
		{
			// initialize the members
			m_TotalWidth = 0;
			m_TotalHeight = 0;
			m_PrefWidth = 0;
			m_MinWidth = 0;

			// retrieve it
			NDockingToolbar curr;
			Size pref, min;
			Point loc;

			for (int i = 0; i < m_Row.m_Bars.Count; i++)
			{
				// retrieve the stuff
				curr = m_Row.m_Bars[i] as NDockingToolbar;
				m_Row.GetNext(curr);
				pref = curr.m_PrefferedSize;
				min = curr.GetMinSize();
				loc = curr.DefaultLocation;

				// update the measures
				m_TotalWidth += curr.Width;
				m_TotalHeight += curr.Height;
				m_MinWidth += min.Width;
				m_PrefWidth += pref.Width;

				// update the maximum 
				m_MaxWidth = Math.Max(m_MaxWidth, curr.Width);
				m_MaxHeight = Math.Max(m_MaxHeight, curr.Height);

				// if the new Left does not match the cached one, we should
				// cache the past one and force relayout if and only if there 
				// was left or width change
				switch (m_Dock.Dock)
				{
					case DockStyle.Top:
					case DockStyle.Bottom:
						// These flags are overwritten for every toolbar, so they reflect only the
						// last one in the row.
						m_LeftChanged = (curr.Left != loc.X);
						m_WidthChanged = (curr.Width != pref.Width);
						break;
					
					case DockStyle.Right:
					case DockStyle.Left:
						break;
				}
			}
		}
		#endregion
	}
	#endregion
}

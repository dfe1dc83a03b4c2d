/*
 * Positions a command parent's commands according to its CommandLayout, and measures the size that
 * layout needs. Arrange clears the row layout and then dispatches. The single-row and
 * single-column modes set each command's location directly. The wrapping modes first split the
 * commands into NCommandRow objects held by m_RowLayout, and each row then places its own
 * commands. GetPrefferedSize handles the same modes, but for wrapping it reads the sizes of rows
 * already built, so an Arrange must come before it. SetRowCount runs DistributeCommands and the
 * horizontal wrap repeatedly to approach a requested row count.
 */
using System;
using System.Collections;
using System.Drawing;
using System.Windows.Forms;

namespace Nevron.UI.WinForm.Controls
{
	internal class CommandArranger
	{
		#region Fields
		[NonSerialized] internal NCommandParent m_Parent;
		[NonSerialized] internal CommandRowLayout m_RowLayout;
		/// <summary>
		/// Width of the widest counted command, recomputed by ExtraArrange. Horizontal wrapping
		/// never uses a limit below it, and SetRowCount refuses to add rows when it nearly spans
		/// the parent.
		/// </summary>
		internal int m_MaxCommandWidth;
		/// <summary>
		/// Height of the tallest counted command, recomputed by MeasureMaxCommandHeight and used as
		/// the floor of the vertical wrap limit.
		/// </summary>
		internal int m_MaxCommandHeight;

		/// <summary>
		/// Commands per row chosen by DistributeCommands, from the command count rounded up to a
		/// multiple of m_RowCount.
		/// </summary>
		internal int m_CommandsPerRow;
		/// <summary>
		/// Target row count that SetRowCount adjusts and DistributeCommands divides by, so it must
		/// be positive before DistributeCommands runs.
		/// </summary>
		internal int m_RowCount;
		#endregion

		#region Constructors

		internal CommandArranger(NCommandParent parent)
		{
			m_Parent = parent;
			m_RowLayout = new CommandRowLayout(this);
		}
		#endregion

		#region Arrangement
		protected internal virtual void Arrange()
		{
			// Rows are cleared for every mode, so after a non-wrapping arrange the layout holds no
			// rows.
			m_RowLayout.m_Rows.Clear();

			switch (m_Parent.m_CommandLayout)
			{
				case CommandLayout.HorizontalSingleRow:
					ArrangeHorizontalSingleRow();
					break;
				case CommandLayout.HorizontalWrapping:
					ArrangeHorizontalWrapping(m_Parent.Width);
					break;
				case CommandLayout.VerticalMaxWidth:
					// Widths are made equal before stacking, so the commands form one column of a
					// single width.
					StretchCommandsWidth();
					ArrangeVerticalMaxWidth();
					break;
				case CommandLayout.VerticalSingleColumn:
					ArrangeVerticalSingleColumn();
					break;
				case CommandLayout.VerticalWrapping:
					ArrangeVerticalWrapping(m_Parent.Height);
					break;
			}
		}

		protected internal virtual void ArrangeHorizontalSingleRow()
		{
			ArrayList arr   = m_Parent.m_Commands.GetCommands(LoadType.Default, true);

			int x = 1;
			int y = 1;

			if(m_Parent.m_bThreeDBorder)
				x += m_Parent.m_ThreeDBorderSize;

			if(m_Parent.m_bHasBorder)
				y += m_Parent.m_BorderSize;

			// The gripper takes the start of the row.
			if(m_Parent.m_bShowGripper)
				x += NCommandConstants.GRIPPER_SIZE;

			NPendantCommand pendant = this.m_Parent.m_Commands[LoadType.Pendant] as NPendantCommand;
			if(pendant != null)
				pendant.Update();

			int iCount = arr.Count;
			NCommand comm;
			Rectangle rc;

			int k = 0;
			for(int i = 0; i < iCount; i++)
			{
				comm = (NCommand)arr[i];
				// The row-break flag is cleared for every command, hidden ones too, since only the
				// wrapping passes set it.
				comm.m_VisualState.m_bRowBreak = false;
				if (comm.m_VisualState.m_bVisible == false)
					continue;

				rc = comm.m_VisualState.m_Bounds;

				// A BeginGroup command gets a 6-pixel gap before it, and here the first shown
				// command is not exempt. E.g. starting at x = 1 with widths 20 and 30, where the
				// second begins a group, the commands land at x = 1 and x = 27.
				if(comm.Properties.BeginGroup)
					x += 6;

				// Each command is centered vertically on its own, so commands of different heights
				// share one center line. E.g. parent height 24 and command height 20 give y = 2.
				y = (m_Parent.Height - rc.Height) / 2;

				comm.SetLocation(new Point (x, y));
				x += rc.Width;
				k++;
			}
		}

		protected internal virtual void ArrangeVerticalMaxWidth()
		{
			ArrayList arr = m_Parent.m_Commands.GetCommands(LoadType.Default, true);

			int x = 2;
			int y = 2;

			if(m_Parent.m_bThreeDBorder)
				y += m_Parent.m_ThreeDBorderSize;

			if(m_Parent.m_bHasBorder)
				y += m_Parent.m_BorderSize;
						
			int iCount = arr.Count;
			int k = 0;
			// Unlike the single-row and single-column passes, no visibility test is made here.
			// Every returned command is stacked, and the 6-pixel group gap is added only after the
			// first.
			for(int i = 0; i < iCount; i++)
			{
				NCommand comm = (NCommand)arr[i];
				comm.m_VisualState.m_bRowBreak = false;
			    
				Rectangle rc = comm.m_VisualState.m_Bounds;
				if(comm.Properties.BeginGroup && k > 0)
					y += 6;

				comm.SetLocation(new Point (x, y));
				y += rc.Height;
				k++;
			}
		}

		protected internal virtual void ArrangeVerticalSingleColumn()
		{
			ArrayList arr = m_Parent.m_Commands.GetCommands(LoadType.Default, true);

			int x = 1;
			int y = 1;

			if(m_Parent.m_bThreeDBorder)
				y += m_Parent.m_ThreeDBorderSize;

			// The gripper takes the top of the column.
			if(m_Parent.m_bShowGripper)
				y += NCommandConstants.GRIPPER_SIZE;

			NPendantCommand pendant = m_Parent.m_Commands[LoadType.Pendant] as NPendantCommand;
			if(pendant != null)
				pendant.Update();
			
			int iCount = arr.Count;
			int k = 0;
			for(int i = 0; i < iCount; i++)
			{
				NCommand comm = (NCommand)arr[i];
				comm.m_VisualState.m_bRowBreak = false;
				if (comm.m_VisualState.m_bVisible == false)
					continue;

				Rectangle rc = comm.m_VisualState.m_Bounds;
				
				// Each command is centered horizontally in the parent; e.g. parent width 40 and
				// command width 30 give x = 5.
				x = (m_Parent.Width - rc.Width) / 2;

				if(comm.Properties.BeginGroup)
					y += 6;

				comm.SetLocation(new Point (x, y));
				y += rc.Height;
				k++;
			}
		}

		protected internal virtual void ArrangeHorizontalWrapping(int iMaxWidth)
		{
			ArrayList arr = m_Parent.m_Commands.GetCommands(LoadType.Default, false);

			m_RowLayout.Reset();

			if(arr.Count == 0)
				return;

			// Create rows
			ArrangeHorzToolBoxedCommands(iMaxWidth, arr);
			
			// Arrange rows
			int count = m_RowLayout.m_Rows.Count;
			for(int i = 0; i < count; i++)
				((NCommandRow)(m_RowLayout.m_Rows[i])).Arrange();

			ResetControlHostLocations();
		}

		protected internal virtual void ArrangeVerticalWrapping(int maxHeight)
		{
			ArrayList arr = m_Parent.m_Commands.GetCommands(LoadType.Default, false);
			
			m_RowLayout.Reset();

			if(arr.Count == 0)
				return;
						
			// Create rows
			ArrangeVertToolBoxedCommands(maxHeight, arr);
			
			// Arrange rows
			int count = m_RowLayout.m_Rows.Count;
			for(int i = 0; i < count; i++)
				((NCommandRow)(m_RowLayout.m_Rows[i])).Arrange();

			ResetControlHostLocations();
		}

		internal void StretchCommandsWidth()
		{
			int iCount = m_Parent.m_Commands.Count;
			NCommand comm;
			Size sz;
			// Every command, whatever its kind or visibility, gets the same width: the larger of
			// the parent width less 6 and the parent's m_iMaxCommandWidth. E.g. parent width 120
			// and maximum 90 give 114.
			int nMaxWidth = Math.Max(m_Parent.Width - 6, m_Parent.m_iMaxCommandWidth);

			for(int i = 0; i < iCount; i++)
			{
				comm = m_Parent.m_Commands[i];
				sz = comm.m_VisualState.m_Bounds.Size;
				sz.Width = nMaxWidth;
				comm.SetSize(sz);
			}
		}

		internal void ArrangeHorzToolBoxedCommands(int maxWidth, ArrayList commands)
		{
			if (commands.Count == 0)
				return;

			// The first row begins after the 3D border and the gripper, and every row opened by a
			// break begins at the same left.
			int left = 1;
			if(m_Parent.m_bThreeDBorder)
				left += m_Parent.m_ThreeDBorderSize;
			if(m_Parent.m_bShowGripper)
				left += NCommandConstants.GRIPPER_SIZE;

			int right = left;

			// The wrap width is never below the widest command, which is measured just before.
			ExtraArrange(true);
			maxWidth = Math.Max(maxWidth, m_MaxCommandWidth);

			// Create rows
			NCommandRow row = new NCommandRow(this);
			m_RowLayout.m_Rows.Add(row);
			int width, count = commands.Count;
			Rectangle rc;
			for(int i = 0; i < count; i++)
			{
				NCommand comm = (NCommand)commands[i];
				comm.m_VisualState.m_bRowBreak = false;

				if (comm.m_VisualState.m_bVisible == false)
					continue;

				rc = comm.m_VisualState.m_Bounds;
				// This is a greedy split: a command fits if the current right edge plus its width
				// plus one pixel stays within maxWidth. E.g. with left 1, maxWidth 60 and three
				// commands 25 wide, the totals 27 and 52 fit, giving right edges 26 and 51. The
				// third totals 77, so it opens a new row with right = 26.
				width = right + rc.Width + 1;
				// The group test uses the list index, so only the list's first command is exempt
				// from the gap, even when that command is hidden.
				if (comm.Properties.BeginGroup && i > 0)
					width += 6;

				if (width > maxWidth)
				{
					// A command that opens a row carries no group gap and is flagged with
					// m_bRowBreak.
					right = left + rc.Width;
					comm.m_VisualState.m_bRowBreak = true;

					row = new NCommandRow(this);
					m_RowLayout.m_Rows.Add(row);
				}
				else
				{
					right += rc.Width;
					if (comm.Properties.BeginGroup && i > 0)
						right += 6;
				}

				row.m_Commands.Add(comm);
			}
		}

		internal void ArrangeVertToolBoxedCommands(int maxHeight, ArrayList commands)
		{
			if (commands.Count == 0)
				return;

			// Same greedy split as ArrangeHorzToolBoxedCommands, but along heights, starting 3
			// pixels down plus the border and gripper.
			int up = 3;
			if(m_Parent.m_bThreeDBorder)
				up += m_Parent.m_ThreeDBorderSize;
			if(m_Parent.m_bShowGripper)
				up += NCommandConstants.GRIPPER_SIZE;

			int down = up;

			// The height limit is never below the tallest command, with control hosts counted
			// because true is passed.
			MeasureMaxCommandHeight(true);
			maxHeight = Math.Max(maxHeight, m_MaxCommandHeight);

			// Create rows
			NCommandRow row = new NCommandRow(this);
			m_RowLayout.m_Rows.Add(row);
			int height, count = commands.Count;
			Rectangle rc;
			for(int i = 0; i < count; i++)
			{
				NCommand comm = (NCommand)commands[i];
				comm.m_VisualState.m_bRowBreak = false;

				if (comm.m_VisualState.m_bVisible == false)
					continue;

				rc = comm.m_VisualState.m_Bounds;
				height = down + rc.Height + 1;
				if (comm.Properties.BeginGroup && i > 0)
					height += 6;

				if (height > maxHeight)
				{
					down = up + rc.Height;
					comm.m_VisualState.m_bRowBreak = true;	

					row = new NCommandRow(this);
					m_RowLayout.m_Rows.Add(row);
				}
				else
				{
					down += rc.Height;
					if (comm.Properties.BeginGroup && i > 0)
						down += 6;
				}

				row.m_Commands.Add(comm);
			}
		}

		internal void ResetControlHostLocations()
		{
			ArrayList cc = m_Parent.m_Commands.GetCommands(LoadType.ControlHost, false);
			foreach(NCommand comm in cc)
				comm.SetLocation(Point.Empty);
		}

		/// <summary>
		/// Wrapping layouts report the extent of the rows built by the last wrap. The other layouts
		/// are summed from command bounds, and an empty command list gives Size.Empty.
		/// </summary>
		internal Size GetPrefferedSize()
		{
			// arrange wrapping commands
			if (IsWrapping(m_Parent.m_CommandLayout))
				return GetWrappingSize();

			ArrayList arr = m_Parent.m_Commands.GetCommands(LoadType.Default, true);

			// arrange all other commands
			if(arr.Count == 0)
				return Size.Empty;

			switch (m_Parent.m_CommandLayout)
			{
				case CommandLayout.HorizontalSingleRow:
					return GetHorizontalSingleRowSize(arr);

				case CommandLayout.VerticalMaxWidth:
					return GetVerticalMaxWidthSize(arr);

				case CommandLayout.VerticalSingleColumn:
					return GetVerticalSingleColumnSize(arr);

				default:
					return Size.Empty;
			}
		}

		internal Size GetWrappingSize()
		{
			// Horizontal wrapping takes the widest row and adds up row heights; vertical wrapping
			// takes the tallest column and adds up widths. E.g. rows of 100x24 and 80x24 give
			// 100x48. Any other layout yields 0x0.
			Size sz = new Size(0, 0);

			foreach(NCommandRow row in m_RowLayout.m_Rows)
			{
				switch (m_Parent.m_CommandLayout)
				{
					case CommandLayout.HorizontalWrapping:
						sz.Width  = Math.Max(sz.Width, row.m_Size.Width);
						sz.Height += row.m_Size.Height;
						break;

					case CommandLayout.VerticalWrapping:
						sz.Height = Math.Max(sz.Height, row.m_Size.Height);
						sz.Width  += row.m_Size.Width;
						break;
				}
			}

			return sz;
		}

		internal Size GetHorizontalSingleRowSize(ArrayList commands)
		{
            NCommand comm;
            Rectangle rc;
            int w = 0;
            int h = 0;
            int count = commands.Count;
            int k = 0;
            for (int i = 0; i < count; i++)
            {
                comm = commands[i] as NCommand;
				// Visibility is read from Properties here, and from the visual state only for
				// control hosts, whereas the arrange passes test the visual state.
				if (comm.Properties.m_bVisible == false)
					continue;

                if(comm.m_Kind == LoadType.ControlHost && 
				   comm.m_VisualState.m_bVisible == false)
                    continue;

                rc  = comm.m_VisualState.m_Bounds;

                w += rc.Width;
                h = Math.Max(rc.Height, h);
				// Each BeginGroup adds 6 pixels, the first command included, which matches
				// ArrangeHorizontalSingleRow.
				if(comm.Properties.BeginGroup)
					w += 6;

                k++;
            }

			return new Size(w, h);
		}

		internal Size GetVerticalMaxWidthSize(ArrayList commands)
		{
            NCommand comm;
            Rectangle rc;
            int w = 0;
            int h = 0;
            int count = commands.Count;
            int k = 0;
            for (int i = 0; i < count; i++)
            {
                comm = commands[i] as NCommand;
				if (comm.Properties.m_bVisible == false)
					continue;

				if(comm.m_Kind == LoadType.ControlHost && 
				   comm.m_VisualState.m_bVisible == false)
                    continue;
			    
                rc  = comm.m_VisualState.m_Bounds;

                // The width is the parent's m_iMaxCommandWidth whenever at least one command
                // counts, and 0 otherwise.
                w = m_Parent.m_iMaxCommandWidth;
                h += rc.Height;
                // Besides measuring, this clears BeginGroup on the first counted command, so that
                // command never gets a gap; each later group start adds 6 pixels.
                if(comm.Properties.BeginGroup)
                {
                    if(k > 0)
                        h += 6;
                    else
                        comm.Properties.BeginGroup = false;
                }

                k++;
            }

			return new Size(w, h);
		}

		internal Size GetVerticalSingleColumnSize(ArrayList commands)
		{
            NCommand comm;
            Rectangle rc;
            int width = 0;
            int height = 0;

            int count = commands.Count;
            for (int i = 0; i < count; i++)
            {
                comm = commands[i] as NCommand;
				if (comm.Properties.m_bVisible == false)
					continue;

                if(comm.m_Kind == LoadType.ControlHost && 
				   comm.m_VisualState.m_bVisible == false)
                    continue;
			    
                rc  = comm.m_VisualState.m_Bounds;

                height += rc.Height;
                width = Math.Max(rc.Width, width);
                // Adds 6 pixels per group start, the first included, as
                // ArrangeVerticalSingleColumn does.
                if(comm.Properties.BeginGroup)
                    height += 6;
            }

            return new Size(width, height);
		}
		
		internal void ExtraArrange(bool horizontal)
		{
			Rectangle rc;
            LoadType type = LoadType.Normal;

			// LoadType is combined as flags: horizontal measurement counts Normal and ControlHost
			// commands, vertical only Normal ones. Hidden commands are never counted, and the
			// result stays 0 when none qualifies.
			bool detached = horizontal;
			if(detached)
				type |= LoadType.ControlHost;
			
			int iCount = m_Parent.m_Commands.Count;
			m_MaxCommandWidth = 0;
			for(int i = 0; i < iCount; i++)
			{
				NCommand comm = m_Parent.m_Commands[i];
				
				if(comm.m_VisualState.m_bVisible == false)
					continue;
				
				if((comm.m_Kind & type) == 0)
					continue;

				rc = comm.m_VisualState.m_Bounds;

				m_MaxCommandWidth = Math.Max(m_MaxCommandWidth, rc.Width);
			}
		}

		internal void MeasureMaxCommandHeight(bool detached)
		{
			Rectangle rc;
            LoadType type = LoadType.Default;
			
			int iCount = m_Parent.m_Commands.Count;
			m_MaxCommandHeight = 0;
			for(int i = 0; i < iCount; i++)
			{
				NCommand comm = m_Parent.m_Commands[i];
				
				if(comm.m_VisualState.m_bVisible == false)
					continue;
				
				// Control hosts count only when detached is true; every other command must share a
				// flag with LoadType.Default.
				if(comm.m_Kind == LoadType.ControlHost && detached == false)
					continue;
				
				if((comm.m_Kind & type) == 0)
					continue;
				
				rc = comm.m_VisualState.m_Bounds;
				
				m_MaxCommandHeight = Math.Max(m_MaxCommandHeight, rc.Height);
			}
		}

		internal int GetMaxVerticalHeight()
		{
			Rectangle rc2 = SystemInformation.WorkingArea;
			Rectangle rc1;
			NCommand comm;
			int rowheight = 0;
			int height = 0;
			
			int count = m_Parent.m_Commands.Count;
			for(int i = 0; i < count; i++)
			{
				comm = m_Parent.m_Commands[i];

				rc1 = comm.m_VisualState.m_Bounds;
				rowheight += rc1.Height;
				
				if(comm.Properties.BeginGroup)
					rowheight +=  6;

				// A command's height is added first, then the total plus that same height again is
				// compared with the working-area height, and the loop stops without recording the
				// total once it reaches it. E.g. with a working area 100 high and commands 30
				// high, 30 and 60 are recorded; at 90 the test gives 120, so 60 is returned.
				// Hidden commands count too.
				if(rowheight + rc1.Height >= rc2.Height) 
					break;

				height = rowheight;
			}

			return height;
		}

		internal bool SetRowCount(int rows)
		{
			int rc = m_RowLayout.m_Rows.Count;
			ArrayList arr = m_Parent.m_Commands.GetCommands(LoadType.Default, false);
			// Fails for a target above the command count, below one, or equal to the current row
			// count. Adding rows also fails when the widest command plus 3 pixels already spans
			// the parent.
			if(rows > arr.Count || rows <= 0 || rows == rc)
				return false;

			bool bAdd = (rows > rc);
			if(bAdd && m_MaxCommandWidth + 3 >= m_Parent.Width)
				return false;

			m_RowCount = rows;
			// The even split only measures a width. ArrangeHorizontalWrapping then rebuilds the
			// rows greedily at that width plus 2, so the resulting row count can differ from
			// m_RowCount.
			DistributeCommands(arr);
			m_RowLayout.Arrange();

			Size sz = GetWrappingSize();
			ArrangeHorizontalWrapping(sz.Width + 2);

			int limit = arr.Count;
			int iterCount = 0;
			rc = m_RowLayout.m_Rows.Count;
			if(bAdd)
			{
				if(rc >= rows)
				{
					m_Parent.SetSize();
					return true;
				}
				
				// Raises the target one row at a time until at least the requested number of rows
				// results, stopping after more tries than there are commands.
				do
				{
					m_RowCount++;
					DistributeCommands(arr);
					m_RowLayout.Arrange();

					sz = GetWrappingSize();
					ArrangeHorizontalWrapping(sz.Width + 2);

					iterCount++;

				}while(m_RowLayout.m_Rows.Count < rows && iterCount <= limit);

				m_Parent.SetSize();
				return true;
			}
			else
			{
				// When there are already few enough rows, or no smaller target is left, the
				// current arrangement is kept.
				if(rc <= rows || m_RowCount == 1)
				{
					m_Parent.SetSize();
					return true;
				}
	
				// Decreases the target, down to one row, until few enough rows result, bounded the
				// same way.
				do
				{
					m_RowCount--;
					DistributeCommands(arr);
					m_RowLayout.Arrange();

					sz = GetWrappingSize();
					ArrangeHorizontalWrapping(sz.Width + 2);

					iterCount++;

				}while(m_RowLayout.m_Rows.Count > rows && m_RowCount > 1 && iterCount <= limit);

				m_Parent.SetSize();
				return true;
			}
		}

		internal void DistributeCommands(ArrayList arr)
		{
			m_RowLayout.Reset();
			try
			{
				int count = arr.Count;
				// The count is rounded up to a multiple of m_RowCount; e.g. 10 commands in 3 rows
				// give 12 / 3 = 4 per row, filled as 4, 4 and 2. A zero m_RowCount throws here,
				// and the catch leaves the layout reset and empty.
				if(count % m_RowCount != 0)
					count += m_RowCount - (count % m_RowCount);

				m_CommandsPerRow = count / m_RowCount;

				for(int i = 0; i < m_RowCount; i++)
					m_RowLayout.m_Rows.Add(new NCommandRow(this));

				int row = 0;
				NCommandRow o = m_RowLayout.m_Rows[row] as NCommandRow;
			
				for (int i = 0; i < arr.Count; i++)
				{
					// Each block of m_CommandsPerRow commands moves to the next row, with commands
					// taken in list order, hidden ones included.
					if(i > 0 && i % m_CommandsPerRow == 0)
					{
						row++;
						if(row < m_RowCount)
							o = m_RowLayout.m_Rows[row] as NCommandRow;
					}
			 
					o.m_Commands.Add(arr[i]);
				}
			}
			catch(Exception ){}
		}

		/// <summary>
		/// Linear search that returns the first row holding comm, or null when no row does, which
		/// is always the case after a non-wrapping arrange.
		/// </summary>
		internal NCommandRow FindRow(NCommand comm)
		{
			int count = m_RowLayout.m_Rows.Count;
			for(int i = 0; i < count; i++)
			{
				NCommandRow row = (NCommandRow)m_RowLayout.m_Rows[i];
				if(row.m_Commands.Contains(comm))
					return row;
			}
			return null;
		}
		#endregion

		#region Static Helpers
		internal static bool IsWrapping(CommandLayout layout)
		{
			return layout == CommandLayout.HorizontalWrapping ||
					layout == CommandLayout.VerticalWrapping;
		}
		#endregion
	}
}

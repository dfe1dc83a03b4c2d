/*
 * Lays out the commands of a command pane. A color pane gets a fixed staggered grid of color
 * cells, and any other pane uses the base arrangement. The exception is horizontal wrapping, which
 * places commands directly in pane coordinates instead of building NCommandRow objects.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace Nevron.UI.WinForm.Controls
{
	#region Arranger_Pane
	internal class CommandPaneArranger : CommandArranger
	{
		internal CommandPaneArranger(NCommandPane pane): base(pane)
		{}

		protected internal override void Arrange()
		{
            // Color panes bypass every CommandLayout mode.
            if(m_Parent is NColorPane)
            {
                ArrangeColors();
                return;
            }
			base.Arrange();
		}

		protected internal override void ArrangeHorizontalWrapping(int iMaxWidth)
		{
			NCommandPane pane = m_Parent as NCommandPane;
			int x = pane.m_physMargin.Left;
			int xStart = x;
            int y = pane.m_physMargin.Top + 1;

			ExtraArrange(true);
			int maxWidth = m_MaxCommandWidth;
			// iMaxWidth is not read; the wrap limit is the pane width, or the widest command when
			// that is wider.
			maxWidth = Math.Max(maxWidth, m_Parent.Width);

			// Create rows
			Rectangle rc;
			int k = 0, right = 0, prev = -1;
			for(int i = 0; i < m_Parent.m_Commands.Count; i++)
			{
				NCommand comm = m_Parent.m_Commands[i];
				if(comm.m_VisualState.m_bVisible == false)
					continue;

				comm.m_VisualState.m_bRowBreak = false;

				rc = comm.m_VisualState.m_Bounds;
				// A command wraps when its right edge plus the right margin passes the limit. The
				// new line starts at the bottom of the previous shown command, not of the tallest
				// one on the line, and the first shown command never gets a row break.
				right = x + rc.Width + pane.m_physMargin.Right;
				if (right > maxWidth)
				{
					x = xStart;

					if(k > 0)
					{
						// The new row starts at the bottom of the previous shown command.
						NCommand com = m_Parent.m_Commands[prev];
						y = com.m_VisualState.m_Bounds.Bottom;
						comm.m_VisualState.m_bRowBreak = true;
					}
				}

				// The 6-pixel group gap is skipped for a command that starts a new line.
				if(comm.Properties.BeginGroup && comm.m_VisualState.m_bRowBreak == false)
					x += 6;

				comm.SetLocation(new Point (x, y));
				x += rc.Width;
				k++;
				prev = i;
			}
		}

		protected internal void ArrangeColors()
		{
            NCommandPane pane = m_Parent as NCommandPane;
            Size colrSz = pane.m_iMinCommandParentSize;
            int row = 0;
            int cpr = 7;
	        int left_count = 7;
            NCommand comm;
            Point location = new Point();
            location.X = 0;
            location.Y = 0;

            // Cells take the size m_iMinCommandParentSize and neighbouring cells overlap. E.g.
            // 20x20 cells give aa = oa ≈ 5.77, so dx = 17 and dy = 14.
            float heighto2 = colrSz.Height / 2f;
            float widtho2  = colrSz.Width / 2f;
            float aa       = widtho2 / (float)Math.Sqrt(3);
            float oa       = heighto2 / (float)Math.Sqrt(3);

            // The first row of 7 cells is centered in the pane width, then shifted by the left
            // margin and by half of aa.
            int xStart = (int)Math.Round(((pane.Width - (7 * colrSz.Width)) / 2f) + pane.m_physMargin.Left + (int)Math.Round(aa / 2));
            int x = xStart;
            int y = pane.m_physMargin.Top;
			int dx   = (int)Math.Round(colrSz.Width - aa / 2);
            int dy   = (int)Math.Round(colrSz.Height - oa);

            int iLen = m_Parent.m_Commands.Count;

            for (int i = 0; i < 127; i++)
            {
                if(i > iLen - 1)
                    break;

                comm = m_Parent.m_Commands[i];
                Rectangle rc = comm.m_VisualState.m_Bounds;
                location.X = x;
                location.Y = y;
                comm.SetLocation(location);

				left_count--;
                // The first 127 commands fill rows of 7, 8, up to 13, then 12 down to 7 cells (70
                // + 57). Each row starts half a step further left while rows widen, and half a
                // step further right while they narrow.
                if(left_count == 0)
                {
                    row++;
                    y += dy;
                    if(row < 7)
                    {
                        xStart -= dx / 2;
                        cpr++;
                    }
                    else
                    {
                        xStart += dx / 2;
                        cpr--;
                    }
                    x = xStart;
                    left_count = cpr;
                }else
				    x += dx;
            }

			// Commands 127 to 143, when present, go one row step plus half a cell below the last
			// row, in two lines. Commands 127 to 134 start one step left of the final row start,
			// and 135 to 143 start one and a half steps left of it.
			y += (int)Math.Round(colrSz.Height / 2f);
			x = xStart - dx;

            for (int i = 127; i < 144; i++)
            {
                if(i > iLen - 1)
                    return;

                comm = m_Parent.m_Commands[i];
                Rectangle rc = comm.m_VisualState.m_Bounds;
                location.X = x;
                location.Y = y;
                comm.SetLocation(location);

                if(i == 134)
                {
                    y += dy;
                    x = xStart - (3 * dx) / 2;
                }
                else
					x += dx;
            }
		}
	}
	#endregion
}

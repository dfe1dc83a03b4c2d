/*
 * Draws the cell controls assigned to ranges and writes their image-map entries, with a text
 * control over the whole grid by default. The Fire methods pass measure, render and scale calls to
 * the control of every stored entry, once per entry, not only to the processed ones. Draw and
 * WriteToHtmlMap walk the entries that Rebuild kept for the region. A master-cell entry handles
 * its merged rectangle once, using the top-left cell's value. Any other entry handles each cell on
 * its own, and cells whose value is null are skipped.
 */
#region using System;
using System.Drawing;
using System.Collections;
using System.ComponentModel;

using Nevron.GraphicsCore;
using Nevron.Graphics2D;
#endregion

namespace Nevron.Grid
{
	/// <summary>
	/// NControlStyleRenderer is an implementation of NStyleRenderer. 
	/// The NControlStyleRenderer class is responsible for displaying the INCellControls
	/// that are placed over the grid cells.
	/// The class also implements the INHtmlMapElement interface.
	/// </summary>
	[ EditorBrowsable(EditorBrowsableState.Never)]
	internal class NControlStyleRenderer : NStyleRenderer, INHtmlMapElement
	{
		/// <summary>
		/// Gates only the two measure broadcasts; render and scale calls are always passed on.
		/// </summary>
		internal bool m_bFireMeasureEvents;

		#region Constructors
        /// <summary>
        /// Ctor
        /// </summary>
        /// <param name="grid"></param>
		public NControlStyleRenderer(NGrid grid) : base(grid)
		{
			m_GridStyleAttribute = GridStyleAttribute.Control;
			
			m_bFireMeasureEvents = true;

			NRange all = new NRange(0,0,0,0,true,true);

			// Add a renege to style for the whole grid
			m_RangeToStyle.Add(new NRangeStyleEntry(all,new NCellTextControl(),false));
		}

		#endregion


		/// <summary>
		/// Each style is cast to INCellControl, so every entry must hold a control; a control
		/// assigned to several ranges receives the call once per entry.
		/// </summary>
		public void FireBeforeMeasureGrid(NGraphicsDevice device)
		{
			if(!m_bFireMeasureEvents)
				return;

			NRangeStyleEntry range;
			for(int i = 0; i < m_RangeToStyle.Count; i++)
			{
				range = (NRangeStyleEntry)m_RangeToStyle[i];

				((INCellControl)range.Style).BeforeMeasureGrid(device);
			}
		}

		public void FireAfterMeasureGrid(NGraphicsDevice device)
		{
			if(!m_bFireMeasureEvents)
				return;

			NRangeStyleEntry range;
			for(int i = 0; i < m_RangeToStyle.Count; i++)
			{
				range = (NRangeStyleEntry)m_RangeToStyle[i];

				((INCellControl)range.Style).AfterMeasureGrid(device);

			}
		}

		public void FireBeforeRenderGrid(NGraphicsDevice device)
		{
			NRangeStyleEntry range;
			for(int i = 0; i < m_RangeToStyle.Count; i++)
			{
				range = (NRangeStyleEntry)m_RangeToStyle[i];

				((INCellControl)range.Style).BeforeRenderGrid(device);

			}
		}

		public void FireAfterRenderGrid(NGraphicsDevice device)
		{
			NRangeStyleEntry range;
			for(int i = 0; i < m_RangeToStyle.Count; i++)
			{
				range = (NRangeStyleEntry)m_RangeToStyle[i];

				((INCellControl)range.Style).AfterRenderGrid(device);

			}
		}

		public void FireScale(float fScaleX,float fScaleY)
		{
			NRangeStyleEntry range;
			for(int i = 0; i < m_RangeToStyle.Count; i++)
			{
				range = (NRangeStyleEntry)m_RangeToStyle[i];

				((INCellControl)range.Style).Scale(fScaleX,fScaleY);

			}
		}

		#region Implementation

		public override void Draw(NGraphicsDevice device)
		{


			// Controls get BeforeRenderGrid before any cell is drawn and AfterRenderGrid after the
			// last one.
			FireBeforeRenderGrid(device);

			// draw the grid elements
			NRangeStyleEntry range;
			ArrayList arrRects;
			INCellControl elem;
			Rectangle cellRect;

			for(int i = 0; i < m_ProcessedRangeToStyle.Count; i++)
			{
				range = (NRangeStyleEntry)m_ProcessedRangeToStyle[i];

				arrRects = range.m_DerivedRectangles;
				elem = (INCellControl)range.Style;

				INGridData data = m_Grid.m_Data;
				
				object cellData;
				Rectangle rect;
				for(int j = 0; j < arrRects.Count; j++)
				{
					rect = (Rectangle)arrRects[j];

					// Only draw the master cell 
					if(range.MasterCell)
					{
						cellRect = m_Grid.GetRectFromRegion(rect);
					
						// Rectangle Top is the row and Left the column, so this reads the master
						// cell's value, which the control draws across the whole merged area.
						cellData = data.GetValueAt(rect.Top,rect.Left);

						if(cellData != null)
							elem.Draw(device,cellRect,cellData);
					}
					else
					{
						// Draw the invidual cells in the grid
						for(int k = rect.Left; k < rect.Right; k++)
						{
							// Right and Bottom are exclusive: a rectangle at column 2, row 1,
							// width 2, height 1 visits (row 1, col 2) and (row 1, col 3).
							for(int n = rect.Top; n < rect.Bottom; n++)
							{
								cellData = data.GetValueAt(n,k);

								if(cellData != null)
								{
									cellRect = m_Grid.GetRectForCell(new Point(k,n));
					
									elem.Draw(device,cellRect,cellData);
								}
							}
						}
					}
				}
			}

			FireAfterRenderGrid(device);
		}

		/// <summary>
		/// The merged area is always cut out of the processed entries, even when one piece fully
		/// holds it, so merged cells are never drawn cell by cell.
		/// </summary>
		protected override bool ContainedMergeCellsAffectRange()
		{
			return true;
		}
		/// <summary>
		/// False lets ProcessMergeCells re-add the merged rectangle as a master-cell entry carrying
		/// the master cell's control.
		/// </summary>
		protected override bool MasterCellIgnoresStyle()
		{
			return false;
		}
		#endregion
		#region INHtmlMapElement Members

		/// <summary>
		/// Same walk as Draw, but without the render broadcasts, and it writes each value's map
		/// entry instead of drawing it.
		/// </summary>
		public void WriteToHtmlMap(INHtmlMapWriter htmlMapWriter)
		{
			// draw the grid elements
			NRangeStyleEntry range;
			ArrayList arrRects;
			INCellControl elem;
			Rectangle cellRect;

			for(int i = 0; i < m_ProcessedRangeToStyle.Count; i++)
			{
				range = (NRangeStyleEntry)m_ProcessedRangeToStyle[i];

				arrRects = range.m_DerivedRectangles;
				elem = (INCellControl)range.Style;

				INGridData data = m_Grid.m_Data;
				
				object cellData;
				Rectangle rect;
				for(int j = 0; j < arrRects.Count; j++)
				{
					rect = (Rectangle)arrRects[j];

					// Only draw the master cell 
					if(range.MasterCell)
					{
						cellRect = m_Grid.GetRectFromRegion(rect);
					
						cellData = data.GetValueAt(rect.Top,rect.Left);

						if(cellData != null)
							elem.WriteToImageMap(htmlMapWriter,cellRect,cellData);
					}
					else
					{
						// Draw the invidual cells in the grid
						for(int k = rect.Left; k < rect.Right; k++)
						{
							for(int n = rect.Top; n < rect.Bottom; n++)
							{
								cellData = data.GetValueAt(n,k);

								if(cellData != null)
								{
									cellRect = m_Grid.GetRectForCell(new Point(k,n));
					
									elem.WriteToImageMap(htmlMapWriter,cellRect,cellData);
								}
							}
						}
					}
				}
			}
		}
		#endregion
	}
}

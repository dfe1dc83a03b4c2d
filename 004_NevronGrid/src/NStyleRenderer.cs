#region using System;
using System;
using System.Drawing;
using System.Collections;
using System.ComponentModel;

using Nevron.Utility;
using Nevron.GraphicsCore;
using Nevron.Graphics2D;
#endregion

namespace Nevron.Grid
{
	#region NStyleRenderer

	/// <summary>
	/// Abstract base class for all grid style renderers
	/// </summary>
	[ EditorBrowsable(EditorBrowsableState.Never)]
	internal abstract class NStyleRenderer
	{
		#region Data

		/// <summary>
		/// While false, Rebuild returns at once and the processed list from the last rebuild stays
		/// as it is.
		/// </summary>
		public bool m_bEnableRebuild;

        /// <summary>
        /// Set by each derived constructor to name the attribute the renderer draws.
        /// </summary>
        protected GridStyleAttribute m_GridStyleAttribute;

		// Range to style collection -> it is built by the NGridStyle class
		protected ArrayList m_RangeToStyle;

		// Processed range to style - this collection is the result after
		// the RangeToStyle is processed by the region
		protected ArrayList m_ProcessedRangeToStyle;

		// The owner grid
		protected NGrid m_Grid;
		#endregion

		#region Abstraction

		public abstract void Draw(NGraphicsDevice device);

		#endregion

		#region Constructors
		public NStyleRenderer(NGrid grid)
		{
			m_RangeToStyle = new ArrayList();
			m_ProcessedRangeToStyle = new ArrayList();
			m_Grid = grid;

			m_bEnableRebuild = true;
		} 
		#endregion

		#region Properties

		public GridStyleAttribute GridStyleAttribute
		{
			get
			{
				return m_GridStyleAttribute;
			}
		}
		#endregion

		#region Methods

		public void Clear()
		{
			m_RangeToStyle.Clear();
		}

		// Rebuilds the m_ProcessedRangeToStyle using the specified region
		// the region is matched preciesly with that specified when this
		// function was last called
		public void Rebuild(ref Rectangle rcRegion)
		{
			if(!m_bEnableRebuild)
				return;

			// Cleared before the empty-region check, so a zero-sized region leaves nothing to
			// draw.
			m_ProcessedRangeToStyle.Clear();

			if(rcRegion.Width == 0 || rcRegion.Height == 0)
				return;

			int nCols,nRows;

			nCols = m_Grid.m_nCols;
			nRows = m_Grid.m_nRows;

			// Process all style ranges
			// the function returns a valid object
			// only if it has a part which is in the region
			for( int i = 0; i < m_RangeToStyle.Count; i++)
			{
				// Ranges are processed in oldest-to-newest order, so newer ranges are drawn later
				// in the processed list.
				NRangeStyleEntry range = ((NRangeStyleEntry)m_RangeToStyle[i]).Process(rcRegion,nCols,nRows);

				if(range != null)
					m_ProcessedRangeToStyle.Add(range);
			}

			// Process the merged cells
			ProcessMergeCells(rcRegion);
		}

		// Add a new range and style
		// it is not added when the specified range
		// is already in the m_RangeToStyle 
		public void AddRangeStyle(NRange range,object style)
		{
			// Delete ranges and cells which are contained in the
			// specified range
			if(StyleOverridesUnderlyingStyles(style))
			{
				// Existing pieces that lie fully inside the new range are removed first. Pieces
				// that only partly overlap it are then cut down to the parts outside it.
				RemoveContainedRanges(range.m_Rect,m_RangeToStyle);

				SubstractIntersectedRanges(range.m_Rect,m_RangeToStyle);
			}

			// Add the new range to the end of the collection of ranges
			m_RangeToStyle.Add(new NRangeStyleEntry(range,style,false));
		}

		// Returns the style for the specified row and column
		public object GetStyleRowCol(int row,int col)
		{
			// Search the range list in reverse because the
			// style ranges are arranged in order oldest - newest
			// and we want the newest ones to be matched first.
			NRangeStyleEntry range;
			ArrayList arrRects;
			for(int i = m_RangeToStyle.Count - 1; i >= 0; i--)
			{
				range = (NRangeStyleEntry)m_RangeToStyle[i];
				arrRects = range.m_DerivedRectangles;
				for(int j = 0; j < arrRects.Count; j++)
				{
					if(((Rectangle)arrRects[j]).Contains(col,row))
						return range.Style;
				}
			}
			return null;
		}

		// Returns the m_RangeToStyle object the specified row and column fits in
		public NRangeStyleEntry GetRangeToStyleRowCol(int row,int col)
		{
			// Search the range list in reverse because the
			// style ranges are arranged in order oldest - newest
			// and we want the newest ones to be matched first.
			NRangeStyleEntry range;
			ArrayList arrRects;
			for(int i = m_RangeToStyle.Count - 1; i >= 0; i--)
			{
				range = (NRangeStyleEntry)m_RangeToStyle[i];
				arrRects = range.m_DerivedRectangles;
				for(int j = 0; j < arrRects.Count; j++)
				{
					if(((Rectangle)arrRects[j]).Contains(col,row))
						return range;
				}
			}
			return null;
		}

		// Checks if the specified rectangle is contained in the
		// collection of rectangles
		protected static bool IsContained(Rectangle rectangle, ArrayList arrRangeToStyle)
		{
			NRangeStyleEntry range;
			ArrayList arrRects;
			// Returns true only when one single derived rectangle covers the whole rectangle. A
			// rectangle spread across several pieces counts as not contained.
			for(int i = arrRangeToStyle.Count - 1; i >= 0; i--)
			{
				range = (NRangeStyleEntry)arrRangeToStyle[i];
				arrRects = range.m_DerivedRectangles;
				for(int j = arrRects.Count-1; j >= 0; j--)
				{
					if(((Rectangle)arrRects[j]).Contains(rectangle))
						return true;
				}
			}
			return false;
		}

		protected static void RemoveContainedRanges(Rectangle range,ArrayList arrRangeToStyle)
		{
			NRangeStyleEntry rangeToStyle;
			ArrayList arrRects;
			int nRects,nRanges;
			nRanges = arrRangeToStyle.Count-1;
			// Backward iteration keeps indexes valid while RemoveAt shifts the later entries.
			for(int i = nRanges; i >= 0; i--)
			{
				rangeToStyle = (NRangeStyleEntry)arrRangeToStyle[i];

				arrRects = rangeToStyle.m_DerivedRectangles;
				// Remove all the rectangles that are
				// contained int the specified range
				nRects = arrRects.Count-1;
				for(int j = nRects; j >= 0; j--)
				{
					if(range.Contains((Rectangle)arrRects[j]))
						arrRects.RemoveAt(j);
				}

				// Check if there are no intersecting rectangles
				// in this range. If there are none - remove the
				// entire range from the collection
				if(arrRects.Count == 0)
					arrRangeToStyle.RemoveAt(i);
			}
		}

		protected static void SubstractIntersectedRanges(Rectangle range,ArrayList arrRangeToStyle)
		{
			NRangeStyleEntry rangeToStyle;
			ArrayList arrRects;
			int nRects;
			for(int i = arrRangeToStyle.Count-1; i >= 0; i--)
			{
				rangeToStyle = (NRangeStyleEntry)arrRangeToStyle[i];

				// All the rectangles that intersect the specified range
				// should be substracted from it and the result should be 
				// added to the m_arrRectangles collection
				arrRects = rangeToStyle.m_DerivedRectangles;

				nRects = arrRects.Count - 1;
				// Pieces added by AddRange go past the starting index, so this backward loop never
				// visits them again.
				for(int j = nRects; j >= 0; j--)
				{
					Rectangle rect = (Rectangle)arrRects[j];

					// Remove the intersecting rectangle
					// and add the rects that arise through substraction
					if(range.IntersectsWith(rect))
					{
						arrRects.RemoveAt(j);
						arrRects.AddRange(NRange.Substract(rect,range));
					}
				}

				// Check if there are no intersecting rectangles
				// in this range. If there are none - remove the
				// entire range from the collection
				if(arrRects.Count == 0)
					arrRangeToStyle.RemoveAt(i);
			}
		}

		protected void ProcessMergeCells(Rectangle rcRegion)
		{
			NRange range;
			Rectangle r;
			NRangeStyleEntry rangeToStyle;
			NRangeStyleEntry clampedRangeToStyle;

			ArrayList arrMergeCells = m_Grid.m_MergedCellsCollection;
			int nGridCols = m_Grid.m_nCols;
			int nGridRows = m_Grid.m_nRows;

			for(int i = 0; i < arrMergeCells.Count; i++)
			{
				range = (NRange)arrMergeCells[i];
				// Merged ranges that only partly intersect the region are still processed, so the
				// master cell can lie outside the region.
				if(!range.IntersectsWith(rcRegion))
					continue;

				r = range.m_Rect;
				// Clamping keeps open-ended merged ranges within the current grid size.
				NRange.Clamp(ref r,nGridCols,nGridRows);

				// Unless the renderer asks otherwise, a merged cell that sits inside one processed
				// piece keeps that piece's style and is not split out.
				if(ContainedMergeCellsAffectRange() || !IsContained(r,m_ProcessedRangeToStyle))
				{
					SubstractIntersectedRanges(r,m_ProcessedRangeToStyle);

					// the merged cell (master cell) could have it own formatting
					// override the range style if this is the case
					if(!MasterCellIgnoresStyle())
					{
						Point masterCell = range.GetMasterCell();

						// The lookup uses the full range list, not the region-processed one, so it
						// finds the master cell's style even when the master cell lies outside the
						// region.
						rangeToStyle = GetRangeToStyleRowCol(masterCell.Y,masterCell.X);

						if(rangeToStyle != null && rangeToStyle.Style != null)
						{
							Rectangle originalRect = rangeToStyle.m_OriginalRectangle;
							NRange.Clamp(ref originalRect,nGridCols,nGridRows);

							// The new entry covers the whole clamped merged rectangle and is
							// flagged as a master cell, so renderers treat it as one cell.
							clampedRangeToStyle = new NRangeStyleEntry(originalRect,r,rangeToStyle.Style,true);

							m_ProcessedRangeToStyle.Add(clampedRangeToStyle);
						}
					}
				}
			}
		}

		protected virtual bool ContainedMergeCellsAffectRange()
		{
			return false;
		}

		protected virtual bool MasterCellIgnoresStyle()
		{
			return false;
		}
		protected virtual bool StyleOverridesUnderlyingStyles(object style)
		{
			return true;
		}
		#endregion

	}
	#endregion

}

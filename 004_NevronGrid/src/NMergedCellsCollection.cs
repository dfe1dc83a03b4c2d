using System;
using System.Collections;
using System.Drawing;

namespace Nevron.Grid
{
	/// <summary>
	/// The merged ranges (NRange) of a grid, oldest first. Where ranges overlap, the oldest one that
	/// holds a cell decides its type.
	/// </summary>
	[Serializable]
	internal class NMergedCellsCollection : ArrayList
	{
		public void AddMergeCell(NRange range)
		{
			Add(range);
		}

		public CellType GetCellType(int row, int col)
		{
			foreach (NRange range in this)
			{
				if (range.Contains(row, col))
				{
					return range.IsMasterCell(row, col) ? CellType.Master : CellType.Covered;
				}
			}
			return CellType.Single;
		}

		/// <summary>
		/// Adds the merged ranges that meet the region to arrRanges and returns the union of the
		/// region and those ranges.
		/// </summary>
		public Rectangle GetMergedCellsBoundsInRegion(Rectangle region, ArrayList arrRanges)
		{
			Rectangle bounds = region;
			foreach (NRange range in this)
			{
				if (range.IntersectsWith(region))
				{
					arrRanges.Add(range);
					bounds = Rectangle.Union(bounds, range.m_Rect);
				}
			}
			return bounds;
		}
	}
}

/*
 * Pairs a style object with an original cell rectangle and the list of derived rectangles it
 * covers. Each constructor seeds that list with exactly one rectangle. Process trims an entry to a
 * region and returns a new entry that holds only the pieces inside it. When nothing overlaps, it
 * returns null. The entry it is called on is left unchanged.
 */
using Nevron.GraphicsCore;
using System.Collections;
using System.ComponentModel;
using System.Drawing;

namespace Nevron.Grid
{
	[EditorBrowsable(EditorBrowsableState.Never)]
	internal class NRangeStyleEntry
	{
		public Rectangle m_OriginalRectangle;

		public ArrayList m_DerivedRectangles;

		public object Style;

		public bool MasterCell;

		public NRangeStyleEntry()
		{
			this.m_DerivedRectangles = new ArrayList();
		}

		/// <summary>
		/// The derived piece may differ from the original rectangle, and the original is kept for
		/// edge tests such as the border renderers' top and right checks.
		/// </summary>
		public NRangeStyleEntry(Rectangle originalRectangle, Rectangle derivedRectange, object style, bool masterCell)
		{
			this.m_OriginalRectangle = originalRectangle;
			this.m_DerivedRectangles = new ArrayList();
			this.m_DerivedRectangles.Add(derivedRectange);
			this.Style = style;
			this.MasterCell = masterCell;
		}

		public NRangeStyleEntry(Rectangle originalRectangle, object style, bool masterCell)
		{
			this.m_OriginalRectangle = originalRectangle;
			this.m_DerivedRectangles = new ArrayList();
			this.m_DerivedRectangles.Add(originalRectangle);
			this.Style = style;
			this.MasterCell = masterCell;
		}

		public NRangeStyleEntry(NRange originalRange, object style, bool masterCell)
		{
			this.m_OriginalRectangle = originalRange.m_Rect;
			this.m_DerivedRectangles = new ArrayList();
			this.m_DerivedRectangles.Add(originalRange.m_Rect);
			this.Style = style;
			this.MasterCell = masterCell;
		}

		/// <summary>
		/// Process returns null when the original misses the region. It also returns null when
		/// every overlapping piece clamps to zero width or height, so callers must check for null.
		/// </summary>
		public NRangeStyleEntry Process(Rectangle region, int maxRight, int maxBottom)
		{
			if (!this.m_OriginalRectangle.IntersectsWith(region))
			{
				return null;
			}
			ArrayList arrayList = new ArrayList();
			for (int i = 0; i < this.m_DerivedRectangles.Count; i++)
			{
				Rectangle rectangle = (Rectangle)this.m_DerivedRectangles[i];
				if (rectangle.IntersectsWith(region))
				{
					// Rectangle is a struct, so clamping this copy leaves the stored piece
					// untouched.
					Rectangle clamped = rectangle;
					NRange.Clamp(ref clamped, maxRight, maxBottom);
					// A piece that clamps to zero width or height has no cells left and is
					// dropped.
					if (!(clamped.Width == 0) && !(clamped.Height == 0))
					{
						arrayList.Add(clamped);
					}
				}
			}
			if (arrayList.Count == 0)
			{
				return null;
			}
			NRangeStyleEntry result = new NRangeStyleEntry();
			result.m_OriginalRectangle = this.m_OriginalRectangle;
			// The original rectangle is clamped to the same limits so that edge comparisons match
			// the clamped pieces.
			NRange.Clamp(ref result.m_OriginalRectangle, maxRight, maxBottom);
			result.m_DerivedRectangles = arrayList;
			// The new entry shares the same Style object instead of a copy.
			result.Style = this.Style;
			result.MasterCell = this.MasterCell;
			return result;
		}
	}
}

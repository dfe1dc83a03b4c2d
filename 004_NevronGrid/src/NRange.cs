#region using System;
using System;
using System.Collections;
using System.Drawing;
using System.ComponentModel;

using Nevron.Utility;
#endregion

namespace Nevron.Grid
{
    /// <summary>
    /// Says where rectangle B overlaps rectangle A along the vertical axis.
    /// </summary>
    internal enum VerticalOverlap
    {
        Top,
        Middle,
        Bottom,
        Match
    }

    /// <summary>
    /// Says where rectangle B overlaps rectangle A along the horizontal axis.
    /// </summary>
    internal enum HorizontalOverlap
    {
        Left,
        Middle,
        Right,
        Match
    }

	/// <summary>
	/// This class is wrapper of the Rectangle struct. The difference is that used for this class
	/// is that here the UR corner is inclusive, while for the Rectangle struct - it is exclusive.
	/// </summary>
	[Serializable][ EditorBrowsable(EditorBrowsableState.Never)]
	public class NRange : ICloneable
	{
        #region Data
		/// <summary>
		/// X is the column and Y is the row, so callers that pass rows and columns must swap them
		/// when they build Rectangle calls.
		/// </summary>
		internal Rectangle m_Rect;
		#endregion

        #region Constructors
        /// <summary>
        /// Creates a new NRange object from the specified rectangle
        /// </summary>
        /// <param name="rect">Rectangle</param>
        public NRange(Rectangle rect)
		{
			m_Rect = rect;
		}
        /// <summary>
        /// An open-ended side (infiniteWidth, infiniteHeight) gets the size 32767 in place of the
        /// given one.
        /// </summary>
        public NRange(int row, int col, int width, int height, bool infiniteWidth, bool infiniteHeight)
		{
			m_Rect = new Rectangle(col, row, infiniteWidth ? 32767 : width, infiniteHeight ? 32767 : height);
		}
        #endregion

        #region Properties
        /// <summary>
        /// Gets the row of this range
        /// </summary>
        public int Row
		{
			get
			{
				return m_Rect.Top;
			}
		}
        /// <summary>
        /// Gets the column of this range
        /// </summary>
        public int Col
		{
			get
			{
				return m_Rect.Left;
			}
		}
        /// <summary>
        /// Gets the width of this range
        /// </summary>
        public int Width
		{
			get
			{
				return m_Rect.Width;
			}
		}
        /// <summary>
        /// Gets the height of this range
        /// </summary>
        public int Height
		{
			get
			{
				return m_Rect.Height;
			}
		}
        /// <summary>
        /// Gets whether the width of this object is infinite which means that the range is open ended from right
        /// </summary>
        public bool InfiniteWidth
		{
			get
			{
				// 32767 is the marker for a range that has no right edge.
				return m_Rect.Width == 32767;
			}
		}
        /// <summary>
        /// Gets whether the height of this object is infinite which means that the range is open ended from bottom
        /// </summary>
        public bool InfiniteHeight
		{
			get
			{
				return m_Rect.Height == 32767;
			}
		}
        #endregion

        #region Methods
        /// <summary>
        /// Looks if this object contains the specified cell coordinates
        /// </summary>
        /// <param name="row">cell row</param>
        /// <param name="col">cell column</param>
        /// <returns></returns>
        public bool Contains(int row,int col)
		{
			// Rectangle.Contains takes x first, so the column goes first here.
			return m_Rect.Contains(col,row);
		}
        /// <summary>
        /// Looks if this object contains the specified range
        /// </summary>
        /// <param name="range"></param>
        /// <returns></returns>
        public bool Contains(NRange range)
		{
			return m_Rect.Contains(range.m_Rect);
		}
        /// <summary>
        /// Looks if this object contains the specified region
        /// </summary>
        /// <param name="region"></param>
        /// <returns></returns>
        public bool Contains(Rectangle region)
		{
			return m_Rect.Contains(region);
		}
		
		public bool IntersectsWith(Rectangle region)
		{
			return m_Rect.IntersectsWith(region);
		}

        /// <summary>
        /// Intersects this object with the specified rectangle
        /// </summary>
        /// <param name="region"></param>
        /// <returns></returns>
        public Rectangle Intersect(Rectangle region)
		{
			// Rectangle is a struct, so this works on a copy and m_Rect is left unchanged. If
			// there is no overlap the result is Rectangle.Empty.
			Rectangle ret = m_Rect;

			ret.Intersect(region);

			return ret;
		}

        /// <summary>
        /// Looks if this object intersects with the specified range
        /// </summary>
        /// <param name="range"></param>
        /// <returns></returns>
        public bool IntersectsWith(NRange range)
		{
			return m_Rect.IntersectsWith(range.m_Rect);
		}
        /// <summary>
        /// Gets the master cell of this range
        /// </summary>
        /// <returns></returns>
        public Point GetMasterCell()
		{
			// X is the column and Y is the row, so callers read masterCell.Y as the row.
			return new Point(m_Rect.Left,m_Rect.Top);
		}
        /// <summary>
        /// Gets if the specified cell is the master cell
        /// </summary>
        /// <param name="row"></param>
        /// <param name="col"></param>
        /// <returns></returns>
        public bool IsMasterCell(int row,int col)
		{
			return m_Rect.Left == col && m_Rect.Top == row;
		}
        #endregion

        #region ICloneable Members
        /// <summary>
        /// Gets a new object which is a clone of this object
        /// </summary>
        /// <returns></returns>
        public object Clone()
		{
			NRange clone = (NRange)NCloneHelper.DeepClone(this);
			return clone;
		}

		#endregion

		#region Additional

        /// <summary>
        /// Cuts the right and bottom edges back to maxRight and maxBottom; a rectangle wholly past
        /// them gets zero width or height.
        /// </summary>
        internal static void Clamp(ref Rectangle rect, int maxRight, int maxBottom)
        {
            if (rect.Right > maxRight)
                rect.Width = Math.Max(0, maxRight - rect.Left);
            if (rect.Bottom > maxBottom)
                rect.Height = Math.Max(0, maxBottom - rect.Top);
        }

        /// <summary>
        /// The parts of rect outside cut: full-width bands above and below it, then the pieces left
        /// and right of it in the rows between. At most 4 rectangles; rect itself when they do not
        /// meet.
        /// </summary>
        internal static ICollection Substract(Rectangle rect, Rectangle cut)
        {
            ArrayList pieces = new ArrayList();
            if (!rect.IntersectsWith(cut))
            {
                pieces.Add(rect);
                return pieces;
            }
            VerticalOverlap vertical = GetVerticalOverlap(ref rect, ref cut);
            HorizontalOverlap horizontal = GetHorizontalOverlap(ref rect, ref cut);
            int top = Math.Max(rect.Top, cut.Top);
            int bottom = Math.Min(rect.Bottom, cut.Bottom);
            if (vertical == VerticalOverlap.Middle || vertical == VerticalOverlap.Bottom)
                pieces.Add(new Rectangle(rect.Left, rect.Top, rect.Width, top - rect.Top));
            if (vertical == VerticalOverlap.Middle || vertical == VerticalOverlap.Top)
                pieces.Add(new Rectangle(rect.Left, bottom, rect.Width, rect.Bottom - bottom));
            if (horizontal == HorizontalOverlap.Middle || horizontal == HorizontalOverlap.Right)
                pieces.Add(new Rectangle(rect.Left, top, cut.Left - rect.Left, bottom - top));
            if (horizontal == HorizontalOverlap.Middle || horizontal == HorizontalOverlap.Left)
                pieces.Add(new Rectangle(cut.Right, top, rect.Right - cut.Right, bottom - top));
            return pieces;
        }

        /// <summary>
        /// Example with A spanning columns 2 to 6: B from 0 to 8 gives Match, 0 to 4 gives Left, 3
        /// to 5 gives Middle and 4 to 8 gives Right. The order of the checks matters, because Match
        /// must win over Left and Right.
        /// </summary>
        internal static HorizontalOverlap GetHorizontalOverlap(ref Rectangle rectA, ref Rectangle rectB)
        {
            if(rectB.Left <= rectA.Left && rectB.Right >= rectA.Right)
                return HorizontalOverlap.Match;
            if (rectB.Left <= rectA.Left && rectB.Right > rectA.Left)
                return HorizontalOverlap.Left;
            if (rectB.Left > rectA.Left && rectB.Right < rectA.Right)
                return HorizontalOverlap.Middle;
            if (rectB.Right >= rectA.Right && rectB.Left < rectA.Right)
                return HorizontalOverlap.Right;
            return HorizontalOverlap.Match;
        }
        internal static VerticalOverlap GetVerticalOverlap(ref Rectangle rectA, ref Rectangle rectB)
        {
            // Covering A fully is tested first, so a B that reaches past both edges of A is Match
            // rather than Top or Bottom.
            if (rectB.Top <= rectA.Top && rectB.Bottom >= rectA.Bottom)
                return VerticalOverlap.Match;
            if (rectB.Top <= rectA.Top && rectB.Bottom < rectA.Bottom)
                return VerticalOverlap.Top;
            if (rectB.Top > rectA.Top && rectB.Bottom < rectA.Bottom)
                return VerticalOverlap.Middle;
            if (rectB.Top < rectA.Bottom && rectB.Bottom >= rectA.Bottom)
                return VerticalOverlap.Bottom;
            return VerticalOverlap.Match;
        } 
		#endregion
	}
}

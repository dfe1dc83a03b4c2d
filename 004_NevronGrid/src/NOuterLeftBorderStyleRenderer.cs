/*
 * Draws the outer left border of styled ranges. For each processed entry whose stroke width
 * converts to non-zero, a vertical line is drawn along each derived rectangle that starts at the
 * entry's original left column. The line runs from the top row's origin down to the origin of the
 * row after the rectangle's last row.
 */
namespace Nevron.Grid
{
	using System.Drawing;
	using System.Collections;
	using System.ComponentModel;

	using Nevron.GraphicsCore;
	using Nevron.Graphics2D;

	#region NOuterLeftBorderStyleRenderer

	[ EditorBrowsable(EditorBrowsableState.Never)]
	internal class NOuterLeftBorderStyleRenderer : NStyleRenderer
	{
		#region Constructors

		public NOuterLeftBorderStyleRenderer(NGrid grid) : base(grid)
		{
			m_GridStyleAttribute = GridStyleAttribute.OuterLeftBorderStyle;

			NRange all = new NRange(0,0,0,0,true,true);

			// Add a renege to style for the whole grid
			m_RangeToStyle.Add(new NRangeStyleEntry(all,new NStrokeStyle(1,Color.Black),false));
		}
		#endregion

		#region Implementation

		public override void Draw(NGraphicsDevice device)
		{
			// Draw all left vertical grid lines
			NRangeStyleEntry range;
			ArrayList arrRects;
			NStrokeStyle style;
			Rectangle rect;
			float top,bottom,left,width;
			int nLeft;

			// Deactivate the NFillStyle
			device.ActivateFillStyle(null);
			for(int i = 0; i < m_ProcessedRangeToStyle.Count; i++)
			{
				range = (NRangeStyleEntry)m_ProcessedRangeToStyle[i];
				style = (NStrokeStyle)range.Style;

				width = device.m_LengthConverter.ConvertNLengthToLength(ref style.m_Width);
				if(width == 0)
					continue;

				arrRects = range.m_DerivedRectangles;
				nLeft = range.m_OriginalRectangle.Left;

				device.ActivateStrokeStyle(style);
				for(int j = 0; j < arrRects.Count; j++)
				{
					rect = (Rectangle)arrRects[j];

					// Example: for an original range starting at column 3, a piece left at column
					// 5 after a cut is skipped, while pieces starting at column 3 get a line.
					if(nLeft == rect.Left)
					{
						left = m_Grid.GetXOriginForColumn(rect.Left);
						top =  m_Grid.GetYOriginForRow(rect.Top);
						bottom = m_Grid.GetYOriginForRow(rect.Bottom);

						device.Line.Render(left,top,left,bottom);
					}
				}
			}
		}

		/// <summary>
		/// Merged areas are cut out and re-added with the master cell's stroke.
		/// </summary>
		protected override bool ContainedMergeCellsAffectRange()
		{
			return true;
		}

		protected override bool MasterCellIgnoresStyle()
		{
			return false;
		}
		#endregion
	}
	#endregion
}

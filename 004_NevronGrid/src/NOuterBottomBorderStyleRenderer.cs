/*
 * Draws the outer bottom border of styled ranges. For each processed entry with a non-zero stroke
 * width, a line is drawn along the bottom of each derived rectangle whose bottom matches the
 * entry's original range. Edges left by cutting pieces out of a range therefore get no line.
 */
namespace Nevron.Grid
{
	using System.Drawing;
	using System.Collections;
	using System.ComponentModel;

	using Nevron.GraphicsCore;
	using Nevron.Graphics2D;

	#region NOuterBottomBorderStyleRenderer

	[ EditorBrowsable(EditorBrowsableState.Never)]
	internal class NOuterBottomBorderStyleRenderer : NStyleRenderer
	{
		#region Constructors

		public NOuterBottomBorderStyleRenderer(NGrid grid) : base(grid)
		{
			m_GridStyleAttribute = GridStyleAttribute.OuterBottomBorderStyle;

			NRange all = new NRange(0,0,0,0,true,true);

			// Add a renege to style for the whole grid
			m_RangeToStyle.Add(new NRangeStyleEntry(all,new NStrokeStyle(1,Color.Black),false));
		}
		#endregion

		#region Implementation

		public override void Draw(NGraphicsDevice device)
		{
			// Draw all bottom grid lines
			NRangeStyleEntry range;
			ArrayList arrRects;
			NStrokeStyle style;
			Rectangle rect;
			float left,right,y,width;
			int bottom;

			NLengthConverter lc = device.m_LengthConverter;

			// Deactivate the NFillStyle
			device.ActivateFillStyle(null);
			for(int i = 0; i < m_ProcessedRangeToStyle.Count; i++)
			{
				range = (NRangeStyleEntry)m_ProcessedRangeToStyle[i];
				style = (NStrokeStyle)range.Style;

				width = lc.ConvertNLengthToLength(ref style.m_Width);
				// A zero width skips the entry before its stroke is activated.
				if(width == 0)
					continue;

				arrRects = range.m_DerivedRectangles;
				bottom = range.m_OriginalRectangle.Bottom;

				device.ActivateStrokeStyle(style);
				for(int j = 0; j < arrRects.Count; j++)
				{
					rect = (Rectangle)arrRects[j];

					// Example: an original range over rows 0 to 4 has Bottom 5. A piece ending at
					// row 1 has Bottom 2 and is skipped, while a piece with Bottom 5 gets a line
					// at the origin of row 5, just under row 4.
					if(bottom == rect.Bottom)
					{
						left = m_Grid.GetXOriginForColumn(rect.Left);
						right = m_Grid.GetXOriginForColumn(rect.Right);
						y = m_Grid.GetYOriginForRow(rect.Bottom);

						device.Line.Render(left,y,right,y);
					}
				}
			}

		}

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

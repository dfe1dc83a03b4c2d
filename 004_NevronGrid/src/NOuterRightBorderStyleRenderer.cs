/*
 * Draws the right outer border of styled grid ranges as vertical lines. The constructor registers
 * a default entry with a one-unit black stroke. Draw walks the processed range entries and skips
 * strokes whose converted width is zero. For each remaining entry it takes the original
 * rectangle's right edge, capped at the grid's column count. It then draws a line down only those
 * derived rectangles that end at that edge.
 */
using Nevron.GraphicsCore;
using System.Collections;
using System.ComponentModel;
using System.Drawing;

namespace Nevron.Grid
{
	[EditorBrowsable(EditorBrowsableState.Never)]
	internal class NOuterRightBorderStyleRenderer : NStyleRenderer
	{
		public NOuterRightBorderStyleRenderer(NGrid grid)
			: base(grid)
		{
			base.m_GridStyleAttribute = GridStyleAttribute.OuterRightBorderStyle;
			NRange key = new NRange(0, 0, 0, 0, true, true);
			base.m_RangeToStyle.Add(new NRangeStyleEntry(key, new NStrokeStyle(1, Color.Black), false));
		}

		public override void Draw(Nevron.Graphics2D.NGraphicsDevice device)
		{
			NLengthConverter lengthConverter = ((NDevice)device).m_LengthConverter;
			device.ActivateFillStyle(null);
			// The grid's column count is read once, as a float, and is shared by every entry as
			// the cap for right edges.
			float right = base.m_Grid.m_nCols;
			for (int i = 0; i < base.m_ProcessedRangeToStyle.Count; i++)
			{
				NRangeStyleEntry entry = (NRangeStyleEntry)base.m_ProcessedRangeToStyle[i];
				NStrokeStyle nStrokeStyle = (NStrokeStyle)entry.Style;
				float width = lengthConverter.ConvertNLengthToLength(ref nStrokeStyle.m_Width);
				// A stroke that converts to zero length draws nothing, so its style is never
				// activated.
				if (!(width == 0.0))
				{
					ArrayList derivedRectangles = entry.m_DerivedRectangles;
					float right2 = entry.m_OriginalRectangle.Right;
					// The right edge is capped at the grid's column count, so a range
					// reaching past it still gets its edge at that limit.
					if (right < right2)
					{
						right2 = right;
					}
					device.ActivateStrokeStyle(nStrokeStyle);
					for (int j = 0; j < derivedRectangles.Count; j++)
					{
						Rectangle rectangle = (Rectangle)derivedRectangles[j];
						// Only pieces that reach the capped edge are drawn. For example, with an
						// original right of 5, a piece ending at 3 is skipped and a piece ending
						// at 5 gets a line.
						if (right2 == rectangle.Right)
						{
							float xOriginForColumn = base.m_Grid.GetXOriginForColumn(rectangle.Right);
							float yOriginForRow = base.m_Grid.GetYOriginForRow(rectangle.Top);
							float yOriginForRow2 = base.m_Grid.GetYOriginForRow(rectangle.Bottom);
							device.Line.Render(xOriginForColumn, yOriginForRow, xOriginForColumn, yOriginForRow2);
						}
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
	}
}

/*
 * Draws the top outer border of styled grid ranges as horizontal lines. The constructor registers
 * a default entry with a one-unit black stroke. Draw walks the processed entries and skips strokes
 * whose converted width is zero. For each remaining entry it draws a line across each derived
 * rectangle whose top matches the original rectangle's top. Unlike the right border, the top edge
 * is used as it is, with no cap.
 */
using Nevron.GraphicsCore;
using System.Collections;
using System.ComponentModel;
using System.Drawing;

namespace Nevron.Grid
{
	[EditorBrowsable(EditorBrowsableState.Never)]
	internal class NOuterTopBorderStyleRenderer : NStyleRenderer
	{
		public NOuterTopBorderStyleRenderer(NGrid grid)
			: base(grid)
		{
			base.m_GridStyleAttribute = GridStyleAttribute.OuterTopBorderStyle;
			NRange key = new NRange(0, 0, 0, 0, true, true);
			base.m_RangeToStyle.Add(new NRangeStyleEntry(key, new NStrokeStyle(1, Color.Black), false));
		}

		public override void Draw(Nevron.Graphics2D.NGraphicsDevice device)
		{
			NLengthConverter lengthConverter = ((NDevice)device).m_LengthConverter;
			device.ActivateFillStyle(null);
			for (int i = 0; i < base.m_ProcessedRangeToStyle.Count; i++)
			{
				NRangeStyleEntry entry = (NRangeStyleEntry)base.m_ProcessedRangeToStyle[i];
				NStrokeStyle nStrokeStyle = (NStrokeStyle)entry.Style;
				float width = lengthConverter.ConvertNLengthToLength(ref nStrokeStyle.m_Width);
				if (!(width == 0.0))
				{
					ArrayList derivedRectangles = entry.m_DerivedRectangles;
					int top = entry.m_OriginalRectangle.Top;
					device.ActivateStrokeStyle(nStrokeStyle);
					for (int j = 0; j < derivedRectangles.Count; j++)
					{
						Rectangle rectangle = (Rectangle)derivedRectangles[j];
						// Pieces that start below the original top lie inside the range rather
						// than on its top edge, so they get no line.
						if (top == rectangle.Top)
						{
							float xOriginForColumn = base.m_Grid.GetXOriginForColumn(rectangle.Left);
							float xOriginForColumn2 = base.m_Grid.GetXOriginForColumn(rectangle.Right);
							float yOriginForRow = base.m_Grid.GetYOriginForRow(rectangle.Top);
							// The line runs from the left column's x origin to the right column's
							// x origin, at the top row's y origin.
							device.Line.Render(xOriginForColumn, yOriginForRow, xOriginForColumn2, yOriginForRow);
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

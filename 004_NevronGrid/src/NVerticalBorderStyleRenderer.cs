/*
 * Draws vertical grid lines for styled ranges. The constructor registers a default entry with a
 * one-unit gray stroke. Draw skips any entry whose raw stroke width value is zero, without
 * converting it to a length. For each derived rectangle it draws one vertical line at every column
 * boundary from its left edge to its right edge, running from the top row's y origin to the bottom
 * row's y origin. Unlike the outer border renderers, it answers true to MasterCellIgnoresStyle.
 */
using Nevron.GraphicsCore;
using System.Collections;
using System.ComponentModel;
using System.Drawing;

namespace Nevron.Grid
{
	[EditorBrowsable(EditorBrowsableState.Never)]
	internal class NVerticalBorderStyleRenderer : NStyleRenderer
	{
		public NVerticalBorderStyleRenderer(NGrid grid)
			: base(grid)
		{
			base.m_GridStyleAttribute = GridStyleAttribute.VerticalBorderStyle;
			NRange key = new NRange(0, 0, 0, 0, true, true);
			base.m_RangeToStyle.Add(new NRangeStyleEntry(key, new NStrokeStyle(1, Color.Gray), false));
		}

		public override void Draw(Nevron.Graphics2D.NGraphicsDevice device)
		{
			device.ActivateFillStyle(null);
			for (int i = 0; i < base.m_ProcessedRangeToStyle.Count; i++)
			{
				NRangeStyleEntry entry = (NRangeStyleEntry)base.m_ProcessedRangeToStyle[i];
				NStrokeStyle nStrokeStyle = (NStrokeStyle)entry.Style;
				if (nStrokeStyle.m_Width.Value != 0.0)
				{
					ArrayList derivedRectangles = entry.m_DerivedRectangles;
					device.ActivateStrokeStyle(nStrokeStyle);
					for (int j = 0; j < derivedRectangles.Count; j++)
					{
						Rectangle rectangle = (Rectangle)derivedRectangles[j];
						float yOriginForRow = base.m_Grid.GetYOriginForRow(rectangle.Top);
						float yOriginForRow2 = base.m_Grid.GetYOriginForRow(rectangle.Bottom);
						// Because the bound is inclusive, a rectangle gets Width + 1 lines. For
						// example, Left 2 with Width 3 draws lines at columns 2, 3, 4 and 5.
						for (int k = 0; k <= rectangle.Width; k++)
						{
							float xOriginForColumn = base.m_Grid.GetXOriginForColumn(rectangle.Left + k);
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
			return true;
		}
	}
}

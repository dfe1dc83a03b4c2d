#region Using directives

using System.Drawing;
using System.Collections;
using System.ComponentModel;

using Nevron.GraphicsCore;
using Nevron.Graphics2D;
#endregion

namespace Nevron.Grid
{
	#region NHorizontalBorderStyleRenderer

	[ EditorBrowsable(EditorBrowsableState.Never)]
	internal class NHorizontalBorderStyleRenderer : NStyleRenderer
	{
		#region Constructors

		public NHorizontalBorderStyleRenderer(NGrid grid) : base(grid)
		{
			m_GridStyleAttribute = GridStyleAttribute.HorizontalBorderStyle;

			NRange all = new NRange(0,0,0,0,true,true);

			// Add a renege to style for the whole grid
			m_RangeToStyle.Add(new NRangeStyleEntry(all,new NStrokeStyle(1,Color.Gray),false));
		}
		#endregion

		#region Implementation

		public override void Draw(NGraphicsDevice device)
		{
			// Deactivate the NFillStyle
			device.ActivateFillStyle(null);

			// Draw all horizontal grid lines
			// Add 1 to the width because the Rectangle struct is bottom-right exlucuded
			// but we made it inclusive to eliminate the +1, -1 everywhere in the code

			NRangeStyleEntry range;
			ArrayList arrRects;
			NStrokeStyle style;
			Rectangle rect;
			float left,right,y;
			int height;

			for(int i = 0; i < m_ProcessedRangeToStyle.Count; i++)
			{
				range = (NRangeStyleEntry)m_ProcessedRangeToStyle[i];
				style = (NStrokeStyle)range.Style;

				// Zero-width styles are skipped before the stroke is activated.
				if(style.m_Width.Value == 0)
					continue;

				arrRects = range.m_DerivedRectangles;
				device.ActivateStrokeStyle(style);
				for(int j = 0; j < arrRects.Count; j++)
				{
					rect = (Rectangle)arrRects[j];

					left = m_Grid.GetXOriginForColumn(rect.Left);
					right = m_Grid.GetXOriginForColumn(rect.Right);
					height = rect.Height;
					// The loop runs height + 1 times, so both the top and the bottom edge are
					// drawn. A piece three rows tall draws four lines, for rows Top through Top +
					// 3.
					for(int k = 0; k <= height; k++)
					{
						y = m_Grid.GetYOriginForRow(rect.Top + k);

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
			// No master style is added back for a merged cell, so no horizontal lines are drawn
			// inside it.
			return true;
		}
		#endregion
	}
	#endregion
}

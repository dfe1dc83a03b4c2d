/*
 * Fills cell backgrounds. Draw walks the entries that the base Rebuild left for the current region
 * and fills each derived rectangle with its entry's fill. It turns on the brush's
 * calibration-rectangle flag for the pass and restores the flag afterwards.
 */
#region Using directives

using System.Drawing;
using System.ComponentModel;

using Nevron.GraphicsCore;
using Nevron.Graphics2D;
using System.Collections;

#endregion

namespace Nevron.Grid
{
	#region NBackgroundStyleRenderer

	[ EditorBrowsable(EditorBrowsableState.Never)]
	internal class NBackgroundStyleRenderer : NStyleRenderer
	{
		#region Constructors

		public NBackgroundStyleRenderer(NGrid grid) : base(grid)
		{
			m_GridStyleAttribute = GridStyleAttribute.BackgroundFillStyle;

			// Both sides are open-ended, so this default is a 32767-square white fill over every
			// cell.
			NRange all = new NRange(0,0,0,0,true,true);

			// Add a renege to style for the whole grid
			m_RangeToStyle.Add(new NRangeStyleEntry(all,new NColorFillStyle(Color.White),false));
		}
		#endregion

		#region Implementation

		public override void Draw(NGraphicsDevice device)
		{
			NRangeStyleEntry range;
			NFillStyle style;
			ArrayList arrRects;

			bool bUseCalibrationRect = device.m_ActiveBrush.m_bUseCalibrationRectangle;
			device.m_ActiveBrush.m_bUseCalibrationRectangle = true;

			// Deactivate the NStrokeStyle
			device.ActivateStrokeStyle(null);

			for(int i = 0; i < m_ProcessedRangeToStyle.Count; i++)
			{
				range = (NRangeStyleEntry)m_ProcessedRangeToStyle[i];

				arrRects = range.m_DerivedRectangles;
				style = (NFillStyle)range.Style;

				// Every piece of a split range uses the original range as its reference, so the
				// fill stays continuous across the pieces.
				device.m_ActiveBrush.m_rcCalibrationRectangle = m_Grid.GetRectFromRegion(range.m_OriginalRectangle);
				device.ActivateFillStyle(style);
				for(int j = 0; j < arrRects.Count; j++)
				{
					device.Rectangle.m_Rect = m_Grid.GetRectFromRegion((Rectangle)arrRects[j]);

					device.Rectangle.Render();
				}
			}	

			device.m_ActiveBrush.m_bUseCalibrationRectangle = bUseCalibrationRect;
		}
		/// <summary>
		/// A null or opaque fill makes AddRangeStyle remove or cut away the ranges beneath it; a
		/// transparent fill keeps them, so they still show.
		/// </summary>
		protected override bool StyleOverridesUnderlyingStyles(object style)
		{
			if(style == null)
				return true;			
			else if(style is NFillStyle)
			{
				NFillStyle fs = (NFillStyle)style;

				return !fs.IsTransparent();
			}
			return false;
		}
		#endregion
	}
	#endregion
}

/*
 * A color swatch that paints its checked color while selected or track-selected, and its unchecked
 * color otherwise.
 */
using System.Drawing;
using System.Windows.Forms;

using Nevron.GraphicsCore;

namespace Nevron.Editors
{
	/// <summary>
	/// Panel that displays 2 colors
	/// </summary>
	internal class NTwoColorPanel : NColorPanel
	{
		#region Constructors
		public NTwoColorPanel(ImageSelector imageSelector, 
			Color colorChecked,
			Color colorUnchecked,
			int nDistanceFromBorder)
			: base(imageSelector, colorChecked, nDistanceFromBorder)
		{
			this.m_ColorChecked = colorChecked;
			this.m_ColorUnchecked = colorUnchecked;
		}
		#endregion

		#region Overrides
		public override void OnPanelPaintContents(Graphics graphics)
		{
			// m_Color is reset on every paint before the base draws it, so the shown color follows
			// PanelState at paint time; the base starts with the checked color.
			if(PanelState == PanelState.psTrackSelected ||
			    PanelState == PanelState.psSelected)
			{
				m_Color = m_ColorChecked;
			}
			else
			{
				m_Color = m_ColorUnchecked;
			}
			base.OnPanelPaintContents (graphics);
		}
		#endregion

		#region Data
		private Color m_ColorChecked;
		private Color m_ColorUnchecked;
		#endregion
	}
}

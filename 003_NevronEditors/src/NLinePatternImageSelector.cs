using System.Drawing;

namespace Nevron.Editors
{
	/// <summary>
	/// Sixteen cells, one per bit of a line pattern (the lowest bit first); a selected cell is a drawn step.
	/// </summary>
	internal class NLinePatternImageSelector : ImageSelector
	{
		#region Constructors
		public NLinePatternImageSelector() : base(new Size(11, 11), new Size(1, 1), LayoutStrategy.lsHorizontalOverflow)
		{
			for (int i = 0; i < 16; i++)
			{
				m_arrPanels.Add(new NTwoColorPanel(this, Color.Black, Color.White, 1));
			}
			RearrangePanels();
		}
		#endregion

		#region Properties
		public ushort LinePattern
		{
			get
			{
				int nPattern = 0;
				for (int i = 0; i < m_arrPanels.Count; i++)
				{
					PanelState state = ((NPanel)m_arrPanels[i]).PanelState;
					if (state == PanelState.psSelected || state == PanelState.psTrackSelected)
					{
						nPattern |= 1 << i;
					}
				}
				return (ushort)nPattern;
			}
			set
			{
				for (int i = 0; i < m_arrPanels.Count; i++)
				{
					((NPanel)m_arrPanels[i]).PanelState = ((value >> i) & 1) == 1 ? PanelState.psSelected : PanelState.psNormal;
				}
				SmartInvalidate();
			}
		}
		#endregion
	}
}

/*
 * A selector listing one PatternPanel per hatch style, all drawn with the same two colors. Init
 * rebuilds the panel list from scratch and runs again whenever either color changes, keeping the
 * selection when its index still exists.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using System.Drawing.Drawing2D;

namespace Nevron.Editors
{
	//A class that provides predefined hatch styles
	internal class NPatternImageSelector: ImageSelector
	{
		#region Constructors
		public NPatternImageSelector(Size panelSize, 
			Size panelDistance,
			LayoutStrategy layoutStrategy,
			Color startColor,
			Color endColor)
			: base(panelSize, panelDistance, layoutStrategy)
		{
			m_BeginColor = startColor;
			m_EndColor = endColor;
			Init();
		}

		/// <summary>
		/// By default, panels are 40x40 and 2 pixels apart, and the pattern is white on black.
		/// </summary>
		public NPatternImageSelector(): base(new Size(40, 40), new Size(2, 2), LayoutStrategy.lsHorizontalOverflow)
		{
			m_BeginColor = Color.White;
			m_EndColor = Color.Black;
			Init();
		}

		#endregion

		#region Properties
		public Color BeginColor
		{
			get
			{
				return m_BeginColor;
			}
			set
			{
				m_BeginColor = value;
				// Every panel is recreated with the new color before the repaint.
				Init();
				SmartInvalidate();
			}
		}
		public Color EndColor
		{
			get
			{
				return m_EndColor;
			}
			set
			{
				m_EndColor = value;
				Init();
				SmartInvalidate();
			}
		}
		#endregion

		#region Internal Methods
		
		protected void Init()
		{
			PatternPanel pnl;

			//dispose the old panels
			for (int i = 0; i < m_arrPanels.Count; i++)
			{
				pnl = (PatternPanel)m_arrPanels[i];
				pnl.Dispose();
			}
	
			//save the old selected panel index
			int nOldIndex = SelectedPanelIndex;
		
			//clear the panels
			m_arrPanels.Clear();
			
			// create new ones
			Array arrPatterns = Enum.GetValues(typeof(HatchStyle));

			//check the max value for the pattern type
			int nMax = 0;
			// Panels are made for each integer from 0 up to the largest defined value rather than
			// for each enum name. Names sharing a value therefore yield one panel, and panel index
			// i shows hatch style i.
			for (int i = 0; i < arrPatterns.Length; i++)
			{
				if (nMax < (int)arrPatterns.GetValue(i))
				{
					nMax = (int)arrPatterns.GetValue(i);
				}
			}

			//create panels
			for (int i = 0; i <= nMax; i++)
			{
				pnl = new PatternPanel(this, 2, (HatchStyle)i, m_BeginColor, m_EndColor);
				m_arrPanels.Add(pnl);
			}

			//restore selected index
			if (nOldIndex >= 0 && nOldIndex < m_arrPanels.Count)
			{
				// A selection past the new count is not restored.
				SelectedPanelIndex = nOldIndex;
			}

			//rearrange the panels
			RearrangePanels();
		}
		#endregion
		
		#region Data

		protected Color m_BeginColor;
		protected Color m_EndColor;

		#endregion

	}
}

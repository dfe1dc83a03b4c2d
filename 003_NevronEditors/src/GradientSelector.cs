/*
 * Offers a set of gradient tiles that share one style and colour pair and differ only in variant,
 * so picking a tile picks a variant. Every change to the style or either colour rebuilds all tiles
 * through Init, which keeps the current selection where it can and then re-lays them out.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using Nevron.GraphicsCore;

namespace Nevron.Editors
{
	internal class GradientSelector : ImageSelector
	{
		/// <summary>
		/// Protected data members
		/// </summary>
		protected GradientStyle m_nGradientStyle;
		protected Color m_beginColor;
		protected Color m_endColor;

		/// <summary>
		/// Public constructors
		/// </summary>
		
		// parametered contructor
		public GradientSelector(Size panelSize, Size panelDistance, LayoutStrategy layoutStrategy, GradientStyle nGradientStyle, Color startColor, Color endColor) 
			: base(panelSize, panelDistance, layoutStrategy)
		{
			m_nGradientStyle = nGradientStyle;
			m_beginColor = startColor;
			m_endColor = endColor;
			this.Init();
		}

		// default contructor
		public GradientSelector() : base(new Size(40,40), new Size(2,2), LayoutStrategy.lsHorizontalOverflow)
		{
			m_nGradientStyle = GradientStyle.Horizontal;
			m_beginColor = Color.White;
			m_endColor = Color.Black;
			this.Init();
		}

		/// <summary>
		/// Public Properties
		/// </summary>
		public GradientStyle GradientStyle
		{
			get
			{
				return m_nGradientStyle;
			}
			set
			{
				m_nGradientStyle = value;
				this.Init();
			}
		}
		public Color BeginColor
		{
			get {return m_beginColor;}
			set
			{
				m_beginColor = value;
				this.Init();
			}
		}
		public Color EndColor
		{
			get {return m_endColor;}
			set
			{
				m_endColor = value;
				this.Init();
			}
		}
		
		protected void Init()
		{
			GradientPanel panel;
			// There are four variants normally, and FromCenter gets only the first two, variants 0
			// and 1.
			int nMaxPanels = 4;
			for(int i=0; i<m_arrPanels.Count; i++)
			{
				panel = (GradientPanel)m_arrPanels[i];
				panel.Dispose();
			}
			// The selection is read before the list is cleared. For example, variant 3 selected
			// and the style switched to FromCenter clamps to index 1. Restoring it through
			// SelectedPanelIndex raises no SelectedItemChanged.
			int selIndex = SelectedPanelIndex;
			m_arrPanels.Clear();
			if(m_nGradientStyle == GradientStyle.FromCenter)
			   nMaxPanels = 2;
			for(int i=0;i<nMaxPanels; i++)
			{
				panel = new GradientPanel(this, 4, m_nGradientStyle,
					(GradientVariant)i, m_beginColor, m_endColor);
				m_arrPanels.Add(panel);
			}
			if(selIndex != -1)
			{
				if(selIndex >= nMaxPanels)
					selIndex = nMaxPanels-1;
				if(selIndex >=0 && selIndex < m_arrPanels.Count)
					this.SelectedPanelIndex = selIndex;
					
			}
			this.RearrangePanels();
		}
	}
}

using System;
using System.Drawing;
using System.Windows.Forms;
using System.Drawing.Drawing2D;

using Nevron.GraphicsCore;

namespace Nevron.Editors
{
	/// <summary>
	/// Contains a style selector and has zooming capabilities
	/// </summary>
	internal class NScrollableImageSelector : Panel
	{
		#region Constructors

		public NScrollableImageSelector()
		{
		}

        #endregion

        #region Properties
   
		/// <summary>
		/// Moves the event subscription from the old selector to the new one so a replaced selector
		/// no longer resizes this panel.
		/// </summary>
		public ImageSelector ImageSelector
		{
			get
			{
				return m_ImageSelector;
			}
			set
			{
				
				if (m_ImageSelector != null)
				{	
					m_ImageSelector.LayoutChanged -= new EventHandler(OnImageSelectorLayoutChanged);
				}

				m_ImageSelector = value;

				if (m_ImageSelector != null)
				{	
					//put the new image selector at the loation of the old one
					m_ImageSelector.LayoutChanged += new EventHandler(OnImageSelectorLayoutChanged);
					m_ImageSelector.Parent = this;
					m_ImageSelector.Location = new Point(0, 0);
					// 20 pixels are kept free on the right, matching the zoom limit in CanZoomIn.
					m_ImageSelector.Width = this.Width - 20;
					m_ImageSelector.Height = this.Height;
					m_ImageSelector.Invalidate();
				}
			}
		}

		#endregion

		#region Methods

		/// <summary>
		/// Zooming in stops before a panel would reach the client width less the 20-pixel margin.
		/// </summary>
		public bool CanZoomIn()
		{
			return m_ImageSelector.PanelSize.Width < this.ClientRectangle.Width - 20;
		}

		public bool CanZoomOut()
		{
			// 40 is the smallest width zooming out allows; a 20-pixel step from 60 still reaches
			// it.
			return m_ImageSelector.PanelSize.Width > 40;
		}

		public void ZoomOut()
		{
			// store the size of the panel
			Size szPanel = m_ImageSelector.PanelSize;

			// check zoom
			if (CanZoomOut())
			{
				// Panels shrink by 20 pixels in each dimension and are re-laid out before
				// repainting.
				m_ImageSelector.PanelSize = new Size(szPanel.Width - 20, szPanel.Height - 20);
				m_ImageSelector.RearrangePanels();
				m_ImageSelector.Invalidate();
			}
		}

		public void ZoomIn()
		{
			// store the size of the panel
			Size szPanel = m_ImageSelector.PanelSize;

			//check zoom
			if (CanZoomIn())
			{
				m_ImageSelector.PanelSize = new Size(szPanel.Width + 20, szPanel.Height + 20);
				m_ImageSelector.RearrangePanels();
				m_ImageSelector.Invalidate();
			}
		}

		#endregion

		#region Overrides

		protected override void OnResize(EventArgs e)
		{
			if (m_ImageSelector != null)
			{
				//put the new image selector at the loation of the old one
				m_ImageSelector.Location = new Point(0, 0);
				m_ImageSelector.Width = this.Width - 20;
				m_ImageSelector.Height = this.Height;
				m_ImageSelector.RearrangePanels();
				m_ImageSelector.Invalidate();
			}
			base.OnResize (e);
		}

		#endregion

		#region Implementation

		/// <summary>
		/// The selector height follows its content so the outer panel can scroll over it.
		/// </summary>
		private void OnImageSelectorLayoutChanged(object sender, EventArgs e)
		{
			m_ImageSelector.Height = m_ImageSelector.GetSize().Height;
		}
		#endregion

		#region Data
		protected ImageSelector m_ImageSelector;
		#endregion
	}
}

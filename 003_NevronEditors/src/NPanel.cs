/*
 * Holds the state shared by the editor's panels: position, a normal, track or selected state, a
 * redraw flag and the border inset. PanelPaint fills the back color, paints a state-dependent
 * background and border, then calls the virtual OnPanelPaintContents, all relative to the panel's
 * own top-left corner. Changing PanelState or calling Invalidate sets the redraw flag, and
 * PanelPaint clears it.
 */
using System;
using System.Drawing;
using System.Drawing.Imaging;
using System.Drawing.Drawing2D;
using System.Windows.Forms;
using System.Resources;

namespace Nevron.Editors
{
	/// <summary>
	/// Panel class.
	/// </summary>
	internal partial class NPanel
	{
		///////////////////////////////////
		// Variables
		//
		protected int			m_nDistanceFromBorder	= 3;
		protected PanelState	m_nPanelState			= PanelState.psNormal;

		// specifies the image selector instance
		protected ImageSelector		m_imageSelector;

		// specifies the panel position
		protected Rectangle		m_Position;		

		// specifies whether the panel needs redraw
		protected bool			m_bNeedsRedraw = true;

		// specifies whether the alpha channel can be edited
		protected bool	        m_bEnableAlphaChannel = false;

		///////////////////////////////////
		// Methods
		//
		public PanelState TogglePanelState()
		{
			// Returns the state with the selected part flipped and tracking on, without storing
			// it. psNormal and psTrack give psTrackSelected, psSelected and psTrackSelected give
			// psTrack, and any other value comes back unchanged.
			if(m_nPanelState == PanelState.psNormal)
				return PanelState.psTrackSelected;
			else if(m_nPanelState == PanelState.psTrack)
				return PanelState.psTrackSelected;
			else if(m_nPanelState == PanelState.psSelected)
				return PanelState.psTrack;
			else if(m_nPanelState == PanelState.psTrackSelected)
				return PanelState.psTrack;
			
			return m_nPanelState;
		}

		public PanelState UpgradedTrackState()
		{
			// Adds tracking to the current state without storing it: psNormal becomes psTrack,
			// psSelected becomes psTrackSelected, and other states are returned as they are.
			if(m_nPanelState == PanelState.psNormal)
				return PanelState.psTrack;
			else if(m_nPanelState == PanelState.psSelected)
				return PanelState.psTrackSelected;
			
			return m_nPanelState;
		}

		public bool IsPointInPanel(Point pt)
		{
			return m_Position.Contains(pt);
		}

		///////////////////////////////
		// Drawing methods
		//
		public virtual void OnPanelPaintContents(Graphics graphics)
		{
		}

		public virtual void PanelPaint(Graphics graphicsTarget)
		{
			SolidBrush brush = new SolidBrush(m_imageSelector.BackColor);  
			graphicsTarget.FillRectangle(brush, 0,0, m_Position.Width, m_Position.Height);
			PaintBackground(graphicsTarget);

			OnPanelPaintContents(graphicsTarget);			

			m_bNeedsRedraw = false;
		}

		///////////////////////////////
		// Properties
		//		
		public bool EnableAlphaChannel
		{
			get
			{
				return m_bEnableAlphaChannel;
			}
			set
			{
				m_bEnableAlphaChannel = value;
			}
		}
		
		public int DistanceFromBorder
		{
			get
			{
				return m_nDistanceFromBorder;
			}
			set
			{
				m_nDistanceFromBorder = value;
			}
		}
		
		public bool NeedsRedraw
		{
			get
			{
				return m_bNeedsRedraw;
			}
		}
		
		public Rectangle Position
		{
			get
			{
				return m_Position;
			}
			set
			{
				m_Position = value;
			}
		}
		
		public Rectangle InflatedPosition
		{
			get
			{
				// Grows the position by one pixel on every side; for example (10,10,20,20) becomes
				// (9,9,22,22).
				return new Rectangle(this.m_Position.Left - 1,
									 this.m_Position.Top - 1,
									 this.m_Position.Width + 2,
									 this.m_Position.Height + 2);
			}
		}

		///////////////////////////////
		// Virtual methods
		//
		public virtual void SetAlpha(int nAlpha)
		{			
		}

		public PanelState PanelState
		{
			get
			{
				return m_nPanelState;
			}
			set
			{
				PanelState oldState;

				oldState = m_nPanelState;

				m_nPanelState = value;

				// Only a real change marks the panel for redraw, so setting the same state again
				// leaves NeedsRedraw untouched.
				if(oldState != value)
				{
					Invalidate();
				}
			}
		}

		///////////////////////////////
		// GDI+ stuff
		//
		protected void Draw3DFrame(Graphics graphics, Rectangle rect,
										Color colorLight, Color colorDark)
		{			
		    Pen penLight, penDark;
			
			penLight = new Pen(colorLight);
			penDark = new Pen(colorDark);
			
			// Light lines go along the top and left edges and dark lines along the right and
			// bottom, with Right - 1 and Bottom - 1 as the last inner pixel.
			graphics.DrawLine(penLight, rect.Left, rect.Top, rect.Right - 1, rect.Top);
			graphics.DrawLine(penLight, rect.Left, rect.Top, rect.Left, rect.Bottom - 1);

			graphics.DrawLine(penDark, rect.Right - 1, rect.Top, rect.Right - 1, rect.Bottom - 1);
			graphics.DrawLine(penDark, rect.Left, rect.Bottom - 1, rect.Right, rect.Bottom - 1);
				
			penLight.Dispose();
			penDark.Dispose();
		}

		protected TextureBrush InitSelectBackgroundBrush(Color color1, Color color2)
		{
			int i, k;
		    Bitmap bmp = new Bitmap(8, 8, PixelFormat.Format24bppRgb);
			
		    // Fills an 8 by 8 bitmap so neighbouring pixels alternate between the two colors in
		    // both directions, giving a one-pixel checkerboard that the brush tiles.
		    for(i = 0; i < 8; i ++)
		    {
			    for(k=0; k < 8; k += 2)
			    {
				    if(i % 2 == 0)
				    {
					    bmp.SetPixel(k, i, color1);
					    bmp.SetPixel(k + 1, i, color2);
				    }
				    else
				    {
					    bmp.SetPixel(k, i, color2);
					    bmp.SetPixel(k + 1, i, color1);
				    }
			    }
		    }
			
		    TextureBrush tbrush = new TextureBrush(bmp);
		    bmp.Dispose();
			
		    return tbrush;
		}

		protected Rectangle GetPaintRectangle()
		{
			// Insets by the border distance on each side and subtracts one more pixel because
			// DrawRectangle draws one pixel past the width. For a 20 wide panel with distance 3
			// this gives x 3 and width 13, so the outline ends at pixel 16 and leaves three pixels
			// on the right too.
			return new Rectangle(this.m_nDistanceFromBorder,
									this.m_nDistanceFromBorder,
									this.m_Position.Width - this.m_nDistanceFromBorder * 2 - 1,
									this.m_Position.Height - this.m_nDistanceFromBorder * 2- 1);
		}

		protected void PaintBackground(Graphics graphics)
		{
			Rectangle	 rc		 = new Rectangle(0, 0, m_Position.Width, m_Position.Height);
			Nevron.UI.WinForm.Controls.NPalette palette = Nevron.UI.WinForm.Controls.NUIManager.Palette;
		    Color		 colorGray = palette.Control; 
			Color		 colorLight = palette.ControlLight;
			Color		 colorDark = palette.ControlDark;

			// Selected panels get a checkerboard of dark and light and track-selected panels a
			// solid dark fill, while psNormal and psTrack keep the back color painted by
			// PanelPaint.
			switch(m_nPanelState)
			{
				case PanelState.psSelected:
					using(TextureBrush brush = InitSelectBackgroundBrush(colorDark, colorLight))
					{
						graphics.FillRectangle(brush,rc);
					}
					break;

				case PanelState.psTrackSelected:
					using(SolidBrush brush = new SolidBrush(colorDark))
					{
						graphics.FillRectangle(brush,rc);
					}
					break;
			}

			// Shrinks by one pixel so the border's right and bottom lines fall inside the panel
			// instead of one pixel beyond it.
			rc.Width = rc.Width - 1;
			rc.Height = rc.Height - 1;

			// Selected states get a bumped border and psTrack a raised one, while psNormal gets no
			// border.
			switch(m_nPanelState)
			{
				case PanelState.psSelected:
				case PanelState.psTrackSelected:
					Nevron.UI.WinForm.Controls.NUIRenderer.DrawBorder3D(graphics, rc, Nevron.UI.WinForm.Controls.BorderStyle3D.SoftBumpUp, colorDark, colorLight);
					break;

				case PanelState.psTrack:
					Nevron.UI.WinForm.Controls.NUIRenderer.DrawBorder3D(graphics, rc, Nevron.UI.WinForm.Controls.BorderStyle3D.SoftRaisedOuter, colorDark, colorLight);
					break;
			}
		}						
		
		public void Invalidate()
		{
			m_bNeedsRedraw = true;
		}

		public virtual void Clear()
		{
		}

		public virtual object Clone()
		{
			return this.MemberwiseClone();
		}
	}
}

/*
 * Draws a panel filled with one stored color and outlined in black, and lets that color's alpha be
 * replaced. When alpha editing is enabled, a gray and white checkerboard is painted underneath so
 * transparency shows through.
 */
using System.Drawing;
using System.Drawing.Drawing2D;

namespace Nevron.Editors
{
	/// <summary>
	/// Color panel class.
	/// </summary>
	internal class NColorPanel : NPanel
	{
		///////////////////////////////////
		// Variables protected:
		//		
		protected Color			m_Color;
		
		///////////////////////////////////
		// Constructors
		//
		public NColorPanel(ImageSelector imageSelector, Color color, int nDistanceFromBorder) : base(imageSelector, nDistanceFromBorder)
		{
			m_Color = color;
		}
		
		///////////////////////////////
		// Properties
		//
		public Color Color
		{
			get
			{
				return m_Color;
			}
		}
		
		///////////////////////////////
		// Drawing methods
		//
		public override void OnPanelPaintContents(Graphics graphics)
		{
			Rectangle   paintRect;
		    SolidBrush  brush;
		    Pen			penBlack = new Pen(Color.Black);

			paintRect = GetPaintRectangle();

			Color color;
			if(m_bEnableAlphaChannel)
			{
				color = m_Color;
			}
			else
			{
				color = Color.FromArgb(255, m_Color);
			}

			// With alpha enabled, the stored color is used as is over a checkerboard. Otherwise
			// its alpha is forced to 255, so a half-transparent color still paints fully opaque.
			if(m_bEnableAlphaChannel)
			{
				HatchBrush hatchBrush = new HatchBrush(HatchStyle.LargeCheckerBoard,Color.Gray, Color.White);
				graphics.FillRectangle(hatchBrush,paintRect);
				hatchBrush.Dispose();
				color = m_Color;
			}
			else
			{
				color = Color.FromArgb(255, m_Color);
			}

			brush = new SolidBrush(color);
			graphics.FillRectangle(brush,paintRect);
			graphics.DrawRectangle(penBlack,paintRect);
			
			penBlack.Dispose();
			brush.Dispose();
		}

		public override object Clone()
		{
			return this.MemberwiseClone();
		}

		
		///////////////////////////////
		// Virtual methods
		//
		public override void SetAlpha(int nAlpha)
		{
			// Keeps the red, green and blue parts and replaces only the alpha; Color.FromArgb
			// throws for values outside 0 to 255.
			m_Color = Color.FromArgb(nAlpha, m_Color);
		}
	}
}

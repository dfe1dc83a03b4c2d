/*
 * A hatch pattern swatch whose bitmap is built on request from the pattern type and two colors;
 * SetAlpha writes a new alpha into both colors and calls Clear.
 */
using System.Drawing;
using System.Drawing.Imaging;
using System.Windows.Forms;
using System.Drawing.Drawing2D;

using Nevron.GraphicsCore;

namespace Nevron.Editors
{
	//Panel that displays a hatch brush
	internal class PatternPanel : BitmapPanel
	{
        #region Constructors
        
        public PatternPanel(ImageSelector imageSelector,
            int nDistanceFromBorder,
            HatchStyle nPatternType,
            Color beginColor, 
            Color endColor)
            : base(imageSelector, nDistanceFromBorder)
		{
			m_nPatternType = nPatternType;
			m_BeginColor = beginColor;
			m_EndColor = endColor;
		}
		#endregion

		#region Overrides

		protected override void OnRequestBitmap(Size szBitmapSize)
		{
            //free resources
            if (m_Bitmap != null)
            {
                m_Bitmap.Dispose();
            }

			NHatchFillStyle hatchStyle;
			if (m_bEnableAlphaChannel)
			{
                // Only when alpha is enabled and a color is translucent is the preview drawn over
                // black, so the transparency shows; otherwise the colors are forced opaque.
                if (m_BeginColor.A != 255 || m_EndColor.A != 255)
                {
                    hatchStyle = new NHatchFillStyle(m_nPatternType, m_BeginColor, m_EndColor);
                    m_Bitmap = hatchStyle.CreatePreview(szBitmapSize, Color.Black, 0);
                    return;
                }

                hatchStyle = new NHatchFillStyle(m_nPatternType, 
                    Color.FromArgb(255, m_BeginColor), 
                    Color.FromArgb(255, m_EndColor));
                m_Bitmap = hatchStyle.GetBitmap(szBitmapSize, PixelFormat.Format32bppArgb);
			}
            else
            {
                // Without the alpha channel, the colors' alpha is replaced with 255, so a color
                // with alpha 128 is drawn fully opaque.
                hatchStyle = new NHatchFillStyle(m_nPatternType, 
                    Color.FromArgb(255, m_BeginColor), 
                    Color.FromArgb(255, m_EndColor));

                m_Bitmap = hatchStyle.GetBitmap(szBitmapSize, PixelFormat.Format32bppArgb);
            }
		}

		public override object Clone()  
		{
			PatternPanel id = (PatternPanel)this.MemberwiseClone();
			// The clone drops the shared bitmap reference so it builds its own.
			if (id.m_Bitmap != null)
			{
				id.m_Bitmap = null;
			}
			return id;
		}

		public override void SetAlpha(int nAlpha)
		{
			// FromArgb keeps the RGB and replaces only the alpha; a value outside 0 to 255 throws.
			m_BeginColor = Color.FromArgb(nAlpha, m_BeginColor);
			m_EndColor = Color.FromArgb(nAlpha, m_EndColor);
			Clear();
		}
		#endregion

		#region Data
		protected HatchStyle m_nPatternType;
		protected Color m_BeginColor;
		protected Color m_EndColor;
		#endregion
	}
}

/*
 * Renders one gradient tile. The panel keeps a gradient style, a variant and two colours, and
 * builds an NGradientFillStyle whenever a bitmap of a given size is requested. SetAlpha rewrites
 * the alpha of both colours, and Clone returns a copy that does not share the rendered bitmap.
 */
using System.Drawing;
using Nevron.GraphicsCore;

namespace Nevron.Editors
{
	internal class GradientPanel : BitmapPanel
	{
		/// <summary>
		/// Protected fields
		/// </summary>
		protected Nevron.GraphicsCore.GradientStyle m_nGradientStyle;
		protected Nevron.GraphicsCore.GradientVariant m_nGradientVariant;
		protected Color m_BeginColor;
		protected Color m_EndColor;

		/// <summary>
		/// Public constructors
		/// </summary>
		///
		public GradientPanel(
			ImageSelector imageSelector,
			int nDistanceFromBorder,
			Nevron.GraphicsCore.GradientStyle gradientStyle, 
			Nevron.GraphicsCore.GradientVariant gradientVariant,
			Color beginColor, 
			Color endColor) :

		base(imageSelector, nDistanceFromBorder)
		{
			m_nGradientStyle	= gradientStyle;
			m_nGradientVariant	= gradientVariant;
			m_BeginColor		= beginColor;
			m_EndColor			= endColor;
		}
		protected override void OnRequestBitmap(Size szBitmapSize)
		{
			// The previous image is released before a new one is built, so each request replaces
			// it instead of leaking it.
			if(m_Bitmap != null)
				m_Bitmap.Dispose();

			NGradientFillStyle gradientFill;
			if(this.m_bEnableAlphaChannel)
			{
				// When alpha is enabled and either colour has A below 255, the image comes from
				// CreatePreview. Otherwise both colours are forced to A=255 and drawn with
				// GetBitmap as 32-bit ARGB.
				if(m_BeginColor.A != 0xFF || m_EndColor.A != 0xFF)
				{
					gradientFill = new NGradientFillStyle(m_nGradientStyle, m_nGradientVariant, m_BeginColor, m_EndColor);
					m_Bitmap = gradientFill.CreatePreview(szBitmapSize, Color.Black, 0);
				}
				else
				{
					gradientFill = new NGradientFillStyle(m_nGradientStyle, m_nGradientVariant, Color.FromArgb(255, m_BeginColor), Color.FromArgb(255, m_EndColor));
					m_Bitmap = gradientFill.GetBitmap(szBitmapSize, System.Drawing.Imaging.PixelFormat.Format32bppArgb);
				}
			}
			else
			{
				// Without the alpha channel, any alpha in the colours is dropped by forcing A to
				// 255.
				gradientFill = new NGradientFillStyle(m_nGradientStyle, m_nGradientVariant, Color.FromArgb(255, m_BeginColor), Color.FromArgb(255, m_EndColor));
				m_Bitmap = gradientFill.GetBitmap(szBitmapSize, System.Drawing.Imaging.PixelFormat.Format32bppArgb);
			}
		}
		public override object Clone()
		{
			GradientPanel clone = (GradientPanel)this.MemberwiseClone();
			// MemberwiseClone copies the bitmap reference. Clearing it stops the clone's next
			// OnRequestBitmap from disposing the bitmap the original still uses.
			if(clone.m_Bitmap != null)
				clone.m_Bitmap = null;
			return clone;
		}
		public override void SetAlpha(int nAlpha)
		{
			// Only A changes and RGB is kept; for example, alpha 128 on opaque red gives
			// (128,255,0,0).
			m_BeginColor	= System.Drawing.Color.FromArgb(nAlpha, m_BeginColor);
			m_EndColor		= System.Drawing.Color.FromArgb(nAlpha, m_EndColor);
			Clear();
		}
	}
}

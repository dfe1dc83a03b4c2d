/*
 * Previews a background style by painting its background and then its frame foreground over the
 * shape rectangle. When the frame is an image frame, the combined bounds are widened to take in
 * the frame's shadow, so the scaling step in the base renderer fits the shadow into the preview
 * too.
 */
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Printing;
using System.Drawing.Imaging;
using Nevron.GraphicsCore;
using Nevron.Graphics2D;
using Nevron.Graphics2D.Shapes;
using Nevron.Utility;

namespace Nevron.Editors
{
	/// <summary>
	/// Background style preview renderer.
	/// </summary>
	public class NBackgroundStylePreviewRenderer : NStylePreviewRenderer
	{
		#region Fields
		/// <summary>
		/// Background style being previewed; null leaves the preview content empty.
		/// </summary>
		private NBackgroundStyle m_Style;
		#endregion
		#region Constructors
		public NBackgroundStylePreviewRenderer()
		{
		}
		#endregion
		#region Properties
		/// <summary> Sets the style to preview.  </summary>
		public override INAttribute Style { set { m_Style = (NBackgroundStyle)value; } }
		#endregion

		#region Overrides
		protected override void OnCalculateBounds(GraphicsDeviceGDI device)
		{
			base.OnCalculateBounds (device);

			if(m_Style != null)
			{
				NImageFrameStyle frameStyle = m_Style.FrameStyle as NImageFrameStyle;
				if(frameStyle != null)
				{
					// The union with the shadow's paintable rect replaces whatever combined bounds
					// the base computed; a shadow offset outside the shape enlarges the area that
					// is scaled to fit.
					m_CombinedBounds = RectangleF.Union(m_ShapeBounds, frameStyle.ShadowStyle.GetPaintableRect(m_ShapeBounds, device.m_LengthConverter));
				}
			}				
		}
		/// <summary>
		/// The base shape drawing is not called here, so only this style's background and frame
		/// appear, with no default shadow, fill or stroke.
		/// </summary>
		protected override void OnPaintPreview(GraphicsDeviceGDI device)
		{
			if(m_Style != null)
			{
				device.BackgroundStyleRenderer.RenderBackgroundRect(m_Style, m_ShapeBounds);
				// Drawn after the background so the frame foreground sits on top of it.
				device.FrameStyleRenderer.RenderFrameForegroundRect(m_Style.FrameStyle, m_ShapeBounds);
			}
		}
		#endregion
	}
}

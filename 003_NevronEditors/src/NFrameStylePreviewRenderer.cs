/*
 * Previews a frame style by drawing its foreground over the shape rectangle. For image frames, the
 * frame's shadow area is added to the combined bounds so the whole shadow is fitted into the
 * preview; other frame types keep the bounds the base computed.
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
	/// Frame style preview renderer.
	/// </summary>
	public class NFrameStylePreviewRenderer : NStylePreviewRenderer
	{
		#region Fields
		/// <summary>
		/// Frame style being previewed; null leaves the preview content empty.
		/// </summary>
		private NFrameStyle m_FrameStyle;
		#endregion
		#region Constructors
		public NFrameStylePreviewRenderer()
		{
		}
		#endregion
		#region Properties
		/// <summary> Sets the style to preview.  </summary>
		public override INAttribute Style { set { m_FrameStyle = (NFrameStyle)value; } }
		#endregion

		#region Overrides
		protected override void OnCalculateBounds(GraphicsDeviceGDI device)
		{
			base.OnCalculateBounds (device);

			if(m_FrameStyle != null)
			{
				NImageFrameStyle frameStyle = m_FrameStyle as NImageFrameStyle;
				if(frameStyle != null)
				{
					// Replaces the combined bounds with the shape rect plus the shadow's paintable
					// rect, so the base scale shrinks the picture until the shadow fits.
					m_CombinedBounds = RectangleF.Union(m_ShapeBounds, frameStyle.ShadowStyle.GetPaintableRect(m_ShapeBounds, device.m_LengthConverter));
				}
			}				
		}
		/// <summary>
		/// Only the frame foreground is drawn; the base shape is not rendered.
		/// </summary>
		protected override void OnPaintPreview(GraphicsDeviceGDI device)
		{
			if(m_FrameStyle != null)
			{
				device.FrameStyleRenderer.RenderFrameForegroundRect(m_FrameStyle, m_ShapeBounds);
			}
		}
		#endregion
	}
}

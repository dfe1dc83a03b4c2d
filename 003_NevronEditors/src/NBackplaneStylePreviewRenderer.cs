/*
 * Previews a backplane style by growing the combined bounds to hold the backplane's paintable area
 * and painting the backplane before the base shape. Because the base paint runs afterwards, the
 * shape with its shadow, fill and stroke styles is drawn over the backplane.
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
	/// Backplane style preview renderer.
	/// </summary>
	public class NBackplaneStylePreviewRenderer : NStylePreviewRenderer
	{
		#region Fields
		/// <summary>
		/// Backplane style being previewed; null skips both the bounds growth and the backplane
		/// drawing.
		/// </summary>
		private NBackplaneStyle m_BackplaneStyle;
		#endregion
		
		#region Constructors
		public NBackplaneStylePreviewRenderer()
		{
		}
		#endregion
		#region Properties
		/// <summary> Sets the style to preview.  </summary>
		public override INAttribute Style { set { m_BackplaneStyle = (NBackplaneStyle)value; } }
		#endregion

		#region Overrides
		protected override void OnCalculateBounds(GraphicsDeviceGDI device)
		{
			base.OnCalculateBounds (device);

			if(m_BackplaneStyle != null)
			{
				RectangleF backplaneRect = m_BackplaneStyle.GetPaintableRect(m_ShapeBounds, device.m_LengthConverter);
				// Unioned with the bounds the base already computed, so anything the base counted
				// stays inside the area that is fitted.
				m_CombinedBounds = RectangleF.Union(backplaneRect, m_CombinedBounds);
			}
		}
		protected override void OnPaintPreview(GraphicsDeviceGDI device)
		{
			if(m_BackplaneStyle != null)
			{
				// The backplane is drawn first so the shape drawn by the base call below lands on
				// top of it.
				device.BackplaneStyleRenderer.Render(m_BackplaneStyle, m_ShapeBounds, 0, false);
			}
			
			base.OnPaintPreview (device);
		}
		#endregion
	}
}

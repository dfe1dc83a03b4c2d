/*
 * Previews a text style by drawing a fixed sample string centred on the shape rectangle. It works
 * on a private copy of the style and forces near alignment, zero offset and no text format before
 * drawing. Only the text is drawn; the base shape, shadow, fill and stroke are not.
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
	/// Text style preview renderer.
	/// </summary>
	public class NTextStylePreviewRenderer : NStylePreviewRenderer
	{
		#region Fields
		/// <summary>
		/// Copy of the style passed in; the overrides in OnPaintPreview alter only this copy.
		/// </summary>
		protected NTextStyle m_TextStyle;
		/// <summary>
		/// Sample text drawn by the preview.
		/// </summary>
		protected string m_sPreviewText;
		#endregion

		#region Constructors
		public NTextStylePreviewRenderer()
		{
			m_sPreviewText = "AaBbZz";
		}
		#endregion
		#region Properties
		/// <summary> Sets the style to preview.  </summary>
		public override INAttribute Style { set { m_TextStyle = (NTextStyle)((NTextStyle)value).Clone(); } }
		#endregion

		#region Overrides
		/// <summary>
		/// Returns without drawing when no text style has been set.
		/// </summary>
		protected override void OnPaintPreview(GraphicsDeviceGDI device)
		{
			if(m_TextStyle == null)
			{
				return;
			}
			// Alignment, offset and format are forced so every text style is drawn the same way at
			// the anchor point, and only its font and look vary.
			m_TextStyle.StringFormatStyle.HorzAlign = HorzAlign.Near;
			m_TextStyle.StringFormatStyle.VertAlign = VertAlign.Near;
			m_TextStyle.Offset = new NPoint(0, 0);
			m_TextStyle.TextFormat = TextFormat.None;

			// The anchor is the shape's centre: for a shape at (10,20) sized 100×40, it is
			// (60,40).
			device.TextStyleRenderer.Render(m_TextStyle, new PointF(m_ShapeBounds.Left + (float)m_ShapeBounds.Width / 2, m_ShapeBounds.Top + (float)m_ShapeBounds.Height / 2), 0, m_sPreviewText);

			// Releases device objects left over from the text draw; Render does the same once more
			// afterwards.
			device.DisposeUnusedObjects();
		}
		#endregion
	}
}

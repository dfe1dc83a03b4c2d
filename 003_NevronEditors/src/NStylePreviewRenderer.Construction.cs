using System.Drawing;
using Nevron.GraphicsCore;
using Nevron.Graphics2D;

namespace Nevron.Editors
{
	public partial class NStylePreviewRenderer
	{
		#region Constructors
		/// <summary>
		/// A white shape with a black outline and no shadow on a white background, kept 8 points from the
		/// preview's edges; subclasses replace the style they preview.
		/// </summary>
		public NStylePreviewRenderer()
		{
			m_GraphicsDeviceGDI = new GraphicsDeviceGDI();
			m_PreviewBackgroundStyle = new NBackgroundStyle();
			NLength margin = new NLength(8, NGraphicsUnit.Point);
			m_PreviewMargins = new NMargins(margin, margin, margin, margin);
			m_ShapeFillStyle = new NColorFillStyle(Color.White);
			m_ShapeStrokeStyle = new NStrokeStyle(1, Color.Black);
		}
		#endregion

		#region Overridables
		/// <summary>
		/// The shape fills the preview less its margins; the combined bounds add the shape's shadow.
		/// </summary>
		protected virtual void OnCalculateBounds(GraphicsDeviceGDI device)
		{
			NLength left = m_PreviewMargins.Left, top = m_PreviewMargins.Top, right = m_PreviewMargins.Right, bottom = m_PreviewMargins.Bottom;
			float fLeft = device.m_LengthConverter.ConvertNLengthToLength(ref left);
			float fTop = device.m_LengthConverter.ConvertNLengthToLength(ref top);
			float fRight = device.m_LengthConverter.ConvertNLengthToLength(ref right);
			float fBottom = device.m_LengthConverter.ConvertNLengthToLength(ref bottom);
			m_ShapeBounds = new RectangleF(m_PreviewBounds.X + fLeft, m_PreviewBounds.Y + fTop,
				System.Math.Max(m_PreviewBounds.Width - fLeft - fRight, 1), System.Math.Max(m_PreviewBounds.Height - fTop - fBottom, 1));
			m_CombinedBounds = m_ShapeBounds;
			if (m_ShapeShadowStyle != null)
			{
				m_CombinedBounds = RectangleF.Union(m_ShapeBounds, m_ShapeShadowStyle.GetPaintableRect(m_ShapeBounds, device.m_LengthConverter));
			}
		}
		#endregion
	}
}

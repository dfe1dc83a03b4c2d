// Stands in for the rectangle and line shapes of the outside Nevron.Graphics2D library: they draw
// with the device's active fill and stroke.
using System.Drawing;
using Nevron.GraphicsCore;

namespace Nevron.Graphics2D.Shapes
{
	public class NRectShape
	{
		internal NRectShape(NGraphicsDevice device)
		{
			m_Device = device;
		}

		/// <summary>
		/// Fills m_Rect with the active fill, then outlines it with the active stroke.
		/// </summary>
		public void Render()
		{
			NBrush activeBrush = m_Device.m_ActiveBrush;
			using (Brush brush = NGraphicsDevice.CreateBrush(activeBrush.m_FillStyle, activeBrush.m_bUseCalibrationRectangle ? activeBrush.m_rcCalibrationRectangle : m_Rect))
			using (Pen pen = m_Device.CreatePen())
			{
				if (brush != null)
				{
					m_Device.m_Graphics.FillRectangle(brush, m_Rect);
				}
				if (pen != null)
				{
					m_Device.m_Graphics.DrawRectangle(pen, m_Rect.X, m_Rect.Y, m_Rect.Width, m_Rect.Height);
				}
			}
		}

		/// <summary>
		/// Paints the shadow of m_Rect with the device's active shadow style; nothing without one.
		/// </summary>
		public void RenderShadow()
		{
			NShadowStyle shadowStyle = m_Device.m_ShadowStyle;
			if (shadowStyle != null)
			{
				shadowStyle.Paint(m_Device.m_Graphics, m_Rect, m_Device.m_LengthConverter);
			}
		}

		public RectangleF m_Rect;
		readonly NGraphicsDevice m_Device;
	}

	public class NLineShape
	{
		internal NLineShape(NGraphicsDevice device)
		{
			m_Device = device;
		}

		/// <summary>
		/// Draws the line with the active stroke; nothing without one.
		/// </summary>
		public void Render(float x1, float y1, float x2, float y2)
		{
			using (Pen pen = m_Device.CreatePen())
			{
				if (pen != null)
				{
					m_Device.m_Graphics.DrawLine(pen, x1, y1, x2, y2);
				}
			}
		}

		readonly NGraphicsDevice m_Device;
	}
}

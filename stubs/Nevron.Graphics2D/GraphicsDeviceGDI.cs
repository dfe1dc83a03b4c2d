// Stands in for the GDI+ drawing device of the outside Nevron.Graphics2D library (GraphicsDeviceGDI) and the
// renderers it offers for backgrounds, frames and backplanes.
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using Nevron.GraphicsCore;
using Nevron.Graphics2D.Shapes;

namespace Nevron.Graphics2D
{
	/// <summary>
	/// A drawing device that is handed a Graphics for each drawing pass.
	/// </summary>
	public class GraphicsDeviceGDI : NGraphicsDevice, IDisposable
	{
		public GraphicsDeviceGDI() : base(96f)
		{
			m_BackgroundStyleRenderer = new NBackgroundStyleRenderer(this);
			m_FrameStyleRenderer = new NFrameStyleRenderer(this);
			m_BackplaneStyleRenderer = new NBackplaneStyleRenderer(this);
		}

		/// <summary>
		/// The Graphics the next drawing goes to; null ends the pass.
		/// </summary>
		public void SetGraphics(Graphics graphics)
		{
			m_Graphics = graphics;
		}

		public void TranslateTransform(float dx, float dy)
		{
			m_Graphics.TranslateTransform(dx, dy);
		}

		public void ScaleTransform(float sx, float sy)
		{
			m_Graphics.ScaleTransform(sx, sy);
		}

		/// <summary>
		/// The device keeps no pens or brushes between calls, so there is nothing to release.
		/// </summary>
		public void DisposeUnusedObjects()
		{
		}

		public void Dispose()
		{
			m_Graphics = null;
			ActivateFillStyle(null);
			ActivateStrokeStyle(null);
			ActivateShadowStyle(null);
		}

		public NRectShape SmoothEdgeRect
		{
			get { return Rectangle; }
		}

		public NBackgroundStyleRenderer BackgroundStyleRenderer
		{
			get { return m_BackgroundStyleRenderer; }
		}

		public NFrameStyleRenderer FrameStyleRenderer
		{
			get { return m_FrameStyleRenderer; }
		}

		public NBackplaneStyleRenderer BackplaneStyleRenderer
		{
			get { return m_BackplaneStyleRenderer; }
		}

		internal void FillRectangle(NFillStyle fillStyle, RectangleF rect)
		{
			using (Brush brush = CreateBrush(fillStyle, rect))
			{
				if (brush != null)
				{
					m_Graphics.FillRectangle(brush, rect);
				}
			}
		}

		readonly NBackgroundStyleRenderer m_BackgroundStyleRenderer;
		readonly NFrameStyleRenderer m_FrameStyleRenderer;
		readonly NBackplaneStyleRenderer m_BackplaneStyleRenderer;
	}

	public class NBackgroundStyleRenderer
	{
		internal NBackgroundStyleRenderer(GraphicsDeviceGDI device)
		{
			m_Device = device;
		}

		public void RenderBackgroundRect(NBackgroundStyle backgroundStyle, RectangleF rect)
		{
			if (backgroundStyle != null)
			{
				m_Device.FillRectangle(backgroundStyle.FillStyle, rect);
			}
		}

		readonly GraphicsDeviceGDI m_Device;
	}

	public class NFrameStyleRenderer
	{
		internal NFrameStyleRenderer(GraphicsDeviceGDI device)
		{
			m_Device = device;
		}

		/// <summary>
		/// Paints the frame just inside the rectangle.
		/// </summary>
		public void RenderFrameForegroundRect(NFrameStyle frameStyle, RectangleF rect)
		{
			if (frameStyle != null)
			{
				frameStyle.Paint(m_Device.m_Graphics, rect, m_Device.m_LengthConverter);
			}
		}

		readonly GraphicsDeviceGDI m_Device;
	}

	public class NBackplaneStyleRenderer
	{
		internal NBackplaneStyleRenderer(GraphicsDeviceGDI device)
		{
			m_Device = device;
		}

		/// <summary>
		/// Paints a visible backplane around the bounds, turned by angle degrees (counter-clockwise) about
		/// their centre: its shadow, then, unless shadowOnly is set, its fill and outline.
		/// </summary>
		public void Render(NBackplaneStyle backplaneStyle, RectangleF bounds, float angle, bool shadowOnly)
		{
			if (backplaneStyle == null || !backplaneStyle.Visible)
			{
				return;
			}
			Graphics graphics = m_Device.m_Graphics;
			RectangleF rect = backplaneStyle.GetPaintableRect(bounds, m_Device.m_LengthConverter);
			GraphicsState state = graphics.Save();
			graphics.TranslateTransform(rect.X + rect.Width / 2, rect.Y + rect.Height / 2);
			graphics.RotateTransform(-angle);
			graphics.TranslateTransform(-(rect.X + rect.Width / 2), -(rect.Y + rect.Height / 2));
			backplaneStyle.ShadowStyle.Paint(graphics, rect, m_Device.m_LengthConverter);
			if (!shadowOnly)
			{
				using (GraphicsPath path = CreatePath(backplaneStyle, rect))
				using (Brush brush = NGraphicsDevice.CreateBrush(backplaneStyle.FillStyle, rect))
				using (Pen pen = backplaneStyle.StrokeStyle.CreatePen(m_Device.m_LengthConverter))
				{
					if (brush != null)
					{
						graphics.FillPath(brush, path);
					}
					graphics.DrawPath(pen, path);
				}
			}
			graphics.Restore(state);
		}

		static GraphicsPath CreatePath(NBackplaneStyle backplaneStyle, RectangleF rect)
		{
			float edge = Math.Min(rect.Width, rect.Height) * backplaneStyle.EdgePercent / 100f;
			GraphicsPath path;
			switch (backplaneStyle.Shape)
			{
				case BackplaneShape.SmoothEdgeRectangle:
					return NFrameStyle.CreateRoundRectPath(rect, edge);
				case BackplaneShape.CutEdgeRectangle:
					path = new GraphicsPath();
					path.AddPolygon(new PointF[] { new PointF(rect.X + edge, rect.Y), new PointF(rect.Right - edge, rect.Y), new PointF(rect.Right, rect.Y + edge),
						new PointF(rect.Right, rect.Bottom - edge), new PointF(rect.Right - edge, rect.Bottom), new PointF(rect.X + edge, rect.Bottom),
						new PointF(rect.X, rect.Bottom - edge), new PointF(rect.X, rect.Y + edge) });
					return path;
				case BackplaneShape.Ellipse:
					path = new GraphicsPath();
					path.AddEllipse(rect);
					return path;
				case BackplaneShape.Circle:
					float d = Math.Max(rect.Width, rect.Height);
					path = new GraphicsPath();
					path.AddEllipse(rect.X + (rect.Width - d) / 2, rect.Y + (rect.Height - d) / 2, d, d);
					return path;
				default:
					path = new GraphicsPath();
					path.AddRectangle(rect);
					return path;
			}
		}

		readonly GraphicsDeviceGDI m_Device;
	}
}

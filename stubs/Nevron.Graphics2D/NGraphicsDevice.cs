// Stands in for the drawing device of the outside Nevron.Graphics2D library (NGraphicsDevice, its active
// brush and its text renderer): it draws through System.Drawing onto a Graphics.
using System.Drawing;
using System.Drawing.Drawing2D;
using Nevron.GraphicsCore;
using Nevron.Graphics2D.Shapes;

namespace Nevron.Graphics2D
{
	/// <summary>
	/// Draws shapes and text with the active fill and stroke styles onto a Graphics.
	/// </summary>
	public class NGraphicsDevice : NDevice
	{
		public NGraphicsDevice(Graphics graphics) : this(graphics.DpiY)
		{
			m_Graphics = graphics;
		}

		/// <summary>
		/// A device that is given its Graphics later.
		/// </summary>
		protected NGraphicsDevice(float dpi)
		{
			m_LengthConverter = new NLengthConverter(new NResolution(dpi, dpi));
			m_ActiveBrush = new NBrush();
			m_Rectangle = new NRectShape(this);
			m_Line = new NLineShape(this);
			m_TextStyleRenderer = new NTextStyleRenderer(this);
		}

		public NRectShape Rectangle
		{
			get { return m_Rectangle; }
		}

		public NLineShape Line
		{
			get { return m_Line; }
		}

		public NTextStyleRenderer TextStyleRenderer
		{
			get { return m_TextStyleRenderer; }
		}

		/// <summary>
		/// Multiplies the given matrix onto the current transform.
		/// </summary>
		public Matrix Transform
		{
			set { m_Graphics.MultiplyTransform(value); }
		}

		/// <summary>
		/// Null turns filling off.
		/// </summary>
		public void ActivateFillStyle(NFillStyle fillStyle)
		{
			m_ActiveBrush.m_FillStyle = fillStyle;
		}

		/// <summary>
		/// Null turns outlines and lines off.
		/// </summary>
		public void ActivateStrokeStyle(NStrokeStyle strokeStyle)
		{
			m_StrokeStyle = strokeStyle;
		}

		/// <summary>
		/// Null turns shadows off.
		/// </summary>
		public void ActivateShadowStyle(NShadowStyle shadowStyle)
		{
			m_ShadowStyle = shadowStyle;
		}

		public GraphicsState BeginTransform()
		{
			return m_Graphics.Save();
		}

		public void EndTransform(GraphicsState state)
		{
			m_Graphics.Restore(state);
		}

		internal Pen CreatePen()
		{
			return m_StrokeStyle == null ? null : m_StrokeStyle.CreatePen(m_LengthConverter);
		}

		internal static Brush CreateBrush(NFillStyle fillStyle)
		{
			return CreateBrush(fillStyle, RectangleF.Empty);
		}

		/// <summary>
		/// A brush of the fill laid out over the bounds; null when the fill is off or transparent.
		/// </summary>
		internal static Brush CreateBrush(NFillStyle fillStyle, RectangleF bounds)
		{
			return fillStyle == null || fillStyle.IsTransparent() ? null : fillStyle.CreateBrush(bounds);
		}

		public NBrush m_ActiveBrush;
		internal Graphics m_Graphics;
		NStrokeStyle m_StrokeStyle;
		internal NShadowStyle m_ShadowStyle;
		readonly NRectShape m_Rectangle;
		readonly NLineShape m_Line;
		readonly NTextStyleRenderer m_TextStyleRenderer;
	}

	/// <summary>
	/// The active fill. The calibration rectangle, when used, is the area a fill's pattern is laid
	/// out over; a colour fill looks the same over any area.
	/// </summary>
	public class NBrush
	{
		public bool m_bUseCalibrationRectangle;
		public RectangleF m_rcCalibrationRectangle;
		internal NFillStyle m_FillStyle;
	}

	public class NTextStyleRenderer
	{
		internal NTextStyleRenderer(NGraphicsDevice device)
		{
			m_Device = device;
		}

		public SizeF MeasureString(NTextStyle textStyle, string text)
		{
			using (Font font = CreateFont(textStyle))
			{
				return m_Device.m_Graphics.MeasureString(text, font);
			}
		}

		/// <summary>
		/// Centres the text in the bounds on one line, turned by angle degrees counter-clockwise about their centre.
		/// </summary>
		public void Render(NTextStyle textStyle, RectangleF bounds, float angle, string text)
		{
			Graphics graphics = m_Device.m_Graphics;
			using (Font font = CreateFont(textStyle))
			using (Brush brush = NGraphicsDevice.CreateBrush(textStyle.m_FillStyle))
			using (StringFormat format = new StringFormat())
			{
				if (brush == null)
				{
					return;
				}
				format.Alignment = StringAlignment.Center;
				format.LineAlignment = StringAlignment.Center;
				format.FormatFlags = StringFormatFlags.NoWrap;
				GraphicsState state = graphics.Save();
				graphics.TranslateTransform(bounds.X + bounds.Width / 2, bounds.Y + bounds.Height / 2);
				graphics.RotateTransform(-angle);
				graphics.DrawString(text, font, brush, new RectangleF(-bounds.Width / 2, -bounds.Height / 2, bounds.Width, bounds.Height), format);
				graphics.Restore(state);
			}
		}

		/// <summary>
		/// Centres the text on the point, turned by angle degrees counter-clockwise, over the style's backplane.
		/// </summary>
		public void Render(NTextStyle textStyle, PointF location, float angle, string text)
		{
			SizeF size = MeasureString(textStyle, text);
			RectangleF bounds = new RectangleF(location.X - size.Width / 2, location.Y - size.Height / 2, size.Width, size.Height);
			GraphicsDeviceGDI device = m_Device as GraphicsDeviceGDI;
			if (device != null)
			{
				device.BackplaneStyleRenderer.Render(textStyle.BackplaneStyle, bounds, angle, false);
			}
			Render(textStyle, bounds, angle, text);
		}

		Font CreateFont(NTextStyle textStyle)
		{
			NFontStyle fontStyle = textStyle.FontStyle;
			NLength emSize = fontStyle.EmSize;
			return new Font(fontStyle.Name, m_Device.m_LengthConverter.ConvertNLengthToLength(ref emSize), fontStyle.Style, GraphicsUnit.Pixel);
		}

		readonly NGraphicsDevice m_Device;
	}
}

// Stands in for the drawing device of the outside Nevron.Graphics2D library (l1lII1lll, its active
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
	public class l1lII1lll : lIlI1llll
	{
		public l1lII1lll(Graphics graphics)
		{
			m_Graphics = graphics;
			m_LengthConverter = new lIll1l1I(graphics.DpiY);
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
			return m_StrokeStyle == null ? null : new Pen(m_StrokeStyle.m_Color, m_LengthConverter.ConvertNLengthToLength(ref m_StrokeStyle.m_Width));
		}

		internal static Brush CreateBrush(NFillStyle fillStyle)
		{
			return fillStyle == null || fillStyle.IsTransparent() ? null : new SolidBrush(((NColorFillStyle)fillStyle).Color);
		}

		public NBrush m_ActiveBrush;
		internal readonly Graphics m_Graphics;
		NStrokeStyle m_StrokeStyle;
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
		internal NTextStyleRenderer(l1lII1lll device)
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
		/// Centres the text in the bounds, turned by angle degrees counter-clockwise about their centre.
		/// </summary>
		public void Render(NTextStyle textStyle, RectangleF bounds, float angle, string text)
		{
			Graphics graphics = m_Device.m_Graphics;
			using (Font font = CreateFont(textStyle))
			using (Brush brush = l1lII1lll.CreateBrush(textStyle.m_FillStyle))
			using (StringFormat format = new StringFormat())
			{
				if (brush == null)
				{
					return;
				}
				format.Alignment = StringAlignment.Center;
				format.LineAlignment = StringAlignment.Center;
				GraphicsState state = graphics.Save();
				graphics.TranslateTransform(bounds.X + bounds.Width / 2, bounds.Y + bounds.Height / 2);
				graphics.RotateTransform(-angle);
				graphics.DrawString(text, font, brush, new RectangleF(-bounds.Width / 2, -bounds.Height / 2, bounds.Width, bounds.Height), format);
				graphics.Restore(state);
			}
		}

		Font CreateFont(NTextStyle textStyle)
		{
			NFontStyle fontStyle = textStyle.FontStyle;
			NLength emSize = fontStyle.EmSize;
			return new Font(fontStyle.Name, m_Device.m_LengthConverter.ConvertNLengthToLength(ref emSize), fontStyle.Style, GraphicsUnit.Pixel);
		}

		readonly l1lII1lll m_Device;
	}
}

// Stands in for the appearance styles of the outside Nevron.GraphicsCore library: the preview of a style,
// gradient, hatch, image and advanced gradient fills, the material of a fill, and the shadow style.
using System;
using System.Collections;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Imaging;
using System.ComponentModel;
using Nevron.Utility;

namespace Nevron.GraphicsCore
{
	public enum GradientStyle
	{
		GradientHorizontal,
		GradientVertical,
		GradientDiagonalUp,
		GradientDiagonalDown,
		GradientFromCorner,
		GradientFromCenter,
		// The gradient selector's names for two of them.
		Horizontal = GradientHorizontal,
		FromCenter = GradientFromCenter
	}

	/// <summary>
	/// Variant1: begin to end; Variant2: end to begin; Variant3: begin-end-begin; Variant4: end-begin-end.
	/// </summary>
	public enum GradientVariant
	{
		Variant1,
		Variant2,
		Variant3,
		Variant4
	}

	public enum AdvancedGradientScheme
	{
		WhiteOnBlack, WhiteOnRed, WhiteOnGreen, WhiteOnBlue, Red, Green, Blue, Sunset, NightFall1, NightFall2,
		Ocean1, Ocean2, Ocean3, Ocean4, CalmWater1, CalmWater2, Desert1, Desert2, Fire1, Fire2, Fog1, Fog2,
		Mahogany1, Mahogany2
	}

	public enum AGPointShape
	{
		Circle,
		Line,
		Rectangle
	}

	public enum ShadowType
	{
		None,
		Solid,
		LinearBlur,
		RadialBlur,
		GaussianBlur
	}

	[Serializable]
	public abstract class NAppearanceStyle : NAttribute
	{
		/// <summary>
		/// A picture of the style over a checker board (so that transparency shows), framed by a border of
		/// the given colour and width.
		/// </summary>
		public Bitmap CreatePreview(Size size, Color borderColor, int borderWidth)
		{
			Bitmap bitmap = new Bitmap(Math.Max(size.Width, 1), Math.Max(size.Height, 1), PixelFormat.Format32bppArgb);
			using (Graphics graphics = Graphics.FromImage(bitmap))
			{
				Rectangle bounds = new Rectangle(Point.Empty, bitmap.Size);
				using (HatchBrush checker = new HatchBrush(HatchStyle.LargeCheckerBoard, Color.LightGray, Color.White))
				{
					graphics.FillRectangle(checker, bounds);
				}
				PaintPreview(graphics, bounds);
				if (borderWidth > 0)
				{
					using (Pen pen = new Pen(borderColor, borderWidth))
					{
						pen.Alignment = PenAlignment.Inset;
						graphics.DrawRectangle(pen, 0, 0, bounds.Width - 1, bounds.Height - 1);
					}
				}
			}
			return bitmap;
		}

		protected internal abstract void PaintPreview(Graphics graphics, Rectangle bounds);
	}

	/// <summary>
	/// A colour value of a material.
	/// </summary>
	[Serializable]
	[TypeConverter(typeof(ExpandableObjectConverter))]
	public class NColorValue
	{
		public NColorValue(Color color)
		{
			m_Color = color;
		}

		/// <summary>
		/// Channels from 0 to 1.
		/// </summary>
		public NColorValue(float r, float g, float b, float a)
		{
			m_Color = Color.FromArgb(ToByte(a), ToByte(r), ToByte(g), ToByte(b));
		}

		public Color Color
		{
			get { return m_Color; }
			set { m_Color = value; }
		}

		public override string ToString()
		{
			return m_Color.ToString();
		}

		static int ToByte(float value)
		{
			return (int)Math.Round(Math.Max(0f, Math.Min(1f, value)) * 255f);
		}

		Color m_Color;
	}

	/// <summary>
	/// The lighting material of a fill.
	/// </summary>
	[Serializable]
	public class NMaterialStyle : ICloneable
	{
		public NMaterialStyle()
		{
			SetAmbientDiffuse(1, 1, 1, 1);
		}

		public NColorValue Ambient
		{
			get { return m_Ambient; }
			set { m_Ambient = value; }
		}

		public NColorValue Diffuse
		{
			get { return m_Diffuse; }
			set { m_Diffuse = value; }
		}

		public void SetAmbientDiffuse(float r, float g, float b, float a)
		{
			m_Ambient = new NColorValue(r, g, b, a);
			m_Diffuse = new NColorValue(r, g, b, a);
		}

		public object Clone()
		{
			return NCloneHelper.DeepClone(this);
		}

		NColorValue m_Ambient;
		NColorValue m_Diffuse;
	}

	public enum TextureMapping
	{
		Stretch,
		Tile
	}

	/// <summary>
	/// How the picture of a fill is laid over the filled area.
	/// </summary>
	[Serializable]
	public class NTextureMappingStyle : ICloneable
	{
		public TextureMapping Mapping { get; set; }

		public object Clone()
		{
			return MemberwiseClone();
		}
	}

	[Serializable]
	public class NGradientFillStyle : NFillStyle
	{
		public NGradientFillStyle() : this(GradientStyle.GradientHorizontal, GradientVariant.Variant1, Color.White, Color.Black)
		{
		}

		public NGradientFillStyle(GradientStyle style, GradientVariant variant, Color beginColor, Color endColor)
		{
			m_Style = style;
			m_Variant = variant;
			m_BeginColor = beginColor;
			m_EndColor = endColor;
		}

		public GradientStyle Style
		{
			get { return m_Style; }
		}

		public GradientVariant Variant
		{
			get { return m_Variant; }
		}

		public Color BeginColor
		{
			get { return m_BeginColor; }
		}

		public Color EndColor
		{
			get { return m_EndColor; }
		}

		public override bool IsTransparent()
		{
			return m_BeginColor.A == 0 && m_EndColor.A == 0;
		}

		public override Brush CreateBrush(RectangleF bounds)
		{
			bool reverse = m_Variant == GradientVariant.Variant2 || m_Variant == GradientVariant.Variant4;
			Color first = reverse ? m_EndColor : m_BeginColor;
			Color second = reverse ? m_BeginColor : m_EndColor;
			Blend blend = null;
			if (m_Variant == GradientVariant.Variant3 || m_Variant == GradientVariant.Variant4)
			{
				// There and back again.
				blend = new Blend(3);
				blend.Factors = new float[] { 0f, 1f, 0f };
				blend.Positions = new float[] { 0f, 0.5f, 1f };
			}
			bounds.Width = Math.Max(bounds.Width, 1);
			bounds.Height = Math.Max(bounds.Height, 1);
			if (m_Style == GradientStyle.GradientFromCorner || m_Style == GradientStyle.GradientFromCenter)
			{
				GraphicsPath path = new GraphicsPath();
				RectangleF ellipse = bounds;
				ellipse.Inflate(bounds.Width * 0.42f, bounds.Height * 0.42f);
				path.AddEllipse(ellipse);
				PathGradientBrush pathBrush = new PathGradientBrush(path);
				pathBrush.CenterPoint = m_Style == GradientStyle.GradientFromCenter ? new PointF(bounds.X + bounds.Width / 2, bounds.Y + bounds.Height / 2) : bounds.Location;
				pathBrush.CenterColor = first;
				pathBrush.SurroundColors = new Color[] { second };
				if (blend != null)
				{
					pathBrush.Blend = blend;
				}
				return pathBrush;
			}
			float angle = m_Style == GradientStyle.GradientVertical ? 90f : m_Style == GradientStyle.GradientDiagonalUp ? -45f : m_Style == GradientStyle.GradientDiagonalDown ? 45f : 0f;
			LinearGradientBrush brush = new LinearGradientBrush(bounds, first, second, angle);
			if (blend != null)
			{
				brush.Blend = blend;
			}
			return brush;
		}

		GradientStyle m_Style;
		GradientVariant m_Variant;
		Color m_BeginColor;
		Color m_EndColor;
	}

	[Serializable]
	public class NHatchFillStyle : NFillStyle
	{
		public NHatchFillStyle() : this(HatchStyle.Horizontal, Color.Black, Color.White)
		{
		}

		public NHatchFillStyle(HatchStyle style, Color foregroundColor, Color backgroundColor)
		{
			m_Style = style;
			m_ForegroundColor = foregroundColor;
			m_BackgroundColor = backgroundColor;
		}

		public HatchStyle Style
		{
			get { return m_Style; }
		}

		public Color ForegroundColor
		{
			get { return m_ForegroundColor; }
		}

		public Color BackgroundColor
		{
			get { return m_BackgroundColor; }
		}

		public override bool IsTransparent()
		{
			return m_ForegroundColor.A == 0 && m_BackgroundColor.A == 0;
		}

		public override Brush CreateBrush(RectangleF bounds)
		{
			return new HatchBrush(m_Style, m_ForegroundColor, m_BackgroundColor);
		}

		HatchStyle m_Style;
		Color m_ForegroundColor;
		Color m_BackgroundColor;
	}

	/// <summary>
	/// A fill with a picture, from a file or a bitmap, stretched or tiled over the bounds.
	/// </summary>
	[Serializable]
	public class NImageFillStyle : NFillStyle
	{
		public NImageFillStyle()
		{
			m_Alpha = 255;
		}

		public NImageFillStyle(string fileName) : this()
		{
			m_sFileName = fileName;
		}

		public NImageFillStyle(Bitmap bitmap) : this(bitmap, 255)
		{
		}

		public NImageFillStyle(Bitmap bitmap, byte alpha)
		{
			m_Bitmap = bitmap;
			m_Alpha = alpha;
		}

		public string FileName
		{
			get { return m_sFileName; }
		}

		/// <summary>
		/// The picture; loaded from the file on first use. Null when there is none or the file can't be read.
		/// </summary>
		public Bitmap Bitmap
		{
			get
			{
				if (m_Bitmap == null && !string.IsNullOrEmpty(m_sFileName))
				{
					try
					{
						m_Bitmap = new Bitmap(m_sFileName);
					}
					catch (Exception)
					{
						m_sFileName = null;
					}
				}
				return m_Bitmap;
			}
		}

		public byte Alpha
		{
			get { return m_Alpha; }
		}

		/// <summary>
		/// 0 percent is opaque, 100 fully transparent.
		/// </summary>
		public void SetTransparencyPercent(int percent)
		{
			m_Alpha = (byte)(255 - Math.Max(0, Math.Min(100, percent)) * 255 / 100);
		}

		public override bool IsTransparent()
		{
			return m_Alpha == 0 || Bitmap == null;
		}

		public override Brush CreateBrush(RectangleF bounds)
		{
			Bitmap bitmap = Bitmap;
			if (bitmap == null || bounds.Width < 1 || bounds.Height < 1)
			{
				return new SolidBrush(Color.Transparent);
			}
			ImageAttributes attributes = new ImageAttributes();
			ColorMatrix matrix = new ColorMatrix();
			matrix.Matrix33 = m_Alpha / 255f;
			attributes.SetColorMatrix(matrix);
			TextureBrush brush = new TextureBrush(bitmap, new Rectangle(Point.Empty, bitmap.Size), attributes);
			brush.TranslateTransform(bounds.X, bounds.Y);
			if (TextureMappingStyle.Mapping == TextureMapping.Stretch)
			{
				brush.ScaleTransform(bounds.Width / bitmap.Width, bounds.Height / bitmap.Height);
			}
			return brush;
		}

		public override void Dispose()
		{
			// Only a picture loaded from the file is the style's own.
			if (m_Bitmap != null && !string.IsNullOrEmpty(m_sFileName))
			{
				m_Bitmap.Dispose();
				m_Bitmap = null;
			}
		}

		string m_sFileName;
		Bitmap m_Bitmap;
		byte m_Alpha;
	}

	/// <summary>
	/// A light spot of an advanced gradient: position and angle in percent of the bounds and degrees,
	/// intensity in percent.
	/// </summary>
	[Serializable]
	public class NAdvancedGradientPoint
	{
		public NAdvancedGradientPoint() : this(Color.White, 50f, 50f, 0f, 50f, AGPointShape.Circle)
		{
		}

		public NAdvancedGradientPoint(Color color, float x, float y, float angle, float intensity, AGPointShape shape)
		{
			Color = color;
			X = x;
			Y = y;
			Angle = angle;
			Intensity = intensity;
			Shape = shape;
		}

		public Color Color { get; set; }
		public float X { get; set; }
		public float Y { get; set; }
		public float Angle { get; set; }
		public float Intensity { get; set; }
		public AGPointShape Shape { get; set; }

		public override bool Equals(object obj)
		{
			NAdvancedGradientPoint point = obj as NAdvancedGradientPoint;
			return point != null && point.Color.ToArgb() == Color.ToArgb() && point.X == X && point.Y == Y && point.Angle == Angle
				&& point.Intensity == Intensity && point.Shape == Shape;
		}

		public override int GetHashCode()
		{
			return Color.ToArgb() ^ X.GetHashCode() ^ Y.GetHashCode();
		}
	}

	/// <summary>
	/// A background colour lit by a number of coloured spots.
	/// </summary>
	[Serializable]
	public class NAdvancedGradientFillStyle : NFillStyle
	{
		public NAdvancedGradientFillStyle()
		{
			m_BackgroundColor = Color.Black;
			m_Points = new ArrayList();
		}

		/// <summary>
		/// One of the predefined gradients: the scheme gives the colours, the index (0..14) where the spots sit.
		/// </summary>
		public NAdvancedGradientFillStyle(AdvancedGradientScheme scheme, int index) : this()
		{
			Color[] colors = SchemeColors(scheme);
			m_BackgroundColor = colors[0];
			int spots = 1 + index % 3;
			for (int i = 0; i < spots; i++)
			{
				float x = 15f + ((index * 37 + i * 41) % 71);
				float y = 15f + ((index * 53 + i * 29) % 71);
				m_Points.Add(new NAdvancedGradientPoint(colors[1 + i % (colors.Length - 1)], x, y, index * 24f, 40f + 10f * (index % 4), (AGPointShape)(index / 5 % 3)));
			}
		}

		public Color BackgroundColor
		{
			get { return m_BackgroundColor; }
			set { m_BackgroundColor = value; }
		}

		public ArrayList Points
		{
			get { return m_Points; }
		}

		public override bool IsTransparent()
		{
			return false;
		}

		public override Brush CreateBrush(RectangleF bounds)
		{
			int width = Math.Max((int)Math.Ceiling(bounds.Width), 1);
			int height = Math.Max((int)Math.Ceiling(bounds.Height), 1);
			using (Bitmap bitmap = new Bitmap(width, height, PixelFormat.Format32bppArgb))
			{
				using (Graphics graphics = Graphics.FromImage(bitmap))
				{
					graphics.Clear(m_BackgroundColor);
					foreach (NAdvancedGradientPoint point in m_Points)
					{
						PaintPoint(graphics, point, width, height);
					}
				}
				TextureBrush brush = new TextureBrush(bitmap);
				brush.TranslateTransform(bounds.X, bounds.Y);
				return brush;
			}
		}

		static void PaintPoint(Graphics graphics, NAdvancedGradientPoint point, int width, int height)
		{
			PointF center = new PointF(point.X * width / 100f, point.Y * height / 100f);
			float radius = Math.Max(width, height) * Math.Max(point.Intensity, 1f) / 100f;
			using (GraphicsPath path = new GraphicsPath())
			{
				switch (point.Shape)
				{
					case AGPointShape.Line:
						path.AddRectangle(new RectangleF(center.X - radius * 2, center.Y - radius / 3, radius * 4, radius * 2 / 3));
						break;
					case AGPointShape.Rectangle:
						path.AddRectangle(new RectangleF(center.X - radius, center.Y - radius, radius * 2, radius * 2));
						break;
					default:
						path.AddEllipse(center.X - radius, center.Y - radius, radius * 2, radius * 2);
						break;
				}
				using (Matrix matrix = new Matrix())
				{
					matrix.RotateAt(-point.Angle, center);
					path.Transform(matrix);
				}
				using (PathGradientBrush brush = new PathGradientBrush(path))
				{
					brush.CenterPoint = center;
					brush.CenterColor = point.Color;
					brush.SurroundColors = new Color[] { Color.FromArgb(0, point.Color) };
					graphics.FillPath(brush, path);
				}
			}
		}

		public override bool Equals(object obj)
		{
			NAdvancedGradientFillStyle style = obj as NAdvancedGradientFillStyle;
			if (style == null || style.m_BackgroundColor.ToArgb() != m_BackgroundColor.ToArgb() || style.m_Points.Count != m_Points.Count)
			{
				return false;
			}
			for (int i = 0; i < m_Points.Count; i++)
			{
				if (!m_Points[i].Equals(style.m_Points[i]))
				{
					return false;
				}
			}
			return true;
		}

		public override int GetHashCode()
		{
			return m_BackgroundColor.ToArgb() ^ m_Points.Count;
		}

		static Color[] SchemeColors(AdvancedGradientScheme scheme)
		{
			switch (scheme)
			{
				case AdvancedGradientScheme.WhiteOnBlack: return new Color[] { Color.Black, Color.White };
				case AdvancedGradientScheme.WhiteOnRed: return new Color[] { Color.DarkRed, Color.White };
				case AdvancedGradientScheme.WhiteOnGreen: return new Color[] { Color.DarkGreen, Color.White };
				case AdvancedGradientScheme.WhiteOnBlue: return new Color[] { Color.DarkBlue, Color.White };
				case AdvancedGradientScheme.Red: return new Color[] { Color.Maroon, Color.Red, Color.Salmon };
				case AdvancedGradientScheme.Green: return new Color[] { Color.DarkGreen, Color.Lime, Color.PaleGreen };
				case AdvancedGradientScheme.Blue: return new Color[] { Color.Navy, Color.Blue, Color.LightSkyBlue };
				case AdvancedGradientScheme.Sunset: return new Color[] { Color.Indigo, Color.OrangeRed, Color.Gold };
				case AdvancedGradientScheme.NightFall1:
				case AdvancedGradientScheme.NightFall2: return new Color[] { Color.MidnightBlue, Color.SlateBlue, Color.Lavender };
				case AdvancedGradientScheme.Ocean1:
				case AdvancedGradientScheme.Ocean2:
				case AdvancedGradientScheme.Ocean3:
				case AdvancedGradientScheme.Ocean4: return new Color[] { Color.DarkSlateBlue, Color.DeepSkyBlue, Color.Aquamarine };
				case AdvancedGradientScheme.CalmWater1:
				case AdvancedGradientScheme.CalmWater2: return new Color[] { Color.SteelBlue, Color.PowderBlue, Color.White };
				case AdvancedGradientScheme.Desert1:
				case AdvancedGradientScheme.Desert2: return new Color[] { Color.SaddleBrown, Color.SandyBrown, Color.Wheat };
				case AdvancedGradientScheme.Fire1:
				case AdvancedGradientScheme.Fire2: return new Color[] { Color.DarkRed, Color.OrangeRed, Color.Yellow };
				case AdvancedGradientScheme.Fog1:
				case AdvancedGradientScheme.Fog2: return new Color[] { Color.DimGray, Color.Gainsboro, Color.White };
				default: return new Color[] { Color.FromArgb(64, 16, 0), Color.Sienna, Color.BurlyWood };
			}
		}

		Color m_BackgroundColor;
		ArrayList m_Points;
	}

	[Serializable]
	public class NShadowStyle : NAppearanceStyle
	{
		public NShadowStyle() : this(ShadowType.None, Color.FromArgb(128, Color.Black), new NPoint(2, 2), 1f, new NLength(5, NGraphicsUnit.Point))
		{
		}

		public NShadowStyle(ShadowType type, Color color, NPoint offset, float scale, NLength fadeLength)
		{
			m_nType = type;
			m_Color = color;
			m_Offset = offset;
			m_fScale = scale;
			m_FadeLength = fadeLength;
		}

		public ShadowType Type
		{
			get { return m_nType; }
		}

		public Color Color
		{
			get { return m_Color; }
		}

		public NPoint Offset
		{
			get { return m_Offset; }
		}

		public float Scale
		{
			get { return m_fScale; }
		}

		public NLength FadeLength
		{
			get { return m_FadeLength; }
		}

		/// <summary>
		/// The area the shadow of a shape with the given bounds covers: the bounds scaled about their
		/// centre, moved by the offset and, for the blurred types, grown by the fade length.
		/// </summary>
		public RectangleF GetPaintableRect(RectangleF bounds, NLengthConverter converter)
		{
			if (m_nType == ShadowType.None)
			{
				return bounds;
			}
			NLength x = m_Offset.X, y = m_Offset.Y;
			RectangleF rect = new RectangleF(bounds.X + bounds.Width * (1 - m_fScale) / 2 + converter.ConvertNLengthToLength(ref x),
				bounds.Y + bounds.Height * (1 - m_fScale) / 2 + converter.ConvertNLengthToLength(ref y),
				bounds.Width * m_fScale, bounds.Height * m_fScale);
			if (m_nType != ShadowType.Solid)
			{
				float fade = converter.ConvertNLengthToLength(ref m_FadeLength);
				rect.Inflate(fade, fade);
			}
			return rect;
		}

		/// <summary>
		/// Paints the shadow of a shape with the given bounds: a solid shadow in one go, a blurred one as
		/// rings that fade towards the edge.
		/// </summary>
		public void Paint(Graphics graphics, RectangleF bounds, NLengthConverter converter)
		{
			if (m_nType == ShadowType.None)
			{
				return;
			}
			RectangleF rect = GetPaintableRect(bounds, converter);
			if (m_nType == ShadowType.Solid)
			{
				using (Brush brush = new SolidBrush(m_Color))
				{
					graphics.FillRectangle(brush, rect);
				}
				return;
			}
			float fade = converter.ConvertNLengthToLength(ref m_FadeLength);
			// Every blurred type (LinearBlur, RadialBlur, GaussianBlur) is painted the same way in
			// this stub: up to 16 stacked rectangles, each with 1/steps of the colour's alpha,
			// shrunk by fade/steps per ring. For example, a 5-pixel fade with alpha 128 gives 5
			// rings of alpha 25 each, and the centre builds up to about 125. Nevron draws the
			// three blur types differently.
			int steps = Math.Max(1, Math.Min(16, (int)fade));
			for (int i = 0; i < steps; i++)
			{
				using (Brush brush = new SolidBrush(Color.FromArgb(m_Color.A / steps, m_Color)))
				{
					graphics.FillRectangle(brush, rect);
				}
				rect.Inflate(-fade / steps, -fade / steps);
			}
		}

		protected internal override void PaintPreview(Graphics graphics, Rectangle bounds)
		{
			RectangleF shape = RectangleF.Inflate(bounds, -bounds.Width / 4f, -bounds.Height / 4f);
			Paint(graphics, shape, new NLengthConverter(new NResolution(graphics.DpiX, graphics.DpiY)));
			graphics.FillRectangle(Brushes.White, shape);
		}

		public Color m_Color;
		public ShadowType m_nType;
		NPoint m_Offset;
		float m_fScale;
		NLength m_FadeLength;
	}
}

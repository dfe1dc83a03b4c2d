// Stands in for the style objects of the outside Nevron.GraphicsCore library: fill, colour fill,
// stroke, font and text styles (plain data that the drawing device reads).
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Imaging;
using Nevron.Utility;

namespace Nevron.GraphicsCore
{
	[Serializable]
	public abstract class NFillStyle : NAppearanceStyle, IDisposable
	{
		protected NFillStyle()
		{
			m_MaterialStyle = new NMaterialStyle();
			m_ImageFiltersStyle = new NImageFiltersStyle();
			m_TextureMappingStyle = new NTextureMappingStyle();
		}

		public NMaterialStyle MaterialStyle
		{
			get { return m_MaterialStyle; }
			set { m_MaterialStyle = value; }
		}

		public NImageFiltersStyle ImageFiltersStyle
		{
			get { return m_ImageFiltersStyle; }
			set { m_ImageFiltersStyle = value; }
		}

		public NTextureMappingStyle TextureMappingStyle
		{
			get { return m_TextureMappingStyle; }
			set { m_TextureMappingStyle = value; }
		}

		public abstract bool IsTransparent();

		/// <summary>
		/// A brush that paints the fill laid out over the bounds.
		/// </summary>
		public abstract Brush CreateBrush(RectangleF bounds);

		public Bitmap GetBitmap(Size size, PixelFormat pixelFormat)
		{
			Bitmap bitmap = new Bitmap(Math.Max(size.Width, 1), Math.Max(size.Height, 1), pixelFormat);
			using (Graphics graphics = Graphics.FromImage(bitmap))
			{
				PaintPreview(graphics, new Rectangle(Point.Empty, bitmap.Size));
			}
			return bitmap;
		}

		protected internal override void PaintPreview(Graphics graphics, Rectangle bounds)
		{
			using (Brush brush = CreateBrush(bounds))
			{
				graphics.FillRectangle(brush, bounds);
			}
		}

		public virtual void Dispose()
		{
		}

		NMaterialStyle m_MaterialStyle;
		NImageFiltersStyle m_ImageFiltersStyle;
		NTextureMappingStyle m_TextureMappingStyle;
	}

	[Serializable]
	public class NColorFillStyle : NFillStyle
	{
		public NColorFillStyle() : this(Color.White)
		{
		}

		public NColorFillStyle(Color color)
		{
			MaterialStyle.Ambient = new NColorValue(color);
			MaterialStyle.Diffuse = new NColorValue(color);
		}

		/// <summary>
		/// The diffuse colour of the fill's material.
		/// </summary>
		public Color Color
		{
			get { return MaterialStyle.Diffuse.Color; }
		}

		public override bool IsTransparent()
		{
			return Color.A == 0;
		}

		public override Brush CreateBrush(RectangleF bounds)
		{
			return new SolidBrush(Color);
		}
	}

	[Serializable]
	public class NStrokeStyle : NAppearanceStyle
	{
		public NStrokeStyle() : this(1, Color.Black)
		{
		}

		/// <summary>
		/// The width is in pixels.
		/// </summary>
		public NStrokeStyle(float width, Color color)
		{
			m_Width = new NLength(width, NGraphicsUnit.Pixel);
			m_Color = color;
			m_lFactor = 1;
			m_LineJoin = LineJoin.Miter;
			m_DashCap = DashCap.Flat;
			m_lLinePattern = (int)LinePattern.Solid;
		}

		/// <summary>
		/// A pen of the stroke: each set bit of the 16-bit pattern, repeated m_lFactor times, is a drawn
		/// step of the line's width.
		/// </summary>
		public Pen CreatePen(NLengthConverter converter)
		{
			Pen pen = new Pen(m_Color, converter.ConvertNLengthToLength(ref m_Width));
			pen.LineJoin = m_LineJoin;
			pen.DashCap = m_DashCap;
			float[] pattern = LinePatternToDashes((ushort)m_lLinePattern, Math.Max((int)m_lFactor, 1));
			if (pattern != null)
			{
				pen.DashPattern = pattern;
			}
			return pen;
		}

		protected internal override void PaintPreview(Graphics graphics, Rectangle bounds)
		{
			using (Pen pen = CreatePen(new NLengthConverter(new NResolution(graphics.DpiX, graphics.DpiY))))
			{
				float y = bounds.Top + bounds.Height / 2f;
				graphics.DrawLine(pen, bounds.Left + 2, y, bounds.Right - 2, y);
			}
		}

		/// <summary>
		/// Dash and gap lengths of the pattern, starting with a dash; null for a solid line.
		/// </summary>
		static float[] LinePatternToDashes(ushort pattern, int factor)
		{
			if (pattern == 0xFFFF || pattern == 0)
			{
				return null;
			}
			// Rotate so that the pattern starts with a set bit after a clear one.
			int start = 0;
			while (((pattern >> start) & 1) == 0 || ((pattern >> ((start + 15) % 16)) & 1) == 1)
			{
				start++;
			}
			System.Collections.Generic.List<float> dashes = new System.Collections.Generic.List<float>();
			int run = 0;
			bool on = true;
			for (int i = 0; i < 16; i++)
			{
				bool bit = ((pattern >> ((start + i) % 16)) & 1) == 1;
				if (bit != on)
				{
					dashes.Add(run * factor);
					run = 0;
					on = bit;
				}
				run++;
			}
			dashes.Add(run * factor);
			return dashes.ToArray();
		}

		public NLength m_Width;
		public Color m_Color;
		public ushort m_lFactor;
		public LineJoin m_LineJoin;
		public DashCap m_DashCap;
		public int m_lLinePattern;
	}

	[Serializable]
	public class NFontStyle : NAppearanceStyle
	{
		public NFontStyle()
		{
			m_Name = "Arial";
			m_EmSize = new NLength(9, NGraphicsUnit.Point);
			m_Style = FontStyle.Regular;
		}

		public string Name
		{
			get { return m_Name; }
			set { m_Name = value; }
		}

		public NLength EmSize
		{
			get { return m_EmSize; }
			set { m_EmSize = value; }
		}

		public FontStyle Style
		{
			get { return m_Style; }
			set { m_Style = value; }
		}

		/// <summary>
		/// A font of the style for the converter's resolution.
		/// </summary>
		Font CreateFont(NLengthConverter converter)
		{
			NLength emSize = m_EmSize;
			return new Font(m_Name, Math.Max(converter.ConvertNLengthToLength(ref emSize), 1f), m_Style, GraphicsUnit.Pixel);
		}

		/// <summary>
		/// "Ab" in black, centred.
		/// </summary>
		protected internal override void PaintPreview(Graphics graphics, Rectangle bounds)
		{
			using (Font font = CreateFont(new NLengthConverter(new NResolution(graphics.DpiX, graphics.DpiY))))
			using (StringFormat format = new StringFormat())
			{
				format.Alignment = StringAlignment.Center;
				format.LineAlignment = StringAlignment.Center;
				graphics.DrawString("Ab", font, Brushes.Black, bounds, format);
			}
		}

		string m_Name;
		NLength m_EmSize;
		FontStyle m_Style;
	}

	/// <summary>
	/// Font and fill of drawn text.
	/// </summary>
	[Serializable]
	public class NTextStyle : NAttribute, INAttributeContainer
	{
		public NTextStyle()
		{
			m_FontStyle = new NFontStyle();
			m_FillStyle = new NColorFillStyle(Color.Black);
			m_StringFormatStyle = new NStringFormatStyle();
			m_ShadowStyle = new NShadowStyle();
			m_BackplaneStyle = new NBackplaneStyle();
			m_TabSizeInSpaces = 4;
		}

		public NFontStyle FontStyle
		{
			get { return m_FontStyle; }
			set { m_FontStyle = value; }
		}

		public NStringFormatStyle StringFormatStyle
		{
			get { return m_StringFormatStyle; }
			set { m_StringFormatStyle = value; }
		}

		public NShadowStyle ShadowStyle
		{
			get { return m_ShadowStyle; }
		}

		public NBackplaneStyle BackplaneStyle
		{
			get { return m_BackplaneStyle; }
		}

		/// <summary>
		/// The angle of the text in degrees, counter-clockwise.
		/// </summary>
		public float Orientation
		{
			get { return m_fOrientation; }
			set { m_fOrientation = value; }
		}

		public NPoint Offset
		{
			get { return m_Offset; }
			set { m_Offset = value; }
		}

		public TextFormat TextFormat
		{
			get { return m_TextFormat; }
			set { m_TextFormat = value; }
		}

		public bool ReplaceTabsWithSpaces
		{
			get { return m_bReplaceTabsWithSpaces; }
			set { m_bReplaceTabsWithSpaces = value; }
		}

		public int TabSizeInSpaces
		{
			get { return m_TabSizeInSpaces; }
			set { m_TabSizeInSpaces = value; }
		}

		public INAttribute[] Attributes
		{
			get { return new INAttribute[] { m_FontStyle, m_StringFormatStyle, m_FillStyle, m_ShadowStyle, m_BackplaneStyle }; }
		}

		public void SetAttributeByName(string name, INAttribute attribute)
		{
			switch (name)
			{
				case "FontStyle": m_FontStyle = (NFontStyle)attribute; break;
				case "StringFormatStyle": m_StringFormatStyle = (NStringFormatStyle)attribute; break;
				case "FillStyle": m_FillStyle = (NFillStyle)attribute; break;
				case "ShadowStyle": m_ShadowStyle = (NShadowStyle)attribute; break;
				case "BackplaneStyle": m_BackplaneStyle = (NBackplaneStyle)attribute; break;
			}
		}

		public override void UpdateReferences(INReferenceProvider provider)
		{
			m_Provider = provider;
			NCloneHelper.UpdateReferences(this, provider);
		}

		public override INReferenceProvider GetReferenceProvider()
		{
			return m_Provider;
		}

		public NFillStyle m_FillStyle;
		NFontStyle m_FontStyle;
		NStringFormatStyle m_StringFormatStyle;
		NShadowStyle m_ShadowStyle;
		NBackplaneStyle m_BackplaneStyle;
		float m_fOrientation;
		NPoint m_Offset;
		TextFormat m_TextFormat;
		bool m_bReplaceTabsWithSpaces;
		int m_TabSizeInSpaces;
		[NonSerialized]
		[NReferenceField]
		INReferenceProvider m_Provider;
	}
}

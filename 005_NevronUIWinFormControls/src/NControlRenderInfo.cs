using System;
using System.ComponentModel;
using System.Drawing;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// What a renderer needs to know of a control to draw it: its window (for themed drawing) and its client area.
	/// </summary>
	public class NControlRenderInfo
	{
		internal IntPtr m_hTheme;
		internal Rectangle m_BackgroundBounds;

		[Browsable(false)]
		public IntPtr ControlHandle
		{
			get { return m_hTheme; }
			set { m_hTheme = value; }
		}

		[Browsable(false)]
		public Rectangle ClientRectangle
		{
			get { return m_BackgroundBounds; }
			set { m_BackgroundBounds = value; }
		}

		/// <summary>
		/// Fills the info from the control: the client area lies inside the border.
		/// </summary>
		internal void Update(System.Windows.Forms.Control c, int borderWidth)
		{
			m_hTheme = c.IsHandleCreated ? c.Handle : IntPtr.Zero;
			m_BackgroundBounds = Rectangle.Inflate(new Rectangle(Point.Empty, c.Size), -borderWidth, -borderWidth);
		}
	}

	/// <summary>
	/// The render info of a control that draws its own border (INControlBorderProvider).
	/// </summary>
	public class NControlBorderProviderRenderInfo : NControlRenderInfo
	{
		internal Rectangle m_RawBorderBounds;
		internal Color m_BorderFillColor;
		internal BorderStyle3D m_Style;

		[Browsable(false)]
		public Color BorderColor
		{
			get { return m_BorderFillColor; }
			set { m_BorderFillColor = value; }
		}

		[Browsable(false)]
		public BorderStyle3D BorderStyle
		{
			get { return m_Style; }
			set { m_Style = value; }
		}

		/// <summary>
		/// Fills the info from the provider: its border style (Default resolved), colour and bounds.
		/// </summary>
		internal void Update(INControlBorderProvider provider)
		{
			System.Windows.Forms.Control c = (System.Windows.Forms.Control)provider;
			NControlBorder border = provider.Border;
			Update(c, provider.BorderWidth);
			m_RawBorderBounds = new Rectangle(Point.Empty, c.Size);
			m_Style = border.Style == BorderStyle3D.Default ? provider.DefaultBorderStyle : border.Style;
			m_BorderFillColor = border.BaseColor;
		}
	}
}

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// How NUIRenderer.DrawImage draws an image: the part of it (the whole image when empty), the rectangle to
	/// fill, the mode, the opacity and whether in gray scale.
	/// </summary>
	[Serializable]
	public class NDrawImageInfo
	{
		public NDrawImageInfo()
		{
			fAlpha = 1F;
			mode = ImageDrawMode.Normal;
		}

		public void Copy(NDrawImageInfo info)
		{
			img = info.img;
			rDrawRect = info.rDrawRect;
			rSourceRect = info.rSourceRect;
			fAlpha = info.fAlpha;
			bGrayScale = info.bGrayScale;
			mode = info.mode;
		}

		internal Image img;
		internal Rectangle rDrawRect;
		internal Rectangle rSourceRect;
		internal float fAlpha;
		internal bool bGrayScale;
		internal ImageDrawMode mode;
	}
}

using System;
using System.Windows.Forms;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Security.Permissions;
using System.ComponentModel;

using Nevron.Utility;

namespace Nevron.UI.WinForm.Controls
{
	[
	ToolboxBitmap(typeof(NColorPool), "Resources.ToolboxBitmaps.NColorPool.bmp")
	]
	/// <summary>
	/// Displays a color pool that can be managed using a mouse.
	/// </summary>
	[
	Designer(typeof(global::Nevron.UI.WinForm.Controls.Design.NColorPoolDesigner)), 
	]
	[
	LicenseProvider(typeof(NRuntimeLicenseProvider))
	]
	public class NColorPool : Panel
	{
		#region Constructors & Destructor
				/// <summary>
		/// Static constructor.
		/// </summary>
		static NColorPool()
		{
		}
		#endregion

		internal Bitmap		m_Bitmap;
		internal Color		m_Color;
		internal Point		m_Marker;
		internal float		m_Luminance;
		internal float		m_Hue;
		internal float		m_Saturation;

		#region Private Static Fields
		private static object	EventColorChanged = new object();
		#endregion

		#region Events
		/// <summary>
		/// ColorChanged event handler. Occurs when the user changes color of the Image pool.
		/// </summary>
		public event EventHandler ColorChanged
		{
			add
			{
				Events.AddHandler(EventColorChanged, value);
			}
			remove
			{
				Events.RemoveHandler(EventColorChanged, value);
			}
		}
		#endregion
		#region Utilities
		/// <summary>
		/// Overrides ScrollableControl's OnResize method.
		/// </summary>
		/// <param name="e"></param>
		protected override void OnResize(EventArgs e)
		{
			base.OnResize(e);
			// The bitmap holds one sample per client pixel, so it is rebuilt on every resize.
			InitBitmap();
		}
		/// <summary>
		/// Called during layout to set the bounds of the control.
		/// </summary>
		/// <param name="x">The new Left property value of the control.</param>
		/// <param name="y">The new Top property value of the control.</param>
		/// <param name="width">The new Width property value of the control.</param>
		/// <param name="height">The new Height property value of the control.</param>
		/// <param name="specified">A bitwise combination of the BoundsSpecified values.</param>
		protected override void SetBoundsCore(int x,int y,int width,int height,BoundsSpecified specified)
		{
			// Keeps the control at least 50x50 pixels so the field and the 20-pixel marker stay
			// usable.
			width = Math.Max(50,width);
			height = Math.Max(50,height);
			base.SetBoundsCore (x,y,width,height,specified);
		}
		
		/// <summary>
		/// Overrides Dispose to Dispose the internal Bitmap.
		/// </summary>
		/// <param name="disposing"></param>
		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				m_Bitmap.Dispose ();
			}
			base.Dispose (disposing);
		}
		/// <summary>
		/// Overrides OnMouseDown.
		/// </summary>
		/// <param name="e"></param>
		protected override void OnMouseDown(MouseEventArgs e)
		{
			// Only a left-button press or drag picks a colour.
			if (e.Button != MouseButtons.Left) return;
			
			float x = e.X;
			float y = e.Y;
			
			Pick(x,y);
		}
		/// <summary>
		/// Overrides OnMouseMove.
		/// </summary>
		/// <param name="e"></param>
		protected override void OnMouseMove(MouseEventArgs e)
		{
			if (e.Button != MouseButtons.Left) return;
			
			float x = e.X;
			float y = e.Y;
			
			Pick(x,y);
		}
		/// <summary>
		/// Overrides OnPaintBackground.
		/// </summary>
		/// <param name="pevent"></param>
		protected override void OnPaintBackground(PaintEventArgs pevent)
		{
		}
		/// <summary>
		/// Overrides the OnPaint method.
		/// </summary>
		/// <param name="e"></param>
		protected override void OnPaint(PaintEventArgs e)
		{
			Rectangle rect = ClientRectangle;
			
			e.Graphics.DrawImageUnscaled (m_Bitmap,rect);
			
			// The crosshair spans 20x20 around the marker with a 6-pixel gap in the middle so the
			// picked colour stays visible.
			Rectangle cr = new Rectangle(m_Marker.X-10,m_Marker.Y-10,20,20);
			Pen p = new Pen(Color.Black,2);
			e.Graphics.DrawLine(p,cr.Left,cr.Top+10,cr.Left+7,cr.Top+10);
			e.Graphics.DrawLine(p,cr.Left+10,cr.Top,cr.Left+10,cr.Top+7);

			e.Graphics.DrawLine(p,cr.Left+13,cr.Top+10,cr.Right,cr.Top+10);
			e.Graphics.DrawLine(p,cr.Left+10,cr.Top+13,cr.Left+10,cr.Bottom);
			
			p.Dispose ();
		}
		/// <summary>
		/// Called upon ColorChanged.
		/// </summary>
		protected internal virtual void OnColorChanged()
		{
			// Repaints before notifying handlers so the marker is already at its new place when
			// they run.
			Refresh ();
			EventHandler ev = Events[EventColorChanged] as EventHandler;

			if(ev != null)
			{
				ev(this,EventArgs.Empty);
			}
		}
		/// <summary>
		/// Initiates the internal Bitmap object used to display the color pool.
		/// </summary>
		internal void InitBitmap()
		{
			Rectangle cr = ClientRectangle;
			
			if(m_Bitmap != null) m_Bitmap.Dispose();
			m_Bitmap = new Bitmap(cr.Width,cr.Height);

			Graphics g = Graphics.FromImage(m_Bitmap);
			int bpp = NUser32.GetBitsPerPixel ();
			
			// On displays of 8 bits per pixel or fewer each sample is painted as a 4x4 block
			// centred on the pixel so neighbouring blocks overlap, otherwise single pixels are set
			// directly.
			int size = (bpp <= 8) ? 4 : 1;
				
			// Luminance is always 0.5f
			float lum = 0.5f;
			float h =0f,s;
			int x,y;

			float xs = cr.Width, ys = cr.Height;

			SolidBrush br = new SolidBrush(Color.White);
			for(x=0; x<cr.Width; ++x)
			for(y=0; y<cr.Height; ++y)
			{
				// Hue runs left to right from 0 up to just under 1; for a width of 200, x = 50
				// gives h = 0.25.
				h = x; h = h /xs;
				s = y;
				// Saturation runs bottom to top: for a height of 100, y = 0 gives 0.99 and y = 99
				// gives 0, so the top row is the most saturated.
				s = (ys-s-1f)/ys;

				Color color = NColorHelper.HLStoRGB(h, lum, s);

				if(bpp <= 8)
				{
					br.Color = color;
					Rectangle r = new Rectangle(x-size/2,y-size/2,size,size);
					g.FillRectangle(br,r);
				}
				else
				{
					m_Bitmap.SetPixel(x,y,color);
				}
			}
			br.Dispose();
			g.Dispose();

			// Repositions the marker for the current colour on the new bitmap size without raising
			// ColorChanged.
			SetColor(m_Color,false);
		}
		/// <summary>
		/// Makes a color Picking at the given X and Y.
		/// </summary>
		/// <param name="x"></param>
		/// <param name="y"></param>
		internal void Pick(float x,float y)
		{
			float width = ClientRectangle.Width;
			float height = ClientRectangle.Height;
			
			x = Math.Max(0,x);
			x = Math.Min(x,width);
			
			y = Math.Max(0,y);
			y = Math.Min(y,height);
			
			m_Marker.X = (int) x;
			m_Marker.Y = (int) y;
			
			// Unlike the bitmap, the picked values reach exactly 1 at the top and right edges
			// because x and y are clamped to width and height, not width-1 and height-1.
			m_Saturation = (height-y) /height;
			m_Hue =			 x/width;

			// Uses the stored luminance rather than the 0.5 used to draw the field, so the picked
			// colour can be brighter or darker than the pixel under the marker.
			m_Color = NColorHelper.HLStoRGB(m_Hue,m_Luminance,m_Saturation);

			OnColorChanged();
		}
		/// <summary>
		/// Sets a the Color of the pool.
		/// </summary>
		/// <param name="c"></param>
		/// <param name="fireColorChanged"></param>
		internal void SetColor(Color c,bool fireColorChanged)
		{
			// Hue, saturation and luminance are recomputed only when the colour differs from the
			// one built from the stored values, so such a colour keeps them as set instead of
			// round-tripping through RGB.
			if (c != NColorHelper.HLStoRGB(m_Hue,m_Luminance,m_Saturation))
			{
				NColorHelper.ColorToHSL (c,ref m_Hue, ref m_Saturation, ref m_Luminance);
			}
			m_Color = c;

			float width = ClientRectangle.Width;
			float height = ClientRectangle.Height;

			float dx = width * m_Hue; 
			float dy = height * m_Saturation;

			// Mirrors the bitmap's mapping so saturation 1 lands on row 0 and saturation 0 on the
			// bottom row.
			dy = height - dy - 1f;
			// Markers are clamped at 0 only; hue or saturation of 1 can place the marker one pixel
			// past the right or bottom edge.
			m_Marker.X = Math.Max(0, (int)Math.Round(dx));
			m_Marker.Y = Math.Max(0, (int)Math.Round(dy));
			Refresh();

			if(!fireColorChanged)return;

			OnColorChanged();
		}
		#endregion
		#region Properties
		/// <summary>
		/// Gets or sets the current color of the pool.
		/// </summary>
		[Description("Gets or sets the current color of the pool.")]
		[Category("Nevron.ColorPool")]
		public virtual Color Color
		{
			get
			{
				return m_Color;
			}
			set
			{
				// Equal colours are ignored so assigning the current colour raises no event.
				if (NColorHelper.AreEqual (value,m_Color,false))
					return;

				SetColor(value,true);
			}
		}
		/// <summary>
		/// Gets or sets the current hue value of the pool.
		/// </summary>
		[Category("Nevron.ColorPool")]
		[Description("Gets or sets the current hue value of the pool.")]
		public virtual float Hue
		{
			get
			{
				return m_Hue;
			}
			set
			{
				// The equality test runs before clamping, so an out-of-range value that clamps to
				// the current hue still raises ColorChanged.
				if(m_Hue == value)
					return;
                
                // Hue, saturation and luminance are kept within 0 to 1.
                value = Math.Min(1, value);
                value = Math.Max(0, value);

				m_Hue = value;

				Color color = NColorHelper.HLStoRGB(m_Hue,m_Luminance,m_Saturation);
				SetColor(color,true);
			}
		}
		/// <summary>
		/// Gets or sets the current saturation value of the pool.
		/// </summary>
		[Category("Nevron.ColorPool")]
		[Description("Gets or sets the current saturation value of the pool.")]
		public virtual float Saturation
		{
			get
			{
				return m_Saturation;
			}
			set
			{
				if(m_Saturation == value)
					return;

                value = Math.Min(1, value);
                value = Math.Max(0, value);

                m_Saturation = value;

				Color color = NColorHelper.HLStoRGB(m_Hue,m_Luminance,m_Saturation);
				SetColor(color,true);
			}
		}
		
		/// <summary>
		/// Gets or sets the current Luminance value of the pool.
		/// </summary>
		[Description("Gets or sets the current Luminance value of the pool.")]
		[Category("Nevron.ColorPool")]
		public virtual float Luminance
		{
			get
			{
				return m_Luminance;
			}
			set
			{
				if(m_Luminance == value)
					return;

                value = Math.Min(1, value);
                value = Math.Max(0, value);
                
                m_Luminance = value;

				Color color = NColorHelper.HLStoRGB(m_Hue,m_Luminance,m_Saturation);
				SetColor(color,true);
			}
		}
		#endregion
		#region Поддържани стандартни събития и property-та

		#region BackColor ------------------------------------------------
		
		/// <summary>
		/// Gets or sets the background color for the control.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never), Browsable(false)]
		public new Color BackColor
		{
			get
			{
				return base.BackColor;
			}
			set
			{
				base.BackColor = value;
			}
		}
		
		/// <summary>
		/// ShouldSerialize
		/// </summary>
		/// <returns></returns>
		[NObfuscatorVisible(false)]
		private bool ShouldSerializeBackColor() 
		{ 
			return false; 
		}

		#endregion

		#region ForeColor ------------------------------------------------
		
		/// <summary>
		/// Gets or sets the foreground color for the control.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never), Browsable(false)]
		public new Color ForeColor
		{
			get
			{
				return base.ForeColor;
			}
			set
			{
				base.ForeColor = value;
			}
		}
		
		/// <summary>
		/// ShouldSerialize
		/// </summary>
		/// <returns></returns>
		[NObfuscatorVisible(false)]
		private bool ShouldSerializeForeColor() 
		{ 
			return false; 
		}

		#endregion
		#endregion
	}
}

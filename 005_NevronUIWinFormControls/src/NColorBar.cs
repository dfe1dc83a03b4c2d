using System;
using System.Drawing;
using System.Windows.Forms;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Drawing.Drawing2D;

using Nevron.Utility;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// Displays a color bar that can be used to edita a color's Red, Green or Blue component. The control fires ValueChanged event when the user is dragging the thumb.
	/// </summary>
	[Designer(typeof(NColorBarDesigner))]
	[LicenseProvider(typeof(NLicenseProvider))]
	[ToolboxBitmap(typeof(NColorBar), "Resources.ToolboxBitmaps.NColorBar.bmp")]
	public partial class NColorBar : Control
	{
		#region	Constructors
		/// <summary>
		/// Constructs a new instance of the NColorBar class.
		/// </summary>
		public NColorBar()
		{
			LicenseManager.IsValid(GetType());

			SetStyle(ControlStyles.UserPaint, true);
			SetStyle(ControlStyles.DoubleBuffer, true);
			SetStyle(ControlStyles.ResizeRedraw, true);

			ResizeRedraw = true;

			m_Color			= Color.Red;
			m_Mode	  = ColorBarMode.Red;
			// The thumb starts at 5 because a 5-pixel margin keeps it inside the bar, matching
			// SetThumbPos.
			m_ThumbPos  = 5;
			m_Value		  = 0;
			Height		  = 25;
			m_Orientation  = Orientation.Horizontal;

			m_StringFormat	  = new StringFormat();
			m_StringFormat.Alignment = StringAlignment.Center;
			m_StringFormat.LineAlignment = StringAlignment.Center;
		}

		#endregion

		#region Events
		/// <summary>
		/// Occurs when the value has changed.
		/// </summary>
		public event EventHandler ValueChanged
		{
			add{Events.AddHandler(s_ValueChangedEvent, value);}
			remove{Events.RemoveHandler(s_ValueChangedEvent, value);}
		}
		
		#endregion

		#region Overrides
		/// <summary>
		/// Overridden to shape the mouse down.
		/// </summary>
		/// <param name="e">Event arguments.</param>
		protected override void OnMouseDown(MouseEventArgs e)
		{
			Rectangle thumb = GetThumbRect();

			Point pos = new Point(e.X, e.Y);
						
			if(thumb.Contains(pos))
			{
				switch(m_Orientation)
				{
					case Orientation.Horizontal:
						// The offset between the pointer and the thumb is kept so the thumb does
						// not jump to the pointer while it is dragged.
						m_ThumbDelta = e.X - m_ThumbPos;
						break;
					
					case Orientation.Vertical:
						m_ThumbDelta = e.Y - m_ThumbPos;
						break;
				}
				m_bMoving = true;
			}
			else
			{
				// A click on the bar outside the thumb moves the thumb straight to the click point
				// and starts a drag.
				thumb = GetColorRect();

				if(thumb.Contains(pos))
				{
					switch(m_Orientation)
					{
						case Orientation.Horizontal:
							OnThumbMove(pos.X);
							break;
					
						case Orientation.Vertical:
							OnThumbMove(pos.Y);
							break;
					}
				
					m_bMoving = true;
				}
			}
			base.OnMouseDown (e);
		}

		/// <summary>
		/// Overridden to shape the mouse up.
		/// </summary>
		/// <param name="e">Event arguments.</param>
		protected override void OnMouseUp(MouseEventArgs e)
		{
			m_bMoving	  = false;
			m_ThumbDelta = 0;
			base.OnMouseUp (e);
		}
		
		/// <summary>
		/// Overridden to shape the mouse move.
		/// </summary>
		/// <param name="e">Event arguments.</param>
		protected override void OnMouseMove(MouseEventArgs e)
		{
			if(e.Button != MouseButtons.Left)
			{
				base.OnMouseMove (e);
				return;
			}

			if(m_bMoving)
			{
				switch(m_Orientation)
				{
					case Orientation.Horizontal:
					{
						// The stored grab offset is taken off so the thumb keeps its place under
						// the pointer.
						OnThumbMove(e.X - m_ThumbDelta);
						break;
					}
					case Orientation.Vertical:
					{
						OnThumbMove(e.Y - m_ThumbDelta);
						break;
					}
				}

				Refresh();
			}

			base.OnMouseMove (e);
		}

		/// <summary>
		/// Overridden to paint the control.
		/// </summary>
		/// <param name="e">Event arguments.</param>
		protected override void OnPaint(PaintEventArgs e)
		{
			Rectangle r  = GetColorRect();
			Rectangle th = GetThumbRect();

			Rectangle rr;

			if(m_Orientation == Orientation.Horizontal)
			{
				// The filled part ends 4 pixels before the thumb position, at the thumb's left or
				// top edge; for example, ThumbPos 105 fills 101 pixels from r.Left.
				rr = new Rectangle(r.Left, r.Top, m_ThumbPos - 4, r.Height);
			}
			else
			{
				rr = new Rectangle(r.Left, r.Top, r.Width, m_ThumbPos - 4);
			}
				NPalette lp = NControlHelper.GetParentPalette(this);
				SolidBrush b = NUIRenderer.SharedBrush;
				// A control with no parent palette falls back to the global palette.
				if(lp==null)
				{
					lp = NUIManager.m_Palette;
				}
				b.Color = lp.m_ColorTable.m_Control.Color;
			e.Graphics.FillRectangle(b, r);

			DrawColorRect(e.Graphics, rr);
			
			DrawThumb(e.Graphics, th);
			Pen p = NUIRenderer.SharedPen;
			p.Color = lp.m_ColorTable.m_ControlBorder.Color;
			e.Graphics.DrawRectangle(p, r);
		}

		/// <summary>
		/// Overridden to paint the background.
		/// </summary>
		/// <param name="e">Event arguments.</param>
		protected override void OnPaintBackground(PaintEventArgs e)
		{
			if(Parent == null)
			{
				base.OnPaintBackground (e);
				return;
			}

			e.Graphics.Clear(BackColor);
		}

		/// <summary>
		/// Overridden to shape the set bounds rules.
		/// </summary>
		/// <param name="x">New x coordinate in parent's client area.</param>
		/// <param name="y">New y coordinate in parent's client area.</param>
		/// <param name="width">New width.</param>
		/// <param name="height">New height.</param>
		/// <param name="specified">What will change.</param>
		protected override void SetBoundsCore(int x, int y, int width, int height, BoundsSpecified specified)
		{
			switch(m_Orientation)
			{
				case Orientation.Horizontal:
				{
					// Minimum size: 50 along the bar and 20 across it, leaving room for the
					// margins and the thumb.
					if(width < 50) 
						width = 50;

					if(height < 20) 
						height = 20;

					break;
				}

				case Orientation.Vertical:
				{
					if(width < 20) 
						width = 20;

					if(height < 50) 
						height = 50;

					break;
				}
			}

			base.SetBoundsCore (x, y, width, height, specified);

			// The thumb is placed again after every resize, so Value stays the same while the
			// pixel position changes.
			CalculateThumbPosFromValue();
		}
		#endregion

		#region	Methods

		/// <summary>
		/// Called when the ThumbPos is changed.
		/// </summary>
		/// <param name="newPos">New coordinate for the thumb.</param>
		protected virtual void OnThumbMove(int newPos)
		{
			SetThumbPos(newPos);

			Refresh();

			OnValueChanged();
		}

		/// <summary>
		/// Called when the ValueChanged event is fired.
		/// </summary>
		protected virtual void OnValueChanged()
		{
			EventHandler handler = (EventHandler)Events[s_ValueChangedEvent];

			if(handler != null) 
				handler(this, EventArgs.Empty);
		}
				
		/// <summary>
		/// Clamps the thumb to [5, length - 5] and then derives Value from the result.
		/// </summary>
		internal void SetThumbPos(int x)
		{
			if(x < 5) 
				x = 5;

			switch(m_Orientation)
			{
				case Orientation.Horizontal:
					if(x > Width - 5) 
						x = Width - 5;
					break;

				case Orientation.Vertical:
					if(x > Height - 5) 
						x = Height - 5;
					break;
			}

			m_ThumbPos = x;
			SetValue();
		}

		/// <summary>
		/// Maps Value from 0 to 255 onto the span from 5 to length - 5. For Width 265 the scale is
		/// 1 pixel per step, so Value 100 gives ThumbPos 105.
		/// </summary>
		internal void CalculateThumbPosFromValue()
		{
			float cW;
			if(m_Orientation == Orientation.Horizontal)
				cW = Width - 10;
			else
				cW = Height - 10;

			float s = cW / 255;

			int th = (int)Math.Round((double)(m_Value * s));

			m_ThumbPos = th + 5;
		}
		
		/// <summary>
		/// The inverse of CalculateThumbPosFromValue: with Width 265, ThumbPos 105 gives Value 100.
		/// The result is rounded, so a drag lands on whole values.
		/// </summary>
		internal void SetValue()
		{
			float cW;
			if(m_Orientation == Orientation.Horizontal)
				cW = Width - 10;
			else
				cW = Height - 10;

			float s = cW / 255;

			float th = (float)(m_ThumbPos - 5) / s;

			m_Value = (int)Math.Round((double)th);
		}

		/// <summary>
		/// Returns the color rectangle.
		/// </summary>
		protected internal virtual Rectangle GetColorRect()
		{						
			Rectangle r;

			if(m_Orientation == Orientation.Horizontal)
			{
				// The bar is inset 5 pixels at each end. 9 pixels are left below it for the thumb,
				// which is 6 high and starts 1 pixel below the bar.
				r = new Rectangle(5, 0, Width - 10, Height - 9);
			}
			else
			{
				r = new Rectangle(0, 5, Width - 9, Height - 10);
			}

			return r;
		}
		
		/// <summary>
		/// Returns the thumb rectangle.
		/// </summary>
		protected internal virtual Rectangle GetThumbRect()
		{
			Rectangle rect = GetColorRect();

			Rectangle t;
			
			if(m_Orientation == Orientation.Horizontal)
				t = new Rectangle(m_ThumbPos - 4, rect.Bottom + 1, 8, 6);
			else
				t = new Rectangle(rect.Right + 1, m_ThumbPos - 4, 6, 8);

			return t;
		}

		/// <summary>
		/// Draws the color rectangle.
		/// </summary>
		/// <param name="g">GDI+ Graphics object.</param>
		/// <param name="r">Rectangle to fill.</param>
		protected internal virtual void DrawColorRect(Graphics g, Rectangle r)
		{
			SolidBrush b = new SolidBrush(m_Color);

			b.Color = m_Color;

			g.FillRectangle(b, r);

			b.Dispose();
		}
		
		#endregion

		#region Properties
		/// <summary>
		/// Gets or sets the current value. Must be in the interval [0, 255].
		/// </summary>
		[DefaultValue(0)]
		[Category("Nevron.ColorBar")]
		[Description("Gets or sets the current value. Must be in the interval [0, 255].")]
		public int Value
		{
			get
			{
				return m_Value;
			}

			set
			{
				// Values outside [0, 255] are ignored silently, without an exception.
				if(value < 0 || value > 255 || value == m_Value)
					return;
				
				m_Value = value;
				CalculateThumbPosFromValue();
				Refresh();
			}
		}
		
		/// <summary>
		/// Gets or sets the color value this bar will edit.
		/// </summary>
		[DefaultValue(ColorBarMode.Red)]
		[Category("Nevron.ColorBar")]
		[Description("Gets or sets the color value this bar will edit.")]
		public ColorBarMode Mode
		{
			get
			{
				return m_Mode;
			}

			set
			{
				if(m_Mode == value)
					return;
		
				m_Mode = value;

				// Custom mode keeps the current colour. Only the named channels set a fixed
				// colour, and Green uses Lime, which is pure green.
				if(m_Mode == ColorBarMode.Custom)
					return;

				switch(value)
				{
					case ColorBarMode.Red:
						m_Color = Color.Red;
						break;

					case ColorBarMode.Green:
						m_Color = Color.Lime;
						break;

					case ColorBarMode.Blue:
						m_Color = Color.Blue;
						break;
				}

				Refresh();
			}
		}
		
		/// <summary>
		/// Gets or sets the orientation for the color bar.
		/// </summary>
		[DefaultValue(Orientation.Horizontal)]
		[Category("Nevron.ColorBar")]
		[Description("Gets or sets the orientation for the color bar.")]
		public Orientation Orientation
		{
			get
			{
				return m_Orientation;
			}

			set
			{
				if(value == m_Orientation)
					return;

				m_Orientation = value;

				int w = Width;

				// Width and height are swapped so the bar keeps its shape when it turns.
				Width  = Height;
				Height = w;

				CalculateThumbPosFromValue();
				Refresh();
			}
		}

		/// <summary>
		/// Gets or sets the Color that will be displayed by the bar.
		/// </summary>
		[Description("Gets or sets the Color that will be displayed by the bar.")]
		public Color Color
		{
			get
			{
				return m_Color;
			}

			set
			{
				m_Color   = value;
				// Any explicit colour switches the mode to Custom, even when it equals a channel
				// colour.
				m_Mode = ColorBarMode.Custom;
				Refresh();
			}
		}

		[NObfuscatorVisible(false)]
		private bool ShouldSerializeColor()
		{
			// The colour is saved only in Custom mode, because the other modes set it themselves.
			return (m_Mode == ColorBarMode.Custom);
		}

		[EditorBrowsable(EditorBrowsableState.Never)]
		[Browsable(false)]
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

		[NObfuscatorVisible(false)]
		private bool ShouldSerializeBackColor()
		{
			return false;
		}

		[EditorBrowsable(EditorBrowsableState.Never)]
		[Browsable(false)]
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

		[NObfuscatorVisible(false)]
		private bool ShouldSerializeForeColor()
		{
			return false;
		}
		#endregion

		#region Fields

		/// <summary>
		/// The current value.
		/// </summary>
		internal int m_Value;

		/// <summary>
		/// The current orientation of the bar.
		/// </summary>
		internal Orientation m_Orientation;

		/// <summary>
		/// Thumb position in pixels.
		/// </summary>
		internal int m_ThumbPos;

		/// <summary>
		/// Saves a delta between the click point and the top left corner
		/// of the thumb.
		/// </summary>
		internal int m_ThumbDelta;

		/// <summary>
		/// Color in bar.
		/// </summary>
		internal Color m_Color;

		/// <summary>
		/// Is the user currently moving the bar.
		/// </summary>
		internal bool m_bMoving;

		/// <summary>
		/// String format.
		/// </summary>
		internal StringFormat m_StringFormat;

		internal ColorBarMode m_Mode;

		private static readonly object s_ValueChangedEvent = new object();
		#endregion
	}
}

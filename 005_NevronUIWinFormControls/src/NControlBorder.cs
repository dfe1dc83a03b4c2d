/*
 * Holds a control's 3D border settings (style, hover-interactive flag, base colour) and applies
 * them to the window's non-client area. HandleNCCalcSize treats its message as WM_NCCALCSIZE and
 * shrinks the client rectangle by m_BorderWidth on each side. HandleNCPaint then paints the border
 * into the strip this frees. The width follows from the resolved style, where Default takes the
 * provider's DefaultBorderStyle, or Flat when there is no provider. Setting Style or copying
 * settings runs Update, which recomputes the width and asks the INControlBorderProvider to
 * refresh. Without a provider, nothing is painted.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Drawing.Design;
using Nevron.Utility;

namespace Nevron.UI.WinForm.Controls 
{
	[Editor(typeof(NControlBorderTypeEditor), typeof(UITypeEditor))]
	public class NControlBorder : INPropertyPageProvider
	{
		#region Constructors and Destructor
		public NControlBorder()
		{
			m_BorderWidth = 2;
			m_Style = BorderStyle3D.Default;
			m_InteractiveBorder = false;
			m_BaseColor = Color.Empty;
		}

		/// <summary>
		/// If the control does not implement INControlBorderProvider, m_Parent stays null and the
		/// width falls back to 2.
		/// </summary>
		public NControlBorder(Control parent):
			this()
		{
			m_Control = parent;
			m_Parent = parent as INControlBorderProvider;
			m_BorderWidth = m_Parent == null ? 2 : m_Parent.BorderWidth;
		}
		#endregion

		#region INPropertyPageProvider Implementation
		public NPropertyPage PropertyPage
		{
			get
			{
				// A new property page is built on each read and is bound to this instance.
				return new NControlBorderPropertyPage(this);
			}
		}
		#endregion

		#region Methods
		public override string ToString()
		{
			return "Style:" + m_Style + "; Interactive:" + m_InteractiveBorder;
		}

		public void Copy(NControlBorder border)
		{
			NUISystem.CopyFields(border, this);
			// Update re-derives the border width from the copied style and lets the provider
			// refresh.
			Update();
		}

		public void ShowEditor()
		{
			// The editor works on a copy, so cancelling the dialog leaves this instance untouched;
			// settings are copied back only on OK.
			NControlBorder border = new NControlBorder(m_Control);
			border.Copy(this);

			NControlBorderPropertyPage page = new NControlBorderPropertyPage(border);
			NControlBorderEditorForm form = new NControlBorderEditorForm(page);

			if(form.ShowDialog() == DialogResult.OK)
			{
				Copy(border);
				Update();
			}
		}

		/// <summary>
		/// LParam points to NCCALCSIZE_PARAMS, and the first rectangle is the proposed client area.
		/// Shrinking it reserves a frame, so with width 3 a 100x50 window keeps a 94x44 client
		/// area. A width of 0 leaves the default calculation.
		/// </summary>
		internal void HandleNCCalcSize(ref Message m)
		{
			if (m_BorderWidth == 0)
			{
				return;
			}

			unsafe
			{
				NWin32.NCCALCSIZE_PARAMS *pParams = (NWin32.NCCALCSIZE_PARAMS*)m.LParam;

				pParams->rgc1.left += m_BorderWidth;
				pParams->rgc1.right -= m_BorderWidth;
				pParams->rgc1.top += m_BorderWidth;
				pParams->rgc1.bottom -= m_BorderWidth;
			}
		}

		internal void UpdateBorderWidth(BorderStyle3D style)
		{
			// The width comes from the provider when there is one, otherwise from this object's
			// BorderWidth, which resolves the style itself.
			m_BorderWidth = m_Parent == null ? BorderWidth : m_Parent.BorderWidth;
		}

		internal void Update()
		{
			BorderStyle3D style = m_Style;

			// Default is resolved the same way BorderWidth does it, so the two stay consistent.
			if (style == BorderStyle3D.Default) 
			{
				style = m_Parent == null ? 
					BorderStyle3D.Flat : 
					m_Parent.DefaultBorderStyle;
			}
			UpdateBorderWidth(style);

			if (m_Parent != null)
			{
				m_Parent.UpdateBorder();
			}
		}
		
		/// <summary>
		/// Paints into the whole-window DC, so coordinates are relative to the window's top-left
		/// corner rather than the client area.
		/// </summary>
		internal void HandleNCPaint(ref Message m, NControlRenderer renderer, Control parent)
		{
			if (m_Parent == null || m_BorderWidth == 0)
			{
				return;
			}

			IntPtr hdc = NUser32.GetWindowDC(m.HWnd);
			Graphics hdcGraphics = Graphics.FromHdc(hdc);

			//window rect
			Rectangle wndRect = NControlHelper.GetWindowRect(parent);

			//calc client rectangle -> we need hwnd to create this	
			Rectangle clientRect = wndRect;
			clientRect.Inflate(-m_BorderWidth, -m_BorderWidth);

			//create the window region
			IntPtr wndRegion = m.WParam;
			// The region is built from screen coordinates, like the window rectangle, and covers
			// only the area inside the border.
			IntPtr clipRegion = NGdi32.CreateRectRgn(clientRect.Left, clientRect.Top, clientRect.Right, clientRect.Bottom);
	
			// WParam 1 means the whole window needs painting, so the inner region is handed over
			// in the message. Otherwise the existing update region is intersected with it and the
			// temporary region is deleted. Either way, later handling of this message is confined
			// to the area inside the border.
			if (wndRegion == new IntPtr(1))
			{
				m.WParam = clipRegion;
			}
			else
			{
				NGdi32.CombineRgn(wndRegion, wndRegion, clipRegion, 1); //1==RGN_AND
				NGdi32.DeleteObject(clipRegion);
			}

			//draw the border
			Rectangle borderRect = new Rectangle(0, 0, wndRect.Width, wndRect.Height);

			// When the window has both scroll bars, the renderer fills the whole window rectangle
			// first.
			if (NControlHelper.HScroll(parent) && NControlHelper.VScroll(parent))
			{
				renderer.FillBackground(ref m, hdcGraphics, borderRect, parent);
			}

			// adjust the border rectangle to inclide the last pixel line
			borderRect.Width -= 1;
			borderRect.Height -= 1;

			// For borders wider than 2, an inner outline is drawn in the control's back colour at
			// inset t and the rectangle is then restored. With width 3, t is 2.
			int t = m_BorderWidth - 1;

			if (t > 0)
			{
				borderRect.Inflate(-t, -t);
				renderer.m_Pen.Color = parent.BackColor;
				hdcGraphics.DrawRectangle(renderer.m_Pen, borderRect);
				borderRect.Inflate(t, t);
			}

			BorderStyle3D style = m_Style;

			if (style == BorderStyle3D.Default)
			{
				style = m_Parent.DefaultBorderStyle;
			}

			//set border color
			Color baseColor = BaseColor;

			if (m_BaseColor == Color.Empty)
			{
				renderer.m_Pen.Color = renderer.m_Palette.m_ColorTable.m_ControlBorder.Color;
			}
			else
			{
				renderer.m_Pen.Color = m_BaseColor;
			}

			if (m_InteractiveBorder)
			{
				renderer.DrawInteractiveBorder(hdcGraphics, style, borderRect, parent.BackColor,
					baseColor,
					renderer.m_Pen.Color,
					m_Parent.IsBorderHot);
			}
			else
			{
				NUIRenderer.DrawBorder3D(hdcGraphics, borderRect, style, baseColor, renderer.m_Pen.Color);
			}

			// The Graphics object is disposed before the DC it wraps is released.
			hdcGraphics.Dispose();

			//release the device context
			NUser32.ReleaseDC(m.HWnd, hdc);
		}
		#endregion

		#region Properties
		[Category("Nevron.ControlBorder")]
		[Description("Gets or sets the border style to be applied on the control.")]
		[DefaultValue(BorderStyle3D.Default)]
		public BorderStyle3D Style
		{
			get
			{
				return m_Style;
			}
			set
			{ 
				// Setting the same value returns early and skips Update.
				if(value == m_Style)
					return;

				m_Style = value; 
				Update();
			}
		}
		
		[DefaultValue(false)]
		[Category("Nevron.ControlBorder")]
		[Description("Gets or sets a value indicating whether the border will change when the mouse hovers the control.")]
		public bool InteractiveBorder
		{
			get
			{
				return m_InteractiveBorder;
			}
			set
			{ 
				if(m_InteractiveBorder == value)
					return;

				m_InteractiveBorder = value; 
				// Changing only the hover flag leaves the width alone, so it only asks the
				// provider to refresh.
				if (m_Parent != null)
				{
					m_Parent.UpdateBorder();
				}
			}
		}

		[Description("Gets or sets the base Color value to use when drawing 3D border.")]
		[Category("Nevron.ControlBorder")]
		public Color BaseColor
		{
			// Falls back to the provider's default colour and then to SystemColors.Control when no
			// explicit colour is stored.
			get
			{
				if (m_BaseColor != Color.Empty)
					return m_BaseColor;

				if (m_Parent != null)
					return m_Parent.DefaultBaseBorderColor;

				return SystemColors.Control;
			}
			set
			{
				// The comparison is with the resolved colour, so assigning the current fallback
				// keeps m_BaseColor empty and the border keeps following the provider.
				if (value == BaseColor)
				{
					return;
				}

				m_BaseColor = value;
			}
		}

		[NObfuscatorVisible(false)]
		private bool ShouldSerializeBaseColor()
		{
			return m_BaseColor != Color.Empty;
		}

		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[Browsable(false)]
		public INControlBorderProvider Parent
		{
			get
			{
				return m_Parent;
			}
			set
			{
				// A new provider is asked to refresh at once, but m_BorderWidth is not recomputed
				// here.
				m_Parent = value;
				if (m_Parent != null)
				{
					m_Parent.UpdateBorder();
				}
			}
		}

		internal int BorderWidth
		{ 
			get
			{
				BorderStyle3D style = m_Style;

				if (style == BorderStyle3D.Default) 
				{
					style = m_Parent == null ? 
						BorderStyle3D.Flat : 
						m_Parent.DefaultBorderStyle;
				}

				// Maps the resolved style to a pixel width; for example, Sunken gives 3 and
				// RaisedFrame gives 5. Any unlisted style gives 0, which makes both non-client
				// handlers return without doing anything.
				switch(style)
				{
					case BorderStyle3D.Flat:
					case BorderStyle3D.RaisedInner:
					case BorderStyle3D.RaisedOuter:
					case BorderStyle3D.SunkenInner:
					case BorderStyle3D.SunkenOuter:
						return 2;
					case BorderStyle3D.Sunken:
					case BorderStyle3D.Raised:
					case BorderStyle3D.Etched:
					case BorderStyle3D.Bump:
						return 3;
					case BorderStyle3D.RaisedFrame:
						return 5;
					default:
						return 0;
				}
			}
		}
		#endregion

		#region Fields
		/// <summary>
		/// Runtime links to the control and the provider are excluded from serialization along with
		/// the derived width.
		/// </summary>
		[NonSerialized]
		internal int m_BorderWidth; // Width of the border
		[NonSerialized]
		internal INControlBorderProvider m_Parent;
		[NonSerialized]
		internal Control m_Control;

		internal BorderStyle3D m_Style = BorderStyle3D.Default;
		internal bool m_InteractiveBorder = false;
		internal Color m_BaseColor = Color.Empty;
		#endregion
	}
}

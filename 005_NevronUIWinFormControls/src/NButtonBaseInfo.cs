using System;
using System.Drawing;
using System.Windows.Forms;
using System.Drawing.Design;
using System.ComponentModel;

using Nevron.Utility;

namespace Nevron.UI.WinForm.Controls
{
	#region NButtonBaseInfo
	/// <summary>
	/// Provides the common properties of a button
	/// </summary>
	[TypeConverter(typeof(ExpandableObjectConverter))]
	public partial class NButtonBaseInfo
	{
		#region Publics
		/// <summary>
		/// A predefined ContentAlignment value that encodes Left and Anything
		/// </summary>
		public static readonly ContentAlignment AnyLeft;
		
		/// <summary>
		/// A predefined ContentAlignment value that encodes Right and Anything
		/// </summary>
		public static readonly ContentAlignment AnyRight;

		/// <summary>
		/// A predefined ContentAlignment value that encodes Top and Anything
		/// </summary>
		public static readonly ContentAlignment AnyTop;

		/// <summary>
		/// A predefined ContentAlignment value that encodes Bottom and Anything
		/// </summary>
		public static readonly ContentAlignment AnyBottom;
		#endregion

		#region StaticCtor
		/// <summary>
		/// Static constructor; provides predefined ContentAlignment values
		/// </summary>
		static NButtonBaseInfo()
		{
			// Each value ORs the three ContentAlignment flags for one side, so a test such as
			// (align & AnyLeft) != 0 matches TopLeft, MiddleLeft or BottomLeft.
			AnyTop		= ContentAlignment.TopLeft		| ContentAlignment.TopCenter	 | ContentAlignment.TopRight;
			AnyBottom	= ContentAlignment.BottomLeft	| ContentAlignment.BottomCenter | ContentAlignment.BottomRight;
			AnyLeft		= ContentAlignment.TopLeft		| ContentAlignment.MiddleLeft	 | ContentAlignment.BottomLeft;
			AnyRight	= ContentAlignment.TopRight		| ContentAlignment.MiddleRight	 | ContentAlignment.BottomRight;
		}
		#endregion

		#region Overrides

		/// <summary>
		/// Returns a string representation of the information interface
		/// </summary>
		/// <returns></returns>
		public override string ToString()
		{
			return "NButton Properties";
		}
		#endregion

		#region Inner mechanism

		/// <summary>
		/// This operation copies another information interface
		/// </summary>
		/// <param name="info"></param>
		public void Copy(NButtonBaseInfo info)
		{			
			// Only image size and the focus-rect flag are copied; wrapping, offset and state stay
			// as they were.
			m_ImageSize		= info.m_ImageSize;
			m_bshowFocusRect= info.m_bshowFocusRect;
		}
		/// <summary>
		/// Returns the actual image
		/// </summary>
		/// <returns></returns>
		internal Image GetImage()
		{
			// initialize a standard Image object
			Image image = null;

			// image assigned directly
			if(m_Parent.Image != null)
			{
				// retrieve image
				image = m_Parent.Image;
			}
			else
			{
				// image drawn from imagelist
				if(m_Parent.ImageList != null)
				{
					// retrieve that specific image from imagelist of an INImageListProvider
					ImageList imgList	= m_Parent.ImageList;
					// The explicit Image takes precedence; an index outside 0..Count-1 yields no
					// image.
					int iIndex			= m_Parent.ImageIndex;

					// ensure image existence
					if(iIndex > -1 && iIndex < imgList.Images.Count)
					{
						// retrieve image
						image = imgList.Images[iIndex];
					}
					else
					{
						// image invalid
						image = null;
					}
				}
				else
				{
					image = null;
				}
			}
			
			// return
			return image;
		}
		/// <summary>
		/// Measures label layout
		/// </summary>
		protected internal virtual void Measure()
		{
			// ensure INRendererProvider existence
			if(!(m_Parent is INRendererProvider))
			{
				// Measuring needs the renderer's StringFormat; without one, m_Dimension keeps its
				// previous value.
				return;
			}

			// ensure renderer provider existence
			NUIRenderer renderer = ((INRendererProvider)m_Parent).Renderer;

			if(renderer == null)
			{
				return;
			}

			// create a graphics object from the parent
			Graphics g = m_Parent.CreateGraphics();

			// eventually, refresh bounds
			if(m_bWrapText)
			{
				// get the paint rect
				Rectangle paint = this.GetPaintRect();

				// calculate the label measures using the control font
				m_Dimension = Size.Ceiling(g.MeasureString(m_Parent.Text, 
															m_Parent.Font, 
															paint.Width, 
															renderer.StringFormat));
			}
			else
			{
				// With wrapping, the width is limited to the paint rect and fractional sizes round
				// up, e.g. 41.3 x 13.6 becomes 42 x 14.
				m_Dimension = NUIRenderer.MeasureText(g,
													  m_Parent.Text, 
													  m_Parent.Font, 
													  renderer.StringFormat);
			}

			// release resources
			g.Dispose();
		}
		/// <summary>
		/// Fits the rect to the paint rect
		/// </summary>
		/// <param name="r"></param>
		/// <param name="paint"></param>
		protected internal virtual void FitRect(ref Rectangle r, Rectangle paint)
		{
			// The origin is moved inside the paint rect and the size is limited to the paint size;
			// e.g. paint (4,4,92,22) and r (-10,8,120,14) give (4,8,92,14).
			r.X = Math.Max(r.Left, paint.Left );
			r.Y = Math.Max(r.Top, paint.Top );

			r.Width = Math.Min(paint.Width, r.Width);
			r.Height = Math.Min(paint.Height, r.Height);
		}
		/// <summary>
		/// Returns the text border
		/// </summary>
		/// <returns></returns>
		protected internal virtual Rectangle GetPaintRect()
		{
			// fast get client rectangle
			Rectangle strBorder = m_Parent.ClientRectangle;

			// adjust well
			strBorder.Inflate(-m_Offset, -m_Offset);

			// return value
			return strBorder;
		}
		/// <summary>
		/// Returns the image border
		/// </summary>
		/// <returns></returns>
		protected internal virtual Rectangle GetImageRect()
		{
			// Base info has no layout; NButtonInfo overrides this method.
			return Rectangle.Empty;
		}
		/// <summary>
		/// Returns the string border
		/// </summary>
		/// <returns></returns>
		protected internal virtual Rectangle GetTextRect()
		{
			return Rectangle.Empty;
		}

		/// <summary>
		/// Returns the check rect
		/// </summary>
		/// <returns></returns>
		protected internal virtual Rectangle GetCheckRect()
		{
			return Rectangle.Empty;
		}

		/// <summary>
		/// Returns the check rect in large right-to-left mode
		/// </summary>
		/// <returns></returns>
		protected internal virtual Rectangle GetCheckRectRightToLeft()
		{
			return Rectangle.Empty;
		}
		/// <summary>
		/// Draws the check mark using a application custom theme.
		/// </summary>
		/// <param name="g"></param>
		protected internal virtual void DrawThemeCheckMark(Graphics g)
		{
		}

		
		/// <summary>
		/// Draws the radio mark using a application custom theme.
		/// </summary>
		/// <param name="g"></param>
		protected internal virtual void DrawThemeRadioMark(Graphics g)
		{
		}

		#endregion
		#region Control Events

		/// <summary>
		/// Handles MouseDown of a button
		/// </summary>
		/// <param name="e"></param>
		protected internal virtual void OnMouseDown(MouseEventArgs e)
		{
			// Only the left button presses the button.
			if(e.Button != MouseButtons.Left)
			{
				return;
			}

			// switch pressed state
			m_bMouseDown = true;

			// change the state to pressed
			SetState(InteractiveState.Pressed);
		}
		
		/// <summary>
		/// Handles MouseMove of a button
		/// </summary>
		/// <param name="e"></param>
		protected internal virtual void OnMouseMove(MouseEventArgs e)
		{
			// Get client cursor
			Point p = m_Parent.PointToClient(Control.MousePosition);

			// no mouse down
			if(!m_bMouseDown)
			{
				// Set state depending on the cursor in or out of client region
				InteractiveState eState = m_Parent.ClientRectangle.Contains(p) ? 
					InteractiveState.Hovered :
					InteractiveState.Default;

				// set the state
				SetState(eState);
			}
			else
			{
				// Set state depending on the cursor in or out of client region
				InteractiveState eState = m_Parent.ClientRectangle.Contains(p) ? 
					InteractiveState.Pressed :
					InteractiveState.Hovered;

				// set the state
				SetState(eState);
			}
		}
		/// <summary>
		/// Handles MouseUp of a button
		/// </summary>
		/// <param name="e"></param>
		protected internal virtual void OnMouseUp(MouseEventArgs e)
		{
			// Mirrors OnMouseDown: other buttons leave the press flag untouched.
			if(e.Button != MouseButtons.Left)
			{
				return;
			}

			// switch pressed state
			m_bMouseDown = false;

			// Get client cursor
			Point p = m_Parent.PointToClient(Control.MousePosition);

			// Set state depending on the cursor in or out of client region
			InteractiveState eState = m_Parent.ClientRectangle.Contains(p) ? 
				InteractiveState.Hovered :
				InteractiveState.Default;

			// set the state
			SetState(eState);
		}
		/// <summary>
		/// Handles MouseEnter of a button
		/// </summary>
		protected internal virtual void OnMouseEnter()
		{
			// set hovered if not mouse down
			if(!m_bMouseDown)
			{
				// While the left button is held, entering or leaving does not change the state, so
				// OnMouseMove alone decides between Pressed and Hovered.
				SetState(InteractiveState.Hovered);
			}
		}
	
		/// <summary>
		/// Handles MouseLeave of a button
		/// </summary>
		protected internal virtual void OnMouseLeave()
		{
			// set hovered if not mouse down
			if(!m_bMouseDown)
			{
				SetState(InteractiveState.Default);
			}
		}
		#endregion
		#region State

		/// <summary>
		/// Sets the state
		/// </summary>
		/// <param name="state"></param>
		protected internal virtual void SetState(InteractiveState state)
		{	
			// same as new state; optimize flickering
			if(m_OldState == state)
			{
				// Skipping equal states avoids a Refresh on every mouse move.
				return;
			}

			// save the state
			m_OldState = state;

			// acknowledge change
			m_Parent.Refresh();
		}
		#endregion

		#region ISerializable
		/// <summary>
		/// True when any serializable info property differs from its default.
		/// </summary>
		internal bool ShouldSerialize()
		{
			// show focus rect
			if(ShouldSerializeShowFocusRect())
			{
				return true;
			}

			// image size
			if(ShouldSerializeImageSize())
			{
				return true;
			}

			// wrapping
			if(m_bWrapText)
			{
				return true;
			}

			// border offset
			if(ShouldSerializeBorderOffset())
			{
				return true;
			}

			// nothing here
			return false;
		}
		#endregion

		#region Properties

		/// <summary>
		/// Sets or gets a value indicating whether the button will display a focus rect when
		/// the button contains focus.
		/// </summary>
		[Description("Gets or sets a value indicating whether the button will display a focus rect when it contains focus.")]
		[NRunTimeBrowsable(true)]
		[Category("Nevron.ButtonProperties")]
		public bool ShowFocusRect
		{
			get
			{
				// return value
				return m_bshowFocusRect;
			}
			set
			{
				// set value
				m_bshowFocusRect = value;

				// refresh owner
				if(m_Parent != null)
				{
					// acknowledge change
					m_Parent.Refresh();
				}
			}
		}

		[NObfuscatorVisible(false)]
		private bool ShouldSerializeShowFocusRect()
		{
			// Compared with the stored default, not a constant.
			return (m_bshowFocusRect != m_bshowFocusRectDefault);
		}

		/// <summary>
		/// Sets or gets a value indicating whether the NButton will support text wrapping.
		/// </summary>
		[Description("Gets or sets a value indicating whether button's text will support wrapping.")]
		[DefaultValue(false)]
		[Category("Nevron.ButtonProperties")]
		public bool WrapText
		{
			get
			{
				// return value
				return m_bWrapText;
			}
			set
			{
				// no change
				if(m_bWrapText == value)
				{
					return;
				}

				// set value
				m_bWrapText = value;

				// refresh owner
				if(m_Parent != null)
				{
					// acknowledge change
					m_Parent.Refresh();
				}
			}
		}
		
		/// <summary>
		/// Sets or gets the image size for the NButton.
		/// </summary>
		[NRunTimeBrowsable(true)]
		[Description("Gets or sets the image size for the NButton.")]
		[Category("Nevron.ButtonProperties")]
		public Size ImageSize
		{
			get
			{
				// return value
				return m_ImageSize;
			}
			set
			{
				// check argument
				if(value.Width < 16 || value.Height < 16)
				{
					// Both sides must be at least 16; e.g. (16, 20) is accepted and (15, 32) is
					// rejected.
					throw new ArgumentException("Minimum ImageSize is (16, 16).");
				}
				
				// set value
				m_ImageSize = value;

				// refresh owner
				this.m_Parent.Refresh();
			}
		}

		/// <summary>
		/// Sets or gets the padding of text from button edges.
		/// </summary>
		[Description("Gets or sets the padding from button edges.")]
		[Category("Nevron.ButtonProperties")]
		public int BorderOffset
		{
			get
			{
				// return offset
				return m_Offset;
			}
			set
			{
				// no change
				if(m_Offset == value)
				{
					// The equality check runs before clamping, so a negative value still gets
					// stored as 0.
					return;
				}

				// no less than zero
				value = Math.Max(0, value);

				// set offset
				m_Offset = value;

				// acknowledge change to offset
				if(m_Parent != null)
				{
					m_Parent.Refresh();
				}
			}
		}

		[NObfuscatorVisible(false)]
		private bool ShouldSerializeBorderOffset()
		{
			// 4 is the offset treated as the default; any other value is serialized.
			return (m_Offset != 4);
		}

		[NObfuscatorVisible(false)]
		private bool ShouldSerializeImageSize()
		{
			// (16, 16) is the default image size and the smallest size the setter allows.
			return (m_ImageSize != new Size(16, 16));
		}

		/// <summary>
		/// Gets the CheckState of the hosting control
		/// </summary>
		internal protected virtual CheckState CheckState
		{
			get
			{
				// Base info reports Indeterminate; derived info types for check controls override
				// this.
				return CheckState.Indeterminate;
			}
		}

		/// <summary>
		/// Gets a value indicating whether the style of the button should offset it's text.
		/// </summary>
		internal protected virtual bool TextOffset
		{
			get
			{
				return false;
			}
		}

		/// <summary>
		/// Gets a value indicating whether the style of the button should highlight it's text.
		/// </summary>
		internal protected virtual bool HighlightText
		{
			get
			{
				return true;
			}
		}
		#endregion
		#region Members
		/// <summary>
		/// Parent ButtonBase control
		/// </summary>
		internal System.Windows.Forms.ButtonBase m_Parent;
		
		/// <summary>
		/// Old state of the owner; optimizes assignments and flickering
		/// </summary>
		internal InteractiveState m_OldState;
		
		/// <summary>
		/// True when the button is the 'EnsureDefault' button; buttons collaborate and one
		/// sets another one as the default button; when the other one looses that state it is
		/// notified via this member.
		/// </summary>
		internal bool m_bEnsureDefault;

		/// <summary>
		/// True when the information belongs to a push button
		/// </summary>
		internal bool m_bPushButton;
		
		/// <summary>
		/// True when the button has been clicked
		/// </summary>
		internal bool m_bMouseDown;
		
		/// <summary>
		/// True when space key has been pressed and up
		/// </summary>
		internal bool m_bSpaceDown;
		
		/// <summary>
		/// Show focus rect if button has focus and faced to the user
		/// </summary>
		internal bool m_bshowFocusRect;

		/// <summary>
		/// Specifies whether the text inside the button will occupy more than one line.
		/// </summary>
		internal bool m_bWrapText;

		/// <summary>
		/// Default value of the show focus rect flag
		/// </summary>
		internal bool m_bshowFocusRectDefault;
		
		/// <summary>
		/// Border offset from button edges; padding
		/// </summary>
		internal int m_Offset;
		
		/// <summary>
		/// Image size for the ClassicButton
		/// </summary>
		internal Size m_ImageSize;
		
		/// <summary>
		/// Size of the string
		/// </summary>
		internal Size m_Dimension;
		#endregion
	}
	#endregion

	/// <summary>
	/// Summary description for NButtonInfo.
	/// </summary>
	/// 
	#region NButtonInfo
	[EditorBrowsable(EditorBrowsableState.Never)]
	internal class NButtonInfo : NButtonBaseInfo
	{
		#region Ctor
		/// <summary>
		/// Instantiates a new instance of NButtonInfo; intializes the parent member.
		/// </summary>
		/// <param name="parent"></param>
		internal NButtonInfo(System.Windows.Forms.ButtonBase parent) : base(parent)
		{
			// Marks this info as belonging to a push button.
			m_bPushButton = true;
		}
		#endregion
		#region Algorithms

		/// <summary>
		/// Gets the text rect
		/// </summary>
		/// <returns></returns>
		protected internal override Rectangle GetTextRect()
		{
			// retrieve paint rect
			Rectangle paintRect = GetPaintRect();
			
			// measure
			Size dimension = m_Dimension;

			// initialize text border
			int x = 0, y = 0;

			// adjust the position
			switch(m_Parent.TextAlign)
			{
				// Centring uses integer division; with paint (4,4,92,22) and text 40x14,
				// MiddleCenter gives x = 4 + 52/2 = 30 and y = 4 + 8/2 = 8.
				case ContentAlignment.BottomCenter:
					// Text wider than the paint rect gives a negative half-difference, e.g. (92 -
					// 120) / 2 = -14; FitRect then pulls x back to the left edge.
					x = paintRect.Left + (paintRect.Width - dimension.Width) / 2;
					y = paintRect.Bottom - dimension.Height;
					break;

				case ContentAlignment.BottomLeft:
					x = paintRect.Left;
					y = paintRect.Bottom - dimension.Height;
					break;

				case ContentAlignment.BottomRight:
					x = paintRect.Right - dimension.Width;
					y = paintRect.Bottom - dimension.Height;
					break;

				case ContentAlignment.MiddleCenter:
					x = paintRect.Left + (paintRect.Width - dimension.Width) / 2;
					y = paintRect.Top + (paintRect.Height - dimension.Height) / 2;
					break;

				case ContentAlignment.MiddleLeft:
					x = paintRect.Left;
					y = paintRect.Top + (paintRect.Height - dimension.Height) / 2;
					break;

				case ContentAlignment.MiddleRight:
					x = paintRect.Right - dimension.Width;
					y = paintRect.Top + (paintRect.Height - dimension.Height) / 2;
					break;
				// Values that are not single ContentAlignment members fall through and leave x and
				// y at 0, before FitRect moves them inside.
				case ContentAlignment.TopCenter:
					x = paintRect.Left + (paintRect.Width - dimension.Width) / 2;
					y = paintRect.Top;
					break;

				case ContentAlignment.TopLeft:
					x = paintRect.Left;
					y = paintRect.Top;
					break;

				case ContentAlignment.TopRight:
					x = paintRect.Right - dimension.Width;
					y = paintRect.Top;
					break;
			};

			// initialize text rect
			Rectangle textRect = new Rectangle(new Point(x, y), dimension);
			// Clamps the text into the padded area, so large text is cut to the paint size.
			FitRect(ref textRect, paintRect);

			return textRect;
		}

		/// <summary>
		/// Gets the image rect
		/// </summary>
		/// <returns></returns>
		protected internal override Rectangle GetImageRect()
		{
			// retrieve paint rect
			Rectangle paintRect = GetPaintRect();
			
			// get dimension
			Size dimension = m_ImageSize;
			
			// initialize Point coordinates
			int x = 0, y = 0;

			// adjust the position
			switch(m_Parent.ImageAlign)
			{
				// Images are placed by m_ImageSize, not by the bitmap's real size; e.g. a 16x16
				// image in paint (4,4,92,22), MiddleCenter, is placed at (42,7).
				case ContentAlignment.BottomCenter:
					x = paintRect.Left + (paintRect.Width - dimension.Width) / 2;
					y = paintRect.Bottom - dimension.Height;
					break;

				case ContentAlignment.BottomLeft:
					x = paintRect.Left;
					y = paintRect.Bottom - dimension.Height;
					break;

				case ContentAlignment.BottomRight:
					x = paintRect.Right - dimension.Width;
					y = paintRect.Bottom - dimension.Height;
					break;

				case ContentAlignment.MiddleCenter:
					x = paintRect.Left + (paintRect.Width - dimension.Width) / 2;
					y = paintRect.Top + (paintRect.Height - dimension.Height) / 2;
					break;

				case ContentAlignment.MiddleLeft:
					x = paintRect.Left;
					y = paintRect.Top + (paintRect.Height - dimension.Height) / 2;
					break;

				case ContentAlignment.MiddleRight:
					x = paintRect.Right - dimension.Width;
					y = paintRect.Top + (paintRect.Height - dimension.Height) / 2;
					break;

				case ContentAlignment.TopCenter:
					x = paintRect.Left + (paintRect.Width - dimension.Width) / 2;
					y = paintRect.Top;
					break;

				case ContentAlignment.TopLeft:
					x = paintRect.Left;
					y = paintRect.Top;
					break;

				case ContentAlignment.TopRight:
					x = paintRect.Right - dimension.Width;
					y = paintRect.Top;
					break;
			};
			
			// instantiate rect
			Rectangle stringBorder = new Rectangle(new Point(x, y), dimension);
			// The image rect is clamped into the padded area the same way as the text rect.
			FitRect(ref stringBorder, paintRect);

			return stringBorder;
		}
		#endregion
	}
	#endregion
}

using System;
using System.Drawing;
using System.Windows.Forms;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Drawing.Design;
using Nevron.Utility;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// This component attempts to duplicate the behaviors seen in a Windows XP
	/// ThemeGroupBox.
	/// </summary>
	[ToolboxBitmap(typeof(NGroupBox), "Resources.ToolboxBitmaps.NGroupBox.bmp")]
    [LicenseProvider(typeof(NUILicenseProvider))]
	public class NGroupBox : GroupBox, INPaletteProvider, INImageListProvider, INUpdateable
	{
		#region Fields

		/// <summary>
		/// Holds the GroupBoxStyle value of the NGroupBox.
		/// </summary>
		[NCloneableField]
		internal GroupBoxStyle m_Style;

		/// <summary>
		/// Holds the text origin of the control.
		/// </summary>
		[NCloneableField]
		internal int m_iTextOrigin;

		/// <summary>
		/// Holds a reference to the text format used to draw the text.
		/// </summary>
		internal StringFormat m_TextFormat;

		/// <summary>
		/// Holds the NPalette that will be used to draw the control.
		/// </summary>
		internal NPalette m_Palette;

		/// <summary>
		/// Specifies the image index from the image list that will be Displayed.
		/// </summary>
		internal int m_iImageIndex;

		/// <summary>
		/// When set transparent, the group box will render the background using
		/// the containers back color.
		/// </summary>
		internal bool m_bTransparentBackground;

		/// <summary>
		/// Holds a reference to the image list that will be used to Display
		/// images.
		/// </summary>
		internal ImageList m_ImageList;                

		/// <summary>
		/// Holds the measured text size.
		/// </summary>
		internal Size m_TextSize;

		/// <summary>
		/// Specifies the color that will be used to draw the text.
		/// </summary>
		internal Color m_TextColor;

		#endregion
    	
		#region Constructors & Destructor

		/// <summary>
		/// Initializes a new instance of the <see cref="NGroupBox"/> class.
		/// </summary>
		public NGroupBox()
		{          
            // Validate license
            LicenseManager.IsValid(this.GetType());

			// We do our own painting
			SetStyle(ControlStyles.UserPaint, true);

			// Support transparent back color
			SetStyle(ControlStyles.SupportsTransparentBackColor, true);

			// Support for redraw with the use of the Invalidate method
			SetStyle(ControlStyles.UserPaint | ControlStyles.DoubleBuffer | ControlStyles.AllPaintingInWmPaint, true);
			SetStyle(ControlStyles.ResizeRedraw, true);

            // Not opaque
            SetStyle(ControlStyles.Opaque, false);

			// The palette is created before ApplyPalette runs, and its change event re-applies it
			// so the text color follows later palette edits.
			m_Palette = new NUIPalette();
			m_Palette.PaletteChanged += new PaletteChangeEventHandler(OnPaletteChanged);
			m_TextColor = m_Palette.m_ColorTable.m_ControlText.Color;
			m_TextFormat = new StringFormat();
			m_TextFormat.Alignment = StringAlignment.Center;
			m_TextFormat.LineAlignment = StringAlignment.Near;
			m_TextFormat.Trimming = StringTrimming.None;
			m_TextFormat.FormatFlags |= StringFormatFlags.NoWrap;
			m_TextFormat.HotkeyPrefix = System.Drawing.Text.HotkeyPrefix.Show;

			// Default left offset in pixels of the caption, or of the image when one is shown.
			m_iTextOrigin = 6;
			m_Style = GroupBoxStyle.LineAtTop;
			m_bTransparentBackground = false;
			m_iImageIndex = -1;

			// Passing null keeps the palette just created and only refreshes the text color and
			// child controls.
			ApplyPalette(null);
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				m_Palette.Dispose();
			}
			base.Dispose(disposing);
		}

		#endregion

		#region Event Overrieds

		protected override void OnPaint(PaintEventArgs e)
		{
			Graphics g = e.Graphics;

			// The caption area is computed first so the border can leave a gap for it and the back
			// color can then cover the line behind it.
			Rectangle imageAndTextRect = GetImageAndTextRect();

			DrawBorder(g, imageAndTextRect);

			// Filling with BackColor hides the part of the top border that runs behind the image
			// and caption.
			NUIRenderer.SharedBrush.Color = BackColor;
			g.FillRectangle(NUIRenderer.SharedBrush, imageAndTextRect);                

			DrawImage(g);
			DrawText(g);
		}

		protected override void OnHandleCreated(System.EventArgs e)
		{
			base.OnHandleCreated (e);

			Measure();
		}

		protected override void OnTextChanged(System.EventArgs e)
		{
			base.OnTextChanged (e);

			Measure();
		}

		protected override void OnFontChanged(System.EventArgs e)
		{
			base.OnFontChanged (e);

			Measure();

			Invalidate();
		}

		protected override void OnParentFontChanged(System.EventArgs e)
		{
			base.OnParentFontChanged (e);

			Measure();

			Invalidate();
		}

		#endregion
        
		#region INUpdateable Implementation

		/// <summary>
        /// INUpdateabe interface implementation.
		/// </summary>
		public void UpdateFrom(object from)
		{
			// Any other type, including null, is rejected before fields are copied.
			if (!(from is NGroupBox))
				throw new ArgumentException("The object to update from should be a NGroupBox!");

            // Copy NCloneable fields
            NUISystem.CopyCloneableFields(from, this);

			// Copy relevant fields
			NGroupBox ccFrom = from as NGroupBox;
            NUISystem.CopyControlValues(ccFrom, this);
            
			// The palette is copied into the existing instance, so this control keeps its own
			// palette object and its event subscription.
			this.Palette.Copy(ccFrom.Palette);
			this.ImageList = ccFrom.ImageList;
			this.ImageIndex = ccFrom.ImageIndex;
		}

		#endregion
        
		#region Properties
		[
		NRunTimeBrowsable(true),
		Category("Nevron.PaletteProvider"), 
		Description("Gets or sets the NPalette used to render the control."),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Content)
		]
		public NPalette Palette
		{
			get
			{
				return m_Palette;
			}
			set
			{
				if (value == null)
					throw new ArgumentException("You may not assign null as Palette.");

				// The new palette takes over the inheritance setting of the one it replaces, so
				// assigning a palette never changes how higher level changes apply.
				value.m_Inheritance = m_Palette.m_Inheritance; // inherit PaletteInheriance value

				m_Palette.PaletteChanged -= new PaletteChangeEventHandler(OnPaletteChanged);
				m_Palette = value;
				m_Palette.PaletteChanged += new PaletteChangeEventHandler(OnPaletteChanged);

                ApplyPalette(null);
			}
		}

		[
		Category("Nevron.PaletteProvider"),
		Description("Gets or sets a value which Palette value will be applied on a higher level Palette change."),
		DefaultValue(PaletteInheritance.All)
		]
		public PaletteInheritance PaletteInheritance
		{
			get
			{
				return m_Palette.m_Inheritance;
			}
			set
			{  
				m_Palette.m_Inheritance = value;
			}
		}

        [NObfuscatorVisible(false)]
        private bool ShouldSerializePalette()
        {
            // Only palettes that report a change from their defaults are written by the designer.
            return m_Palette.ShouldSerialize();
        }

		#endregion

		#region Public Methods

		/// <summary>
		/// Method is implemented in order to abide to the INPaletteProvider interface
		/// Applies the .xp or non .xp palette on the control and notifies all child
		/// controls.
		/// </summary>
		public virtual void ApplyPalette(NPalette palette)
		{
			if (palette != null)
			{
				m_Palette.Copy(palette);
			}

			// With XP themes on, the caption color is read from the theme's group box part instead
			// of the palette.
			if (m_Palette.IsXPThemeEnabled)
			{
				m_TextColor = NUIRenderer.GetThemeColor(this.Handle, "BUTTON", 4, 1, 3803);
			}
			else
			{
				m_TextColor = m_Palette.m_ColorTable.m_ControlText.Color;
			}

			NUIManager.UpdateChildControls(this, m_Palette);

            Invalidate(true);
		}
		#endregion
        
		#region INImageListProvider Implementation
		[
		Category("Nevron.GroupBox"),
		DefaultValue(null),
		Description("Gets or sets the ImageList to use for displaying images.")
		]
		public ImageList ImageList
		{
			get
			{
				return m_ImageList;
			}
			set
			{
				m_ImageList = value;
			}
		}
        
		#endregion
        
		#region Rendering Data Operations
		/// <summary>
		/// Method is used to Display the border around the controls.
		/// </summary>
		protected internal virtual void DrawBorder(Graphics g, Rectangle borderRect)
		{
			// Rect minus top to allow space for drawing text
			Rectangle renderRect = ClientRectangle;
			// Grows the caption area by one pixel on each side so the top line starts clear of the
			// text.
			borderRect.Inflate(1, 1);

			// The top border is moved down in order to split the text in half
			int iVOffset = m_TextSize.Height / 2;
			renderRect.Y += iVOffset;
			// Width and height lose one pixel because the right and bottom edges are drawn inside
			// the client area.
			renderRect.Width -= 1;
			renderRect.Height -= (iVOffset + 1);

			if (m_Palette.m_Scheme == ColorScheme.WindowsDefault)
			{
				// Themes off on the system: a plain etched border is drawn and the palette style
				// is not used.
				if (!m_Palette.m_ThemeEnabled)
				{
					ControlPaint.DrawBorder3D(g, renderRect, Border3DStyle.Etched);
					return;
				}

				// Group box part, normal or disabled state
				int iPart = 4;
				int iState = Enabled ? 1 : 2;

				NUIRenderer.DrawThemeBackground(this.Handle, "BUTTON", g, iPart, iState, renderRect);
				return;
			}

			Color contentColor = m_Palette.m_ColorTable.m_Control.Color;
			Color edgeColor = m_Palette.m_ColorTable.m_BorderLight.Color;

			// Below here only the palette colors are used; with LineAtTop only a line to the right
			// of the caption is drawn, with no side or bottom edges.
			switch (m_Style)
			{
				case GroupBoxStyle.Default:
				{
					BorderStyle3D borderStyle = BorderStyle3D.Flat;

					if (m_Palette.m_Style3D == Style3D.Light3D)
						borderStyle = BorderStyle3D.Etched;

					NUIRenderer.DrawBorder3D(g, renderRect, borderStyle, contentColor, edgeColor);
				}
					break;

				case GroupBoxStyle.LineAtTop:
				{
					switch (m_Palette.m_Style3D)
					{
						case Style3D.Flat:
							NUIRenderer.SharedPen.Color = edgeColor;
							// The line runs from just right of the caption to the control's right
							// edge.
							g.DrawLine(NUIRenderer.SharedPen, borderRect.Right, renderRect.Top, Width, renderRect.Top);
							break;

						case Style3D.Light3D:
							NUIRenderer.SharedPen.Color = ControlPaint.DarkDark(contentColor);
							g.DrawLine(NUIRenderer.SharedPen, borderRect.Right, renderRect.Top, Width, renderRect.Top);

							NUIRenderer.SharedPen.Color = ControlPaint.LightLight(contentColor);
							g.DrawLine(NUIRenderer.SharedPen, borderRect.Right, renderRect.Top + 1, Width, renderRect.Top + 1);
							break;
					}
				}
					break;                            
			}
		}

		/// <summary>
		/// Method is used to Display the image.
		/// </summary>
		protected internal virtual void DrawImage(Graphics g)
		{
			Image image = this.GetImage(); 

			if (image == null)
				return;

			Rectangle imageRect = this.GetImageRect();

			NUIRenderer.DrawImage(g, image, imageRect, !this.Enabled, false);
		}

		/// <summary>
		/// Method is used to Display the text.
		/// </summary>
		protected internal virtual void DrawText(Graphics g)
		{
			Rectangle textRect = GetTextRect();

			NUIRenderer.SharedBrush.Color = m_TextColor;
			g.DrawString(Text, Font, NUIRenderer.SharedBrush, textRect, m_TextFormat);
		}

		/// <summary>
		/// Method is used to get the text size.
		/// </summary>
		protected internal virtual void Measure()
		{
			Graphics g = CreateGraphics();
			// The cached size drives the text, image and border positions, so it must be refreshed
			// whenever the text or font changes.
			this.m_TextSize = NUIRenderer.MeasureText(g, Text, Font, this.m_TextFormat);
			g.Dispose();
		}

		/// <summary>
		/// Method is used to get the rectangle dedicated to the text.
		/// </summary>
		protected internal virtual Rectangle GetTextRect()
		{	
			Size textSize = this.m_TextSize;

			Rectangle imageRect = GetImageRect();
			// With an image, the text starts 2 pixels right of it: origin 6 gives an image at
			// 6..22 and text at x = 24.
			int x = (imageRect == Rectangle.Empty) ? m_iTextOrigin : (imageRect.Right + 2);

			Rectangle textRect = new Rectangle(x, 0, textSize.Width, textSize.Height);
			// The text is cut to leave 4 pixels at the right; on a very narrow control this width
			// can be zero or negative.
			textRect.Width = Math.Min(this.Width - x - 4, textRect.Width);

			return textRect;
		}

		/// <summary>
		/// Method is used to get the rectangle dedicated to the image.
		/// </summary>
		protected internal virtual Rectangle GetImageRect()
		{
			Image image = this.GetImage();

			if (image == null)
				return Rectangle.Empty;
            
			Size textSize = this.m_TextSize;

			// Centers the 16 pixel image on the text line; for text 20 high y = 2, and text
			// shorter than 16 gives y = 0.
			int y = Math.Max(0, (textSize.Height - 16) / 2);

			// Images are always drawn at 16 by 16 whatever the list's image size.
			return new Rectangle(m_iTextOrigin, y, 16, 16);
		}

		/// <summary>
		/// Method is used to get the rectangle dedicated to the image and
		/// the text.
		/// </summary>
		protected internal virtual Rectangle GetImageAndTextRect()
		{
			Rectangle textRect = this.GetTextRect();
			Rectangle imageRect = GetImageRect();
            
			if (imageRect != Rectangle.Empty)
				textRect = Rectangle.Union(textRect, imageRect); 

			return textRect;
		}

		/// <summary>
		/// Method is used to get the image that will be Displayed.
		/// </summary>
		protected internal virtual System.Drawing.Image GetImage()
		{
			if (m_ImageList == null)
				return null;

			// An index outside the list, including the default -1, shows no image.
			if (m_iImageIndex < 0 || m_iImageIndex > m_ImageList.Images.Count - 1)
				return null;

			return m_ImageList.Images[m_iImageIndex];
		}

		#endregion
        
		#region Event Handlers

		protected virtual void OnPaletteChanged(NPalette Palette, PaletteChangeEventArgs e)
		{
			// Change the appearence of the control
			ApplyPalette(null);
		}

		#endregion

		#region GroupBox Properties

		[
		Category("Nevron.GroupBox"),
		Description("Gets or sets the style of the group box."),
		DefaultValue(GroupBoxStyle.LineAtTop)
		]
		public GroupBoxStyle Style
		{
			get
			{
				return m_Style;
			}
			set
			{
				if (m_Style == value)
					return;

				m_Style = value;
				Invalidate(true);
			}
		}

		[
		Category("Nevron.GroupBox"),
		Description("Gets or sets the origin of the text."),
		DefaultValue(6)
		]   
		public int TextOrigin
		{
			get
			{
				return m_iTextOrigin;
			}
			set
			{
				// Negative origins are clamped to zero.
				value = Math.Max(0, value);

				m_iTextOrigin = value;

				Invalidate(true);
			}
		}

		[
		Category("Nevron.GroupBox"),
		Description("Gets or sets a value indicating whether the group box will have a transparent background."),
		DefaultValue(false)
		]   
		public bool TransparentBackground
		{
			get
			{
				return m_bTransparentBackground;
			}
			set
			{
				if (m_bTransparentBackground == value)
					return;

				m_bTransparentBackground = value;

				// Transparent back color is allowed only while the transparent background is on.
				SetStyle(ControlStyles.SupportsTransparentBackColor, m_bTransparentBackground);

				if (m_bTransparentBackground)
				{
					BackColor = Color.Transparent;
				}
				else
				{
					// Turning transparency off takes the parent's color, or the palette control
					// color when there is no parent yet.
					BackColor = (Parent != null) ? Parent.BackColor : m_Palette.m_ColorTable.m_Control.Color;
				}				
			}
		}

		[
		Category("Nevron.GroupBox"),
		NRunTimeBrowsable(true),
		DefaultValue(-1),
		Description("Gets or sets the image index from the imagelist."),
		Editor(typeof(NImageListIndexEditor), typeof(UITypeEditor))
		]
		public int ImageIndex
		{
			get
			{
				return m_iImageIndex;
			}
			set
			{
				if (m_iImageIndex == value)
					return;

				m_iImageIndex = value;

				// Without an image list the index has no visible effect, so no repaint is needed.
				if (m_ImageList != null)
					Invalidate(true);
			}
		}
		#endregion
	}
}

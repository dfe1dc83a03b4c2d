namespace Nevron.UI.WinForm.Controls
{
	using System;
	using System.ComponentModel;
	using System.Drawing;
	using System.Windows.Forms;
	using Nevron.Utility;

	/// <summary>
	/// Represents a windows control that indicates the progress of an operation by animating a set of small squares.
	/// </summary>
	[ToolboxBitmap(typeof(Nevron.UI.WinForm.Controls.NWaitingBar), "Resources.ToolboxBitmaps.NWaitingBar.bmp")]
	[LicenseProvider(typeof(Nevron.UI.WinForm.Controls.NNevronLicenseProvider))]
	[Designer(typeof(Nevron.WinForm.Design.NWaitingBarDesigner))]
	public partial class NWaitingBar : Control, INRendererProvider, INPaletteProvider, INControlBorderProvider
	{
		#region Internal Members
		internal NWaitingBarRenderer m_Renderer;
		internal NWaitingBarRenderInfo m_RenderInfo;
		internal NControlBorder m_Border;
		internal NWaitingBarProperties m_RenderProperties;
		internal bool m_bDisposed;
		internal Timer m_Timer;
		#endregion

		#region Public Methods

		/// <summary>
		/// Contructor.
		/// </summary>
		public NWaitingBar()
		{
			#region License Validation

			// validate the license
			LicenseManager.IsValid(GetType());

			#endregion

			// Properties come first because the timer interval below reads them. Both come from
			// virtual factories, which run before a derived class's constructor body, so overrides
			// must not use that class's fields.
			m_RenderProperties = CreatePropertiesCore();
			m_RenderProperties.PropertyChanged += new PropertyChangedEventHandler(OnPropertiesPropertyChanged);
			m_Renderer = CreateRendererCore();
			m_Renderer.Palette.PaletteChanged += new PaletteChangeEventHandler(OnRendererPaletteChange);

			// User painting with double buffering; ResizeRedraw repaints the whole control on
			// every resize.
			SetStyle(ControlStyles.UserPaint, true);
			SetStyle(ControlStyles.AllPaintingInWmPaint, true);
			SetStyle(ControlStyles.DoubleBuffer, true);
			SetStyle(ControlStyles.ResizeRedraw, true);

			m_Border = new NControlBorder(this);

			m_RenderInfo = new NWaitingBarRenderInfo();
			
			// A Windows Forms timer ticks on the UI thread, so OnTimer can change state and
			// repaint directly. It starts only in BeginWait.
			m_Timer = new Timer();
			m_Timer.Interval = m_RenderProperties.Interval;
			m_Timer.Tick +=new EventHandler(OnTimer);

			// Must follow creation of m_Border, which ApplyPalette updates. A null palette copies
			// nothing and only refreshes.
			ApplyPalette(null);
		}

		/// <summary>
		/// Overrides Dispose(bool)
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			m_bDisposed = true;
			if(disposing)
			{
				if (m_Renderer != null)
					m_Renderer.Dispose();
				if (m_RenderProperties != null)
					m_RenderProperties.Dispose();
				if(m_Timer != null)
					m_Timer.Dispose();
			}

			base.Dispose(disposing);
		}
		/// <summary>
		/// Overrides DefaultSize.
		/// </summary>
		protected override Size DefaultSize
		{
			get
			{
				Size size = Size.Empty;
				// The base Control constructor can ask for DefaultSize before this constructor
				// assigns m_RenderProperties.
				if(m_RenderProperties == null)
					return new Size(160, 24);
				switch (m_RenderProperties.m_Orientation)
				{
					case Orientation.Horizontal:
						size = new Size(160, 24);
						break;

					case Orientation.Vertical:
						size = new Size(24, 160);
						break;
		
				}			

				return size;
			}
		}
	
		/// <summary>
		/// Performs the work of setting the specified bounds of this control.
		/// </summary>
		/// <param name="x">The new Left property value of the control.</param>
		/// <param name="y">The new Top property value of the control.</param>
		/// <param name="width">The new Width property value of the control.</param>
		/// <param name="height">The new Height property value of the control.</param>
		/// <param name="specified">A bitwise combination of the BoundsSpecified values.</param>
		protected override void SetBoundsCore(int x, int y, int width, int height, BoundsSpecified specified)
		{
			Size minSize = this.MinimumSize;

			// Every bounds change is clamped to at least 12 by 12.
			width = Math.Max(width, minSize.Width);
			height = Math.Max(height, minSize.Height);

			base.SetBoundsCore (x, y, width, height, specified);
		}
		/// <summary>
		/// Overrides OnPaint(PaintEventArgs).
		/// </summary>
		protected override	void OnPaint(PaintEventArgs e)
		{
			m_Renderer.DrawWaitingRect(e.Graphics, m_RenderInfo);
		}
		/// <summary>
		/// Overrides OnPaintBackground(PaintEventArgs).
		/// </summary>
		protected override void OnPaintBackground(PaintEventArgs e)
		{
			// The background paint runs before OnPaint in the same paint cycle, so both draw from
			// freshly updated render info.
			UpdateRenderInfo();

			Graphics g = e.Graphics;
			
			m_Renderer.DrawBackground(g, m_RenderInfo);
			

			m_Renderer.DrawBorder(g, m_RenderInfo);
		}
		/// <summary>
		/// Begins waiting.
		/// </summary>
		public virtual void BeginWait()
		{
			m_Timer.Start();
		}
		/// <summary>
		/// Ends waiting.
		/// </summary>
		public virtual void EndWait()
		{
			m_Timer.Stop();
		}

		
		/// <summary>
		/// Minimum size of the control.
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[Browsable(false)]
		public virtual Size MinimumSize
		{
			get
			{
				return new Size(12,12);
			}
			// Assignments are ignored; the minimum size is always 12 by 12.
			set{}
		}


		/// <summary>
		/// Overrident by derived classes to create the NWaitingBarRenderer that will be used to perform rendering operations for the control.
		/// </summary> 
		protected virtual NWaitingBarRenderer CreateRendererCore()
		{
			return new NWaitingBarRenderer();
		}
		/// <summary>
		/// Overriden by derived classes to create the NWaitingBarProperties used by the control.
		/// </summary> 
		protected virtual NWaitingBarProperties CreatePropertiesCore()
		{
			return new NWaitingBarProperties();
		}
		/// <summary>
		/// Called when some of the renderer properties have changed.
		/// </summary>
		protected virtual void OnPropertiesPropertyChanged(object sender, PropertyChangedEventArgs e)
		{
			Rectangle bounds;
			int totalLength;
			switch (e.PropertyName)
			{
				case "Orientation":
					// Swaps width and height, so 160 by 24 becomes 24 by 160.
					this.Size = new Size(Height, Width);
					break;
				case "Interval":
					m_Timer.Interval = m_RenderProperties.Interval;
					break;
				case "Position":
					bounds = m_RenderInfo.ClientRectangle;
					totalLength = m_RenderProperties.m_Orientation == Orientation.Horizontal ? bounds.Width : bounds.Height;

					// Same wrap as OnTimer: a position past the length is pulled back by one
					// length.
					if(m_RenderProperties.m_iWaitPos > totalLength)
						m_RenderProperties.m_iWaitPos -= totalLength;

					break;
			}
			Refresh();
		}
		/// <summary>
		/// Renderer that will be used to perform rendering operations for the control.
		/// You may dynamically exchange the Renderer property with any renderer that derives from the main one. 
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[Browsable(false)]
		public virtual NUIRenderer Renderer
		{
			get { return m_Renderer; }
			set 
			{ 
				// Checked before value.m_Palette is used, so a wrong type fails with an
				// ArgumentException.
				if( ! (value is NWaitingBarRenderer))
					throw new ArgumentException("You may assign only a valid NWaitingBarRenderer to a NWaitingBar.");

				// Copy the old palette to the new renderer
				value.m_Palette.Copy(m_Renderer.m_Palette);

				// Copy the category as it is not copied via the copy method
				value.m_Palette.Inheritance = m_Renderer.m_Palette.Inheritance;

				// Assign the renderer
				m_Renderer = value as NWaitingBarRenderer;

				// Refresh the control
				Refresh();
			}
		}
		#region INPaletteProvider Members

		/// <summary>
		/// The NPalette that will be used during rendering
		/// </summary>
		[Category("Nevron.PaletteProvider"), Description("Gets or sets the NPalette used to render the control.")]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public NPalette Palette
		{
			get
			{ 
				return m_Renderer.Palette;			
			}
			set
			{
				if(value == null)
					throw new ArgumentException("You may not assign null as Palette.");

				// Copy the PaletteInheritance as it is not copied via the main copy method
				value.Inheritance = m_Renderer.Palette.Inheritance;

				// The given palette object is used as is, not copied.
				m_Renderer.m_Palette = value;
				Refresh();
			}
		}
		/// <summary>
		/// Returns true if Palette should be serialized.
		/// </summary>
		/// <returns>Boolean value.</returns> 
		[NObfuscatorVisible(false)]
		private bool ShouldSerializePalette()
		{
			return m_Renderer.m_Palette.ShouldSerialize();
		}
		/// <summary>
		/// Determines which palette values will be applied on a higher level palette change.
		/// </summary>
		[Category("Nevron.PaletteProvider")]
		[DefaultValue(PaletteInheritance.All)]
		[Description("Gets or sets a value which Palette value will be applied on a higher level Palette change.")]
		public PaletteInheritance PaletteInheritance
		{
			get { return m_Renderer.Palette.Inheritance; }
			set { m_Renderer.Palette.Inheritance = value; }
		}
		/// <summary>
		/// Applies the Palette to the control
		/// </summary>
		/// <param name="palette">Palette to copy colors from</param>
		public void ApplyPalette(NPalette palette)
		{
			// A non-null palette is copied in, so later changes to it do not reach this control.
			if (palette != null)
				this.m_Renderer.m_Palette.Copy(palette);
			m_Border.Update();
			Refresh();
		}
		#endregion
		#region INControlBorderProvider Members

		/// <summary>
		/// NBorder object, that is drawing the border around the control
		/// </summary>
		[Category("Nevron.WaitingBar"), Description("Gets the NControlBorder object that manages the border around the control.")]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public NControlBorder Border
		{
			get
			{
				return m_Border;
			}
		}

		/// <summary>
		/// Returns true if Border should be serialized.
		/// </summary>
		/// <returns>Boolean value.</returns> 
		[NObfuscatorVisible(false)]
		private bool ShouldSerializeBorder()
		{
			return NUISystem.ShouldSerializeObject(m_Border);
		}

		/// <summary>
		/// BorderStyle3D that will be used if the border style of the Border property
		/// is BorderStyle3D.Default
		/// </summary>
		[Browsable(false)]
		public BorderStyle3D DefaultBorderStyle
		{
			get
			{
				if(m_Renderer.m_Palette.m_Scheme == ColorScheme.WindowsDefault)
				{
					// The system style gives no border with the themed look and a sunken one
					// without it.
					return m_Renderer.m_Palette.m_ThemeEnabled ? BorderStyle3D.None : BorderStyle3D.Sunken;
				}

				Style3D style = m_Renderer.m_Palette.m_Style3D;
				if (style == Style3D.Light3D)
					return BorderStyle3D.SunkenOuter;
				
				return BorderStyle3D.Flat;
			}
		}
		/// <summary>
		/// Color that will be used to render the border if Border.Style is set to BorderStyle3D.Flat,
		/// and Border.BorderBaseColor is empty
		/// </summary>
		[Browsable(false)]
		public Color DefaultBaseBorderColor
		{
			get
			{
				BorderStyle3D borderStyle = m_Border.m_Style;
				if(borderStyle == BorderStyle3D.Default)						
					borderStyle = DefaultBorderStyle;

				switch (borderStyle)
				{
					case BorderStyle3D.Flat:
						return this.m_Renderer.m_Palette.m_ColorTable.m_Border.Color;

					default:
						return this.m_Renderer.m_Palette.m_ColorTable.m_Control.Color;
				}
			}
		}
		/// <summary>
		/// True if the border will be rendered for Mouse over using ColorTable.ItemMouseOverBrush.
		/// </summary>
		[Browsable(false)]
		[EditorBrowsable(EditorBrowsableState.Never)]
		public bool IsBorderHot
		{
			get
			{
				return false;
			}
		}
		/// <summary>
		/// Width in pixels of the rendered border
		/// </summary>
		[Browsable(false)]
		public int BorderWidth
		{
			get
			{
				if(m_Border == null)
					return 0;

				return m_Border.BorderWidth;
			}
		}
		/// <summary>
		/// Updates the border
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		public void UpdateBorder()
		{
			Refresh();
		}
		#endregion

		private void OnRendererPaletteChange(NPalette Palette, PaletteChangeEventArgs e)
		{
			ApplyPalette(null);
		}
		private void OnTimer(object sender, EventArgs e)
		{
			
			// Advances the block by one step and wraps by one length; with length 100, position 98
			// and step 5 it becomes 103, then 3.
			m_RenderProperties.m_iWaitPos += m_RenderProperties.m_iStep;

			// Reads the bounds from the last paint, so before the first paint the length may still
			// be zero.
			Rectangle bounds = m_RenderInfo.ClientRectangle;
			int totalLength = m_RenderProperties.m_Orientation == Orientation.Horizontal ? bounds.Width : bounds.Height;
			if(m_RenderProperties.m_iWaitPos > totalLength)
				m_RenderProperties.m_iWaitPos -= totalLength;

			// Refresh repaints at once, so each tick is drawn before the next.
			Refresh();
		}
		#region Properties Shadowing
		/// <summary>
		/// Gets or sets the background color of the control.
		/// </summary>
		[Browsable(false)]
		[EditorBrowsable(EditorBrowsableState.Never)]
		public new Color BackColor
		{
			get {return base.BackColor;}
			set {base.BackColor = value;}
		}

		/// <summary>
		/// Returns true if BackColor should be serialized.
		/// </summary>
		/// <returns>Boolean value.</returns> 
		[NObfuscatorVisible(false)]
		private bool ShouldSerializeBackColor()
		{
			// BackColor is hidden and never serialized; colours come from the palette.
			return false;
		}

		/// <summary>
		/// Gets or sets the foreground color of the control.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		[Browsable(false)]
		public new Color ForeColor
		{
			get {return base.ForeColor;}
			set {base.ForeColor = value;}
		}

		/// <summary>
		/// Returns true if ForeColor should be serialized.
		/// </summary>
		/// <returns>Boolean value.</returns> 
		[NObfuscatorVisible(false)]
		private bool ShouldSerializeForeColor()
		{
			return false;
		}
		#endregion
		/// <summary>
		/// Provides NWaitingBar properties.
		/// </summary>
		[Category("Nevron.WaitingBar"), Description("Gets or sets the common NWaitingBar properties.")]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public NWaitingBarProperties Properties
		{
			get { return m_RenderProperties; }
			
			set 
			{ 
				// Returns on the same instance, so the properties in use are never disposed.
				if(value == m_RenderProperties)
					return;
				if(value == null)
					throw new ArgumentException("You may not set null as NWaitingBarProperties.");
				// The previous properties are disposed here, so a caller must not keep using them.
				m_RenderProperties.Dispose();
				m_RenderProperties = value;
				m_RenderProperties.PropertyChanged +=new PropertyChangedEventHandler(OnPropertiesPropertyChanged);
			}
		}
		#region Serialization
		/// <summary>
		/// Returns true if Properties should be serialized.
		/// </summary>
		/// <returns>Boolean value.</returns> 
		[NObfuscatorVisible(false)]
		private bool ShouldSerializeProperties()
		{
			return NUISystem.ShouldSerializeObject(m_RenderProperties);
		}
		#endregion
		#endregion	
	}
}

using System;
using System.ComponentModel; 
using Nevron.Utility; 
using System.Drawing; 
using System.Drawing.Design; 
using System.Windows.Forms;
 
namespace Nevron.UI.WinForm.Controls
{

	#region NProgressBar
	/// <summary>
    /// Represents a Windows progress bar control.
    /// </summary>
	[ToolboxBitmap(typeof(NProgressBar), "Resources.ToolboxBitmaps.NProgressBar.bmp")]
	[LicenseProvider(typeof(NLicenseProvider))]
	[Designer(typeof(NProgressBarDesigner))]
	public partial class NProgressBar : Control, 
		INRendererProvider,
		INPaletteProvider,
		INControlBorderProvider
	{
		#region Fields
		internal NProgressBarRenderer				m_Renderer;
		internal NProgressBarRenderInfo				m_ProgressInfo; 
		internal NControlBorder						m_Border; 
		internal NProgressBarProperties				m_Properties; 	
		internal bool								m_bDisposed;
		#endregion
		
		#region Construction
		/// <summary>
		/// Initializes a new instance of NProgressBar class.
		/// </summary>
		public NProgressBar()
		{
			LicenseManager.IsValid(GetType());

			// ControlStyles 
			SetStyle(ControlStyles.DoubleBuffer, true);
			// Without ResizeRedraw only the newly exposed area would repaint on resize, so the bar
			// would not be scaled to the new bounds.
			SetStyle(ControlStyles.ResizeRedraw, true);	
			SetStyle(ControlStyles.AllPaintingInWmPaint, true);
			SetStyle(ControlStyles.UserPaint, true);
			
			// properties
			m_Properties = CreatePropertiesCore();
			// Every change in the properties object goes through this handler, which redraws the
			// control.
			m_Properties.PropertyChanged += new PropertyChangedEventHandler(OnPropertiesPropertyChanged); 
			
			// renderer
			m_Renderer = CreateRendererCore(); 
			// A change in the palette re-applies it, so colors derived in ApplyPalette stay
			// current.
			m_Renderer.m_Palette.PaletteChanged += new PaletteChangeEventHandler(OnPaletteChanged); 
			
			// The border must exist before ApplyPalette below, because ApplyPalette calls
			// m_Border.Update.
			m_Border = new NControlBorder(this); 
			
			
			// create the info 
			m_ProgressInfo = new NProgressBarRenderInfo(); 

			// apply the current palette
			ApplyPalette(null);
		}
		/// <summary>
		/// Dipose the Object 
		/// </summary>
		/// <param name="disposing">If true the NControl will dipose all setup objects.</param>
		protected override void Dispose( bool disposing )
		{
			// The flag is set before any member is released.
			m_bDisposed = true; 
			
			if( disposing )
			{
				if(m_Renderer != null) 
				{
					m_Renderer.Dispose(); 
				}
				if(m_Properties != null)
				{
					m_Properties.Dispose(); 
				}
			}
			
			base.Dispose( disposing );
		}
		#endregion
 
		#region Properties properties
		/// <summary>
		/// Gets the default size.
		/// </summary>
		protected override Size DefaultSize
		{
			get
			{
				Size size = Size.Empty; 

				// The base Control constructor reads DefaultSize before this constructor assigns
				// m_Properties, so the horizontal size is returned here.
				if(m_Properties == null)
				{
					return new Size(160, 24); 
				}
				
				switch(m_Properties.m_Orientation)
				{
					case Orientation.Horizontal:
						size = new Size(160, 24); 
						break; 
					case Orientation.Vertical:
						size = new Size(24, 160); 
						break;
				}

				// An orientation value other than the two cases yields Size.Empty.
				return size; 
			}
		}
		protected override void SetBoundsCore(int x, int y, int width, int height, BoundsSpecified specified)
		{
		
			// Every bounds change is held to at least MinimumSize, so a requested width of 5
			// becomes 12.
			Size sz = MinimumSize; 
			width = Math.Max(width, sz.Width); 
			height = Math.Max(height, sz.Height); 
			base.SetBoundsCore (x, y, width, height, specified);
		}
		#endregion

		#region Overrides
		/// <summary>
        /// Override OnPaint 
        /// </summary>
        /// <param name="e">PaintEventArgs.</param>
		protected override void OnPaint(PaintEventArgs e)
		{
			// This uses the render info refreshed in OnPaintBackground, which runs earlier in the
			// same paint cycle.
			m_Renderer.DrawProgress(e.Graphics, m_ProgressInfo); 
		}
		/// <summary>
        /// Override OnPaintBackground 
        /// </summary>
        /// <param name="e">PaintEventArgs.</param>
		protected override void OnPaintBackground(PaintEventArgs e)
		{
			// Render info is rebuilt here before the background, border and progress are drawn, so
			// all three use the same bounds and values.
			UpdateRenderInfo(); 

			Graphics g = e.Graphics; 

			m_Renderer.DrawBackground(g, m_ProgressInfo); 

			m_Renderer.DrawBorder(g, m_ProgressInfo); 
		}
		/// <summary>
		/// Gets or sets the smallest size that the progress control can be resized to.
		/// </summary>
		[Browsable(false), 
		DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public virtual Size MinimumSize
		{
			get
			{
				// The minimum is fixed at 12x12, and the setter ignores any assigned value.
				return new Size(12, 12); 
			}
			set
			{
			}
		}
		#endregion

		#region Virtual Methods
		/// <summary>
        /// Gets called to create a new Renderer
        /// </summary>
		/// <returns>Returns a new NProgressBarRenderer</returns>
		protected virtual NProgressBarRenderer CreateRendererCore()
		{
			return new NProgressBarRenderer(); 
		}
		/// <summary>
        /// Gets called to create a new NProgressBarProperties.
        /// </summary>
		/// <returns>Returns a new NProgressBarProperties.</returns>
		protected virtual NProgressBarProperties CreatePropertiesCore()
		{
			return new NProgressBarProperties(); 
		}
		/// <summary>
        /// Gets called to update the progress bar.
        /// </summary>
		protected virtual void UpdateProgress()
		{
			// Refresh invalidates the control and repaints it at once, without waiting for the
			// message queue.
			Refresh(); 
		}
		/// <summary>
        /// Gets called when the NProgressBarProperties changed.
        /// </summary>
        /// <param name="sender">The sender of the notification.</param>
        /// <param name="e">A PropertyChangedEventArgs that contains the event data.</param>
		protected virtual void OnPropertiesPropertyChanged(object sender, PropertyChangedEventArgs e)
		{
			// The name must match the string raised by NProgressBarProperties.Orientation.
			if(e.PropertyName == "Orientation")
			{
				// set the size
				Size = new Size(Height, Width); 
			}
			UpdateProgress(); 
		}
		#endregion

		#region Progress
		/// <summary>
        /// Step the progress bar using the incremental step. 
        /// </summary>
		public virtual void PerformStep()
		{
			// A negative Step moves the bar backwards.
			Increment(m_Properties.m_Step); 
		}
		/// <summary>
        /// Increments the progress bar.
        /// </summary>
        /// <param name="value">Amount for incrementing.</param>
		public virtual void Increment(int value)
		{
			// set the new value
			m_Properties.m_Value += value; 

			// clip to bounds
			if(m_Properties.m_Value < m_Properties.m_Minimum) 
			{
				m_Properties.m_Value = m_Properties.m_Minimum; 
			}
			if(m_Properties.m_Value > m_Properties.m_Maximum) 
			{
				m_Properties.m_Value = m_Properties.m_Maximum; 
			}
			
			UpdateProgress(); 
		}
		#endregion
		
		#region INRendererProvider implementation
		/// <summary>
		/// Gets or sets the NUIRenderer associated with this set of render options. 
		/// </summary>
		[ Browsable(false), 
		DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden) ]
		public virtual NUIRenderer Renderer
		{
			get
			{
				return m_Renderer; 
			}
			set
			{
				// The type test also rejects null.
				if(!(value is NProgressBarRenderer))
				{
					throw new ArgumentException("You may assign only a valid NProgressBarRenderer to a NProgressBar."); 
				}
				
				// copy the current palette
				value.m_Palette.Copy(m_Renderer.m_Palette); 

				// copy the palette inheritance
				value.m_Palette.m_Inheritance = m_Renderer.m_Palette.m_Inheritance; 

				// The cast cannot yield null here because of the type test above.
				m_Renderer = value as NProgressBarRenderer; 
				
				Refresh(); 
			}
		}
		#endregion

		#region INPaletteProvider implementation
		/// <summary>
		/// Gets or sets the NPalette used to render the control. 
		/// </summary>
		[ DesignerSerializationVisibility(DesignerSerializationVisibility.Content),  
		 Category("Nevron.PaletteProvider"), 
		 Description("Gets or sets the NPalette used to render the control.") ]
		public NPalette Palette
		{
			get
			{
				return m_Renderer.m_Palette; 
			}
			set
			{
				if(value == null) 
				{
					throw new ArgumentException("You may not assign null as Palette."); 
				}
				
				if(m_Renderer.m_Palette != null) 
				{
					// preserve the properties for compatibility
					value.m_Inheritance = m_Renderer.m_Palette.m_Inheritance; 
				}
				
				m_Renderer.m_Palette = value; 
			
				// refresh the control
				Refresh(); 
			}
		}
		/// <summary>Gets if the Palette property should be serialized or not.</summary>
		[NObfuscatorVisible(false)]
		private bool ShouldSerializePalette()
		{
			// The designer finds ShouldSerialize methods by name and writes Palette only when this
			// returns true.
			return m_Renderer.m_Palette.ShouldSerialize(); 
		}
		/// <summary>
		/// Gets or sets a value which Palette value will be applied on a higher level Palette change. 
		/// </summary>
		[DefaultValue(PaletteInheritance.All), 
		Description("Gets or sets a value which Palette value will be applied on a higher level Palette change."), 
		Category("Nevron.PaletteProvider")]
		public PaletteInheritance PaletteInheritance
		{
			get
			{
				return m_Renderer.m_Palette.m_Inheritance; 
			}
			set
			{
				m_Renderer.m_Palette.m_Inheritance = value; 
			}
		}
		/// <summary>
		/// Applies a given NPalette.
		/// </summary>
		/// <param name="palette">The NPalette to apply. If null the default palette will be applied.</param> 
		public void ApplyPalette(NPalette palette)
		{
			if(palette != null) 
			{
				m_Renderer.m_Palette.Copy(palette); 
			} 
		
			// reset the alternate items border
			Color ctrl = m_Renderer.m_Palette.m_ColorTable.m_Control.Color; 
			Color ctrlLt = m_Renderer.m_Palette.m_ColorTable.m_ControlLight.Color; 

			Color border = NColorHelper.InterpolateColors(ctrl, ctrlLt, 0.5f);

			m_Renderer.m_Palette.m_ColorTable.m_ControlBorder.DefaultColor = border; 

			// update the border
			m_Border.Update(); 

			// refresh the control
			Refresh(); 
		}
		#endregion

		#region INControlBorderProvider implementation
		/// <summary>
		/// Gets NControlBorder that manages the border around the control. 
		/// </summary>
		[ DesignerSerializationVisibility(DesignerSerializationVisibility.Content),  
		 Category("Nevron.ProgressBar"), 
		 Description("Gets the NControlBorder object that manages the border around the control.") ]
		public NControlBorder Border
		{
			get
			{
				return m_Border; 
			}
		}
		/// <summary>Gets if the Border property should be serialized or not.</summary>
		[NObfuscatorVisible(false)]
		private bool ShouldSerializeBorder()
		{
			return NUISystem.ShouldSerializeObject(m_Border); 
		}
		/// <summary>
		/// Default border style. Subscribe for QueryBorderStyle to override its setting. 
		/// </summary>
		[Browsable(false)]
		public BorderStyle3D DefaultBorderStyle
		{
			get
			{
				// The standard style gives Sunken, or None when grayscale. Other styles give
				// SunkenOuter for Light3D and Flat otherwise.
				if(m_Renderer.m_Palette.m_Scheme == ColorScheme.WindowsDefault)
				{
					if(!m_Renderer.m_Palette.m_ThemeEnabled)
					{
						return BorderStyle3D.Sunken; 
					}

					return BorderStyle3D.None; 
				}

				if(m_Renderer.m_Palette.m_Style3D == Style3D.Light3D)
				{
					return BorderStyle3D.SunkenOuter; 
				}

				return BorderStyle3D.Flat; 
			}
		}
		/// <summary>
		/// Default border color for the base border style. Subscribe for QueryBorderColor to override its setting. 
		/// </summary>
		[Browsable(false)]
		public Color DefaultBaseBorderColor
		{
			get
			{
				BorderStyle3D border3DStyle = m_Border.m_Style;
				// Default is resolved through DefaultBorderStyle before the color is chosen, and
				// only Flat uses BaseControlBorder.
				if(border3DStyle == BorderStyle3D.Default)
				{
					border3DStyle = DefaultBorderStyle;
				}
				switch(border3DStyle)
				{
					case BorderStyle3D.Flat:
						return m_Renderer.m_Palette.m_ColorTable.m_ControlBorder.Color;  

					default:
						return m_Renderer.m_Palette.m_ColorTable.m_Control.Color; 
				}
			}
		}
		/// <summary>
        /// If the border uses down-element tracking, this property will tell if the 
		/// border is hot(i.e. the mouse is seated on top of it)
        /// </summary>
		[ Browsable(false),
		EditorBrowsable(EditorBrowsableState.Never)]
		public bool IsBorderHot
		{
			get
			{
				// This border never tracks the mouse, so it is never hot.
				return false; 
			}
		}
		/// <summary>
        /// Gets the border width.
        /// </summary>
        [Browsable(false)]
		public int BorderWidth
		{
			get
			{
				// m_Border is assigned late in the constructor, so before that point the width
				// reads as 0.
				if(m_Border == null) 
				{
					return 0; 
				}
		
				return m_Border.BorderWidth; 
			}
		}
		/// <summary>Updates the border.</summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		public void UpdateBorder()
		{
			Refresh(); 
		}
		#endregion
		
		#region Palette changed 
		/// <summary>
		/// Gets called when the Palette changed.
		/// </summary>
		/// <param name="Palette">Calling Palette</param>
		/// <param name="e">A PaletteChangedEventArgs object that contains the event data</param>
		private void OnPaletteChanged(NPalette Palette, PaletteChangeEventArgs e)
		{
			ApplyPalette(null); 
		}
		#endregion 

		#region Overridden Properties
		/// <summary>BackColor</summary>
		[Browsable(false),
		 EditorBrowsable(EditorBrowsableState.Never)]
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
			// BackColor is never written by the designer.
			return false; 
		}
		/// <summary>ForeColor</summary>
		[Browsable(false),
		 EditorBrowsable(EditorBrowsableState.Never)]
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
			// ForeColor is never written by the designer.
			return false; 
		}
		#endregion

		#region Properties property 
		/// <summary>
		/// Gets or sets the common NProgressBar properties. 
		/// </summary>
		[ Description("Gets or sets the common NProgressBar properties."), 
		Category("Nevron.ProgressBar"), 
		DesignerSerializationVisibility(DesignerSerializationVisibility.Content) ]
		public NProgressBarProperties Properties
		{
			get
			{
				return m_Properties; 
			}
			set
			{
				// do nothing if the user assigns the same object
				if(m_Properties == value) 
				{
					return; 
				}

				if(value == null) 
				{
					throw new ArgumentException("You may not set null as NProgressBarProperties."); 
				}

				// dispose the old one 
				if(m_Properties != null) 
				{
					// The control owns the properties object, so the replaced one is disposed
					// along with its handler list.
					m_Properties.Dispose(); 
				}

				m_Properties = value; 

				// register to the new object
				m_Properties.PropertyChanged += new PropertyChangedEventHandler(OnPropertiesPropertyChanged); 
			}
		}
		/// <summary>Gets if the Properties property should be serialized or not.</summary>
		[NObfuscatorVisible(false)]
		private bool ShouldSerializeProperties()
		{
			return NUISystem.ShouldSerializeObject(m_Properties); 
		}
		#endregion
	}
	#endregion

}

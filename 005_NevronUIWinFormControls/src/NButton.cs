using System;
using System.Drawing;
using System.Windows.Forms;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Drawing.Design;


using Nevron.Utility;

namespace Nevron.UI.WinForm.Controls
{
	#region NButton
	/// <summary>
	/// Summary description for NButton.
	/// </summary>
	[Designer(typeof(NButtonDesigner))]
	[ToolboxBitmap(typeof(NButton), "Resources.ToolboxBitmaps.NButton.bmp")]
	[LicenseProvider(typeof(NUILicenseProvider))]
	public class NButton : Button, INRendererProvider, INPaletteProvider, INInteractiveControl, INImageListProvider, 
		                   ICloneable, INUpdateable, INControlBorderProvider
	{
		#region Constructor

		/// <summary>
		/// Instantiates a new instance of control's; sets its default properties 
		/// and initial Renderer and Palette.
		/// </summary>
		public NButton()
		{
			// construct the border
			m_Border = new NControlBorder(this);

			// validate the license
			LicenseManager.IsValid(GetType());

			// construct a new renderer
			m_Renderer = CreateRendererCore();

			// set the control style that allow the use of NUIPaletteProvider
			this.SetStyle(ControlStyles.UserPaint, true);
			// DoubleBuffer with AllPaintingInWmPaint makes all drawing happen in OnPaint into an
			// off-screen buffer, so the layered renderer calls do not flicker.
			this.SetStyle(ControlStyles.DoubleBuffer, true);
			this.SetStyle(ControlStyles.AllPaintingInWmPaint, true);
			this.SetStyle(ControlStyles.ResizeRedraw, true);
			// Opaque is false, so the background is still erased before OnPaint.
			this.SetStyle(ControlStyles.Opaque, false);

			// construct the information
			m_Info = CreateButtonInfo();

			// update the border
			m_Border.Update();
		}
		#endregion

		#region Overrides
		/// <summary>
		/// Overrides Dispose(bool disposing)
		/// </summary>
		/// <param name="disposing"></param>
		protected override void Dispose( bool disposing )
		{
			// Set before any teardown, so messages that arrive while the handle is being destroyed
			// go to DefWndProc instead of touching the renderer or border.
			m_bDisposed = true;			

			// The renderer is released only on an explicit Dispose, not from the finalizer path.
			if(disposing)
			{
				if(m_Renderer != null)
				{
					m_Renderer.Dispose();
				}
			}

			base.Dispose( disposing );
		}
		/// <summary>
		/// Overrides NotifyDefault(bool value)
		/// </summary>
		/// <param name="value"></param>
		public override void NotifyDefault(bool value)
		{
			// set the notion of whether the button is the default button or not
			m_Info.m_bEnsureDefault = value;

			// call base
			base.NotifyDefault (value);
		}
		/// <summary>
		/// Overrides OnTextChanged(EventArgs e)
		/// </summary>
		/// <param name="e"></param>
		protected override void OnTextChanged(EventArgs e)
		{
			// measure 
			m_Info.Measure();

			// pivot it up
			base.OnTextChanged (e);
		}
		/// <summary>
		/// Overrides OnEnabledChanged(EventArgs e)
		/// </summary>
		/// <param name="e"></param>
		protected override void OnEnabledChanged(EventArgs e)
		{
			// reset the state
			m_Info.SetState(InteractiveState.Default);
			// Clear any press in progress so the button does not stay drawn as pressed once it is
			// enabled again.
			m_Info.m_bMouseDown = false;

			// reset the has focus state
			m_Info.m_bSpaceDown = false;

			// pivot it up
			base.OnEnabledChanged (e);

			// update the border
			if(m_Border.m_BorderWidth > 0)
			{	
				// send a WM_NCPAINT to NControl
				NUser32.SendMessage(this.Handle, 
									NConstants.WM_NCPAINT, 
									1, 
									0);
			}
		}
		/// <summary>
		/// Overrides OnFontChanged(EventArgs e)
		/// </summary>
		/// <param name="e"></param>
		protected override void OnFontChanged(EventArgs e)
		{
			// call base
			base.OnFontChanged (e);
						
			// measure
			m_Info.Measure();
		}
		/// <summary>
		/// Overrides OnParentFontChanged(EventArgs e)
		/// </summary>
		/// <param name="e"></param>
		protected override void OnParentFontChanged(EventArgs e)
		{
			// call base
			base.OnParentFontChanged (e);
			
			// measure
			m_Info.Measure();
		}
		/// <summary>
		/// Overrides IsInputKey(Keys keyData)
		/// </summary>
		/// <param name="keyData"></param>
		/// <returns></returns>
		protected override bool IsInputKey(Keys keyData)
		{
			// process accelerator key
			if(keyData == Keys.Space)
			{
				// Space is claimed as an input key so that OnKeyDown and OnKeyUp below receive it
				// and can show the pressed state.
				return true;
			}

			// pivot it up
			return base.IsInputKey (keyData);
		}
		/// <summary>
		/// Overrides OnKeyDown(KeyEventArgs e)
		/// </summary>
		/// <param name="e"></param>
		protected override void OnKeyDown(KeyEventArgs e)
		{
			// handle space key
			if(e.KeyCode == Keys.Space)
			{
				// change state
				m_Info.SetState(InteractiveState.Pressed);

				// set a has focus state
				m_Info.m_bSpaceDown = true;
			}

			// pivot it up
			base.OnKeyDown (e);
		}
		/// <summary>
		/// Overrides OnKeyUp(KeyEventArgs e)
		/// </summary>
		/// <param name="e"></param>
		protected override void OnKeyUp(KeyEventArgs e)
		{
			// handle space key
			if(e.KeyCode == Keys.Space)
			{
				// change state
				m_Info.m_bSpaceDown = false;

				// Get client cursor
				Point p = PointToClient(Control.MousePosition);

				// Set state depending on the cursor in or out of client region
				InteractiveState eState = ClientRectangle.Contains(p) ? 
					InteractiveState.Hovered :
					InteractiveState.Default;

				// set the state
				m_Info.SetState(eState);
			}

			// pivot it up
			base.OnKeyUp (e);
		}
		/// <summary>
		/// Overrides OnMouseUp(MouseEventArgs e)
		/// </summary>
		/// <param name="e"></param>
		protected override void OnMouseUp(MouseEventArgs e)
		{
			// call base
			base.OnMouseUp (e);

			// disposed check
			if(m_bDisposed)
			{
				// A Click raised by base.OnMouseUp may dispose the button, so the info object must
				// not be touched afterwards.
				return;
			}

			// let information object handle the message
			m_Info.OnMouseUp(e);
		}
		/// <summary>
		/// Overrides OnMouseMove(MouseEventArgs e)
		/// </summary>
		/// <param name="e"></param>
		protected override void OnMouseMove(MouseEventArgs e)
		{
			// call base
			base.OnMouseMove (e);

			// let information object handle the message
			m_Info.OnMouseMove(e);
		}
		/// <summary>
		/// Overrides OnMouseDown(MouseEventArgs e)
		/// </summary>
		/// <param name="e"></param>
		protected override void OnMouseDown(MouseEventArgs e)
		{
			// call base
			base.OnMouseDown(e);
			
			// let information object handle the message
			m_Info.OnMouseDown(e);
		}
		/// <summary>
		/// Overrides OnMouseEnter(EventArgs e)
		/// </summary>
		/// <param name="e"></param>
		protected override void OnMouseEnter(EventArgs e)
		{
			// call base
			base.OnMouseEnter (e);
			
			// let information object handle the message
			m_Info.OnMouseEnter();
		}
		/// <summary>
		/// Overrides OnMouseLeave(EventArgs e)
		/// </summary>
		/// <param name="e"></param>
		protected override void OnMouseLeave(EventArgs e)
		{
			// call base
			base.OnMouseLeave (e);
				
			// let information object handle the message
			m_Info.OnMouseLeave();
		}
		/// <summary>
		/// Overrides Refresh()
		/// </summary>
		public override void Refresh()
		{
			// call base
			base.Refresh();

			// send a WM_NCPAINT to NControl
			if(m_Border.m_BorderWidth > 0)
			{	
				// send a WM_NCPAINT to NControl
				NUser32.SendMessage(this.Handle, 
									NConstants.WM_NCPAINT, 
									1, 
									0);
			}
		}
		/// <summary>
		/// Overrides OnGotFocus(EventArgs e)
		/// </summary>
		/// <param name="e"></param>
		protected override void OnGotFocus(EventArgs e)
		{
			// call base
			base.OnGotFocus (e);

			// refresh if need to show focus rect
			if(m_Info.m_bshowFocusRect)
			{
				// refresh control
				this.Refresh();
			}
		}
		/// <summary>
		/// Overrides OnLostFocus(EventArgs e)
		/// </summary>
		/// <param name="e"></param>
		protected override void OnLostFocus(EventArgs e)
		{
			// call base
			base.OnLostFocus (e);

			// refresh if need to show focus rect
			if(m_Info.m_bshowFocusRect)
			{
				// refresh control
				this.Refresh();
			}
		}
		/// <summary>
		/// Overrides OnResize(EventArgs e)
		/// </summary>
		/// <param name="e"></param>
		protected override void OnResize(EventArgs e)
		{
			// call base
			base.OnResize (e);

			// measure
			m_Info.Measure();

			// disposed check
			if(m_bDisposed || !IsHandleCreated)
			{
				// Layout is remeasured even without a handle; the non-client repaint needs a live
				// handle, and calling Handle here would otherwise create one.
				return;
			}
						
			// send a WM_NCPAINT to NControl
			NUser32.SendMessage(this.Handle, 
								NConstants.WM_NCPAINT, 
								1, 
								0);
		}
		
		/// <summary>
		/// OnPaint(PaintEventArgs e)
		/// </summary>
		/// <param name="e"></param>
		protected override void OnPaint(PaintEventArgs e)
		{
			// get the graphics object
			Graphics g = e.Graphics;

			// draw disabled
			if(!Enabled)
			{
				// A disabled button is drawn in a single renderer call, with no separate image,
				// text, border or focus passes.
				m_Renderer.DrawButtonDisabled(e.Graphics, m_Info);
			}
			else
			{
				// draw the background of the button
				m_Renderer.DrawBackground(g, m_Info);
				
				// draw the image
				m_Renderer.DrawImage(g, m_Info);

				// draw the text
				m_Renderer.DrawText(g, m_Info);

				// draw the border
				m_Renderer.DrawBorder(g, m_Info);
				
				// eventually, draw focus rect
				if(!m_Info.m_bshowFocusRect || !this.Focused)
				{
					// The focus rectangle is drawn last, on top of the other layers, and only when
					// it is enabled and the control has focus.
					return;
				}
				else
				{
					m_Renderer.DrawFocusRect(g, m_Info, false);
				}
			}
		}
		/// <summary>
		/// Overrides OnClick(EventArgs e)
		/// </summary>
		/// <param name="e"></param>
		protected override void OnClick(EventArgs e)
		{
			// reset the mouse down flag
			m_Info.m_bMouseDown = false;

			// pivot it up
			base.OnClick (e);
		}
		/// <summary>
		/// Overrides WndProc(ref Message m)
		/// </summary>
		/// <param name="m"></param>
		protected override void WndProc(ref Message m)
		{
			// disposed check
			if(m_bDisposed)
			{
				// After disposal every message goes to the default window procedure, bypassing
				// Button processing and the border code.
				base.DefWndProc( ref m );
			}
			else
			{
				switch(m.Msg)
				{
					// The border adjusts the proposed client rectangle before base handling, so
					// the client area excludes the custom border.
					case NConstants.WM_NCCALCSIZE:
						// check whether we need to adjust the client rectangle
						m_Border.HandleNCCalcSize(ref m);

						// pivot or draw the message depending on whether we have double buffer enabled.
						base.WndProc(ref m);
						break;

					// The custom border is painted only when it has a width; base handling follows
					// either way.
					case NConstants.WM_NCPAINT:
						// drawn the border if allowed
						if(m_Border.m_BorderWidth > 0)
						{
							// perform actual WM_NCPAINT to draw the border
							m_Border.HandleNCPaint(ref m, m_Renderer, this);
						}
						// pivot or draw the message depending on whether we have double buffer enabled.
						base.WndProc(ref m);
						break;

					// WM_SHOWWINDOW; a WParam of 1 means the window is being shown. OnLoad runs
					// only the first time, guarded by m_bLoaded.
					case 24: // WM_SHOWWINDOW
						// check if first time it's set to front
						if(m.WParam.ToInt32() == 1 && !m_bLoaded)
						{
							// set the flag
							m_bLoaded = true;

							// call onload
							OnLoad();
						}

						// pivot or draw the message depending on whether we have double buffer enabled.
						base.WndProc(ref m);
						break;

					default:
						// pivot or draw the message depending on whether we have double buffer enabled.
						base.WndProc(ref m);
						break;
				}
			}
		}
		#endregion

		#region INRendererProvider Members

		/// <summary>
		/// Sets or gets the NUIRenderer used to render the control
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[Browsable(false)]
		public virtual NUIRenderer Renderer
		{
			get
			{
				return m_Renderer;
			}
			set
			{
				// A renderer of any other type is rejected, since m_Renderer is typed as
				// NButtonRenderer.
				if(!(value is NButtonRenderer))
				{
					throw new ArgumentException("You may assign only a valid " +
						                        "NButtonRenderer to a NButton.");
				}
			
				// copy the palette
				value.m_Palette.Copy(m_Renderer.m_Palette);
			
				// set the palette inheritance
				value.m_Palette.Inheritance = m_Renderer.m_Palette.Inheritance;

				// save the new one
				m_Renderer = value as NButtonRenderer;

				// set new parent
				m_Renderer.m_Parent = this;

				// acknowledge change
				this.Refresh();
			}
		}
		#endregion

		#region INPaletteProvider Members
		/// <summary>
		/// Gets or sets the NPalette used to render the control
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		[Description("Gets or sets the NPalette used to render the control.")]
		[Category("Nevron.PaletteProvider")]
		public NPalette Palette
		{
			get
			{
				return Renderer.m_Palette;
			}
			set
			{
				// Null is rejected because the getter and the paint code read the palette through
				// the renderer without null checks.
				if(value == null)
				{
					throw new ArgumentException("You may not assign null as Palette.");
				}

				// set the palette inheritance ;
				value.Inheritance = m_Renderer.m_Palette.Inheritance ;

				// set the value
				m_Renderer.m_Palette = value;

				// acknowledge change
				this.Refresh();
			}
		}

		/// <summary>
		/// Designer convention: the palette is written to code only when ShouldSerialize reports
		/// changes.
		/// </summary>
		[NObfuscatorVisible(false)]
		private bool ShouldSerializePalette()
		{
			return m_Renderer.m_Palette.ShouldSerialize();
		}
		/// <summary>
		/// Sets or gets a value which Palette value will be applied on a higher level Palette change
		/// </summary>
		[DefaultValue(PaletteInheritance.All)]
		[Description("Gets or sets a value which Palette value will be applied on a higher level Palette change.")]
		[Category("Nevron.PaletteProvider")]
		public PaletteInheritance PaletteInheritance
		{
			get
			{
				return Palette.Inheritance;
			}
			set
			{
				// set the value
				Palette.Inheritance = value;
			}
		}

		/// <summary>
		/// Applies an existing NPalette on the control; if it is null then just Refresh()
		/// </summary>
		/// <param name="palette"></param>
		public virtual void ApplyPalette(NPalette palette)
		{
			// optional copy
			if(palette != null)
			{
				// Colours are copied into the existing palette, so later changes to the argument
				// do not affect this button.
				m_Renderer.m_Palette.Copy(palette);
			}
			
			// inivalidate
			Invalidate(true);
		}
		#endregion

		#region Renderer construction

		/// <summary>
		/// Constructs a new instance of NButtonRenderer; 
		/// called by base class constructor.
		/// </summary>
		protected virtual NButtonRenderer CreateRendererCore()
		{
			// Called from the NButton constructor, so an override runs before the derived class's
			// constructor body.
			return new NButtonRenderer(this);
		}
		#endregion

		#region INInteractiveControl
		/// <summary>
		/// Gets or sets the actual state of the button
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[Browsable(false)]
		public InteractiveState State
		{
			get
			{
				return (InteractiveState)m_Info.m_OldState;
			}
			set
			{
				// no change
				if((InteractiveState)m_Info.m_OldState == value)
				{
					// Assigning the current state is a no-op and causes no refresh.
					return;
				}

				// set the state
				m_Info.SetState(value);
			}
		}
		#endregion // INInteractiveControl

		#region INImageListProvider Members
		/// <summary>
		/// Gets or sets the System.Windows.Forms.ImageList that contains the images to display on a NButton.
		/// </summary>
		[Category("Nevron.Button")]
		[Description("Gets or sets the ImageList that contains the image to be displayed on the button.")]
		[DefaultValue(null)]
		public new ImageList ImageList
		{
			get
			{
				return base.ImageList;
			}
			set
			{		
				// call base method
				base.ImageList = value;
			}
		}
		#endregion // INImageListProvider 

		#region ICloneable & INUpdateable

		public virtual object Clone()
		{
			// Requires the runtime type to have a public parameterless constructor; all state then
			// comes from UpdateFrom.
			NButton clone = Activator.CreateInstance( this.GetType() ) as NButton;
			clone.UpdateFrom( this );

			return clone;
		}

		public virtual void UpdateFrom(object from)
		{
			// check argument
			if( !(from is NButton) )
			{
				// Only NButton and its subclasses can be copied from.
				throw new ArgumentException("The object to update from should be a NButton!");
			}

			NButton fromButton = from as NButton;

			// call the rest updates
			NUISystem.CopyCloneableFields( from, this );

			// copy control values
			NUISystem.CopyControlValues( fromButton, this );

			// Only the properties handled by NButtonBaseInfo.Copy are taken from the source info.
			m_Info.Copy(fromButton.ButtonProperties);

			// copy palette
			this.ApplyPalette( fromButton.Palette );

			// copy the button specific properties
			this.Image = fromButton.Image;
			// ImageIndex and ImageList are applied after Image, following the order GetImage reads
			// them in.
			this.ImageIndex = fromButton.ImageIndex;
			this.ImageList = fromButton.ImageList;
			this.TextAlign = fromButton.TextAlign;
			this.ImageAlign = fromButton.ImageAlign;
		}
		#endregion
		
		#region INControlBorderProvider

		/// <summary>
		/// Returns the NControlBorder that manages the border around the control.
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		[Category("Nevron.Button"),
		Description("Gets the NControlBorder object that manages the border around the control.")]
		public NControlBorder Border
		{
			// Properties
			get
			{
				return m_Border;
			}
		}

		[NObfuscatorVisible(false)]
		private bool ShouldSerializeBorder()
		{
			return NUISystem.ShouldSerializeObject(m_Border);
		}

		/// <summary>
		/// Causes the control to redraw its border.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		public virtual void UpdateBorder()
		{
			// Without a handle there is no non-client area to recalculate yet.
			bool bIsHandleCreated = this.IsHandleCreated;

			if(!bIsHandleCreated)
			{
				return;
			}
			
			// A complete NC-repaint requires a size change.
			NUser32.SendNCCalcSize(this.Handle);

			// Forces a WM_NCCALCSIZE so the border size is recomputed and the frame is repainted.
			if(this.DesignMode)
			{
				// inform again the designer that your control has changed
				IComponentChangeService changeService = this.GetService(typeof(IComponentChangeService)) as IComponentChangeService;
				if(changeService != null) 
				{
					// Tells the designer that the component changed, so it repaints and serializes
					// the new border settings.
					changeService.OnComponentChanged(this, null, null, null);
				}
			}
		}

		/// <summary>
		/// Gets the thickness of the border around the control.
		/// </summary>
		[Browsable(false)]
		public int BorderWidth
		{
			// Properties
			get
			{
				// obstruct any null references
				if(m_Border == null)
				{
					// Guards against reads made before the constructor assigns m_Border.
					return 0;
				}

				// retrieve normal thickness ---> better ask for permission
				return m_Border.BorderWidth;
			}
		}

		/// <summary>
		/// Gets a value indicating whether to use the Hot, hot-tracking state.
		/// </summary>
		[Browsable(false)]
		public bool IsBorderHot
		{
			get
			{
				// check whether we are in hot state due to focus and so on
				if(this.Focused || Capture || !this.Enabled)
				{
					// Focus, mouse capture and the disabled state all count as hot, whatever the
					// cursor position.
					return true;
				}
		
				// determine whether we are in real hot state
				Point pt = this.PointToClient(Control.MousePosition);
		
				// Otherwise the border is hot only while the cursor is over the client area.
				return ClientRectangle.Contains(pt);
			}
		}

		/// <summary>
		/// Gets an overrideable value indicating the default 3D style for the border.
		/// </summary>
		[Browsable(false)]
		public virtual BorderStyle3D DefaultBorderStyle
		{
			get
			{
				return BorderStyle3D.None;
			}
		}

		/// <summary>
		/// Gets an overrideable color indicating the default base color used for border rendering.
		/// </summary>
		[Browsable(false)]
		public Color DefaultBaseBorderColor
		{
			get
			{
				// Border colour follows the palette's Control colour, so it changes whenever the
				// palette changes.
				return m_Renderer.m_Palette.m_ColorTable.m_Control.Color;
			}
		}

		#endregion

		#region Button information construction

		/// <summary>
		/// Constructs the NButtonInfo; called by the base constructor.
		/// </summary>
		protected virtual NButtonBaseInfo CreateButtonInfo()
		{
			return new NButtonInfo(this);
		}
		#endregion
		#region OnLoad

		/// <summary>
		/// Empty method, overriden in inherited classes to provide support for
		/// appearance change of a button when it receives focus for the first time
		/// </summary>
		protected virtual void OnLoad()
		{
		}
		#endregion

		#region Hidden members
		
		/// <summary>
		/// Hidden FlatStyle property
		/// </summary>
		[Browsable(false), 
		EditorBrowsable(EditorBrowsableState.Never)]
		public new FlatStyle FlatStyle
		{
			get
			{
				return base.FlatStyle;
			}
			// Assignments are ignored, so the renderer alone decides the appearance.
			set
			{
			}
		}
		/// <summary>
		/// Sets or gets the imagelist index value of the image displayed on the NButton.
		/// </summary>
		[Editor(typeof(NImageIndexEditor), typeof(UITypeEditor))]
		[Description("Gets or sets the imagelist index value of the image displayed on the NButton.")]
		[Category("Nevron.Button")]
		[DefaultValue(-1)]
		[NRunTimeBrowsable(true)]
		public new int ImageIndex
		{
			get
			{
				return base.ImageIndex;
			}
			set
			{
				// call base property
				base.ImageIndex = value;
			}
		}

		/// <summary>
		/// Sets or gets a value indicating whether the NButton can receive focus.
		/// </summary>
		[Description("Gets or sets a value whether the button can receive focus.")]
		[Category("Nevron.Button")]
		[DefaultValue(true)]
		[NRunTimeBrowsable(true)]
		public bool Selectable
		{
			get
			{
				return GetStyle(ControlStyles.Selectable);
			}
			set
			{
				SetStyle(ControlStyles.Selectable, value);
				// UpdateStyles applies the new Selectable style to the existing window; TabStop is
				// kept in step so tabbing skips an unselectable button.
				UpdateStyles();
				TabStop = value;
			}
		}
		/// <summary>
		/// Gets the information provider of the NButton.
		/// </summary>
		[Category("Nevron.Button")]
		[Description("Gets the common NButton properties.")]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public NButtonBaseInfo ButtonProperties
		{
			get
			{
				return m_Info;
			}
		}

		[NObfuscatorVisible(false)]
		private bool ShouldSerializeButtonProperties()
		{
			// Serialized when any of the info properties differ from their defaults.
			return m_Info.ShouldSerialize();
		}

		/// <summary>
		/// Hidden BackColor property
		/// </summary>
		[Browsable(false),
		EditorBrowsable(EditorBrowsableState.Never)]
		public new Color BackColor
		{
			get
			{
				// call base
				return base.BackColor;
			}
			set
			{
				// call base
				base.BackColor = value;
			}
		}

		[NObfuscatorVisible(false)]
		private bool ShouldSerializeBackColor()
		{
			// Never serialized, because the colours come from the palette.
			return false;
		}
		/// <summary>
		/// Hidden ForeColor property
		/// </summary>
		[Browsable(false),
		EditorBrowsable(EditorBrowsableState.Never)]
		public new Color ForeColor
		{
			get
			{
				// call base
				return base.ForeColor;
			}
			set
			{
				// call base
				base.ForeColor = value;
			}
		}

		[NObfuscatorVisible(false)]
		private bool ShouldSerializeForeColor()
		{
			// Never serialized, because the colours come from the palette.
			return false;
		}
		#endregion
		
		#region Members
		/// <summary>
		/// The NUIRenderer that actually draws the button.
		/// </summary>		
		protected internal NButtonRenderer m_Renderer;

		/// <summary>
		/// Object that manages border of the control.
		/// </summary>		
		internal NControlBorder m_Border;

		/// <summary>
		/// True when the button has been disposed; overrides are a protection from one exception
		/// </summary>
		internal bool m_bDisposed;

		/// <summary>
		/// True when the button has been loaded; processes the message WM_SHOWWINDOW
		/// </summary>		
		internal bool m_bLoaded;

		/// <summary>
		/// Half-action structure that provides all common properties to a NButton object
		/// </summary>		
		internal NButtonBaseInfo m_Info;
		#endregion
	}
	#endregion
}

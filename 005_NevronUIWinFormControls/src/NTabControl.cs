using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.ComponentModel.Design;
using System.ComponentModel;
using System.Windows.Forms;
using System.Windows.Forms.Design;
using Nevron.Utility;

namespace Nevron.UI.WinForm.Controls
{
	#region NTabControl

	/// <summary>
	/// Description for TabControl.
	/// </summary>
	[ToolboxBitmap(typeof(Controls.NTabControl), "Resources.ToolboxBitmaps.NTabControl.bmp")]
	[Designer(typeof(NTabControlDesigner))]
	[LicenseProvider(typeof(NUILicenseProvider))]
	[DefaultProperty("TabPages")]
	[DefaultEvent("SelectedTabChanged")]
	public class NTabControl : System.Windows.Forms.UserControl, INRendererProvider, INPaletteProvider, INImageListProvider, INUpdateable
	{
		#region Fields		
		internal NTabControlRenderer	m_Renderer;
		internal int					m_BorderWidth;

		internal bool					m_bPainted;
		internal bool					m_bDrawThemeBackground;
		internal bool					m_bDisposed;

		/// <summary>
		/// Private Members
		/// The actual tab control that displays the tabs
		/// </summary>
		internal NTabStripHost			m_TabStripHost;

		/// <summary>
		/// Private members
		/// The NTabPageCollection instance
		/// </summary>
		internal NTabPageCollection		m_TabPages;

		private static readonly object  EventSelectedTabChanged = new object ();
		#endregion

		#region Constructor
		/// <summary>
		/// Constructs the tab control
		/// </summary>
		public NTabControl()
		{			
			// The licence check runs before any field is set up.
			LicenseManager.IsValid(this.GetType());
			
			this.SetStyle(ControlStyles.UserPaint, true);
			this.SetStyle(ControlStyles.DoubleBuffer, true);
			this.SetStyle(ControlStyles.AllPaintingInWmPaint, true);
			this.SetStyle(ControlStyles.ResizeRedraw, true);

			m_Renderer				= this.CreateRendererCore();
			m_BorderWidth			= 1;

			m_bDrawThemeBackground	= false;
			// The strip host must exist before Init, because Init sizes and positions it; the page
			// collection is only created afterwards, so LayoutTabStrip treats a null collection as
			// having no pages.
			m_TabStripHost			= new NTabStripHost(this);
			m_TabStripHost.m_TabStrip.SelectedTabChanged += new EventHandler(OnTabStripSelectedTabChanged);

			Init();

			m_TabPages 				= new NTabPageCollection(this);
		
			this.UpdateTabStripBackColor();
		}
		#endregion

		#region Events
		/// <summary>
		/// An event fired when the selected tabb changes
		/// </summary>
		public event EventHandler SelectedTabChanged
		{
			add
			{
				Events.AddHandler (EventSelectedTabChanged, value);
			}
			remove
			{
				Events.RemoveHandler (EventSelectedTabChanged, value);
			}
		}
		#endregion

		#region Delegate handlers

		#region Public handlers
		/// <summary>
		/// Handler for the VisibleChanged event
		/// </summary>
		/// <param name="e"></param>
		protected override void OnVisibleChanged(EventArgs e)
		{
			base.OnVisibleChanged (e);

			if (Visible)
			{
				m_TabStripHost.m_TabStrip.Init();
			}
		}

		
		/// <summary>
		/// Performs layout
		/// </summary>
		protected override void InitLayout()
		{
			base.InitLayout ();
			this.Init();
		}


		/// <summary>
		/// Handles enabling
		/// </summary>
		/// <param name="e"></param>
		protected override void OnEnabledChanged(EventArgs e)
		{
			m_TabStripHost.UpdateButtons();

			base.OnEnabledChanged (e);
		}


		/// <summary>
		/// Handler for the ParentChanged event
		/// </summary>
		/// <param name="e"></param>
		protected override void OnParentChanged(EventArgs e)
		{
			base.OnParentChanged (e);

			UpdateTabStripBackColor();
		}


		/// <summary>
		/// Handler for the ParentBackColorChanged event
		/// </summary>
		/// <param name="e"></param>
		protected override void OnParentBackColorChanged(EventArgs e)
		{
			base.OnParentBackColorChanged (e);

			UpdateTabStripBackColor();
		}
		

		/// <summary>
		/// Handler for the FontChanged event
		/// </summary>
		/// <param name="e"></param>
		protected override void OnFontChanged(EventArgs e)
		{
			base.OnFontChanged (e);

			this.Init();
		}
		

		/// <summary>
		/// Handler for the ParentFontChanged event
		/// </summary>
		/// <param name="e"></param>
		protected override void OnParentFontChanged(EventArgs e)
		{
			base.OnParentFontChanged (e);

			this.Init();
		}	


		/// <summary>
		/// Handler for the Dispose event
		/// </summary>
		/// <param name="disposing"></param>
		protected override void Dispose(bool disposing)
		{
			m_bDisposed				= true;

			if (disposing && (this.m_Renderer != null))
			{
				this.m_Renderer.Dispose();
			}

			base.Dispose(disposing);
		}


		/// <summary>
		/// Handles the ControlAdded event
		/// </summary>
		/// <param name="e"></param>
		protected override void OnControlAdded(ControlEventArgs e)
		{	
			Control ctrl			= e.Control;

			// return if it is the tab strip host itself
			if (ctrl is NTabStripHost)
			{
				// bye _
				return;
			}

			// If it is not a tab page, throw an exception
			if (! (ctrl is NTabPage))
			{
				// Only NTabPage children are accepted; any other control added to the collection
				// throws before the base handler runs, so the add never raises the base
				// ControlAdded event.
				throw new ArgumentException("You may add only NTabPage controls to a NTabControl!");
			}

			// Get a hold of the added tab page
			NTabPage page			= e.Control as NTabPage;
						
			// Detaching first means a page that is re-added is never given a second tab: its old
			// tab is removed from the strip and disposed before a fresh one is attached.
			DetachTabPage(page);
			AttachTabPage(page);
			
			// Call the base class
			base.OnControlAdded (e);
		}


		/// <summary>
		/// Hadles the ControlRemoved event
		/// </summary>
		/// <param name="e"></param>
		protected override void OnControlRemoved(ControlEventArgs e)
		{	
			// If it is not a tab page, return
			if (! (e.Control is NTabPage))
			{
				return;
			}

			// Get a hold of the removed tab page
			NTabPage page = e.Control as NTabPage;
			
			// The page's tab is removed and disposed here, so after this point page.m_Tab is null
			// until the page is attached again.
			DetachTabPage(page);
	
			// Call the base class
			base.OnControlRemoved (e);
		}


		/// <summary>
		/// Handles the OnLoad event
		/// </summary>
		/// <param name="e"></param>
		protected override void OnLoad(EventArgs e)
		{
			base.OnLoad (e);
			
			ApplyPalette(null);
		}


		/// <summary>
		/// Handler for the Paint event
		/// </summary>
		/// <param name="e"></param>
		protected override void OnPaint(PaintEventArgs e)
		{
			m_bPainted				= true;

			m_Renderer.DrawParentBorder(e.Graphics);			
		}


		/// <summary>
		/// Handler for the PaintBackground event
		/// </summary>
		/// <param name="e"></param>
		protected override void OnPaintBackground(PaintEventArgs e)
		{
			// Without the theme flag, or when the palette reports no XP theme, the normal
			// background paint is used and the theme drawing below is skipped.
			if ( !m_bDrawThemeBackground || !this.m_Renderer.m_Palette.IsXPThemeEnabled )
			{
				base.OnPaintBackground(e);

				return;
			}
			
			//get the client rect
			Rectangle rectBorder	= this.GetBorderRectangle();

			// The border rectangle is grown by one pixel on every side so the theme background
			// covers the border line as well.
			rectBorder.Inflate(1, 1);

			Graphics g				= e.Graphics;

			// the tab control case is easy _
			if (this.m_TabStripHost.m_TabStrip.m_TabAlign == TabAlign.Top)
			{
				NUIRenderer.DrawThemeBackground(System.IntPtr.Zero, "TAB", g, 10, 1, rectBorder);

				return;
			}
			
			
			// if we paint a left or right aligned tab control ... we have to do some extra work _
			Rectangle rectDest		= new Rectangle(0, 0, 1, 1);
			Rectangle rectDest2		= new Rectangle(0, 0, 1, 1);

			Matrix mat				= new Matrix();
			Matrix m2				= g.Transform;			

			switch (this.m_TabStripHost.m_TabStrip.m_TabAlign)
			{
				case TabAlign.Left:
				{
					// For left alignment the theme image is drawn upright into a bitmap with width
					// and height swapped, then rotated -90 degrees about the bottom-left corner so
					// its top edge faces the tabs.
					rectDest		= new Rectangle(0, 0, rectBorder.Height, rectBorder.Width);
					rectDest2		= rectDest;					

					mat.Translate(rectBorder.Left, rectBorder.Bottom);
					mat.Rotate(-90);
				}
				break;
				case TabAlign.Right:
				{
					// For right alignment the bitmap is rotated 90 degrees about the top-right
					// corner; the one-pixel Y offset shifts the drawn image by a pixel in the
					// rotated space.
					rectDest		= new Rectangle(0, 1, rectBorder.Height, rectBorder.Width);
					rectDest2		= new Rectangle(0, 1, rectBorder.Height, rectBorder.Width);					

					mat.Translate(rectBorder.Right, rectBorder.Top);
					mat.Rotate(90);
				}
				break;
				case TabAlign.Bottom:
				{
					// For bottom alignment the size is kept and the image is turned 180 degrees
					// about the bottom-right corner, so the theme's tab edge ends up at the
					// bottom.
					rectDest		= new Rectangle(0, 0, rectBorder.Width, rectBorder.Height);
					rectDest2		= new Rectangle(0, 1, rectBorder.Width, rectBorder.Height);					

					mat.Translate(rectBorder.Right, rectBorder.Bottom);
					mat.Rotate(-180);
				}
				break;
			}
			
			Bitmap bmp				= new Bitmap(rectDest.Width, rectDest.Height);
			Graphics gTmp			= Graphics.FromImage(bmp);
			gTmp.Clear(this.BackColor);

			NUIRenderer.DrawThemeBackground(System.IntPtr.Zero, "TAB", gTmp, 10, 1, rectDest);

			// The original transform is saved in m2 and restored below, so later painting on the
			// same Graphics is not rotated.
			g.Transform				= mat;
			g.DrawImage(bmp, rectDest2);

			g.Transform				= m2;

			// release all
			gTmp.Dispose();
			bmp.Dispose();
		}
		#endregion

		#region Protected handlers
		/// <summary>
		/// Handler for the SetBoundsCore event
		/// </summary>
		/// <param name="x"></param>
		/// <param name="y"></param>
		/// <param name="width"></param>
		/// <param name="height"></param>
		/// <param name="specified"></param>
		protected override void SetBoundsCore(int x, int y, int width, int height, BoundsSpecified specified)
		{
			//apply the limitations
			int th					= this.m_TabStripHost.m_TabStrip.m_iTabHeight;

			// Neither side may shrink below the tab height plus 20 pixels; with the default tab
			// height of 20 the control is at least 40 by 40.
			width					= System.Math.Max(th + 20, width);
			height					= System.Math.Max(th + 20, height);

			base.SetBoundsCore (x, y, width, height, specified);

			//we have to finish the init _
			this.LayoutTabStrip();
		}
		#endregion

		#endregion

		#region Properties

		// appearance
		/// <summary>
		/// The renderer that the control uses
		/// </summary>
		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public NUIRenderer Renderer
		{
			get
			{
				return m_Renderer;
			}
			set
			{
				if (! (value is NTabControlRenderer))
				{
					throw new ArgumentException("You should assign a valid NTabControlRenderer to a NTabControl");
				}

				// The new renderer takes a copy of the current palette values and the inheritance
				// setting, so swapping renderers does not change the colours.
				value.m_Palette.Copy(this.m_Renderer.m_Palette);				
				value.m_Palette.m_Inheritance	= this.m_Renderer.m_Palette.m_Inheritance;
				
				m_Renderer				= value as NTabControlRenderer;
				m_Renderer.m_Parent		= this;

				this.Refresh();
			}
		}

		/// <summary>
		/// Holds a value indicating which color values will be overriden when the Palette property is set
		/// </summary>
		[Category("Nevron.PaletteProvider")]		
		[DefaultValue(PaletteInheritance.All)]
		[Description("Gets or sets a value which Palette value will be applied on a higher level Palette change.")]
		public PaletteInheritance PaletteInheritance
		{
			get
			{
				return this.Palette.m_Inheritance;
			}

			set
			{
				this.Palette.m_Inheritance		= value;
			}
		}

		/// <summary>
		/// The palette that will be applied
		/// </summary>
		[Category("Nevron.PaletteProvider")]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		[NRunTimeBrowsable(true)]
		[Description("Gets or sets the NPalette used to render the control.")]
		public NPalette Palette
		{
			get
			{
				return this.m_Renderer.m_Palette;
			}

			set
			{
				if ( value == null )
				{
					throw new ArgumentException("You may not assign a null as a Palette!");
				}
				
				// The inheritance setting stays with the control; the assigned palette is given
				// the current value instead of keeping its own.
				value.m_Inheritance	= this.m_Renderer.m_Palette.m_Inheritance;

				m_Renderer.m_Palette	= value;
				
				// refresh _
				this.Refresh();
			}
		}

		[NObfuscatorVisible(false)]
		bool ShouldSerializePalette()
		{
			return m_Renderer.m_Palette.ShouldSerialize ();
		}

		/// <summary>
		/// Applies the specified palette or the palette of the control
		/// </summary>
		/// <param name="palette"></param>
		public virtual void ApplyPalette(NPalette palette)
		{		
			// A null palette re-applies the control's own palette without copying anything.
			if (palette != null)
			{
				m_Renderer.m_Palette.Copy(palette);
			}
			
			Init();

			NUIManager.UpdateChildControls(this, m_Renderer.m_Palette);
			
			// Back and fore colours always come from the palette, which is why their
			// ShouldSerialize methods return false.
			BackColor				= m_Renderer.m_Palette.m_ColorTable.m_Control.Color;
			ForeColor				= m_Renderer.m_Palette.m_ColorTable.m_ControlText.Color;
			
			UpdateTabStripBackColor();

			Invalidate(true);
		}


		#endregion

		#region INUpdateable Members

		public void UpdateFrom(object from)
		{
			if (!(from is NTabControl))
			{
				throw new ArgumentException("The object to update from should be a NTabControl!");
			}

			//copy cloneable values
            NUISystem.CopyCloneableFields(from, this);

			//scroll bar
			NTabControl source		= from as NTabControl;

			// copy control values as if it was clone
            NUISystem.CopyControlValues(source, this);

			m_TabStripHost.m_TabStrip.m_TextOrientation		= source.TextOrientation;
			m_TabStripHost.m_ShowScrollButtons						= source.HasArrows;
			m_TabStripHost.m_ShowCloseButton						= source.HasClose;
			m_TabStripHost.m_TabStrip.m_iTabCurveWidth		= source.TabCurveWidth;
			m_TabStripHost.m_TabStrip.m_bShowToolTips		= source.ShowToolTips;
			m_TabStripHost.m_TabStrip.m_bAllowTabReorder	= source.AllowTabReorder;
			m_TabStripHost.m_TabStrip.m_bHotTrack			= source.HotTrack;
			m_TabStripHost.m_TabStrip.m_bShowFocusRect		= source.ShowFocusRect;

			//update pages
			for (int i = 0; i < this.m_TabPages.Count; i++)
			{

				try
				{
					// Pages are matched by index; once the source has fewer pages, or an update
					// throws, the remaining pages are left unchanged.
					this.m_TabPages[i].UpdateFrom(source.m_TabPages[i]);
				}
				catch 
				{
					break;
				}
			}

			//update renderer colors
			this.m_Renderer.m_Palette.Copy(source.Palette);

			// Images 
			this.ImageList			= source.ImageList;
			// The index is set after the page and palette copies, so the selection event sees the
			// copied state; an index out of range is ignored by the setter.
			this.SelectedIndex		= source.SelectedIndex;

			// finish
			this.Init();
		}

		#endregion

		#region Protected methods
		protected virtual void OnSelectedTabChanged()
		{		
			NTab tab				= m_TabStripHost.m_TabStrip.m_SelectedTab;
			
			if (tab == null)
			{
				return;
			}
			
			// Redraw is only suspended once the control has painted at least once; BeginUpdate and
			// EndUpdate are always called as a pair under the same flag.
			if (m_bPainted)
			{
				NControlHelper.BeginUpdate(this);
			}

			NTabPage page			= tab.m_Param as NTabPage;

			if (page != null)
			{
				m_TabPages.HideAllExcept(page);
				page.Visible		= true;			
			}

			// fix it so that the tab is visible
			m_TabStripHost.EnsureVisible(tab);
			
			if (m_bPainted)
			{
				NControlHelper.EndUpdate(this, true);
			}

			// In the designer, a tab switch is reported as a component change so the designer
			// records it.
			if (this.DesignMode)
			{
				this.ComponentChanged();
			}

			// Fire our event		
			EventHandler eh = Events[EventSelectedTabChanged] as EventHandler;

			if (eh != null)
			{
				eh (this, EventArgs.Empty);
			}
		}
		#endregion

		#region Protected Virtual members
		protected virtual NTabControlRenderer CreateRendererCore()
		{
			return new NTabControlRenderer(this);		
		}
		#endregion

		#region Protected Internal
		/// <summary>
		/// Initializes the properties
		/// </summary>
		protected internal virtual void Init()
		{
			if (m_bPainted)
			{
				NControlHelper.BeginUpdate(this);
			}
			
			bool	xp				= m_Renderer.m_Palette.m_Scheme == ColorScheme.WindowsDefault && !m_Renderer.m_Palette.m_ThemeEnabled;
			// The plain default scheme without an XP theme uses a 2-pixel border, and every other
			// scheme uses 1.
			int		borderWidth		= xp ? 2 : 1;

			m_BorderWidth			= borderWidth;

			this.m_TabStripHost.m_TabStrip.Init();

			Size sz					= this.m_TabStripHost.m_TabStrip.Size;

			// Each side gets the border width plus 4, and the tab side also gets the strip size;
			// for example, with a 2-pixel border and a 24-pixel-high top strip, the top padding is
			// 30 and the other sides are 6.
			DockPadding.All			= m_BorderWidth + 4;

			switch (this.m_TabStripHost.m_TabStrip.m_TabAlign)
			{
				case TabAlign.Top:
				{
					DockPadding.Top	+= sz.Height;

					m_TabStripHost.Height	= sz.Height;

					break;
				}
				case TabAlign.Bottom:
				{
					this.DockPadding.Bottom	+= sz.Height;

					this.m_TabStripHost.Height	= sz.Height;
					
					break;
				}
				case TabAlign.Left:
				{
					this.DockPadding.Left	+= sz.Width;

					this.m_TabStripHost.Width	= sz.Width;

					break;
				}
				case TabAlign.Right:
				{
					this.DockPadding.Right	+= sz.Width;

					this.m_TabStripHost.Width	= sz.Width;

					break;
				}
			}
			
			m_TabStripHost.m_TabStrip.Location	= new Point(0, 0);
			
			this.LayoutTabStrip();
			
			if (m_bPainted)
			{
				NControlHelper.EndUpdate(this, true);
			}
		}
		#endregion

		#region Private handlers
		private void OnTabStripSelectedTabChanged(object sender, EventArgs e)
		{
			// Once disposed, selection changes from the strip are ignored so no page activation
			// runs on a torn-down control.
			if (m_bDisposed)
			{
				return;
			}

			this.OnSelectedTabChanged();
		}
		#endregion

		#region Internal methods
		internal void LayoutTabStrip()
		{
			// The tabControl may be null if the control 
			// is created from the toolbox
			if (m_TabPages == null || m_TabPages.Count == 0)
			{
				if (m_TabStripHost != null)
				{
					m_TabStripHost.Size			= System.Drawing.Size.Empty;
					m_TabStripHost.Visible		= false;
				}

				return;
			}

			m_TabStripHost.Visible				= true;

			//apply new back color
			UpdateTabStripBackColor();

			bool	xp						= m_Renderer.m_Palette.m_Scheme == ColorScheme.WindowsDefault && !m_Renderer.m_Palette.m_ThemeEnabled;
			bool	multiDoc				= (this.m_TabStripHost.m_TabStrip.m_TabStyle == TabStyle.MultiDocument);
			// The strip is inset by the border width only in multi-document style; in the other
			// styles it starts at the control's edge.
			int		borderWidth				= multiDoc ? this.m_BorderWidth : 0;
			
			Size sz							= this.m_TabStripHost.m_TabStrip.Size;
			
			switch (this.m_TabStripHost.m_TabStrip.m_TabAlign)
			{
				case TabAlign.Top:
				{
					if (xp)
					{
						m_TabStripHost.Location	= new Point(borderWidth, borderWidth);
						m_TabStripHost.Width	= Width - 2 * borderWidth;
					}
					else
					{
						m_TabStripHost.Location	= new Point(borderWidth, borderWidth);
						m_TabStripHost.Width	= Width - 2 * borderWidth;
					}

					break;
				}
				case TabAlign.Bottom:
				{
					if (xp)
					{
						// Bottom and right placement use the strip's own size; for example, with a
						// height of 200, a strip height of 24 and no inset, the strip's top is at
						// 176.
						m_TabStripHost.Location	= new Point(borderWidth, Height - sz.Height - borderWidth);
						m_TabStripHost.Width	= Width - 2 * borderWidth;
					}
					else
					{
						m_TabStripHost.Location	= new Point(borderWidth, Height - sz.Height - borderWidth);							
						m_TabStripHost.Width	= Width - 2 * borderWidth;
					}

					break;
				}
				case TabAlign.Left:
				{
					if (xp)
					{
						m_TabStripHost.Location	= new Point(borderWidth, borderWidth);
						m_TabStripHost.Height	= Height - 2 * borderWidth;
					}
					else
					{
						m_TabStripHost.Location	= new Point(borderWidth, borderWidth);
						m_TabStripHost.Height	= Height - 2 * borderWidth;
					}

					break;
				}
				case TabAlign.Right:
				{
					if (xp)
					{
						m_TabStripHost.Location	= new Point(Width - sz.Width - borderWidth, borderWidth);
						m_TabStripHost.Height	= Height - 2 * borderWidth;
					}
					else
					{
						m_TabStripHost.Location	= new Point(Width - sz.Width - borderWidth, borderWidth);
						m_TabStripHost.Height	= Height - 2 * borderWidth;
					}

					break;
				}
			}
			
			m_TabStripHost.UpdateLayout();
		}

		internal void UpdateTabStripBackColor()
		{
			// Handle multi-document style back color
			if (this.Parent == null)
			{
				return;
			}

			Color c = this.Parent.BackColor;
						
			// Non-document styles blend with the parent's back colour; multi-document style uses
			// the palette's light control colour, lightened twice.
			if (m_TabStripHost.m_TabStrip.m_TabStyle != TabStyle.MultiDocument)
			{
				m_TabStripHost.BackColor = c;
				m_TabStripHost.m_TabStrip.BackColor = c;
				m_TabStripHost.m_ButtonPanel.BackColor = c;
			}
			else
			{
				c = m_Renderer.m_Palette.m_ColorTable.m_Control.Light;
				c = ControlPaint.Light (c);
				c = ControlPaint.Light (c);

				m_TabStripHost.BackColor = c;
				m_TabStripHost.m_TabStrip.BackColor = c;
				m_TabStripHost.m_ButtonPanel.BackColor = c;
			}
		}
		#endregion

		#region DesignMode

		[Browsable(false)]
		public bool DesignMode
		{
			get
			{
				return base.DesignMode;
			}
		}
		#endregion

		#region Internal Methods
		internal void ComponentChanging()
		{
			// GetService returns a value only while the control is sited, which is normally the
			// case in the designer; these helpers are called from design-mode paths.
			IComponentChangeService changeService = (IComponentChangeService)GetService(typeof(IComponentChangeService));            
			changeService.OnComponentChanging(this, null);
		}

		internal void ComponentChanged()
		{
			IComponentChangeService changeService = (IComponentChangeService)GetService(typeof(IComponentChangeService));            
			changeService.OnComponentChanged(this, null, null, null);
		}
		#endregion

		#region Private Methods
		/// <summary>
		/// Returns the rectangle around which we are drawing the border
		/// </summary>
		/// <returns></returns>
		internal Rectangle GetBorderRectangle()
		{
			NPalette pal		= this.m_Renderer.m_Palette;
			Rectangle rect		= this.ClientRectangle;			

			// Multi-document style borders the whole client area, shrunk by one pixel so the right
			// and bottom lines stay inside the control.
			if (m_TabStripHost.m_TabStrip.m_TabStyle == TabStyle.MultiDocument)
			{
				rect.Width		-= 1;
				rect.Height		-= 1;

				return rect;
			}
			
			bool	xp			= pal.m_Scheme == ColorScheme.WindowsDefault && pal.m_ThemeEnabled;
			bool	hasBorder	= pal.m_Scheme == ColorScheme.WindowsDefault && !pal.m_ThemeEnabled;
			int		borderWidth	= xp ? m_BorderWidth : m_BorderWidth;

			switch (m_TabStripHost.m_TabStrip.m_TabAlign)
			{
				case TabAlign.Top:
				{
					// For top alignment the body starts one border width above the strip's bottom,
					// so the border overlaps the strip's lower edge.
					rect		= new Rectangle(0, this.m_TabStripHost.Bottom - borderWidth,
						this.Width - 1, this.Height - this.m_TabStripHost.Height);

					if (hasBorder)
					{
						rect.Height += 1;
					}					

					break;
				}
				case TabAlign.Bottom:
				{
					rect		= new Rectangle(0, 0, this.Width - 1, this.Height - this.m_TabStripHost.Height + 1);

					break;
				}
				case TabAlign.Left:
				{
					rect		= new Rectangle(this.m_TabStripHost.Width - borderWidth, 0,
						this.Width - this.m_TabStripHost.Width + borderWidth - 1, this.Height - 1);

					break;
				}
				case TabAlign.Right:
				{
					rect		= new Rectangle(0, 0, this.Width - this.m_TabStripHost.Width, this.Height - 1);

					if (hasBorder)
					{
						rect.Width +=1;
					}
					break;
				}
			}

			// The result is clamped so it never starts at a negative position and never gets wider
			// or taller than the control minus one pixel.
			rect.X					= System.Math.Max(0, rect.X);
			rect.Y					= System.Math.Max(0, rect.Y);
			rect.Width				= System.Math.Min(rect.Width, this.Width - 1);
			rect.Height				= System.Math.Min(rect.Height, this.Height - 1);
          
			return rect;
		}

		internal void DetachTabPage(NTabPage page)
		{
			m_TabPages.RemoveSilently(page);

			// Get the tab of the removed page
			NTab tab				= page.m_Tab;
			
			if (tab == null)
			{
				return;
			}

			m_TabStripHost.m_TabStrip.m_Tabs.Remove(tab);
			
			page.m_Tab				= null;
			
			tab.Dispose();

			this.Init();
		}

		internal void AttachTabPage(NTabPage page)
		{
			// The page is added to the collection before its tab is created, and the tab is added
			// to the strip only after UpdateTab has copied the page's values onto it.
			m_TabPages.Add(page);

			//create a tab
			NTab tab = new Nevron.UI.WinForm.Controls.NTab(page);
			page.m_Tab					= tab;
			
			page.SyncTab();
		
			m_TabStripHost.m_TabStrip.m_Tabs.Add(tab);
			
			// Init
			this.Init();
		}
		#endregion

		#region Public Properties


		/// <summary>
		/// Gets the Tab pages for the tab control
		/// </summary>
		[
		DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
		Category("Nevron.TabControl"),
		Description("Gets the NTabPageCollection for that tab control.")
		]
		public NTabPageCollection	TabPages
		{
			get
			{
				return m_TabPages;
			}
		}


		[NObfuscatorVisible(false)]
		bool ShouldSerializeTabPages()
		{
			// Pages are child controls, so they are serialised as controls and not through this
			// collection.
			return false;
		}


		[Category("Nevron.TabControl")]
		[Description("Gets or sets the tab alignment for the tab control.")]
		[DefaultValue(TabAlign.Top)]
		public TabAlign TabAlign
		{
			get
			{
				return m_TabStripHost.m_TabStrip.m_TabAlign;
			}

			set
			{
				if (m_TabStripHost.m_TabStrip.m_TabAlign == value)
				{
					return;
				}

				m_TabStripHost.m_TabStrip.m_TabAlign	= value;

				this.Init();
				this.Refresh();
			}
		}
		[Category("Nevron.TabControl")]
		[Description("Gets or sets the style of the tabs.")]
		[DefaultValue(TabStyle.Standard)]
		public TabStyle TabStyle
		{
			get
			{
				return m_TabStripHost.m_TabStrip.m_TabStyle;
			}

			set
			{
				if (m_TabStripHost.m_TabStrip.m_TabStyle == value)
				{
					return;
				}

				m_TabStripHost.m_TabStrip.m_TabStyle	= value;

				this.Init();
				this.UpdateTabStripBackColor();
			}
		}

		[Category("Nevron.TabControl")]
		[Description("Gets or sets the orientation for the tabs text.")]
		[DefaultValue(TextOrientation.Automatic)]
		public TextOrientation TextOrientation
		{
			get
			{
				return m_TabStripHost.m_TabStrip.m_TextOrientation;
			}

			set
			{
				if (m_TabStripHost.m_TabStrip.m_TextOrientation == value)
				{
					return;
				}

				m_TabStripHost.m_TabStrip.m_TextOrientation	= value;

				this.Init();
			}
		}


		/// <summary>
		/// Gets or sets a boolean value indicating whether the tab control will have arrows
		/// </summary>
		[
		DefaultValue(true),
		Category("Nevron.TabControl"), 
		Description("Gets or sets a value indicating whether the tab control will have scroll arrows.")
		]		
		public bool HasArrows
		{
			get
			{
				return m_TabStripHost.m_ShowScrollButtons;
			}

			set
			{
				if (value == m_TabStripHost.m_ShowScrollButtons)
				{
					return;
				}

				m_TabStripHost.m_ShowScrollButtons		= value;

				// Switching the arrows or close button off also removes those buttons from the
				// panel; switching them on lets UpdateLayout add them again.
				if (!value)
				{
					m_TabStripHost.m_ButtonPanel.Controls.Remove(m_TabStripHost.m_ScrollLeftButton);
					m_TabStripHost.m_ButtonPanel.Controls.Remove(m_TabStripHost.m_ScrollRightButton);
				}
				
				m_TabStripHost.UpdateLayout();
			}
		}


		/// <summary>
		/// Gets or sets a boolean value indicating whether the tab control will have close button
		/// </summary>
		[
		DefaultValue(false),
		Category("Nevron.TabControl"), 
		Description("Gets or sets a value indicating whether the tab control will have a close button.")
		]		
		public bool HasClose
		{
			get
			{
				return m_TabStripHost.m_ShowCloseButton;
			}

			set
			{
				if (value == m_TabStripHost.m_ShowCloseButton)
				{
					return;
				}

				m_TabStripHost.m_ShowCloseButton	= value;

				if (!value)
				{
					m_TabStripHost.m_ButtonPanel.Controls.Remove(m_TabStripHost.m_CloseButton);
				}
				
				m_TabStripHost.UpdateLayout();
			}
		}


		/// <summary>
		/// Gets the height of the tab
		/// </summary>
		[
		DefaultValue(20),
		Category("Nevron.TabControl"),
		Description("Gets or sets the tab height of the control.")
		]		
		public int TabHeight
		{
			get
			{
				return m_TabStripHost.m_TabStrip.m_iTabHeight;
			}
		}

		/// <summary>
		/// Gets or sets the width of the curve used to round the tabs
		/// </summary>
		[
		DefaultValue(4),
		Category("Nevron.TabControl"), 
		Description("Gets or sets the width of the curve that is used to round the tabs.")
		]		
		public int TabCurveWidth
		{
			get
			{
				return m_TabStripHost.m_TabStrip.m_iTabCurveWidth;
			}
			set
			{
				if (value == m_TabStripHost.m_TabStrip.m_iTabCurveWidth)
				{
					return;
				}
				
				m_TabStripHost.m_TabStrip.m_iTabCurveWidth	= value;

				// The strip is only re-measured when it has tabs, but it is always repainted.
				if (m_TabStripHost.m_TabStrip.m_Tabs.Count > 0)
				{
					m_TabStripHost.m_TabStrip.Init();
				}
                
				m_TabStripHost.Refresh();
			}
		}

		/// <summary>
		/// Gets or sets a boolean value indicating whether a tooltip (if any) should be displayed when a tab is hovered
		/// </summary>
		[		
		DefaultValue(true),		
		Category("Nevron.TabControl"), 
		Description("Gets or sets a value whether a tooltip (if any) should be displayed when the mouse hovers a tab.")
		]		
		public bool ShowToolTips
		{
			get
			{
				return m_TabStripHost.m_TabStrip.m_bShowToolTips;
			}
			set
			{
				m_TabStripHost.m_TabStrip.m_bShowToolTips	= value;
			}
		}

		/// <summary>
		/// Gets or sets the image list associated with this TabControl
		/// </summary>
		[
		DefaultValue(null),
		Category("Nevron.TabControl"), 
		Description("Gets or sets the image list associated with the tab control.")
		]
		public ImageList ImageList
		{
			get
			{
				return m_TabStripHost.m_TabStrip.m_ImageList;
			}
			set
			{
				m_TabStripHost.m_TabStrip.m_ImageList	= value;
				m_TabStripHost.m_TabStrip.Init();
			}
		}


		/// <summary>
		/// Gets or sets the SelectedTab. Note that this is the page that belongs to the tab
		/// not the tab itself.
		/// </summary>
		[
			Browsable(false),
			DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)
		]
		public NTabPage SelectedTab
		{
			get
			{
				NTab tab				= m_TabStripHost.m_TabStrip.m_SelectedTab;

				if (tab == null)
				{
					return null;
				}

				return tab.m_Param as NTabPage;
			}
			set
			{
				// Assigning a page that has no tab in this control is ignored.
				NTab tab				= m_TabPages.GetTab(value);

				if (tab != null)
				{
					m_TabStripHost.m_TabStrip.SetSelected(tab);
				}
			}
		}


		/// <summary>
		/// Gets or sets the SelectedIndex
		/// </summary>
		[
			Browsable(false)
		]
		public int SelectedIndex
		{
			get
			{
				return m_TabStripHost.m_TabStrip.m_Tabs.IndexOf(m_TabStripHost.m_TabStrip.m_SelectedTab);
			}
			set
			{
				// An out-of-range index is ignored without raising an error; the getter returns -1
				// when nothing is selected.
				if (value < 0 || value > m_TabStripHost.m_TabStrip.m_Tabs.Count - 1)
				{
					return;
				}

				NTab tab						= m_TabStripHost.m_TabStrip.m_Tabs[value];
			
				m_TabStripHost.m_TabStrip.SetSelected(tab);
			}
		}

		/// <summary>
		/// Gets or sets a boolean value indicating whether the user can reorder tabs using dragging
		/// </summary>
		[
		DefaultValue(false),
		Category("Nevron.TabControl"), 
		Description("Gets or sets a value whether user can reorder tabs using mouse dragging.")
		]		
		public bool AllowTabReorder
		{
			get
			{
				return m_TabStripHost.m_TabStrip.m_bAllowTabReorder;
			}

			set
			{
				m_TabStripHost.m_TabStrip.m_bAllowTabReorder	= value;
			}
		}


		/// <summary>
		/// Gets or sets a boolean value indicating whether each tab will display feedback when hovered
		/// </summary>
		[
		DefaultValue(true),
		Category("Nevron.TabControl"), 
		Description("Gets or sets a value whether each tab will display feedback when hovered.")
		]		
		public bool HotTrack
		{
			get
			{
				return m_TabStripHost.m_TabStrip.m_bHotTrack;
			}

			set
			{
				m_TabStripHost.m_TabStrip.m_bHotTrack	= value;
			}
		}


		/// <summary>
		/// Gets or sets a boolean value indicating whether the selected tab will paint a focus rect
		/// </summary>
		[
		DefaultValue(true),
		Category("Nevron.TabControl"), 
		Description("Gets or sets a value whether a selected tab will display focus rect.")
		]		
		public bool ShowFocusRect
		{
			get
			{
				return m_TabStripHost.m_TabStrip.m_bShowFocusRect;
			}

			set
			{
				m_TabStripHost.m_TabStrip.m_bShowFocusRect	= value;

				this.Refresh();
			}
		}


		// fx
		/// <summary>
		/// Gets or sets the background color
		/// </summary>
		[Browsable(false)]
		[EditorBrowsable(EditorBrowsableState.Never)]
		new public Color BackColor
		{
			get
			{
				return base.BackColor;
			}

			set
			{
				base.BackColor			= value;
			}
		}


		[NObfuscatorVisible(false)]
		bool ShouldSerializeBackColor ()
		{
			return false;
		}


		/// <summary>
		/// Gets or sets the fore color
		/// </summary>
		[Browsable(false)]
		[EditorBrowsable(EditorBrowsableState.Never)]
		new public Color ForeColor
		{
			get
			{
				return base.ForeColor;
			}

			set
			{
				base.ForeColor			= value;
			}
		}

		[NObfuscatorVisible(false)]
		bool ShouldSerializeForeColor ()
		{
			return false;
		}



		// focus
		/// <summary>
		/// Gets or sets a boolean value indicating whether the control can be selected
		/// </summary>
		[
		Browsable(false)
		]		
		public bool Selectable
		{
			get
			{
				return m_TabStripHost.m_TabStrip.m_bSelectable;
			}

			set
			{
				// This goes through the strip's property and not its field, unlike the other
				// flags, so any side effects of that setter still run.
				m_TabStripHost.m_TabStrip.Selectable = value;
			}
		}


		/// <summary>
		/// Gets or sets a boolean value indicating whether the tab control will paint a theme background on XP mode
		/// </summary>
		[
		DefaultValue(false),
		Category("Nevron.TabControl"), 
		Description("Gets or sets a value whether a theme background when current color scheme is WindowsDefault.")
		]		
		public bool DrawThemeBackground
		{
			get
			{
				return m_bDrawThemeBackground;
			}

			set
			{
				if ( m_bDrawThemeBackground == value )
				{
					return;
				}

				m_bDrawThemeBackground = value;

				Invalidate(true);
			}
		}
		#endregion

	}
	#endregion


}

/*
 * Hosts a vertical stack of NBand controls and paints their caption buttons and a 3D border from a
 * palette. NPanelBar rejects any child that is not an NBand and mirrors each added or removed
 * child into its NBandCollection. It re-runs ArrangeBands on load, layout, add, remove and border
 * updates, so bands sit one under another inside a margin equal to the border width. Colors and
 * styles come from the NPanelBarRenderer the panel bar owns, and ApplyPalette pushes that
 * renderer's palette onto the panel bar, its hosted controls and its border. The renderer picks
 * gradients, theme states or 3D borders for each caption button from the band's expanded or
 * collapsed state and the button's interactive state.
 */
namespace Nevron.UI.WinForm.Controls
{
#region using
using System;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Design;
using System.Drawing.Drawing2D;
using System.Windows.Forms;
using System.Windows.Forms.Design;
#endregion

#region NPanelBar Class

	/// <summary>
	/// Contains a NBandCollection, inherited from UserControl.
	/// </summary>
	[
	Designer(typeof(Nevron.UI.WinForm.Controls.NPanelBarDesigner)),
	DefaultProperty("Bands"),
	ToolboxBitmap(typeof(NPanelBar), "Resources.ToolboxBitmaps.NPanelBar.bmp"),
	LicenseProvider(typeof(Nevron.UI.WinForm.Controls.NPanelBar_LicenseProvider))
	]
public class NPanelBar : System.Windows.Forms.UserControl, INRendererProvider, INPaletteProvider, INImageListProvider, INControlBorderProvider
{
	#region Constructor

	/// <summary>
	/// Turns on owner-drawn, double-buffered painting that repaints on resize. The border, band
	/// collection and renderer must exist before ApplyPalette runs, because ApplyPalette reads the
	/// renderer's palette and updates the border.
	/// </summary>
	public NPanelBar()
	{
		System.ComponentModel.LicenseManager.IsValid(this.GetType());
		this.SetStyle(ControlStyles.AllPaintingInWmPaint, true);
		this.SetStyle(ControlStyles.UserPaint, true);
		this.SetStyle(ControlStyles.DoubleBuffer, true);
		this.SetStyle(ControlStyles.ResizeRedraw, true);

		m_Border = new NControlBorder(this);
		m_Bands = new NBandCollection(this);
		m_Renderer = new NPanelBarRenderer(this);

		// With a null argument nothing is copied, so only the renderer's default palette colors
		// are pushed out.
		ApplyPalette(null);
	}

	#endregion	
	#region Events

	protected override void OnLoad(EventArgs e)
	{
		base.OnLoad (e);

		// make sure that the nested child band controls are valid
		ArrangeBands();

		// apply current values of the palette and renderer so that
		// the appearance is updated
		ApplyPalette(null);
	}

	/// <summary>
	/// The base fills the background first, and then the renderer draws the frame over it.
	/// </summary>
	protected override void OnPaintBackground(PaintEventArgs e)
	{
		base.OnPaintBackground (e);

		m_Renderer.DrawParentBorder(e.Graphics);
	}

	protected override void OnLayout(LayoutEventArgs levent)
	{
		base.OnLayout (levent);
		ArrangeBands();
	}

	/// <summary>
	/// A non-NBand child is removed from Controls before the throw, so it does not stay hosted.
	/// AddBandInternal runs before the base call, so the band's state and position are already set
	/// when ControlAdded handlers see it.
	/// </summary>
	protected override void OnControlAdded(ControlEventArgs e)
	{
		NBand band = e.Control as NBand;
		if(band == null)
		{
			Controls.Remove(e.Control);

			throw new ArgumentException("You may add only NBand objects to a NPanelBar control.");
		}

		AddBandInternal(band);

		base.OnControlAdded (e);
	}

	/// <summary>
	/// By the time RemoveBandInternal runs, the band is already gone from Controls, so index 0
	/// refers to the remaining bands.
	/// </summary>
	protected override void OnControlRemoved(ControlEventArgs e)
	{
		base.OnControlRemoved (e);

		NBand band = e.Control as NBand;
		if(band == null)
		{
			return;
		}

		RemoveBandInternal(band);
	}

	#endregion
	#region Renderer

	[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),Browsable(false)]
	public virtual NUIRenderer Renderer
	{
		get
		{
			return m_Renderer;
		}
		// A null value fails the type test and also throws. The new renderer takes a copy of the
		// old palette's values and inheritance, so a renderer swap keeps the current appearance.
		// The back-reference to this panel bar is then reset.
		set
		{
			if(!(value is NPanelBarRenderer))
			{
				throw new ArgumentException("You may assign only a valid NPanelBarRenderer to a NPanelBar control.");
			}

			// remember the current properties
			value.Palette.Copy(m_Renderer.Palette);
			value.Palette.Inheritance = m_Renderer.Palette.Inheritance;

			m_Renderer = value as NPanelBarRenderer;
			m_Renderer.m_Parent = this;

			this.Refresh();
		}
	}

	#endregion
	#region INPaletteProvider Members

	/// <summary>
	/// Gets or sets the NPalette used to render the control.
	/// </summary>
	[
	Description("Gets or sets the NPalette used to render the control."),
	Category("Nevron.PaletteProvider"),
	DesignerSerializationVisibility(DesignerSerializationVisibility.Content)
	]
	public NPalette Palette
	{
		get
		{
			return m_Renderer.Palette;
		}
		// The incoming palette takes over the old inheritance setting. Only the renderer's palette
		// changes and the control repaints; BackColor, ForeColor and hosted controls are updated
		// only through ApplyPalette.
		set
		{
			if(value == null)
			{
				throw new ArgumentException("You may not assign null as Palette.");
			}

			// remember inheritance
			value.Inheritance = m_Renderer.Palette.Inheritance;

			// assign palette
			m_Renderer.Palette = value;

			// redraw
			this.Refresh();
		}
	}

	/// <summary>
	/// Gets or sets a value which Palette value will be applied on a higher level Palette change.
	/// </summary>
	[
	Description("Gets or sets a value which Palette value will be applied on a higher level Palette change."),
	Category("Nevron.PaletteProvider"),
	DefaultValue(PaletteInheritance.All)
	]
	public PaletteInheritance PaletteInheritance
	{
		get
		{
			return this.Palette.Inheritance;
		}
		set
		{
			this.Palette.Inheritance = value;
		}
	}

	/// <summary>
	/// A non-null palette is copied by value into the renderer's own palette, so later changes to
	/// the argument do not reach this control.
	/// </summary>
	public virtual void ApplyPalette(NPalette palette)
	{
		if(palette != null)
		{
			m_Renderer.Palette.Copy(palette);
		}

		// update properties
		this.BackColor = m_Renderer.Palette.ColorTable.Control;
		this.ForeColor = m_Renderer.Palette.ColorTable.ControlText;

		// update all controls hosted by the panel bar using the palette provided
		NUIManager.UpdateChildControls(this, m_Renderer.Palette);

		// update the border
		m_Border.Update();
	}
	
	/// <summary>
	/// The designer writes the palette only when the palette itself reports a change from its
	/// defaults.
	/// </summary>
	[Nevron.Utility.NObfuscatorVisible(false)]
	private bool ShouldSerializePalette()
	{
		return m_Renderer.Palette.ShouldSerialize();
	}
	#endregion
	#region INControlBorderProvider Members

	/// <summary>
	/// Gets the NControlBorder object that manages the border around the control.
	/// </summary>
	[
	Description("Gets the NControlBorder object that manages the border around the control."),
	Category("Nevron.PanelBar"),
	DesignerSerializationVisibility(DesignerSerializationVisibility.Content)
	]
	public NControlBorder Border
	{
		get
		{
			return m_Border;
		}
	}
	
	[Nevron.Utility.NObfuscatorVisible(false)]
	private bool ShouldSerializeBorder()
	{
		return NUISystem.ShouldSerializeObject(m_Border);
	}

	/// <summary>
	/// The margin follows the border width, so rearranging moves the bands inside the new frame
	/// before the repaint.
	/// </summary>
	[EditorBrowsable(EditorBrowsableState.Never)]
	public virtual void UpdateBorder()
	{
		m_Margin = m_Border.BorderWidth;
		ArrangeBands();
		this.Refresh();
	}

	#endregion


	#region WinDef 3DBorder Support

	/// <summary>
	/// For the WindowsDefault scheme, a themed palette gives Flat and an unthemed one gives Sunken.
	/// Other schemes map Light3D to SunkenOuter and every other style to Flat.
	/// </summary>
	[Browsable(false)]
	public BorderStyle3D DefaultBorderStyle
	{
		get
		{
			if(m_Renderer.Palette.Scheme == ColorScheme.WindowsDefault)
			{
				return m_Renderer.Palette.ThemeEnabled?BorderStyle3D.Flat:BorderStyle3D.Sunken;
			}

			Style3D style = m_Renderer.Palette.Style3D;

			switch(style)
			{
				case Style3D.Light3D:
					return BorderStyle3D.SunkenOuter;
				default:
					return BorderStyle3D.Flat;
			}
		}
	}

	/// <summary>
	/// A Default style is first resolved through DefaultBorderStyle. For example, WindowsDefault
	/// with themes on resolves to Flat, which reports 1 whatever the border's own width is.
	/// </summary>
	[Browsable(false)]
	public int BorderWidth
	{
		get
		{
			if(m_Border == null)
			{
				return 0;
			}
			
			BorderStyle3D border3DStyle = m_Border.Style;
		
			if(border3DStyle == BorderStyle3D.Default)
			{
				border3DStyle = this.DefaultBorderStyle;
			}
			switch(border3DStyle)
			{
				case BorderStyle3D.Flat:
					return 1;
				default:
					return m_Border.BorderWidth;
			}			
		}
	}
	/// <summary>
	/// Always true; the border is treated as hot in every state.
	/// </summary>
	[Browsable(false)]
	public bool IsBorderHot
	{
		get
		{
			return true;
		}
	}
	[Browsable(false)]
	public Color DefaultBaseBorderColor
	{
		get
		{
			return m_Renderer.Palette.ColorTable.Control;
		}
	}

	#endregion
	#region Custom Events

	//information on the newly expanded band.
	private static readonly object EVENT_BAND_EXPANDED = new object();
		
	/// <summary>
	/// Occurs when a new panel bar expands.
	/// </summary>
	public event BandEventHandler BandExpanded
	{
		add
		{
			Events.AddHandler(EVENT_BAND_EXPANDED, value);
		}
		remove
		{
			Events.RemoveHandler(EVENT_BAND_EXPANDED, value);
		}
	}

	//information on the newly expanding band; user can cancel the expanding process.
	private static readonly object EVENT_BAND_EXPANDING = new object();

	/// <summary>
	/// Occurs when a new panel bar is about to be expanded.
	/// </summary>
	public event BandExpandingEventHandler BandExpanding
	{
		add
		{
			Events.AddHandler(EVENT_BAND_EXPANDING, value);
		}
		remove
		{
			Events.RemoveHandler(EVENT_BAND_EXPANDING, value);
		}
	}

	#endregion
	#region Misc

	/// <summary>
	/// Every child can be cast to NBand because OnControlAdded refuses any other kind of control.
	/// </summary>
	internal bool HasExpandedBand()
	{
		foreach(NBand band in Controls)
		{
			if(band.State == BandState.Expanded)
			{
				return true;
			}
		}
		return false;
	}

	#endregion
	#region BandManagement
	/// <summary>
	/// Walks the children in Controls order, sizing and stacking each band. For example, with
	/// margin 2, an expanded first band of expand height 100 goes at (2,2), and the next collapsed
	/// band goes at (2,102) with its caption height. Every band is Width minus 4 wide.
	/// </summary>
	public void ArrangeBands()
	{
		if(Controls.Count == 0)
		{
			return;
		}

		NBand currentBand, previousBand;
		 
		for (int i=0; i < Controls.Count; i++)
		{
			currentBand = (NBand)Controls[i];

			// An expanded band takes its full expand height; a collapsed band shows only its
			// caption.
			if(currentBand.m_State == BandState.Expanded)
			{
				currentBand.Height = currentBand.GetExpandHeight();				
			}
			else
			{
				currentBand.Height = currentBand.CaptionHeight;
			}
			
			if(i == 0)
			{
				currentBand.Location = new Point(m_Margin, m_Margin);
			}
			else
			{
				previousBand = (NBand)Controls[i-1];
				if(previousBand.m_State == BandState.Expanded)
				{
					currentBand.Location = new Point(m_Margin, previousBand.Bottom);
				}
				else
				{
					currentBand.Location = new Point(m_Margin, previousBand.Bottom);
				}	
			}
			currentBand.Width = (Width - (2 * m_Margin));
		}
	}
	#endregion
	#region ExpandBands
	[EditorBrowsable(EditorBrowsableState.Never)]
	public bool GetDesignMode()
	{
		return DesignMode;
	}

	/// <summary>
	/// Returns the first expanded band in Controls order, or null when none is expanded.
	/// </summary>
	public NBand GetExpandedBand()
	{
		foreach(NBand band in Controls)
		{
			if(band.m_State == BandState.Expanded)
			{
				return band;
			}
		}
		return null;
	}

	/// <summary>
	/// Handlers are looked up in the control's event list, so the call does nothing when none are
	/// attached.
	/// </summary>
	protected internal virtual void OnBandExpanding(NBandCancelEventArgs args)
	{
		BandExpandingEventHandler eventDelegate = 
			(this.Events[EVENT_BAND_EXPANDING] as BandExpandingEventHandler);

		if (eventDelegate == null) 
		{
			return;
		}
		eventDelegate(this, args);
	}

	protected internal virtual void OnBandExpanded(NBandEventArgs args)
	{
		BandEventHandler eventDelegate = 
			(this.Events[EVENT_BAND_EXPANDED] as BandEventHandler);

		if (eventDelegate == null) 
		{
			return;
		}
		eventDelegate(this, args);
	}

	#endregion
	#region Package methods

	/// <summary>
	/// A band that lands at index 0 is marked expanded, so a freshly filled panel bar opens its
	/// first band. The Contains check keeps the collection free of duplicates when the band is
	/// already listed in it.
	/// </summary>
	internal void AddBandInternal(NBand band)
	{
		if(Controls.IndexOf(band) == 0) //first band added
		{
			band.m_State = BandState.Expanded;
		}
		ArrangeBands();
	
		if(m_Bands.Contains(band))
		{
			return;
		}
		m_Bands.Add(band);
	}

	/// <summary>
	/// When the removed band was expanded and any band remains, the band now at index 0 becomes
	/// expanded, so an expanded band is still shown after removal.
	/// </summary>
	internal void RemoveBandInternal(NBand band)
	{
		bool removedIsFirst = 
			(band.m_State == BandState.Expanded) && Controls.Count > 0;
		if(removedIsFirst)
		{
			NBand newFirstBand = Controls[0] as NBand;
			newFirstBand.m_State = BandState.Expanded;
		}
		ArrangeBands();

		if(m_Bands.Contains(band))
		{
			m_Bands.Remove(band);
		}
	}
	#endregion
	#region Public properties
	/// <summary>
	/// Use this property to add bands to the panel bar.
	/// </summary>
	[
	Description("Use this property to add bands to the panel bar."),
	Category("Nevron.PanelBar"),
	DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)
	]
	public NBandCollection Bands 
	{
		get
		{
			return m_Bands;
		}
	}

	/// <summary>
	/// Always false, so the designer never writes the Bands property.
	/// </summary>
	[Nevron.Utility.NObfuscatorVisible(false)]
	private bool ShouldSerializeBands()
	{
		return false;
	}

	/// <summary>
	/// Gets or sets the image list for the panel bar.
	/// </summary>
	[
	Description("Gets or sets the image list for the panel bar."),
	Category("Nevron.PanelBar"),
	DefaultValue(null)
	]
	public ImageList ImageList
	{
		get
		{
			return m_ImageList;
		}
		// The list is pushed to each band's caption button. A repaint happens only when a non-null
		// list is set.
		set
		{
			this.m_ImageList = value;

			foreach(NBand band in Controls)
			{
				band.m_CaptionButton.ImageList = value;
			}

			if(m_ImageList != null)
			{
				// redraw the panelbar
				this.Refresh();
			}
		}
	}


	#region Hidden properties

	/// <summary>
	/// Hidden and never serialized, because ApplyPalette sets it from the palette's Control color.
	/// </summary>
	[Browsable(false),EditorBrowsable(EditorBrowsableState.Never)]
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

	[Nevron.Utility.NObfuscatorVisible(false)]
	private bool ShouldSerializeBackColor()
	{
		return false;
	}
	
	/// <summary>
	/// Hidden and never serialized, because ApplyPalette sets it from the palette's ControlText
	/// color.
	/// </summary>
	[Browsable(false),EditorBrowsable(EditorBrowsableState.Never)]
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

	[Nevron.Utility.NObfuscatorVisible(false)]
	private bool ShouldSerializeForeColor()
	{
		return false;
	}
	#endregion
	#endregion

	#region Implementation data

	internal NBandCollection m_Bands;

	internal ImageList m_ImageList;
	internal NPanelBarRenderer m_Renderer;
	/// <summary>
	/// Starts at 0 and changes only in UpdateBorder, which sets it to the border width.
	/// </summary>
	internal int m_Margin = 0;

	internal NControlBorder m_Border;

	#endregion
}

#endregion
#region NPanelBarRenderer Class
/// <summary>
/// Draws the panel bar's frame and each band's caption button: background, border, text and image.
/// It switches to theme-based or ControlPaint drawing when the palette uses the WindowsDefault
/// scheme.
/// </summary>
public class NPanelBarRenderer : NControlRenderer
{
	#region Constructor

	public NPanelBarRenderer(NPanelBar parent) : base(parent)
	{
	}

	protected override void CreatePaletteCore()
	{
		m_Palette = new NPanelBarDefaultPalette();
	}

	#endregion

	#region DrawParentBorder,DrawParentBackground
	/// <summary>
	/// Example: a 200x100 panel with border width 3 gives the outer rectangle (0,0,199,99). The
	/// inner width 2 shrinks it to (2,2,195,95), which is outlined in BackColor before the
	/// rectangle is restored for the 3D frame. The pen uses the border's explicit base color, or
	/// the palette's ControlBorder color when that base color is empty.
	/// </summary>
	protected internal override void DrawParentBorder(Graphics g)
	{
		NPanelBar panelBar = m_Parent as NPanelBar;
		if(panelBar == null  || panelBar.m_Border.BorderWidth == 0)
		{
			return;
		}

		// draw the inner border
		Rectangle parentBounds = panelBar.Bounds;
		Rectangle innerBounds = new Rectangle(0, 0, parentBounds.Width - 1, parentBounds.Height - 1);
		int innerBorderWidth = panelBar.m_Border.BorderWidth - 1;
		if(innerBorderWidth > 0)
		{
			innerBounds.Inflate(-innerBorderWidth, -innerBorderWidth);
			m_Pen.Color = panelBar.BackColor;
			g.DrawRectangle(m_Pen, innerBounds);

			innerBounds.Inflate(innerBorderWidth, innerBorderWidth);
		}

		// get the border style
		BorderStyle3D borderStyle3D = panelBar.m_Border.Style;
		
		if(borderStyle3D == BorderStyle3D.Default)
		{
			borderStyle3D = panelBar.DefaultBorderStyle;
		}

		// get the base border color
		Color baseBorderColor = panelBar.m_Border.BaseColor;

		// draw a border around the whole control
		m_Pen.Color = (panelBar.m_Border.m_BaseColor == Color.Empty) ?
			m_Palette.ColorTable.ControlBorder : panelBar.m_Border.m_BaseColor;

		NUIRenderer.DrawBorder3D(g, innerBounds, borderStyle3D, panelBar.m_Border.BaseColor, m_Pen.Color);
	}

	/// <summary>
	/// Fills a top-to-bottom gradient (90 degrees) from Control to ControlDark. Nothing is drawn
	/// when the parent is only one pixel wide or tall, since the width or height minus one is then
	/// zero.
	/// </summary>
	protected internal override void DrawParentBackground(Graphics g)
	{
		Rectangle innerBounds = new Rectangle(0, 0, m_Parent.Width - 1, m_Parent.Height - 1);
		if(innerBounds.Width == 0 || innerBounds.Height == 0)
		{
			return;
		}

		LinearGradientBrush shadowBrush = new LinearGradientBrush(innerBounds,
			m_Palette.m_ColorTable.m_Control.Color,
			m_Palette.m_ColorTable.m_ControlDark.Color,
			90);
		g.FillRectangle(shadowBrush, innerBounds);
		shadowBrush.Dispose();
	}
	#endregion
	#region DrawButton : Background, Border, Text, Image
	/// <summary>
	/// The gradient ends come from the band state and the button's last interactive state. An
	/// expanded band uses the Checked colors, or the Pressed colors while hovered. A collapsed band
	/// uses Control, Highlight or Pressed colors for default, hovered or pressed.
	/// </summary>
	protected internal virtual void DrawButtonBackground(Graphics g, NBand band)
	{
		if(m_Palette.Scheme == ColorScheme.WindowsDefault)
		{
			this.DrawButtonBackgroundWinDef(g, band);
			return;
		}
		
		Rectangle bounds = band.m_CaptionButton.ClientRectangle;
		if(bounds.Width == 0 || bounds.Height == 0)
		{
			return;
		}

		Color startColor = Color.Empty, endColor = Color.Empty;
		switch(band.m_State)
		{
			case BandState.Expanded:
				switch(band.m_CaptionButton.m_Info.m_OldState)
				{
					case InteractiveState.Default:
					case InteractiveState.Pressed:
						startColor = m_Palette.m_ColorTable.m_CheckedLight.Color;
						endColor = m_Palette.m_ColorTable.m_CheckedDark.Color;
						break;
					case InteractiveState.Hovered:
						startColor = m_Palette.m_ColorTable.m_PressedLight.Color;
						endColor = m_Palette.m_ColorTable.m_PressedDark.Color;
						break;
				}
				break;

			case BandState.Collapsed:
				switch(band.m_CaptionButton.m_Info.m_OldState)
				{
					case InteractiveState.Default:
						startColor = m_Palette.m_ColorTable.m_Control.Color;
						endColor = m_Palette.m_ColorTable.m_ControlDark.Color;
						break;
					case InteractiveState.Hovered:
						startColor = m_Palette.m_ColorTable.m_HighlightLight.Color;
						endColor = m_Palette.m_ColorTable.m_HighlightDark.Color;
						break;

					case InteractiveState.Pressed:
						startColor = m_Palette.m_ColorTable.m_PressedLight.Color;
						endColor = m_Palette.m_ColorTable.m_PressedDark.Color;
						break;
				}
				break;
		}

		LinearGradientBrush shadowBrush = new LinearGradientBrush(bounds, startColor, endColor, 90);
		g.FillRectangle(shadowBrush, bounds);
		shadowBrush.Dispose();
	}

	/// <summary>
	/// Without themes, the whole drawing surface is cleared to the Control color. With themes, the
	/// BUTTON theme class is drawn with a state chosen from the band and button state.
	/// </summary>
	protected internal virtual void DrawButtonBackgroundWinDef(Graphics g, NBand band)
	{
		Rectangle bounds = band.m_CaptionButton.ClientRectangle;

		if(!m_Palette.ThemeEnabled)
		{
			g.Clear(m_Palette.ColorTable.Control);
			return;
		}

		int stateId = 0;
		int itemId = 1;	//BUTTON.PUSHBUTTON
		switch(band.m_State)
		{
			case BandState.Expanded:
				switch(band.m_CaptionButton.m_Info.m_OldState)
				{
					case InteractiveState.Default:
					case InteractiveState.Pressed:
						stateId = 3;	//PBS_PRESSED
						break;

					case InteractiveState.Hovered:
						stateId = 5;	//PBS_DEFAULTED
						break;
				}
				break;

			case BandState.Collapsed:
				switch(band.m_CaptionButton.m_Info.m_OldState)
				{
					case InteractiveState.Default:
						stateId = 1;	//PBS_NORMAL
						break;

					case InteractiveState.Pressed:
						stateId = 3;	//PBS_PRESSED
						break;

					case InteractiveState.Hovered:
						stateId = 2;	//PBS_HOT
						break;
				}
				break;
		}

		NUIRenderer.DrawThemeBackground(m_Parent.Handle, "BUTTON", g, itemId, stateId, bounds);
	}

	/// <summary>
	/// The rectangle is shrunk by one so the right and bottom edges fall inside the button. Button
	/// styles come from the resolved panel border style through GetButtonBorderStyle.
	/// </summary>
	protected internal virtual void DrawButtonBorder(Graphics g, NBand band)
	{
		if(m_Palette.Scheme == ColorScheme.WindowsDefault)
		{
			this.DrawButtonBorderWinDef(g, band);
			return;
		}

		NPanelBar panelBar = m_Parent as NPanelBar;

		Rectangle bounds = band.m_CaptionButton.ClientRectangle;
		bounds.Width -= 1;
		bounds.Height -= 1;

		BorderStyle3D border3DStyle = panelBar.m_Border.Style;
		if(border3DStyle == BorderStyle3D.Default)
		{
			border3DStyle = panelBar.DefaultBorderStyle;
		}

		BorderStyle3D buttonBorderStyle = GetButtonBorderStyle(border3DStyle, band, 
			band.m_CaptionButton.m_Info.m_OldState);

		Color baseColor = panelBar.m_Border.BaseColor;
		m_Pen.Color = (panelBar.m_Border.m_BaseColor == Color.Empty) ?
			m_Palette.ColorTable.ControlBorder : panelBar.m_Border.m_BaseColor;
		BorderPart borderPart;

		switch(buttonBorderStyle)
		{
			case BorderStyle3D.None:
				return;
			case BorderStyle3D.Flat:
				// With a thin panel border, only the top and bottom edges that GetBorderParts
				// reports are drawn, not a full rectangle.
				if(panelBar.m_Border.BorderWidth > 1)
				{
					g.DrawRectangle(m_Pen, bounds);
				}
				else
				{
					borderPart = band.m_CaptionButton.GetBorderParts();
					if((borderPart &  BorderPart.Top) == BorderPart.Top)
					{
						g.DrawLine(m_Pen, 0, 0, bounds.Right, 0);
					}
					if((borderPart &  BorderPart.Bottom) == BorderPart.Bottom)
					{
						g.DrawLine(m_Pen, 0, bounds.Height, bounds.Right, bounds.Height);
					}
				}
				break;
			default:
				NUIRenderer.DrawBorder3D(g, bounds, buttonBorderStyle, baseColor, m_Pen.Color);
				break;
		}
	}

	/// <summary>
	/// Themed drawing returns at once because the theme background already includes the border.
	/// Otherwise a Windows 3D border is drawn: raised for an expanded band, and raised or flat for
	/// a collapsed one depending on whether it is pressed.
	/// </summary>
	protected internal virtual void DrawButtonBorderWinDef(Graphics g, NBand band)
	{
		if(m_Palette.ThemeEnabled)
		{
			return;
		}

		Rectangle bounds = band.m_CaptionButton.ClientRectangle;
		Border3DStyle buttonBorderStyle = Border3DStyle.Flat;
		switch(band.m_State)
		{
			case BandState.Expanded:
				buttonBorderStyle = Border3DStyle.Raised;
				break;

			case BandState.Collapsed:
				switch(band.m_CaptionButton.m_Info.m_OldState)
				{
					case InteractiveState.Default:
					case InteractiveState.Hovered:
						buttonBorderStyle = Border3DStyle.Raised;
						break;

					case InteractiveState.Pressed:
						buttonBorderStyle = Border3DStyle.Flat;
						break;
				}
				break;
		}
		ControlPaint.DrawBorder3D(g, bounds, buttonBorderStyle);
	}

	/// <summary>
	/// Default buttons use ControlText. Hovered or pressed buttons use HighlightText, except under
	/// the WindowsDefault scheme, where ControlText is kept.
	/// </summary>
	protected internal virtual void DrawButtonText(Graphics g, NBand band)
	{
		Rectangle bounds = GetButtonTextRect(band);
		switch(band.m_CaptionButton.m_Info.m_OldState)
		{
			case InteractiveState.Default:
				m_Brush.Color = m_Palette.ColorTable.ControlText;
				break;
			case InteractiveState.Hovered:
			case InteractiveState.Pressed:
				m_Brush.Color = m_Palette.Scheme == ColorScheme.WindowsDefault ?
					m_Palette.ColorTable.ControlText :
					m_Palette.m_ColorTable.m_HighlightText.Color;
				break;
		}
		   
		g.DrawString(
			band.m_CaptionButton.Text, band.Font, m_Brush, bounds, m_StringFormat);
	}

	/// <summary>
	/// Returns without drawing when the caption button has no image. The band's disabled state is
	/// passed to DrawImage.
	/// </summary>
	protected internal virtual void DrawButtonImage(Graphics g, NBand band)
	{
		Image bandImage = band.m_CaptionButton.m_Info.GetImage();
		if(bandImage == null)
		{
			return;
		}

		Rectangle bounds = GetButtonImageRect(band);

		NUIRenderer.DrawImage(g, bandImage, bounds, !band.Enabled, false);
	}

	/// <summary>
	/// Places the text after the image inside the image-plus-text block. Example: a 200-wide button
	/// with an 80-wide text and a 16-wide image gives a combined width of 100 and offset 20. Center
	/// gives x = 50 + 20 = 70, Left gives 24, and Right gives 200 - 80 - 4 = 116. Width is capped
	/// at the button width minus 4, x is at least 4, and the rectangle spans the full button
	/// height.
	/// </summary>
	protected internal virtual Rectangle GetButtonTextRect(NBand band)
	{
		Rectangle bounds = band.m_CaptionButton.ClientRectangle;

		Size imageSize = band.m_CaptionButton.m_Info.ImageSize;
		Size textSize = band.m_CaptionButton.m_Info.m_Dimension;
		Size combinedSize = GetCombinedSize(band);
		int i = combinedSize.Width - textSize.Width;

		int x = 0, y = 0;
		switch(band.TextAlign)
		{
			case HorizontalAlignment.Center:
				x = (bounds.Width - combinedSize.Width) / 2 + i;
				break;
			case HorizontalAlignment.Right:
				x = bounds.Width - textSize.Width - 4;
				break;
			default: // HorizontalAlignment.Left:
				x = 4 + i;
				break;
		}
		// shrink the text so that it fits in the button
		textSize.Width = Math.Min(textSize.Width, bounds.Width - 4);
		x = Math.Max(x, 4);
		return new Rectangle(x, y, textSize.Width, bounds.Height);
	}

	/// <summary>
	/// Centers the image vertically and puts it at the start of the image-plus-text block. With the
	/// same numbers as GetButtonTextRect, Center gives x = 50 and Right gives 96, which leaves the
	/// 4-pixel gap before text at 116.
	/// </summary>
	protected internal virtual Rectangle GetButtonImageRect(NBand band)
	{
		Rectangle bounds = band.m_CaptionButton.ClientRectangle;

		Size imageSize = band.m_CaptionButton.m_Info.ImageSize;
		Size combinedSize = GetCombinedSize(band);

		int x = 0;
		int y = (bounds.Height - imageSize.Height) / 2;
			
		switch(band.TextAlign)
		{
			case HorizontalAlignment.Left:
				x = 4;
				break;
			case HorizontalAlignment.Center:
				x = (bounds.Width - combinedSize.Width) / 2;
				break;
			case HorizontalAlignment.Right:
				x = bounds.Width - combinedSize.Width - 4;
				break;
		}
		return new Rectangle(x, y, imageSize.Width, imageSize.Height);
	}

	/// <summary>
	/// Maps the panel's border style, the band state and the interactive state to a caption button
	/// style. Pressed collapsed buttons go flat, or sunken under RaisedFrame. Styles not listed,
	/// such as None, give None, so DrawButtonBorder draws nothing.
	/// </summary>
	protected internal virtual BorderStyle3D GetButtonBorderStyle(BorderStyle3D barBorder, NBand band, InteractiveState state)
	{
		BorderStyle3D border = BorderStyle3D.None;

		switch(barBorder)
		{
			case BorderStyle3D.Flat:
				border = BorderStyle3D.Flat;
				break;

			case BorderStyle3D.RaisedInner:
			case BorderStyle3D.RaisedOuter:
			case BorderStyle3D.SunkenInner:
			case BorderStyle3D.SunkenOuter:
			case BorderStyle3D.Etched:
			case BorderStyle3D.Bump:
				switch(band.m_State)
				{
					case BandState.Collapsed:
						switch(state)
						{
							case InteractiveState.Default:
								border = BorderStyle3D.RaisedInner;
								break;
							case InteractiveState.Hovered:
								border = BorderStyle3D.RaisedOuter;
								break;
							case InteractiveState.Pressed:
								border = BorderStyle3D.Flat;
								break;
						}
						break;
					case BandState.Expanded:
						border = BorderStyle3D.RaisedOuter;
						break;
				}
				break;
			case BorderStyle3D.Raised:
			case BorderStyle3D.Sunken:
				switch(band.m_State)
				{
					case BandState.Collapsed:
						switch(state)
						{
							case InteractiveState.Default:
								border = BorderStyle3D.RaisedInner;
								break;
							case InteractiveState.Hovered:
								border = BorderStyle3D.Raised;
								break;
							case InteractiveState.Pressed:
								border = BorderStyle3D.Flat;
								break;
						}
						break;
					case BandState.Expanded:
						border = BorderStyle3D.RaisedInner;
						break;
				}
				break;
			case BorderStyle3D.RaisedFrame:
				switch(band.m_State)
				{
					case BandState.Collapsed:
						switch(state)
						{
							case InteractiveState.Default:
							case InteractiveState.Hovered:
								border = BorderStyle3D.Raised;
								break;
							case InteractiveState.Pressed:
								border = BorderStyle3D.Sunken;
								break;
						}
						break;
					case BandState.Expanded:
						border = BorderStyle3D.Raised;
						break;
				}
				break;
		}
		return border;
	}

	/// <summary>
	/// Example: an 80x15 text with a 16-pixel image gives 80 + 16 + 4 = 100 wide and 15 high.
	/// Without an image, the text dimension is returned unchanged.
	/// </summary>
	protected internal virtual Size GetCombinedSize(NBand band)
	{
		Image activeImage = band.m_CaptionButton.m_Info.GetImage();
		Size imageSize = (activeImage == null) ? Size.Empty : band.m_CaptionButton.m_Info.ImageSize;
		Size textSize = band.m_CaptionButton.m_Info.m_Dimension;
		textSize.Width += imageSize.Width;
		if(activeImage != null)
		{
			textSize.Width += 4;
		}

		return textSize;
	}

	#endregion
}

#endregion
}

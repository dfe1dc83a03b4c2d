/*
 * Owner-drawn status bar that lays out, paints and hit-tests its own panels through a status-bar
 * renderer instead of the native control. Panels live in a typed collection that calls back into
 * the bar on each insert, so a new panel is measured, laid out and repainted at once. Layout runs
 * from OnLayout, from the first WM_SHOWWINDOW that shows the window, and from property changes. It
 * places panels left to right and trims the last one to leave room for the sizing grip. Colors
 * come from the renderer's palette, which is copied across when the renderer is swapped.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Nevron.Utility;

namespace Nevron.UI.WinForm.Controls
{
	#region NStatusBar
	[ToolboxBitmap(typeof(NStatusBar), "Resources.ToolboxBitmaps.NStatusBar.bmp")]
	[LicenseProvider(typeof(NLicenseProvider))]
	public class NStatusBar : StatusBar,
		INRendererProvider,
		INPaletteProvider,
		INImageListProvider
	{
		#region Constructors
		public NStatusBar()
		{
			LicenseManager.IsValid(GetType());

			// The collection is built first because it keeps a back-reference to this bar and
			// reports insertions to it.
			m_arrPanels = new NStatusBarPanelCollection(this);

			// Double buffering, painting only in WM_PAINT and user painting together let OnPaint
			// and OnPaintBackground draw the whole surface through the renderer.
			SetStyle(ControlStyles.DoubleBuffer, true);
			SetStyle(ControlStyles.AllPaintingInWmPaint, true);
			SetStyle(ControlStyles.UserPaint, true);

			ShowPanels = true;

			// The renderer must exist before UpdateBackColor, which returns without setting a
			// color while it is null.
			m_Renderer = CreateRendererCore();

			UpdateBackColor();

			// Stays false until the first WM_SHOWWINDOW that shows the window; see WndProc.
			m_bLoaded = false;

			m_bSeparators = false;

			m_GripperStyle = GripperStyle.Automatic;
		}
		#endregion

		#region INPaletteProvider Implementation
		public virtual void ApplyPalette(NPalette palette)
		{
			// A null palette keeps the current colors but still refreshes the back color, the
			// child controls and the painting.
			if (palette != null)
				m_Renderer.m_Palette.Copy(palette);

			UpdateBackColor();

			NUIManager.UpdateChildControls(this, m_Renderer.m_Palette);

			Invalidate(true);
		}
		#endregion

		#region INRendererProvider Implementation
		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public virtual NUIRenderer Renderer
		{
			get
			{
				return m_Renderer;
			}
			set
			{
				// Only status-bar renderers are accepted because painting calls status-specific
				// methods such as DrawPanel and DrawGripper.
				if (!(value is NStatusBarRenderer))
					throw new ArgumentException("You may assign only a valid NStatusRenderer to a NStatusBar.");

				// The new renderer takes over the current palette values and inheritance mode, so
				// swapping renderers keeps the colors.
				value.m_Palette.Copy(m_Renderer.m_Palette);
				value.m_Palette.m_Inheritance = m_Renderer.m_Palette.m_Inheritance;

				m_Renderer = (NStatusBarRenderer)value;
				// Back-link so the renderer can reach this bar.
				m_Renderer.m_Parent = this;

				Refresh();
			}
		}
		[NRunTimeBrowsable(true)]
		[Category("Nevron.PaletteProvider")]
		[Description("Gets or sets the NPalette used to render the control.")]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public NPalette Palette
		{
			get
			{
				return m_Renderer.m_Palette;
			}
			set
			{
				if (value == null)
					throw new ArgumentException("You may not assign null as Palette.");

				// The replacement palette object takes over the current inheritance mode instead
				// of keeping its own.
				value.m_Inheritance = m_Renderer.m_Palette.m_Inheritance;

				this.m_Renderer.m_Palette = value;

				Refresh();
			}
		}

		[DefaultValue(PaletteInheritance.All)]
		[Category("Nevron.PaletteProvider")]
		[Description("Gets or sets a value which Palette value will be applied on a higher level Palette change.")]
		public PaletteInheritance PaletteInheritance
		{
			get
			{
				return Palette.m_Inheritance;
			}
			set
			{
				Palette.m_Inheritance = value;
			}
		}
		#endregion

		#region Palette
		[NObfuscatorVisible(false)]
		private bool ShouldSerializePalette()
		{
			// The designer writes the palette only when the palette itself reports changes.
			return m_Renderer.m_Palette.ShouldSerialize();
		}
		#endregion

		#region Renderer
		protected virtual NStatusBarRenderer CreateRendererCore()
		{
			return new NStatusBarRenderer(this);
		}
		#endregion

		#region IImageListProvider Implementation

		[DefaultValue(null)]
		[Category("Nevron.StatusBar")]
		[Description("Gets or sets the ImageList that contains the images to be displayed by panels.")]
		public ImageList ImageList
		{
			get
			{
				return m_ImageList;
			}
			set
			{
				if (m_ImageList == value)
					return;

				m_ImageList = value;

				Refresh();
			}
		}
		#endregion

		#region MeasureLayout
		/// <summary>
		/// Places panels left to right from x = 0, each at its own Width but clipped to the space
		/// left, with a one-pixel gap after each; the last panel also leaves 16 pixels for the
		/// gripper, or 1 pixel when the gripper is hidden. Example with a 300-pixel client, gripper
		/// shown and widths 100, 100, 200: panels start at 0, 101 and 202, and the last gets 300 -
		/// 202 - 16 = 82. Hosted controls are repositioned right after their panel's bounds are
		/// set.
		/// </summary>
		protected virtual void UpdatePanels()
		{
			// Get the count
			int count = Panels.Count;

			NStatusBarPanel panel;
			Rectangle r;
			Rectangle clientRectangle = ClientRectangle;
			int offset = 0, width, w, gripperWidth = 16;
			
			bool drawGripper = IsGripperVisible();
			int clientWidth = clientRectangle.Width;

			// Measure each panel
			for (int i = 0; i < count; i++)
			{
				// Get the panel
				panel = m_arrPanels[i];
				
				// The typed indexer returns null for entries that are not NStatusBarPanel.
				if (panel == null)
					continue;

				// Get the preffered width
				width = panel.Width;

				// Set the real width to the most possible
				w = clientWidth - offset;

				// If the panel is the last one subtrat the
				// space left for the gripper
				if (i == count - 1)
					w = drawGripper ? clientWidth - offset - gripperWidth : clientWidth - offset - 1;

				// Check its width
				width = Math.Min(width, w);

				// Get the rectangle
				r = new Rectangle(offset, 0, width, Height);

				// Set the panel's bounds
				panel.SetBounds(r);

				// Increase offset
				offset += width + 1;

				// Update hosted control if any
				if (panel.m_Control != null)
					panel.UpdateControl();
			}			
		}
		/// <summary>
		/// The grip shows only when SizingGrip is on and the owning form is in the normal window
		/// state; a bar with no form counts as showing it.
		/// </summary>
		protected virtual bool IsGripperVisible()
		{
			bool drawGripper = SizingGrip;

			if (!drawGripper)
				return false;

			Form form = FindForm();

			if (form == null)
				return true;

			return form.WindowState == FormWindowState.Normal;
		}
		#endregion

		#region UpdateColors

		protected virtual void UpdateBackColor()
		{
			if (m_Renderer == null)
				return;
			
			// The classic theme uses the system control color; otherwise the palette's control
			// color is lightened.
			if (m_Renderer.m_Palette.IsWindowsClassicThemeEnabled)
			{
				m_BackColor = SystemColors.Control;
				return;
			}

			Color c = this.m_Renderer.m_Palette.m_ColorTable.m_Control.Color;

			m_BackColor = ControlPaint.Light(c);
		}
		#endregion

		#region Handling Size Grip Hit Test
		/// <summary>
		/// Answers WM_NCHITTEST itself: HTCLIENT (1) everywhere except over the gripper strip,
		/// which reports HTBOTTOMRIGHT (17) so dragging there resizes the form. The screen
		/// coordinates are unpacked from LParam and converted to client space before the test.
		/// </summary>
		protected virtual void OnWm_NCHITTEST(ref Message m)
		{
			if (!IsGripperVisible())
			{
				m.Result = new IntPtr(1);
				return;
			}

			int x = NUser32.LoWord(m.LParam);
			int y = NUser32.HiWord(m.LParam);
			Point p = PointToClient(new Point(x, y));

			if (GetGripperRect().Contains(p))
				m.Result = new IntPtr(17);
			else
				m.Result = new IntPtr(1);
		}
		/// <summary>
		/// A 12-pixel strip along the right edge at full height; for a 100-pixel-wide bar it covers
		/// x 88 to 99.
		/// </summary>
		protected virtual Rectangle GetGripperRect()
		{
			Rectangle rect = ClientRectangle;
			return new Rectangle
				(
				rect.Width - 12,
				0,
				12,
				rect.Height
				);
		}
		#endregion

		#region Overriden Events
		/// <summary>
		/// Marks the bar as loaded so WndProc stops watching for WM_SHOWWINDOW, then lays out the
		/// panels.
		/// </summary>
		protected virtual void OnLoad()
		{
			m_bLoaded = true;

			UpdatePanels();
		}
		/// <summary>
		/// Called by the panel collection after each insert: measures the new panel's text with a
		/// temporary Graphics, lays out every panel again and repaints including children.
		/// </summary>
		protected internal virtual void OnPanelAdded(NStatusBarPanel panel)
		{
			MeasurePanel(panel);

			UpdatePanels();

			Invalidate(true);
		}
		protected internal virtual void MeasurePanel(NStatusBarPanel panel)
		{
			System.Drawing.Graphics g = this.CreateGraphics();

			panel.Measure(g);

			g.Dispose();
		}

		/// <summary>
		/// Re-measures every panel's text after this bar's or its parent's font changes; each
		/// MeasurePanel call creates and disposes its own Graphics.
		/// </summary>
		internal void InternalMeasureAllPanel()
		{
			int count = Panels.Count;
			
			Graphics g = this.CreateGraphics();
			for (int i = 0; i < count; i++)
				MeasurePanel(Panels[i]);
			g.Dispose();
		}
		#endregion

		#region Dispose
		protected override void Dispose(bool disposing)
		{
			// Set on both dispose paths; the renderer is disposed only when disposing is true.
			m_bDisposed = true;

			if (disposing)
			{
				if (m_Renderer != null)
					m_Renderer.Dispose();
			}	

			base.Dispose (disposing);
		}
		#endregion

		#region Fields

		/// <summary>
		/// Owns the palette, string format and drawing code; replaced through the Renderer
		/// property.
		/// </summary>
		internal NStatusBarRenderer m_Renderer = null;

		internal ImageList m_ImageList = null;

		internal bool m_bDisposed = false;

		/// <summary>
		/// Typed panel collection exposed as Panels.
		/// </summary>
		internal NStatusBarPanelCollection m_arrPanels = null;

		/// <summary>
		/// True after the first WM_SHOWWINDOW with a show flag; stops further OnLoad calls.
		/// </summary>
		internal bool m_bLoaded;

		/// <summary>
		/// When true, each panel's SetBounds trims 2 pixels off its right side.
		/// </summary>
		internal bool m_bSeparators;

		internal	GripperStyle m_GripperStyle;

		/// <summary>
		/// Computed by UpdateBackColor and returned by BackColor.
		/// </summary>
		protected internal Color m_BackColor;
		
		#endregion

		#region Properties

		protected override Size DefaultSize
		{
			get
			{
				return new Size(100, 22);
			}
		}
		
		[Description("Gets the collection of NStatusBarPanel objects for the NStatusBar control.")]
		[Category("Nevron.StatusBar")]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public NStatusBarPanelCollection Panels
		{
			get
			{
				return m_arrPanels;
			}
		}
		
		[DefaultValue(GripperStyle.Automatic)]
		[Category("Nevron.StatusBar")]
		[Description("Gets or sets the appearance of the sizing grip.")]
		public GripperStyle GripperStyle
		{
			get
			{
				return m_GripperStyle;
			}
			set
			{
				if (m_GripperStyle == value)
					return;
				
				m_GripperStyle = value;

				Invalidate(GetGripperRect());
			}
		}
		
		[DefaultValue(false)]
		[Category("Nevron.StatusBar")]
		[Description("Gets or sets a value whether there will be a separator between two panels.")]
		public bool Separators
		{
			get
			{
				return m_bSeparators;
			}
			set
			{
				if (m_bSeparators == value)
					return;

				m_bSeparators = value;
				
				UpdatePanels();
				
				Invalidate();				
			}
		}

		[Browsable(false)]
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public override Color BackColor
		{
			get
			{
				return m_BackColor;
			}
			// Assignments are ignored; the getter returns m_BackColor, which UpdateBackColor sets
			// from the palette.
			set
			{
			}
		}
		
		public override DockStyle Dock
		{
			get
			{
				return base.Dock;
			}
			set
			{
				// Panels run left to right, so only horizontal docking is allowed; Fill and None
				// are still accepted.
				if (value == DockStyle.Left || value == DockStyle.Right)
					throw new ArgumentException("A NStatusBar control might be docked top or bottom only.");
                
				base.Dock = value;
			}
		}
		#endregion

		#region Private Methods and Overrides
		protected override void OnLayout(LayoutEventArgs levent)
		{
			// Allow base OnLayout
			base.OnLayout(levent);

			// Every layout pass, resizes included, re-places the panels and their hosted controls.
			UpdatePanels();
		}

		/// <summary>
		/// Only panels whose bounds meet the clip rectangle are redrawn; the gripper is drawn
		/// whenever it is visible.
		/// </summary>
		protected override void OnPaint(PaintEventArgs e)
		{
			// Get the count
			int count = m_arrPanels.Count;

			// Get the graphics
			Graphics g = e.Graphics;

			// Get the client
			Rectangle clientRect = e.ClipRectangle;

			// Paint the panels
			NStatusBarPanel panel;
			Rectangle r;
			for (int i = 0; i < count; i++)
			{
				// Get the panel
				panel = m_arrPanels[i];

				// Get bounds
				r = panel.m_Bounds;
				
				// If on a dirty area paint
				if (r.IntersectsWith(clientRect))
				{
					m_Renderer.DrawPanel(g, panel);
				}
			}

			// Paint the gripper
			if (IsGripperVisible())
				m_Renderer.DrawGripper(g);
		}

		protected override void OnPaintBackground(PaintEventArgs e)
		{
			// Draw the parent' background
			m_Renderer.DrawParentBackground(e.Graphics);
		}

		protected override void OnControlAdded(ControlEventArgs e)
		{
			base.OnControlAdded(e);

			NUIManager.ApplyPalette(e.Control, this.m_Renderer.m_Palette, false);
		}

		protected override void OnParentChanged(EventArgs e)
		{
			base.OnParentChanged(e);
			
			// Keeps the bar at the back of the parent's z-order, which makes it dock before its
			// docked siblings.
			SendToBack();
		}
		
		protected override void SetBoundsCore(int x, int y, int width, int height, BoundsSpecified specified)
		{
			// Enforces a minimum size of 20 by 20.
			width = Math.Max(20, width);
			height = Math.Max(20, height);
			base.SetBoundsCore (x, y, width, height, specified);
		}

		protected override void OnFontChanged(EventArgs e)
		{
			base.OnFontChanged(e);
			// A new font changes text sizes, so every panel is measured again.
			InternalMeasureAllPanel();
		}
		
		protected override void OnParentFontChanged(EventArgs e)
		{
			base.OnParentFontChanged(e);
			InternalMeasureAllPanel();
		}

		/// <summary>
		/// Hit tests are answered without base processing. Every other message goes to the base
		/// first; until the bar is loaded, a WM_SHOWWINDOW with WParam 1 (window being shown)
		/// triggers OnLoad.
		/// </summary>
		protected override void WndProc(ref Message m)
		{
			// We are hit testing
			if (m.Msg == 0x84) // WM_NCHITTEST
			{
				// OnWm_NCHITTEST sets m.Result, so the base never sees this message.
				OnWm_NCHITTEST(ref m);
				return;
			}

			// Allow base processing
			base.WndProc (ref m);

			// If the NStatusBar has been loaded, do not process
			if (m_bLoaded)
				return;
			
			// If this is not WM_SHOWWINDOW do nothing
			if (m.Msg != 0x18)
				return;
            			
			// If the window is being shown fire OnLoad
			if (m.WParam.ToInt32() == 1)
				OnLoad();
		}
		#endregion
	}
	#endregion
}

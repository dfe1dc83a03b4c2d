/*
 * Draws a strip of tabs along one edge of a WinForms control and lets the user select, hover and
 * drag-reorder them with mouse and keyboard. Tabs live in an NTabCollection and are measured and
 * placed by an NTabLayout. Init is the central rebuild path: it pushes the current settings into
 * the layout through UpdateTabInfo, measures tab text, lays out, resizes the strip through
 * CalcSize, restores a selection, repaints and asks an NTabStripHost parent to relayout. Property
 * setters and system events funnel into Init, while Suspend and Resume hold it off with a counter
 * so a batch of changes rebuilds once. Painting goes through an NTabStripRenderer whose palette
 * supplies the colors, and the selected tab is painted last so it lies over its neighbours and the
 * border.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Windows.Forms.Design;
using System.Windows.Forms;
using System.Drawing;
using Nevron.Utility;

namespace Nevron.UI.WinForm.Controls
{
	#region NTabStrip
	/// <summary>
	/// A NTabStrip class represents a tab strip control
	/// </summary>
	[ToolboxBitmap(typeof(NTabStrip), "Resources.ToolboxBitmaps.NTabStrip.bmp")]
	[Designer(typeof(NTabStripDesigner))]
	[LicenseProvider(typeof(NUILicenseProvider))]
	public partial class NTabStrip : System.Windows.Forms.Control, INRendererProvider, INPaletteProvider, INSuspendable
	{
		#region Constructor

		/// <summary>
		/// Fills in the defaults before the renderer is created, and calls UpdateFirstTabOffset
		/// last so m_iFirstTabOffset matches the default TabStyle from the start.
		/// </summary>
		public NTabStrip()
		{
			LicenseManager.IsValid(this.GetType());

			// With UserPaint and AllPaintingInWmPaint, OnPaint draws the whole control into one
			// double buffer, and ResizeRedraw repaints everything on any resize instead of only
			// the newly exposed strip.
			this.SetStyle(ControlStyles.UserPaint | ControlStyles.AllPaintingInWmPaint | ControlStyles.DoubleBuffer | ControlStyles.ResizeRedraw, true);

			this.m_Tabs = new NTabCollection(this);
			this.m_Layout = new NTabLayout(this.m_Tabs);
			// -1 means no selection is waiting; the SelectedIndex setter stores indexes here and
			// Init applies them once the tabs exist.
			this.m_iPendingSelectedIndex = -1;
			this.m_iTabHeight = 20;
			this.m_iTabSpace = 2;
			this.m_iTabBorderPadding = 2;
			this.m_iTabCurveWidth = DefaultTabCurveWidth;
			this.m_iSelectedTabOffset = DefaultSelectedTabOffset;
			this.m_ImageSize = new Size(16, 16);
			this.m_bHotTrack = true;
			this.m_bHasBorder = true;
			this.m_bAutoSize = true;
			this.m_bShowFocusRect = true;
			this.m_bShowToolTips = true;
			// Goes through the property so ControlStyles.Selectable and TabStop are set along with
			// the field.
			this.Selectable = true;

			// The divider takes its renderer from its tab control, so it creates none.
			this.m_Renderer = this.CreateRendererCore();
			// A derived CreateRendererCore may return null; OnPaint and the Palette getter check
			// for that and do nothing.
			if (this.m_Renderer != null)
				this.m_Renderer.m_Parent = this;

			this.UpdateFirstTabOffset();
		}

		/// <summary>
		/// Parent is set after all defaults, so OnParentChanged runs UpdateBackColor with the
		/// host's colors already available.
		/// </summary>
		public NTabStrip(NTabStripHost ctrl)
			: this()
		{
			this.Parent = ctrl;
		}
		#endregion

		#region Fields

		/// <summary>
		/// Owned by the strip: its m_Parent points back here and Dispose disposes it.
		/// </summary>
		internal NTabStripRenderer m_Renderer;
		internal ImageList m_ImageList;

		#region Tab Layout Constraints
		/// <summary>
		/// Gap before the first tab, recomputed from TabStyle by UpdateFirstTabOffset on every
		/// Init: 6 for Standard and MultiDocument, 0 for Buttons.
		/// </summary>
		protected internal int m_iFirstTabOffset;
		protected internal int m_iTabSpace;
		internal int m_iSelectedTabOffset;
		internal TabTextVisibility m_TextVisibility;
		internal int m_iTabCurveWidth;
		protected internal int m_iTabBorderPadding;
		#endregion

		internal int m_iPendingSelectedIndex;
		internal NTabCollection m_Tabs;
		internal NTabLayout m_Layout;
		internal Size m_ImageSize;
		internal bool m_bDesignTime;
		internal bool m_bSelectable;
		internal bool m_bHotTrack;
		internal bool m_bAllowTabReorder;
		internal bool m_bHasBorder;
		internal bool m_bLoaded;
		internal bool m_bOptionFlag;
		/// <summary>
		/// Nesting depth of Suspend calls; Init returns at once while it is above zero.
		/// </summary>
		internal int m_iSuspendCount;
		internal bool m_bShowFocusRect;
		internal bool m_bShowToolTips;
		internal bool m_bShowSizingGrip;
		internal bool m_bAutoSize;
		internal int m_iTabHeight;

		internal TabAlign m_TabAlign;
		internal TabStyle m_TabStyle;
		internal TabFitMode m_TabFitMode;
		internal TextOrientation m_TextOrientation;
		/// <summary>
		/// Kept in step with NTab.m_bSelected by SetSelected, which clears the flag on the old tab
		/// before setting it on the new one.
		/// </summary>
		internal NTab m_SelectedTab;
		/// <summary>
		/// Key under which SelectedTabChanged handlers are stored in the control's Events list; one
		/// shared instance for all strips.
		/// </summary>
		private static object EventSelectedTabChanged;

		internal static int DefaultTabCurveWidth;
		internal static int DefaultSelectedTabOffset;
		internal static int MinStripSize;
		internal const int TabPadding = 4;
		internal const int ImageTextSpacing = 2;
		#endregion

		#region Static Constructor
		/// <summary>
		/// These statics are the instance defaults, and MinStripSize is the lower bound FitSize
		/// puts on the strip's thickness.
		/// </summary>
		static NTabStrip()
		{
			DefaultTabCurveWidth = 4;
			DefaultSelectedTabOffset = 2;
			MinStripSize = 20;

			EventSelectedTabChanged = new object();
		}
		#endregion

		#region Renderer

		/// <summary>
		/// Gets or sets the NUIRenderer that renders the control
		/// </summary>
		[Browsable(false)] // Browsable is false because we must control this property the the Palette property
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public virtual NUIRenderer Renderer
		{
			get
			{
				return m_Renderer;
			}
			set
			{
				// A null value also fails this test, so the renderer can never be set to null
				// through this property.
				if (!(value is NTabStripRenderer))
				{
					throw new ArgumentException("You should assign a valid NTabStripRenderer to a NTabStrip");
				}

				// The old palette's values and inheritance setting are copied into the new
				// renderer's palette, so swapping renderers keeps the current colors.
				if (m_Renderer != null)
				{
					value.m_Palette.Copy(m_Renderer.m_Palette);
					value.m_Palette.m_Inheritance = m_Renderer.m_Palette.m_Inheritance;
				}

				m_Renderer = value as NTabStripRenderer;
				m_Renderer.m_Parent = this;

				this.Refresh();
			}
		}

		/// <summary>
		/// Determines which palette values are inherited on a higher level palette change
		/// </summary>
		[DefaultValue(PaletteInheritance.All)]
		[Category("Nevron.PaletteProvider")]
		[Description("Gets or sets a value which Palette value will be applied on a higher level Palette change.")]
		public virtual PaletteInheritance PaletteInheritance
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
		/// Gets or sets the palette that is used to render the control
		/// </summary>
		[Category("Nevron.PaletteProvider")]
		[Description("Gets or sets the NPalette used to render the control.")]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public virtual NPalette Palette
		{
			get
			{
				if (this.Renderer == null)
					return null;

				return this.Renderer.m_Palette;
			}
			set
			{
				// With no renderer there is nowhere to keep a palette, so the assignment is
				// dropped silently.
				if (m_Renderer == null)
					return;

				if (value == null)
				{
					throw new ArgumentException("You may not assign a null as a Palette!");
				}

				// The incoming palette takes over the old inheritance setting, so
				// PaletteInheritance survives a palette replacement.
				value.m_Inheritance = m_Renderer.m_Palette.m_Inheritance;

				m_Renderer.m_Palette = value;

				Refresh();
			}
		}

		/// <summary>
		/// Designer serialization hook: the palette is saved only when one exists and reports that
		/// it has something to save.
		/// </summary>
		[NObfuscatorVisible(false)]
		private bool ShouldSerializePalette()
		{
			if (this.Palette == null)
				return false;

			return this.Palette.ShouldSerialize();
		}

		/// <summary>
		/// This method is effectively a reversed way of setting the Palette property.
		/// </summary>
		/// <param name="palette">Palette to be applied to the control</param>
		public virtual void ApplyPalette(NPalette palette)
		{
			// Copies the values into the existing palette instead of replacing the instance; even
			// a null palette still refreshes the back color and rebuilds the layout.
			if (palette != null && this.m_Renderer != null)
				this.m_Renderer.m_Palette.Copy(palette);

			this.UpdateBackColor();
			this.Init();
		}


		#endregion

		#region Suspend Layout
		/// <summary>
		/// Counterpart of Suspend. Example: after two Suspend calls, the first Resume(true) leaves
		/// the count at 1 and does nothing; the second brings it to 0 and runs Init. Resume(false)
		/// at the last level leaves the layout as it is until some later Init.
		/// </summary>
		public void Resume(bool update)
		{
			this.m_iSuspendCount--;
			// Clamped so that an unmatched Resume cannot push the count below zero and make a
			// later Suspend ineffective.
			this.m_iSuspendCount = Math.Max(0, this.m_iSuspendCount );

			if ( this.m_iSuspendCount > 0 || !update)
				return;

			this.Init();
		}

		[Browsable(false)]
		public bool IsSuspended
		{
			get
			{
				return this.m_iSuspendCount > 0;
			}
		}

		public void Suspend()
		{
			this.m_iSuspendCount++;
		}
		#endregion

		#region IDisposable Implementation
		/// <summary>
		/// Each tab is disposed before the collection is cleared, and the renderer is released only
		/// on an explicit dispose.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				foreach (NTab nTab in this.m_Tabs)
				{
					nTab.Dispose();
				}

				this.m_Tabs.Clear();
				this.m_SelectedTab = null;

				if (this.m_Renderer != null)
					this.m_Renderer.Dispose();
			}


			base.Dispose(disposing);
		}
		#endregion

		#region Layout

		/// <summary>
		/// 26 pixels across the tab edge and 80 along it, swapped for vertical alignments; an
		/// unlisted TabAlign value gives Size.Empty.
		/// </summary>
		protected override Size DefaultSize
		{
			get
			{
				Size defaultSize = Size.Empty;
				switch (this.m_TabAlign)
				{
					case TabAlign.Top:
					case TabAlign.Bottom:
						defaultSize = new Size(80, 26);
						break;
					case TabAlign.Left:
					case TabAlign.Right:
						defaultSize = new Size(26, 80);
						break;
				}

				return defaultSize;
			}
		}

		protected override void OnParentChanged(EventArgs e)
		{
			base.OnParentChanged(e);
			this.UpdateBackColor();
		}

		#endregion

		#region Input

		/// <summary>
		/// Handles Left and Right only while focused and with tabs; returning true consumes the key
		/// so it doesn't move focus. Up and Down fall through to the base class for every
		/// alignment.
		/// </summary>
		protected override bool ProcessDialogKey(Keys keyData)
		{
			if (!this.Focused || this.m_Tabs.Count == 0)
			{
				return base.ProcessDialogKey(keyData);
			}

			NTab currentTab = this.m_SelectedTab;
			// The selected tab may be null here, giving index -1; Left then moves to the last tab
			// and Right to 0.
			int currentTabIndex = this.m_Tabs.IndexOf(currentTab);

			switch (keyData)
			{
				case Keys.Left:
				{ 
					// Wraps around: with 3 tabs, Left on index 0 selects index 2.
					if (currentTabIndex <= 0)
					{
						currentTabIndex = this.m_Tabs.Count - 1;
					}
					else
					{
						currentTabIndex--;
					}

					this.SetSelected(this.m_Tabs[currentTabIndex]);

					return true;
				}
				case Keys.Right:
				{
					// With 3 tabs, Right on index 2 selects index 0.
					if (currentTabIndex == this.m_Tabs.Count - 1)
					{
						currentTabIndex = 0;
					}
					else
					{
						currentTabIndex++;
					}

					this.SetSelected(this.m_Tabs[currentTabIndex]);

					return true;
				}
				default:
				{
					return base.ProcessDialogKey(keyData);
				}
			}
		}

		/// <summary>
		/// Selects the first tab, in collection order, whose text holds the typed mnemonic
		/// character.
		/// </summary>
		protected override bool ProcessMnemonic(char charCode)
		{
			int count = this.m_Tabs.Count;
			NTab item;
			for (int i = 0; i < count; i++)
			{
				item = this.m_Tabs[i];
				if (Control.IsMnemonic(charCode, item.m_sText))
				{
					this.SetSelected(item);
					return true;
				}
			}

			return base.ProcessMnemonic(charCode);
		}

		#endregion

		#region Handle system events

		protected override void OnSystemColorsChanged(EventArgs e)
		{
			base.OnSystemColorsChanged(e);
			this.UpdateBackColor();
		}

		/// <summary>
		/// A new font changes text widths, so the tabs are remeasured and the strip resized through
		/// Init.
		/// </summary>
		protected override void OnFontChanged(EventArgs e)
		{
			base.OnFontChanged(e);
			this.Init();
		}

		protected override void OnParentFontChanged(EventArgs e)
		{
			base.OnParentFontChanged(e);
			this.Init();
		}

		/// <summary>
		/// Repaints on focus changes only when the focus rectangle is shown, since nothing else
		/// drawn here depends on focus.
		/// </summary>
		protected override void OnGotFocus(EventArgs e)
		{
			base.OnGotFocus(e);

			if ( this.m_bShowFocusRect )
				this.Refresh();
		}

		protected override void OnLostFocus(EventArgs e)
		{
			base.OnLostFocus(e);

			if (this.m_bShowFocusRect)
				this.Refresh();
		}

		/// <summary>
		/// FitSize replaces the requested thickness, so only the length along the tab edge follows
		/// the caller. For Top alignment any requested height becomes tab height plus padding, at
		/// least MinStripSize.
		/// </summary>
		protected override void SetBoundsCore(int x, int y, int width, int height, BoundsSpecified specified)
		{
			this.FitSize(ref width, ref height);

			base.SetBoundsCore(x, y, width, height, specified);

			// Fit modes need the tabs resized to the new length; old and new sizes passed to the
			// layout are the same, the size after the change.
			if ( this.m_TabFitMode == TabFitMode.None || this.m_Tabs.Count == 0)
				return;
			
			Size size = this.Size;
			this.m_Layout.OnResize(new NResizeInfo(size, size));
		}

		#endregion

		#region Mouse Event Handlers

		protected override void OnMouseDown(MouseEventArgs e)
		{
			base.OnMouseDown(e);

			// Left and right clicks both select; middle clicks are ignored.
			if (e.Button == MouseButtons.Middle || e.Button == MouseButtons.None)
				return;

			if (this.m_bSelectable && !this.Focused)
			{
				// Focus the control, so the user can use the keyboard to
				// navigate among tabs
				this.Focus();
			}

			// clear all capture tab flags
			this.m_Tabs.ClearCapture();

			// select the clicked tab
			Point point = new Point(e.X, e.Y);
			// Clicks on empty space or on a tab that isn't selectable leave the selection
			// unchanged.
			NTab tab = this.m_Tabs.TabFromPoint(point);
			if (tab == null || !tab.m_bSelectable)
				return;

			// Enable capturing only if a tab is found
			tab.m_bPressed = true;

			this.SetSelected(tab);
		}

		/// <summary>
		/// Resets the cursor after a press or drag, whatever it was changed to.
		/// </summary>
		protected override void OnMouseUp(MouseEventArgs e)
		{
			this.Cursor = Cursors.Default;

			base.OnMouseUp(e);
		}

		protected override void OnMouseMove(MouseEventArgs e)
		{
			// While any button is held no hover update runs; only a left-button drag tries to
			// reorder, once per mouse move.
			if (e.Button != MouseButtons.None)
			{
				// if the user is dragging he has clicked with the left button
				// otherwise the mouse capture would have been freed
				if (e.Button == MouseButtons.Left)
					this.ReorderTabs();

				return;
			}

			// No hovering at design time
			if (this.IsDesignTime() || e.Button != MouseButtons.None)
				return;

			// Get the mouse location
			Point point = new Point(e.X, e.Y);

			// get the tab under the mouse
			NTab tabUnderMouse = this.m_Tabs.TabFromPoint(point);

			// if no tab return. This is critical for hot tracking
			if (tabUnderMouse == null || !tabUnderMouse.m_bSelectable)
			{
				// clear all hot tracked tabs
				this.m_Tabs.ClearHovered();

				return;
			}

			// Set the hovered tab
			this.SetHovered(tabUnderMouse);
		}

		/// <summary>
		/// Hover flags are cleared only when hot tracking is on, since SetHovered sets none
		/// otherwise.
		/// </summary>
		protected override void OnMouseLeave(EventArgs e)
		{
			// Clear all tab hovered flags
			if (this.m_bHotTrack)
				this.m_Tabs.ClearHovered();

			base.OnMouseLeave(e);			
		}
		#endregion

		#region Painting
		/// <summary>
		/// Paint order: unselected tabs, then the border, then the selected tab, so the selected
		/// tab covers the border where they meet.
		/// </summary>
		protected override void OnPaint(PaintEventArgs e)
		{
			NTabStripRenderer renderer = this.Renderer as NTabStripRenderer;
			if (renderer == null)
				return;

			// Call the renderer
			Graphics g = e.Graphics;
			Rectangle r = e.ClipRectangle;

			foreach (NTab nTab in this.m_Tabs)
			{
				Rectangle bounds = nTab.m_Bounds;
				// Inflated by one pixel so a clip rectangle touching only a tab's edge still
				// repaints that tab.
				bounds.Inflate(1, 1);

				if (!bounds.IntersectsWith(r))
					continue;
				if (nTab.m_bSelected) // paint selected tab last
					continue;
				if (nTab.m_bOwnerDraw) // tab paints itself
				{
					nTab.OnPaint(g);
				}
				else // paint usual tab
				{
					renderer.DrawTab(nTab, g);
				}
			}

			Rectangle tabstripRect = this.ClientRectangle;

			if (this.m_bHasBorder)
				this.DrawBorder(g, renderer, tabstripRect);

			// The selected tab is drawn whatever the clip rectangle is.
			if (this.m_SelectedTab == null)
				return;

			// paint selected tab last
			if (this.m_SelectedTab.m_bOwnerDraw)
			{
				this.m_SelectedTab.OnPaint(g);
			}
			else
			{
				renderer.DrawTab(this.m_SelectedTab, g);
			}
		}
		#endregion

		#region WndProc

		/// <summary>
		/// Each time the window is shown, OnLoad rebuilds the layout; hiding clears m_bLoaded.
		/// </summary>
		protected override void WndProc(ref Message m)
		{
			switch (m.Msg)
			{
				case 24: // WM_SHOWWINDOW
					if (m.WParam.ToInt32() == 1)
					{
						this.m_bLoaded = true;
						this.OnLoad();
					}
					else
					{
						this.m_bLoaded = false;
					}
					break;
				// Answers this message with a result chosen by m_bSelectable before passing it to
				// the base class.
				case 33:
					m.Result = this.m_bSelectable ? (IntPtr)1 : (IntPtr)3;
					break;
			}

			base.WndProc(ref m);
		}

		#endregion

		#region Internal methods

		/// <summary>
		/// Used to create a custom renderer.
		/// </summary>
		protected virtual NTabStripRenderer CreateRendererCore()
		{
			// Override to supply a derived renderer; the constructor calls it once and links the
			// result back to the strip.
			return new NTabStripRenderer();
		}

		/// <summary>
		/// Size the strip should take after layout. Example for Top alignment with AutoSize:
		/// preferred tabs width 200, first tab offset 6, border padding 2 and selected offset 2
		/// give width 210; a tab height of 20 gives height 24.
		/// </summary>
		protected internal virtual System.Drawing.Size CalcSize()
		{
			// With no tabs the current size is returned in either case, so an empty strip keeps
			// whatever size it has.
			if (this.m_Tabs.Count == 0)
				return this.Size == DefaultSize ? DefaultSize : this.Size;

			int padding = this.m_iTabBorderPadding + this.m_iSelectedTabOffset;
			Size size = Size.Empty;
			Size currentSize = this.Size;

			switch (this.m_TabAlign)
			{
				case TabAlign.Top:
				case TabAlign.Bottom:
					if (this.m_bAutoSize)
						size.Width = this.m_Layout.GetPrefferedTabsSize().Width + this.m_iFirstTabOffset + padding;
					else
						size.Width = currentSize.Width;

					size.Height = this.m_Layout.m_iTabHeight + padding;
					break;
				case TabAlign.Left:
				case TabAlign.Right:
					size.Width = this.m_Layout.m_iTabWidth + padding;

					if (this.m_bAutoSize)
						size.Height = this.m_Layout.GetPrefferedTabsSize().Height + this.m_iFirstTabOffset + padding;
					else
						size.Height = currentSize.Height;

					break;
			}

			return size;
		}

		/// <summary>
		/// The tab must not be null: its flag is read first. Selecting the already-selected tab
		/// only restores the reference and updates the layout's tabs, without firing
		/// SelectedTabChanged.
		/// </summary>
		protected internal virtual void SetSelected(NTab tab)
		{
			if (tab.m_bSelected) // if already selected do not Invalidate whole tabstrip
			{
				// Ensure that the tab selection cannot be lost
				this.m_SelectedTab = tab;
			this.m_Layout.UpdateTabs();
				return;
			}

			Rectangle rect;
			// When only the selected tab shows text, tab widths change with the selection, so the
			// whole strip is remeasured and laid out below instead of repainting two rectangles.
			bool onlyselecteddisp = this.m_TextVisibility == TabTextVisibility.SelectedOnly;

			if (this.m_SelectedTab != null)
			{
				this.m_SelectedTab.m_bSelected = false;
				// necessary if using NTabCollection.Add(...) etc, this prevent lost sel.
				this.m_SelectedTab.Update();

				if (!onlyselecteddisp)
				{
					rect = this.m_SelectedTab.m_Bounds;
					// Inflated by 5 so the partial repaint also covers the parts of the tab drawn
					// outside its bounds, such as the selected offset.
					rect.Inflate(5, 5);
					base.Invalidate(rect); // repaint to normal state
				}
			}

			// set new selected tab
			tab.m_bSelected = true;
			tab.Update();// added to fix lost sel. when sel. NTab set by methods like Add(..), Insert(..) etc.

			this.m_SelectedTab = tab;


			if (!onlyselecteddisp)
			{
				rect = tab.m_Bounds;
				rect.Inflate(5, 5);
				base.Invalidate(rect);
			}


			if (onlyselecteddisp)
			{
				this.Measure();
				this.m_Layout.Layout();
				this.Invalidate();
			}

			// fire event
			OnSelectedTabChanged();
		}

		/// <summary>
		/// Sets the hovered tab
		/// </summary>
		protected virtual void SetHovered(NTab tab)
		{
			if (tab == null)
			{
				this.m_Tabs.ClearHovered();
				return;
			}

			if (!this.m_bHotTrack)
				return;

			this.m_Tabs.SetHovered(tab);
		}

		/// <summary>
		/// Swaps the dragged tab with the one under the cursor, lays out, and keeps the swap only
		/// when the dragged tab then contains the cursor. With tabs of different widths, a swap
		/// that would leave the cursor over the other tab is undone, so the pair does not flip back
		/// and forth on every mouse move.
		/// </summary>
		protected virtual bool ReorderTabs()
		{
			if (!this.m_bAllowTabReorder)
				return false;

			NTab capturedTab = this.m_Tabs.GetCapture();
			if (capturedTab == null)
				return false;

			// Get the tab under the mouse cursor
			Point mousePosition = this.PointToClient(MousePosition);
			NTab tabUnderMouse = this.m_Tabs.TabFromPoint(mousePosition);

			if (tabUnderMouse == null || tabUnderMouse == capturedTab)
				return false;

			int capturedTabIndex = this.m_Tabs.IndexOf(capturedTab);
			int tabUnderMouseIndex = this.m_Tabs.IndexOf(tabUnderMouse);

			// Switch the two tabs
			this.m_Tabs[capturedTabIndex] = tabUnderMouse;
			this.m_Tabs[tabUnderMouseIndex] = capturedTab;

			// Layout
			this.m_Layout.Layout();

			// Check if the change is valid
			if (capturedTab.m_Bounds.Contains(mousePosition))
			{
				// Everything is ok
				this.Refresh();
				// Refresh and the reorder hook run only when the swap is kept.
				this.OnTabsReordered();
				return true;
			}
			else
			{
				// Restore the original order
				this.m_Tabs[capturedTabIndex] = capturedTab;
				this.m_Tabs[tabUnderMouseIndex] = tabUnderMouse;

				// Layout
				this.m_Layout.Layout();

				return false;
			}
		}

		/// <summary>
		/// Empty hook for derived classes, called after each kept swap.
		/// </summary>
		protected virtual void OnTabsReordered()
		{
		}

		/// <summary>
		/// Derives the back color from the palette's control color, or the parent's back color
		/// without a renderer, then brightens it by 10 and blends it 10 percent toward
		/// ControlLightLight. Without a parent it does nothing, which is why OnParentChanged calls
		/// it again.
		/// </summary>
		protected virtual void UpdateBackColor()
		{
			if (base.Parent == null)
				return;

			NUIRenderer renderer = this.Renderer;
			Color color;

			if (renderer != null)
				color = renderer.m_Palette.m_ColorTable.m_Control.Color;
			else
				color = base.Parent.BackColor;

			color = NColorHelper.IncreaseBrightness(color, 10);
			color = NColorHelper.InterpolateColors(color, SystemColors.ControlLightLight, 0.1f);

			this.BackColor = color;
		}

		protected virtual void UpdateFirstTabOffset()
		{
			switch (this.m_TabStyle)
			{
				case TabStyle.Standard:
				case TabStyle.MultiDocument:
					this.m_iFirstTabOffset = 6;
					break;
				case TabStyle.Buttons:
					this.m_iFirstTabOffset = 0;
					break;
			}
		}

		protected virtual void OnLoad()
		{
			this.m_bLoaded = true;
			this.UpdateBackColor();

			this.Init();
		}

		/// <summary>
		/// Draws the control's rectangle.
		/// </summary>
		/// <param name="g">Graphics object</param>
		/// <param name="r">Rectangle used for drawing</param>
		protected virtual void DrawBorder(Graphics g, NTabStripRenderer renderer, Rectangle r)
		{
			renderer.DrawClientBorder(g, r, this.m_Layout.m_Info);
		}

		/// <summary>
		/// Sets the thickness of the strip, leaving the other dimension alone. Padding is the
		/// border padding plus max(2, selected offset) for Buttons, plus the selected offset for
		/// Standard, and nothing more for other styles. Example: Standard, tab height 20, padding
		/// 2+2 gives height 24; the result never drops below MinStripSize.
		/// </summary>
		protected virtual void FitSize(ref int width, ref int height)
		{
			int padding = m_iTabBorderPadding;
			int fto = Math.Max(2, m_iSelectedTabOffset);
			switch (this.m_TabStyle)
			{
				case TabStyle.Buttons:
					padding += fto;
					break;
				case TabStyle.Standard:
					padding += m_iSelectedTabOffset;
					break;
			}

			int tabSize;

			switch (m_TabAlign)
			{
				case TabAlign.Top:
				case TabAlign.Bottom:
					tabSize = this.m_Layout.m_iTabHeight;

					height = tabSize + padding;
					height = Math.Max(height, NTabStrip.MinStripSize);

					break;
				case TabAlign.Left:
				case TabAlign.Right:
					tabSize = this.m_Layout.m_iTabWidth;

					width = tabSize + padding;
					width = Math.Max(width, NTabStrip.MinStripSize);

					break;
			}
		}

		#endregion

		#region Events
		/// <summary>
		/// Fires when the selected tab is changed
		/// </summary>
		public event EventHandler SelectedTabChanged
		{
			add
			{
				base.Events.AddHandler(EventSelectedTabChanged, value);
			}
			remove
			{
				base.Events.RemoveHandler(EventSelectedTabChanged, value);
			}
		}
		#endregion

		#region Public methods

		/// <summary>
		/// Public entry to Init; it does nothing while the strip is suspended.
		/// </summary>
		public void UpdateTabs()
		{
			this.Init();
		}
		#endregion

		#region Internal methods

		/// <summary>
		/// Area in strip coordinates where tabs may be placed: it starts after the first tab
		/// offset, shifted by how far the strip sits at a negative Left or Top. Example: Left -30
		/// with offset 6 gives x 36. Its length is the host's size minus a visible button panel.
		/// </summary>
		internal Rectangle GetTabsBounds()
		{
			// This assumes the parent is NTabStripHost; with any other parent the cast yields null and
			// the next member access throws.
			NTabStripHost parent = this.Parent as NTabStripHost;

			int l1 = 0, t1 = 0;	// these are the left and the top offsets

			int w = 0, h = 0;	// the available width

			if (this.Left < 0)
			{
				l1 += Math.Abs(this.Left);
			}

			int offset = parent.m_ButtonPanel.Visible ? parent.m_ButtonPanel.Width : 0;

			int vOffset = parent.m_ButtonPanel.Visible ? parent.m_ButtonPanel.Height : 0;

			switch (this.m_TabAlign)
			{
				case TabAlign.Top:
				case TabAlign.Bottom:
					l1 = this.m_iFirstTabOffset;

					if (this.Left < 0)
					{
						l1 += Math.Abs(this.Left);
					}


					h = this.Height;
					w = parent.Width - offset;

					break;
				case TabAlign.Left:
				case TabAlign.Right:
					t1 = this.m_iFirstTabOffset;

					if (this.Top < 0)
					{
						t1 += Math.Abs(this.Top);
					}

					w = this.Width;
					h = parent.Height - vOffset;
					break;
			}


			return new Rectangle(l1, t1, w, h);
		}

		/// <summary>
		/// Looks up the handlers stored under EventSelectedTabChanged and calls them with empty
		/// arguments.
		/// </summary>
		internal void OnSelectedTabChanged()
		{
			EventHandler handler = base.Events[EventSelectedTabChanged] as EventHandler;
			if (handler != null)
			{
				handler(this, EventArgs.Empty);
			}
		}

		/// <summary>
		/// Order matters: settings go to the layout before measuring, shrinking needs measured
		/// sizes, and CalcSize reads the laid-out tab sizes. Setting Size then passes through
		/// SetBoundsCore, so FitSize still fixes the thickness.
		/// </summary>
		internal void Init()
		{
			if (this.m_iSuspendCount > 0)
				return;

			this.UpdateFirstTabOffset();

			// CreateGraphics creates the window handle if it doesn't exist yet.
			Graphics dc = this.CreateGraphics();

			this.UpdateTabInfo();
			this.Measure(dc);

			dc.Dispose();

			if (this.m_TabFitMode == TabFitMode.Shrink)
				this.m_Layout.ShrinkTabs();

			this.m_Layout.Layout();
			this.Size = this.CalcSize();

			// Index 0 is not taken from the pending value; it is covered by the fallback below
			// that selects the first tab when nothing is selected.
			if (this.m_iPendingSelectedIndex != -1 &&
				this.m_iPendingSelectedIndex > 0 &&
				this.m_iPendingSelectedIndex < this.m_Tabs.Count)
			{
				this.SetSelected(this.m_Tabs[this.m_iPendingSelectedIndex]);
				this.m_iPendingSelectedIndex = -1;
			}
			else if (this.m_SelectedTab == null &&
				this.m_Tabs.Count > 0)
			{
				this.SetSelected(this.m_Tabs[0]);
			}

			this.Refresh();

			// Only an NTabStripHost parent is told to recompute its layout after the strip's size
			// changes.
			if ( !(this.Parent is NTabStripHost) )
				return;

			NTabStripHost ctrl = this.Parent as NTabStripHost;
			ctrl.UpdateLayout();
		}

		/// <summary>
		/// Measures the texts texts of all tabs
		/// </summary>
		internal void Measure()
		{
			if (this.m_Tabs.Count == 0)
				return;

			Graphics g = this.CreateGraphics();
			this.Measure(g);
			g.Dispose();
		}

		/// <summary>
		/// Measures the texts texts of all tabs
		/// </summary>
		/// <param name="g">Graphics object</param>
		internal void Measure(Graphics g)
		{
			if (this.m_Tabs.Count == 0)
				return;

			// Measurement uses the control's current font and the shared default string format.
			NMeasureStringInfo measureInfo = new NMeasureStringInfo(
				g, 
				this.Font, 
				NUIRenderer.DefaultStringFormat);

			this.m_Layout.Measure(measureInfo);
		}

		/// <summary>
		/// Packs the strip's current settings into a new NTabInfo for the layout; Init calls it
		/// before every measure so the layout never works from stale values.
		/// </summary>
		internal void UpdateTabInfo()
		{
			NTabInfo info = new NTabInfo(
				this.m_TabAlign,
				this.m_TabStyle,
				this.Palette);

			NPalette palette = this.Palette;
			if (palette != null)
			{
				// With the WindowsDefault scheme the gap between tabs is fixed at 0 when themed
				// and 1 otherwise; other schemes use m_iTabSpace.
				if ( palette.m_Scheme == ColorScheme.WindowsDefault )
					info.TabSpace = palette.m_ThemeEnabled ? 0 : 1;
				else 
					info.TabSpace = this.m_iTabSpace;
			}
			else
			{
				info.TabSpace = this.m_iTabSpace;
			}

			info.FirstTabOffset = this.m_iFirstTabOffset;
			info.SelectedTabOffset = this.m_iSelectedTabOffset;
			info.HotTrack = this.m_bHotTrack;
			info.CurveWidth = this.m_iTabCurveWidth;
			info.Height = this.m_iTabHeight;
			info.ImageList = this.m_ImageList;
			info.ImageSize = this.m_ImageSize;
			info.Parent = this;
			info.FitMode = m_TabFitMode;
			info.TextOrientation = m_TextOrientation;
			info.TextVisibility = m_TextVisibility;

			this.m_Layout.SetTabInfo(info);
			// Records the current size as the layout's new size for later resize handling.
			this.m_Layout.m_ResizeInfo.NewSize = this.Size;
		}

		/// <summary>
		/// True in the designer or when m_bDesignTime has been set; hovering is skipped in both
		/// cases.
		/// </summary>
		internal bool IsDesignTime()
		{
			if (this.DesignMode)
				return true;

			return this.m_bDesignTime;
		}
		#endregion

		#region Props

		#region Selectable
		[Browsable(false)]
		public bool Selectable
		{
			get
			{
				return this.m_bSelectable;
			}
			// Keeps the field, ControlStyles.Selectable and TabStop in step, so keyboard focus and
			// mouse focusing follow one setting.
			set
			{
				this.m_bSelectable = value;
				this.SetStyle(ControlStyles.Selectable, value);
				this.TabStop = value;

				this.Refresh();
			}
		}
		#endregion

		#region TabAlign
		[Category("Nevron.TabStrip")]
		[DefaultValue(TabAlign.Top)]
		[Description("Gets or sets the tab alignment for the strip.")]
		public TabAlign TabAlign
		{
			get
			{
				return this.m_TabAlign;
			}
			// Equal values return early; otherwise the whole layout is rebuilt, since alignment
			// changes thickness and tab shapes.
			set
			{
				// performance opt.
				if (m_TabAlign == value)
					return;

				m_TabAlign = value; // strip alignment changed
				this.Init();
				this.Refresh();
			}
		}
		#endregion

		#region TabFitMode
		[DefaultValue(TabFitMode.None)]
		[Description("Gets or sets the fitting mode for the tabs.")]
		[Category("Nevron.TabStrip")]
		public TabFitMode TabFitMode
		{
			get
			{
				return this.m_TabFitMode;
			}
			set
			{
				// perfor opt.
				if (this.m_TabFitMode == value)
					return;

				this.m_TabFitMode = value; // tab layout changed
				this.Init();
				this.Refresh();
			}
		}
		#endregion

		#region TabStyle
		[Category("Nevron.TabStrip")]
		[DefaultValue(TabStyle.Standard)]
		[Description("Gets or sets the style of the tabs.")]
		public TabStyle TabStyle
		{
			get
			{
				return this.m_TabStyle;

			}
			// A new style changes the first tab offset and FitSize padding, both recomputed
			// through Init.
			set
			{
				// performance opt.
				if (this.m_TabStyle == value)
					return;

				this.m_TabStyle = value; // style changed
				this.Init();
			}
		}
		#endregion

		#region Tabs
		/// <summary>
		/// Gets the collection of NTab objects.
		/// </summary>
		[Category("Nevron.TabStrip")]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		[Description("Gets the collection of NTab objects.")]
		public NTabCollection Tabs
		{
			get
			{
				return this.m_Tabs;
			}
		}
		#endregion

		#region AllowTabReorder
		[Category("Nevron.TabStrip")]
		[DefaultValue(false)]
		[Description("Gets or sets a value whether user can reorder tabs using mouse dragging.")]
		public bool AllowTabReorder
		{
			get
			{
				return this.m_bAllowTabReorder;
			}
			set
			{
				this.m_bAllowTabReorder = value;
			}
		}
		#endregion

		#region SelectedTab
		/// <summary>
		/// Gets the currently selected tab
		/// </summary>
		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public NTab SelectedTab
		{
			get
			{
				return this.m_SelectedTab;
			}
			// Null, the current tab and tabs not in this strip's collection are ignored.
			set
			{
				if (value == null || value == this.m_SelectedTab)
					return;

				if (this.m_Tabs.IndexOf(value) == -1)
					return;

				this.SetSelected(value);
			}
		}
		#endregion

		#region SelectedIndex
		/// <summary>
		/// Gets the selected tab index
		/// </summary>
		[Browsable(false)]
		[DefaultValue(0)]
		public int SelectedIndex
		{
			get
			{
				if (this.m_SelectedTab == null)
					return -1;

				return this.m_Tabs.IndexOf(this.m_SelectedTab);
			}
			set
			{
				// Stored before validation, so an index assigned before the tabs are added can be
				// applied by a later Init.
				m_iPendingSelectedIndex = value;

				// Out-of-range indexes change nothing now; with 3 tabs, 3 or -1 return here.
				if (value < 0 || value > this.m_Tabs.Count - 1)
					return;

				if (value == this.SelectedIndex)
					return;

				NTab nTab = (NTab)this.m_Tabs[value];
				this.SetSelected(nTab);
			}
		}
		#endregion

		#region Props 1

		#region HotTrack
		/// <summary>
		/// Gets or sets if hot tracking is enabled
		/// </summary>
		[Category("Nevron.TabStrip")]
		[DefaultValue(true)]
		[Description("Gets or sets a value whether each tab will display feedback when hovered.")]
		public bool HotTrack
		{
			get
			{
				return this.m_bHotTrack;
			}
			// Only changes the flag; tabs already hovered keep their state until the next mouse
			// move or leave.
			set
			{
				this.m_bHotTrack = value;
			}
		}
		#endregion

		#region HasBorder
		/// <summary>
		/// Gets or sets if the tab control will draw a border around its contents.
		/// </summary>
		[DefaultValue(true)]
		[Category("Nevron.TabStrip")]
		[Description("Gets or sets a value whether the tabstrip has border.")]
		public bool HasBorder
		{
			get
			{
				return this.m_bHasBorder;
			}
			set
			{
				if (this.m_bHasBorder == value)
					return;

				this.m_bHasBorder = value;
				this.Refresh();
			}
		}
		#endregion

		#region AutoSize
		/// <summary>
		/// Gets or sets if the tabstrip will be automatically sized when Tabs are add or removed.
		/// </summary>
		[DefaultValue(true)]
		[Description("Gets or sets a value whether the tabstrip will autosize itself.")]
		[Category("Nevron.TabStrip")]
		public bool AutoSize
		{
			get
			{
				return this.m_bAutoSize;
			}
			// Turning AutoSize on resizes at once through CalcSize; turning it off keeps the
			// current size.
			set
			{
				if (this.m_bAutoSize == value)
					return;

				this.m_bAutoSize = value;

				if (this.m_bAutoSize)
					this.Size = CalcSize();
			}
		}
		#endregion

		#region ImageList
		/// <summary>
		/// Gets or sets the image list associated with the NTabStrip.
		/// Requires that the NTab supports this property.
		/// </summary>
		[DefaultValue(null)]
		[Description("Gets or sets the image list associated with the tab strip.")]
		[Category("Nevron.TabStrip")]
		public ImageList ImageList
		{
			get
			{
				return this.m_ImageList;
			}
			// Images change tab sizes, so the layout is rebuilt.
			set
			{
				m_ImageList = value;
				this.Init();
			}
		}
		#endregion

		#region TabCurveWidth
		/// <summary>
		/// Corner curves (radius of the arc)
		/// </summary>
		[Description("Gets or sets the width of the curve that is used to round the tabs.")]
		[DefaultValue(4)]
		[Category("Nevron.TabStrip")]
		public int TabCurveWidth
		{
			get{ return this.m_iTabCurveWidth;}
			set
			{
				if (value == m_iTabCurveWidth)
					return;

				m_iTabCurveWidth = value;

				// With no tabs there is nothing to reshape, so only a repaint runs.
				if (this.m_Tabs.Count > 0)
					this.Init();

				this.Refresh();
			}
		}
		#endregion

		#region SelectedTabOffset
		[DefaultValue(2)]
		[Description("Gets or sets a value indicating the offset of the selected tab.")]
		[Category("Nevron.TabStrip")]
		public int SelectedTabOffset
		{
			get{ return m_iSelectedTabOffset;}
			set
			{
				if (value == this.m_iSelectedTabOffset)
					return;

				// Clamped to the range 0 to 2: 5 becomes 2 and -1 becomes 0. The equality test
				// above runs before clamping, so assigning 5 when the offset is already 2 still
				// repaints.
				value = Math.Min(2, value);
				value = Math.Max(0, value);

				this.m_iSelectedTabOffset = value;

				if (this.m_Tabs.Count > 0)
					this.Refresh();
			}
		}
		#endregion

		#region TextOrientation
		/// <summary>
		/// Gets or sets the orientation of the tabs text. 
		/// </summary>
		[Description("Gets or sets the orientation for the tabs text.")]
		[DefaultValue(TextOrientation.Automatic)]
		[Category("Nevron.TabStrip")]
		public TextOrientation TextOrientation
		{
			get
			{ 
				return m_TextOrientation;
			}
			set
			{
				if (m_TextOrientation == value)
					return;

				m_TextOrientation = value;
				this.Init();
			}
		}
		#endregion
		
		#region ShowFocusRect
		/// <summary>
		/// Specifies whether the selected rect will be drawn, when the tabstrip
		/// has input focus.
		/// </summary>
		[DefaultValue(true)]
		[Description("Gets or sets a value whether a selected tab will display focus rect.")]
		[Category("Nevron.TabStrip")]
		public bool ShowFocusRect
		{
			get
			{
				return m_bShowFocusRect;
			}
			set
			{
				m_bShowFocusRect = value;
				this.Refresh();
			}        
		}
		#endregion

		#region TextVisibility 
		/// <summary>
		/// Gets or sets a value indicating who to display text on tabs.
		/// </summary>
		[Description("Gets or sets a value indicating who to display text on tabs.")]
		[DefaultValue(TabTextVisibility.All)]
		[Category("Nevron.TabStrip")]
		public TabTextVisibility TextVisibility
		{
			get
			{ 
				return m_TextVisibility;
			}
			set
			{
				if (m_TextVisibility == value)
					return;

				m_TextVisibility = value;
				this.Init();
			}
		}
		#endregion

		#region Ignored props
		/// <summary>
		/// Hidden from the designer and never serialized, because UpdateBackColor recomputes the
		/// back color from the palette or parent.
		/// </summary>
		[Browsable(false)]
		[EditorBrowsable(EditorBrowsableState.Never)]
		public new Color BackColor
		{
			get { return base.BackColor; }
			set { base.BackColor = value; }
		}

		/// <summary>
		/// Designer serialization hook that never saves BackColor.
		/// </summary>
		[NObfuscatorVisible(false)]
		private bool ShouldSerializeBackColor()
		{
			return false;
		}
		
		[Browsable(false)]
		[EditorBrowsable(EditorBrowsableState.Never)]
		public new Color ForeColor
		{
			get { return base.ForeColor; }
			set { base.ForeColor = value; }
		}

		/// <summary>
		/// Designer serialization hook that never saves ForeColor.
		/// </summary>
		[NObfuscatorVisible(false)]
		private bool ShouldSerializeForeColor()
		{
			return false;
		}
		#endregion

		#endregion

		#endregion
	}
	#endregion	



}

/*
 * Hosts a tab strip in a panel owned by an NTabControl, with a button panel at the far end of the
 * strip's axis that holds scroll-left, scroll-right and close buttons. Scrolling moves the strip's
 * Location to negative values along that axis: horizontally for Top and Bottom alignment,
 * vertically for Left and Right. The strip's leading edge is kept from going past 0, and
 * scroll-right stops its trailing edge at the button panel's near edge. UpdateLayout runs strip
 * sizing, then panel placement, then button placement. Every change that moves the strip ends in
 * UpdateButtonStates, so the enabled states and panel visibility keep up with the offset.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Nevron.UI.WinForm.Controls
{
	[ToolboxItem(false)]
	[EditorBrowsable(EditorBrowsableState.Never)]
	public class NTabStripHost : Panel
	{
		/// <summary>
		/// Child strip whose negative Left or Top is the current scroll offset along the strip
		/// axis.
		/// </summary>
		internal NTabStrip m_TabStrip;

		/// <summary>
		/// Created without a parent; UpdateButtonPanel puts it into the button panel the first time
		/// m_ShowCloseButton is set.
		/// </summary>
		internal NTabStripButton m_CloseButton;

		internal NTabStripButton m_ScrollLeftButton;

		internal NTabStripButton m_ScrollRightButton;

		/// <summary>
		/// Sits over the far end of the strip in z-order, so any strip overflow passes beneath it.
		/// </summary>
		internal NContainerPanel m_ButtonPanel;

		internal bool m_ShowCloseButton;

		internal bool m_ShowScrollButtons;

		/// <summary>
		/// The Width is used for the panel's extent on both axes, so vertical layouts also take the
		/// button width.
		/// </summary>
		internal Size m_ButtonSize;

		/// <summary>
		/// Pixels moved per scroll-button click before clamping.
		/// </summary>
		internal int m_ScrollStep;

		/// <summary>
		/// Creates the strip and the buttons and joins the tab control; the scroll buttons are on
		/// and the close button off, as the tab control's HasArrows and HasClose defaults say.
		/// </summary>
		internal NTabStripHost(NTabControl ctrl)
		{
			this.m_ButtonSize = new Size(16, 16);
			this.m_ScrollStep = 20;
			this.m_ShowScrollButtons = true;
			this.CreateTabStrip();
			this.CreateButtons();
			this.Parent = ctrl;
		}

		protected override void SetBoundsCore(int x, int y, int width, int height, BoundsSpecified specified)
		{
			// When the host grows along the strip axis while the strip is scrolled, the strip is
			// shifted back by the growth but not past 0. For example, Left -30 and width 200 to
			// 220 gives Left -10; a growth of 50 clamps Left to 0. The base call comes last, so
			// base.Width still holds the old size here.
			NTabControl nTabControl = base.Parent as NTabControl;
			int widthGrowth;
			int heightGrowth;
			if (nTabControl != null)
			{
				TabAlign tabAlign = this.m_TabStrip.m_TabAlign;
				switch (tabAlign)
				{
				case TabAlign.Top:
				case TabAlign.Bottom:
					if (width > base.Width && this.m_TabStrip.Left < 0)
					{
						widthGrowth = width - base.Width;
						if (this.m_TabStrip.Left + widthGrowth > 0)
						{
							this.m_TabStrip.Left = 0;
						}
						else
						{
							this.m_TabStrip.Left += widthGrowth;
						}
					}
					break;
				case TabAlign.Left:
				case TabAlign.Right:
					if (height > base.Height && this.m_TabStrip.Top < 0)
					{
						heightGrowth = height - base.Height;
						if (this.m_TabStrip.Top + heightGrowth > 0)
						{
							this.m_TabStrip.Top = 0;
						}
						else
						{
							this.m_TabStrip.Top += heightGrowth;
						}
					}
					break;
				}
			}
			base.SetBoundsCore(x, y, width, height, specified);
		}

		protected override void OnPaint(PaintEventArgs e)
		{
			// Needs the parent to be an NTabControl, because the renderer and palette come from
			// it.
			NTabControl nTabControl = base.Parent as NTabControl;
			NTabControlRenderer m_Renderer = nTabControl.m_Renderer;
			Rectangle clientRectangle = base.ClientRectangle;
			Graphics graphics = e.Graphics;
			if (!m_Renderer.m_Palette.IsWindowsClassicThemeEnabled)
			{
				// Under a non-classic theme the renderer draws the whole border from the strip's
				// layout info, and nothing else is drawn.
				m_Renderer.DrawClientBorder(graphics, clientRectangle, this.m_TabStrip.m_Layout.m_Info);
				return;
			}
			// Shrinking by one makes Right and Bottom the last drawable pixels, not one past them.
			clientRectangle.Width--;
			clientRectangle.Height--;
			// Four shades are taken from the control color: light, lightest, dark 0.3 and dark
			// 0.6. They give the classic raised-edge look.
			Color color = m_Renderer.m_Palette.m_ColorTable.m_Control.Color;
			Color color2 = ControlPaint.Light(color, 0.4f);
			Color color3 = ControlPaint.LightLight(color);
			Color color4 = ControlPaint.Dark(color, 0.3f);
			Color color5 = ControlPaint.Dark(color, 0.6f);
			Rectangle bounds = this.m_TabStrip.Bounds;
			Pen m_Pen = m_Renderer.m_Pen;
			switch (this.m_TabStrip.m_TabAlign)
			{
			case TabAlign.Top:
				m_Pen.Color = color4;
				graphics.DrawLine(m_Pen, clientRectangle.Right - 2, clientRectangle.Bottom, clientRectangle.Right - 1, clientRectangle.Bottom);
				m_Pen.Color = color2;
				// Edge lines start at the strip's far edge (bounds.Right or bounds.Bottom), so
				// they cover only the part of the host that the strip leaves free.
				graphics.DrawLine(m_Pen, bounds.Right, clientRectangle.Bottom, clientRectangle.Right - 2, clientRectangle.Bottom);
				m_Pen.Color = color3;
				graphics.DrawLine(m_Pen, bounds.Right, clientRectangle.Bottom - 1, clientRectangle.Right - 1, clientRectangle.Bottom - 1);
				m_Pen.Color = color5;
				graphics.DrawLine(m_Pen, clientRectangle.Right, clientRectangle.Bottom - 1, clientRectangle.Right, clientRectangle.Bottom);
				break;
			case TabAlign.Bottom:
				m_Pen.Color = color4;
				graphics.DrawLine(m_Pen, bounds.Right, clientRectangle.Top, clientRectangle.Right - 1, clientRectangle.Top);
				m_Pen.Color = color5;
				graphics.DrawLine(m_Pen, bounds.Right, clientRectangle.Top + 1, clientRectangle.Right - 1, clientRectangle.Top + 1);
				graphics.DrawLine(m_Pen, clientRectangle.Right, clientRectangle.Top, clientRectangle.Right, clientRectangle.Top + 1);
				break;
			case TabAlign.Left:
				m_Pen.Color = color3;
				graphics.DrawLine(m_Pen, clientRectangle.Right - 1, bounds.Bottom, clientRectangle.Right - 1, clientRectangle.Bottom);
				m_Pen.Color = color2;
				graphics.DrawLine(m_Pen, clientRectangle.Right, bounds.Bottom, clientRectangle.Right, clientRectangle.Bottom - 1);
				m_Pen.Color = color5;
				graphics.DrawLine(m_Pen, clientRectangle.Right - 1, clientRectangle.Bottom, clientRectangle.Right, clientRectangle.Bottom);
				m_Pen.Color = color4;
				graphics.DrawLine(m_Pen, clientRectangle.Right, clientRectangle.Bottom - 1, clientRectangle.Right + 1, clientRectangle.Bottom - 1);
				break;
			case TabAlign.Right:
				m_Pen.Color = color4;
				graphics.DrawLine(m_Pen, clientRectangle.Left, bounds.Bottom - 1, clientRectangle.Left, clientRectangle.Bottom - 1);
				m_Pen.Color = color5;
				graphics.DrawLine(m_Pen, clientRectangle.Left + 1, bounds.Bottom, clientRectangle.Left + 1, clientRectangle.Bottom);
				graphics.DrawLine(m_Pen, clientRectangle.Left, clientRectangle.Bottom, clientRectangle.Left + 1, clientRectangle.Bottom);
				break;
			}
		}

		protected override void OnResize(EventArgs e)
		{
			base.OnResize(e);
			if (base.Parent == null)
			{
				return;
			}
			// The strip is repainted only when the button panel overlaps its trailing edge, which
			// is when the resize changes how much of the strip is hidden.
			switch (this.m_TabStrip.m_TabAlign)
			{
			case TabAlign.Top:
			case TabAlign.Bottom:
				if (this.m_ButtonPanel.Left < this.m_TabStrip.Right)
				{
					this.m_TabStrip.Refresh();
				}
				break;
			case TabAlign.Left:
			case TabAlign.Right:
				if (this.m_ButtonPanel.Top < this.m_TabStrip.Bottom)
				{
					this.m_TabStrip.Refresh();
				}
				break;
			}
		}

		internal void CreateTabStrip()
		{
			this.m_TabStrip = new NTabStrip();
			this.m_TabStrip.Location = new Point(0, 0);
			this.m_TabStrip.Parent = this;
		}

		internal void UpdateBackColor()
		{
			// Three passes of ControlPaint.Light, each on the result of the last, give a color
			// much lighter than the parent's. A parent must already be set.
			base.BackColor = ControlPaint.Light(base.Parent.BackColor);
			base.BackColor = ControlPaint.Light(base.BackColor);
			base.BackColor = ControlPaint.Light(base.BackColor);
		}

		internal void UpdateLayout()
		{
			// This order matters: UpdateButtons reads the panel size from UpdateButtonPanel, and
			// the state update at its end compares the strip with the panel's new position.
			this.UpdateTabStripSize();
			this.UpdateButtonPanel();
			this.UpdateButtons();
		}

		internal void CreateButtons()
		{
			this.m_ButtonPanel = new NContainerPanel();
			this.m_ButtonPanel.AutoScroll = false;
			this.m_ButtonPanel.Parent = this;
			this.m_ButtonPanel.Dock = DockStyle.None;
			// Brought to front so the panel draws over the strip rather than under it.
			this.m_ButtonPanel.BringToFront();
			this.m_CloseButton = new NTabStripButton(TabStripButton.Close);
			this.m_ScrollLeftButton = new NTabStripButton(TabStripButton.LeftScroll);
			this.m_ScrollLeftButton.Parent = this.m_ButtonPanel;
			this.m_ScrollRightButton = new NTabStripButton(TabStripButton.RightScroll);
			this.m_ScrollRightButton.Parent = this.m_ButtonPanel;
			this.m_CloseButton.Click += this.ButtonClose_Click;
			this.m_ScrollLeftButton.Click += this.ButtonScrollLeft_Click;
			this.m_ScrollRightButton.Click += this.ButtonScrollRight_Click;
		}

		internal void UpdateButtonPanel()
		{
			TabAlign tabAlign = this.m_TabStrip.m_TabAlign;
			// Counts the visible buttons, 0 to 3. A flag that is off does not unparent a button
			// that was added earlier.
			int buttonCount = 0;
			if (this.m_ShowCloseButton)
			{
				if (this.m_CloseButton.Parent == null)
				{
					this.m_CloseButton.Parent = this.m_ButtonPanel;
				}
				buttonCount++;
			}
			if (this.m_ShowScrollButtons)
			{
				if (this.m_ScrollLeftButton.Parent == null)
				{
					this.m_ScrollLeftButton.Parent = this.m_ButtonPanel;
				}
				if (this.m_ScrollRightButton.Parent == null)
				{
					this.m_ScrollRightButton.Parent = this.m_ButtonPanel;
				}
				buttonCount += 2;
			}
			switch (tabAlign)
			{
			case TabAlign.Top:
				if (buttonCount > 0)
				{
					// Panel extent is count times button width plus 6; with all three buttons at
					// 16 px that gives 54. A Top panel sits flush at y 0 and a Bottom panel 2 px
					// down; both are 2 px shorter than the host.
					this.m_ButtonPanel.Width = buttonCount * this.m_ButtonSize.Width + 6;
					this.m_ButtonPanel.Height = base.Height - 2;
					this.m_ButtonPanel.Location = new Point(base.Width - this.m_ButtonPanel.Width, 0);
					return;
				}
				// With no buttons, the panel collapses to zero extent along the strip axis and
				// stays where it was.
				this.m_ButtonPanel.Width = 0;
				return;
			case TabAlign.Bottom:
				if (buttonCount > 0)
				{
					this.m_ButtonPanel.Width = buttonCount * this.m_ButtonSize.Width + 6;
					this.m_ButtonPanel.Height = base.Height - 2;
					this.m_ButtonPanel.Location = new Point(base.Width - this.m_ButtonPanel.Width, 2);
					return;
				}
				this.m_ButtonPanel.Width = 0;
				return;
			case TabAlign.Left:
				if (buttonCount > 0)
				{
					this.m_ButtonPanel.Height = buttonCount * this.m_ButtonSize.Width + 6;
					this.m_ButtonPanel.Width = base.Width - 2;
					this.m_ButtonPanel.Location = new Point(0, base.Height - this.m_ButtonPanel.Height);
					return;
				}
				this.m_ButtonPanel.Height = 0;
				return;
			case TabAlign.Right:
				if (buttonCount > 0)
				{
					this.m_ButtonPanel.Height = buttonCount * this.m_ButtonSize.Width + 6;
					this.m_ButtonPanel.Width = base.Width - 2;
					this.m_ButtonPanel.Location = new Point(2, base.Height - this.m_ButtonPanel.Height);
					return;
				}
				this.m_ButtonPanel.Height = 0;
				return;
			default:
				return;
			}
		}

		internal void UpdateButtons()
		{
			TabAlign tabAlign = this.m_TabStrip.m_TabAlign;
			int buttonTop;
			int buttonLeft;
			Point location;
			switch (tabAlign)
			{
			default:
				return;
			case TabAlign.Top:
			case TabAlign.Bottom:
				// Centers the buttons across the strip axis; a panel 22 px high gives a top of 3.
				buttonTop = (this.m_ButtonPanel.Height - this.m_ButtonSize.Height) / 2;
				location = new Point(1, buttonTop);
				// Scroll buttons take the first two slots. Without them, the close button moves
				// into slot one at x 1.
				if (this.m_ShowScrollButtons)
				{
					this.m_ScrollLeftButton.Bounds = new Rectangle(location, this.m_ButtonSize);
					location.X += this.m_ButtonSize.Width;
					this.m_ScrollRightButton.Bounds = new Rectangle(location, this.m_ButtonSize);
					location.X += this.m_ButtonSize.Width;
				}
				this.m_CloseButton.Bounds = new Rectangle(location, this.m_ButtonSize);
				break;
			case TabAlign.Left:
			case TabAlign.Right:
				buttonLeft = (this.m_ButtonPanel.Width - this.m_ButtonSize.Width) / 2;
				location = new Point(buttonLeft, 1);
				if (this.m_ShowScrollButtons)
				{
					this.m_ScrollLeftButton.Bounds = new Rectangle(location, this.m_ButtonSize);
					// Vertical layouts put a 1 px gap between buttons; horizontal ones put them
					// edge to edge.
					location.Y += this.m_ButtonSize.Height + 1;
					this.m_ScrollRightButton.Bounds = new Rectangle(location, this.m_ButtonSize);
					location.Y += this.m_ButtonSize.Height + 1;
				}
				this.m_CloseButton.Bounds = new Rectangle(location, this.m_ButtonSize);
				break;
			}
			this.UpdateButtonStates();
		}

		internal void UpdateButtonStates()
		{
			TabAlign tabAlign = this.m_TabStrip.m_TabAlign;
			switch (tabAlign)
			{
			case TabAlign.Top:
			case TabAlign.Bottom:
				// Scroll-left is enabled only when the strip is scrolled past its start.
				// Scroll-right is enabled only when its trailing edge still runs under the button
				// panel.
				this.m_ScrollLeftButton.Enabled = (this.m_TabStrip.Location.X < 0);
				this.m_ScrollRightButton.Enabled = (this.m_TabStrip.Right > this.m_ButtonPanel.Left);
				break;
			case TabAlign.Left:
			case TabAlign.Right:
				this.m_ScrollLeftButton.Enabled = (this.m_TabStrip.Top < 0);
				this.m_ScrollRightButton.Enabled = (this.m_TabStrip.Bottom > this.m_ButtonPanel.Top);
				break;
			}
			// Close is enabled only while at least one tab exists.
			this.m_CloseButton.Enabled = (this.m_TabStrip.m_Tabs.Count > 0);
			this.m_ButtonPanel.Visible = this.ShouldShowButtonPanel();
		}

		internal void UpdateTabStripSize()
		{
			TabAlign tabAlign = this.m_TabStrip.m_TabAlign;
			switch (tabAlign)
			{
			case TabAlign.Left:
			case TabAlign.Right:
				// Only the extent across the axis is set to match the host; the strip's length
				// along its axis is left as it is.
				this.m_TabStrip.Width = base.Width;
				return;
			case TabAlign.Top:
			case TabAlign.Bottom:
				this.m_TabStrip.Height = base.Height;
				return;
			default:
				return;
			}
		}

		internal bool ShouldShowButtonPanel()
		{
			// A disabled host never shows the panel.
			if (!base.Enabled)
			{
				return false;
			}
			TabStyle tabStyle = this.m_TabStrip.m_TabStyle;
			// For styles other than Standard and Buttons, only MultiDocument shows the panel,
			// whatever the button flags are.
			if (tabStyle != TabStyle.Standard && tabStyle != TabStyle.Buttons)
			{
				return tabStyle == TabStyle.MultiDocument;
			}
			if (this.m_ShowCloseButton)
			{
				return true;
			}
			if (!this.m_ShowScrollButtons)
			{
				return false;
			}
			TabAlign tabAlign = this.m_TabStrip.m_TabAlign;
			switch (tabAlign)
			{
			case TabAlign.Left:
			case TabAlign.Right:
				// With only scroll buttons, the panel shows only when the strip is longer than the
				// panel's far edge. For example, with a host 300 wide, the panel's Right is 300
				// and a strip 350 wide shows it.
				return this.m_ButtonPanel.Bottom < this.m_TabStrip.Height;
			case TabAlign.Top:
			case TabAlign.Bottom:
				return this.m_ButtonPanel.Right < this.m_TabStrip.Width;
			default:
				return false;
			}
		}

		internal void MoveTabStripRight(int offset)
		{
			// Positive offsets move toward 0 when the strip is scrolled; callers clamp the value,
			// and this method does not.
			int x = this.m_TabStrip.Location.X + offset;
			this.m_TabStrip.Location = new Point(x, this.m_TabStrip.Location.Y);
		}

		internal void MoveTabStripLeft(int offset)
		{
			int x = this.m_TabStrip.Location.X - offset;
			this.m_TabStrip.Location = new Point(x, this.m_TabStrip.Location.Y);
		}

		internal void MoveTabStripDown(int offset)
		{
			this.m_TabStrip.Location = new Point(this.m_TabStrip.Location.X, this.m_TabStrip.Location.Y + offset);
		}

		internal void MoveTabStripUp(int offset)
		{
			this.m_TabStrip.Location = new Point(this.m_TabStrip.Location.X, this.m_TabStrip.Location.Y - offset);
		}

		internal void EnsureVisible(NTab tab)
		{
			Rectangle bounds = tab.m_Bounds;
			Rectangle rectangle = this.m_TabStrip.GetTabsBounds();
			// A tab already inside the rectangle from GetTabsBounds leaves the strip where it is.
			if (rectangle.Contains(bounds))
			{
				return;
			}
			// Scrolling toward the end overshoots by the first-tab offset plus 2, leaving a gap
			// after the revealed tab. Scrolling toward the start moves by the exact difference.
			int margin = this.m_TabStrip.m_iFirstTabOffset + 2;
			switch (this.m_TabStrip.m_TabAlign)
			{
			case TabAlign.Top:
			case TabAlign.Bottom:
				if (bounds.Left < rectangle.Left)
				{
					this.MoveTabStripRight(rectangle.Left - bounds.Left);
				}
				else if (bounds.Right > rectangle.Right)
				{
					this.MoveTabStripLeft(bounds.Right - rectangle.Right + margin);
				}
				break;
			case TabAlign.Left:
			case TabAlign.Right:
				if (bounds.Top < rectangle.Top)
				{
					this.MoveTabStripDown(rectangle.Top - bounds.Top);
				}
				else if (bounds.Bottom > rectangle.Bottom)
				{
					this.MoveTabStripUp(bounds.Bottom - rectangle.Bottom + margin);
				}
				break;
			}
			this.UpdateButtonStates();
		}

		protected virtual void ButtonClose_Click(object sender, EventArgs e)
		{
			NTab selectedTab = this.m_TabStrip.m_SelectedTab;
			NTabControl nTabControl = base.Parent as NTabControl;
			int index = this.m_TabStrip.m_Tabs.IndexOf(selectedTab);
			NTabPage nTabPage = selectedTab.m_Param as NTabPage;
			// Removing the page comes before Count is read again, so the index is clamped against
			// the shorter list.
			nTabControl.Controls.Remove(nTabPage);
			// The tab at the same position is selected, or the new last tab. For example, closing
			// index 2 of 3 leaves Count 2 and selects index 1.
			index = Math.Min(this.m_TabStrip.m_Tabs.Count - 1, index);
			// When no tabs remain, nothing is selected.
			if (this.m_TabStrip.m_Tabs.Count > 0)
			{
				this.m_TabStrip.SetSelected(this.m_TabStrip.m_Tabs[index] as NTab);
			}
		}

		protected virtual void ButtonScrollLeft_Click(object sender, EventArgs e)
		{
			int step = this.m_ScrollStep;
			TabAlign tabAlign = this.m_TabStrip.m_TabAlign;
			switch (tabAlign)
			{
			case TabAlign.Left:
			case TabAlign.Right:
				// The step is clamped so the strip stops at 0. For example, Top -12 with step 20
				// would reach 8, so the step becomes 12 and Top ends at 0.
				if (this.m_TabStrip.Top + step > 0)
				{
					step = -this.m_TabStrip.Top;
				}
				this.MoveTabStripDown(step);
				break;
			case TabAlign.Top:
			case TabAlign.Bottom:
				if (this.m_TabStrip.Left + step > 0)
				{
					step = -this.m_TabStrip.Left;
				}
				this.MoveTabStripRight(step);
				break;
			}
			this.UpdateButtonStates();
		}

		protected virtual void ButtonScrollRight_Click(object sender, EventArgs e)
		{
			int step = this.m_ScrollStep;
			TabAlign tabAlign = this.m_TabStrip.m_TabAlign;
			switch (tabAlign)
			{
			case TabAlign.Left:
			case TabAlign.Right:
				// The step is clamped so the trailing edge stops at the panel's near edge. For
				// example, Bottom 310 against panel Top 300 with step 20 would reach 290, so it
				// moves 10.
				if (this.m_TabStrip.Bottom - step < this.m_ButtonPanel.Top)
				{
					step = this.m_TabStrip.Bottom - this.m_ButtonPanel.Top;
				}
				this.MoveTabStripUp(step);
				break;
			case TabAlign.Top:
			case TabAlign.Bottom:
				if (this.m_TabStrip.Right - step < this.m_ButtonPanel.Left)
				{
					step = this.m_TabStrip.Right - this.m_ButtonPanel.Left;
				}
				this.MoveTabStripLeft(step);
				break;
			}
			this.UpdateButtonStates();
		}
	}
}

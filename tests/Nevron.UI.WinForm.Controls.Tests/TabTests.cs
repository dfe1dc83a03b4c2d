/*
 * Exercises the tab control, its tab strip and the panel bar with xUnit facts. Each fact builds a
 * control, usually in a shown Form so that layout runs, then drives it through properties,
 * collections or Click and checks selection, visibility and bounds. Host and Strip each find the
 * single child of a given type, HostButton reads a non-public Button field of the strip host by
 * reflection, and Click raises a control's click handling without mouse input. Two panel bar facts
 * call non-public animation methods and pump messages with Application.DoEvents until the
 * animation finishes or five seconds pass.
 */
using System;
using System.Drawing;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Nevron.UI.WinForm.Controls;
using Xunit;

namespace Nevron.UI.WinForm.Controls.Tests
{
	/// <summary>
	/// Tests in the same xUnit collection run one after another, so their shown forms and message
	/// loops do not overlap.
	/// </summary>
	[Collection("UI")]
	public class TabTests
	{
		/// <summary>
		/// xUnit supplies the screen argument from its fixtures, and the constructor keeps nothing
		/// from it.
		/// </summary>
		public TabTests(EvaluationScreen screen)
		{
		}

		static NTabPage Page(string text)
		{
			NTabPage page = new NTabPage();
			page.Text = text;
			return page;
		}

		/// <summary>
		/// A shown tab control of the given width with pages named "Page 0", "Page 1", ...
		/// </summary>
		static NTabControl TabControl(Form form, int width, int pages)
		{
			NTabControl tabs = new NTabControl();
			tabs.Size = new Size(width, 200);
			form.Controls.Add(tabs);
			for (int i = 0; i < pages; i++)
				tabs.TabPages.Add(Page("Page " + i));
			// The pages are added before Show, so the first layout already sees all of them.
			form.Show();
			return tabs;
		}

		static Control Host(NTabControl tabs)
		{
			// Single throws if the tab control has no strip host or more than one.
			return tabs.Controls.OfType<NTabStripHost>().Single();
		}

		static NTabStrip Strip(NTabControl tabs)
		{
			return Host(tabs).Controls.OfType<NTabStrip>().Single();
		}

		/// <summary>
		/// Clicks one of the strip host's buttons: m_ScrollLeftButton, m_ScrollRightButton or m_CloseButton.
		/// </summary>
		static Button HostButton(NTabControl tabs, string field)
		{
			Control host = Host(tabs);
			// If the name matches no field, GetField returns null and GetValue throws. The cast
			// throws if the field does not hold a Button.
			return (Button)host.GetType().GetField(field, BindingFlags.NonPublic | BindingFlags.Instance).GetValue(host);
		}

		static void Click(Control control)
		{
			// Invoke dispatches virtually, so an OnClick override on the control's own type runs.
			typeof(Control).GetMethod("OnClick", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(control, new object[] { EventArgs.Empty });
		}

		/// <summary>
		/// The bar is not placed on a form. Its height of 200 feeds the band-height arithmetic
		/// below.
		/// </summary>
		static NPanelBar PanelBar(int bands)
		{
			NPanelBar bar = new NPanelBar();
			bar.Size = new Size(150, 200);
			for (int i = 0; i < bands; i++)
			{
				NBand band = new NBand();
				band.Caption = "Band " + i;
				bar.Bands.Add(band);
			}
			return bar;
		}

		[Fact]
		public void TabControlShowsTheSelectedPage()
		{
			using (Form form = new Form())
			{
				NTabControl tabs = TabControl(form, 300, 0);
				NTabPage first = Page("First"), second = Page("Second"), third = Page("Third");
				tabs.TabPages.Add(first);
				// Adding through Controls instead of TabPages still registers the page, as the
				// count of 3 below shows.
				tabs.Controls.Add(second);
				tabs.TabPages.Add(third);
				int changes = 0;
				// The handler is subscribed after the pages are added, so changes counts only the
				// two explicit selections.
				tabs.SelectedTabChanged += delegate { changes++; };

				Assert.Equal(3, tabs.TabPages.Count);
				Assert.Equal(0, tabs.SelectedIndex);
				tabs.SelectedIndex = 2;

				Assert.Same(third, tabs.SelectedTab);
				Assert.Equal(1, changes);
				Assert.True(third.Visible);
				Assert.False(first.Visible);
				Assert.False(second.Visible);

				// Selecting by page object sets SelectedIndex to that page's position, which is 1
				// here.
				tabs.SelectedTab = second;
				Assert.Equal(1, tabs.SelectedIndex);
				Assert.Equal(2, changes);
			}
		}

		[Fact]
		public void BottomAlignedTabsSitBelowThePages()
		{
			using (Form form = new Form())
			{
				NTabControl tabs = TabControl(form, 300, 2);
				Control host = Host(tabs);
				// With the default alignment the strip host sits at the top and the page lies
				// below it.
				Assert.Equal(0, host.Top);
				Assert.True(tabs.SelectedTab.Top >= host.Bottom);

				tabs.TabAlign = TabAlign.Bottom;

				// Bottom alignment moves the host to the control's bottom edge and lifts the page
				// to near the top.
				Assert.Equal(tabs.Height, host.Bottom);
				Assert.True(tabs.SelectedTab.Bottom <= host.Top);
				Assert.True(tabs.SelectedTab.Top < 10);
			}
		}

		[Fact]
		public void ScrollButtonsMoveTheTabsAndStopAtTheStart()
		{
			using (Form form = new Form())
			{
				// A width of 150 is too narrow for six tabs, so at offset 0 only the right arrow
				// is enabled.
				NTabControl tabs = TabControl(form, 150, 6);
				NTabStrip strip = Strip(tabs);
				Button left = HostButton(tabs, "m_ScrollLeftButton"), right = HostButton(tabs, "m_ScrollRightButton");
				Assert.False(left.Enabled);
				Assert.True(right.Enabled);

				Click(right);
				Click(right);
				// Two right clicks move the strip to -40. Any negative offset enables the left
				// arrow.
				Assert.Equal(-40, strip.Left);
				Assert.True(left.Enabled);

				// the step is cut short at the start
				strip.Left = -10;
				// From -10, a full left step would pass 0, so the offset is clamped to 0 and the
				// left arrow disables again.
				Click(left);
				Assert.Equal(0, strip.Left);
				Assert.False(left.Enabled);
			}
		}

		[Fact]
		public void SelectingAHiddenTabScrollsItIntoView()
		{
			using (Form form = new Form())
			{
				NTabControl tabs = TabControl(form, 150, 6);
				NTabStrip strip = Strip(tabs);
				Control buttons = HostButton(tabs, "m_ScrollLeftButton").Parent;

				tabs.SelectedIndex = 5;

				// Tab bounds are relative to the strip, so strip.Left is added. The last tab must
				// then lie between 0 and the arrow panel's left edge.
				Rectangle last = strip.Tabs[5].Bounds;
				Assert.True(strip.Left + last.Left >= 0);
				Assert.True(strip.Left + last.Right <= buttons.Left);
			}
		}

		[Fact]
		public void CloseButtonRemovesTheSelectedPage()
		{
			using (Form form = new Form())
			{
				NTabControl tabs = TabControl(form, 400, 3);
				tabs.HasClose = true;
				// The page is captured before closing to check that it also leaves Controls, not
				// only TabPages.
				NTabPage middle = tabs.TabPages[1];
				tabs.SelectedIndex = 1;

				Click(HostButton(tabs, "m_CloseButton"));

				Assert.Equal(2, tabs.TabPages.Count);
				Assert.False(tabs.Controls.Contains(middle));
				// After index 1 is removed, the page that followed it, Page 2, takes the
				// selection.
				Assert.Equal("Page 2", tabs.SelectedTab.Text);

				// closing the last tab selects the one before it
				Click(HostButton(tabs, "m_CloseButton"));
				// Page 2 is now last, at index 1, so closing it selects Page 0.
				Assert.Equal("Page 0", tabs.SelectedTab.Text);
			}
		}

		[Fact]
		public void ArrowsCanBeSwitchedOffAndOnAgain()
		{
			using (Form form = new Form())
			{
				NTabControl tabs = TabControl(form, 150, 6);
				Button right = HostButton(tabs, "m_ScrollRightButton");
				Control buttons = right.Parent;

				tabs.HasArrows = false;
				// Turning the arrows off detaches the button from its panel instead of only hiding
				// it.
				Assert.Null(right.Parent);

				tabs.HasArrows = true;
				Assert.Same(buttons, right.Parent);
				Assert.True(buttons.Visible);
				// With the arrows back on, the panel is two buttons wide plus 6. For example,
				// 20-pixel buttons give 46.
				Assert.Equal(right.Width * 2 + 6, buttons.Width);
			}
		}

		[Fact]
		public void OnlyTabPagesMayBeAdded()
		{
			NTabControl tabs = new NTabControl();

			// Controls.Add rejects a child that is not a page, and TabPages stays empty.
			Assert.Throws<ArgumentException>(() => tabs.Controls.Add(new Button()));
			Assert.Equal(0, tabs.TabPages.Count);
		}

		[Fact]
		public void PageTextChangesItsTab()
		{
			using (Form form = new Form())
			{
				NTabControl tabs = TabControl(form, 400, 2);
				NTabStrip strip = Strip(tabs);
				// This width is measured while the tab still shows the short text Page 0.
				int width = strip.Tabs[0].Bounds.Width;

				tabs.TabPages[0].Text = "A much longer title";

				Assert.Equal("A much longer title", strip.Tabs[0].Text);
				Assert.True(strip.Tabs[0].Bounds.Width > width);
				// The tabs sit one pixel apart, so the second tab shifts right as the first
				// widens.
				Assert.Equal(strip.Tabs[0].Bounds.Right + 1, strip.Tabs[1].Bounds.Left);
			}
		}

		[Fact]
		public void TabStripSelectsAmongItsTabs()
		{
			using (Form form = new Form())
			{
				NTabStrip strip = new NTabStrip();
				form.Controls.Add(strip);
				NTab first = new NTab(), second = new NTab();
				second.Text = "Second";
				// The separator takes index 1 and gets its own bounds in the row, so second sits
				// at index 2.
				strip.Tabs.AddRange(new NTab[] { first, new NTabSeparator(), second });
				form.Show();
				int changes = 0;
				strip.SelectedTabChanged += delegate { changes++; };

				// The first tab is selected by default once added, before the counter is
				// subscribed.
				Assert.Same(first, strip.SelectedTab);
				Assert.True(first.Selected);
				Assert.True(strip.Tabs[1].Bounds.Left > first.Bounds.Right);
				Assert.True(second.Bounds.Left > strip.Tabs[1].Bounds.Right);

				strip.SelectedIndex = 2;

				Assert.Same(second, strip.SelectedTab);
				Assert.False(first.Selected);
				Assert.Equal(1, changes);
			}
		}

		[Fact]
		public void ShrinkFitsTheTabsIntoTheStrip()
		{
			using (Form form = new Form())
			{
				NTabStrip strip = new NTabStrip();
				// With AutoSize off the strip keeps its 120 pixels instead of growing to fit its
				// tabs.
				strip.AutoSize = false;
				strip.Width = 120;
				form.Controls.Add(strip);
				for (int i = 0; i < 4; i++)
					strip.Tabs.Add(new NTab());
				form.Show();
				// This is the fourth tab's right edge at default widths, which the assertion
				// requires to overflow 120.
				int wide = strip.Tabs[3].Bounds.Right;

				strip.TabFitMode = TabFitMode.Shrink;

				Assert.True(wide > 120);
				Assert.True(strip.Tabs[3].Bounds.Right <= 120);
				// Shrink gives every tab the same width, checked on the first and last tabs.
				Assert.Equal(strip.Tabs[0].Bounds.Width, strip.Tabs[3].Bounds.Width);
			}
		}

		[Fact]
		public void PanelBarExpandsOneBandAtATime()
		{
			NPanelBar bar = PanelBar(3);
			NBand expanded = null;
			bar.BandExpanded += delegate(object sender, NBandEventArgs e) { expanded = e.Band; };

			// The first band starts expanded, and the bands stack with no gap.
			Assert.Equal(BandState.Expanded, bar.Bands[0].State);
			Assert.Equal(bar.Bands[0].Bottom, bar.Bands[1].Top);

			// Expanding band 2 collapses band 0 to its caption height and reports band 2 through
			// BandExpanded. With a height of 200, the expected height of band 2 is 200 - 66 + 22,
			// which is 156, less twice BorderWidth.
			bar.Bands[2].State = BandState.Expanded;

			Assert.Same(bar.Bands[2], expanded);
			Assert.Equal(BandState.Collapsed, bar.Bands[0].State);
			Assert.Equal(bar.Bands[0].CaptionHeight, bar.Bands[0].Height);
			Assert.Equal(bar.Bands[1].Bottom, bar.Bands[2].Top);
			// the expanded band takes what the captions leave
			Assert.Equal(bar.Height - 3 * 22 + 22 - 2 * bar.BorderWidth, bar.Bands[2].Height);
		}

		[Fact]
		public void AnimatedExpandOfTheBandAboveTheExpandedOneEnds()
		{
			NPanelBar bar = PanelBar(3);
			// The bands are taken from Controls: index 0 is the upper band and index 1 the lower
			// one, which is expanded first.
			NBand lower = (NBand)bar.Controls[1];
			NBand upper = (NBand)bar.Controls[0];
			lower.State = BandState.Expanded;

			MethodInfo animate = typeof(NBand).GetMethod("PerformExpandAnimation", BindingFlags.NonPublic | BindingFlags.Instance);
			// The animation runs on a worker thread. Because that thread is a background thread, a
			// hung animation cannot keep the test process alive.
			System.Threading.Thread thread = new System.Threading.Thread(delegate() { animate.Invoke(upper, null); });
			thread.IsBackground = true;
			thread.Start();

			// the bands' new bounds arrive through this thread's messages
			DateTime end = DateTime.Now.AddSeconds(5);
			// The loop stops when the worker finishes or after five seconds, and the next
			// assertion reports a hang.
			while (thread.IsAlive && DateTime.Now < end)
				Application.DoEvents();

			Assert.False(thread.IsAlive, "the animation never ends");
			Assert.Equal(BandState.Expanded, upper.State);
			Assert.Equal(BandState.Collapsed, lower.State);
		}

		[Fact]
		public void BandExpandingCanBeCancelled()
		{
			NPanelBar bar = PanelBar(3);
			// The handler cancels the expansion only for band 1.
			bar.BandExpanding += delegate(object sender, NBandCancelEventArgs e) { e.Cancel = e.Band == bar.Bands[1]; };

			bar.Bands[1].State = BandState.Expanded;
			Assert.Equal(BandState.Collapsed, bar.Bands[1].State);
			// The cancelled expansion leaves band 0 expanded.
			Assert.Same(bar.Bands[0], bar.GetExpandedBand());

			bar.Bands[2].State = BandState.Expanded;
			Assert.Same(bar.Bands[2], bar.GetExpandedBand());
		}

		[Fact]
		public void CollapsingABandExpandsTheNextOrForTheLastThePrevious()
		{
			NPanelBar bar = PanelBar(3);
			bar.Bands[2].State = BandState.Expanded;
			// Collapsing the last band expands the previous one, band 1.
			bar.Bands[2].State = BandState.Collapsed;
			Assert.Same(bar.Bands[1], bar.GetExpandedBand());

			// Collapsing band 1, which is not last, expands the next one, band 2.
			bar.Bands[1].State = BandState.Collapsed;
			Assert.Same(bar.Bands[2], bar.GetExpandedBand());

			// With two bands, collapsing the first expands the second.
			bar = PanelBar(2);
			bar.Bands[0].State = BandState.Collapsed;
			Assert.Same(bar.Bands[1], bar.GetExpandedBand());
		}

		[Fact]
		public void AnimatedExpandRunsOnTheBarsThreadAndEnds()
		{
			using (Form form = new Form())
			{
				NPanelBar bar = PanelBar(3);
				form.Controls.Add(bar);
				form.Show();
				NBand clicked = bar.Bands[2];
				int uiThread = System.Threading.Thread.CurrentThread.ManagedThreadId;
				bool offThread = false;
				// offThread becomes true if any size change of the band runs off the test thread.
				// The |= keeps it true once set.
				clicked.SizeChanged += delegate { offThread |= System.Threading.Thread.CurrentThread.ManagedThreadId != uiThread; };

				// AnimateExpand is called on the test thread. The loop then pumps messages until
				// the band is Expanded or five seconds pass.
				typeof(NBand).GetMethod("AnimateExpand", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(clicked, null);
				DateTime end = DateTime.Now.AddSeconds(5);
				while (clicked.State != BandState.Expanded && DateTime.Now < end)
					Application.DoEvents();

				Assert.Equal(BandState.Expanded, clicked.State);
				Assert.False(offThread);
				Assert.Equal(BandState.Collapsed, bar.Bands[0].State);
				Assert.Equal(bar.Bands[1].Bottom, clicked.Top);
			}
		}

		[Fact]
		public void RemovingTheExpandedBandExpandsTheFirst()
		{
			NPanelBar bar = PanelBar(3);
			bar.Bands[1].State = BandState.Expanded;

			// After the expanded band 1 is removed, band 0 becomes the expanded band and the
			// remaining band stacks directly under it.
			bar.Bands.Remove(bar.Bands[1]);

			Assert.Equal(2, bar.Controls.Count);
			Assert.Equal(BandState.Expanded, bar.Bands[0].State);
			Assert.Equal(bar.Bands[0].Bottom, bar.Bands[1].Top);
		}
	}
}

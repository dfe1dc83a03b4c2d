/*
 * Tests context menu windows: item layout and painting, clicks through submenus, a color menu,
 * keys and outside clicks through the message filter, scrolling of a tall menu, and submenus
 * opened by resting on an item. Show runs the menu's own loop and returns only when that loop
 * ends. For that reason each test hands its checks to ShowAndRun, which runs them from 50 ms timer
 * ticks inside the loop and then exits it. Mouse input is simulated by invoking Control's
 * protected mouse handlers by reflection, at points taken from each command's visual bounds.
 * Checks that depend on the loop having ended, such as click results, disposal and visibility,
 * follow the ShowAndRun call.
 */
using System;
using System.Drawing;
using System.Reflection;
using System.Windows.Forms;
using Nevron.UI.WinForm.Controls;
using Xunit;

namespace Nevron.UI.WinForm.Controls.Tests
{
	[Collection("UI")]
	public class MenuTests
	{
		public MenuTests(EvaluationScreen screen)
		{
		}

		/// <summary>
		/// A context menu that gives the test its menu window.
		/// </summary>
		class TestContextMenu : NContextMenu
		{
			/// <summary>
			/// Exposes the protected m_Menu field, the window that shows the menu's commands.
			/// </summary>
			public CommandMenu Window
			{
				get { return m_Menu; }
			}
		}

		static NCommand Command(string text)
		{
			NCommand command = new NCommand();
			command.Properties.Text = text;
			return command;
		}

		static void Mouse(Control c, string method, Point pt)
		{
			// Picks the protected overload taking MouseEventArgs; the event is a left button with
			// one click and no wheel delta.
			MethodInfo m = typeof(Control).GetMethod(method, BindingFlags.Instance | BindingFlags.NonPublic, null, new Type[] { typeof(MouseEventArgs) }, null);
			m.Invoke(c, new object[] { new MouseEventArgs(MouseButtons.Left, 1, pt.X, pt.Y, 0) });
		}

		static Point Center(NCommand command)
		{
			Rectangle r = command.VisualState.Bounds;
			// Uses integer halves: bounds at (0, 20) sized 120×22 give the point (60, 31).
			return new Point(r.X + r.Width / 2, r.Y + r.Height / 2);
		}

		static void ShowAndRun(TestContextMenu menu, Point pt, params Action[] steps)
		{
			ShowAndRun(menu.Window, pt, steps);
		}

		/// <summary>
		/// Shows the menu at the point and runs one step on each timer tick of its loop; Show returns when the loop
		/// ends, at the latest after the last step. An exception of a step is thrown again after the loop.
		/// </summary>
		static void ShowAndRun(NNestedContextMenu menu, Point pt, params Action[] steps)
		{
			// An exception thrown in a tick would surface inside the menu loop, so it is kept here
			// and rethrown as an inner exception once Show has returned.
			Exception error = null;
			int step = 0;
			using (Timer timer = new Timer())
			{
				timer.Interval = 50;
				timer.Tick += delegate
				{
					try
					{
						// The index advances before the step runs, so a throwing step still
						// counts.
						steps[step++]();
					}
					catch (Exception e)
					{
						error = e;
					}
					// The timer stops at the first failure or after the last step, and ExitLoop
					// makes Show return.
					if (error != null || step == steps.Length)
					{
						timer.Stop();
						menu.ExitLoop();
					}
				};
				timer.Start();
				// Blocks in the menu loop until ExitLoop or a click ends it.
				menu.Show(pt);
			}
			if (error != null)
				throw new Exception("in the menu loop", error);
		}

		[Fact]
		public void ContextMenuShowsItsItemsAndAClickRaisesCommandClick()
		{
			TestContextMenu menu = new TestContextMenu();
			NCommand open = Command("&Open");
			open.Properties.Shortcut = new NShortcut(Keys.O, Keys.Control);
			NCommand wrap = Command("Word wrap");
			wrap.Checked = true;
			NCommand more = Command("More");
			more.Properties.BeginGroup = true;
			more.Commands.Add(Command("First"));
			menu.Commands.Add(open);
			menu.Commands.Add(wrap);
			menu.Commands.Add(more);

			NCommand clicked = null;
			menu.CommandClick += delegate(object sender, CommandEventArgs e) { clicked = e.Command; };
			CommandMenu window = menu.Window;
			Color hover = Color.Empty, check = Color.Empty;
			// The colors and pixels are captured now and compared after the loop, so a failed
			// comparison is not raised inside it.
			NColorTable colors = menu.Palette.ColorTable;
			// a parentless control starts flagged visible, so only a change of Visible maps its window
			bool shown = false;
			// The flag stays true once the window has been visible, even after the click hides it
			// again.
			window.VisibleChanged += delegate { shown |= window.Visible; };

			ShowAndRun(menu, new Point(100, 80), delegate
			{
				Assert.True(shown);
				Assert.Equal(new Point(100, 80), window.Location);

				// one item under the other, the group start after a gap, all as wide as the widest
				Rectangle a = open.VisualState.Bounds, b = wrap.VisualState.Bounds, c = more.VisualState.Bounds;
				// Adjacent items touch, while BeginGroup on More leaves a gap above it.
				Assert.Equal(b.Top, a.Bottom);
				Assert.True(c.Top > b.Bottom);
				Assert.Equal(a.Width, c.Width);
				Assert.True(a.Right <= window.Width && c.Bottom <= window.Height);
				// the shortcut text widens the items
				Assert.True(a.Width > TextRenderer.MeasureText("Ctrl+O", window.Font).Width + TextRenderer.MeasureText("Open", window.Font).Width);

				// A move over Open's center makes it the hovered item.
				Mouse(window, "OnMouseMove", Center(open));
				Assert.Equal(CommandState.Hovered, open.VisualState.State);
				using (Bitmap bmp = new Bitmap(window.Width, window.Height))
				{
					window.DrawToBitmap(bmp, new Rectangle(Point.Empty, bmp.Size));
					// A pixel just inside the hovered item's top-right corner should be drawn in
					// the highlight color.
					hover = bmp.GetPixel(a.Right - 3, a.Top + 2);
					// the frame of the check box in the image column
					check = bmp.GetPixel(b.Left + 1, b.Top + 1);
				}

				// The release completes the click, which ends the loop while this step is still
				// running.
				Mouse(window, "OnMouseDown", Center(open));
				Mouse(window, "OnMouseUp", Center(open));
				Assert.False(window.LoopEntered);
			});

			// Colors are compared as ARGB values, because Color equality also compares how a color
			// was named.
			Assert.Equal(colors.Highlight.ToArgb(), hover.ToArgb());
			Assert.Equal(colors.ControlBorder.ToArgb(), check.ToArgb());
			Assert.Same(open, clicked);
			// The click also hides the menu window.
			Assert.False(window.Visible);
		}

		[Fact]
		public void ClickOnASubmenuItemReachesTheContextMenuAndClosesTheChain()
		{
			TestContextMenu menu = new TestContextMenu();
			NCommand more = Command("More");
			NCommand first = Command("First");
			more.Commands.Add(first);
			more.Commands.Add(Command("Second"));
			menu.Commands.Add(Command("Open"));
			menu.Commands.Add(more);
			NCommand clicked = null;
			menu.CommandClick += delegate(object sender, CommandEventArgs e) { clicked = e.Command; };
			CommandMenu window = menu.Window;
			NCommandParent submenu = null;

			ShowAndRun(menu, new Point(100, 80), delegate
			{
				// a press on a command with children opens its menu beside the item
				Mouse(window, "OnMouseDown", Center(more));
				Assert.Equal(CommandState.DroppedDown, more.VisualState.State);
				// First's parent is the submenu window that was created when More dropped down.
				submenu = first.Parent;
				Assert.True(submenu is NMenuWindow && submenu.Visible);
				Rectangle item = window.RectangleToScreen(more.VisualState.Bounds);
				// In screen coordinates, the submenu sits one pixel to the right of the item and
				// level with its top.
				Assert.Equal(new Point(item.Right + 1, item.Top), submenu.Location);

				Mouse(submenu, "OnMouseMove", Center(first));
				Mouse(submenu, "OnMouseDown", Center(first));
				Mouse(submenu, "OnMouseUp", Center(first));
				// Clicking in the submenu ends the root menu's loop.
				Assert.False(window.LoopEntered);
			});

			// The submenu's click is reported through the root menu's CommandClick, the submenu
			// window is disposed, and More returns to its default state.
			Assert.Same(first, clicked);
			Assert.True(submenu.IsDisposed);
			Assert.Equal(CommandState.Default, more.VisualState.State);
		}

		[Fact]
		public void ColorMenuShowsAColorPaneAndClosesWithItsColor()
		{
			// The color menu type is not public, so it is fetched by name and built with its
			// non-public constructor.
			Type type = typeof(NContextMenu).Assembly.GetType("Nevron.UI.WinForm.Controls.NColorMenu");
			NNestedContextMenu menu = (NNestedContextMenu)Activator.CreateInstance(type, true);
			PropertyInfo color = type.GetProperty("Color");
			color.SetValue(menu, Color.Red);
			int changes = 0;
			// The handler is attached after Red is set, so only later changes are counted.
			type.GetEvent("ColorChanged").AddEventHandler(menu, new EventHandler(delegate { changes++; }));

			ShowAndRun(menu, new Point(50, 50), delegate
			{
				// The color pane is the menu's first child control.
				NColorPane pane = (NColorPane)menu.Controls[0];
				Assert.True(pane.Visible);
				Assert.Equal(Color.Red.ToArgb(), pane.Color.ToArgb());
				// The menu is larger than the pane's far edges on both axes.
				Assert.True(menu.Height > pane.Bottom && menu.Width > pane.Right);

				// Choosing a color in the pane ends the loop and closes the menu.
				pane.Color = Color.Blue;
				Assert.False(menu.LoopEntered);
			});

			Assert.Equal(1, changes);
			Assert.Equal(Color.Blue.ToArgb(), ((Color)color.GetValue(menu)).ToArgb());
			Assert.False(menu.Visible);
		}

		static bool Filter(NNestedContextMenu menu, Control target, int msg, Keys key)
		{
			// The message targets the text box's handle and carries the key code in wParam. It
			// goes through the menu's hook as if the application's message filter passed it; a
			// true result means the message is swallowed.
			Message m = Message.Create(target.Handle, msg, (IntPtr)(int)key, IntPtr.Zero);
			return menu.Hook.PreFilterMessage(ref m);
		}

		[Fact]
		public void KeysAndOutsideClicksReachTheOpenMenuThroughItsFilter()
		{
			// These are the Win32 key-down and left-button-down message ids.
			const int WM_KEYDOWN = 0x100, WM_LBUTTONDOWN = 0x201;
			using (Form form = new Form())
			{
				TextBox box = new TextBox();
				form.Controls.Add(box);
				form.Show();
				box.Focus();

				TestContextMenu menu = new TestContextMenu();
				NCommand open = Command("Open");
				NCommand save = Command("Save");
				menu.Commands.Add(open);
				menu.Commands.Add(save);
				NCommand clicked = null;
				menu.CommandClick += delegate(object sender, CommandEventArgs e) { clicked = e.Command; };
				CommandMenu window = menu.Window;

				// keys typed into the form move through the menu and are kept from the text box
				ShowAndRun(menu, form.PointToScreen(new Point(10, 10)), delegate
				{
					// The first Down hovers the first item, and the filter swallows the key so it
					// never reaches the text box.
					Assert.True(Filter(window, box, WM_KEYDOWN, Keys.Down));
					Assert.Equal(CommandState.Hovered, open.VisualState.State);
					// A second Down moves to Save, and Enter clicks it.
					Filter(window, box, WM_KEYDOWN, Keys.Down);
					Filter(window, box, WM_KEYDOWN, Keys.Enter);
					Assert.False(window.LoopEntered);
				});
				Assert.Same(save, clicked);

				// a press outside the menu closes it without a click
				clicked = null;
				ShowAndRun(menu, form.PointToScreen(new Point(10, 10)), delegate
				{
					// The press is aimed at the text box, outside the menu, so the menu closes
					// without raising CommandClick.
					Filter(window, box, WM_LBUTTONDOWN, Keys.None);
					Assert.False(window.LoopEntered);
					Assert.False(window.Visible);
				});
				Assert.Null(clicked);
			}
		}

		[Fact]
		public void AMenuTallerThanTheScreenScrollsItsItemsWithTheArrows()
		{
			TestContextMenu menu = new TestContextMenu();
			// The items are enough that the window is capped at the working area's height, as
			// asserted below.
			for (int i = 0; i < 60; i++)
				menu.Commands.Add(Command("Item " + i));
			NCommand first = menu.Commands[0], last = menu.Commands[59];
			CommandMenu window = menu.Window;

			ShowAndRun(menu, new Point(10, 10), delegate
			{
				Assert.Equal(Screen.PrimaryScreen.WorkingArea.Height, window.Height);
				// The first two child controls are the up and down scroll buttons.
				Control up = window.Controls[0], down = window.Controls[1];
				Assert.True(first.VisualState.Visible);
				Assert.False(last.VisualState.Visible);
				Assert.False(up.Enabled);
				Assert.True(down.Enabled);

				// the down arrow moves the items up, hiding the first and enabling the up arrow
				int top = first.VisualState.Bounds.Top;
				// Scroll is a private method of the down button; four calls move the items far
				// enough that the first one is hidden.
				MethodInfo scroll = down.GetType().GetMethod("Scroll", BindingFlags.Instance | BindingFlags.NonPublic);
				for (int i = 0; i < 4; i++)
					scroll.Invoke(down, null);
				Assert.True(first.VisualState.Bounds.Top < top);
				Assert.False(first.VisualState.Visible);
				Assert.True(up.Enabled);
			});
		}

		[Fact]
		public void RestingOnAnItemOpensItsSubmenuAndRestingOnALeafClosesIt()
		{
			TestContextMenu menu = new TestContextMenu();
			NCommand more = Command("More");
			more.Commands.Add(Command("First"));
			NCommand open = Command("Open");
			menu.Commands.Add(more);
			menu.Commands.Add(open);
			CommandMenu window = menu.Window;
			// The hover-delay handler is called directly instead of waiting for its timer.
			MethodInfo delayElapsed = typeof(NMenuWindow).GetMethod("OnTimer", BindingFlags.Instance | BindingFlags.NonPublic);
			NCommandParent submenu = null;

			ShowAndRun(menu, new Point(100, 80), delegate
			{
				// The real cursor and the simulated move both point at More before the delay is
				// made to elapse.
				Cursor.Position = window.PointToScreen(Center(more));
				Mouse(window, "OnMouseMove", Center(more));
				delayElapsed.Invoke(window, new object[] { null, EventArgs.Empty });
				Assert.Equal(CommandState.DroppedDown, more.VisualState.State);
				submenu = more.Commands[0].Parent;

				// Resting on Open, which has no children, closes More's submenu and hovers Open.
				Cursor.Position = window.PointToScreen(Center(open));
				Mouse(window, "OnMouseMove", Center(open));
				delayElapsed.Invoke(window, new object[] { null, EventArgs.Empty });
				Assert.Equal(CommandState.Default, more.VisualState.State);
				Assert.Equal(CommandState.Hovered, open.VisualState.State);
			});

			// The closed submenu window is disposed.
			Assert.True(submenu.IsDisposed);
		}
	}
}

/*
 * Tests cover single controls: progress and waiting bars, the colour pool and colour bar, border
 * widths, status bar layout and repaint, text drawn by disabled controls, drop-down closing, the
 * modal colour dialog, scroll bars, palettes applied through a form and a group box, the combo
 * box, the numeric text box and the modal filter. Small subclasses at the end expose protected
 * mouse, key and paint handlers. Tests that need handles, timers or painting show a form and pump
 * messages with Application.DoEvents.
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
	public class ControlTests
	{
		/// <summary>
		/// Takes the "UI" collection fixture from xUnit and keeps no state of its own.
		/// </summary>
		public ControlTests(EvaluationScreen screen)
		{
		}

		[Fact]
		public void ProgressStepsAndStaysInRange()
		{
			NProgressBar bar = new NProgressBar();
			bar.Properties.Step = 30;

			// Two steps of 30 from 0 give 60. A third step gives 90 and a fourth stops at 100, and
			// Increment(-500) stops at 0.
			bar.PerformStep();
			bar.PerformStep();
			Assert.Equal(60, bar.Properties.Value);

			bar.PerformStep();
			bar.PerformStep();
			Assert.Equal(100, bar.Properties.Value);

			bar.Increment(-500);
			Assert.Equal(0, bar.Properties.Value);
		}

		[Fact]
		public void PoolPicksTheHueUnderTheMouse()
		{
			Pool pool = new Pool();
			pool.Size = new Size(150, 100);
			pool.Color = Color.Red;
			int changes = 0;
			pool.ColorChanged += delegate { changes++; };

			// a third of the way across the top row: hue 1/3 at full saturation, the luminance of red
			pool.Press(50, 0);

			Assert.Equal(1, changes);
			Assert.Equal(Color.FromArgb(0, 255, 0).ToArgb(), pool.Color.ToArgb());
		}

		[Fact]
		public void ColorBarValueFollowsAClickOnTheBar()
		{
			Bar bar = new Bar();
			bar.Size = new Size(265, 30);
			int changes = 0;
			bar.ValueChanged += delegate { changes++; };

			// the bar maps 0..255 onto 5..260, one pixel a step at this width
			bar.Press(105, 10);

			// x = 105 is 100 pixels past the 5-pixel start, so the value is 100 and one
			// ValueChanged fires.
			Assert.Equal(100, bar.Value);
			Assert.Equal(1, changes);

			bar.Press(300, 10);
			// A press past the right end of the bar leaves the value at 100.
			Assert.Equal(100, bar.Value);
		}

		[Fact]
		public void BorderWidthFollowsTheBorderStyle()
		{
			NButton button = new NButton();

			button.Border.Style = BorderStyle3D.Flat;
			// Width per style: Flat 2, Sunken 3, RaisedFrame 5 and None 0.
			Assert.Equal(2, button.BorderWidth);
			button.Border.Style = BorderStyle3D.Sunken;
			Assert.Equal(3, button.BorderWidth);
			button.Border.Style = BorderStyle3D.RaisedFrame;
			Assert.Equal(5, button.BorderWidth);
			button.Border.Style = BorderStyle3D.None;
			Assert.Equal(0, button.BorderWidth);
		}

		[Fact]
		public void StatusBarLaysPanelsOutLeavingRoomForTheGripper()
		{
			NStatusBar bar = new NStatusBar();
			bar.Size = new Size(200, 22);
			NStatusBarPanel first = new NStatusBarPanel("first");
			first.Width = 80;
			NStatusBarPanel second = new NStatusBarPanel("second");
			second.Width = 150;

			bar.Panels.Add(first);
			bar.Panels.Add(second);

			Assert.Equal(new Rectangle(0, 0, 80, 22), first.Bounds);
			// The second panel starts one pixel after the first and is cut from 150 to 103, ending
			// at 184. That leaves 16 of the 200 pixels on the right for the gripper.
			Assert.Equal(new Rectangle(81, 0, 103, 22), second.Bounds);
		}

		[Fact]
		public void StatusPanelRepaintsAsItsTextChanges()
		{
			using (Form form = new Form())
			{
				PaintedStatusBar bar = new PaintedStatusBar();
				NStatusBarPanel first = new NStatusBarPanel("Ready");
				first.Width = 150;
				NStatusBarPanel second = new NStatusBarPanel("Colours");
				second.Width = 100;
				bar.Panels.Add(first);
				bar.Panels.Add(second);
				form.Controls.Add(bar);
				form.Show();
				// Ten short sleeps with message pumping let the form show and finish its first
				// paints.
				for (int i = 0; i < 10; i++)
				{
					System.Threading.Thread.Sleep(20);
					Application.DoEvents();
				}
				// The rectangle is set only after the first paints, so only a repaint caused by
				// the text change can set Painted. Update then processes that pending paint at
				// once.
				bar.Watched = second.Bounds;

				second.Text = "About";
				bar.Update();

				Assert.True(bar.Painted);
			}
		}

		[Fact]
		public void DisabledCheckBoxAndComboBoxStillShowTheirText()
		{
			NCheckBox check = new NCheckBox();
			check.Text = "Word wrap";
			check.Size = new Size(120, 20);
			check.Enabled = false;
			NComboBox combo = new NComboBox();
			combo.Items.Add(new NListBoxItem("Metric"));
			combo.SelectedIndex = 0;
			combo.Enabled = false;

			// the text stands beside the check glyph and left of the combo's button
			Assert.True(Inked(check, Rectangle.FromLTRB(17, 0, check.Width, check.Height)));
			// The area leaves out 20 pixels on the right, where the drop-down button is drawn, so
			// only text can ink it.
			Assert.True(Inked(combo, Rectangle.FromLTRB(3, 2, combo.Width - 20, combo.Height - 2)));
		}

		// whether any pixel of the area differs from its top left one, the background
		static bool Inked(Control c, Rectangle area)
		{
			using (Bitmap b = new Bitmap(c.Width, c.Height))
			{
				c.DrawToBitmap(b, new Rectangle(Point.Empty, c.Size));
				Color back = b.GetPixel(area.Left, area.Top);
				for (int x = area.Left; x < area.Right; x++)
					for (int y = area.Top; y < area.Bottom; y++)
						if (b.GetPixel(x, y) != back)
							return true;
				return false;
			}
		}

		[Fact]
		public void DropDownClosesOnEscapeAnOutsideClickAndItsOwnerHiding()
		{
			using (Form form = new Form())
			{
				NControlDropDownButton button = new NControlDropDownButton();
				button.ArrowClickOptions = false;
				button.DropDownControl = new ListBox();
				int closed = 0;
				button.CloseDropDown += delegate { closed++; };
				form.Controls.Add(button);
				form.Show();

				button.PerformClick();
				// The drop-down opens as the first form owned by the host form.
				Form popup = form.OwnedForms[0];
				Assert.True(popup.Visible);
				// ProcessDialogKey is protected, so Escape is sent to the popup through
				// reflection.
				typeof(Form).GetMethod("ProcessDialogKey", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance)
					.Invoke(popup, new object[] { Keys.Escape });
				Assert.False(popup.Visible);

				// a press outside is let through, but on the button, which would open it again
				button.PerformClick();
				// 0x0201 is the Windows left-button-down message. Sent to the form, the filter
				// returns false and lets it through, but still closes the popup. Sent to the
				// button, it returns true and swallows it.
				Message press = Message.Create(form.Handle, 0x0201, IntPtr.Zero, IntPtr.Zero);
				Assert.False(((IMessageFilter)popup).PreFilterMessage(ref press));
				Assert.False(popup.Visible);
				button.PerformClick();
				press = Message.Create(button.Handle, 0x0201, IntPtr.Zero, IntPtr.Zero);
				Assert.True(((IMessageFilter)popup).PreFilterMessage(ref press));
				Assert.False(popup.Visible);

				button.PerformClick();
				form.Hide();
				Assert.False(popup.Visible);
				// Four closes: Escape, the press on the form, the press on the button, and the
				// owner hiding.
				Assert.Equal(4, closed);
			}
		}

		[Fact]
		public void ModalColorButtonTakesTheColorOfThePartsColorDialog()
		{
			using (Form form = new Form())
			using (Timer answer = new Timer())
			{
				NColorButton button = new NColorButton();
				button.Mode = OptionButtonMode.Modal;
				button.ArrowClickOptions = false;
				form.Controls.Add(button);
				form.Show();
				answer.Interval = 100;
				// The timer keeps ticking inside the dialog's modal loop, so it can answer while
				// PerformClick has not yet returned. It stops at the first modal form it finds.
				answer.Tick += delegate
				{
					// the dialog that opened takes a colour and OK; any other is closed
					foreach (Form f in Application.OpenForms)
					{
						if (f == form || !f.Modal)
							continue;
						answer.Stop();
						if (f is NColorDialog)
							((NColorDialog)f).Color = Color.SeaGreen;
						f.DialogResult = DialogResult.OK;
						return;
					}
				};
				answer.Start();

				button.PerformClick();

				Assert.Equal(Color.SeaGreen.ToArgb(), button.Color.ToArgb());
			}
		}

		[Fact]
		public void ScrollBarArrowsAndTrackChangeTheValue()
		{
			HBar bar = new HBar();
			bar.Bounds = new Rectangle(0, 0, 200, 17);
			int oldValue = -1;
			bar.ValueChanged += delegate(object sender, ScrollBarEventArgs e) { oldValue = e.OldValue; };

			bar.Click(195, 8);
			// x = 195 is on the right arrow of the 200-pixel bar. The value steps from 0 to 1, and
			// the event reports 0 as the old value.
			Assert.Equal(1, bar.Value);
			Assert.Equal(0, oldValue);

			// the track after the thumb pages by LargeChange
			bar.Click(150, 8);
			// With a LargeChange of 10, a press on the track after the thumb pages from 1 to 11.
			Assert.Equal(11, bar.Value);

			// the value stops at Maximum - LargeChange
			bar.Value = 1000;
			// The setter clamps 1000 to 90, which is the Maximum of 100 less the LargeChange of
			// 10.
			Assert.Equal(90, bar.Value);

			bar.Click(5, 8);
			// x = 5 is on the left arrow, which steps back one, from 90 to 89.
			Assert.Equal(89, bar.Value);

			// a lower Maximum clamps the value to the new Maximum - LargeChange
			bar.Maximum = 50;
			Assert.Equal(40, bar.Value);
		}

		[Fact]
		public void VerticalScrollBarLaysItsPartsOutTopToBottom()
		{
			VBar bar = new VBar();
			bar.Bounds = new Rectangle(0, 0, 17, 200);
			bar.Value = 50;

			// above the thumb, which sits half way down the track
			bar.Click(8, 30);
			// A page up from 50 by the LargeChange of 10 gives 40. The press at y = 195 on the
			// lower arrow then steps to 41.
			Assert.Equal(40, bar.Value);

			bar.Click(8, 195);
			Assert.Equal(41, bar.Value);
		}

		[Fact]
		public void SchemeSwitchRecoloursTheForm()
		{
			using (Form form = new Form())
			{
				NButton button = new NButton();
				NTextBox box = new NTextBox();
				NComboBox combo = new NComboBox();
				form.Controls.AddRange(new Control[] { button, box, combo });
				NUIPalette palette = new NUIPalette();
				palette.Scheme = ColorScheme.LunaOlive;

				// Applying the palette to the form reaches its child controls, and the form's own
				// BackColor takes a colour from the scheme.
				NUIManager.ApplyPalette(form, palette);

				Assert.Equal(Color.FromArgb(226, 231, 191), form.BackColor);
				Assert.Equal(ColorScheme.LunaOlive, button.Palette.Scheme);
				Assert.Equal(palette.ColorTable.Window, box.BackColor);
				Assert.Equal(ColorScheme.LunaOlive, combo.Palette.Scheme);
			}
		}

		[Fact]
		public void GroupBoxAppliesAnAssignedPaletteAndFollowsItsEdits()
		{
			using (NGroupBox group = new NGroupBox())
			{
				NButton button = new NButton();
				group.Controls.Add(button);
				NUIPalette palette = new NUIPalette();
				palette.Scheme = ColorScheme.LunaOlive;

				group.Palette = palette;
				Assert.Equal(ColorScheme.LunaOlive, button.Palette.Scheme);

				palette.Scheme = ColorScheme.LunaSilver;
				// No second assignment is made: the group box passes later edits of the palette
				// object on to its children.
				Assert.Equal(ColorScheme.LunaSilver, button.Palette.Scheme);
			}
		}

		[Fact]
		public void GroupBoxShowsAnImageOnlyForASetIndex()
		{
			using (NGroupBox group = new NGroupBox())
			using (ImageList images = new ImageList())
			{
				images.Images.Add(new Bitmap(16, 16));
				group.ImageList = images;
				// GetImageRect is private and is reached through reflection. With an image list
				// set, it still returns Empty until an ImageIndex is chosen.
				MethodInfo imageRect = typeof(NGroupBox).GetMethod("GetImageRect", BindingFlags.NonPublic | BindingFlags.Instance);
				Assert.Equal(Rectangle.Empty, imageRect.Invoke(group, null));

				group.ImageIndex = 0;
				Assert.NotEqual(Rectangle.Empty, imageRect.Invoke(group, null));
			}
		}

		[Fact]
		public void WaitingBarMovesItsBlockWhileWaiting()
		{
			using (Form form = new Form())
			{
				NWaitingBar bar = new NWaitingBar();
				bar.Size = new Size(100, 20);
				form.Controls.Add(bar);
				form.Show();

				bar.BeginWait();
				// Pumps messages for at most ten seconds, until the bar's timer has moved the
				// block off position 0.
				DateTime end = DateTime.Now.AddSeconds(10);
				while (bar.Properties.Position == 0 && DateTime.Now < end)
					Application.DoEvents();
				bar.EndWait();

				Assert.True(bar.Properties.Position > 0);
			}
		}

		[Fact]
		public void ComboBoxSelectsByValueAndForgetsClearedItems()
		{
			NComboBox combo = new NComboBox();
			combo.FillFromEnum(typeof(Style3D), true);
			int changes = 0;
			combo.SelectedIndexChanged += delegate { changes++; };

			combo.SelectedItem = Style3D.Light3D;

			// Assigning an enum value selects its item, here index 1, and raises
			// SelectedIndexChanged once.
			Assert.Equal(1, combo.SelectedIndex);
			Assert.Equal(Style3D.Light3D, combo.SelectedListBoxItem.ItemData);
			Assert.Equal("Light3D", combo.Text);
			Assert.Equal(1, changes);

			// an item's Tag is the caller's: its text and value stay
			combo.SelectedListBoxItem.Tag = typeof(Style3D);
			Assert.Equal("Light3D", combo.SelectedListBoxItem.Text);
			Assert.Equal(Style3D.Light3D, combo.SelectedItem);

			combo.Items.Clear();
			// Clearing the items also drops the selection, leaving null and an index of -1.
			Assert.Null(combo.SelectedItem);
			Assert.Equal(-1, combo.SelectedIndex);
		}

		[Fact]
		public void NumericTextBoxRefusesOtherCharacters()
		{
			Box box = new Box();
			box.InputMode = TextBoxInputMode.NumericInteger;

			// In NumericInteger mode, digits and '-' pass and letters are refused. The default
			// mode accepts 'x'.
			Assert.False(box.Refuses('7'));
			Assert.True(box.Refuses('x'));
			Assert.False(box.Refuses('-'));
			Assert.False(new Box().Refuses('x'));
		}

		[Fact]
		public void ModalFilterLetsPaintThroughAndHoldsInput()
		{
			NModalFilter filter = new NModalFilter();
			// 0x000F is the Windows paint message and 0x0201 the left-button-down message. The
			// filter passes the paint through and holds the click.
			Message paint = Message.Create(IntPtr.Zero, 0x000F, IntPtr.Zero, IntPtr.Zero);
			Message click = Message.Create(IntPtr.Zero, 0x0201, IntPtr.Zero, IntPtr.Zero);

			Assert.False(filter.PreFilterMessage(ref paint));
			Assert.True(filter.PreFilterMessage(ref click));
		}

		/// <summary>
		/// Calls the pool's protected OnMouseDown with a single left click at the given point.
		/// </summary>
		class Pool : NColorPool
		{
			public void Press(int x, int y)
			{
				OnMouseDown(new MouseEventArgs(MouseButtons.Left, 1, x, y, 0));
			}
		}

		class Bar : NColorBar
		{
			public void Press(int x, int y)
			{
				OnMouseDown(new MouseEventArgs(MouseButtons.Left, 1, x, y, 0));
			}
		}

		/// <summary>
		/// Sends a down and then an up with the same arguments, so a press on an arrow or the track
		/// completes as one click.
		/// </summary>
		class HBar : NHScrollBar
		{
			public void Click(int x, int y)
			{
				MouseEventArgs e = new MouseEventArgs(MouseButtons.Left, 1, x, y, 0);
				OnMouseDown(e);
				OnMouseUp(e);
			}
		}

		class VBar : NVScrollBar
		{
			public void Click(int x, int y)
			{
				MouseEventArgs e = new MouseEventArgs(MouseButtons.Left, 1, x, y, 0);
				OnMouseDown(e);
				OnMouseUp(e);
			}
		}

		/// <summary>
		/// Records whether any paint's clip rectangle touched Watched. The |= keeps Painted true
		/// once it has been set.
		/// </summary>
		class PaintedStatusBar : NStatusBar
		{
			public Rectangle Watched;
			public bool Painted;

			protected override void OnPaint(PaintEventArgs e)
			{
				Painted |= e.ClipRectangle.IntersectsWith(Watched);
				base.OnPaint(e);
			}
		}

		class Box : NTextBox
		{
			/// <summary>
			/// OnKeyPress marks the event Handled when it refuses the character, so Handled is the
			/// answer.
			/// </summary>
			public bool Refuses(char c)
			{
				KeyPressEventArgs e = new KeyPressEventArgs(c);
				OnKeyPress(e);
				return e.Handled;
			}
		}
	}
}

/*
 * Tests drive the colour pane, the command pane, the colour picker and the palette property page
 * by calling their protected mouse and key handlers through small subclasses. Each test instance
 * gets its own form, which Dispose frees. ShownPane and ShownPicker add a control to that form and
 * show it, so handles exist and layout has run before bounds are read. Swatch finds the swatch
 * whose text ends in a colour's HTML value, and Center gives the point to press on it. Tests in
 * the "UI" collection run one after another, because xUnit runs the tests of one collection in
 * sequence.
 */
using System;
using System.Collections;
using System.Drawing;
using System.Reflection;
using System.Windows.Forms;
using Nevron.UI.WinForm.Controls;
using Xunit;

namespace Nevron.UI.WinForm.Controls.Tests
{
	[Collection("UI")]
	public class ColorPaneTests : IDisposable
	{
		/// <summary>
		/// xUnit passes in the "UI" collection's fixture and builds a new instance for every test,
		/// so each test gets a fresh 520x400 form.
		/// </summary>
		public ColorPaneTests(EvaluationScreen screen)
		{
			m_Form = new Form();
			m_Form.ClientSize = new Size(520, 400);
		}

		public void Dispose()
		{
			m_Form.Dispose();
		}

		/// <summary>
		/// Exposes NColorPane's protected hit test, mouse handlers and dialog-key processing, so
		/// tests can press, drag and key without real input.
		/// </summary>
		class Pane : NColorPane
		{
			public NCommand At(Point pt)
			{
				return HitTest(pt);
			}
			public void Press(Point pt, MouseButtons button)
			{
				OnMouseDown(new MouseEventArgs(button, 1, pt.X, pt.Y, 0));
			}
			/// <summary>
			/// A move carries the left button with a click count of 0, as a drag does, while Press
			/// and Release carry a count of 1.
			/// </summary>
			public void Drag(Point pt)
			{
				OnMouseMove(new MouseEventArgs(MouseButtons.Left, 0, pt.X, pt.Y, 0));
			}
			public void Release(Point pt)
			{
				OnMouseUp(new MouseEventArgs(MouseButtons.Left, 1, pt.X, pt.Y, 0));
			}
			public bool Key(Keys key)
			{
				return ProcessDialogKey(key);
			}
		}

		/// <summary>
		/// Move sends MouseButtons.None, which is a plain hover. Click sends a down and then an up
		/// at one point, and that pair is what raises CommandClick.
		/// </summary>
		class CommandPane : NCommandPane
		{
			public void Move(Point pt)
			{
				OnMouseMove(new MouseEventArgs(MouseButtons.None, 0, pt.X, pt.Y, 0));
			}
			public void Click(Point pt)
			{
				OnMouseDown(new MouseEventArgs(MouseButtons.Left, 1, pt.X, pt.Y, 0));
				OnMouseUp(new MouseEventArgs(MouseButtons.Left, 1, pt.X, pt.Y, 0));
			}
		}

		/// <summary>
		/// Uses integer halving. For example, bounds (4, 5, 24, 24) give the point (16, 17).
		/// </summary>
		static Point Center(NCommand command)
		{
			Rectangle r = command.VisualState.Bounds;
			return new Point(r.Left + r.Width / 2, r.Top + r.Height / 2);
		}

		/// <summary>
		/// The pane must be on a shown form before its swatches get bounds that hit testing and
		/// Center can use.
		/// </summary>
		Pane ShownPane()
		{
			Pane pane = new Pane();
			pane.Size = new Size(270, 269);
			m_Form.Controls.Add(pane);
			m_Form.Show();
			return pane;
		}

		/// <summary>
		/// Matches on the text suffix "HTML(#RRGGBB)", and ColorTranslator.ToHtml gives "#FF0000"
		/// for FromArgb(255, 0, 0). It returns null when no swatch matches, and Center would then
		/// throw.
		/// </summary>
		static NCommand Swatch(Pane pane, Color color)
		{
			foreach (NCommand command in pane.GetCommands())
			{
				if (command.Properties.Text.EndsWith("HTML(" + ColorTranslator.ToHtml(color) + ")"))
					return command;
			}
			return null;
		}

		[Fact]
		public void CommandPaneWrapsItsCommandsAndClicksTheOneUnderTheMouse()
		{
			CommandPane pane = new CommandPane();
			pane.CommandSize = new Size(24, 24);
			pane.Size = new Size(84, 60);
			m_Form.Controls.Add(pane);
			m_Form.Show();
			NCommand[] commands = new NCommand[5];
			for (int i = 0; i < commands.Length; i++)
			{
				commands[i] = new NCommand();
				pane.Commands.Add(commands[i]);
			}
			NCommand clicked = null;
			pane.CommandClick += delegate(object sender, CommandEventArgs e) { clicked = e.Command; };

			// three 24-pixel commands fit in 84 pixels less the 4-pixel margins; the fourth starts a row
			Assert.Equal(new Rectangle(4, 5, 24, 24), commands[0].VisualState.Bounds);
			// 84 pixels less two 4-pixel margins leaves 76, which holds three 24-pixel commands
			// (72). The third therefore starts at 4 + 2*24 = 52, and the fourth wraps to y = 5 +
			// 24 = 29.
			Assert.Equal(new Rectangle(52, 5, 24, 24), commands[2].VisualState.Bounds);
			Assert.Equal(new Rectangle(4, 29, 24, 24), commands[3].VisualState.Bounds);

			pane.Move(Center(commands[1]));
			Assert.Equal(CommandState.Hovered, commands[1].VisualState.State);
			// Hovering a second command must put the first back to Default, so only one command is
			// hovered at a time.
			pane.Move(Center(commands[4]));
			Assert.Equal(CommandState.Default, commands[1].VisualState.State);

			pane.Click(Center(commands[4]));
			Assert.Same(commands[4], clicked);
			// After the up, the clicked command is back to Default rather than left pressed or
			// hovered.
			Assert.Equal(CommandState.Default, commands[4].VisualState.State);
		}

		[Fact]
		public void ColorPaneShowsEverySwatchWhereItsHexagonIsHit()
		{
			Pane pane = ShownPane();
			ArrayList swatches = pane.GetCommands();

			Assert.Equal(127 + 17, swatches.Count);
			foreach (NCommand swatch in swatches)
			{
				// Each swatch lies inside the client area, and a hit test at its centre returns
				// that same swatch, so no neighbour covers another's centre.
				Assert.True(pane.ClientRectangle.Contains(swatch.VisualState.Bounds));
				Assert.Same(swatch, pane.At(Center(swatch)));
			}
		}

		[Fact]
		public void ClickingASwatchPicksItsColor()
		{
			Pane pane = ShownPane();
			int changes = 0;
			pane.ColorChanged += delegate { changes++; };
			Point red = Center(Swatch(pane, Color.FromArgb(255, 0, 0)));

			pane.Press(red, MouseButtons.Left);
			pane.Release(red);

			// One press and release on a single swatch raises ColorChanged exactly once.
			Assert.Equal(1, changes);
			Assert.Equal(Color.FromArgb(255, 0, 0).ToArgb(), pane.Color.ToArgb());
		}

		[Fact]
		public void SetColorKnowsOnlyThePaletteColors()
		{
			// ContainsColor and the Color setter work without a handle, so this pane is never
			// shown.
			Pane pane = new Pane();

			Assert.True(pane.ContainsColor(Color.FromArgb(0, 51, 102)));
			Assert.True(pane.ContainsColor(Color.FromArgb(119, 119, 119)));
			Assert.False(pane.ContainsColor(Color.FromArgb(1, 2, 3)));

			pane.Color = Color.FromArgb(119, 119, 119);
			Assert.Equal(Color.FromArgb(119, 119, 119).ToArgb(), pane.Color.ToArgb());

			// a color outside the palette leaves nothing picked and falls back to white
			pane.Color = Color.FromArgb(1, 2, 3);
			Assert.Equal(Color.White.ToArgb(), pane.Color.ToArgb());
		}

		[Fact]
		public void SelectionChangedStyleRaisesWhileDraggingAndNotOnRelease()
		{
			Pane pane = ShownPane();
			// With OnSelectionChanged, the press, two drags and release below give two changes,
			// and the release itself adds none.
			pane.ChangeStyle = ColorChangeStyle.OnSelectionChanged;
			int changes = 0;
			pane.ColorChanged += delegate { changes++; };
			Point a = Center(Swatch(pane, Color.FromArgb(0, 51, 102)));
			Point b = Center(Swatch(pane, Color.FromArgb(51, 102, 153)));

			pane.Press(a, MouseButtons.Left);
			pane.Drag(a);
			pane.Drag(b);
			pane.Release(b);

			Assert.Equal(2, changes);
			Assert.Equal(Color.FromArgb(51, 102, 153).ToArgb(), pane.Color.ToArgb());
		}

		[Fact]
		public void ArrowKeysMoveThePickOnlyWhenThePaneIsSelectable()
		{
			Pane pane = new Pane();
			pane.Color = Color.FromArgb(0, 0, 0);

			// Selectable is still false, so Right is ignored and the colour stays black.
			pane.Key(Keys.Right);
			Assert.Equal(Color.FromArgb(0, 0, 0).ToArgb(), pane.Color.ToArgb());

			// black is the last swatch, so Right wraps to the first and Left comes back
			pane.Selectable = true;
			// Key returns true here because ProcessDialogKey handled the arrow.
			Assert.True(pane.Key(Keys.Right));
			Assert.Equal(Color.FromArgb(0, 51, 102).ToArgb(), pane.Color.ToArgb());
			pane.Key(Keys.Left);
			Assert.Equal(Color.FromArgb(0, 0, 0).ToArgb(), pane.Color.ToArgb());
		}

		/// <summary>
		/// Searches nested controls by Name and takes the first match. A missing name makes the [0]
		/// index throw.
		/// </summary>
		T Part<T>(Control owner, string name) where T : Control
		{
			return (T)owner.Controls.Find(name, true)[0];
		}

		NColorPicker ShownPicker()
		{
			NColorPicker picker = new NColorPicker();
			m_Form.Controls.Add(picker);
			m_Form.Show();
			return picker;
		}

		[Fact]
		public void PickerShowsEachColorOnItsTabWithTheHtmlValue()
		{
			NColorPicker picker = ShownPicker();
			NTabControl tabs = Part<NTabControl>(picker, "nTabControl1");
			NTextBox html = Part<NTextBox>(picker, "m_HtmlTextBox");

			// The selected tab follows where the colour is found: a palette colour gives tab 0,
			// Gold gives 1, SystemColors.Window gives 2, and any other colour gives 3. The HTML
			// box shows hex, so 0, 51, 102 becomes "#003366".
			picker.Color = Color.FromArgb(0, 51, 102);
			Assert.Equal(0, tabs.SelectedIndex);
			Assert.Equal(Color.FromArgb(0, 51, 102).ToArgb(), picker.ColorPane.Color.ToArgb());
			Assert.Equal("#003366", html.Text);

			picker.Color = Color.Gold;
			Assert.Equal(1, tabs.SelectedIndex);

			picker.Color = SystemColors.Window;
			Assert.Equal(2, tabs.SelectedIndex);

			picker.Color = Color.FromArgb(1, 2, 3);
			Assert.Equal(3, tabs.SelectedIndex);
			Assert.Equal("#010203", html.Text);
		}

		[Fact]
		public void PickerTakesTheColorFromThePaneTheListsAndTheBars()
		{
			NColorPicker picker = ShownPicker();
			int changes = 0;
			picker.ColorChanged += delegate { changes++; };

			picker.ColorPane.Color = Color.FromArgb(255, 0, 0);
			Assert.Equal(Color.FromArgb(255, 0, 0).ToArgb(), picker.Color.ToArgb());

			Part<NColorListBox>(picker, "m_WebColorListBox").Color = Color.Gold;
			Assert.Equal(Color.Gold.ToArgb(), picker.Color.ToArgb());

			// a press near the right end of the blue bar
			NColorBar blue = Part<NColorBar>(picker, "m_BlueColorBar");
			// OnMouseDown is protected on Control, so it is reached through reflection. Width - 6
			// lands near the right end of the bar, which puts the value above 240.
			typeof(Control).GetMethod("OnMouseDown", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(blue,
				new object[] { new MouseEventArgs(MouseButtons.Left, 1, blue.Width - 6, 10, 0) });
			Assert.True(blue.Value > 240);
			// The picker held Gold (255, 215, 0) from the list, so only blue changes. The expected
			// colour is red 255 and green 215 with the bar's blue.
			Color picked = Color.FromArgb(255, 215, blue.Value);
			Assert.Equal(picked.ToArgb(), picker.Color.ToArgb());
			Assert.Equal(ColorTranslator.ToHtml(picked), Part<NTextBox>(picker, "m_HtmlTextBox").Text);
			// Three changes: one from the pane, one from the web colour list and one from the blue
			// bar.
			Assert.Equal(3, changes);
		}

		[Fact]
		public void PalettePageAppliesThePickedColorToTheSelectedEntry()
		{
			NPalette palette = new NUIPalette();
			NPropertyPage page = palette.PropertyPage;
			page.Size = new Size(500, 360);
			m_Form.Controls.Add(page);
			m_Form.Show();
			// The page is found by its control names, so those names must stay the same for this
			// test to run.
			NColorListBox entries = Part<NColorListBox>(page, "lbColorTable");
			NColorPicker picker = Part<NColorPicker>(page, "nColorPicker1");

			int index = 0;
			// Scans for the "Highlight" entry. If it is missing, the index runs past the items and
			// Items throws.
			while (entries.Items[index].ToString() != "Highlight")
				index++;
			entries.SelectedIndex = index;
			picker.Color = Color.FromArgb(12, 34, 56);
			// Apply writes the picker's colour into the palette entry selected in the list.
			Part<NButton>(page, "btnApply").PerformClick();

			Assert.Equal(Color.FromArgb(12, 34, 56).ToArgb(), palette.Highlight.ToArgb());
			Assert.Equal("Highlight", entries.Items[entries.SelectedIndex].ToString());

			// after a reset the list offers the default colour again
			page.SetDefaults();
			entries.SelectedIndex = index;
			// Selecting the entry again pushes its colour, now the default after SetDefaults, back
			// into the picker.
			Assert.Equal(palette.Highlight.ToArgb(), picker.Color.ToArgb());
			Assert.NotEqual(Color.FromArgb(12, 34, 56).ToArgb(), picker.Color.ToArgb());
		}

		/// <summary>
		/// Created in the constructor and disposed in Dispose, once per test.
		/// </summary>
		readonly Form m_Form;
	}
}

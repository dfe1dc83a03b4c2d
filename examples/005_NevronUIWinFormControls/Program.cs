/*
 * Builds one themed form, entirely inside its constructor, and wires every behaviour with
 * anonymous delegates that capture locals and the readonly control fields. Several handlers share
 * m_SchemePanel, the third status bar panel: a scheme change, a tab change and a context menu
 * click each overwrite its text, so it shows whichever happened last. The order of construction
 * matters. Controls are added first, then shifted down to make room for the command bars, and the
 * starting scheme is selected last so that its handler styles the finished form.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using Nevron.UI.WinForm.Controls;

namespace ControlsExample
{
	/// <summary>
	/// A form of the themed controls. The combo box switches the colour scheme of the whole form; the first
	/// argument, if any, names the scheme to start with (LunaBlue by default). The evaluation screen comes first.
	/// </summary>
	static class Program
	{
		/// <summary>
		/// Windows Forms needs a single-threaded apartment on the UI thread, for example for drag
		/// and drop and the clipboard.
		/// </summary>
		[STAThread]
		static void Main(string[] args)
		{
			// Enum.Parse ignores case here. A name that isn't in ColorScheme throws before any
			// form exists, while a numeric string is accepted as is.
			ColorScheme scheme = args.Length > 0 ? (ColorScheme)Enum.Parse(typeof(ColorScheme), args[0], true) : ColorScheme.LunaBlue;
			Application.Run(new ExampleForm(scheme));
		}
	}

	class ExampleForm : Form
	{
		public ExampleForm(ColorScheme scheme)
		{
			Text = "Nevron UI controls";
			ClientSize = new Size(760, 460);

			NGroupBox group = new NGroupBox();
			group.Text = "Colour";
			group.Bounds = new Rectangle(10, 10, 250, 200);
			// Bounds of controls placed in the group box are relative to the group, not the form.
			m_Pool.Bounds = new Rectangle(10, 20, 230, 110);
			m_Pool.Color = Color.SteelBlue;
			m_Luminance.Bounds = new Rectangle(10, 135, 230, 25);
			m_Swatch.Bounds = new Rectangle(10, 165, 230, 25);
			// A colour change in the pool drives both the luminance bar and the swatch; the picker
			// below sets the pool, so it reaches them through this handler too.
			m_Pool.ColorChanged += delegate { m_Luminance.Color = m_Swatch.BackColor = m_Pool.Color; };
			// The handler was attached after the pool's colour was set, so the two followers are
			// brought in line by hand once.
			m_Luminance.Color = m_Swatch.BackColor = m_Pool.Color;
			group.Controls.AddRange(new Control[] { m_Pool, m_Luminance, m_Swatch });

			m_Schemes.Bounds = new Rectangle(280, 18, 170, 21);
			m_Schemes.FillFromEnum(typeof(ColorScheme), true);
			// The cast relies on the combo holding ColorScheme values, as filled from the enum on
			// the line before.
			m_Schemes.SelectedIndexChanged += delegate { ApplyScheme((ColorScheme)m_Schemes.SelectedItem); };

			NButton step = new NButton();
			step.Text = "Step";
			step.Bounds = new Rectangle(280, 50, 80, 24);
			// The toolbar's Step command calls the same PerformStep, so both advance the bar by
			// the step of 10 set below.
			step.Click += delegate { m_Progress.PerformStep(); };
			m_Progress.Bounds = new Rectangle(280, 84, 170, 20);
			m_Progress.Properties.Step = 10;

			NWaitingBar waiting = new NWaitingBar();
			waiting.Bounds = new Rectangle(280, 114, 170, 20);
			// The waiting animation starts at once and is not stopped anywhere in this form.
			waiting.BeginWait();

			NLineControl line = new NLineControl();
			line.Bounds = new Rectangle(280, 144, 170, 4);

			m_Scroll.Bounds = new Rectangle(280, 160, 170, 17);
			m_Scroll.ValueChanged += delegate { m_Value.Text = "Value: " + m_Scroll.Value; };
			m_Value.Bounds = new Rectangle(280, 185, 170, 20);
			// Set by hand because the ValueChanged handler only runs once the value changes.
			m_Value.Text = "Value: 0";

			m_Status.Panels.Add(new NStatusBarPanel("Ready"));
			NStatusBarPanel hint = new NStatusBarPanel("Pick a colour in the pool");
			hint.Width = 220;
			m_Status.Panels.Add(hint);
			// The field m_SchemePanel is added last; later handlers write their text into it.
			m_Status.Panels.Add(m_SchemePanel);

			NTabControl tabs = new NTabControl();
			tabs.Bounds = new Rectangle(10, 215, 250, 200);
			// Tabs can be closed, so SelectedTab can become null; the handler below then clears
			// the panel instead of dereferencing it.
			tabs.HasClose = true;
			foreach (string name in new string[] { "General", "Colours", "About" })
			{
				NTabPage page = new NTabPage();
				page.Text = name;
				tabs.TabPages.Add(page);
			}
			tabs.SelectedTabChanged += delegate { m_SchemePanel.Text = tabs.SelectedTab == null ? "" : tabs.SelectedTab.Text; };

			NPanelBar bands = new NPanelBar();
			bands.Bounds = new Rectangle(280, 215, 170, 200);
			foreach (string name in new string[] { "Mail", "Calendar", "Locked" })
			{
				NBand band = new NBand();
				band.Caption = name;
				bands.Bands.Add(band);
			}
			// Only the band whose caption is exactly "Locked" is kept from expanding; the others
			// open normally.
			bands.BandExpanding += delegate(object sender, NBandCancelEventArgs e) { e.Cancel = e.Band.Caption == "Locked"; };

			NColorPicker picker = new NColorPicker();
			picker.Location = new Point(470, 10);
			picker.ColorChanged += delegate { m_Pool.Color = picker.Color; };

			Controls.AddRange(new Control[] { group, m_Schemes, step, m_Progress, waiting, line, m_Scroll, m_Value, tabs, bands, picker, m_Status });

			// Command bars: a menu bar and a toolbar in the top dock, which the other controls move down for;
			// the toolbar can be dragged to another side or off the form.
			ClientSize = new Size(ClientSize.Width, ClientSize.Height + 56);
			// Controls with any Dock setting are left to the layout; the rest move down 56 px,
			// matching the extra client height. For example, the tabs' bottom goes from 415 to 471
			// within the new height of 516.
			foreach (Control c in Controls)
			{
				if (c.Dock == DockStyle.None)
					c.Top += 56;
			}
			NCommandBarsManager bars = new NCommandBarsManager(this);
			NMenuBar menu = new NMenuBar();
			menu.Text = "Menu";
			NCommand exit = new NCommand();
			exit.Properties.Text = "E&xit";
			menu.Commands.Add(exit);
			NCommand customize = new NCommand();
			customize.Properties.Text = "&Customize...";
			menu.Commands.Add(customize);
			NDockingToolbar tools = new NDockingToolbar();
			tools.Text = "Tools";
			tools.DefaultCommandStyle = CommandStyle.Text;
			NCommand stepCommand = new NCommand();
			stepCommand.Properties.Text = "Step";
			tools.Commands.Add(stepCommand);
			bars.Toolbars.Add(menu);
			bars.Toolbars.Add(tools);
			// One handler serves every toolbar command, telling them apart by reference against
			// the command objects captured above.
			bars.CommandClicked += delegate(object sender, CommandEventArgs e)
			{
				if (e.Command == exit)
					Close();
				else if (e.Command == stepCommand)
					m_Progress.PerformStep();
				else if (e.Command == customize)
					bars.ShowEditor();
			};

			// A right click on the form opens a context menu; the status bar shows the command clicked.
			NContextMenu context = new NContextMenu();
			foreach (string name in new string[] { "&Open", "Word wrap" })
			{
				NCommand command = new NCommand();
				command.Properties.Text = name;
				context.Commands.Add(command);
			}
			// Index 1 is "Word wrap", the second command added by the loop.
			context.Commands[1].Checked = true;
			// The text is shown as typed, mnemonic ampersand included, so choosing Open shows
			// "&Open".
			context.CommandClick += delegate(object sender, CommandEventArgs e) { m_SchemePanel.Text = e.Command.Properties.Text; };
			// Only right clicks on the form's own surface open the menu; clicks on child controls
			// go to those controls. PointToScreen turns the client position into screen
			// coordinates.
			MouseUp += delegate(object sender, MouseEventArgs e)
			{
				if (e.Button == MouseButtons.Right)
					context.Show(this, PointToScreen(e.Location));
			};

			// Selecting the item goes through the combo's change handler rather than calling
			// ApplyScheme directly, and it comes last so that every control, the command bars
			// included, exists when the palette is applied.
			m_Schemes.SelectedItem = scheme;
		}

		/// <summary>
		/// The scheme is set on the static NUIManager palette before ApplyPalette, so the palette
		/// pushed to this form and its controls is already the new one; the status panel then shows
		/// the enum name.
		/// </summary>
		void ApplyScheme(ColorScheme scheme)
		{
			NUIManager.Palette.Scheme = scheme;
			NUIManager.ApplyPalette(this);
			m_SchemePanel.Text = scheme.ToString();
		}

		/// <summary>
		/// Field initialisers run before the constructor body, so the constructor and its handlers
		/// can use these controls straight away.
		/// </summary>
		readonly NColorPool m_Pool = new NColorPool();
		readonly NLuminanceBar m_Luminance = new NLuminanceBar();
		readonly NPanel m_Swatch = new NPanel();
		readonly NComboBox m_Schemes = new NComboBox();
		readonly NProgressBar m_Progress = new NProgressBar();
		readonly NHScrollBar m_Scroll = new NHScrollBar();
		readonly Label m_Value = new Label();
		readonly NStatusBar m_Status = new NStatusBar();
		readonly NStatusBarPanel m_SchemePanel = new NStatusBarPanel();
	}
}

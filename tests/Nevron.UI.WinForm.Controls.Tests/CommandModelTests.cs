/*
 * Tests cover commands and contexts with no shown window; the only form is the bare form a manager
 * needs. They check command trees and parents, and a click routed through Click handlers to a
 * shared context and its Executing and Executed events. They also check shortcuts processed by the
 * manager, QueryUIState refreshing a command, lookups in a command collection by point and state,
 * serialization copies, and a combo box context that keeps its combos in step. PlacedCommand sets
 * protected location, size and visibility so collection lookups have bounds without any layout.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using Nevron.UI.WinForm.Controls;
using Xunit;

namespace Nevron.UI.WinForm.Controls.Tests
{
	[Collection("UI")]
	public class CommandModelTests
	{
		public CommandModelTests(EvaluationScreen screen)
		{
		}

		/// <summary>
		/// A command that can be placed like its parent places it.
		/// </summary>
		class PlacedCommand : NCommand
		{
			/// <summary>
			/// SetLocation and SetSize give the command the bounds that point lookups in its
			/// parent's collection test against.
			/// </summary>
			public PlacedCommand(string text, Rectangle bounds)
			{
				Properties.Text = text;
				SetLocation(bounds.Location);
				SetSize(bounds.Size);
			}

			public void Hide()
			{
				SetVisibility(false, false);
			}
		}

		[Fact]
		public void NestedCommandClickReachesItsHandler()
		{
			NCommand file = new NCommand();
			file.Properties.Text = "&File";
			NCommand open = new NCommand();
			open.Properties.Text = "&Open";
			open.Properties.Shortcut = new NShortcut(Keys.O, Keys.Control);
			NCommand save = new NCommand();
			save.Properties.Text = "&Save";
			file.Commands.Add(open);
			file.Commands.Add(save);

			NCommand clicked = null;
			save.Click += delegate(object sender, CommandEventArgs e) { clicked = e.Command; };
			save.PerformClick();

			Assert.Same(save, clicked);
			// Save's direct parent and its top-level command are both File, since the tree is only
			// two levels deep.
			Assert.Same(file, save.ParentCommand);
			Assert.Same(file, save.TopLevelCommand);
			Assert.True(file.Contains(save));
			Assert.Equal("Ctrl+O", open.Properties.Shortcut.ToString());

			clicked = null;
			save.Enabled = false;
			save.PerformClick();
			// A disabled command's PerformClick raises no Click.
			Assert.Null(clicked);

			file.Commands.Remove(save);
			Assert.Null(save.ParentCommand);
			Assert.False(file.Contains(save));

			// a disposed command leaves its collection
			open.Dispose();
			// Save was removed and Open disposed, so File has no commands left.
			Assert.Empty(file.Commands);
		}

		[Fact]
		public void ContextExecutesForItsCommandsUnlessCancelledOrHandled()
		{
			// The second argument is the id the manager's GetContext looks up, as the test with
			// ids 1 to 3 shows.
			NCommandContext context = NCommandContext.CreateContext("Save", 7, null, -1, -1, new NShortcut(Keys.S, Keys.Control), false);
			NCommand toolbarSave = NCommand.FromContext(context);
			NCommand menuSave = NCommand.FromContext(context);

			Assert.Equal("Save", menuSave.Properties.Text);
			Assert.Same(context, menuSave.Context);
			// Each FromContext call makes a new command bound to the context, and the context
			// lists both.
			Assert.Equal(2, context.GetCommands().Length);

			int executed = 0;
			context.Executed += delegate(object sender, CommandContextEventArgs e)
			{
				Assert.Same(context, e.Context);
				executed++;
			};
			toolbarSave.PerformClick();
			Assert.Equal(1, executed);

			// a Click handler that handles the click keeps it from the context
			CommandEventHandler handle = delegate(object sender, CommandEventArgs e) { e.Handled = true; };
			toolbarSave.Click += handle;
			toolbarSave.PerformClick();
			// Handled stops the click before the context runs, so the count stays at 1.
			Assert.Equal(1, executed);
			toolbarSave.Click -= handle;

			// Executing can cancel
			CommandContextCancelEventHandler cancel = delegate(object sender, CommandContextCancelEventArgs e) { e.Cancel = true; };
			context.Executing += cancel;
			menuSave.PerformClick();
			// A cancelled Executing keeps Executed from firing for any of the context's commands.
			Assert.Equal(1, executed);
			context.Executing -= cancel;

			// disabling one command disables the context and all its commands
			menuSave.Enabled = false;
			Assert.False(toolbarSave.Enabled);
			// Execute returns false on a disabled context and raises nothing.
			Assert.False(context.Execute());
			Assert.Equal(1, executed);

			// no context unbinds the command
			menuSave.Context = null;
			Assert.Null(menuSave.Context);
			// Unbinding one command leaves the other as the context's only command.
			Assert.Same(toolbarSave, Assert.Single(context.GetCommands()));
		}

		[Fact]
		public void ManagerExecutesItsContextsByShortcutAndThroughNestedContexts()
		{
			using (Form form = new Form())
			{
				NCommandBarsManager manager = new NCommandBarsManager(form);
				NCommandContext edit = NCommandContext.CreateContext("&Edit", 1, null, -1, -1, null, false);
				NCommandContext copy = NCommandContext.CreateContext("&Copy", 2, null, -1, -1, null, false);
				NCommandContext save = NCommandContext.CreateContext("&Save", 3, null, -1, -1, new NShortcut(Keys.S, Keys.Control), false);
				edit.Contexts.Add(copy);
				manager.Contexts.Add(edit);
				manager.Contexts.Add(save);
				NCommandContext executed = null;
				manager.CommandContextExecuted += delegate(object sender, CommandContextEventArgs e) { executed = e.Context; };

				// GetContext(3) finds save by the id it was created with. Copy reaches the manager
				// through edit, its parent context.
				Assert.Same(save, manager.CommandManager.GetContext(3));
				Assert.Same(manager, copy.Manager);

				// Matching is exact: Ctrl+Shift+S does not trigger the Ctrl+S context.
				Assert.False(manager.CommandManager.ProcessShortcut(new KeyEventArgs(Keys.S | Keys.Control | Keys.Shift)));
				Assert.Null(executed);
				Assert.True(manager.CommandManager.ProcessShortcut(new KeyEventArgs(Keys.S | Keys.Control)));
				Assert.Same(save, executed);

				// a nested context without handlers of its own reaches the manager through its parent
				NCommand copyCommand = NCommand.FromContext(copy);
				copyCommand.PerformClick();
				Assert.Same(copy, executed);

				executed = null;
				// A cancel at the manager's Executing also stops a nested context.
				manager.CommandContextExecuting += delegate(object sender, CommandContextCancelEventArgs e) { e.Cancel = true; };
				copyCommand.PerformClick();
				Assert.Null(executed);
				manager.Dispose();
			}
		}

		[Fact]
		public void ContextShortcutReachesItsCommandsAndMatchesExactly()
		{
			NCommandContext context = new NCommandContext();
			NCommand command = new NCommand();
			command.Context = context;

			// The shortcut is set on the context after the command is bound, and the command still
			// shows it.
			context.Shortcut = new NShortcut(Keys.S, Keys.Control | Keys.Shift);

			Assert.Equal("Ctrl+Shift+S", command.Properties.Shortcut.ToString());
			Assert.True(command.Properties.Shortcut.Match(new KeyEventArgs(Keys.S | Keys.Control | Keys.Shift)));
			Assert.False(command.Properties.Shortcut.Match(new KeyEventArgs(Keys.S | Keys.Control)));
			// NumPad5 is named "Num 5", and an empty shortcut prints "None".
			Assert.Equal("Alt+Num 5", new NShortcut(Keys.NumPad5, Keys.Alt).ToString());
			Assert.Equal("None", NShortcut.None.ToString());
		}

		[Fact]
		public void QueryUIStateUpdatesTheCommandAfterAClick()
		{
			NCommand bold = new NCommand();
			bold.Properties.Text = "Bold";
			bool on = false;
			// Click flips the flag, and QueryUIState then copies it into Checked and Text. The
			// first click sets the flag to true and the text to "Bold (on)"; the second click
			// restores both.
			bold.Click += delegate { on = !on; };
			bold.QueryUIState += delegate(object sender, QueryCommandUIStateEventArgs e)
			{
				e.UIState.Checked = on;
				e.UIState.Text = on ? "Bold (on)" : "Bold";
			};

			bold.PerformClick();
			Assert.True(bold.Checked);
			Assert.Equal("Bold (on)", bold.Properties.Text);

			bold.PerformClick();
			Assert.False(bold.Checked);
			Assert.Equal("Bold", bold.Properties.Text);
		}

		[Fact]
		public void CollectionFindsCommandsByPointAndSkipsUnselectableOnes()
		{
			NCommand bar = new NCommand();
			PlacedCommand cut = new PlacedCommand("Cut", new Rectangle(0, 0, 20, 20));
			PlacedCommand copy = new PlacedCommand("Copy", new Rectangle(20, 0, 20, 20));
			PlacedCommand paste = new PlacedCommand("Paste", new Rectangle(40, 0, 20, 20));
			bar.Commands.Add(cut);
			bar.Commands.Add(copy);
			bar.Commands.Add(paste);

			// Copy spans x from 20 to 40, so (25, 5) finds it, while (65, 5) lies past Paste's
			// right edge at 60.
			Assert.Same(copy, bar.Commands[new Point(25, 5)]);
			Assert.Null(bar.Commands[new Point(65, 5)]);
			// Nothing is hovered yet, so a lookup by the hovered state gives null.
			Assert.Null(bar.Commands[CommandState.Hovered]);

			// with nothing hovered, the next selectable command is the first enabled and visible one
			cut.Enabled = false;
			Assert.Equal(1, bar.Commands.IndexOfNext(CommandState.Hovered, LoadType.Default));
			// A hidden command no longer answers a point lookup, and the search for the next and
			// previous selectable command skips it.
			copy.Hide();
			Assert.Null(bar.Commands[new Point(25, 5)]);
			Assert.Equal(2, bar.Commands.IndexOfNext(CommandState.Hovered, LoadType.Default));
			// Only Paste is both enabled and visible, so searching forward and back both land on
			// index 2.
			Assert.Equal(2, bar.Commands.IndexOfPrevious(CommandState.Hovered, LoadType.Default));
			Assert.Equal(2, bar.Commands.GetCommands(LoadType.Default, true).Count);

			paste.Enabled = false;
			// With no selectable command left, the search returns -1.
			Assert.Equal(-1, bar.Commands.IndexOfNext(CommandState.Hovered, LoadType.Default));
		}

		[Fact]
		public void SerializationDataRebuildsTheCommandTree()
		{
			NCommand edit = new NCommand();
			edit.Properties.Text = "&Edit";
			edit.Checked = true;
			NCommand undo = new NCommand();
			undo.Properties.Text = "&Undo";
			undo.Properties.Shortcut = new NShortcut(Keys.Z, Keys.Control);
			undo.Enabled = false;
			edit.Commands.Add(undo);

			NCommandData data = (NCommandData)edit.GetSerializationData();
			data.SaveData();
			undo.Properties.Text = "changed after saving";
			// CreateObject builds from the state saved at SaveData, so the later rename does not
			// reach the copy.
			NCommand copy = (NCommand)data.CreateObject();

			Assert.NotSame(edit, copy);
			Assert.Equal("&Edit", copy.Properties.Text);
			Assert.True(copy.Checked);
			NCommand undoCopy = (NCommand)Assert.Single(copy.Commands);
			Assert.Equal("&Undo", undoCopy.Properties.Text);
			Assert.Equal("Ctrl+Z", undoCopy.Properties.Shortcut.ToString());
			Assert.False(undoCopy.Enabled);
			Assert.Same(copy, undoCopy.ParentCommand);
			// the shortcut is the copy's own
			Assert.NotSame(undo.Properties.Shortcut, undoCopy.Properties.Shortcut);
		}

		[Fact]
		public void ComboBoxContextPassesTheChoiceToItsOtherCombos()
		{
			NComboBoxCommandContext context = new NComboBoxCommandContext();
			context.Items.Add("Arial");
			context.Items.Add("Courier");
			context.Items.Add("Times");
			NComboBoxCommand first = (NComboBoxCommand)NCommand.FromContext(context);
			NComboBoxCommand second = (NComboBoxCommand)NCommand.FromContext(context);
			int executed = 0;
			context.Executed += delegate { executed++; };

			// Selecting in one combo's hosted control executes the context once and mirrors the
			// choice into the other combo and into the context's ControlText.
			first.HostedControl.SelectedIndex = 2;

			Assert.Equal(1, executed);
			Assert.Equal(2, second.HostedControl.SelectedIndex);
			Assert.Equal("Times", second.ControlText);
			Assert.Equal("Times", context.ControlText);
		}
	}
}

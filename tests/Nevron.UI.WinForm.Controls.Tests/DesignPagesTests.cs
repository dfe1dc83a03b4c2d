/*
 * Tests the design-time property pages for commands, hosted-control commands, global menu options,
 * the command manager and the toolbar list, as well as the shortcut editor and the customize form.
 * Each page is put on a shown form, and its child controls are found by name, changed, and checked
 * against the edited object. Modal dialogs are driven by a WinForms Timer that is started before
 * the call that opens the dialog. Its ticks run inside the dialog's message loop: they poll for
 * the dialog form by type name, stop the timer, act on the dialog and click OK. Helpers find one
 * named descendant, walk all descendants, and list the texts of list box items.
 */
using System;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Nevron.UI.WinForm.Controls;
using Xunit;

namespace Nevron.UI.WinForm.Controls.Tests
{
	[Collection("UI")]
	public class DesignPagesTests
	{
		public DesignPagesTests(EvaluationScreen screen)
		{
		}

		/// <summary>
		/// Searches all descendants; Single throws on zero or on several matches, so a missing or
		/// duplicated name fails the test.
		/// </summary>
		static T Find<T>(Control parent, string name) where T : Control
		{
			return (T)parent.Controls.Find(name, true).Single();
		}

		[Fact]
		public void CommandPageLoadsTheCommandAndAppliesEdits()
		{
			NCommand command = new NCommand();
			command.Properties.Text = "Open";
			command.Properties.BeginGroup = true;

			using (Form form = new Form())
			{
				// Adding the page to a form that is then shown creates its handles, and the page
				// loads the command's values.
				NPropertyPage page = command.PropertyPage;
				form.Controls.Add(page);
				form.Show();

				NTextBox text = Find<NTextBox>(page, "textBox");
				NButton setText = Find<NButton>(page, "setTextButton");
				Assert.Equal("Open", text.Text);
				Assert.True(Find<NCheckBox>(page, "beginGroupCheckBox").Checked);
				// The Set button stays disabled until the text differs from the command's text.
				Assert.False(setText.Enabled);

				text.Text = "Close";
				Assert.True(setText.Enabled);
				// While it is enabled, the Set button is also the form's accept button.
				Assert.Same(setText, form.AcceptButton);
				setText.PerformClick();
				Assert.Equal("Close", command.Properties.Text);
				// Once the text is applied it matches the command again, so the button is disabled
				// again.
				Assert.False(setText.Enabled);

				Find<NCheckBox>(page, "selectableCheckBox").Checked = !command.Properties.Selectable;
				Find<NCheckBox>(page, "beginGroupCheckBox").Checked = false;
				Assert.False(command.Properties.BeginGroup);
			}
		}

		[Fact]
		public void MenuOptionsDialogOfTheCommandPageCommitsOnOk()
		{
			NCommand command = new NCommand();
			command.Commands.Add(new NCommand());
			// The starting value is recorded, so the test flips whichever default it finds.
			bool imageSpace = command.Properties.MenuOptions.ImageSpace;

			using (Form form = new Form())
			using (Timer dialog = new Timer())
			{
				NPropertyPage page = command.PropertyPage;
				form.Controls.Add(page);
				form.Show();

				// in the options dialog: flip Image Space, then OK
				dialog.Interval = 50;
				dialog.Tick += delegate
				{
					// Until the modal dialog exists this returns null and the timer keeps ticking.
					Form options = Application.OpenForms.Cast<Form>().FirstOrDefault(f => f.GetType().Name == "TemplateForm");
					if (options == null)
						return;
					// The timer is stopped before acting, so the clicks below run only once.
					dialog.Stop();
					Find<NCheckBox>(options, "m_ImageSpaceCheckBox").Checked = !imageSpace;
					All(options).OfType<Button>().First(b => b.Text == "OK").PerformClick();
				};
				dialog.Start();
				// PerformClick shows the dialog modally and returns only after OK has closed it,
				// so the next line sees the committed value.
				Find<NButton>(page, "menuOptionsButton").PerformClick();

				Assert.Equal(!imageSpace, command.Properties.MenuOptions.ImageSpace);
			}
		}

		[Fact]
		public void HostedControlPageEditsTheCommandsSize()
		{
			NControlHostCommand command = new NControlHostCommand();
			command.PrefferedWidth = 150;

			using (Form form = new Form())
			{
				NPropertyPage page = command.PropertyPage;
				form.Controls.Add(page);
				form.Show();

				// the width box sits above the height box
				NNumericUpDown[] boxes = page.Controls.OfType<NNumericUpDown>().OrderBy(c => c.Top).ToArray();
				Assert.Equal(150, boxes[0].Value);
				// Only the height box is changed below; the assertions show that it writes through
				// at once and leaves the width alone.
				Assert.Equal(22, boxes[1].Value);

				boxes[1].Value = 40;
				Assert.Equal(40, command.PrefferedHeight);
				Assert.Equal(150, command.PrefferedWidth);
			}
		}

		[Fact]
		public void GlobalMenuPageLoadsTheOptionsAndWritesThemBack()
		{
			NGlobalMenuOptions options = new NGlobalMenuOptions();
			options.Animation = MenuAnimation.Slide;

			using (Form form = new Form())
			{
				NPropertyPage page = options.PropertyPage;
				form.Controls.Add(page);
				form.Show();

				NComboBox animation = Find<NComboBox>(page, "m_AnimationTypeCombo");
				// The combo's item order follows the enum, so SelectedIndex equals the cast enum
				// value.
				Assert.Equal((int)MenuAnimation.Slide, animation.SelectedIndex);

				animation.SelectedIndex = (int)MenuAnimation.Unfold;
				Find<NNumericUpDown>(page, "m_DropDownDelayNumeric").Value = 500;
				Assert.Equal(MenuAnimation.Unfold, options.Animation);
				Assert.Equal(500, options.DropDownDelay);

				// SetDefaults resets both the options object and the combo that shows them.
				page.SetDefaults();
				Assert.Equal(MenuAnimation.Fade, options.Animation);
				Assert.Equal((int)MenuAnimation.Fade, animation.SelectedIndex);
				// reloading lists each animation once
				Assert.Equal(Enum.GetValues(typeof(MenuAnimation)).Length, animation.Items.Count);
			}
		}

		[Fact]
		public void CommandsPageListsTheContextsOfTheSelectedCategory()
		{
			using (NCommandBarsManager manager = new NCommandBarsManager())
			{
				NRange file = new NRange();
				file.Name = "File";
				file.ID = 1;
				manager.Ranges.Add(file);
				// Open is created with 1, the File range's ID, and Copy with -1; the assertions
				// show only Open under File and both under All Commands.
				manager.Contexts.Add(NCommandContext.CreateContext("Open", 10, null, -1, 1, null, false));
				manager.Contexts.Add(NCommandContext.CreateContext("Copy", 20, null, -1, -1, null, false));

				using (Form form = new Form())
				{
					NPropertyPage page = manager.CommandManager.PropertyPage;
					form.Controls.Add(page);
					form.Show();

					NListBox categories = Find<NListBox>(page, "m_lbRanges");
					NListBox commands = Find<NListBox>(page, "m_lbContexts");
					// The ranges are listed first, then an All Commands entry; the first entry
					// starts out selected.
					Assert.Equal(new[] { "File", "All Commands" }, Texts(categories));
					Assert.Equal(new[] { "Open" }, Texts(commands));

					categories.SelectedIndex = 1;
					Assert.Equal(new[] { "Open", "Copy" }, Texts(commands));
				}
			}
		}

		[Fact]
		public void ToolbarsPageHidesOnlyToolbarsThatMayBeHidden()
		{
			using (Form host = new Form())
			using (Form form = new Form())
			{
				// The manager is attached to the host form, and the host is shown so its toolbars
				// are live.
				NCommandBarsManager manager = new NCommandBarsManager(host);
				NDockingToolbar standard = new NDockingToolbar();
				standard.Text = "Standard";
				NDockingToolbar fixedBar = new NDockingToolbar();
				fixedBar.Text = "Fixed";
				fixedBar.AllowHide = false;
				manager.Toolbars.Add(standard);
				manager.Toolbars.Add(fixedBar);
				host.Show();

				NPropertyPage page = manager.Toolbars.PropertyPage;
				form.Controls.Add(page);
				form.Show();
				NListBox list = Find<NListBox>(page, "m_ItemsList");
				// Each list item wraps a toolbar in its Item property.
				NListBoxItem fixedItem = list.Items.Cast<NListBoxItem>().Single(i => i.Item == fixedBar);
				NListBoxItem standardItem = list.Items.Cast<NListBoxItem>().Single(i => i.Item == standard);
				Assert.True(standardItem.Checked);

				standardItem.Checked = false;
				Assert.False(standard.Visible);

				// Unchecking a toolbar whose AllowHide is false is undone: the item stays checked
				// and the bar stays visible.
				fixedItem.Checked = false;
				Assert.True(fixedItem.Checked);
				Assert.True(fixedBar.Visible);
				manager.Dispose();
			}
		}

		static System.Collections.Generic.IEnumerable<Control> All(Control parent)
		{
			// Depth-first walk: each child is followed by all of its descendants, and the parent
			// itself is left out.
			return parent.Controls.Cast<Control>().SelectMany(c => new[] { c }.Concat(All(c)));
		}

		static string[] Texts(ListBox list)
		{
			return list.Items.Cast<object>().Select(i => i.ToString()).ToArray();
		}

		[Fact]
		public void ShortcutEditorFindsAndRemovesAClashingShortcut()
		{
			using (NCommandBarsManager manager = new NCommandBarsManager())
			using (Timer dialog = new Timer())
			{
				// Open starts with Ctrl+O and Save with Ctrl+S, so typing Ctrl+S while editing
				// Open clashes with Save.
				NCommandContext open = NCommandContext.CreateContext("Open", 10, null, -1, -1, new NShortcut(Keys.O, Keys.Control), false);
				NCommandContext save = NCommandContext.CreateContext("Save", 11, null, -1, -1, new NShortcut(Keys.S, Keys.Control), false);
				manager.Contexts.Add(open);
				manager.Contexts.Add(save);
				string assignedTo = null;

				// in the dialog: type Ctrl+S, remove it from Save, then OK
				dialog.Interval = 50;
				dialog.Tick += delegate
				{
					Form form = Application.OpenForms.Cast<Form>().FirstOrDefault(f => f.GetType().Name == "TemplateForm");
					if (form == null)
						return;
					dialog.Stop();
					TextBox keys = All(form).OfType<TextBox>().Single(t => t.GetType().Name == "NShortcutTextBox");
					// OnKeyDown is protected on Control, so it is invoked by reflection to feed
					// the key press to the shortcut box.
					typeof(Control).GetMethod("OnKeyDown", BindingFlags.Instance | BindingFlags.NonPublic)
						.Invoke(keys, new object[] { new KeyEventArgs(Keys.S | Keys.Control) });
					// The assigned-to box names the context that already holds the typed shortcut;
					// it is read before Remove clears it.
					assignedTo = Find<TextBox>(form, "m_AssignedTo").Text;
					Find<NButton>(form, "m_Remove").PerformClick();
					All(form).OfType<Button>().First(b => b.Text == "OK").PerformClick();
				};
				dialog.Start();
				// EditValue runs the modal dialog and returns its result after OK; the context
				// passes Open as the edited instance.
				NShortcut result = (NShortcut)new NShortcutVisualEditor().EditValue(new EditContext(open), null, open.Shortcut);

				Assert.Equal("Context: Save", assignedTo);
				// Remove cleared Save's shortcut, while Open keeps Ctrl+O and only the returned
				// value carries Ctrl+S.
				Assert.True(save.Shortcut.IsEmpty());
				Assert.Equal(new NShortcut(Keys.S, Keys.Control), result);
				Assert.Equal(new NShortcut(Keys.O, Keys.Control), open.Shortcut);
			}
		}

		/// <summary>
		/// Minimal descriptor context: only Instance carries data, there is no container, property
		/// or service, and OnComponentChanging always allows the change.
		/// </summary>
		class EditContext : System.ComponentModel.ITypeDescriptorContext
		{
			public EditContext(object instance)
			{
				Instance = instance;
			}

			public object Instance { get; private set; }
			public System.ComponentModel.IContainer Container { get { return null; } }
			public System.ComponentModel.PropertyDescriptor PropertyDescriptor { get { return null; } }
			public bool OnComponentChanging() { return true; }
			public void OnComponentChanged() { }
			public object GetService(Type serviceType) { return null; }
		}

		[Fact]
		public void CustomizeFormListsTheToolbarsAndEndsCustomizingWhenClosed()
		{
			using (Form host = new Form())
			{
				NCommandBarsManager manager = new NCommandBarsManager(host);
				NDockingToolbar standard = new NDockingToolbar();
				standard.Text = "Standard";
				manager.Toolbars.Add(standard);
				host.Show();

				// ShowEditor returns while the editor stays open, since the editor is a form owned
				// by the host, and it sets the static Customizing flag.
				manager.ShowEditor();
				Assert.True(NCommandBarsManager.Customizing);
				Form editor = host.OwnedForms.Single();
				NListBox toolbars = Find<NListBox>(editor, "m_ItemsList");
				Assert.Equal(new[] { "Standard" }, Texts(toolbars));

				// a second call while customising opens nothing
				manager.ShowEditor();
				Assert.Single(host.OwnedForms);

				// the Close button sits on the dialog and closes it
				Button close = (Button)editor.CancelButton;
				// The Close button's bounds are mapped from screen to editor client coordinates to
				// check that it lies inside the client area.
				Assert.True(editor.ClientRectangle.Contains(editor.RectangleToClient(close.RectangleToScreen(close.ClientRectangle))));
				// Closing the editor ends customizing, and the toolbar no longer accepts drops.
				close.PerformClick();
				Assert.False(NCommandBarsManager.Customizing);
				Assert.False(standard.AllowDrop);
				manager.Dispose();
			}
		}
	}
}

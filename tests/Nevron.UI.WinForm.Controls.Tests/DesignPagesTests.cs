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
				NPropertyPage page = command.PropertyPage;
				form.Controls.Add(page);
				form.Show();

				NTextBox text = Find<NTextBox>(page, "textBox");
				NButton setText = Find<NButton>(page, "setTextButton");
				Assert.Equal("Open", text.Text);
				Assert.True(Find<NCheckBox>(page, "beginGroupCheckBox").Checked);
				Assert.False(setText.Enabled);

				text.Text = "Close";
				Assert.True(setText.Enabled);
				Assert.Same(setText, form.AcceptButton);
				setText.PerformClick();
				Assert.Equal("Close", command.Properties.Text);
				Assert.False(setText.Enabled);

				Find<NCheckBox>(page, "selectableCheckBox").Checked = !command.Properties.Selectable;
				Find<NCheckBox>(page, "beginGroupCheckBox").Checked = false;
				Assert.False(command.Properties.BeginGroup);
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
				Assert.Equal((int)MenuAnimation.Slide, animation.SelectedIndex);

				animation.SelectedIndex = (int)MenuAnimation.Unfold;
				Find<NNumericUpDown>(page, "m_DropDownDelayNumeric").Value = 500;
				Assert.Equal(MenuAnimation.Unfold, options.Animation);
				Assert.Equal(500, options.DropDownDelay);

				page.SetDefaults();
				Assert.Equal(MenuAnimation.Fade, options.Animation);
				Assert.Equal((int)MenuAnimation.Fade, animation.SelectedIndex);
			}
		}

		[Fact]
		public void ShortcutPageTakesTheTypedKeysAndAssignsThem()
		{
			NShortcut shortcut = new NShortcut(Keys.A, Keys.Control);
			NPropertyPage page = shortcut.PropertyPage;
			TextBox keys = page.Controls.OfType<TextBox>().Single(t => t.Name != "m_AssignedTo");
			Assert.Equal("Ctrl+A", keys.Text);

			// Ctrl+Shift+B typed into the shortcut box
			typeof(Control).GetMethod("OnKeyDown", BindingFlags.Instance | BindingFlags.NonPublic)
				.Invoke(keys, new object[] { new KeyEventArgs(Keys.B | Keys.Control | Keys.Shift) });
			Assert.Equal("Ctrl+Shift+B", keys.Text);
			Assert.Equal(Keys.A, shortcut.Key);

			// OK in the dialog assigns, as the Assign button does
			page.OnEditCommited();
			Assert.Equal(Keys.B, shortcut.Key);
			Assert.Equal(Keys.Control | Keys.Shift, shortcut.Modifiers);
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
				manager.Contexts.Add(NCommandContext.CreateContext("Open", 10, null, -1, 1, null, false));
				manager.Contexts.Add(NCommandContext.CreateContext("Copy", 20, null, -1, -1, null, false));

				using (Form form = new Form())
				{
					NPropertyPage page = manager.CommandManager.PropertyPage;
					form.Controls.Add(page);
					form.Show();

					NListBox categories = Find<NListBox>(page, "m_lbRanges");
					NListBox commands = Find<NListBox>(page, "m_lbContexts");
					Assert.Equal(new[] { "File", "All Commands" }, Texts(categories));
					Assert.Equal(new[] { "Open" }, Texts(commands));

					categories.SelectedIndex = 1;
					Assert.Equal(new[] { "Open", "Copy" }, Texts(commands));
				}
			}
		}

		static string[] Texts(ListBox list)
		{
			return list.Items.Cast<object>().Select(i => i.ToString()).ToArray();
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

				manager.ShowEditor();
				Assert.True(NCommandBarsManager.Customizing);
				Form editor = host.OwnedForms.Single();
				NListBox toolbars = Find<NListBox>(editor, "m_ItemsList");
				Assert.Equal(new[] { "Standard" }, Texts(toolbars));

				// a second call while customising opens nothing
				manager.ShowEditor();
				Assert.Single(host.OwnedForms);

				editor.Close();
				Assert.False(NCommandBarsManager.Customizing);
				Assert.False(standard.AllowDrop);
				manager.Dispose();
			}
		}
	}
}

using System;
using System.Drawing;
using System.Windows.Forms;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// A dialog that asks for a toolbar's name: the name box, the rows a derived dialog adds below it (extraHeight
	/// pixels), then OK, which calls OnOk, and Cancel.
	/// </summary>
	internal abstract class ToolbarNameForm : Form
	{
		internal ToolbarNameForm(string text, string name, int extraHeight)
		{
			Text = text;
			FormBorderStyle = FormBorderStyle.FixedDialog;
			StartPosition = FormStartPosition.CenterParent;
			MinimizeBox = MaximizeBox = ShowInTaskbar = false;
			ClientSize = new Size(260, 92 + extraHeight);

			Label label = new Label();
			label.Text = "Toolbar &name:";
			label.SetBounds(8, 8, 244, 16);
			m_NameTextBox = new NTextBox();
			m_NameTextBox.SetBounds(8, 26, 244, 20);
			m_NameTextBox.Text = name;

			m_OkButton = new Button();
			m_OkButton.Text = "OK";
			m_OkButton.SetBounds(96, 60 + extraHeight, 75, 24);
			m_OkButton.Click += new EventHandler(OnOkClick);
			Button cancel = new Button();
			cancel.Text = "Cancel";
			cancel.DialogResult = DialogResult.Cancel;
			cancel.SetBounds(177, 60 + extraHeight, 75, 24);

			Controls.AddRange(new Control[] { label, m_NameTextBox, m_OkButton, cancel });
			AcceptButton = m_OkButton;
			CancelButton = cancel;
		}

		void OnOkClick(object sender, EventArgs e)
		{
			OnOk();
		}

		protected abstract void OnOk();

		internal NTextBox m_NameTextBox;
		internal Button m_OkButton;
	}

	/// <summary>
	/// Asks for the name of a new toolbar and, on OK, adds the toolbar to the collection.
	/// </summary>
	internal class NewToolbarForm : ToolbarNameForm
	{
		internal NewToolbarForm(NDockingToolbarCollection collection) : base("New Toolbar", "Custom " + (collection.Count + 1), 0)
		{
			m_Collection = collection;
			m_NameTextBox.TextChanged += new EventHandler(OnNameChanged);
		}

		void OnNameChanged(object sender, EventArgs e)
		{
			m_OkButton.Enabled = m_NameTextBox.Text.Trim().Length > 0;
		}

		protected override void OnOk()
		{
			NDockingToolbar toolbar = new NDockingToolbar();
			toolbar.Text = m_NameTextBox.Text.Trim();
			m_Collection.Add(toolbar);
			DialogResult = DialogResult.OK;
		}

		internal NDockingToolbarCollection m_Collection;
	}
}

using System;
using System.Drawing;
using System.Windows.Forms;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// Asks for the name of a new toolbar and, on OK, adds the toolbar to the collection.
	/// </summary>
	internal class NewToolbarForm : Form
	{
		internal NewToolbarForm(NDockingToolbarCollection collection)
		{
			m_Collection = collection;
			Text = "New Toolbar";
			FormBorderStyle = FormBorderStyle.FixedDialog;
			StartPosition = FormStartPosition.CenterParent;
			MinimizeBox = MaximizeBox = ShowInTaskbar = false;
			ClientSize = new Size(260, 92);

			Label label = new Label();
			label.Text = "Toolbar &name:";
			label.SetBounds(8, 8, 244, 16);
			m_NameTextBox = new NTextBox();
			m_NameTextBox.SetBounds(8, 26, 244, 20);
			m_NameTextBox.Text = "Custom " + (collection.Count + 1);
			m_NameTextBox.TextChanged += new EventHandler(OnNameChanged);

			m_OkButton = new Button();
			m_OkButton.Text = "OK";
			m_OkButton.SetBounds(96, 60, 75, 24);
			m_OkButton.Click += new EventHandler(OnOkClick);
			Button cancel = new Button();
			cancel.Text = "Cancel";
			cancel.DialogResult = DialogResult.Cancel;
			cancel.SetBounds(177, 60, 75, 24);

			Controls.AddRange(new Control[] { label, m_NameTextBox, m_OkButton, cancel });
			AcceptButton = m_OkButton;
			CancelButton = cancel;
		}

		void OnNameChanged(object sender, EventArgs e)
		{
			m_OkButton.Enabled = m_NameTextBox.Text.Trim().Length > 0;
		}

		void OnOkClick(object sender, EventArgs e)
		{
			NDockingToolbar toolbar = new NDockingToolbar();
			toolbar.Text = m_NameTextBox.Text.Trim();
			m_Collection.Add(toolbar);
			DialogResult = DialogResult.OK;
		}

		internal NDockingToolbarCollection m_Collection;
		internal NTextBox m_NameTextBox;
		internal Button m_OkButton;
	}
}

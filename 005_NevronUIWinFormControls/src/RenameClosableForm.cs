using System;
using System.Drawing;
using System.Windows.Forms;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// Renames a toolbar; for a docking toolbar it also sets whether the user may close (hide) it.
	/// </summary>
	internal class RenameClosableForm : Form
	{
		internal RenameClosableForm(NToolbar toolbar)
		{
			m_Toolbar = toolbar;
			NDockingToolbar docking = toolbar as NDockingToolbar;
			Text = "Rename Toolbar";
			FormBorderStyle = FormBorderStyle.FixedDialog;
			StartPosition = FormStartPosition.CenterParent;
			MinimizeBox = MaximizeBox = ShowInTaskbar = false;
			ClientSize = new Size(260, 116);

			Label label = new Label();
			label.Text = "Toolbar &name:";
			label.SetBounds(8, 8, 244, 16);
			m_NameTextBox = new NTextBox();
			m_NameTextBox.SetBounds(8, 26, 244, 20);
			m_NameTextBox.Text = toolbar.Text;
			m_ClosableCheckBox = new CheckBox();
			m_ClosableCheckBox.Text = "&Closable";
			m_ClosableCheckBox.SetBounds(8, 52, 244, 20);
			m_ClosableCheckBox.Enabled = docking != null;
			m_ClosableCheckBox.Checked = docking == null || docking.AllowHide;

			Button ok = new Button();
			ok.Text = "OK";
			ok.SetBounds(96, 84, 75, 24);
			ok.Click += new EventHandler(OnOkClick);
			Button cancel = new Button();
			cancel.Text = "Cancel";
			cancel.DialogResult = DialogResult.Cancel;
			cancel.SetBounds(177, 84, 75, 24);

			Controls.AddRange(new Control[] { label, m_NameTextBox, m_ClosableCheckBox, ok, cancel });
			AcceptButton = ok;
			CancelButton = cancel;
		}

		void OnOkClick(object sender, EventArgs e)
		{
			if (m_NameTextBox.Text.Trim().Length == 0)
				return;
			m_Toolbar.Text = m_NameTextBox.Text.Trim();
			NDockingToolbar docking = m_Toolbar as NDockingToolbar;
			if (docking != null)
				docking.AllowHide = m_ClosableCheckBox.Checked;
			DialogResult = DialogResult.OK;
		}

		internal NToolbar m_Toolbar;
		internal NTextBox m_NameTextBox;
		internal CheckBox m_ClosableCheckBox;
	}
}

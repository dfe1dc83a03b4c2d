/*
 * Opens with the toolbar's current text in the name box and a Closable check box in the extra 24
 * pixels below it. OK with a blank name changes nothing and leaves the dialog open. Otherwise the
 * trimmed name, and for a docking toolbar the check box state, are copied back before DialogResult
 * closes it.
 */
using System;
using System.Windows.Forms;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// Renames a toolbar; for a docking toolbar it also sets whether the user may close (hide) it.
	/// </summary>
	internal class RenameClosableForm : ToolbarNameForm
	{
		internal RenameClosableForm(NToolbar toolbar) : base("Rename Toolbar", toolbar.Text, 24)
		{
			m_Toolbar = toolbar;
			NDockingToolbar docking = toolbar as NDockingToolbar;
			m_ClosableCheckBox = new CheckBox();
			m_ClosableCheckBox.Text = "&Closable";
			m_ClosableCheckBox.SetBounds(8, 52, 244, 20);
			m_ClosableCheckBox.Enabled = docking != null;
			// A toolbar that is not an NDockingToolbar gets a disabled, checked box, and OnOk
			// never reads it for such a toolbar.
			m_ClosableCheckBox.Checked = docking == null || docking.AllowHide;
			Controls.Add(m_ClosableCheckBox);
		}

		protected override void OnOk()
		{
			// The OK button has no DialogResult of its own, so returning here keeps the form open.
			if (m_NameTextBox.Text.Trim().Length == 0)
				return;
			m_Toolbar.Text = m_NameTextBox.Text.Trim();
			NDockingToolbar docking = m_Toolbar as NDockingToolbar;
			if (docking != null)
				docking.AllowHide = m_ClosableCheckBox.Checked;
			DialogResult = DialogResult.OK;
		}

		internal NToolbar m_Toolbar;
		internal CheckBox m_ClosableCheckBox;
	}
}

/*
 * Builds a fixed-size modal dialog around one property page, with a strip of three buttons at the
 * bottom right. OK and Cancel close the dialog through their DialogResult values, and OK also
 * calls the page's commit hook. Defaults has no DialogResult, so the dialog stays open while the
 * page resets itself.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// The dialog that hosts a property page: OK commits it (OnEditCommited), Cancel drops the edits, Defaults
	/// resets the page (SetDefaults).
	/// </summary>
	internal class NControlBorderEditorForm : Form
	{
		internal NControlBorderEditorForm(NPropertyPage page)
		{
			m_Page = page;
			Text = page.Description;
			FormBorderStyle = FormBorderStyle.FixedDialog;
			StartPosition = FormStartPosition.CenterParent;
			MinimizeBox = MaximizeBox = ShowInTaskbar = false;

			Panel buttons = new Panel();
			buttons.Dock = DockStyle.Bottom;
			buttons.Height = 36;
			Button ok = AddButton(buttons, "OK", DialogResult.OK, 2);
			Button cancel = AddButton(buttons, "Cancel", DialogResult.Cancel, 1);
			Button defaults = AddButton(buttons, "Defaults", DialogResult.None, 0);
			defaults.Click += new EventHandler(OnDefaults);
			ok.Click += new EventHandler(OnOK);
			AcceptButton = ok;
			CancelButton = cancel;

			page.Dock = DockStyle.Fill;
			// The width is at least 260 so that the three buttons fit, since they span 3 * 81 =
			// 243 pixels.
			ClientSize = new Size(Math.Max(page.Width, 260), page.Height + buttons.Height);
			// The page is added before the strip so that the strip is docked first and the filling
			// page takes only the area above it.
			Controls.Add(page);
			Controls.Add(buttons);
		}

		static Button AddButton(Panel panel, string text, DialogResult result, int slot)
		{
			Button b = new Button();
			b.Text = text;
			b.DialogResult = result;
			b.Size = new Size(75, 24);
			b.Anchor = AnchorStyles.Top | AnchorStyles.Right;
			// Each slot is 81 pixels wide (a 75-pixel button plus a 6-pixel gap): slot 2 sits at
			// width - 81 and slot 0 at width - 243. The Right anchor keeps these distances when
			// docking later resizes the panel.
			b.Location = new Point(panel.Width - (3 - slot) * 81, 6);
			panel.Controls.Add(b);
			return b;
		}

		void OnDefaults(object sender, EventArgs e)
		{
			m_Page.SetDefaults();
		}

		void OnOK(object sender, EventArgs e)
		{
			m_Page.OnEditCommited();
		}

		readonly NPropertyPage m_Page;
	}
}

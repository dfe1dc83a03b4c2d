using System;
using System.Drawing;
using System.Windows.Forms;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// The drop-down window of NComboBox and NControlDropDownButton: a borderless window that shows one control
	/// under another and hides itself when it loses activation.
	/// </summary>
	internal class NPopupForm : Form
	{
		internal NPopupForm(Control content)
		{
			FormBorderStyle = FormBorderStyle.None;
			ShowInTaskbar = false;
			StartPosition = FormStartPosition.Manual;
			content.Dock = DockStyle.Fill;
			Controls.Add(content);
		}

		/// <summary>
		/// Shows the window of the given size under the anchor control, owned by the anchor's form.
		/// </summary>
		internal void ShowUnder(Control anchor, Size size)
		{
			Bounds = new Rectangle(anchor.PointToScreen(new Point(0, anchor.Height)), size);
			Show(anchor.FindForm());
			Activate();
		}

		protected override void OnDeactivate(EventArgs e)
		{
			base.OnDeactivate(e);
			Hide();
		}
	}
}

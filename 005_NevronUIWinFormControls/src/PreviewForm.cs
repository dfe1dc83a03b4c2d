using System;
using System.Drawing;
using System.Windows.Forms;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// Design-time preview of a context menu: a right click in the form shows the menu there.
	/// </summary>
	internal class PreviewForm : Form
	{
		internal PreviewForm(NContextMenu menu)
		{
			m_Menu = menu;
			Text = "Preview";
			StartPosition = FormStartPosition.CenterParent;
			MinimizeBox = MaximizeBox = ShowInTaskbar = false;
			ClientSize = new Size(320, 200);

			Label hint = new Label();
			hint.Dock = DockStyle.Fill;
			hint.TextAlign = ContentAlignment.MiddleCenter;
			hint.Text = "Right-click to preview the menu.";
			hint.MouseUp += new MouseEventHandler(OnHintMouseUp);
			Controls.Add(hint);
		}

		void OnHintMouseUp(object sender, MouseEventArgs e)
		{
			if (e.Button == MouseButtons.Right)
				m_Menu.Show(((Control)sender).PointToScreen(new Point(e.X, e.Y)));
		}

		internal NContextMenu m_Menu;
	}
}

using System;
using System.Drawing;
using System.Windows.Forms;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// The drop-down window of NComboBox and NControlDropDownButton: a borderless window that shows one control
	/// under another and hides itself when it loses activation, on Escape and Enter, on a click outside it (and
	/// the windows it owns) and when its owner hides.
	/// </summary>
	internal class NPopupForm : Form, IMessageFilter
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
			m_Anchor = anchor;
			Form owner = anchor.FindForm();
			owner.VisibleChanged -= new EventHandler(OnOwnerVisibleChanged);
			owner.VisibleChanged += new EventHandler(OnOwnerVisibleChanged);
			Bounds = new Rectangle(anchor.PointToScreen(new Point(0, anchor.Height)), size);
			Show(owner);
			Activate();
		}

		protected override void OnDeactivate(EventArgs e)
		{
			base.OnDeactivate(e);
			Hide();
		}

		/// <summary>
		/// Escape and Enter that the shown control doesn't take close the window.
		/// </summary>
		protected override bool ProcessDialogKey(Keys keyData)
		{
			if (keyData != Keys.Escape && keyData != Keys.Enter)
				return base.ProcessDialogKey(keyData);
			Hide();
			return true;
		}

		/// <summary>
		/// The filter watches the clicks while the window shows; once hidden, the control it drops from takes
		/// the keys again.
		/// </summary>
		protected override void OnVisibleChanged(EventArgs e)
		{
			if (Visible)
				Application.AddMessageFilter(this);
			else
			{
				Application.RemoveMessageFilter(this);
				if (m_Anchor != null)
					m_Anchor.Focus();
			}
			base.OnVisibleChanged(e);
		}

		void OnOwnerVisibleChanged(object sender, EventArgs e)
		{
			if (!((Form)sender).Visible)
				Hide();
		}

		/// <summary>
		/// A mouse button pressed outside the window and the windows it owns closes it. The press is let through,
		/// but on the control the window drops from, which would open it again.
		/// </summary>
		public bool PreFilterMessage(ref Message m)
		{
			// WM_LBUTTONDOWN, WM_RBUTTONDOWN, WM_MBUTTONDOWN and their non-client twins
			if (m.Msg != 0x0201 && m.Msg != 0x0204 && m.Msg != 0x0207 && m.Msg != 0x00A1 && m.Msg != 0x00A4 && m.Msg != 0x00A7)
				return false;
			Control target = Control.FromHandle(m.HWnd);
			for (Form form = target == null ? null : target.FindForm(); form != null; form = form.Owner)
			{
				if (form == this)
					return false;
			}
			Hide();
			return target == m_Anchor;
		}

		Control m_Anchor;
	}
}

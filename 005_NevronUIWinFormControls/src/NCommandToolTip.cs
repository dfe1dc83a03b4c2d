using System;
using System.Drawing;
using System.Windows.Forms;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// A tooltip window shown over a command's owner; any mouse button, or the pointer leaving the
	/// owner, removes it (through NCommandToolTipHook).
	/// </summary>
	internal class NCommandToolTip : Form
	{
		internal NCommandToolTip(Control parent)
		{
			m_Parent = parent;
			FormBorderStyle = FormBorderStyle.None;
			ShowInTaskbar = false;
			StartPosition = FormStartPosition.Manual;
			BackColor = SystemColors.Info;
			ForeColor = SystemColors.InfoText;
			m_Hook = new NCommandToolTipHook(this);
		}

		protected override bool ShowWithoutActivation
		{
			get { return true; }
		}

		/// <summary>
		/// Shows the text at the screen point and starts watching the mouse.
		/// </summary>
		internal void ShowTooltip(string text, Point location)
		{
			Text = text;
			Size size = TextRenderer.MeasureText(text, Font);
			Bounds = new Rectangle(location, new Size(size.Width + 6, size.Height + 4));
			Show();
			m_Hook.MouseHook();
		}

		/// <summary>
		/// Hides the tooltip and stops watching the mouse.
		/// </summary>
		internal void RemoveTooltip()
		{
			m_Hook.MouseUnhook();
			if (!m_bDisposed)
				Hide();
		}

		protected override void OnPaint(PaintEventArgs e)
		{
			Rectangle r = ClientRectangle;
			r.Width--;
			r.Height--;
			e.Graphics.DrawRectangle(SystemPens.InfoText, r);
			TextRenderer.DrawText(e.Graphics, Text, Font, ClientRectangle, ForeColor, TextFormatFlags.HorizontalCenter | TextFormatFlags.VerticalCenter);
		}

		protected override void Dispose(bool disposing)
		{
			m_bDisposed = true;
			if (disposing)
				m_Hook.Dispose();
			base.Dispose(disposing);
		}

		internal Control m_Parent;
		internal bool m_bDisposed;
		internal NCommandToolTipHook m_Hook;
	}
}

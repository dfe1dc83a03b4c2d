using System;
using System.Drawing;
using System.Windows.Forms;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// The borderless tool window that hosts a floating NDockingToolbar; it is owned by the
	/// manager's form and sized to the toolbar plus a one pixel frame.
	/// </summary>
	internal class FloatingForm : Form
	{
		#region Construction

		internal FloatingForm(Form owner, NDockingToolbar tb)
		{
			m_Toolbar = tb;

			FormBorderStyle = FormBorderStyle.None;
			ShowInTaskbar = false;
			StartPosition = FormStartPosition.Manual;
			Text = tb.Text;
			if(owner != null)
				Owner = owner;

			tb.Location = new Point(BorderWidth, BorderWidth);
			Controls.Add(tb);
		}

		#endregion

		#region Methods

		internal void Show(Point pt)
		{
			Location = pt;
			SetSize();
			Show();
		}

		internal void SetSize()
		{
			ClientSize = new Size(m_Toolbar.Width + 2 * BorderWidth, m_Toolbar.Height + 2 * BorderWidth);
		}

		#endregion

		#region Overrides

		protected override bool ShowWithoutActivation
		{
			get { return true; }
		}

		protected override void OnPaint(PaintEventArgs e)
		{
			base.OnPaint(e);
			using(Pen pen = new Pen(m_Toolbar.m_Renderer.m_Palette.m_ColorTable.m_ControlBorder.Color))
				e.Graphics.DrawRectangle(pen, 0, 0, Width - 1, Height - 1);
		}

		#endregion

		#region Fields

		private const int BorderWidth = 1;
		internal NDockingToolbar m_Toolbar;

		#endregion
	}
}

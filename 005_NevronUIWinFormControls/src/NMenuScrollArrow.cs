using System;
using System.Drawing;
using System.Windows.Forms;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// One of the two scroll arrows of a menu window taller than the screen. While the pointer rests
	/// on an enabled arrow, a timer moves the commands of the menu one step towards it.
	/// </summary>
	[System.ComponentModel.ToolboxItem(false)]
	internal class NMenuScrollArrow : Control
	{
		#region Constructors
		internal NMenuScrollArrow(NMenuWindow menu, Direction direction)
		{
			m_Menu = menu;
			m_Direction = direction;
			SetStyle(ControlStyles.UserPaint | ControlStyles.AllPaintingInWmPaint | ControlStyles.DoubleBuffer, true);
			SetStyle(ControlStyles.Selectable, false);

			m_Timer = new Timer();
			m_Timer.Interval = ScrollInterval;
			m_Timer.Tick += new EventHandler(OnTimer);
		}
		#endregion

		#region Constants
		internal const int ScrollStep = 8;
		internal const int ScrollInterval = 50;
		#endregion

		#region Fields
		internal NMenuWindow m_Menu;
		internal Direction m_Direction;
		internal Timer m_Timer;
		#endregion

		#region Overrides
		protected override void Dispose(bool disposing)
		{
			if(disposing)
				m_Timer.Dispose();
			base.Dispose(disposing);
		}
		protected override void OnPaint(PaintEventArgs e)
		{
			e.Graphics.Clear(m_Menu.BackColor);
			Color color = Enabled ? m_Menu.ForeColor : SystemColors.GrayText;
			NUIRenderer.DrawArrow(e.Graphics, ClientRectangle, m_Direction, color);
		}
		protected override void OnMouseEnter(EventArgs e)
		{
			base.OnMouseEnter(e);
			m_Timer.Start();
		}
		protected override void OnMouseLeave(EventArgs e)
		{
			base.OnMouseLeave(e);
			m_Timer.Stop();
		}
		protected override void OnEnabledChanged(EventArgs e)
		{
			base.OnEnabledChanged(e);
			if(!Enabled)
				m_Timer.Stop();
			Invalidate();
		}
		#endregion

		#region Methods
		/// <summary>
		/// Moves the commands one step; the up arrow moves them down and the down arrow up.
		/// </summary>
		internal void Scroll()
		{
			if(!Enabled)
				return;
			m_Menu.MoveForScrolling(m_Direction == Direction.Top ? ScrollStep : -ScrollStep);
			m_Menu.Invalidate();
		}
		private void OnTimer(object sender, EventArgs e)
		{
			Scroll();
		}
		#endregion
	}
}

using System;
using System.Drawing;
using System.Windows.Forms;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// The mechanism behind NTooltip: after the show delay (m_Timer) the text pops up under the cursor if the
	/// cursor is still over the control; a delayed removal waits for the hide delay (m_HideTimer).
	/// </summary>
	internal class SmartTooltip : IDisposable
	{
		internal SmartTooltip(NTooltip owner)
		{
			m_Owner = owner;
			m_ToolTip = new ToolTip();
			m_Timer = new Timer();
			m_Timer.Tick += new EventHandler(OnShowTimer);
			m_HideTimer = new Timer();
			m_HideTimer.Tick += new EventHandler(OnHideTimer);
		}

		/// <summary>
		/// True while a tooltip of any NTooltip is shown.
		/// </summary>
		internal static bool Displaying
		{
			get { return s_Displaying > 0; }
		}

		internal void SetTooltip(Control c, string text)
		{
			RemoveTooltip();
			m_Control = c;
			m_sText = text;
			if (c != null && !string.IsNullOrEmpty(text))
				m_Timer.Start();
		}

		internal void RemoveTooltip()
		{
			m_Timer.Stop();
			m_HideTimer.Stop();
			if (!m_bVisible)
				return;
			m_bVisible = false;
			s_Displaying--;
			if (m_Control != null && !m_Control.IsDisposed)
				m_ToolTip.Hide(m_Control);
		}

		internal void RemoveTooltip(bool delay)
		{
			if (delay && m_bVisible)
				m_HideTimer.Start();
			else
				RemoveTooltip();
		}

		void OnShowTimer(object sender, EventArgs e)
		{
			m_Timer.Stop();
			if (m_Control == null || m_Control.IsDisposed || !m_Control.Visible || m_bVisible)
				return;
			Point pt = m_Control.PointToClient(Control.MousePosition);
			if (!m_Control.ClientRectangle.Contains(pt))
				return;

			m_bVisible = true;
			s_Displaying++;
			m_ToolTip.Show(m_sText, m_Control, pt.X, pt.Y + 20);
		}

		void OnHideTimer(object sender, EventArgs e)
		{
			RemoveTooltip();
		}

		public void Dispose()
		{
			RemoveTooltip();
			m_Timer.Dispose();
			m_HideTimer.Dispose();
			m_ToolTip.Dispose();
		}

		internal NTooltip m_Owner;
		internal Control m_Control;
		internal string m_sText;
		internal bool m_bVisible;
		internal Timer m_Timer;
		internal Timer m_HideTimer;
		readonly ToolTip m_ToolTip;
		static int s_Displaying;
	}
}

using System;
using System.Drawing;
using System.Windows.Forms;
using Nevron.Utility;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// The drop shadow of a menu window: a non-activating popup under the right and bottom edges of
	/// its owner, filled with the global menu shadow colour.
	/// </summary>
	internal class ShadowWindow : Control
	{
		#region Constructors
		internal ShadowWindow(Control owner)
		{
			m_Owner = owner;
			SetStyle(ControlStyles.UserPaint | ControlStyles.AllPaintingInWmPaint, true);
		}
		#endregion

		#region Fields
		internal Control m_Owner;
		#endregion

		#region Overrides
		protected override CreateParams CreateParams
		{
			get
			{
				CreateParams create = base.CreateParams;
				create.Style = unchecked((int)NUser32.WS_POPUP);
				create.ExStyle = NUser32.WS_EX_TOPMOST | NUser32.WS_EX_TOOLWINDOW | NUser32.WS_EX_TRANSPARENT;
				return create;
			}
		}
		protected override void WndProc(ref Message m)
		{
			if(m.Msg == NUser32.WM_MOUSEACTIVATE)
			{
				m.Result = (IntPtr)NUser32.MA_NOACTIVATE;
				return;
			}
			base.WndProc(ref m);
		}
		protected override void OnPaint(PaintEventArgs e)
		{
			using(SolidBrush brush = new SolidBrush(NUIManager.m_MenuOptions.m_ShadowColor))
				e.Graphics.FillRectangle(brush, ClientRectangle);
		}
		#endregion

		#region Methods
		/// <summary>
		/// Places the shadow at the owner's bounds moved by the global shadow offset, cuts away the
		/// part the owner covers and shows it without activation.
		/// </summary>
		internal void ShowWindow()
		{
			int offset = NUIManager.m_MenuOptions.m_ShadowOffset;
			Rectangle owner = m_Owner.RectangleToScreen(m_Owner.ClientRectangle);
			Bounds = new Rectangle(owner.X + offset, owner.Y + offset, owner.Width, owner.Height);

			Region region = new Region(new Rectangle(0, 0, owner.Width, owner.Height));
			region.Exclude(new Rectangle(-offset, -offset, owner.Width, owner.Height));
			Region = region;

			NUser32.ShowWindow(Handle, NUser32.SW_SHOWNOACTIVATE);
		}
		#endregion
	}
}

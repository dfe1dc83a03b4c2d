namespace Nevron.UI.WinForm.Controls
{
	public partial class NWaitingBar
	{
		/// <summary>
		/// Refreshes the render info from the control before painting: its handle, border, client area and
		/// properties.
		/// </summary>
		protected virtual void UpdateRenderInfo()
		{
			m_RenderInfo.Update(this);
			m_RenderInfo.m_ControlRect = ClientRectangle;
			m_RenderInfo.m_Props = m_RenderProperties;
		}
	}
}

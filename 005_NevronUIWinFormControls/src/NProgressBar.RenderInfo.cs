namespace Nevron.UI.WinForm.Controls
{
	public partial class NProgressBar
	{
		/// <summary>
		/// Refreshes the render info from the control before painting: its handle, border and client area,
		/// properties and font.
		/// </summary>
		protected virtual void UpdateRenderInfo()
		{
			m_ProgressInfo.Update(this);
			m_ProgressInfo.m_RenderProperties = m_Properties;
			m_ProgressInfo.m_Font = Font;
		}
	}
}

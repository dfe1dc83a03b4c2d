namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// Gives a command parent its tooltip and says how the parent's mouse tool uses it.
	/// </summary>
	internal class TooltipManager
	{
		internal TooltipManager(NCommandParent parent)
		{
			m_Parent = parent;
			m_bShowCommandTooltips = true;
			if (parent.m_TooltipManager == null)
				parent.m_TooltipManager = new NTooltip();
		}

		/// <summary>
		/// True when each command shows its own tooltip; otherwise the parent shows the text of the
		/// last command hovered.
		/// </summary>
		internal bool ShowCommandTooltips
		{
			get { return m_bShowCommandTooltips; }
		}

		internal NCommandParent m_Parent;
		internal bool m_bShowCommandTooltips;
	}
}

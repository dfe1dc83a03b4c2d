using System;
using System.ComponentModel;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// The command a command parent keeps for itself; a reset takes it out before rebuilding the
	/// commands from the default range.
	/// </summary>
	[ToolboxItem(false)]
	[DesignTimeVisible(false)]
	internal class DefaultCommand : NCommand
	{
		internal DefaultCommand()
		{
			m_Properties.m_bCustomizable = false;
			m_bSystemCommand = true;
		}
	}
}

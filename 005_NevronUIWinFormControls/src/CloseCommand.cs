using System;
using System.ComponentModel;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// The close button in the caption of a floating toolbar; its text is the Marlett close glyph
	/// set by the toolbar.
	/// </summary>
	[ToolboxItem(false)]
	[DesignTimeVisible(false)]
	internal class CloseCommand : NCommand
	{
		internal CloseCommand()
		{
			m_Kind = LoadType.Caption;
			m_Properties.m_Style = CommandStyle.Text;
			m_Properties.m_bCustomizable = false;
			m_bSystemCommand = true;
		}
		protected internal override string GetTooltip()
		{
			return "Close";
		}
	}
}

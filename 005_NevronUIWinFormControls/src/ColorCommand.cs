using System;
using System.ComponentModel;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// A command hosting an NColorPane; the first command of a colour menu.
	/// </summary>
	[ToolboxItem(false)]
	[DesignTimeVisible(false)]
	internal class ColorCommand : NControlHostCommand
	{
		internal ColorCommand()
		{
			NColorPane pane = new NColorPane();
			m_iPrefWidth = pane.Width;
			m_iPrefHeight = pane.Height;
			m_Properties.m_bAutoClose = false;
			m_Properties.m_bCustomizable = false;
			SetControl(pane);
		}
	}
}

using System;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// A list of command contexts: each item wraps an NCommandContext and shows its text.
	/// </summary>
	[System.ComponentModel.ToolboxItem(false)]
	internal class NCommandContextListBox : NListBox
	{
		/// <summary>
		/// The context of the selected item, or null.
		/// </summary>
		internal NCommandContext SelectedContext
		{
			get
			{
				NListBoxItem item = SelectedItem as NListBoxItem;
				return item == null ? null : item.m_Tag as NCommandContext;
			}
		}
	}
}

using System;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// The page that edits the menu options of a command's child menu.
	/// </summary>
	internal class ContextMenuEditor : NMenuOptionsPropertyPage
	{
		internal ContextMenuEditor(NMenuOptions options) : base(options)
		{
		}
	}
}

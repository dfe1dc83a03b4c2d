using System;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// The page that edits the global menu options (shadow, animation, drop-down delay).
	/// </summary>
	internal class GlobalMenusEditor : NGlobalMenuOptionsPropertyPage
	{
		internal GlobalMenusEditor(NGlobalMenuOptions options) : base(options)
		{
		}
	}
}

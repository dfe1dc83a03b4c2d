using System;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// The OK/Cancel dialog that hosts an options page (menu options, global menu options, shortcut).
	/// </summary>
	internal class TemplateForm : NControlBorderEditorForm
	{
		internal TemplateForm(NPropertyPage page) : base(page)
		{
		}
	}
}

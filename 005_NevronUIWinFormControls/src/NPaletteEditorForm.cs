using System;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// The OK/Cancel dialog that hosts the palette page.
	/// </summary>
	internal class NPaletteEditorForm : NControlBorderEditorForm
	{
		internal NPaletteEditorForm(NPropertyPage page) : base(page)
		{
		}
	}
}

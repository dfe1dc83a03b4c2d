using System.ComponentModel;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// Designer for NColorPicker; the base applies the design-time licence check.
	/// </summary>
	[EditorBrowsable(EditorBrowsableState.Never)]
	public class NColorPickerDesigner : NCommandControlDesigner
	{
	}
}

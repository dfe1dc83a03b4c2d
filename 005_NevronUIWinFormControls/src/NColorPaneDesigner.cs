using System.ComponentModel;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// Designer for NColorPane; the base applies the design-time licence check.
	/// </summary>
	[EditorBrowsable(EditorBrowsableState.Never)]
	public class NColorPaneDesigner : NCommandControlDesigner
	{
	}
}

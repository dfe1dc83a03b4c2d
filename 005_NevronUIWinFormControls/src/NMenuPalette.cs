using System;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// The palette a menu renderer creates for its menu window.
	/// </summary>
	[Serializable]
	public class NMenuPalette : NUIPalette
	{
		public NMenuPalette()
		{
		}
	}
}

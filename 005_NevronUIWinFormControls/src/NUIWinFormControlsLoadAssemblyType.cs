/*
 * A public class with only an empty constructor; it holds no state.
 */
using System.Drawing.Design;
using System.Windows.Forms;

namespace Nevron.UI.WinForm.Controls
{
	public class NUIWinFormControlsLoadAssemblyType
	{
		public NUIWinFormControlsLoadAssemblyType()
		{
		}
	}
}

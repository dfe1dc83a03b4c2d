/*
 * Re-exposes the base Nevron.Utility.NUtility in this namespace and hides it from editor browsing.
 */
using System.Windows.Forms;
using System.Resources;
using System.ComponentModel;
using System.Runtime.CompilerServices;

namespace  Nevron.UI.WinForm.Controls
{
	[EditorBrowsable(EditorBrowsableState.Never)]
	public class NUtility : Nevron.Utility.NUtility
	{
		public NUtility()
		{}
	}
}

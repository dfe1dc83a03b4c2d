using System.Windows.Forms;
using System.Drawing.Drawing2D;
using System.Security.Permissions;

namespace Nevron.UI.WinForm.Controls
{
	#region Enumerations
	#endregion
}

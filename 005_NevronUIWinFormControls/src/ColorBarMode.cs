using System.Windows.Forms;
using System.Drawing.Drawing2D;
using System.Security.Permissions;
using Nevron.UI.WinForm.Controls;

namespace Nevron.UI.WinForm.Controls
{
	#region ColorChangeStyle
	#endregion

	#region ColorBarMode
	/// <summary>
	/// Describes the color component shown by a color bar.
	/// </summary>
	public enum ColorBarMode
	{
		/// <summary>
		/// Red, Green and Blue are 0 to 2, one per color channel. Custom is 3.
		/// </summary>
		Red		= 0,
		Green	= 1,
		Blue	= 2,
		Custom	= 3
	}
	#endregion
}

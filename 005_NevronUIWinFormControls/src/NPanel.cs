using System.Windows.Forms;
using System.ComponentModel;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// NPanel is a Panel that holds a background type.
	/// </summary>
	[ToolboxItem(false)]
	public class NPanel : Panel
	{
		#region Fields
		internal BackgroundType	m_BackgroundType;
		#endregion

		#region Constructors

		public NPanel()
		{
			// New panels use the control specific background type until changed.
			m_BackgroundType = BackgroundType.ControlSpecific;
		}

		#endregion

   }
}

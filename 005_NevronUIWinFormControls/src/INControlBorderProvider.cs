using System.Drawing;
using System.Windows.Forms;
using System.Security.Permissions;

namespace Nevron.UI.WinForm.Controls
{
	#region Interfaces
	/// <summary>
	/// Interface that need to be implemented by all controls that provide their own edges.
	/// </summary>
	public interface INControlBorderProvider
	{
		/// <summary>
		/// The <see cref="NControlBorder"/> that represents the control border.
		/// </summary>
		NControlBorder Border
		{
			// Read-only; the control owns its border object.
			get;
		}
		/// <summary>
		/// Specified the default Border style for the control.
		/// </summary>
		BorderStyle3D DefaultBorderStyle
		{
			// The style used for the border when none is set.
			get;
		}
		/// <summary>
		/// Specifies the default color of the border for the control.
		/// </summary>
		Color DefaultBaseBorderColor
		{
			// The base border color used when none is set.
			get;
		}
		/// <summary>
		/// Specifies when the control should be rendered using the active border.
		/// </summary>
		bool IsBorderHot
		{
			// When true, the active border is drawn.
			get;
		}
		/// <summary>
		/// Specifies the current border width.
		/// </summary>
		int BorderWidth
		{
			// Current width in pixels.
			get;
		}
		/// <summary>
		/// Notifies the control to update it's border.
		/// </summary>
		void UpdateBorder();
	}

	#endregion
}

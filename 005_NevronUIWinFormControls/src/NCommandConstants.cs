namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// Sizes shared by the command parents.
	/// </summary>
	internal sealed class NCommandConstants
	{
		/// <summary>
		/// Room a toolbar gives its gripper along its length.
		/// </summary>
		internal const int GRIPPER_SIZE = 8;
	}
}

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// Window message identifiers the controls handle.
	/// </summary>
	internal sealed class NConstants
	{
		private NConstants()
		{
		}

		public const int WM_NCCALCSIZE = 0x0083;
		public const int WM_NCPAINT = 0x0085;
	}
}

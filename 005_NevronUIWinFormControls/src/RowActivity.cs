namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// A pending piece of work on one toolbar row, run and reset by RowActivities.
	/// </summary>
	internal abstract class RowActivity
	{
		internal abstract void Reset();
		internal abstract void Arrange();
	}
}

using System;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// Serialization data of an NListBoxCommand; its two child commands are built by the command
	/// itself, so they are neither saved nor loaded.
	/// </summary>
	[Serializable]
	public class NListBoxCommandData : NCommandData
	{
		protected override void SaveNestedCommandsData()
		{
		}
		protected override void LoadNestedCommandsData()
		{
		}
	}
}

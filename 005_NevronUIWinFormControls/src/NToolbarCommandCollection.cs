using System;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// The command collection of an NToolbar.
	/// </summary>
	[Serializable]
	public class NToolbarCommandCollection : NCommandCollection
	{
		public NToolbarCommandCollection(NToolbar toolbar) : base(toolbar)
		{
		}
	}
}

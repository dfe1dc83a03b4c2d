using System;
using System.Windows.Forms;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// Maps image lists to indices and back for saved command-bar layouts: -1 is no list, 0 the
	/// manager's own list, 1.. the lists of its ImageLists collection.
	/// </summary>
	internal sealed class NCommandBarsState
	{
		private NCommandBarsState()
		{
		}

		internal static int ImageListIndex(NCommandBarsManager manager, ImageList list)
		{
			if(list == null)
				return -1;
			if(list == manager.m_ImageList)
				return 0;

			int index = manager.ImageLists.IndexOf(list);
			return index < 0 ? -1 : index + 1;
		}

		internal static ImageList ImageListObject(NCommandBarsManager manager, int index)
		{
			if(index == 0)
				return manager.m_ImageList;
			if(index < 1 || index > manager.ImageLists.Count)
				return null;

			return manager.ImageLists[index - 1];
		}
	}
}

using System;
using System.Windows.Forms;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// A splitter painted in the palette's control colour.
	/// </summary>
	public class NSplitter : Splitter
	{
		public NSplitter()
		{
			BackColor = NUIManager.Palette.Control;
		}
	}
}

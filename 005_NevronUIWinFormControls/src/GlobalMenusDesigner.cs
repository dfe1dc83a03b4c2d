using System;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// Designer of NContextMenu: the context menu designer (child commands, Preview verb).
	/// </summary>
	internal class GlobalMenusDesigner : NContextMenuDesigner
	{
	}
}

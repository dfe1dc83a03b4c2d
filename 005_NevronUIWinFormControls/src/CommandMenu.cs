using System;
using System.Collections;
using System.ComponentModel;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// The menu window of NContextMenu: a nested context menu that also remembers the object it is
	/// shown for.
	/// </summary>
	[ToolboxItem(false)]
	public class CommandMenu : NNestedContextMenu
	{
		#region Constructors
		public CommandMenu() : base()
		{
		}
		#endregion

		#region Fields
		[NonSerialized]
		internal object m_Owner;
		#endregion

		#region Properties
		/// <summary>
		/// The object the menu is shown for; NContextMenu takes the palette from it when it is an
		/// INPaletteProvider.
		/// </summary>
		[Browsable(false)]
		public object Owner
		{
			get
			{
				return m_Owner;
			}
			set
			{
				m_Owner = value;
			}
		}
		/// <summary>
		/// The commands of the menu and of its submenus, which the designer shows as components.
		/// </summary>
		internal ICollection m_AssociatedComponents
		{
			get
			{
				return GetCommands(false);
			}
		}
		#endregion
	}
}

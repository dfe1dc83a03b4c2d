/*
 * Base context for NListBoxCommand, typed as ListBox with the default drop-down arrow. Its hooks
 * for filling the list, width, description text and commit do nothing and return 0 or null, so
 * NListBoxCommand falls back to a 150-pixel width and "Undo".
 */
using System.Windows.Forms;
using Nevron.Utility;
using System.Drawing.Design;
using NListBoxItem = Nevron.UI.WinForm.Controls.NListBoxItem;

namespace Nevron.UI.WinForm.Controls
{
	public class NListBoxCommandContext : NCommandContext
	{
		#region Constructors
		public NListBoxCommandContext()
		{
			m_Type = ContextType.ListBox;
			m_Properties.m_ShowArrow = ShowArrowStyle.Default;
		}
		#endregion
		#region Virtual methods
		protected internal virtual void PopulateList(NListBox list)
		{
			
		}

		protected internal virtual void OnSelectionCommited(int selectionCount)
		{
			
		}

		protected internal virtual int  QueryListWidth(NListBox list)
		{
			return 0;
		}

		protected internal virtual string  QueryDescription(NListBox list)
		{
			return null;
		}

		#endregion
	}
}

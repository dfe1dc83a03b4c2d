using System;
using System.Windows.Forms;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// The list of an NListBoxCommand (an undo-style list): its selection is always the items from
	/// the top down to the one under the mouse or the keyboard anchor.
	/// </summary>
	public class NListBoxCore : NListBox
	{
		#region Constructors
		public NListBoxCore()
		{
			SelectionMode = SelectionMode.MultiSimple;
			m_Border = new NControlBorder(this);
		}
		#endregion

		#region Public methods
		/// <summary>
		/// Selects the items from the first up to index, and clears the rest.
		/// </summary>
		public void ExtendSelection(int anchor, int index)
		{
			SetPrefix(index + 1);
		}
		/// <summary>
		/// Keeps the selection to the items before from: the items from..to are cleared.
		/// </summary>
		public void SelectRange(int from, int to)
		{
			SetPrefix(Math.Min(from, to + 1));
		}
		#endregion

		#region Overrides
		protected override void OnMouseMove(MouseEventArgs e)
		{
			base.OnMouseMove(e);
			int index = IndexFromPoint(e.Location);
			if(index >= 0)
				SetPrefix(index + 1);
		}
		#endregion

		#region Implementation
		private void SetPrefix(int count)
		{
			count = Math.Max(0, Math.Min(count, Items.Count));
			BeginUpdate();
			for(int i = 0; i < Items.Count; i++)
			{
				bool selected = i < count;
				if(GetSelected(i) != selected)
					SetSelected(i, selected);
			}
			EndUpdate();
		}
		#endregion

		#region Properties
		/// <summary>
		/// Gets the border of the list.
		/// </summary>
		public NControlBorder Border
		{
			get
			{
				return m_Border;
			}
		}
		/// <summary>
		/// Gets the number of items that fit in the list.
		/// </summary>
		public int VisibleCount
		{
			get
			{
				return Math.Max(1, ClientSize.Height / Math.Max(1, ItemHeight));
			}
		}
		/// <summary>
		/// Gets the index of the last item that is visible.
		/// </summary>
		public int BottomIndex
		{
			get
			{
				return Math.Min(Items.Count - 1, TopIndex + VisibleCount - 1);
			}
		}
		#endregion

		#region Fields
		internal NControlBorder m_Border;
		#endregion
	}
}

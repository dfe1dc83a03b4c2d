using System;
using System.Collections;
using System.Windows.Forms;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Drawing.Design;

using Nevron.Utility;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// Represents a collection of NListBoxItem objects.
	/// </summary>
	[Editor(typeof(NListBoxItemCollectionEditor), typeof(UITypeEditor))]
	public class NListBoxItemCollection : System.Windows.Forms.ListBox.ObjectCollection
	{
		#region Constructors/Destructors

		/// <summary>
		/// Constructs a new NListBoxItemCollection class.
		/// </summary>
		public NListBoxItemCollection(NListBox list) : base(list)
		{
			m_List = list;
		}

		#endregion

		#region public methods
		/// <summary>
		/// Adds an item to the end of the collection.
		/// </summary>
		public int Add(object o)
		{
			// Any object other than an NListBoxItem is wrapped in one, so the list stores only
			// NListBoxItem instances.
			NListBoxItem item;

			if(!(o is NListBoxItem))
				item = new NListBoxItem(o);
			else				
				item = o as NListBoxItem;

			// The owner is set before the base add, because the base can measure or draw the item
			// at once.
			item.m_List = m_List;

			try
			{
				return base.Add(item);
			}
			catch
			{
				// Any failure in the base add is swallowed and reported as -1.
				return -1;
			}
		}

		/// <summary>
		/// Adds an array of objects to the collection.
		/// </summary>
		public void AddRange(object[] objects)
		{
			// Arrays that are already typed go to the base in one call. Anything else is wrapped
			// and added one item at a time.
			if(objects is NListBoxItem[])
			{
				foreach(NListBoxItem item in objects)
					item.m_List = m_List;

				base.AddRange(objects);
				return;
			}

			NListBoxItem item1;

			for(int i = 0; i < objects.Length; i++)
			{							
				item1 = objects[i] is NListBoxItem ? (NListBoxItem)objects[i] : new NListBoxItem(objects[i]);

				Add(item1);
			}			
		}

		/// <summary>
		/// Inserts an item to the collection.
		/// </summary>
		public void Insert(int index, object o)
		{
			NListBoxItem item;

			if(!(o is NListBoxItem))
				item = new NListBoxItem(o);
			else
				item = o as NListBoxItem;

			item.m_List = m_List;

			base.Insert(index, item);
		}
		/// <summary>
		/// Removes an item from the collection.
		/// </summary>
		public void Remove(object o)
		{
			if(o is NListBoxItem)
			{
				base.Remove(o);
				return;
			}

			// Non-item arguments are matched against each item's m_Tag, meaning the object that
			// was wrapped. An item whose m_Tag is null matches only a null argument.
			NListBoxItem item = null;

			for(int i = 0; i < base.Count; i++)
			{
				NListBoxItem candidate = this[i];

				if((candidate.m_Tag != null && candidate.m_Tag.Equals(o))
					|| candidate.m_Tag == o)
				{
					item = candidate;
					break;
				}
			}

			if(item == null)
				return;

			// The removed item is detached from its owner and its tag.
			item.m_List = null;
			item.m_Tag	 = null;

			base.Remove(item);
		}
		
		#endregion
		
		#region Properties
		/// <summary>
		/// Gets or sets the NListBoxItem located at a specified index..
		/// </summary>
		public new NListBoxItem this[int index]
		{
			get{return base[index] as NListBoxItem;}
			set
			{
				if(value != null)
					value.m_List = m_List;

				base[index] = value;
			}
		}

		/// <summary>
		/// Gets the NListBoxItem with the specified text.
		/// </summary>
		public new NListBoxItem this[string text]
		{
			get
			{
				// When no item has exactly this text, FindStringExact returns -1 and the indexer
				// below throws.
				int index = m_List.FindStringExact(text);

				return this[index];
			}
		}

		public new bool Contains(object o)
		{
			if(o is NListBoxItem)
				return base.Contains(o);

			foreach(NListBoxItem item in this)
			{
				if((item.m_Tag != null && item.m_Tag.Equals(o))
					|| item.m_Tag == o)
						return true;
			}

			return false;
		}

		public new int IndexOf(object o)
		{
			if(o is NListBoxItem)
				return base.IndexOf(o);
			
			for(int i = 0; i < base.Count; i++)
			{
				NListBoxItem index = this[i];

				// An item with a null tag can match only when it is the argument itself.
				if(index.m_Tag != null)
				{
					if(index.m_Tag.Equals(o)
						|| index.m_Tag == o)
							return i;
				}
				else if(index == o)
					return i;

			}
			
			return -1;
		}

		public new void Clear()
		{
			base.Clear();

			// A combo box list also clears its parent's selected item, so the selection never
			// points at an item that is gone.
			if(!(m_List is NComboBoxList))
				return;

			((NComboBoxList)m_List).m_Parent.m_SelectedItem = null;
		}
		#endregion

		#region Designer Properties
		/// <summary>
		/// Gets the checked items of the collection.
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[Browsable(false)]
		public NListBoxItem[] CheckedItems
		{
			get
			{				
				ArrayList l = new ArrayList();

				int count = Count;

				for(int i = 0; i < count; i++)
				{
					NListBoxItem item = this[i];

					if(item.m_bChecked)
						l.Add(item);
				}

				NListBoxItem[] items = new NListBoxItem[l.Count];

				l.CopyTo(items);

				return items;
			}
		}
		#endregion
		
		#region Fields
        
		/// <summary>
		/// ListBox that owns this collection.
		/// </summary>
		[NonSerialized]
		internal NListBox m_List;

		#endregion
	}
}

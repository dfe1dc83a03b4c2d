using System;
using System.Windows.Forms;
using System.ComponentModel.Design;

using Nevron.Utility;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// Represents a collection of NRange objects.
	/// </summary>
	[Serializable]
	public class NRangeCollection : NCollectionBase
	{
		#region Constructors

		/// <summary>
		/// Constructs a new NRangeCollection class.
		/// </summary>
		public NRangeCollection()
		{
		}

		/// <summary>
		/// Constructs a new NRangeCollection class.
		/// </summary>
		public NRangeCollection(NCommandManager manager)
		{
			m_CommandManager = manager;		
		}

		#endregion
		
		#region Public methods

		/// <summary>
		/// Adds an NRange to the collection.
		/// </summary>
		public int Add(NRange range)
		{
			// Duplicates and null are accepted; no checks are made here.
			return List.Add(range);
		}
		/// <summary>
		/// Adds an array of NRanges to the collection.
		/// </summary>
		public void AddRange(NRange[] ranges)
		{
			// Ranges are added one by one in array order. A null array throws.
			foreach(NRange range in ranges)
				Add(range);
		}
		
		/// <summary>
		/// Removes the range from the collection.
		/// </summary>
		public void Remove(NRange range)
		{
			// Only the first equal entry is removed.
			List.Remove(range);
		}

		#endregion

		#region Properties 
		/// <summary>
		/// Gets the NRange at the specified index.
		/// </summary>
		public NRange this[int index]
		{
			get{return List[index] as NRange;}
		}
		#endregion

		#region Fields
		/// <summary>
		/// The command manager that owns this collection.
		/// </summary>
		[NonSerialized]
		internal NCommandManager m_CommandManager;
		#endregion

		public bool Contains(NRange range)
		{
			return List.Contains(range);
		}
	}
}

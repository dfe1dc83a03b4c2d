using System;
using System.Runtime.CompilerServices;
using System.Windows.Forms;

namespace Nevron.UI.WinForm.Controls
{	
	/// <summary>
	/// Represents a collection of System.Windows.Forms.ImageList objects. 
	/// </summary>
	[Serializable]	
	public class NImageListCollection : NCollectionBase
	{		
		#region Constructors

		/// <summary>
		/// Constructs a new NImageListCollection.
		/// </summary>
		public NImageListCollection()
		{
		}

		#endregion

		#region Public methods

		/// <summary>
		/// Appends an object to the end of the list.
		/// </summary>
		/// <param name="list">The ImageList to be appended to the end of the collection.</param>
		/// <returns>The zero-based index at which the image list has been added. </returns>
		public int Add(ImageList list)
		{
			// Duplicates are refused with -1, which the returns documentation does not mention.
			if(List.Contains(list))
				return -1;
			else
				return List.Add(list);
		}
		
		/// <summary>
		/// Removes the first occurrence of a specific ImageList in the collection.
		/// </summary>
		/// <param name="list">The ImageList to remove from the collection.</param>
		public void Remove(ImageList list)
		{
			// An image list that is not present is ignored, so calling Remove twice does nothing.
			if(!List.Contains(list))
				return;

			List.Remove(list);
		}

		/// <summary>
		/// Returns the zero - based index of the first occurrence of a value in the collection.
		/// </summary>
		/// <param name="list">The ImageList to find in the collection.</param>
		/// <returns>The zero-based index of the first occurrence of the value parameter, if found; otherwise, -1.</returns>
		public int IndexOf(ImageList list)
		{
			return List.IndexOf(list);
		}

		#endregion

		#region Properties
		/// <summary>
		/// Gets the ImageList at the specified index location in the collection.
		/// </summary>
		[IndexerName("ImageList")]
		public ImageList this[int index]
		{
			// An item that is not an ImageList comes back as null instead of throwing.
			get{return List[index] as ImageList;}
		}
		#endregion

	}
}

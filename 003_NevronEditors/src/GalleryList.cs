using System;
using System.Collections;
using Microsoft.Win32;

namespace Nevron.Editors
{
	/// <summary>
	/// A list of gallery items kept under the current user's registry key of this namespace, one value per
	/// item. The list is read when it is created and written by WriteToRegistry.
	/// </summary>
	internal class GalleryList : ArrayList
	{
		#region Constructors
		public GalleryList(string sListName)
		{
			m_sKeyName = "Software\\" + typeof(GalleryList).Namespace + "\\" + sListName;
			ReadFromRegistry();
		}
		#endregion

		#region Public Methods
		/// <summary>
		/// Replaces the stored list with this one.
		/// </summary>
		public void WriteToRegistry()
		{
			Registry.CurrentUser.DeleteSubKeyTree(m_sKeyName, false);
			using (RegistryKey key = Registry.CurrentUser.CreateSubKey(m_sKeyName))
			{
				key.SetValue("Count", Count);
				for (int i = 0; i < Count; i++)
				{
					key.SetValue("Item" + i, ((GalleryItem)this[i]).SaveToString());
				}
			}
		}
		#endregion

		#region Overridables
		protected virtual GalleryItem CreateNewGalleryItem()
		{
			return new GalleryItem();
		}
		#endregion

		#region Implementation
		/// <summary>
		/// Items that fail to load are skipped.
		/// </summary>
		private void ReadFromRegistry()
		{
			using (RegistryKey key = Registry.CurrentUser.OpenSubKey(m_sKeyName))
			{
				if (key == null)
				{
					return;
				}
				int nCount = Convert.ToInt32(key.GetValue("Count", 0));
				for (int i = 0; i < nCount; i++)
				{
					string sData = key.GetValue("Item" + i) as string;
					GalleryItem item = CreateNewGalleryItem();
					if (sData != null && item.LoadFromString(sData))
					{
						Add(item);
					}
				}
			}
		}
		#endregion

		#region Data
		private readonly string m_sKeyName;
		#endregion
	}
}

/*
 * A gallery entry that serializes its file name in front of the base item's text, separated by a
 * semicolon.
 */
namespace Nevron.Editors
{
	//A named image entry that also stores the file name of the image
	internal class ImageGalleryItem : GalleryItem
	{
		#region Constructors
		public ImageGalleryItem()
		{
		}
		public ImageGalleryItem(string sFileName, string sAlias)
            : base(sAlias)
		{
			m_sFileName = sFileName;
		}
		#endregion

		#region Properties
		public string FileName
		{
			get
			{
				return m_sFileName;
			}
			set
			{
				m_sFileName = value;
			}
		}
		#endregion

		#region Overrides
		internal override string SaveToString()
		{
			return m_sFileName + ";" + base.SaveToString();
		}
		/// <summary>
		/// The first semicolon ends the file name: "a.png;Logo" gives the file name "a.png" and
		/// passes "Logo" to the base. Text without a semicolon fails before anything changes.
		/// </summary>
		internal override bool LoadFromString(string sData)
		{
			int nIndex = sData.IndexOf(";");
            
            if(nIndex == -1)
            {
                return false;
            }
	
			m_sFileName = sData.Substring(0, nIndex);
			return base.LoadFromString(sData.Substring(nIndex + 1));
		}
		#endregion

		#region Data
		protected string m_sFileName;
		#endregion
	}
}

namespace Nevron.Editors
{
	/// <summary>
	/// A named entry of a gallery list, kept as one line of text.
	/// </summary>
	internal class GalleryItem
	{
		#region Constructors
		public GalleryItem()
		{
			m_sAlias = "";
		}
		public GalleryItem(string sAlias)
		{
			m_sAlias = sAlias;
		}
		#endregion

		#region Properties
		public string Alias
		{
			get
			{
				return m_sAlias;
			}
			set
			{
				m_sAlias = value;
			}
		}
		#endregion

		#region Overridables
		/// <summary>
		/// Derived items write their own data first and this text last.
		/// </summary>
		internal virtual string SaveToString()
		{
			return m_sAlias;
		}
		internal virtual bool LoadFromString(string sData)
		{
			m_sAlias = sData;
			return true;
		}
		#endregion

		#region Data
		protected string m_sAlias;
		#endregion
	}
}

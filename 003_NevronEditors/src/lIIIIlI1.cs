namespace Nevron.Editors
{
	//A named image entry that also stores the file name of the image
	internal class lIIIIlI1 : lIlII11ll
	{
		#region Constructors
		public lIIIIlI1()
		{
		}
		public lIIIIlI1(string sFileName, string sAlias)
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
		/// <summary>
		/// Serialized form is the file name, a semicolon, then the base data, e.g. "a.png;"
		/// followed by whatever the base writes.
		/// </summary>
		internal override string l11IIl()
		{
			return m_sFileName + ";" + base.l11IIl();
		}
		/// <summary>
		/// Splits at the first semicolon, so a file name containing one is cut short; data with no
		/// semicolon is rejected and leaves the file name unchanged.
		/// </summary>
		internal override bool l11Il1IlI(string sData)
		{
			int nIndex = sData.IndexOf(";");
            
            if(nIndex == -1)
            {
                return false;
            }
	
			m_sFileName = sData.Substring(0, nIndex);
			return base.l11Il1IlI(sData.Substring(nIndex + 1));
		}
		#endregion

		#region Data
		protected string m_sFileName;
		#endregion
	}
}

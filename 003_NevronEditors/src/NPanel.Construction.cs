namespace Nevron.Editors
{
	internal partial class NPanel
	{
		///////////////////////////////////
		// Constructors
		//
		public NPanel(ImageSelector imageSelector, int nDistanceFromBorder)
		{
			m_imageSelector = imageSelector;
			m_nDistanceFromBorder = nDistanceFromBorder;
		}

		/// <summary>
		/// Releases what the panel holds when the selector drops it; derived panels free their images.
		/// </summary>
		public virtual void Dispose()
		{
		}
	}
}

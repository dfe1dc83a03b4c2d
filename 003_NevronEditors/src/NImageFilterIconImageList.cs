using System.Windows.Forms;
using System.Drawing;
using System.Drawing.Drawing2D;


namespace Nevron.Editors
{
	/// <summary>
	/// Provides an image list that contains small and large icons for the image filter classes
	/// </summary>
	public class NImageFilterIconImageList
	{
		#region Fields

		/// <summary>
		/// The order here must match the image indexes the filter classes report through
		/// NImageIndexAttribute, because the list view and the add dialog look icons up by index
		/// into this list.
		/// </summary>
		public static string[] c_ImageFilterIcons = new string[]
		{  
			"Framework.BlurFilter.ico", 
			"Framework.GlowFilter.ico", 
			"Framework.LightFilter.ico",
			"Framework.BevelAndEmbossFilter.ico",};

		#endregion

		#region Public Methods

		/// <summary>
		/// Creates a small image list of icons for the image filter classes
		/// </summary>
		/// <returns>An image list of small icons for the image filter classes</returns>
		public static  ImageList CreateSmallImageList()
		{
			// Both sizes are built from the same name array, so small and large icons share
			// indexes.
			return NImageProvider.CreateImageList(c_ImageFilterIcons, new Size(16, 16));
		}
		/// <summary>
		/// Creates a large image list of icons for the image filter classes
		/// </summary>
		/// <returns>An image list of large icons for the image filter classes</returns>
		public static  ImageList CreateLargeImageList()
		{
			return NImageProvider.CreateImageList(c_ImageFilterIcons, new Size(32, 32));
		}
		#endregion
	}
}

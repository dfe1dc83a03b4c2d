/*
 * A gallery list stored under the name "ImageGallery" whose new entries are ImageGalleryItem
 * objects.
 */
namespace Nevron.Editors
{
	internal class ImageGalleryList : GalleryList
	{
		public ImageGalleryList() : base("ImageGallery")
		{
		}
		protected override GalleryItem CreateNewGalleryItem()
		{
			return new ImageGalleryItem();
		}
	}
}

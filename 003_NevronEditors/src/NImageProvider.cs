/*
 * Builds ImageLists from icons embedded as manifest resources, looking up each name as a prefix
 * followed by the given image name. The three overloads differ only in which assembly is searched
 * and how the prefix is formed.
 */
using System.Drawing;
using System.Reflection;
using System.Windows.Forms;

namespace Nevron.Editors
{
	/// <summary>
	/// An utility class for creating image lists from resources.
	/// </summary>
	public class NImageProvider
	{
		#region Public Methods
		/// <summary>
		/// Names with no matching resource are skipped silently, so list indexes shift: with
		/// {"a.ico","b.ico"} and only b present, b ends up at index 0.
		/// </summary>
		public static ImageList CreateImageList(Assembly assembly, string sPrefix, string[] arrImages, Size iconSize)
		{
            Icon icon;
            System.IO.Stream imageStream;
            ImageList imageList = new ImageList();

			imageList.ImageSize = iconSize;
			imageList.TransparentColor = Color.Transparent;

            foreach (string image in arrImages)
            {
                imageStream = assembly.GetManifestResourceStream(sPrefix + image);
				
                if (imageStream != null)
                {
                    // The Icon constructor picks the icon image nearest the requested size.
                    icon = new Icon(imageStream, iconSize.Width, iconSize.Height);
                    imageList.Images.Add(icon);
                }
            }

            return imageList;
		}
		/// <summary>
		/// Looks in this library's own assembly under the fixed Nevron.Editors.Images. prefix.
		/// </summary>
		public static ImageList CreateImageList(string[] arrImages, Size iconSize)
		{
            Icon icon;
            System.IO.Stream imageStream;
            Assembly assembly = typeof(NImageProvider).Assembly;
            ImageList imageList = new ImageList();
			imageList.ImageSize = iconSize;
			imageList.TransparentColor = Color.Transparent;

			foreach (string image in arrImages)
			{
				imageStream = assembly.GetManifestResourceStream("Nevron.Editors.Images." + image);
				
				if (imageStream != null)
				{
					icon = new Icon(imageStream, iconSize.Width, iconSize.Height);
					imageList.Images.Add(icon);
				}
			}

			return imageList;
		}
		public static ImageList CreateImageList(string sPrefix, string[] arrImages, Size iconSize)
		{
            Icon icon;
            System.IO.Stream imageStream;
            Assembly assembly = typeof(NImageProvider).Assembly;
            ImageList imageList = new ImageList();
			imageList.ImageSize = iconSize;
			imageList.TransparentColor = Color.Transparent;
		    
			// The caller's prefix is appended to the library's folder prefix, so "Toolbar." and
			// "Open.ico" give "Nevron.Editors.Images.Toolbar.Open.ico".
			string sFullPrefix = "Nevron.Editors.Images." + sPrefix;

			foreach (string image in arrImages)
			{
				imageStream = assembly.GetManifestResourceStream(sFullPrefix + image);
				
				if (imageStream != null)
				{
					icon = new Icon(imageStream, iconSize.Width, iconSize.Height);
					imageList.Images.Add(icon);
				}
			}

			return imageList;
		}
		#endregion
	}
}

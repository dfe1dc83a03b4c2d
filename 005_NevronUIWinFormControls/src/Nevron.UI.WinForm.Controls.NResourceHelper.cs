using System;
using System.Windows.Forms;
using System.IO;
using System.Drawing;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// Contains helper method for storing and retrieving bitmaps into resources
	/// </summary>
	public class NResourceHelper
	{
		#region Public Methods
		/// <summary>
		/// Creates an ImageList object from a bitmap resource.
		/// </summary>
		public static ImageList ImageListFromBitmap(Type type, Size imageSize, Color transparency, string resource)
		{
			// Load the strip from the resource file
			Stream stream = type.Assembly.GetManifestResourceStream(resource);
			// Throws if the resource name is not found, because the stream is then null.
			Bitmap bitmap = new Bitmap(stream);

			// Make the background transparent
			bitmap.MakeTransparent(transparency);

			// Setup the command images
			ImageList result = new ImageList();
			// 32-bit depth keeps the alpha that MakeTransparent just added, so the transparent
			// background survives.
			result.ColorDepth = ColorDepth.Depth32Bit;
			// AddStrip cuts the bitmap into tiles of this size, so the strip width must be a whole
			// multiple of the width, for example a 160 pixel strip with 16 pixel images gives 10
			// images.
			result.ImageSize = imageSize;
			
			// Add the command images to the list
			result.Images.AddStrip(bitmap);
			
			// Close the stream
			stream.Close();

			return result;
		}
		
		/// <summary>
		/// Creates a bitmap from a resource
		/// </summary>
		public static Bitmap BitmapFromResource(Type type, string resource)
		{
			Stream stream = type.Assembly.GetManifestResourceStream(resource);

			// The stream stays open because the image created by FromStream keeps reading from it
			// for its whole life.
			Bitmap bitmap = Image.FromStream(stream, true) as Bitmap;

			return bitmap;
		}

		/// <summary>
		/// Gets the specified icon from a resource.
		/// </summary>
		public static Icon IconFromResource(Type type, string resource)
		{
			// The icon reads from this stream, so the stream is not closed here.
			Stream stream = type.Assembly.GetManifestResourceStream(resource);

			// Create and return the icon
			return new Icon(stream);
		}

		/// <summary>
		/// Reads the specified text resource in the specified assemmbly.
		/// </summary>
		public static string ReadTextResource(System.Reflection.Assembly assembly, string resourceName)
		{
			Stream stream = null;
			StreamReader streamReader = null;
			try
			{
				// Get the resource
				stream = assembly.GetManifestResourceStream(resourceName);
				// Closing the reader in the finally block also closes the underlying stream.
				streamReader = new StreamReader(stream);

				// Return the text
				return streamReader.ReadToEnd();
			}
			finally
			{
				// Null when the resource lookup or the reader constructor threw, so there is
				// nothing to close.
				if (streamReader != null)
					streamReader.Close();
			}
		}

		#endregion
	}
}

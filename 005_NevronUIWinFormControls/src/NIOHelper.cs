using System;
using System.IO;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// Helper class for reading text files.
	/// </summary>
	public class NIOHelper
	{
		private NIOHelper()
		{
		}

		/// <summary>
		/// Returns null when the file is missing or any read error occurs; the reader is closed on
		/// both paths.
		/// </summary>
		public static string GetTextFileContent(string filePath)
		{
			if (!File.Exists(filePath))
			{
				return null;
			}

			StreamReader reader = null;
			try
			{
				//get the full file name
				string path = Path.GetFullPath(filePath);

				// create a reader
				reader = new StreamReader(path);
				string fileContent = reader.ReadToEnd();
				reader.Close();
				return fileContent;
			}
			catch (Exception)
			{
				if (reader != null)
				{
					reader.Close();
				}
				return null;
			}
		}

	}
}

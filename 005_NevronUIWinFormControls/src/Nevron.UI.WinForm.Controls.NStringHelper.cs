using System;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// Class that provides global methods for string operations.
	/// </summary>
	public class NStringHelper
	{
        /// <summary>
        /// Private so the class serves only as a holder for its static helpers.
        /// </summary>
        private NStringHelper()
        {
        }

		/// <summary>
		/// Inserts spaces before all upper chars except the first one.
		/// </summary>
		/// <param name="text">Text</param>
		/// <returns>The same text after inserting spaces before upper chars.</returns>
		public static string InsertSpacesBeforeUppers(string text)
		{
			char[] chars = text.ToCharArray();

			int length = chars.Length;

			int beginsFrom = 0;
			for(int i = 0; i < length; i++)
			{
				if(i == 0)
					continue;

				if(Char.IsUpper(chars[i]))
				{
					// Each earlier insertion shifts later characters right by one, so the original
					// index plus the count inserted so far gives the current position; "MyNewName"
					// becomes "My New Name".
					text = text.Insert(i + beginsFrom, " ");
					beginsFrom++;
				}
			}

			return text;
		}
	}
}

/*
 * Keyboard checks that compare a Keys value against a fixed modifier list or the four arrow keys.
 */
using System.Windows.Forms;

namespace Nevron.UI.WinForm.Controls
{
	public class NKeyHelper
	{
		static internal Keys[] g_modifiers = new Keys[]
			{
				Keys.ControlKey, Keys.Menu, Keys.ShiftKey, Keys.Menu, Keys.ControlKey, Keys.Pause
			};

		public static bool IsModifier(Keys keyCode)
		{
			foreach(Keys dk in g_modifiers)
			{
				if(keyCode == dk)
					return true;
			}

			return false;
		}

		/// <summary>
		/// The whole key data is compared, so an arrow combined with a modifier, such as
		/// Shift+Right, does not match.
		/// </summary>
		public static bool IsArrowKey(Keys keyData)
		{
			if(keyData == Keys.Right ||
				keyData == Keys.Left||
				keyData == Keys.Up ||
				keyData == Keys.Down)
				return true;

			return false;
		}
	}
}

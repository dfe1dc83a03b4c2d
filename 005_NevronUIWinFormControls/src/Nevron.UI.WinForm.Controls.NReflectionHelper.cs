using System;
using System.Reflection;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// Class helper for reflection operations.
	/// </summary>
	public class NReflectionHelper
	{
        /// <summary>
        /// Private so the class serves only as a holder for its static helpers and is never
        /// instantiated.
        /// </summary>
        private NReflectionHelper()
        {
        }

		/// <summary>
		/// Returns an array containing the public static methods of the specified type.
		/// </summary>
		/// <param name="type">Type</param>
		/// <returns>An array containing the public static methods of the specified type.</returns>
		public static MethodInfo[] GetPublicStaticMethods(Type type)
		{
			// Without Static only instance members would match, and without Public the non-public
			// ones would be returned too.
			BindingFlags bindFlags = BindingFlags.Static | BindingFlags.Public;
			return type.GetMethods(bindFlags);
		}
	}
}

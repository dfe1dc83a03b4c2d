/*
 * Palette types: a change-notification delegate, the predefined colour scheme values, the flag
 * values that say which palette parts are inherited, and the interface that palette-holding
 * objects expose.
 */
using System.ComponentModel;
using System.Drawing.Design;
using Nevron.UI.WinForm.Controls;
using System.Security.Permissions;

namespace Nevron.UI.WinForm.Controls
{
	#region PaletteChangeEvenArgs
	/// <summary>
	/// The sender parameter is typed NPalette rather than object, so handlers get the palette
	/// without a cast.
	/// </summary>
	public delegate void PaletteChangeEventHandler(NPalette Palette, PaletteChangeEventArgs e);
	#endregion
	
	#region ColorScheme
	/// <summary>
	/// Describes the predefined color schemes.
	/// </summary>
	public enum ColorScheme
	{
		WindowsDefault	= 0,
		Standard		= 1,
		LunaBlue		= 2,
		LunaOlive		= 3,
		LunaSilver		= 4,
		Longhorn		= 5,
		Energy			= 6,
		Lilac			= 7,
		Blue			= 8,
		Gold			= 9,
		Popcorn			= 10,
		Arctic			= 11,
		Fancy			= 12,
		GrayScale		= 13,
		GrayAndCitrus	= 14,
		Exotic			= 15,
		Ocean			= 16,
		Rosemary		= 17,
		Desert			= 18,
		Lake			= 19,
		Wood			= 20,
		Carrotine		= 21,
		Gnome			= 22,
		Strawberry		= 23,
		Corporate		= 24,
		NevronDefault	= 25,
		Sunset			= 26,
		/// <summary>
		/// Custom is the last value, 27, and the named schemes run from 0 to 26.
		/// </summary>
		Custom			= 27
	}
	#endregion

	#region PaletteInheritance
	/// <summary>
	/// Describes which parts of a palette are inherited.
	/// </summary>
	[TypeConverter(typeof(PaletteInheritanceConverter))]
	[Editor(typeof(PaletteInheritanceEditor), typeof(UITypeEditor))]
	public enum PaletteInheritance
	{
		None		= 0,
		Style3D		= 1,
		UseThemes	= 2,
		ColorTable	= 4,
		/// <summary>
		/// All is 7, the bitwise OR of 1, 2 and 4, so parts combine as flags; for example, Style3D
		/// | ColorTable gives 5.
		/// </summary>
		All			= 7
	}

	/// <summary>
	/// Interface implemented by objects that provide a palette.
	/// </summary>
	public interface INPaletteProvider
	{
		NPalette Palette
		{
			get;
			set;
		}
		PaletteInheritance PaletteInheritance
		{
			get;
			set;
		}
		void ApplyPalette(NPalette palette);
	}
	#endregion
}

using System.Drawing.Drawing2D;
using System.Windows.Forms;
using System.Security.Permissions;

namespace Nevron.UI.WinForm.Controls
{
	#region PaletteChange
	/// <summary>
	/// Describes which parts of a palette have changed.
	/// </summary>
	public enum PaletteChange
	{
		/// <summary>
		/// These are bit flags. All is 7 (ColorTable | UseThemes | Style3D) and does not include
		/// Property (8).
		/// </summary>
		ColorTable	= 1,
		UseThemes	= 2,
		Style3D		= 4,
		Property	= 8,
		All			= 7
	}
	#endregion

	#region Interfaces
	/// <summary>
	/// Interface implemented by objects that provide a renderer.
	/// </summary>
	public interface INRendererProvider : INPaletteProvider
	{
		/// <summary>
		/// Extends INPaletteProvider, so implementers provide both a renderer and a palette.
		/// </summary>
		NUIRenderer Renderer
		{
			get;
			set;
		}
	}
	#endregion
}

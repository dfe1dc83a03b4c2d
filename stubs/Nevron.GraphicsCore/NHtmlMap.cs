// Stands in for the HTML image-map contracts of the outside Nevron.GraphicsCore library.
using System.Drawing.Drawing2D;

namespace Nevron.GraphicsCore
{
	/// <summary>
	/// Receives the areas of an HTML image map.
	/// </summary>
	public interface INHtmlMapWriter
	{
	}

	/// <summary>
	/// An object that writes its areas to an HTML image map.
	/// </summary>
	public interface INHtmlMapElement
	{
		void WriteToHtmlMap(INHtmlMapWriter htmlMapWriter);
	}

	/// <summary>
	/// A writer or device whose coordinates can be transformed.
	/// </summary>
	public interface INTransoformableDevice
	{
		void PushTransform();
		void SetTransform(Matrix matrix);
		void PopTransform();
	}
}

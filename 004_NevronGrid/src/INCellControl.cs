using System.Drawing;

using Nevron.GraphicsCore;
using Nevron.Graphics2D;

namespace Nevron.Grid
{
	/// <summary>
	/// Measures, draws and maps the values of the cells it is assigned to; NCellControl is its base
	/// implementation.
	/// </summary>
	public interface INCellControl
	{
		SizeF Measure(NGraphicsDevice device, object obj);
		void Draw(NGraphicsDevice device, RectangleF rcBounds, object obj);
		void WriteToImageMap(INHtmlMapWriter htmlMapWriter, RectangleF rcBounds, object obj);
		void Scale(float scaleX, float scaleY);
		void BeforeMeasureGrid(NGraphicsDevice device);
		void AfterMeasureGrid(NGraphicsDevice device);
		void BeforeRenderGrid(NGraphicsDevice device);
		void AfterRenderGrid(NGraphicsDevice device);
	}
}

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
		SizeF Measure(l1lII1lll device, object obj);
		void Draw(l1lII1lll device, RectangleF rcBounds, object obj);
		void WriteToImageMap(INHtmlMapWriter htmlMapWriter, RectangleF rcBounds, object obj);
		void Scale(float scaleX, float scaleY);
		void BeforeMeasureGrid(l1lII1lll device);
		void AfterMeasureGrid(l1lII1lll device);
		void BeforeRenderGrid(l1lII1lll device);
		void AfterRenderGrid(l1lII1lll device);
	}
}

using System.ComponentModel;
using System.Drawing;

using Nevron.Graphics2D;

namespace Nevron.Grid
{
	/// <summary>
	/// The six border renderers (inner horizontal and vertical lines, then the outer left, right,
	/// top and bottom edges), rebuilt and drawn as one pass. The grid lists each of them for
	/// SetRangeStyle, so each takes the styles of its own attribute.
	/// </summary>
	[EditorBrowsable(EditorBrowsableState.Never)]
	internal class NBorderStyleRenderers
	{
		public NBorderStyleRenderers(NGrid grid)
		{
			m_Renderers = new NStyleRenderer[]
			{
				new NHorizontalBorderStyleRenderer(grid),
				new NVerticalBorderStyleRenderer(grid),
				new NOuterLeftBorderStyleRenderer(grid),
				new NOuterRightBorderStyleRenderer(grid),
				new NOuterTopBorderStyleRenderer(grid),
				new NOuterBottomBorderStyleRenderer(grid)
			};
		}

		/// <summary>
		/// Clears the styles of each renderer; the renderers stay.
		/// </summary>
		public void Clear()
		{
			foreach (NStyleRenderer renderer in m_Renderers)
			{
				renderer.Clear();
			}
		}

		public void Rebuild(ref Rectangle rcRegion)
		{
			foreach (NStyleRenderer renderer in m_Renderers)
			{
				renderer.Rebuild(ref rcRegion);
			}
		}

		public void Draw(NGraphicsDevice device)
		{
			foreach (NStyleRenderer renderer in m_Renderers)
			{
				renderer.Draw(device);
			}
		}

		internal readonly NStyleRenderer[] m_Renderers;
	}
}

using System.ComponentModel;

using Nevron.Graphics2D;

namespace Nevron.Grid
{
	/// <summary>
	/// Keeps the ranges of an attribute that no renderer draws: SetRangeStyle and ClearStyles reach
	/// it, and Draw leaves the device untouched.
	/// </summary>
	[EditorBrowsable(EditorBrowsableState.Never)]
	internal abstract class NStoredStyleRenderer : NStyleRenderer
	{
		protected NStoredStyleRenderer(NGrid grid, GridStyleAttribute attribute) : base(grid)
		{
			m_GridStyleAttribute = attribute;
		}

		public override void Draw(NGraphicsDevice device)
		{
		}
	}

	/// <summary>Font styles of cell ranges.</summary>
	internal class NFontStyleRenderer : NStoredStyleRenderer
	{
		public NFontStyleRenderer(NGrid grid) : base(grid, GridStyleAttribute.FontStyle) {}
	}

	/// <summary>Font sizes of cell ranges.</summary>
	internal class NFontSizeStyleRenderer : NStoredStyleRenderer
	{
		public NFontSizeStyleRenderer(NGrid grid) : base(grid, GridStyleAttribute.FontSize) {}
	}

	/// <summary>Font names of cell ranges.</summary>
	internal class NFontNameStyleRenderer : NStoredStyleRenderer
	{
		public NFontNameStyleRenderer(NGrid grid) : base(grid, GridStyleAttribute.FontName) {}
	}

	/// <summary>Alignment of cell ranges.</summary>
	internal class NCellAlignmentStyleRenderer : NStoredStyleRenderer
	{
		public NCellAlignmentStyleRenderer(NGrid grid) : base(grid, GridStyleAttribute.CellAlignment) {}
	}

	/// <summary>Cell controls kept beside the control registry, which draws the cells.</summary>
	internal class NCellControlStyleRenderer : NStoredStyleRenderer
	{
		public NCellControlStyleRenderer(NGrid grid) : base(grid, GridStyleAttribute.CellControl) {}
	}
}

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
		protected NStoredStyleRenderer(lIlI1II1I grid, GridStyleAttribute attribute) : base(grid)
		{
			m_GridStyleAttribute = attribute;
		}

		public override void Draw(l1lII1lll device)
		{
		}
	}

	/// <summary>Font styles of cell ranges.</summary>
	internal class lI1llI1II : NStoredStyleRenderer
	{
		public lI1llI1II(lIlI1II1I grid) : base(grid, GridStyleAttribute.FontStyle) {}
	}

	/// <summary>Font sizes of cell ranges.</summary>
	internal class lI1I1Illl : NStoredStyleRenderer
	{
		public lI1I1Illl(lIlI1II1I grid) : base(grid, GridStyleAttribute.FontSize) {}
	}

	/// <summary>Font names of cell ranges.</summary>
	internal class lI1I1IlI : NStoredStyleRenderer
	{
		public lI1I1IlI(lIlI1II1I grid) : base(grid, GridStyleAttribute.FontName) {}
	}

	/// <summary>Alignment of cell ranges.</summary>
	internal class lIllll1ll : NStoredStyleRenderer
	{
		public lIllll1ll(lIlI1II1I grid) : base(grid, GridStyleAttribute.CellAlignment) {}
	}

	/// <summary>Cell controls kept beside the control registry, which draws the cells.</summary>
	internal class lIlIlI11 : NStoredStyleRenderer
	{
		public lIlIlI11(lIlI1II1I grid) : base(grid, GridStyleAttribute.CellControl) {}
	}
}

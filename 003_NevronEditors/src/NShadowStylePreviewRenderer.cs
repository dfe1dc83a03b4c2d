using System.Drawing.Drawing2D;
using System.Drawing.Printing;
using System.Drawing.Imaging;
using Nevron.GraphicsCore;
using Nevron.Graphics2D;
using Nevron.Graphics2D.Shapes;
using Nevron.Utility;

namespace Nevron.Editors
{
	/// <summary>
	/// Shadow style preview renderer.
	/// </summary>
	public class NShadowStylePreviewRenderer : NStylePreviewRenderer
	{
		#region Constructors
		public NShadowStylePreviewRenderer()
		{
		}
		#endregion
		#region Properties
		/// <summary> Sets the style to preview.  </summary>
		public override INAttribute Style { set { m_ShapeShadowStyle = (NShadowStyle)value; } }
		#endregion
	}
}

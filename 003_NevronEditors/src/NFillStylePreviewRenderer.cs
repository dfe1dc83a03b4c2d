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
	/// Fill style preview renderer.
	/// </summary>
	public class NFillStylePreviewRenderer : NStylePreviewRenderer
	{
		#region Constructors
		public NFillStylePreviewRenderer()
		{
		}
		#endregion
		#region Properties
		/// <summary> Sets the style to preview.  </summary>
		public override INAttribute Style { set { m_ShapeFillStyle = (NFillStyle)value; } }
		#endregion
	}
}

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
	/// Stroke style preview renderer.
	/// </summary>
	public class NStrokeStylePreviewRenderer : NStylePreviewRenderer
	{
		#region Constructors
		public NStrokeStylePreviewRenderer()
		{
		}
		#endregion
		#region Properties
		/// <summary> Sets the style to preview.  </summary>
		public override INAttribute Style { set { m_ShapeStrokeStyle = (NStrokeStyle)value; } }
		#endregion
	}
}

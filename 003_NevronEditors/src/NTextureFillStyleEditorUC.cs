using System;
using Nevron.GraphicsCore;

namespace Nevron.Editors
{
	/// <summary>
	/// Base of the editors of fills with a picture (gradient, hatch, image, advanced gradient): adds how the
	/// picture is laid over the area, which the Texture button edits.
	/// </summary>
	public class NTextureFillStyleEditorUC : NFillStyleEditorBaseUC
	{
		#region Constructors
		public NTextureFillStyleEditorUC()
		{
			m_TextureMappingStyle = new NTextureMappingStyle();
		}
		#endregion

		#region Protected Methods
		protected override void ComposeFillStyle(NFillStyle fillStyle)
		{
			base.ComposeFillStyle(fillStyle);
			fillStyle.TextureMappingStyle = (NTextureMappingStyle)m_TextureMappingStyle.Clone();
		}
		protected override void DecomposeFillStyle(NFillStyle fillStyle)
		{
			base.DecomposeFillStyle(fillStyle);
			m_TextureMappingStyle = (NTextureMappingStyle)fillStyle.TextureMappingStyle.Clone();
		}
		/// <summary>
		/// Edits the texture mapping in a dialog; true when it was changed.
		/// </summary>
		protected bool EditTextureFillStyle(object sender, EventArgs e)
		{
			object result;
			if (!EditObject(m_TextureMappingStyle, out result))
			{
				return false;
			}
			m_TextureMappingStyle = (NTextureMappingStyle)result;
			OnStyleChanged(sender, e);
			return true;
		}
		#endregion

		#region Fields
		protected NTextureMappingStyle m_TextureMappingStyle;
		#endregion
	}
}

using System;
using System.Drawing;
using System.Drawing.Design;
using System.Windows.Forms;
using System.ComponentModel;
using System.ComponentModel.Design;

using Nevron.GraphicsCore;

namespace Nevron.Editors
{
	/// <summary>
	/// This class extends UITypeEditor and provides a modal style editor window for any
	/// style data class (NAppearanceStyle derived class). To use this class:
	/// 1. Use the EditorAttribute attribute to specify that a property is edited
	/// using a style editor.
	/// 2. In the EditorAttribute attribute specify that UITypeEditor should be derived 
	/// by this class.
	/// 3. Let NStyleEditorUC handle the modified event
	/// and assign the returned style to the object property in the handler.
	/// </summary>
	public abstract class NAppearanceStyleTypeEditor : NAttributeTypeEditor
	{
		/// <summary>
		/// Every appearance style is edited in NStylePreviewEditor.
		/// </summary>
		public NAppearanceStyleTypeEditor(Type styleType)
		: base(styleType, typeof(NStylePreviewEditor))
		{
		}
		
		#region UITypeEditor Overrides
		
		public override bool GetPaintValueSupported(ITypeDescriptorContext context)
		{
			return true;
		}
		
		public override void PaintValue(PaintValueEventArgs e)
		{
			PaintValueInternal(e.Value as NAppearanceStyle, e);
		}

		#endregion

		#region Overridables

		/// <summary>
		/// A non-appearance or null value is painted by the base editor; otherwise a preview over
		/// black fills the bounds.
		/// </summary>
		protected virtual void PaintValueInternal(NAppearanceStyle appearanceStyle, PaintValueEventArgs e)
		{
			if (appearanceStyle == null)
			{
				base.PaintValue(e);
				return;
			}

			Bitmap bitmap = appearanceStyle.CreatePreview(e.Bounds.Size, Color.Black, 0);

			try
			{
				e.Graphics.DrawImage(bitmap, e.Bounds);
			}
			finally
			{
				// The bitmap is disposed even when drawing throws.
				if (bitmap != null)
				{
					bitmap.Dispose();
				}
			}
		}
		#endregion
	}
}

using System;
using System.Drawing;
using System.Windows.Forms;
using Nevron.UI.WinForm.Controls;

namespace Nevron.Editors
{
	/// <summary>
	/// Style dialog with a live preview of the edited style beside the editor, for the types that register a
	/// preview control.
	/// </summary>
	public class NStylePreviewEditor : NStyleEditor
	{
		#region Overrides
		protected override Size OnStyleEditorCreated(NStyleInfo styleInfo, Rectangle editorBounds)
		{
			if (styleInfo.PreviewControlType == null)
			{
				return base.OnStyleEditorCreated(styleInfo, editorBounds);
			}
			NGroupBox previewGroupBox = new NGroupBox();
			previewGroupBox.Text = "Preview";
			previewGroupBox.Bounds = new Rectangle(editorBounds.Right + 8, editorBounds.Top, 160, 176);
			m_PreviewControl = styleInfo.CreatePreviewControl();
			m_PreviewControl.Bounds = new Rectangle(8, 20, 144, 148);
			previewGroupBox.Controls.Add(m_PreviewControl);
			this.Controls.Add(previewGroupBox);
			return new Size(previewGroupBox.Right - 8, Math.Max(editorBounds.Bottom, previewGroupBox.Bottom) - 8);
		}
		/// <summary>
		/// The preview follows every change of the style.
		/// </summary>
		protected override void OnStyleEditorStyleChanged(object sender, EventArgs e)
		{
			if (m_PreviewControl == null)
			{
				return;
			}
			Nevron.Utility.INAttribute style = StyleEditorControl.Style;
			if (style != null)
			{
				m_PreviewControl.Style = style;
			}
		}
		#endregion

		#region Fields
		private NStylePreviewUC m_PreviewControl;
		#endregion
	}
}

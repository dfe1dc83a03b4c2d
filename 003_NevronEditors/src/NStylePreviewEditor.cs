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
		protected override Size OnArrangeStyleEditor(NStyleInfo styleInfo, Rectangle editorBounds)
		{
			if (styleInfo.PreviewControlType == null)
			{
				return base.OnArrangeStyleEditor(styleInfo, editorBounds);
			}
			if (m_PreviewGroupBox == null)
			{
				m_PreviewGroupBox = new NGroupBox();
				m_PreviewGroupBox.Text = "Preview";
				m_PreviewControl = styleInfo.CreatePreviewControl();
				m_PreviewControl.Bounds = new Rectangle(8, 20, 144, 148);
				m_PreviewGroupBox.Controls.Add(m_PreviewControl);
				this.Controls.Add(m_PreviewGroupBox);
			}
			m_PreviewGroupBox.Bounds = new Rectangle(editorBounds.Right + 8, editorBounds.Top, 160, 176);
			return new Size(m_PreviewGroupBox.Right - 8, Math.Max(editorBounds.Bottom, m_PreviewGroupBox.Bottom) - 8);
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
		private NGroupBox m_PreviewGroupBox;
		private NStylePreviewUC m_PreviewControl;
		#endregion
	}
}

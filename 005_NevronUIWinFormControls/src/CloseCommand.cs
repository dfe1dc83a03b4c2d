using System;
using System.ComponentModel;
using System.Drawing;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// The close button in the caption of a floating toolbar; its text is the Marlett close glyph
	/// set by the toolbar.
	/// </summary>
	[ToolboxItem(false)]
	[DesignTimeVisible(false)]
	internal class CloseCommand : NCommand
	{
		internal CloseCommand()
		{
			m_Kind = LoadType.Caption;
			m_Properties.m_Style = CommandStyle.Text;
			m_Properties.m_bCustomizable = false;
			m_bSystemCommand = true;
		}
		protected internal override string GetTooltip()
		{
			return "Close";
		}
		/// <summary>
		/// A square as high as the caption, less one pixel.
		/// </summary>
		protected internal override void OnMeasure(MeasureCommandEventArgs args)
		{
			args.m_Size = new Size(m_Parent.m_iCaptionHeight - 1, m_Parent.m_iCaptionHeight - 1);
		}
		/// <summary>
		/// The point is ignored: the command sits at the right end of the caption.
		/// </summary>
		protected internal override void SetLocation(Point pt)
		{
			m_VisualState.m_Bounds.Location = new Point(m_Parent.Width - m_VisualState.m_Bounds.Width - 1, 1);
		}
		/// <summary>
		/// Drawn as the floating pendant is, with an X for the glyph.
		/// </summary>
		protected internal override void OnPaint(Graphics g)
		{
			NCommandRenderer renderer = m_Parent.m_Renderer;
			renderer.DrawCommandBackground(this, g);
			renderer.DrawCommandBorder(this, g);
			NColorTable table = renderer.m_Palette.m_ColorTable;
			Rectangle r = m_VisualState.m_Bounds;
			r.Inflate(-4, -4);
			NUIRenderer.DrawX(g, r, m_VisualState.m_State == CommandState.Default ? table.m_CaptionText.Color : table.m_ControlText.Color);
		}
	}
}

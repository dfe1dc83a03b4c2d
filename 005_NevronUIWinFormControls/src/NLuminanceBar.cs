/*
 * Draws a luminance bar as a gradient from white, through the current color's hue and saturation
 * at mid luminance, to black, along the bar's orientation. OnPaint fills the color rectangle with
 * the window color, paints the gradient through DrawColorRect, draws the thumb on top, then
 * outlines the rectangle with the selected-border color of the parent palette or of the global
 * palette.
 */
using System.Windows.Forms;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.ComponentModel;

using Nevron.Utility;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// Enables the user to select the Luminance part of a color.
	/// </summary>
	[
	ToolboxBitmap(typeof(NLuminanceBar), "Resources.ToolboxBitmaps.NLuminanceBar.bmp")
	]
	[
	Designer(typeof(global::Nevron.UI.WinForm.Controls.Design.NColorPoolDesigner)), 
	LicenseProvider(typeof(NRuntimeLicenseProvider))
	]
	public class NLuminanceBar : NColorBar
	{
		#region Constructor
		/// <summary>
		/// Default constructor.
		/// </summary>
		public NLuminanceBar()
		{
		}
		#endregion
		#region Utilities
		/// <summary>
		/// Called to draw the color rectangle.
		/// </summary>
		/// <param name="g"></param>
		/// <param name="r"></param>
		protected internal override void DrawColorRect(Graphics g, Rectangle r)
		{
			LinearGradientMode mode = (m_Orientation == Orientation.Horizontal) 
				? LinearGradientMode.Horizontal : 
				LinearGradientMode.Vertical;

			// The white-to-black endpoints are overridden by the three-stop blend set below, so
			// only the rectangle and direction matter here.
			LinearGradientBrush br = new LinearGradientBrush(r,Color.White,Color.Black,mode);
			
			float h,s,l;
			h = 0;
			s = 0;
			l = 0;
			NColorHelper.ColorToHSL (m_Color, ref h,ref s,ref l);

			ColorBlend cb = new ColorBlend(3);
			cb.Colors[0] = Color.White;
			// Middle stop keeps hue and saturation but forces luminance to 0.5, so even a dark
			// color shows its full tone mid-bar.
			cb.Colors[1] = NColorHelper.HLStoRGB (h, 0.5f, s);
			cb.Colors[2] = Color.Black;
			cb.Positions[0] = 0f;
			cb.Positions[1] = 0.5f;
			cb.Positions[2] = 1f;
			
			br.InterpolationColors = cb;

			g.FillRectangle(br,r);
			br.Dispose();
		}
		/// <summary>
		/// Overrides the OnPaint method.
		/// </summary>
		/// <param name="e"></param>
		protected override void OnPaint(PaintEventArgs e)
		{
			Rectangle cr = GetColorRect();
			Rectangle thumbRect = GetThumbRect();

			e.Graphics.FillRectangle(SystemBrushes.Window, cr);

			DrawColorRect(e.Graphics,cr);
			DrawThumb(e.Graphics,thumbRect);
			
			NPalette palette = NControlHelper.GetParentPalette(this);
			Pen p = new Pen(Color.Black);

			// Falls back to the global palette when no parent palette is found.
			if(palette == null) palette = NUIManager.m_Palette;
				
			p.Color = palette.m_ColorTable.m_SelectedBorder.Color;
			e.Graphics.DrawRectangle(p,cr);
				
			p.Dispose (); 
		}
		#endregion
	}
}

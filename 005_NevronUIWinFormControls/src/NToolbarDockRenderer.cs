using System;
using Microsoft.Win32;
using System.Windows.Forms;
using System.Drawing;
using System.Drawing.Drawing2D;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// Default toolbar dock renderer.
	/// </summary>
	public class NToolbarDockRenderer : NControlRenderer
	{
		#region Construction

		/// <summary>
		/// Default constructor.
		/// </summary>
		public NToolbarDockRenderer()
		{
		}

		/// <summary>
		/// Class constructor.
		/// </summary>
		/// <param name="parent">Parent control.</param>
		public NToolbarDockRenderer(Control parent) : base (parent)
		{
		}

		#endregion

		#region Protected Methods

		#region DrawParentBackground

		/// <summary>
		/// Draws the parent's background.
		/// </summary>
		/// <param name="g">Graphics object with which to draw.</param>
		protected internal override void DrawParentBackground(Graphics g)
		{
			// Get the parent control.
			NToolbarDock dockControl = m_Parent as NToolbarDock;
			if (dockControl == null)
				return;

			// Paint the background.
			if (m_Palette.m_Scheme == ColorScheme.WindowsDefault)
			{
				// In system mode without XP theming, the dock is a flat control color.
				if (!m_Palette.m_XPThemesEnabled)
				{
					g.Clear(m_Palette.m_ColorTable.m_Control.Color);
					return;
				}

				DrawXPBackground(g);
			}
			else
			{
				// Get the screen rectangle.
				Rectangle rScreen = SystemInformation.VirtualScreen;
				// The gradient spans the full virtual screen width at the dock's height.
				rScreen.Height = dockControl.Height;

				// Get the begin and end colors.
				Color begin = GetGradientBeginColor(g);
				Color end = GetGradientEndColor(g);

				// Create the brush.
				LinearGradientBrush gp = new LinearGradientBrush(rScreen, begin, end, 0.0f);
				gp.Blend = m_BackgroundBlend;

				// Translate the graphics to make the screen coordinates zero based.
				float fOffset = dockControl.Left;
				// Shifting left by the dock's Left samples the gradient at the dock's own offset,
				// rather than restarting it at the dock's left edge.
				g.TranslateTransform(-fOffset, 0);

				// Paint.
				g.FillRectangle(gp, rScreen);
				gp.Dispose();
			}
		}

		/// <summary>
		/// Gets the color that begins the gradient dock background.
		/// </summary>
		/// <param name="g">Graphics.</param>
		/// <returns>The color that forms the begin of the gradient.</returns>
		protected internal virtual Color GetGradientBeginColor(Graphics g)
		{
			if (m_Palette.m_Scheme != ColorScheme.WindowsDefault)
				return m_Palette.m_ColorTable.m_ControlDark.Light;

			// In system mode the begin color is interpolated between ControlLightLight and
			// ControlDark with factor 0.2.
			return NColorHelper.InterpolateColors(SystemColors.ControlLightLight, SystemColors.ControlDark, 0.2f);
		}

		/// <summary>
		/// Gets the color that ends the gradient dock background.
		/// </summary>
		/// <param name="g">Graphics.</param>
		/// <returns>The color that forms the end of the gradient.</returns>
		protected internal virtual Color GetGradientEndColor(Graphics g)
		{
			if (m_Palette.m_Scheme != ColorScheme.WindowsDefault)
				return m_Palette.m_ColorTable.m_ControlLight.Light;

			return SystemColors.Control;
		}

		/// <summary>
		/// Draws the background if running under XP.
		/// </summary>
		/// <param name="g">Graphics to use for drawing.</param>
		protected virtual void DrawXPBackground(Graphics g)
		{
			// Get the control's rect.
			Rectangle r = m_Parent.ClientRectangle;
			
			// Paint the background.
			NUIRenderer.DrawThemeBackground (IntPtr.Zero, "REBAR", g, 6, 1, r);

			// Get the dock.
			NToolbarDock dock = (NToolbarDock)m_Parent;

			// Paint the two edges in between toolbars.
			NToolbarDockRow pWindow;
			int nCount = dock.m_Rows.Count;
			DockStyle dockStyle = dock.Dock;

			// The last window is skipped, so edges appear only between toolbars; with fewer than
			// two windows no edges are drawn.
			for (int i = 0; i < nCount - 1; i++)
			{
				// Get the row.
				pWindow = (NToolbarDockRow) dock.m_Rows[i];

				// Get its rectangle.
				r = pWindow.m_StopArea;

				// Draw the two horizontal lines.
				switch (dockStyle)
				{
					// Horizontal docks get the two lines along each toolbar's bottom edge;
					// vertical docks get them along its right edge.
					case DockStyle.Top:
					case DockStyle.Bottom :
					// Draw the line.
					m_Pen.Color = m_Palette.m_ColorTable.m_ControlDark.Color;
					g.DrawLine (m_Pen, r.Left, r.Bottom - 2, r.Right - 1, r.Bottom - 2);

					// Draw the line.
					m_Pen.Color = m_Palette.m_ColorTable.m_ControlLight.Color;
					g.DrawLine (m_Pen, r.Left, r.Bottom - 1, r.Right - 1, r.Bottom - 1);

					continue;
					case DockStyle.Left:
					case DockStyle.Right :
					// Draw the line.
					m_Pen.Color = m_Palette.m_ColorTable.m_ControlDark.Color;
					g.DrawLine (m_Pen, r.Right - 2, r.Top, r.Right - 2, r.Bottom - 1);

					// Draw the line.
					m_Pen.Color = m_Palette.m_ColorTable.m_ControlLight.Color;
					g.DrawLine (m_Pen, r.Right - 1, r.Top, r.Right - 1, r.Bottom - 1);
					continue;
				}
			}
		}

		#endregion

		#endregion
	}
}

/*
 * Base preview renderer that draws a style sample into a rectangle through a GDI graphics device.
 * Render binds the Graphics, draws the preview background, and then runs the hooks in a set order:
 * calculate bounds, set the transform, paint, and restore the transform. Last, it draws the
 * background's frame foreground and unbinds the Graphics. Subclasses set Style to fill the
 * protected style fields, and override the hooks to widen m_CombinedBounds or paint other content.
 * The transform step scales and centres m_CombinedBounds inside the preview area.
 */
using System;
using System.Drawing;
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
	/// Represents the root for all style preview renderers that renders a style. 
	/// </summary>
	public partial class NStylePreviewRenderer : IDisposable
	{
		#region Fields
		/// <summary>
		/// Graphics device reused across Render calls; Dispose releases it and sets it to null.
		/// </summary>
		private GraphicsDeviceGDI m_GraphicsDeviceGDI;
		/// <summary>
		/// Saved by BeginTransform in OnBeforePaintPreview and restored in OnAfterPaintPreview, so
		/// those two must run as a pair.
		/// </summary>
		protected GraphicsState m_GraphicsState;
		
		/// <summary>
		/// Drawn behind every preview; its FrameStyle is also read at the end of Render.
		/// </summary>
		protected NBackgroundStyle m_PreviewBackgroundStyle;
		protected NMargins m_PreviewMargins;
		protected NShadowStyle m_ShapeShadowStyle;
		protected NFillStyle m_ShapeFillStyle; 
		protected NStrokeStyle m_ShapeStrokeStyle;

		/// <summary>
		/// Rectangle passed to the last Render call.
		/// </summary>
		protected RectangleF m_PreviewBounds;
		/// <summary>
		/// Rectangle of the sample shape in untransformed coordinates.
		/// </summary>
		protected RectangleF m_ShapeBounds;
		
		/// <summary>
		/// Everything the preview must show, such as the shape plus shadows; it is fitted into the
		/// preview area.
		/// </summary>
		protected RectangleF m_CombinedBounds;
		#endregion

		#region Properties
		/// <summary> Sets the style to preview.  </summary>
		public virtual INAttribute Style { set { m_PreviewBackgroundStyle = (NBackgroundStyle)value; } }

		/// <summary> Gets or sets the preview margins. </summary>
		public NMargins PreviewMargins { get { return m_PreviewMargins; } set { m_PreviewMargins = value; } }
		#endregion

		#region Methods
		//implementation
		public void Render(Graphics g, RectangleF bounds)
		{
			// The DPI and the control size are set on the length converter before any hook runs,
			// so lengths that depend on the device resolve for this Graphics and size.
			m_PreviewBounds = bounds;
			m_GraphicsDeviceGDI.SetGraphics(g);
			m_GraphicsDeviceGDI.m_LengthConverter.Init(g.DpiX, g.DpiY);
			m_GraphicsDeviceGDI.m_LengthConverter.SetControlSizeF(bounds.Size);

			//first draw a background
			m_GraphicsDeviceGDI.BackgroundStyleRenderer.RenderBackgroundRect(m_PreviewBackgroundStyle, bounds);

			//preview content
			try 
			{
				// Any exception from these four steps is swallowed, so the frame foreground below
				// is still drawn. A failure after OnBeforePaintPreview leaves the transform
				// unrestored.
				OnCalculateBounds(m_GraphicsDeviceGDI);
				OnBeforePaintPreview(m_GraphicsDeviceGDI);
				OnPaintPreview(m_GraphicsDeviceGDI);
				OnAfterPaintPreview(m_GraphicsDeviceGDI);
			}
			catch(Exception)
			{}

			//draw the foreground
			m_GraphicsDeviceGDI.FrameStyleRenderer.RenderFrameForegroundRect(m_PreviewBackgroundStyle.FrameStyle, bounds);
			
			//dispose unused
			m_GraphicsDeviceGDI.DisposeUnusedObjects();
			// Unbinds the Graphics so the device keeps no reference to it between calls.
			m_GraphicsDeviceGDI.SetGraphics(null);
		}
		/// <summary>
		/// Safe to call twice; the second call finds the device already null.
		/// </summary>
		public void Dispose()
		{
			if(m_GraphicsDeviceGDI != null)
			{
				m_GraphicsDeviceGDI.Dispose();
				m_GraphicsDeviceGDI = null;
			}
		}
		/// <summary>
		/// Overridable hook that picks which device shape the base paint draws; by default, the
		/// smooth-edge rectangle.
		/// </summary>
		protected virtual NRectShape GetShapeFromDevice(GraphicsDeviceGDI device)
		{
			return device.SmoothEdgeRect;
		}
		protected virtual void OnBeforePaintPreview(GraphicsDeviceGDI device)
		{
			//calculate scale
			float fHScale = (float)m_ShapeBounds.Width / m_CombinedBounds.Width;
			// For example, a 100×50 shape with 125×60 combined bounds gives 0.8 and 0.833, and the
			// smaller value, 0.8, keeps both sides inside.
			float fVScale = (float)m_ShapeBounds.Height / m_CombinedBounds.Height;
			float fScale = (fHScale > fVScale) ? fVScale : fHScale;

			// The state is saved before any transform so OnAfterPaintPreview can undo all three.
			m_GraphicsState = device.BeginTransform();
			
			//paint
			float fCenterX = m_CombinedBounds.Left + m_CombinedBounds.Width / 2;
			float fCenterY = m_CombinedBounds.Top + m_CombinedBounds.Height / 2;
			// Transforms apply in reverse order to points: the combined centre moves to the
			// origin, is scaled, and then lands at the preview centre.
			device.TranslateTransform(m_PreviewBounds.Width / 2, m_PreviewBounds.Height / 2);
			device.ScaleTransform(fScale, fScale);
			device.TranslateTransform(-fCenterX, -fCenterY);
		}
		protected virtual void OnPaintPreview(GraphicsDeviceGDI device)
		{
			// The shape's rect is set on the device's shared shape each time, so the previous
			// preview's rect never carries over.
			NRectShape shape = GetShapeFromDevice(device);
			shape.m_Rect = m_ShapeBounds;
			
			device.ActivateShadowStyle(m_ShapeShadowStyle);
			shape.RenderShadow();
			// Cleared right after the shadow is drawn, so the fill and stroke pass below has no
			// shadow.
			device.ActivateShadowStyle(null);
			
			device.ActivateFillStyle(m_ShapeFillStyle);
			device.ActivateStrokeStyle(m_ShapeStrokeStyle);
			shape.Render();
		}
		protected virtual void OnAfterPaintPreview(GraphicsDeviceGDI device)
		{
			// Restores the state saved in OnBeforePaintPreview, ending the fit transform.
			device.EndTransform(m_GraphicsState);
		}
		#endregion
	}
}

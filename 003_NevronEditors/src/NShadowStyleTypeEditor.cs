/*
 * Property-grid type editor for shadow styles. It paints a small swatch of the shadow color, over
 * a checkerboard when the color is translucent or the type is None. It also offers static Edit
 * helpers that open the shared style preview editor and return the edited style. A subclass turns
 * off the Automatic option.
 */
using System;
using System.ComponentModel; 
using System.Drawing;
using System.Drawing.Design;
using System.Drawing.Drawing2D;
using Nevron.GraphicsCore;

namespace Nevron.Editors
{
	/// <summary>
	/// Type editor for NShadowStyle.
	/// </summary>
	public class NShadowStyleTypeEditor : NAppearanceStyleTypeEditor
	{
		#region Constructors
		/// <summary>
		/// Registers NShadowStyle as the type this editor handles.
		/// </summary>
		public NShadowStyleTypeEditor() : base(typeof(NShadowStyle))
		{
		}
		#endregion

		#region Overrides
		public override void PaintValue(PaintValueEventArgs pe)
		{
			NShadowStyle style = pe.Value as NShadowStyle;
			// Falls back to the base painting when the value is not a shadow style or the swatch
			// has zero width or height.
			if(style == null || pe.Bounds.Width == 0 || pe.Bounds.Height == 0)
			{
				base.PaintValue (pe);
				return;
			}
			
			HatchBrush hbr;
			// The checkerboard shows through a color with alpha below 255, and stands alone to
			// mark a None shadow, for which no color is painted.
			if(style.m_Color.A != 255 || style.m_nType == ShadowType.None)
			{
				hbr = new HatchBrush(HatchStyle.LargeCheckerBoard, Color.Gray, Color.White);
				pe.Graphics.FillRectangle(hbr, pe.Bounds);
				hbr.Dispose();
			}
			// For a color with alpha 128, the checkerboard from above stays half visible under
			// this fill.
			if(style.m_nType != ShadowType.None)
			{
				SolidBrush sbr = new SolidBrush(style.m_Color);
				pe.Graphics.FillRectangle(sbr, pe.Bounds);
				sbr.Dispose();
			}
		}
		#endregion
		#region Botton Editor
		public static bool Edit(NShadowStyle shadowStyle, out NShadowStyle shadowStyleResult)
		{
			object objectResult = null;
			
			// Opens NStylePreviewEditor for NShadowStyle. The bool result is passed back
			// unchanged.
			bool bResult = NAttributeTypeEditor.Edit(typeof(NStylePreviewEditor), typeof(NShadowStyle), false, shadowStyle, out objectResult);
			
			// A null result stays null; a result of another type throws InvalidCastException here.
			shadowStyleResult = (NShadowStyle)objectResult;
			
			return bResult;
		}
		public static bool Edit(NShadowStyle shadowStyle, bool automaticStyle, out NShadowStyle shadowStyleResult)
		{
			object objectResult = null;
			
			// Same as the overload above, but forwards the caller's automaticStyle flag and the
			// style in the other argument order.
			bool bResult = NAttributeTypeEditor.Edit(typeof(NStylePreviewEditor), typeof(NShadowStyle), shadowStyle, automaticStyle, out objectResult);
			
			shadowStyleResult = (NShadowStyle)objectResult;
			
			return bResult;
		}
		#endregion
	}

	/// <summary>
	/// Type editor for NShadowStyle.
	/// </summary>
	public class NShadowStyleTypeEditorNoAutomatic : NShadowStyleTypeEditor
	{
		#region Properties
		/// <summary>
		/// Returns false for every instance, so this editor never offers the Automatic choice.
		/// </summary>
		public override bool AllowAutomatic
		{
			get
			{
				return false;
			}
		}
		#endregion
		
		#region Constructors
		public NShadowStyleTypeEditorNoAutomatic() : base()
		{
		}
		#endregion
	}
}

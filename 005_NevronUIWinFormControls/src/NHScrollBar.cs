using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;


namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// Represents a Windows horizontal scroll bar.
	/// </summary>
	[LicenseProvider(typeof(Nevron.UI.WinForm.Controls.NControlsLicenseProvider))]
	[ToolboxBitmap(typeof(NHScrollBar), "Resources.ToolboxBitmaps.NHScrollBar.bmp")]
	public class NHScrollBar : NScrollBar
	{
		#region Constructors

		public NHScrollBar()
		{
			m_TopLeftButton.m_Direction		= Direction.Left;
			m_BottomRightButton.m_Direction	= Direction.Right;
			m_ThumbButton.m_Direction		= Direction.Left;
		}
		#endregion

		#region Properties

		/// <summary>
		/// Gets a value indicating the default size of the control. The default implementation returns dimensions that reference the smallest allowable 
		/// dimensions without any scrollbars.
		/// </summary>
		protected override Size DefaultSize
		{
			get
			{
				return new Size(80, SystemInformation.HorizontalScrollBarHeight);
			}
		}

		/// <summary>
		/// Gets the size of the till button.
		/// </summary>
		protected internal override Size ButtonSize
		{
			get
			{
				Size sz	= new Size(SystemInformation.HorizontalScrollBarArrowWidth, Height);

				return sz;
			}
		}

		/// <summary>
		/// Gets or sets the minimum size that this control can be resized to
		/// </summary>
		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public override Size MinimumSize
		{
			get
			{
				int width			= SystemInformation.HorizontalScrollBarArrowWidth;
				int height			= SystemInformation.HorizontalScrollBarHeight;

				return new Size(2*width + 6, height);
			}
			set
			{
			}
		}

		#endregion

		#region Internal Methods

		/// <summary>
		/// This method should be overriden in the derived classes and be used to handle
		/// relative thumb movements.
		/// </summary>
		protected internal override void OnThumbMove(Point pt)
		{
			// The thumb's target position is the pointer minus m_ThumbStart, taken as the offset
			// of the grab point within the thumb; both branches compute the same pt.X -
			// m_ThumbStart.X.
			Size sz						= ButtonSize;

			int oldValue				= m_ThumbStart.X;
			int currentValue;

			if (pt.X >= m_LastThumbPoint.X)
			{
				currentValue			= pt.X - oldValue;
			}
			else
			{
				currentValue			= -(oldValue - pt.X);
			}

			int trackWidth				= Width;

			// Keeps the thumb from moving left of the left arrow button.
			currentValue				= Math.Max(sz.Width, currentValue);

			// Past the last position where the whole thumb still fits before the right arrow, snap
			// to the end value m_Maximum - m_LargeChange instead of mapping the pixel.
			if (currentValue > trackWidth - sz.Width - m_ThumbSize)
			{
				Value					= m_Maximum - m_LargeChange;
			}
			else
			{
				// Converts the clamped pixel back to a value offset from m_Minimum, rounded to the
				// nearest whole value.
				int value				= (int)Math.Round(GetThumbLogicalPosition(currentValue));

				Value					= value + m_Minimum;
			}

			// Stored so the next move can compare against this point.
			m_LastThumbPoint			= pt;
		}

		/// <summary>
		/// Gets the part of the scrollbar when the thumb is being dragged
		/// </summary>
		protected internal override Rectangle GetThumbTrackRect()
		{
			// Returns the part of the track between an arrow button and the thumb on the side that
			// was pressed, or Rectangle.Empty when no track part is pressed.
			Size sz		= ButtonSize;
			Rectangle r	= m_ThumbButton.m_Rect ;

			switch(m_HitState)
			{
				case ScrollBarHitTest.BeforeThumbPressed:
					return new Rectangle(sz.Width, 0, r.Left - sz.Width, Height);

				case ScrollBarHitTest.AfterThumbPressed:
					return new Rectangle(r.Right, 0, Width - sz.Width - r.Right, Height);
				
				default:
					return Rectangle.Empty;
			}
		}

		/// <summary>
		/// Thumb length is the track length scaled by m_LargeChange/(m_Maximum - m_Minimum).
		/// Example: width 100, arrows 17, range 100, large change 20 gives track 66 and thumb
		/// round(66/5) = 13.
		/// </summary>
		protected internal override int GetThumbPixelSize()
		{
			Rectangle r				= ClientRectangle;
			Size sz					= ButtonSize;
			
			double trackSize		= r.Width - sz.Width * 2.0;
			
			float max				= m_Maximum;
			float min				= m_Minimum;
			float span				= m_LargeChange;

			float range				= max - min;

			float newSize			= (float)Math.Round(trackSize/(range/span));

			//
			// Cache to use for hit testing
			//
			m_ThumbSize				= (int)newSize;

			// The drawn thumb is never longer than the track and never shorter than 4 pixels.
			newSize					= (float)Math.Min(Math.Round(trackSize), newSize);
			newSize					= Math.Max(4, newSize);

			return (int)newSize;
		}

		/// <summary>
		/// Maps m_Value to a left edge. Example: track 66, arrows 17, range 100, value 50 gives
		/// round(50*66/100 + 17) = 50.
		/// </summary>
		protected internal override int GetThumbPixelPosition()
		{
			SizeF sz			= ButtonSize;

			float trackLength	= ClientRectangle.Width - sz.Width * 2;
			float range			= m_Maximum - m_Minimum;
			float start			= m_Value - m_Minimum;

			return (int)Math.Round(start * trackLength / range + sz.Width);
		}

		/// <summary>
		/// Inverse of GetThumbPixelPosition: returns a value relative to m_Minimum, so callers add
		/// m_Minimum themselves.
		/// </summary>
		protected internal override float GetThumbLogicalPosition(float pixelPos)
		{
			Size sz		= ButtonSize;

			float trackLength	= ClientRectangle.Width - sz.Width * 2;
			float range			= m_Maximum - m_Minimum;

			return range*(pixelPos - sz.Width)/trackLength ;
		}

		/// <summary>
		/// This method is called when we need to do a hit test 
		/// </summary>
		protected internal override ScrollBarHitTest HitTest(Point pt)
		{	
			// Order matters: the arrow buttons and thumb are tested before the track areas, so a
			// point on a button never counts as track.
			Rectangle topLeft		= m_TopLeftButton.m_Rect;

			if (topLeft.Contains(pt))
			{
				return m_MouseDown ? ScrollBarHitTest.TopLeftPressed : ScrollBarHitTest.TopLeft;
			}

			Rectangle tr			= m_ThumbButton.m_Rect;
			
			if (tr.Contains(pt))
			{
				return m_MouseDown ? ScrollBarHitTest.ThumbPressed : ScrollBarHitTest.Thumb;
			}

			// Any point left of the thumb that missed the left arrow is the track before the
			// thumb.
			if (tr.Left > pt.X)
			{
				return m_MouseDown ? ScrollBarHitTest.BeforeThumbPressed : ScrollBarHitTest.BeforeThumb;
			}

			Rectangle br			= m_BottomRightButton.m_Rect;

			if (br.Contains(pt))
			{
				return m_MouseDown ? ScrollBarHitTest.BottomRightPressed : ScrollBarHitTest.BottomRight;
			}
			
			// Reached only after the right arrow was tested, so this is the track between thumb
			// and right arrow.
			if (pt.X > tr.Right)
			{
				return m_MouseDown ? ScrollBarHitTest.AfterThumbPressed : ScrollBarHitTest.AfterThumb;
			}

			return ScrollBarHitTest.None;
		}
		
		#endregion
	}
}

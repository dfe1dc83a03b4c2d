/*
 * Vertical scroll bar that works like the horizontal one, using Y and Height in place of X and
 * Width. The constructor gives the buttons Top, Bottom and Top directions, which the renderer uses
 * to pick arrows, theme parts and the gripper orientation. ButtonSize is the length reserved at
 * each end. The thumb methods map between the logical range and the pixel track between the two
 * buttons. OnThumbMove turns drag points into Value, and HitTest classifies pointer positions.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;


namespace Nevron.UI.WinForm.Controls
{
	[LicenseProvider(typeof(Nevron.UI.WinForm.Controls.NControlsLicenseProvider))]
	[ToolboxBitmap(typeof(NVScrollBar), "Resources.ToolboxBitmaps.NVScrollBar.bmp")]
	public class NVScrollBar : NScrollBar
	{
		#region Constructors

		public NVScrollBar()
		{
			m_TopLeftButton.m_Direction 	= Direction.Top;
			m_BottomRightButton.m_Direction	= Direction.Bottom;
			m_ThumbButton.m_Direction		= Direction.Top;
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
				return new Size(SystemInformation.VerticalScrollBarWidth, 80);
			}
		}

		protected internal override Size ButtonSize
		{
			get
			{
				// Arrow buttons span the full width; their height is taken twice off Height to get
				// the track length.
				Size sz	= new Size(Width, SystemInformation.VerticalScrollBarArrowHeight);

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
				int width			= SystemInformation.VerticalScrollBarWidth;
				int height			= SystemInformation.VerticalScrollBarArrowHeight;

				return new Size(width, 2*height + 6);
			}
			// Assignments are ignored, so the minimum always follows system metrics: both arrows
			// plus 6 pixels, for example 2*17+6 = 40 with 17-pixel arrows.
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
			Size sz						= ButtonSize;

			int oldValue				= m_ThumbStart.Y;
			int currentValue			;

			if (pt.Y >= m_LastThumbPoint.Y)
			{
				currentValue			= pt.Y - oldValue;
			}
			else
			{
				currentValue			= -(oldValue - pt.Y);
			}

			int trackHeight				= Height;
			
			// Clamped so the thumb never moves above the bottom of the top button.
			currentValue				= Math.Max(sz.Height, currentValue);
			
			// Past the last pixel where the whole thumb fits, Value is pinned to Maximum -
			// LargeChange. Example: Height 200, buttons 17 and thumb 40 give a limit of 143.
			if (currentValue > trackHeight - sz.Height - m_ThumbSize)
			{
				Value					 = m_Maximum - m_LargeChange;
			}
			else
			{
				// Example: Height 200, buttons 17, range 100, pixel 90 gives 100*(90-17)/166 ≈
				// 43.98, which rounds to 44 before Minimum is added.
				int value				= (int)Math.Round(GetThumbLogicalPosition(currentValue));
				
				Value					= value + m_Minimum;
			}
			
			m_LastThumbPoint			= pt;
		}

		protected internal override Rectangle GetThumbTrackRect()
		{
			Size sz		= ButtonSize;
			Rectangle r	= m_ThumbButton.m_Rect ;

			switch(m_HitState)
			{
				case ScrollBarHitTest.BeforeThumbPressed:
					return new Rectangle(0, sz.Height, Width, r.Top - sz.Height);

				case ScrollBarHitTest.AfterThumbPressed:
					// Page-down area: from the thumb's bottom to the top of the bottom button;
					// other hit states return an empty rectangle.
					return new Rectangle(0, r.Bottom, Width,   Height - r.Bottom - sz.Height);
				
				default:
					return Rectangle.Empty;
			}
		}

		protected internal override int GetThumbPixelSize()
		{
			Rectangle r				= ClientRectangle;
			Size sz					= ButtonSize;
			
			// The thumb length is the track scaled by LargeChange/range. Example: a 166-pixel
			// track with range 100 and LargeChange 10 gives 16.6, which rounds to 17.
			float trackSize			= r.Height - sz.Height * 2;
			
			float max				= m_Maximum;
			float min				= m_Minimum;
			float span				= m_LargeChange;

			float range				= max - min;

			float newSize			= (float)Math.Round(trackSize/(range/span));

			//
			// Cache to use for hit testing
			//
			m_ThumbSize				= (int)newSize;
	
			// m_ThumbSize keeps the size before clamping, for OnThumbMove's end test. The returned
			// size is limited to the track and is never below 4 pixels.
			newSize = (float)Math.Min(Math.Round(trackSize), newSize);
			newSize = Math.Max(4, newSize);

			return (int)newSize;
		}

		protected internal override int GetThumbPixelPosition()
		{
			SizeF sz			= ButtonSize;

			float trackLength	= ClientRectangle.Height - sz.Height * 2;
			float range			= m_Maximum - m_Minimum;
			float start			= m_Value - m_Minimum;

			// Example: Minimum 0, Maximum 100, Value 50, track 166 and button 17 give
			// 50*166/100+17 = 100.
			return (int)Math.Round(start * trackLength / range + sz.Height);
		}

		protected internal override float GetThumbLogicalPosition(float pixelPos)
		{
			Size sz		= ButtonSize;

			float trackLength	= ClientRectangle.Height - sz.Height * 2;
			float range			= m_Maximum - m_Minimum;

			return range*(pixelPos - sz.Height)/trackLength ;
		}

		/// <summary>
		/// Tests in order: top button, thumb, above the thumb, bottom button, then below the thumb.
		/// The bottom button therefore wins over the below-thumb area. m_MouseDown picks the
		/// Pressed variant of each result.
		/// </summary>
		protected internal override ScrollBarHitTest HitTest(Point pt)
		{	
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

			if (tr.Top > pt.Y)
			{
				return m_MouseDown ? ScrollBarHitTest.BeforeThumbPressed : ScrollBarHitTest.BeforeThumb;
			}

			Rectangle br			= m_BottomRightButton.m_Rect;

			if (br.Contains(pt))
			{
				return m_MouseDown ? ScrollBarHitTest.BottomRightPressed : ScrollBarHitTest.BottomRight;
			}
			
			if (pt.Y > tr.Bottom)
			{
				return m_MouseDown ? ScrollBarHitTest.AfterThumbPressed : ScrollBarHitTest.AfterThumb;
			}

			return ScrollBarHitTest.None;
		}
		
		#endregion
	}
}

/*
 * Holds one tab: its text, image index and state flags, plus layout computed from the shared tab
 * settings, namely image and text rectangles and an outline path for drawing. Update(info) stores
 * the settings, computes the image rectangle, then the text rectangle, which reads m_ImageRect,
 * and finally the path. The tab's bounds and measured text size must already be set before Update
 * runs. Only text and image index are serialized; the deserialization constructor resets all other
 * state through InitDefault. The tab owns its GraphicsPath and releases it in Dispose.
 */
using System;
using System.Drawing;
using System.Drawing.Text;
using System.ComponentModel;
using System.Drawing.Drawing2D;
using System.Windows.Forms;
using System.Runtime.Serialization;

namespace Nevron.UI.WinForm.Controls
{
	#region NTab

	[Serializable()]
	public class NTab : IDisposable, ISerializable
	{
		#region Internal Members

		// State
		[NonSerialized()]internal NTabInfo		m_Info;
		[NonSerialized()]internal bool			m_bSelected;
		[NonSerialized()]internal bool			m_bPressed;
		[NonSerialized()]internal bool			m_bHovered;
		[NonSerialized()]internal bool			m_bFocused;
		[NonSerialized()]internal bool			m_bDragged;
		[NonSerialized()]internal bool			m_bVisible;
		[NonSerialized()]internal bool			m_bCloseHovered;
		[NonSerialized()]internal bool			m_bClosePressed;
		/// <summary>
		/// Stays -1 until the tab is given a position; ToString reports it.
		/// </summary>
		[NonSerialized()]internal int			m_iIndex;
		[NonSerialized()]internal bool			m_bFirst;
		[NonSerialized()]internal bool			m_bLast;
		[NonSerialized()]internal bool			m_bPrevSelected;
		[NonSerialized()]internal bool			m_bNextSelected;
		[NonSerialized()]internal bool			m_bSelectable;
		[NonSerialized()]internal bool			m_bOwnerDraw;
		[NonSerialized()]internal bool			m_bSeparator;
		
		// Content
		internal int			m_iImageIndex;
		/// <summary>
		/// GetObjectData writes only text and image index, so the property bag and tooltip text are
		/// not persisted.
		/// </summary>
		internal string			m_sText;
		internal string			m_sPropertyBag;
		internal string			m_sToolTipText;

		// Layout
		[NonSerialized()]internal Size			m_TextSize;
		/// <summary>
		/// Source rectangle from which the image rectangle, the text rectangle and the outline path
		/// are all derived.
		/// </summary>
		[NonSerialized()]internal Rectangle		m_Bounds;
		[NonSerialized()]internal Rectangle		m_ContentBounds;
		[NonSerialized()]internal Rectangle		m_ImageRect;
		[NonSerialized()]internal Rectangle		m_TextRect;
		/// <summary>
		/// Created in InitDefault, reset on every UpdatePath, and disposed in Dispose(true).
		/// </summary>
		[NonSerialized()]internal GraphicsPath	m_Path;

		// Other
		[NonSerialized()]internal bool			m_bDisposed;
		/// <summary>
		/// Caller-supplied object, cleared when the tab is disposed.
		/// </summary>
		[NonSerialized()]internal object		m_Param;

		#endregion

		#region Constructors

		public NTab()
		{
			InitDefault();
		}

		public NTab(object param) : this()
		{
			m_Param = param;
		}

		/// <summary>
		/// The finalizer runs Dispose(false), which only sets the disposed flag and leaves the path
		/// untouched.
		/// </summary>
		~NTab()
		{
			Dispose(false);
		}
		#endregion

		#region IDisposable Membrs

		public void Dispose()
		{
			Dispose(true);
			GC.SuppressFinalize(this);
		}

		/// <summary>
		/// Later calls return early once m_bDisposed is set, so the path is disposed at most once.
		/// </summary>
		protected virtual void Dispose(bool disposing) 
		{
			if(m_bDisposed == true) 
				return;

			if(disposing)
			{
				// dispose path
				m_Path.Dispose();

				// release param
				m_Param = null;
			}
			m_bDisposed = true; 
		} 
		#endregion

		#region ISerializable Membrs

		public void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			info.AddValue("text", m_sText);
			info.AddValue("imageIndex", m_iImageIndex);
		}

		protected NTab(SerializationInfo info, StreamingContext context)
		{
			// Defaults are applied first so that all non-serialized state is valid, then the
			// stored values overwrite text and image index.
			InitDefault();

			m_sText = info.GetString("text");
			m_iImageIndex = info.GetInt32("imageIndex");
		}

		#endregion

		#region Overrides

		public override string ToString()
		{
			// A tab not yet placed prints as "NTab -1".
			return "NTab "+m_iIndex;
		}

		#endregion

		#region Public Functions

		/// <summary>
		/// Empty virtual hooks: the base tab itself adds no painting or measuring.
		/// </summary>
		protected internal virtual void OnPaint(Graphics g)
		{
		}

		protected internal virtual void OnMeasure(NMeasureStringInfo info)
		{
		}

		#endregion

		#region Private Functions

		internal Image GetImage()
		{
			// Returns null with no image list, or when the index is outside 0..Count-1. For
			// example, Count 3 with index 3 gives null.
			if(m_Info.ImageList == null)
				return null;

			if(m_iImageIndex < 0 || m_iImageIndex > m_Info.ImageList.Images.Count - 1)
				return null;
				
			return m_Info.ImageList.Images[m_iImageIndex];
		}
		
		internal void Update()
		{
			Update(m_Info);
		}
			
		/// <summary>
		/// The order matters. The text methods read m_ImageRect, so the image rectangle must be
		/// stored first. The path depends only on bounds, selection and settings.
		/// </summary>
		internal void Update(NTabInfo info)
		{
			m_Info = info;
			m_ImageRect	= GetImageRect();
			m_TextRect = GetTextRect();
			UpdatePath();
		}

		/// <summary>
		/// A new tab is visible and selectable, has index and image index -1, and the text "NTab".
		/// </summary>
		protected virtual void InitDefault()
		{
			// State
			m_bVisible	= true;
			m_bSelectable	= true;
			m_TextSize	= Size.Empty;

			// Layout
			m_Path		= new GraphicsPath();
			m_Bounds		= Rectangle.Empty;
			m_ContentBounds	= Rectangle.Empty;

			// Flags
			m_bSelected	= false;
			m_bHovered	= false;
			m_bPressed	= false;
			m_bCloseHovered	= false;
			m_bClosePressed	= false;

			// Other
			m_iIndex		= -1;
			m_iImageIndex		= -1;
			m_Info		= NTabInfo.Default;
			m_Param		= null;
			m_sText		= "NTab";

			// Prop bag
			m_sPropertyBag = null;
		}

		protected virtual Rectangle GetImageRect()
		{
			Image image = GetImage();

			if(image == null)
				return Rectangle.Empty;

			// bPaint is true only for a selected tab in Standard style. Only such tabs shift their
			// image by SelectedTabOffset.
			bool offset	= m_Info.Style == TabStyle.Standard;
			bool bPaint = m_bSelected && offset; 

			Rectangle imageRect	= Rectangle.Empty;

			switch(m_Info.Align)
			{
				case TabAlign.Top:
				case TabAlign.Bottom:
				{
					// Styles sensitive
					switch(m_Info.TextOrientation)
					{
						case TextOrientation.Automatic:
						case TextOrientation.Horizontal:
						{
							// The image is dropped when the tab is under 22 pixels along the
							// direction the text runs. For top and bottom tabs, Automatic counts
							// as horizontal; for left and right tabs it counts as vertical.
							if(m_Bounds.Width < 22)
								return Rectangle.Empty;

							break;
						}
						case TextOrientation.Vertical:
						{
							if(m_Bounds.Height < 22)
								return Rectangle.Empty;

							break;
						}
					}
					imageRect	= m_Info.Align == TabAlign.Top ? GetImageRectTop(bPaint) : GetImageRectBottom(bPaint);
					break;
				}
				case TabAlign.Left:
				case TabAlign.Right:
				{
					// Styles sensitive
					switch(m_Info.TextOrientation)
					{
						case TextOrientation.Automatic:
						case TextOrientation.Vertical:
						{
							if(m_Bounds.Height < 22)
								return Rectangle.Empty;

							break;
						}
						case TextOrientation.Horizontal:
						{
							if(m_Bounds.Width < 22)
								return Rectangle.Empty;

							break;
						}
					}
					imageRect = m_Info.Align == TabAlign.Left ? GetImageRectLeft(bPaint) : GetImageRectRight(bPaint);
					break;
				}
			}
			return imageRect;
		}
        
		/// <summary>
		/// Horizontal text puts the image at the left padding, centered vertically with rounding.
		/// For example, Height 24 and image 16 give an offset of 4. Vertical text centers it
		/// horizontally below the top padding. A selected tab moves up by SelectedTabOffset.
		/// </summary>
		protected virtual Rectangle GetImageRectTop(bool offset)
		{
			// Get the size of the image
			Size  size   = m_Info.ImageSize;
            
			// Calculate the left of the rect
			// Center the image vertically
			Rectangle rect			= m_Bounds;
			int iVCenter			= 0;
			int iLeft				= 0;
			int iTop				= 0;
			int iPadding			= NTabStrip.TabPadding;

			switch(m_Info.TextOrientation)
			{
				case TextOrientation.Automatic:
				case TextOrientation.Horizontal:
				{
					iLeft  = rect.Left + iPadding;
					iVCenter  = (int)Math.Round((rect.Height - size.Height) / 2.0);
					iTop   = rect.Top + iVCenter;
			
					if(offset)
						iTop -= m_Info.SelectedTabOffset;

					break;
				}
				case TextOrientation.Vertical:
				{
					iVCenter  = (int)Math.Round((rect.Width - size.Width) / 2.0);
					iLeft  = rect.Left + iVCenter;
					iTop   = rect.Top + iPadding;
					if(offset)
						iTop -= m_Info.SelectedTabOffset;
					
					break;
				}
			}
			return new Rectangle(iLeft, iTop, size.Width, size.Height);
		}

		/// <summary>
		/// Horizontal centering here uses integer division rather than rounding. Vertical text puts
		/// the image at the bottom padding. A selected tab moves down by SelectedTabOffset.
		/// </summary>
		protected virtual Rectangle GetImageRectBottom(bool offset)
		{
			// Image size
			Size size = m_Info.ImageSize;
            
			// Calculate the left of the rect
			// Center the image vertically
			Rectangle rect		  = m_Bounds;

			int iPadding		  = NTabStrip.TabPadding;
			
			int iLeft             = 0;
			int iTop              = 0;
			int iVOffset		  = 0;
			int iVCenter		  = 0;
			int iWithPadding      = m_Info.Style == TabStyle.Buttons ? 0 : 0;

			switch(m_Info.TextOrientation)
			{
				case TextOrientation.Automatic:
				case TextOrientation.Horizontal:
				{
					iLeft = rect.Left + iPadding;
					iVOffset = rect.Height - size.Height;
					iVCenter = iVOffset / 2;
					iTop  = rect.Top + iVCenter + iWithPadding;

					if(offset)
						iTop += m_Info.SelectedTabOffset;

					break;
				}
				case TextOrientation.Vertical:
				{
					iVCenter = (int)Math.Round((rect.Width - size.Width) / 2.0);
					iLeft = rect.Left + iVCenter;
					iTop   = rect.Bottom - size.Height - iPadding;
					if(offset)
						iTop += m_Info.SelectedTabOffset;

					break;
				}
			}
			return new Rectangle(iLeft, iTop, size.Width, size.Height);
		}

		/// <summary>
		/// For vertical text the image is centered across the width and sits at the bottom padding.
		/// For horizontal text it sits at the left padding. A selected tab moves left by
		/// SelectedTabOffset.
		/// </summary>
		protected virtual Rectangle GetImageRectLeft(bool offset)
		{
			// Image size
			Size size = m_Info.ImageSize;
            
			// Calculate the left of the rect
			// Center the image vertically
			Rectangle rect		  = m_Bounds;

			int iLeft             = 0;
			int iTop              = 0;
			int iHCenter          = 0;

			int iPadding		  = NTabStrip.TabPadding;


			switch(m_Info.TextOrientation)
			{
				case TextOrientation.Automatic:
				case TextOrientation.Vertical:
				{
					iHCenter = (int)Math.Round((rect.Width - size.Width) / 2.0);
					iLeft = rect.Left + iHCenter;
					iTop   = rect.Bottom - size.Height - iPadding;
					if(offset)
						iLeft -= m_Info.SelectedTabOffset;

					break;
				}
				case TextOrientation.Horizontal:
				{
					iLeft = rect.Left + iPadding;
					iHCenter = (int)Math.Round((rect.Height - size.Height) / 2.0);
					iTop  = rect.Top + iHCenter;

					if(offset)
						iLeft -= m_Info.SelectedTabOffset;

					break;
				}
			}
			return new Rectangle(iLeft, iTop, size.Width, size.Height);
		}

		/// <summary>
		/// For vertical text the image sits at the top padding. For horizontal text it sits at the
		/// right padding. A selected tab moves right by SelectedTabOffset.
		/// </summary>
		protected virtual Rectangle GetImageRectRight(bool offset)
		{
			// Image size
			Size size = m_Info.ImageSize;
            
			// Calculate the left of the rect
			// Center the image vertically
			Rectangle rect		  = m_Bounds;

			int iLeft             = 0;
			int iTop              = 0;
			int iHCenter          = 0;

			int iPadding		  = NTabStrip.TabPadding;

			switch(m_Info.TextOrientation)
			{
				case TextOrientation.Automatic:
				case TextOrientation.Vertical:
				{
					iHCenter = (int)Math.Round((rect.Width - size.Width) / 2.0);
					iLeft = rect.Left + iHCenter;
					iTop   = rect.Top + iPadding;
					if(offset)
						iLeft += m_Info.SelectedTabOffset;

					break;
				}
				case TextOrientation.Horizontal:
				{
					iLeft = rect.Right - size.Width - iPadding;
					iHCenter = (int)Math.Round((rect.Height - size.Height) / 2.0);
					iTop  = rect.Top + iHCenter;

					if(offset)
						iLeft += m_Info.SelectedTabOffset;

					break;
				}
			}
			return new Rectangle(iLeft, iTop, size.Width, size.Height);
		}

		protected virtual Rectangle GetTextRect()
		{
			// Invisible text
			if(m_TextSize.Width == 0 || m_TextSize.Height == 0)
				return Rectangle.Empty;
            
			// TextVisibility sensitive
			if(m_Info.TextVisibility == TabTextVisibility.SelectedOnly && !m_bSelected)
				return Rectangle.Empty;

			bool offset	  = m_Info.Style == TabStyle.Standard;
			bool bPaint = m_bSelected && offset; 
			switch(m_Info.Align)
			{
				case TabAlign.Top:
					return GetTextRectTop(bPaint);
				case TabAlign.Bottom:
					return GetTextRectBottom(bPaint);
				case TabAlign.Left:
					return GetTextRectLeft(bPaint);
				case TabAlign.Right:
					return GetTextRectRight(bPaint);
				default:
					return Rectangle.Empty;;
			}
		}

		/// <summary>
		/// textExists is true when m_ImageRect is non-empty; it then adds the image-text spacing to
		/// the padding and moves the text past the image. Width is capped by the space left. For
		/// example, bounds width 100, image 16, iLeftPadding 20 and text 80 give min(80, 64) = 64.
		/// With no image the text moves one pixel right.
		/// </summary>
		protected virtual Rectangle GetTextRectTop(bool offset)
		{
			// Get the size
			Size			size			= m_TextSize;
			Rectangle		rect			= m_Bounds;
			Rectangle		imageRect		= m_ImageRect;
			bool			textExists		= imageRect != Rectangle.Empty;

			int				iLeft			= 0;
			int				iTop			= 0;
			int				iH				= 0;
			int				iW				= 0;

			int				iHCenter;
			int				iVCenter;

			int				iPadding		= NTabStrip.TabPadding;
			int				iSpacing		= NTabStrip.ImageTextSpacing;

			int				iLeftPadding	= textExists ? (2 * iPadding + iSpacing) : (2 * iPadding);

			switch(m_Info.TextOrientation)
			{
				case TextOrientation.Automatic:
				case TextOrientation.Horizontal:
				{
					iW		   = Math.Min(size.Width, rect.Width - imageRect.Width - iLeftPadding);
					iH		   = size.Height;
					iVCenter   = (rect.Height - size.Height) / 2;
					iTop	   = offset ? rect.Top + iVCenter - m_Info.SelectedTabOffset : rect.Top + iVCenter;
					iLeft	   = rect.Left + iPadding;
					if(textExists)
						iLeft += imageRect.Width + iSpacing;
					else
						iLeft++;

					break;
				}
				case TextOrientation.Vertical:
				{
					// Vertical text swaps the measured size: the text width becomes the
					// rectangle's height, and the text height its width.
					iH		   = Math.Min(size.Width, rect.Height - imageRect.Height - iLeftPadding);
					iW		   = size.Height;
					iHCenter   = (rect.Width - size.Height) / 2;
					iTop	   = offset ? rect.Top + iPadding - m_Info.SelectedTabOffset : rect.Top + iPadding;
					if(textExists)
						iTop  += imageRect.Height + iSpacing;
					
					iLeft	   = rect.Left + iHCenter;

					break;
				}
			}

			return new Rectangle(iLeft, iTop, iW, iH);
		}

		/// <summary>
		/// Mirrors the top layout, but a selected tab moves down. Vertical text is anchored to the
		/// bottom padding and pushed up past the image, which also sits at the bottom.
		/// </summary>
		protected virtual Rectangle GetTextRectBottom(bool offset)
		{
			// Get the size
			Size			size			= m_TextSize;
			Rectangle		rect			= m_Bounds;
			Rectangle		imageRect		= m_ImageRect;
			bool			textExists		= imageRect != Rectangle.Empty;

			int				iLeft			= 0;
			int				iTop			= 0;
			int				iH				= 0;
			int				iW				= 0;

			int				iHCenter;
			int				iVCenter;

			int				iPadding		= NTabStrip.TabPadding;
			int				iSpacing		= NTabStrip.ImageTextSpacing;

			int				iLeftPadding	= (textExists ? (2 * iPadding + iSpacing) : 2*iPadding);
			int				iWithPadding    = m_Info.Style == TabStyle.Buttons ? 0 : 0;

			switch(m_Info.TextOrientation)
			{
				case TextOrientation.Automatic:
				case TextOrientation.Horizontal:
				{
					iW		   = Math.Min(size.Width, rect.Width - iLeftPadding - imageRect.Width);
					iH		   = size.Height;
					iVCenter   = (rect.Height - iH) / 2 + iWithPadding;
					iTop	   = offset ? rect.Top + iVCenter + m_Info.SelectedTabOffset : rect.Top + iVCenter;
					iLeft	   = rect.Left + iPadding;
 					if(textExists)
 						iLeft += imageRect.Width + iSpacing;
 					else
 						iLeft++;                   

					break;
				}
				case TextOrientation.Vertical:
				{
					iH		   = Math.Min(size.Width, rect.Height - imageRect.Height - iLeftPadding);
					iW		   = size.Height;
					iHCenter   = (rect.Width - size.Height) / 2;
					iTop	   = offset ? rect.Bottom - iPadding - iH + m_Info.SelectedTabOffset : rect.Bottom - iPadding - iH;
					if(textExists)
						iTop  -= imageRect.Height + iSpacing;
					
					iLeft	   = rect.Left + iHCenter;

					break;
				}
			}

			return new Rectangle(iLeft, iTop, iW, iH);
		}

		/// <summary>
		/// Vertical text starts at the top padding with no image adjustment, since the left-aligned
		/// image sits at the bottom. A selected tab moves left by SelectedTabOffset.
		/// </summary>
		protected virtual Rectangle GetTextRectLeft(bool offset)
		{
			// Get the size
			Size			size			= m_TextSize;
			Rectangle		rect			= m_Bounds;
			Rectangle		imageRect		= m_ImageRect;
			bool			textExists		= imageRect != Rectangle.Empty;

			int				iLeft			= 0;
			int				iTop			= 0;
			int				iH				= 0;
			int				iW				= 0;

			int				iHCenter;
			int				iVCenter;

			int				iPadding		= NTabStrip.TabPadding;
			int				iSpacing		= NTabStrip.ImageTextSpacing;

			int				iLeftPadding	= textExists ? 2 * iPadding + iSpacing : 2 * iPadding;
			
			switch(m_Info.TextOrientation)
			{
				case TextOrientation.Automatic:
				case TextOrientation.Vertical:
				{
					iH		   = Math.Min(size.Width, rect.Height - iLeftPadding - imageRect.Height);
					iW		   = size.Height;
					iHCenter   = (rect.Width - iW) / 2;
					iLeft	   = offset ? rect.Left + iHCenter - m_Info.SelectedTabOffset : rect.Left + iHCenter;
					iTop	   = rect.Top + iPadding;

					break;
				}
				case TextOrientation.Horizontal:
				{
					iW		   = Math.Min(size.Width, rect.Width - imageRect.Width - iLeftPadding);
					iH		   = size.Height;
					iVCenter   = (rect.Height - size.Height) / 2;
					iTop	   = rect.Top + iVCenter;
					iLeft	   = offset ? rect.Left + iPadding - m_Info.SelectedTabOffset : rect.Left + iPadding;
 					if(textExists)
 						iLeft += imageRect.Width + iSpacing;
 					else
 						iLeft++;
					
					break;
				}
			}

			return new Rectangle(iLeft, iTop, iW, iH);
		}

		/// <summary>
		/// Vertical text goes below the image, which sits at the top. Horizontal text is
		/// right-aligned and pushed left of the image at the right edge. A selected tab moves right
		/// by SelectedTabOffset.
		/// </summary>
		protected virtual Rectangle GetTextRectRight(bool offset)
		{
			// Get the size
			Size			size			= m_TextSize;
			Rectangle		rect			= m_Bounds;
			Rectangle		imageRect		= m_ImageRect;
			bool			textExists		= imageRect != Rectangle.Empty;

			int				iLeft			= 0;
			int				iTop			= 0;
			int				iH				= 0;
			int				iW				= 0;

			int				iHCenter;
			int				iVCenter;

			int				iPadding		= NTabStrip.TabPadding;
			int				iSpacing		= NTabStrip.ImageTextSpacing;

			int				iLeftPadding	= textExists ? 2 * iPadding + iSpacing : 2 * iPadding;

			switch(m_Info.TextOrientation)
			{
				case TextOrientation.Automatic:
				case TextOrientation.Vertical:
				{
					iH		   = Math.Min(size.Width, rect.Height - iLeftPadding - imageRect.Height);
					iW		   = size.Height;
					iHCenter   = (rect.Width - iW) / 2;
					iLeft	   = offset ? rect.Left + iHCenter + m_Info.SelectedTabOffset : rect.Left + iHCenter;
					iTop	   = rect.Top + iPadding;
					if(textExists)
						iTop  += imageRect.Height + iSpacing;

					break;
				}
				case TextOrientation.Horizontal:
				{
					iW		   = Math.Min(size.Width, rect.Width - imageRect.Width - iLeftPadding);
					iH		   = size.Height;
					iVCenter   = (rect.Height - size.Height) / 2;
					iTop	   = rect.Top + iVCenter;
					iLeft	   = offset ? rect.Right - iPadding - iW + m_Info.SelectedTabOffset : rect.Right - iPadding - iW;
					if(textExists)
						iLeft -= imageRect.Width + iSpacing;
					
					break;
				}
			}

			return new Rectangle(iLeft, iTop, iW, iH);
		}

		
		/// <summary>
		/// Builds the outline. Rounded corners go only on the side away from the content, and the
		/// side facing the content stays straight. A corner width of 0 gives a plain rectangle.
		/// </summary>
		internal void UpdatePath()
		{
			Rectangle rect = m_Bounds;
			int iOffset    = m_Info.SelectedTabOffset;
			int iCorner	   = m_Info.CurveWidth;

			m_Path.Reset();
			switch(m_Info.Align)
			{
				case TabAlign.Top:
				{
					// A selected top tab grows by the offset on all sides and one more pixel
					// downward. For example, (10,5,60,20) with offset 2 becomes (8,3,64,25).
					if(m_bSelected)
					{
						rect.Inflate(iOffset, iOffset);

						rect.Height += 1;
					}
				
					if(iCorner == 0)
						m_Path.AddRectangle(rect);
					else
					{
						m_Path.AddArc(rect.Left, rect.Top, 2 * iCorner, 2 * iCorner , 180, 90);
						m_Path.AddLine(rect.Left + iCorner, rect.Top, rect.Right - iCorner, rect.Top);
						m_Path.AddArc(rect.Right - 2 * iCorner, rect.Top, 2 * iCorner, 2 * iCorner, -90, 90);
						m_Path.AddLine(rect.Right, rect.Top + iCorner, rect.Right, rect.Bottom);
						m_Path.AddLine(rect.Right, rect.Bottom, rect.Left, rect.Bottom);
					}
					break;
				}
				case TabAlign.Bottom:
				{
					// A selected bottom tab widens by the offset and extends down by the offset,
					// plus one pixel upward. For example, (10,5,60,20) with offset 2 becomes
					// (8,4,64,23).
					if(m_bSelected)
					{
						rect.Inflate(iOffset, 0);	
						rect.Height += iOffset;
						rect.Y -= 1;
						rect.Height += 1;
					}
				
					if(iCorner == 0)
						m_Path.AddRectangle(rect);
					else
					{
						m_Path.AddArc(rect.Left, rect.Bottom - 2 * iCorner, 2 * iCorner, 2 * iCorner, 180, -90);
						m_Path.AddLine(rect.Left + iCorner, rect.Bottom, rect.Right - iCorner, rect.Bottom);
						m_Path.AddArc(rect.Right - 2 * iCorner, rect.Bottom - 2 * iCorner, 2 * iCorner, 2 * iCorner, 90, -90);
						m_Path.AddLine(rect.Right, rect.Bottom - iCorner, rect.Right, rect.Top);
						m_Path.AddLine(rect.Right, rect.Top, rect.Left, rect.Top);
					}
					break;
				}
				case TabAlign.Left:
				{
					// A selected left tab grows by the offset on all sides and one more pixel to
					// the right, toward the content.
					if(m_bSelected)
					{
						// inflate
						rect.Inflate(iOffset, iOffset);
						rect.Width += 1;
					}
				
					if(iCorner == 0)
						m_Path.AddRectangle(rect);
					else
					{
						m_Path.AddArc(rect.Left, rect.Top, 2 * iCorner, 2 * iCorner, 270, -90);
						m_Path.AddLine(rect.Left, rect.Top + iCorner, rect.Left, rect.Bottom - iCorner);
						m_Path.AddArc(rect.Left, rect.Bottom - 2 * iCorner, 2 * iCorner, 2 * iCorner, 180, -90);
						m_Path.AddLine(rect.Left + iCorner, rect.Bottom, rect.Right, rect.Bottom);
						m_Path.AddLine(rect.Right, rect.Bottom, rect.Right, rect.Top);
						m_Path.AddLine(rect.Right, rect.Top, rect.Left + iCorner, rect.Top);
					}
					break;
				}
				case TabAlign.Right:
				{
					// A selected right tab grows vertically by the offset, extends right by the
					// offset, and gains one pixel on the left, toward the content.
					if(m_bSelected)
					{
						// inflate
						rect.Inflate(0, iOffset);
                                                 
						// move right
						rect.Width += iOffset;
						rect.X -= 1;
						rect.Width += 1;
					}
				
					if(iCorner == 0)
						m_Path.AddRectangle(rect);
					else
					{
						m_Path.AddArc(rect.Right - 2 * iCorner, rect.Top, 2 * iCorner, 2 * iCorner, -90, 90);
						m_Path.AddLine(rect.Right, rect.Top + iCorner, rect.Right, rect.Bottom - iCorner);
						m_Path.AddArc(rect.Right - 2 * iCorner, rect.Bottom - 2 * iCorner, 2 * iCorner, 2 * iCorner, 0, 90);
						m_Path.AddLine(rect.Right - iCorner, rect.Bottom, rect.Left, rect.Bottom);
						m_Path.AddLine(rect.Left, rect.Bottom, rect.Left, rect.Top);
						m_Path.AddLine(rect.Left, rect.Top, rect.Right - iCorner, rect.Top);
					}
					break;
				}
			}

			// Closing every figure joins the last line back to the first arc, so the outline can
			// be filled.
			m_Path.CloseAllFigures();
		}

		#endregion

		#region Public Properties

		[Browsable(false)]
		public bool Selected
		{
			get{ return m_bSelected; }
		}
		
		[Browsable(false)]
		public bool Hovered
		{
			// Reports hover only when hot tracking is on in the shared settings.
			get{ return m_bHovered && m_Info.HotTrack; }
		}
		
		[Browsable(false)]
		public GraphicsPath Path
		{
			get{ return m_Path; }
		}

		[Browsable(false)]
		public Rectangle Bounds
		{
			get{ return m_Bounds; }
		}

		[Browsable(false)]
		public Size TextSize
		{
			get{ return m_TextSize; }
		}
        
		[Browsable(false)]
		public Rectangle ImageBounds
		{
			// Recomputed on every read rather than returning the cached m_ImageRect. TextBounds
			// likewise recomputes, but it still uses the cached image rectangle.
			get{ return GetImageRect(); }
		}
        
		[Browsable(false)]
		public Rectangle TextBounds
		{
			get{ return GetTextRect(); }
		}

		[Browsable(false)]
		public object Param
		{
			get{ return m_Param; }
			set{ m_Param = value; }
		}

		/// <summary>
		/// Setting text or image index stores only the value; Update must run again before the
		/// rectangles and path reflect it.
		/// </summary>
		public string Text
		{
			get{ return m_sText; }
			set{ m_sText = value; }
		}	
		
		public int ImageIndex
		{
			get{ return m_iImageIndex; }
			set{ m_iImageIndex = value; }
		}

		#endregion
	}
	#endregion NTab
}

/*
 * Holds the layout and interactive state of one part of an NScrollBar: an arrow button or the
 * thumb. The parent fills m_Rect and m_ArrowRect and calls UpdateState. UpdateState works out the
 * state from the mouse position, the capture flag and the parent's m_MouseOver. The State setter
 * repaints only this button, and only when the state actually changes. The public properties give
 * renderers read-only access to the fields.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// Summary description for NScrollBarButton.
	/// </summary>
	public class NScrollBarButton
	{
		#region Fields

		/// <summary>
		/// The bounding rectangle of the button. 
		/// </summary>
		internal Rectangle m_Rect;

		/// <summary>
		/// Area where the arrow glyph is drawn; the renderers shift it by (1,1) when an arrow
		/// button is pressed.
		/// </summary>
		internal Rectangle m_ArrowRect;

		/// <summary>
		/// The interactive state of the button.
		/// </summary>
		internal InteractiveState m_State;

		/// <summary>
		/// A captured thumb stays Pressed even after the pointer leaves its rectangle; see
		/// UpdateState.
		/// </summary>
		internal bool m_IsThumb;

		internal bool m_Capture;

		/// <summary>
		/// The parent of the button. 
		/// </summary>
		internal NScrollBar m_Parent;

		internal Direction m_Direction;
		#endregion
		
		#region Constructors

		/// <summary>
		/// m_ArrowRect keeps its default empty value until the parent lays the button out.
		/// </summary>
		internal NScrollBarButton(NScrollBar parent)
		{
			this.m_Parent		= parent;

			m_Rect				= Rectangle.Empty;
			m_State				= InteractiveState.Default;
			m_IsThumb			= false;
			m_Capture			= false;
			m_Direction			= Direction.None;
		}
		#endregion

		#region Internal Methods

		internal InteractiveState State
		{
			get
			{
				return m_State;
			}
			set
			{
				// Prevent flickering
				if (m_State == value)
					return;

				m_State			= value;

				// Invalidate followed by Update repaints just this rectangle at once, so the look
				// follows the mouse without waiting for a later paint.
				m_Parent.Invalidate(m_Rect);
				m_Parent.Update();
			}
		}

		/// <summary>
		/// Capture wins over hover, and anything else gives Default. Example: a captured arrow
		/// button with the pointer dragged outside gives Default, but a captured thumb stays
		/// Pressed.
		/// </summary>
		internal void UpdateState()
		{
			// MousePosition is in screen coordinates, so it is mapped into the parent's client
			// space before it is compared with m_Rect.
			Point pt				= m_Parent.PointToClient(Control.MousePosition);

			bool above				= m_Rect.Contains(pt);

			if (this.m_Capture)
			{
				if (m_IsThumb)
				{
					State		= InteractiveState.Pressed;
					return;
				}

				State			= above ? InteractiveState.Pressed : InteractiveState.Default;

				return;
			}

			if (m_Parent.m_MouseOver)
			{
				State			= above ? InteractiveState.Hovered : InteractiveState.Default;
				return;
			}

			State				= InteractiveState.Default;
		}
		#endregion

		#region Properties

		public Rectangle Bounds
		{
			get
			{
				return m_Rect;
			}
		}
		public Rectangle ArrowRect
		{
			get
			{
				return m_ArrowRect;
			}
		}

		public bool IsThumb
		{
			get
			{
				return m_IsThumb;
			}
		}
		public bool Capture
		{
			get
			{
				return m_Capture;
			}
		}
		public Direction Direction
		{
			get
			{
				return m_Direction;
			}
		}

		public NScrollBar Parent
		{
			get
			{
				return this.m_Parent;
			}
		}

		public InteractiveState InteractiveState
		{
			get
			{
				return m_State;
			}
		}
		#endregion
	}
}

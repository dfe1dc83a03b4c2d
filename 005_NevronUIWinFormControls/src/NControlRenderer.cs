using System;
using System.Drawing;
using System.Windows.Forms;

namespace Nevron.UI.WinForm.Controls
{
	#region NControlRenderer
	/// <summary>
	/// A NControlRenderer is implementing a basic rendering for controls. This class cannot
	/// draw a user interface, but should be inherited to achive this.
	/// </summary>
	public class NControlRenderer : NUIRenderer
	{ 
		#region Fields
		[NonSerialized]
		internal Control m_Parent;
		#endregion

		#region Constructors that Initialize the Parent Control
		/// <summary>
		/// Default constructor.
		/// </summary>
		public NControlRenderer()
		{
		}

		/// <summary>
		/// Constructor that takes a parent control instance.
		/// </summary>
		/// <param name="parent">Parent control.</param>
		public NControlRenderer(Control parent)
		{
			// The parent may be left null here and assigned later through the Parent property;
			// drawing members dereference it without a check, apart from DrawParentBorder in
			// NButtonRenderer.
			m_Parent = parent;
		}
		#endregion

		#region Overridden methods
		/// <summary>
        /// The CleanUp method should deallocate all system resources used by the instance 
        /// and also resolve any cross references that may exist.
        /// </summary>
        /// <param name="disposing">If true is passed, then Dispose can be called on all other Managed objects 
        /// containing a cross reference to this instance, otherwise Dispose should avoid 
        /// calling Dispose on any other Managed objects.</param>
		protected override void Dispose(bool disposing)
		{
			// The parent reference is dropped before the base class releases its resources, so
			// this renderer no longer keeps the control reachable.
			m_Parent = null;
			base.Dispose (disposing);
		}
		
		/// <summary>
		/// Called when the palette of the control that this render is serving has changed. 
        /// Should be re-intialized by a derived class to force the control to update its user interface.
		/// </summary>
        public override void Update()
        {
			// A control that supplies its own palette re-applies it itself; any other control has
			// the renderer's palette pushed down to its children.
			INPaletteProvider provider = m_Parent as INPaletteProvider;
			if(provider == null)
			{
				NUIManager.UpdateChildControls(m_Parent, m_Palette);
			}
			else
			{
				// Events are suspended around ApplyPalette so that applying the palette does not
				// raise palette-change notifications back into this path.
				provider.Palette.SuspendEvents = true;
				provider.ApplyPalette(null);
				provider.Palette.SuspendEvents = false;
			}
        }
		#endregion

		#region Parent Drawing Methods
		/// <summary>
		/// Draws the parent border.
		/// </summary>
		/// <param name="g">The graphics instance in which the parnent border is drawn.</param>
		protected internal virtual void DrawParentBorder(Graphics g)
		{
			Rectangle r = new Rectangle(0, 0, this.m_Parent.Width, this.m_Parent.Height);

			// DrawRectangle strokes one pixel past the right and bottom edges, so the size is
			// reduced by one to keep the outline inside the control. For a 100x30 control the
			// outline spans pixels 0 to 99 and 0 to 29.
			r.Width -= 1;
			r.Height -= 1;
			m_Pen.Color = this.m_Palette.m_ColorTable.m_ControlBorder.Color;
			g.DrawRectangle(m_Pen, r);

			// The second, inner ring is painted in the control's back color, which gives a
			// one-pixel gap between the border and the content.
			r.Inflate(-1, -1);
			m_Pen.Color = this.m_Parent.BackColor;
			g.DrawRectangle(m_Pen, r);
		}

		/// <summary>
		/// Draws the parent background.
		/// </summary>
		/// <param name="g">The graphics instance in which the parnent background is drawn.</param>
		protected internal virtual void DrawParentBackground(Graphics g)
		{
		}

		/// <summary>
		/// Draws the parent text.
		/// </summary>
		/// <param name="g">The graphics instance in which the parnent text is drawn.</param>
		protected internal virtual void DrawParentText(Graphics g)
		{
		}
		#endregion
		
		#region Public Properties
		/// <summary>
		/// Gets or sets a Control instance that this render is serving.
		/// </summary>
		public virtual Control Parent
		{
			get
			{
				return m_Parent;
			}
			set
			{
				m_Parent = value;
			}
		}
		#endregion	
		
		#region Painting
		/// <summary>
		/// Gets the rectangle of the scrollbars separator.
		/// </summary>
		/// <param name="c"></param>
		/// <param name="borderWidth"></param>
		/// <returns></returns>
		protected virtual Rectangle GetScrollbarSeparatorRect(Control c, int borderWidth)
		{
			if(c == null)
			{
				return Rectangle.Empty;
			}

			bool hScroll = NControlHelper.HScroll(c);
			bool vScroll = NControlHelper.VScroll(c);
			// The corner square exists only when both scrollbars are visible; with one or none, an
			// empty rectangle is returned.
			if(!hScroll || !vScroll)
			{
				return Rectangle.Empty;
			}
			int sbHeight = SystemInformation.HorizontalScrollBarHeight;
			int sbWidth = SystemInformation.VerticalScrollBarWidth;
			
			// Bounds is in the parent's coordinates, so the result is placed relative to the
			// parent and not to the control's client area.
			Rectangle r = c.Bounds;
			
			// Worked example: with Right = 200, borderWidth = 1 and a 17-pixel scrollbar, x = 200
			// - 1 - 17 - 2 = 180.
			int x = r.Right - borderWidth - sbWidth - 2;
			int y = r.Bottom - borderWidth - sbHeight - 2;
			
			return new Rectangle(x, y, sbWidth, sbHeight);
		}

		/// <summary>
		/// Draws the control's background.
		/// </summary>
		/// <param name="g">The graphics instance in which the background is drawn.</param>
		/// <param name="info">The control rendering info.</param>
		public virtual void DrawBackground(Graphics g, NControlRenderInfo info)
		{
		}

		/// <summary>
		/// Draws the control's border.
		/// </summary>
		/// <param name="g">The graphics instance in which the border is drawn.</param>
		/// <param name="info">The control rendering info.</param>
		public virtual void DrawBorder(Graphics g, NControlRenderInfo info)
		{
		}
		/// <summary>
		/// Draws the control's text.
		/// </summary>
		/// <param name="g">The graphics instance in which the text is drawn.</param>
		/// <param name="info">The control rendering info.</param>
		public virtual void DrawText(Graphics g, NControlRenderInfo info)
		{
		}
		#endregion

		#region Painting
		/// <summary>
		/// Only controls that expose a border take part; the Message argument is not read here.
		/// </summary>
		internal void FillBackground(ref Message m, Graphics g, Rectangle r, Control c)
		{
			INControlBorderProvider provider = c as INControlBorderProvider;
			if(provider == null)
			{
				return;
			}

			NControlBorder border = provider.Border;
			
			Color kieColor = SystemColors.Control;
			Color bkColor = kieColor;
			
			int sbHeight = SystemInformation.HorizontalScrollBarHeight;
			int sbWidth = SystemInformation.VerticalScrollBarWidth;
			
			// Unlike GetScrollbarSeparatorRect, this does not check whether the scrollbars are
			// visible. The square is placed inside the border at the bottom-right of r, in the
			// coordinates of r itself.
			Rectangle sep = new Rectangle(r.Width - border.m_BorderWidth - sbWidth, r.Height - border.m_BorderWidth - sbHeight, sbWidth, sbHeight);
			
			m_Brush.Color = bkColor;
			g.FillRectangle(m_Brush, sep);
		}
		#endregion
	}
	#endregion
}

using System;
using System.Drawing;
using System.Drawing.Drawing2D;

using System.Windows.Forms;

using Nevron.UI;

namespace Nevron.UI.WinForm.Controls
{
	//renderer for toolbar
	public class NToolbarRenderer : NCommandRenderer
	{
		public NToolbarRenderer(NCommandParent parent)
			:base(parent)
		{
		}
		/// <summary>
		/// The text box sits in the space left of the arrow and right of the image, or below the
		/// image in vertical layouts. Image-only commands get an empty rectangle.
		/// </summary>
		protected internal override System.Drawing.Rectangle GetTextRect(NCommand comm)
		{
			if(comm.m_VisualState.m_Style == CommandStyle.Image)
				return Rectangle.Empty;
			NCommandParent Parent =this.m_Parent;
			Rectangle imageRect = GetImageRect(comm);
			Rectangle rect = comm.m_VisualState.m_Bounds;
			bool hasArrow = comm.ShouldShowArrow();
			int arrowWidth = (hasArrow)?Parent.m_iArrowWidth:0;
			// With no image, the empty image rectangle is moved to the command's corner, so its
			// Right and Bottom equal the draw rect's Left and Top and the text centres across the
			// whole command.
			if(imageRect == Rectangle.Empty)
			{
				imageRect.X =comm.m_VisualState.m_Bounds.Left;
				imageRect.Y = comm.m_VisualState.m_Bounds.Top;
			}

			Rectangle rect2;
			Size sz = comm.m_VisualState.m_TextSize;
			//drawTextRect is of the SAME size
			//as the NCommand rectangle.
			//so,we DONT need to measure the "text" in this case
			//its just AUTO size
			//all we are going to do is to make its margins according
			//to the image,if any

			int xTextTL = 0;//left of the draw rect
			int yTextTL = 0;//top of the draw rect
			int iTextWidth = 0;//width
			int iTextHeight = 0;//height
			
			switch(Parent.m_CommandLayout)
			{
				case CommandLayout.HorizontalSingleRow:						
				case CommandLayout.HorizontalWrapping:
				case CommandLayout.VerticalMaxWidth:

					// Centres the text between the image and the arrow. Example: image right 24,
					// command right 100, text width 40, arrow 10 gives 24 + (100-40-24-10)/2 = 37.
					xTextTL = imageRect.Right+
						(rect.Right-sz.Width-imageRect.Right-arrowWidth)/2;
					yTextTL = comm.m_VisualState.m_Bounds.Top;
					iTextWidth = sz.Width;
					iTextHeight = comm.m_VisualState.m_Bounds.Height;
					break;

				case CommandLayout.VerticalSingleColumn:
				case CommandLayout.VerticalWrapping:
					rect2 = comm.m_VisualState.m_Bounds;
					xTextTL = rect2.Left-2;
						// Vertical layouts run text top to bottom, so the text width is used as
						// the height. Example: image bottom 20, rect bottom 100, text width 40
						// gives 20 + 40/2 = 40.
						yTextTL = imageRect.Bottom+
							(rect.Bottom-sz.Width-imageRect.Bottom)/2;
						iTextWidth = comm.m_VisualState.m_Bounds.Width;
						if(hasArrow)
							iTextWidth -=Parent.m_iArrowWidth;
						iTextHeight = sz.Width;
					break;
			}
			

			Rectangle final = new Rectangle(xTextTL,yTextTL,iTextWidth,iTextHeight);


			
			return final;
		}
		protected internal override System.Drawing.Rectangle GetImageRect(NCommand comm)
		{
			//first check if the command has image at all
			Image image = comm.GetImage();
			if(comm.m_VisualState.m_Style == CommandStyle.Text || image == null)
				return Rectangle.Empty;

			//image space == 2*image sz +4
			Size sz =m_Parent.m_iImageSize;
			Size szImage = m_Parent.m_iImageSize;
			// The image cell is at least the image size plus 4 in each direction, even if the
			// parent's ImageSpace is smaller.
			sz.Width = Math.Max(sz.Width,szImage.Width+ 4);
			sz.Height = Math.Max(sz.Height,szImage.Height+ 4);

			Rectangle rect = comm.m_VisualState.m_Bounds;
			int leftMargin =0, topMargin = 0;
            bool hasArrow = comm.ShouldShowArrow();
			int arrowWidth = (hasArrow)?m_Parent.m_iArrowWidth:0;
			switch(m_Parent.m_CommandLayout)
			{
				case CommandLayout.HorizontalSingleRow:	
				case CommandLayout.VerticalMaxWidth:					
				case CommandLayout.HorizontalWrapping:
					// Horizontal layouts centre the image across its cell and down the full
					// command height. Example: cell 24, image 16 gives left 5.
					leftMargin = ((sz.Width - szImage.Width)/2) + 1;
					topMargin = (rect.Height -szImage.Height)/2;
					break;
				case CommandLayout.VerticalSingleColumn:
				case CommandLayout.VerticalWrapping:
					// Vertical layouts centre the image across the command width, leaving out the
					// arrow, and place it at the top of its cell.
					leftMargin = (rect.Width-szImage.Width - arrowWidth)/2;
					topMargin = ((sz.Height-szImage.Height)/2)+1;					
					break;
			}			

			int imgLeft = comm.m_VisualState.m_Bounds.Left+ leftMargin;
			int imgTop = comm.m_VisualState.m_Bounds.Top + topMargin;

			Rectangle imgRect = new Rectangle(new Point(imgLeft,imgTop),szImage) ;
			return imgRect;
		}
        protected internal override void DrawParentBackground(Graphics g)
        {
            // Under an XP theme the base drawing is used and the gradient rows are skipped.
            if (this.m_Palette.IsXPThemeEnabled)
            {
                base.DrawParentBackground(g);
                return;
            }
            bool bDropDown = this.m_Parent.Parent is NPopupForm;
            bool bTransparent =
                this.m_Parent.m_CommandLayout == CommandLayout.HorizontalWrapping && bDropDown;
            // Per-row gradients are drawn only for a wrapping toolbar hosted in a drop-down window
            // that has at least one row.
            if (!bTransparent || this.m_Parent.m_Layout.m_RowLayout.m_Rows.Count == 0)
            {
                base.DrawParentBackground(g);
                return;
            }

            Size size = this.m_Parent.Size;
            int rowCount = this.m_Parent.m_Layout.m_RowLayout.m_Rows.Count;
            for (int i = 0; i < rowCount; i++)
            {
                NCommandRow row = this.m_Parent.m_Layout.m_RowLayout.m_Rows[i] as NCommandRow;
                Rectangle rect = new Rectangle(0, row.m_Location.Y, size.Width, row.m_Size.Height);
                // Width and height are kept at 1 or more, since a gradient brush cannot be built
                // over an empty rectangle.
                rect.Width = Math.Max(rect.Width, 1);
                rect.Height = Math.Max(rect.Height, 1);
                Rectangle rect2 = rect;
                // The brush rectangle is one pixel larger than the filled area all round, so the
                // edge rows do not pick up wrapped colour from the brush's tiling.
                rect2.Inflate(1, 1);
                LinearGradientBrush brush = new LinearGradientBrush(rect2,
                    this.m_Palette.m_ColorTable.m_ControlLight.Color,
                    this.m_Palette.m_ColorTable.m_Control.Color,
                    LinearGradientMode.Vertical);
                brush.Blend = this.m_Blend;
                g.FillRectangle(brush, rect);
                brush.Dispose();
            }

            // Separator under the caption when shown, plus lines at the top and bottom edges.
            int lineY = 1;
            if (this.m_Parent.m_bShowCaption)
                lineY += this.m_Parent.m_iCaptionHeight;

            this.m_Pen.Color = this.m_Palette.m_ColorTable.m_ControlLight.Color;
            g.DrawLine(this.m_Pen, 0, lineY, this.m_Parent.Width, lineY);
            g.DrawLine(this.m_Pen, 0, 1, this.m_Parent.Width, 1);
            this.m_Pen.Color = this.m_Palette.m_ColorTable.m_Control.Color;
            g.DrawLine(this.m_Pen, 0, this.m_Parent.Height - 1, this.m_Parent.Width, this.m_Parent.Height - 1);
        }
		protected internal override System.Drawing.Rectangle GetArrowRect(NCommand comm)
		{
			Rectangle commRect = comm.m_VisualState.m_Bounds;

			int iArrowWidth =  m_Parent.m_iArrowWidth;
			int iArrowLeft = commRect.Right - iArrowWidth;
			int iArrowTop = commRect.Top;
			Rectangle arrowRect =new Rectangle(iArrowLeft, iArrowTop, iArrowWidth,commRect.Height);
			return arrowRect;
		}
		public override void DrawArrow(NCommand comm, Graphics g)
		{
			//the arrow glyph is always drawn horizontally
            m_SF.FormatFlags &= (~StringFormatFlags.DirectionVertical);
		
			Rectangle rect = GetArrowRect(comm);
			Rectangle rect2 = rect;
			rect2.Inflate(-1,-1);

			bool bPushed = false;
			switch(comm.m_VisualState.m_State)
			{
				case CommandState.Hovered:					
					// The pushed fill is drawn for a hovered arrow only while the parent's timer
					// runs; the divider logic below still treats hover as pushed.
					if(m_Parent.m_Timer.Enabled)
						FillPush(g,rect2,LinearGradientMode.Vertical);
					bPushed = true;
					// The Website rendering mode with a theme never draws the divider.
					if (m_Palette.IsXPThemeEnabled)
						bPushed = false;
					break;
				case CommandState.Pushed:
					bPushed = true;
					if (m_Palette.IsXPThemeEnabled)
						bPushed = false;
					break;
			}

			//if the command layout is VerticalMaxWidth,draw a triangle instead of the arrow glyph,
			//because the arrow glyph is not very big and is not properly alligned
			if(m_Parent.m_CommandLayout == CommandLayout.VerticalMaxWidth)
			{
				Rectangle trgRect = rect;
				trgRect.Inflate(-2, 0);
				float fWidth			= trgRect.Width;
				float fHeight			= trgRect.Height;
				// The triangle is three fifths of the arrow width and twice that high. Example:
				// width 10 gives 6 wide, 12 high.
				float fTriangleWidth	= 3f * fWidth / 5f;
				
				int iXOffset			= (int)System.Math.Round((fWidth - fTriangleWidth	)/2);
				int iYOffset			= (int)System.Math.Round((fHeight - 2 * fTriangleWidth	)/2);
				
				trgRect.X += iXOffset;
				trgRect.Y += iYOffset;

				double olddControlWidth	= fTriangleWidth;
				int iControl		= (int)System.Math.Round(olddControlWidth);

				// The width is kept even so the doubled height gives a symmetric point.
				if(iControl %2 != 0)
					iControl--;					

				trgRect.Width = iControl;
				trgRect.Height = 2 * iControl;

				NUIRenderer.DrawArrow(g, trgRect, Direction.Right, m_Brush.Color);
			}
			else
				NUIRenderer.DrawArrow(g, rect, Direction.Bottom, m_Brush.Color);
		
			//there is no need to draw a dividing line
			if(!bPushed ||comm.m_Properties.m_DropDownBehaviour == DropDownBehaviour.AlwaysDropDown)
				return;

			if(m_Palette.m_Style3D == Style3D.Light3D)
			{
				if (comm.m_VisualState.m_State == CommandState.Pushed)
				{
					// The order of light and dark swaps between pushed and raised to give a sunken
					// or raised divider.
					m_Pen.Color = NColorHelper.LightLight(m_Palette.m_ColorTable.m_Control.Color);					
					g.DrawLine(m_Pen,rect.Left,rect.Top,rect.Left,rect.Bottom-2);
					
					m_Pen.Color =  NColorHelper.Dark(m_Palette.m_ColorTable.m_Control.Color);
					g.DrawLine(m_Pen,rect.Left+1,rect.Top,rect.Left+1,rect.Bottom-2);				
				}
				else
				{
					m_Pen.Color =  NColorHelper.Dark(m_Palette.m_ColorTable.m_Control.Color);					
					g.DrawLine(m_Pen,rect.Left,rect.Top,rect.Left,rect.Bottom-2);
					
					m_Pen.Color =  m_Palette.m_ColorTable.m_Control.LightLight;
					g.DrawLine(m_Pen,rect.Left+1,rect.Top,rect.Left+1,rect.Bottom-2);				
				}
			}
			else
			{
				
				// Uses whatever colour m_Pen was left with from earlier drawing.
				g.DrawLine(m_Pen,rect.Left,rect.Top+1,rect.Left,rect.Bottom-2);				                  
			}
		}		
		protected internal override void DrawParentBorder(Graphics g)
		{
            if (this.m_Palette.IsXPThemeEnabled)
                return;

			NToolbar toolbar = m_Parent as NToolbar;
			// Floating docking toolbars, with DockStyle.None, draw no border here.
			if(toolbar is NDockingToolbar && ((NDockingToolbar)toolbar).m_DockStyle == System.Windows.Forms.DockStyle.None)
				return;                
			base.DrawParentBorder(g);		
		}
	}

	//renderer for menubar
	internal class NMenuBarRenderer : NToolbarRenderer
	{	
		internal NMenuBarRenderer(NCommandParent parent)
			:base(parent)
		{
			// Menu bar text is centred horizontally; UpdateStringFormat keeps this and centres
			// vertically as well.
			m_SF.Alignment = StringAlignment.Center;
		}

		///<summary>
		///Updates the StringFormat used to draw the text of the commands.Used internally.
		///</summary>
        protected internal override void UpdateStringFormat()
        {
            base.UpdateStringFormat();
            this.m_SF.LineAlignment = StringAlignment.Center;
            this.m_SF.Alignment = StringAlignment.Center;
        }
		///<summary>
		///Fills the entire rectangle of the command parent with color taking in account the caption
		///and the gripper.
		///</summary>		
		protected internal override void DrawParentBackground(Graphics g)
		{
			// The parent is assumed to be an NMenuBar; anything else gives a null reference.
			NMenuBar menuBar = m_Parent as NMenuBar;
			Rectangle rect = menuBar.ClientRectangle;
			//if the dock style is none,we are a toolwindow's menu bar,
			//so call the base method to fill the area
			if(menuBar.m_DockStyle == DockStyle.None)
			{
				base.DrawParentBackground(g);
				return;
			}
            
			//if the menu bar is docked,fill it with transparet background to make it
			//look realy nice
            NUIRenderer.DrawTransparentBackground(g, menuBar.Parent, menuBar, rect);

			//if the bar has a caption - draw it
			if(m_Parent.m_bShowCaption)
				DrawCaption(g);

			//draw the gripper,if shown
			rect = GetGripperRect();			
			if(m_Parent.m_bShowGripper)
				DrawGripper(g,rect);
		}

		/// <summary>
		/// Menu bars never draw a border.
		/// </summary>
		protected internal override void DrawParentBorder(Graphics g)
		{
			//do nothing
		}
	}
}

/*
 * Removes a command tooltip once the mouse leaves its owner. The mouse hook removes it on any
 * non-move mouse message, or when the owner is missing or hidden. It also removes it when the
 * cursor is outside the owner's screen rectangle or over a different control. Once the tooltip is
 * disposed, the hook unhooks the mouse and stops. The message filter lets only the tooltip
 * window's own messages through, without consulting the base filter.
 */
using System;
using System.ComponentModel.Design;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Imaging;
using System.Drawing.Design;
using System.Windows.Forms;
using System.Windows.Forms.Design;
using Nevron.Utility;
using Nevron.Utility.NWin32;
namespace Nevron.UI.WinForm.Controls
{
	#region NCommandToolTipHook
	internal class NCommandToolTipHook 
        : NWindowHook
	{
        /// <summary>
        /// The tooltip whose owner, visibility and disposal state drive removal.
        /// </summary>
        internal NCommandToolTip m_ToolTip;

        #region Constructor
        /// <summary>
        /// Initializes a new instance of the NCommandToolTipHook class.
        /// </summary>
        /// <param name="tooltip"></param>
        internal NCommandToolTipHook(  NCommandToolTip tooltip )
        {
            m_ToolTip = tooltip;
        }
        #endregion
        #region Protected Overrides
        /// <summary>
        /// Overrides PreviewMouse
        /// </summary>
        protected override int PreviewMouse(int code, System.IntPtr wparam, ref Nevron.Utility.NWin32.MOUSEHOOKSTRUCT hook)
        {
            // After disposal the mouse hook removes itself and returns 0 without calling the base
            // hook.
            if( m_ToolTip.m_bDisposed )
            {
                MouseUnhook();
                return (0);
            }
            int m = wparam.ToInt32();
            if(m != NConstants.WM_MOUSEMOVE )
            {
                m_ToolTip.RemoveTooltip();
                return base.PreviewMouse (code, wparam, ref hook);
            }
			
			if(m_ToolTip.m_Parent == null || !m_ToolTip.m_Parent.Visible)
			{
                m_ToolTip.RemoveTooltip();
                return base.PreviewMouse (code, wparam, ref hook);
			}
			
			//check if the mouse is actually over the tooltips parent
			Rectangle toolBounds;
			Point		mousePos = Control.MousePosition;
			// Bounds are relative to the owner's parent, so they are converted to screen
			// coordinates to match Control.MousePosition. Example: an owner at (10,5), size 80x20,
			// in a parent whose client origin is at (200,100), gives (210,105,80,20).
			if(m_ToolTip.m_Parent.Parent != null)
				toolBounds = m_ToolTip.m_Parent.Parent.RectangleToScreen(m_ToolTip.m_Parent.Bounds);
			else
				toolBounds = m_ToolTip.m_Parent.Bounds;
			
			bool bRemove = false;
			if( !toolBounds.Contains( mousePos ))
				bRemove = true;
			else
			{
				// Inside the rectangle, the control ControlFromPoint reports must be the owner
				// itself; any other result removes the tooltip.
				Control control = NControlHelper.ControlFromPoint(mousePos);
				if( control != m_ToolTip.m_Parent )
					bRemove = true;
			}
			
			if(bRemove)
                m_ToolTip.RemoveTooltip();
            
			// The base hook runs whether or not the tooltip was removed.
			return base.PreviewMouse (code, wparam, ref hook);
        }
        /// <summary>
        /// Overrides PreFilterMessage
        /// </summary>
        public override bool PreFilterMessage(ref Message m)
        {
            if(m.HWnd == m_ToolTip.Handle)
                return false;
            // Every message not addressed to the tooltip window is filtered out.
            return true;
        }
        #endregion
	}
	#endregion
}

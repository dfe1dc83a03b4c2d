/*
 * Designer for an NBand inside a parent-control designer. The band shows no move or size grips and
 * its layout properties are hidden from the property grid. Clicks on its caption button reach the
 * control, and nothing can be dropped into the band while it is frozen.
 */
using System;
using System.Collections;
using System.Drawing;
using System.Windows.Forms;
using System.ComponentModel;
using System.Windows.Forms.Design;

namespace Nevron.UI.WinForm.Controls
{
	internal class NBandDesigner : NParentControlDesigner
	{
		internal NBand m_Band;

		public override void Initialize(IComponent component)
		{
			base.Initialize (component);

			m_Band = component as NBand;
		}

		#region Overridden Properties
		public override SelectionRules SelectionRules 
		{
			get  
			{
				return SelectionRules.Visible;
			}
		}
		#endregion

		#region Overridden Methods
		protected override void PreFilterProperties(IDictionary props)
		{
			// Properties
			props.Remove("BackgroundImage");
			props.Remove("Location");
			props.Remove("Anchor");
			props.Remove("CausesValidation");
			props.Remove("Size");
			props.Remove("DockPadding");
			props.Remove("Dock");
			props.Remove("RightToleft");
			props.Remove("AutoScroll");
			props.Remove("AutoScrollMinSize");
			props.Remove("AutoScrollMargin");
			
			base.PreFilterProperties(props);
		}
		protected override bool GetHitTest(Point point)
		{
			if(m_Band == null)
				return base.GetHitTest(point);
			// The point passed to GetHitTest is in screen coordinates, so the caption button's
			// bounds are converted to screen space first. Returning true for points inside the
			// button sends the mouse to the control instead of the designer.
			Rectangle rect = m_Band.RectangleToScreen(m_Band.m_CaptionButton.Bounds);

			if(rect.Contains(point))
				return true;
			return base.GetHitTest(point);
		}
		#endregion
		#region ParentControlDesigner overrides
		public override bool CanParent(Control control) 
		{
			// check to see if the band is frozen
			if(m_Band == null)
				return base.CanParent (control);

			if(m_Band.m_State == BandState.Frozen)
				return false;

			return base.CanParent (control);
		}
		#endregion
	}
}

/*
 * Designer for NLineControl. It inherits the base license check, hides input, color and background
 * properties, and allows sizing only along the line's orientation.
 */
using System.Collections;


using System.Drawing.Design;
using System.Windows.Forms;
using System.Windows.Forms.Design;

using System.Resources;

using System.ComponentModel;
using System.ComponentModel.Design;

namespace Nevron.UI.WinForm.Controls
{
	internal class NLineControlDesigner : NCommandControlDesigner
	{
		internal NLineControl m_Control;
		#region Overridden Methods
		public override void Initialize(IComponent component)
		{
			base.Initialize (component);
			m_Control = component as NLineControl;
		}
		#endregion
		#region Overridden Properties
		public override SelectionRules SelectionRules 
		{
			get  
			{
                if (m_Control == null)
					return	base.SelectionRules;

                // Every line can be moved. A horizontal line gets only left and right grips, and a
                // vertical line only top and bottom grips, so drag-sizing works only along its
                // length.
                SelectionRules rules =  SelectionRules.Moveable
									   | SelectionRules.Visible;

				switch(m_Control.m_Orientation)
				{
					case Orientation.Horizontal:
						rules |= SelectionRules.LeftSizeable | SelectionRules.RightSizeable;
						break;

					case Orientation.Vertical:
						rules |= SelectionRules.BottomSizeable | SelectionRules.TopSizeable;
						break;
				}
				return rules;
			}
		}
		/// <summary>
		/// Returns the line control cast in Initialize, or the base control if that cast failed.
		/// </summary>
		public override Control Control
		{
			get 
			{
				if(m_Control == null)
					return base.Control;
				return m_Control;
			}
		}
		protected override void PreFilterProperties(IDictionary props)
		{	
			props.Remove("ContextMenu");
			props.Remove("CausesValidation");
			props.Remove("TabStop");
			props.Remove("TabIndex");
			props.Remove("ImeMode");
			props.Remove("Enabled");
			props.Remove("AllowDrop");
			props.Remove("RightToLeft");
			props.Remove("ForeColor");
			props.Remove("BackgroundImage");
			base.PreFilterProperties(props);
		}
		#endregion
	}
}

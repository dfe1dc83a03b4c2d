/*
 * Designer for NDockingToolbar. The toolbar shows no grips on the surface, its commands are its
 * associated components, and layout and appearance properties are hidden. Two verbs add a plain or
 * combo box command to it. Mouse input anywhere on the toolbar goes to the control rather than to
 * designer selection.
 */
using System;
using System.Collections;
using System.Drawing;
using System.Windows.Forms;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Drawing.Design;
using System.Windows.Forms.Design;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// Summary description for NDockingToolbarDesigner.
	/// </summary>
	internal class NDockingToolbarDesigner : ControlDesigner
	{
		internal NDockingToolbar	m_Toolbar;
		
		protected override void Dispose(bool disposing)
		{
			
			base.Dispose (disposing);
		}
		public override void Initialize(IComponent component)
		{
			base.Initialize (component);

			m_Toolbar = component as NDockingToolbar;
		}
		
		#region Overridden Properties
		public override SelectionRules SelectionRules 
		{
			get  
			{
				return SelectionRules.None;
			}
		}
		/// <summary>
		/// Returns the command collection itself, so the designer handles commands together with
		/// the toolbar.
		/// </summary>
		public override ICollection AssociatedComponents
		{
			get 
			{ 
				if(m_Toolbar == null)
					return base.AssociatedComponents;
				return m_Toolbar.m_Commands;
			}
		}
		#endregion
		#region Overridden Methods
		/// <summary>
		/// Once the component is an NDockingToolbar, every point is a hit, so the control gets the
		/// mouse messages for its whole area.
		/// </summary>
		protected override bool GetHitTest(Point point)
		{
			if(m_Toolbar != null)
				return	true;

			return base.GetHitTest (point);
		}
		public override Control Control
		{
			get 
			{
				if(m_Toolbar == null)
					return base.Control;
				return m_Toolbar;
			}
		}
		protected override void PreFilterProperties(IDictionary props)
		{	
			// Properties
			props.Remove("Location");
			props.Remove("Size");
			props.Remove("BackColor");
			props.Remove("Anchor");
			props.Remove("ContextMenu");
			props.Remove("CausesValidation");
			props.Remove("TabStop");
			props.Remove("TabIndex");
			props.Remove("ImeMode");
			props.Remove("Enabled");
			props.Remove("AllowDrop");
			props.Remove("RightToLeft");
			props.Remove("ForeColor");
			props.Remove("BackColor");
			props.Remove("Cursor");
			props.Remove("BackgroundImage");
			
			base.PreFilterProperties(props);
		}
		#endregion
		public override DesignerVerbCollection Verbs 
		{
			get 
			{
				DesignerVerbCollection verbs = new DesignerVerbCollection();

				DesignerVerb verb;

				// Command
				EventHandler handler = new EventHandler(OnAddCommand);
				verb = new DesignerVerb("Add Command", handler);
				verbs.Add(verb);

				// Combo Box
				handler = new EventHandler(OnAddComboBoxCommand);
				verb = new DesignerVerb("Add ComboBoxCommand", handler);
				verbs.Add(verb);

				return verbs;
			}
		}
		#region Command Events
		/// <summary>
		/// Runs the add as one designer transaction and brackets the collection change with
		/// changing and changed notifications on the toolbar, so the designer records the change.
		/// The new command is created through the host, which sites it in the container.
		/// </summary>
		private void OnAddCommand(object sender, EventArgs e)
		{
			if(m_Toolbar == null)
				return;

			// Get the designer host
			IDesignerHost host				= GetService(typeof(IDesignerHost)) as IDesignerHost;

			// Initiate a transaction for this component

			DesignerTransaction transaction = host.CreateTransaction("Add Command");

			IComponentChangeService changeService = GetService(typeof(IComponentChangeService)) as IComponentChangeService;
				
			changeService.OnComponentChanging (m_Toolbar, null);
			
			NCommand newCommand = host.CreateComponent(typeof(NCommand)) as NCommand;

			m_Toolbar.m_Commands.Add(newCommand);

			// Change notification
			changeService.OnComponentChanged (m_Toolbar, null, null, null);
				
			// For comminting the transaction
			transaction.Commit();
		}
		/// <summary>
		/// Same steps as OnAddCommand, creating an NComboBoxCommand instead. Unlike the NCommand
		/// verbs, it changes no drop-down state afterwards.
		/// </summary>
		private void OnAddComboBoxCommand(object sender, EventArgs e)
		{
			if(m_Toolbar == null)
				return;

			// Get the designer host
			IDesignerHost host				= GetService(typeof(IDesignerHost)) as IDesignerHost;

			// Initiate a transaction for this component

			DesignerTransaction transaction = host.CreateTransaction("Add ComboBoxCommand");

			IComponentChangeService changeService = GetService(typeof(IComponentChangeService)) as IComponentChangeService;
			
			changeService.OnComponentChanging (m_Toolbar, null);
			
			NComboBoxCommand newCommand = host.CreateComponent(typeof(NComboBoxCommand)) as NComboBoxCommand;

			m_Toolbar.m_Commands.Add(newCommand);

			// Change notification
			changeService.OnComponentChanged (m_Toolbar, null, null, null);
				
			// For comminting the transaction
			transaction.Commit();
		}
		#endregion
	}
}

/*
 * Designer for a single NCommand, whose sub-commands are its associated components. Its verbs add
 * a plain or combo box child inside a designer transaction, then drop the command down. For
 * control-host commands it hides the image, check and style properties and keeps the base verbs.
 * It also watches selection changes to clear the highlight of the command last seen as primary
 * selection.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.Windows.Forms;
using System.Windows.Forms.Design;
using System.Drawing;
using System.ComponentModel.Design;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// Summary description for NCommandDesigner.
	/// </summary>
	internal class NCommandDesigner : ComponentDesigner
	{
		internal NCommand	m_Command;
		/// <summary>
		/// The primary-selected NCommand from the last selection change. CheckLastSel clears it
		/// before the next one is stored.
		/// </summary>
		internal NCommand	m_LastSelectedCommand;

		public override void Initialize(IComponent component)
		{
			base.Initialize (component);

			m_Command = component as NCommand;

			ISelectionService ss = GetService(typeof(ISelectionService)) as ISelectionService;
			
			if(ss == null)
				return;

			ss.SelectionChanged += new EventHandler(OnSelectionChanged);
		}

		#region Overridden Properties
		/// <summary>
		/// Returns the child collection itself, so the designer handles sub-commands together with
		/// this command.
		/// </summary>
		public override ICollection AssociatedComponents
		{
			get 
			{
				return m_Command.m_Commands;
			}
		}
		public override DesignerVerbCollection Verbs 
		{
			get 
			{
				if(m_Command is NControlHostCommand)
				{
					return base.Verbs;
				}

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
		#endregion
		#region Overridden Methods
		protected override void Dispose(bool disposing)
		{
			base.Dispose (disposing);
		}

		protected override void PreFilterProperties(IDictionary props)
		{	
			if(m_Command is NControlHostCommand)
			{
				props.Remove("Checked");
				props.Remove("CloseMenuOnClick");
				props.Remove("Image");
				props.Remove("ImageIndex");
				props.Remove("ImageAndCheck");

				// ImageList stays visible for combo box commands only.
				if(!(m_Command is NComboBoxCommand))
					props.Remove("ImageList");

				props.Remove("Shortcut");
				props.Remove("ShowArrow");
				props.Remove("Style");
			}
			
			base.PreFilterProperties(props);
		}
		#endregion
		#region Command Events
		private void OnAddCommand(object sender, EventArgs e)
		{
			if(m_Command == null)
				return;

			// Get the designer host
			IDesignerHost host				= GetService(typeof(IDesignerHost)) as IDesignerHost;

			// Initiate a transaction for this component

			DesignerTransaction transaction = host.CreateTransaction("Add Command");

			IComponentChangeService changeService = GetService(typeof(IComponentChangeService)) as IComponentChangeService;

			// The change is reported on the top-level command, not on m_Command. When
			// TopLevelCommand is null, no changing or changed notification is raised.
			NCommand srcRoot = m_Command.TopLevelCommand;
			if(srcRoot != null)
				changeService.OnComponentChanging (srcRoot, null);
			
			NCommand newCommand = host.CreateComponent(typeof(NCommand)) as NCommand;

			m_Command.m_Commands.Add(newCommand);
			
			// A command that is already dropped down is closed by its parent first.
			// SetCommandState then drops it down again after the child is added.
			if(m_Command.m_VisualState.m_State == CommandState.DroppedDown)
				m_Command.m_Parent.ClearDropped(m_Command);

			m_Command.m_Parent.SetCommandState(m_Command, CommandState.DroppedDown);
			
			// Change notification
			if(srcRoot != null)
				changeService.OnComponentChanged (srcRoot, null, null, null);
				
			// For comminting the transaction
			transaction.Commit();
		}
		/// <summary>
		/// Same steps as OnAddCommand, but it creates an NComboBoxCommand under its own transaction
		/// name.
		/// </summary>
		private void OnAddComboBoxCommand(object sender, EventArgs e)
		{
			if(m_Command == null)
				return;

			// Get the designer host
			IDesignerHost host				= GetService(typeof(IDesignerHost)) as IDesignerHost;

			// Initiate a transaction for this component

			DesignerTransaction transaction = host.CreateTransaction("Add ComboBoxCommand");

			IComponentChangeService changeService = GetService(typeof(IComponentChangeService)) as IComponentChangeService;

			NCommand srcRoot = m_Command.TopLevelCommand;
			if(srcRoot != null)
				changeService.OnComponentChanging (srcRoot, null);
			
			NComboBoxCommand newCommand = host.CreateComponent(typeof(NComboBoxCommand)) as NComboBoxCommand;

			m_Command.m_Commands.Add(newCommand);

			if(m_Command.m_VisualState.m_State == CommandState.DroppedDown)
				m_Command.m_Parent.ClearDropped(m_Command);

			m_Command.m_Parent.SetCommandState(m_Command, CommandState.DroppedDown);
			
			// Change notification
			if(srcRoot != null)
				changeService.OnComponentChanged (srcRoot, null, null, null);
				
			// For comminting the transaction
			transaction.Commit();
		}
		#endregion

		/// <summary>
		/// Clears the previous highlight first, then stores the new primary selection only if it is
		/// an NCommand. Any other selection leaves m_LastSelectedCommand null.
		/// </summary>
		private void OnSelectionChanged(object sender, EventArgs e)
		{
			CheckLastSel();
			ISelectionService ss = GetService(typeof(ISelectionService)) as ISelectionService;

			if(ss == null)
				return;
			
			NCommand primary = ss.PrimarySelection as NCommand;

			if(primary == null)
				return;
			m_LastSelectedCommand = primary;
		}
		/// <summary>
		/// Drops the selected flag and, if the command has a parent, invalidates its bounds so it
		/// repaints without the highlight. It then forgets the command; nothing happens when none
		/// is recorded.
		/// </summary>
		internal void CheckLastSel()
		{
			if(m_LastSelectedCommand == null)
				return;
			m_LastSelectedCommand.m_bSelected = false;
			if(m_LastSelectedCommand.m_Parent != null)
			{
				m_LastSelectedCommand.m_Parent.Invalidate(m_LastSelectedCommand.m_VisualState.m_Bounds, true);
			}
			m_LastSelectedCommand = null;
		}
	}
}

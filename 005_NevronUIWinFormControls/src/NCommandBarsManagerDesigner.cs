/*
 * Design-time logic for the command bars manager. Initialize allows only one manager per designer
 * host, parents the manager to the root container control, and subscribes to component-change and
 * selection events. Those events refresh the open customize editor when toolbars or contexts are
 * added or removed. They also clear the highlight of the NCommand that was last selected. The
 * editor pages are reached by fixed tab indices: page 0 holds toolbars and page 1 holds contexts.
 * Dispose disposes and clears the manager's toolbar docks.
 */
using System;
using System.Collections;
using System.Windows.Forms;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Drawing.Design;
using System.Windows.Forms.Design;

namespace Nevron.UI.WinForm.Controls
{
	internal class NCommandBarsManagerDesigner : ComponentDesigner
	{
		#region Fields
		internal NCommandBarsManager m_Manager;
		/// <summary>
		/// The NCommand currently marked as selected. OnSelectionChanged replaces it, and
		/// UnselectLastCommand repaints it.
		/// </summary>
		internal NCommand m_Command;
		internal IDesignerHost m_Host;
		internal ISelectionService m_SelectionService;
		internal IComponentChangeService m_ChangeService;
		internal bool m_bDisposed;
		#endregion

		#region Overrides
		public override void Initialize(IComponent component)
		{
			base.Initialize (component);

			m_Manager = component as NCommandBarsManager;
			// The flag is static, so it is set for the manager type as a whole, not just this
			// instance.
			NCommandBarsManager.s_bInDesignMode = true;
			
			// Get the designer host
			m_Host = GetService(typeof(IDesignerHost)) as IDesignerHost;

			IContainer container = m_Host.Container;
			
			// If any manager other than this one is already in the container, the user is warned
			// and this designer disposes itself before any service events are hooked.
			foreach(Component com in container.Components)
			{
				if(com is NCommandBarsManager)
				{
					NCommandBarsManager obj = com as NCommandBarsManager;

					if(obj != m_Manager)
					{
						MessageBox.Show("You may add only one CommandBars manager to a designer host!");
						Dispose();
						return;
					}
				}
			}

			// Get the change service
			m_ChangeService = GetService(typeof(IComponentChangeService)) as IComponentChangeService;

			m_ChangeService.ComponentAdded		+= new ComponentEventHandler(OnComponentAdded);
			m_ChangeService.ComponentRemoved	+= new ComponentEventHandler(OnComponentRemoved);
			m_ChangeService.ComponentRemoving	+= new ComponentEventHandler(OnComponentRemoving);
			m_ChangeService.ComponentChanged	+= new ComponentChangedEventHandler(OnComponentChanged);

			// Get the selection service
			m_SelectionService = GetService(typeof(ISelectionService)) as ISelectionService;

			m_SelectionService.SelectionChanged += new EventHandler(OnSelectionChanged);

			IComponent root = m_Host.RootComponent;

			// ParentControl is set only when the root is a ContainerControl, such as a form;
			// otherwise it is left unchanged.
			if(root is ContainerControl)
				m_Manager.ParentControl = root as ContainerControl;

		}
		protected override void Dispose(bool disposing)
		{
			if(disposing)
			{
				m_bDisposed = true;

				if(m_ChangeService != null)
				{
					m_ChangeService.ComponentAdded		-= new ComponentEventHandler(OnComponentAdded);
					m_ChangeService.ComponentRemoved	-= new ComponentEventHandler(OnComponentRemoved);
					m_ChangeService.ComponentChanged	-= new ComponentChangedEventHandler(OnComponentChanged);
				}
				
				if(m_SelectionService != null)
				{
					m_SelectionService.SelectionChanged -= new EventHandler(OnSelectionChanged);
				}

				// Free the fields
				m_SelectionService	= null;
				m_Host				= null;

				// Each dock is disposed and the list is emptied, so the docks are gone once this
				// designer is disposed.
				foreach(NToolbarDock dock in m_Manager.m_arrDocks)
				{
					dock.Dispose();
				}

                m_Manager.m_arrDocks.Clear();
			}

			base.Dispose (disposing);
		}
		/// <summary>
		/// Contexts come first, then toolbars; the designer treats both as owned by the manager.
		/// </summary>
		public override ICollection AssociatedComponents
		{
			get 
			{ 
				if(m_Manager == null)
					return base.AssociatedComponents;

				ArrayList arr = new ArrayList();
				arr.AddRange(m_Manager.Contexts);
				arr.AddRange(m_Manager.Toolbars);

				return arr;
			}
		}
		public override DesignerVerbCollection Verbs 
		{
			get 
			{
				DesignerVerbCollection verbs = new DesignerVerbCollection();

				DesignerVerb verb;

				// Editor
				EventHandler handler = new EventHandler(OnShowEditor);
				verb = new DesignerVerb("Show Editor", handler);
				verbs.Add(verb);

				return verbs;
			}
		}
		#endregion

		#region Methods
		/// <summary>
		/// Clears m_Command's selected flag and repaints its bounds at once through Invalidate plus
		/// Update, without resetting m_Command. With exitLoop true, every toolbar whose loop was
		/// entered also exits it. OnSelectionChanged passes true only when the new selection holds
		/// no command.
		/// </summary>
		internal void UnselectLastCommand(bool exitLoop)
		{
			if(m_Command == null)
				return;
			// Invalidate the old command
			m_Command.m_bSelected = false;

			NCommandParent parent = m_Command.m_Parent;

			if(parent == null)
				return;
			parent.Invalidate(m_Command.m_VisualState.m_Bounds, true);
			parent.Update();
			
			if(!exitLoop)
				return;

			// Make sure state necessary state settings are done for all potential parent
			// hosts
			foreach(NToolbar bar in m_Manager.m_arrToolbars)
			{
				if(bar.LoopEntered)
				{
					bar.ExitLoop();
				}
			}
		}
		internal void AddContext(NCommandContext context)
		{
			if(!m_Manager.m_bEditorShown)
				return;

			// The contexts page is the first control on the second tab. A context already in the
			// list is ignored; otherwise it is appended and selected.
			E_CommandContextsManagerPage contextsManager = ((this.m_Manager.m_CustomizeForm.m_TabControl.TabPages[1]).Controls[0] as E_CommandContextsManagerPage);

			if(contextsManager.m_ContextsList.Items.Contains(context))
				return;
			contextsManager.m_ContextsList.SelectedIndex = contextsManager.m_ContextsList.Items.Add(context);		
		}
		internal void RemoveContext(NCommandContext context)
		{
			if(!m_Manager.m_bEditorShown)
				return;

			E_CommandContextsManagerPage contextsManager = ((this.m_Manager.m_CustomizeForm.m_TabControl.TabPages[1]).Controls[0] as E_CommandContextsManagerPage);

			if(!contextsManager.m_ContextsList.Items.Contains(context))
				return;

			// The old index is kept while it is still in range. Example: with A, B, C and index 1
			// selected, removing B leaves A, C, and index 1 now selects C. Removing C at index 2
			// leaves two items, so no index is set.
			int selIndex = contextsManager.m_ContextsList.SelectedIndex;

			contextsManager.m_ContextsList.Items.Remove(context);

			if(selIndex <= contextsManager.m_ContextsList.Items.Count - 1)
				contextsManager.m_ContextsList.SelectedIndex = selIndex;
		}
		internal void AddCommand(NCommand comm)
		{
		}
		/// <summary>
		/// Refreshes the toolbar page and sets HasPendantCommand from CanHavePendant. Both steps
		/// happen only while the editor is shown.
		/// </summary>
		internal void AddToolbar(NDockingToolbar tb)
		{
			if(!m_Manager.m_bEditorShown)
				return;

			NToolbarCollectionPropertyPage toolbarCollection = this.m_Manager.m_CustomizeForm.m_TabControl.TabPages[0].Controls[0] as NToolbarCollectionPropertyPage;

			toolbarCollection.UpdateToolbars();

			tb.HasPendantCommand = tb.CanHavePendant();
		}
		internal void RemoveToolBar(NDockingToolbar tb)
		{
			if(!m_Manager.m_bEditorShown)
				return;
			
			NToolbarCollectionPropertyPage toolbarCollection = this.m_Manager.m_CustomizeForm.m_TabControl.TabPages[0].Controls[0] as NToolbarCollectionPropertyPage;

			toolbarCollection.UpdateToolbars();
		}
		#endregion
		#region Events
		/// <summary>
		/// Takes the first NCommand in the new selection. With none, the previous command is
		/// unselected and toolbar loops are exited. With one, the previous command is unselected
		/// without exiting loops, and the new one is stored.
		/// </summary>
		private void OnSelectionChanged(object sender, EventArgs e)
		{
			ISelectionService ss = sender as ISelectionService;

			// Get all the selected components
			ICollection components = ss.GetSelectedComponents();

			NCommand command = null;

			foreach (IComponent component in components)
			{
				if(component is NCommand)
				{
					command = component as NCommand;
					break;
				}
			}

			if(command == null)
			{
				if(m_Command != null)
				{
					UnselectLastCommand(true);
				}
				return;
			}

			if(m_Command != null)
			{
				UnselectLastCommand(false);
			}
			
			m_Command = command;
		}
		private void OnShowEditor(object sender, EventArgs e)
		{
			this.m_Manager.ShowEditor();
		}
		/// <summary>
		/// Routes the added component to the editor refresh method for its type; any other type is
		/// ignored.
		/// </summary>
		private void OnComponentAdded(object sender, ComponentEventArgs e)
		{
			if(e.Component is NDockingToolbar)
				AddToolbar(e.Component as NDockingToolbar);
			else if(e.Component is NCommandContext)
				AddContext(e.Component as NCommandContext);
		}
		private void OnComponentRemoved(object sender, ComponentEventArgs e)
		{
			if(e.Component is NCommandContext)
				RemoveContext(e.Component as NCommandContext);
			else if (e.Component is NDockingToolbar)
				RemoveToolBar(e.Component as NDockingToolbar);
		}
		private void OnComponentRemoving(object sender, ComponentEventArgs e)
		{
		}
		private void OnComponentChanged(object sender, ComponentChangedEventArgs e)
		{
		}
		#endregion
	}
}

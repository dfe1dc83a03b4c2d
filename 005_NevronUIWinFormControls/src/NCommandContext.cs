using System;
using System.ComponentModel.Design;
using System.Windows.Forms;
using System.Drawing.Design;
using System.Drawing;
using System.Collections;
using System.ComponentModel;
using Nevron.Utility;
using Nevron.UI.WinForm.Controls;
using NListBoxItem = Nevron.UI.WinForm.Controls.NListBoxItem;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// Command Context that can be shared between commands.
	/// </summary>
	[
	DesignTimeVisible(false),
	DefaultProperty("Properties"),
	ToolboxItem(false)
	]
	public class NCommandContext : Component, INCommandBarsObject, INShortcutProvider, INSerializable, ICloneable
	{
		#region Serialization
		public virtual NSerializationData GetSerializationData()
		{
			NCommandContextData data = new NCommandContextData();
			data.Context = this;
			return data;
		}
		/// <summary>
		/// Returns a formatted copy of this object.
		/// </summary>
		/// <returns>Formatted copy of this object.</returns>
		public virtual object Clone()
		{
			// Activator.CreateInstance needs a public parameterless constructor on the runtime
			// type; any failure is swallowed and null is returned, so callers must handle a null
			// clone.
			Type type = this.GetType();
			try
			{
				NCommandContext result = Activator.CreateInstance(type) as NCommandContext;

				if (result == null)
					return null;

				// Only the properties, range id, tooltip, browsable flag and current object are
				// carried over; nested contexts, commands and parent links start empty in the
				// clone.
				result.m_Properties.Copy(this.m_Properties);
				result.m_iRangeID		= this.m_iRangeID;
				result.m_sTooltip		= this.m_sTooltip;
				result.m_bEditorBrowsable = this.m_bEditorBrowsable;
				// m_Current is copied as a reference, so the clone points at the same command
				// object as the source.
				result.m_Current		= this.m_Current;
				
				return result;
			}
			catch
			{
			}
			return null;
		}
		#endregion

		#region Fields
		internal int					m_iRangeID;
		internal bool					m_bEditorBrowsable;
		internal NCommandProperties		m_Properties;
		[NonSerialized]
		internal NCommandContextCollection m_arrContexts;
		[NonSerialized]
		internal NCommandContextCollection	m_ParentCollection;
		[NonSerialized]
		internal NCommandContext		m_ParentContext;
		[NonSerialized]
		internal ArrayList				m_arrCommands;
		[NonSerialized]
		internal object					m_Current;
		internal string					m_sTooltip;
		internal ContextType			m_Type;
		#endregion
		#region Events
		private static readonly object _Executing = new object();
		[
		Category("Nevron.CommandContext"),
		Description("Fired when a command is about to be executed. Set the Cancel property of the EventArgs to true to prevent the command from being executed.")
		]
		public event CommandContextCancelEventHandler Executing
		{
			add
			{
				Events.AddHandler(_Executing, value);
			}
			remove
			{
				Events.RemoveHandler(_Executing, value);
			}
		}

		private static readonly object _Executed = new object();
		[
		Category("Nevron.CommandContext"),
		Description("Fired when a command has been executed.")
		]
		public event CommandContextEventHandler Executed
		{
			add
			{
				Events.AddHandler(_Executed, value);
			}
			remove
			{
				Events.RemoveHandler(_Executed, value);
			}
		}
		#endregion
		#region Constructors/Destructor

		/// <summary>
		/// Constructs a new NCommandContext.
		/// </summary>
		public NCommandContext()
		{
			m_iRangeID				= -1;
			m_sTooltip				= null;
			m_bEditorBrowsable		= true;

			m_arrCommands			= new ArrayList();
			// Nested contexts report insert and remove so the child's m_ParentContext stays in
			// step with this collection.
			m_arrContexts			= new NCommandContextCollection(this);
			m_arrContexts.AfterInsert += new EventHandler(OnContextsAfterInsert);			
			m_arrContexts.AfterRemove += new EventHandler(OnContextsAfterRemove);
			
			m_Type					= ContextType.Simple;
			m_ParentCollection		= null;

			m_Properties = new NCommandProperties();
			// Shortcut and ImageList changes are pushed down to the associated commands through
			// this handler.
			m_Properties.PropertyChanged += new CommandPropertyChangedEventHandler(OnPropertiesPropertyChanged);
		}

		/// <summary>
		/// Releases used resources.
		/// </summary>
		/// <param name="disposing">True if called from Dispose() method.</param>
		protected override void Dispose(bool disposing)
		{
			if(disposing)
			{
				foreach(NCommand comm in m_arrCommands)
					comm.m_Context = null;
				m_arrCommands.Clear();
				// The nested context collection is disposed, but the commands are only detached
				// from the list, not disposed.
				m_arrContexts.Dispose();
			}
			base.Dispose(disposing);
		}
		#endregion
		#region Object Model
		/// <summary>
		/// Overriden to return the caption of this command.
		/// </summary>
		/// <returns>String representation of this command.</returns>
		public override string ToString()
		{
			if(m_Properties.m_sText != null)
				return m_Properties.m_sText;
			// Falls back to the type name when no text has been set, so designers never show an
			// empty caption.
			return "NCommandContext";
		}

		/// <summary>
		/// Factory to create a simple context.
		/// </summary>
		/// <param name="text">Text of the context.</param>
		/// <param name="id">Id of the context.</param>
		/// <param name="images">Images used by the context and it's associated commands.</param>
		/// <param name="imageIndex">Image index of the icon, used by the commands that have ImageList set to true.</param>
		/// <param name="rangeID">RangeID for this context.</param>
		/// <param name="sc">Shortcut ID for this context and its associated commands.</param>
		/// <param name="beginGroup">Whether the commands associated with this context should start a new group.</param>
		/// <returns> New command context with the specified parameters.</returns>
		public static NCommandContext CreateContext(string text, int id, ImageList images, int imageIndex, int rangeID, NShortcut sc, bool beginGroup)
		{
			NCommandContext con = new NCommandContext();
			con.m_iRangeID			= rangeID;
			con.m_Properties.m_iID				= id;
			con.m_Properties.m_ImageList			= images;
			con.m_Properties.m_ImageIndex		= imageIndex;
			con.m_Properties.m_bBeginGroup			= beginGroup;
			con.m_Properties.m_sText				= text;
			// A null shortcut leaves the default shortcut created by NCommandProperties in place.
			if(sc != null)
				con.m_Properties.m_Shortcut	= sc;
			return con;
		}
		#endregion
		#region Methods
		/// <summary>
		/// Method that executes this context.
		/// </summary>
		/// <returns>True if the command was executed.</returns>
		public virtual bool Execute()
		{
			// If this command cannot be executed, return false.
			if(!CanExecute())
				return false;

			// The result reflects whether an Executed handler was found up the chain, not whether
			// any work was done.
			return OnExecuted(new CommandContextEventArgs(this));
		}
		/// <summary>
		/// Determines whether the command can execute.
		/// </summary>
		/// <returns>True if this command can be executed.</returns>
		public virtual bool CanExecute()
		{
			// A disabled context does not execute; otherwise the Executing handlers (of this
			// context, its parents or the manager) may cancel.
			if(!GetEnabled())
				return false;
			CommandContextCancelEventArgs ceaa = new CommandContextCancelEventArgs(this);
			return OnExecuting(ceaa);
		}
		/// <summary>
		/// Sets this context as enabled/disabled.
		/// </summary>
		/// <param name="enable">True to enable, false to disable.</param>
		public virtual void SetEnabled(bool enable)
		{
			// The very first thing to do is to activate/deactivate the associated commands.
			foreach(NCommand comm in m_arrCommands)
				comm.SetEnabled(enable);
			// Enable state is written to the commands before their parents repaint, so the repaint
			// sees the new value.
			UpdateCommands();
		}
		/// <summary>
		/// Queries whether this context is enabled or disabled.
		/// </summary>
		/// <returns>True if the context is enabled, false otherwise.</returns>
		public virtual bool GetEnabled()
		{
			// If we dont have any assicoated commands - we are always enabled.
			if(m_arrCommands.Count == 0)
				return true;

			// The first command stands for the whole context; SetEnabled keeps all commands in
			// agreement.
			return ((NCommand)m_arrCommands[0]).m_bEnabled;
		}
		/// <summary>
		/// Sets this context as checked/unchecked.
		/// </summary>
		/// <param name="check">True to check, false to uncheck.</param>
		public virtual void SetChecked(bool check)
		{
			// The very first thing to do is to activate/deactivate the associated commands.
			foreach(NCommand comm in m_arrCommands)
				comm.m_bChecked = check;
			UpdateCommands();
		}
		/// <summary>
		/// Queries whether this context is checked or unchecked.
		/// </summary>
		/// <returns>True if the context is checked, false otherwise.</returns>
		public virtual bool GetChecked()
		{
			// If we dont have any assicoated commands - we are unchecked.
			if(m_arrCommands.Count == 0)
				return false;

			// As with GetEnabled, the first command is taken as representative of every command
			// sharing the context.
			return ((NCommand)m_arrCommands[0]).m_bChecked;
		}

		#endregion
		#region Commands
		/// <summary>
		/// Adds a command that will show/hide/highlight according to this context.
		/// </summary>
		/// <param name="comm"> Command that will be added.</param>
		[Browsable(false), EditorBrowsable(EditorBrowsableState.Never)]
		public void AddCommand(NCommand comm)
		{
			// Check whther we have this command already.
			if(m_arrCommands.Contains(comm))
				return;

			// Prepare design notify server (if needed).
			IComponentChangeService designNotifyServer = null;
			// In the designer the change service brackets the edit so undo and serialization
			// notice the new parent link.
			if(DesignMode)
			{
				designNotifyServer = GetService(typeof(IComponentChangeService)) as IComponentChangeService;
				designNotifyServer.OnComponentChanging(comm, null);
			}

			// Add the command.
			m_arrCommands.Add(comm);
			// The back-reference lets the command route execution and lookups to this context.
			comm.m_Context = this;

			// Notify the design notify server (if needed).
			if(DesignMode)
			{
				designNotifyServer.OnComponentChanged(comm, null, null, null);
			}
		}
		/// <summary>
		/// Removes a command from this context.
		/// </summary>
		/// <param name="comm">Command to be removed.</param>
		[Browsable(false), EditorBrowsable(EditorBrowsableState.Never)]
		public void RemoveCommand(NCommand comm)
		{
			// Removing a command not in the context is a no-op and leaves its parent link alone.
			if(m_arrCommands.IndexOf(comm) == -1)
				return;

			m_arrCommands.Remove(comm);
			comm.m_Context = null;
		}
		/// <summary>
		/// Returns an array with all commands for the current context.
		/// </summary>
		/// <returns>Array of commands.</returns>
		public NCommand[] GetCommands()
		{
			NCommand[] arrResult = new NCommand[m_arrCommands.Count];
			m_arrCommands.CopyTo(arrResult);
			return arrResult;
		}
		/// <summary>
		/// Method that returns all contexts contained in this context in a linear order.
		/// </summary>
		/// <returns>An array of all contexts in this context ordered linearly.</returns>
		public NCommandContext[] GetNestedContexts()
		{
			ArrayList arrContexts = new ArrayList();
			NCommandContext curr;
			// Go over all contexts.
			for(int i = 0, isize = m_arrContexts.Count; i < isize; i++)
			{
				curr = m_arrContexts[i];
				arrContexts.Add(curr);
				// Depth-first order: each context is followed directly by all of its descendants.
				if(curr.m_arrContexts.Count != 0)
					arrContexts.AddRange(GetCommandContexts(curr));
			}
			NCommandContext[] arrResult = new NCommandContext[arrContexts.Count];
			arrContexts.CopyTo(arrResult);
			return arrResult;
		}
		/// <summary>
		/// Gets all contexts of a given type nested in this command context.
		/// </summary>
		/// <param name="type"> Type of the contexts.</param>
		/// <returns>An array of all contexts of a given type nested in this command context.</returns>
		public NCommandContext[] GetNestedContexts(ContextType type)
		{
			ArrayList arrContexts = new ArrayList();
			NCommandContext curr;
			// Go over all contexts.
			for(int i = 0, isize = m_arrContexts.Count; i < isize; i++)
			{
				curr = m_arrContexts[i];
				// A context of another type is skipped along with its whole subtree, even if
				// descendants match.
				if(curr.m_Type == type)
				{
					arrContexts.Add(curr);
					if(curr.m_arrContexts.Count != 0)
						arrContexts.AddRange(GetCommandContexts(curr, type));
				}
			}
			NCommandContext[] arrResult = new NCommandContext[arrContexts.Count];
			arrContexts.CopyTo(arrResult);
			return arrResult;
		}
		/// <summary>
		/// Updates the commands assicoated with this context.
		/// </summary>
		public void UpdateCommands()
		{
			ArrayList		arrParents	= new ArrayList();
			int				icount		= m_arrCommands.Count;

			// Collect all parents.
			NCommand		curr;
			NCommandParent	par;
			for(int i = 0; i < icount; i++)
			{
				curr = ((NCommand)m_arrCommands[i]);
				if(curr.m_Parent != null)	
				{
					// Parents are collected once each, so a toolbar holding several of these
					// commands is refreshed only once.
					if(!arrParents.Contains(curr.m_Parent))
						arrParents.Add(curr.m_Parent);
				}
			}
			icount = arrParents.Count;

			// Update all parents.
			for(int i = 0; i < icount; i++)
			{
				par	= (NCommandParent)arrParents[i];
				par.UpdateCommands(true,true);
			}
		}
		#endregion
		#region Internal methods
		/// <summary>
		/// Returns a service of a given type.
		/// </summary>
		/// <param name="type">Type of the service.</param>
		/// <returns>Service of the appropriate type.</returns>
		internal object GetService(Type type)
		{
			return base.GetService(type);
		}

		/// <summary>
		/// Occurs when a contained context has been added to this context.
		/// </summary>
		private void OnContextsAfterInsert(object sender, EventArgs e)
		{
			NCommandContext context = sender as NCommandContext;
			context.m_ParentContext		= this;
		}

		/// <summary>
		/// Occurs when a contained context has been removed from this context.
		/// </summary>
		private void OnContextsAfterRemove(object sender, EventArgs e)
		{
			NCommandContext context = sender as NCommandContext;
			context.m_ParentContext		= null;
		}

		private ArrayList GetCommandContexts(NCommandContext parent)
		{
			ArrayList arrCommands = new ArrayList();
			// Empty parent yields an empty list rather than null, so AddRange at the call site is
			// always valid.
			if(parent.m_arrContexts.Count == 0)
				return arrCommands;
			NCommandContext curr;
			for(int i = 0, isize = parent.m_arrContexts.Count; i < isize; i++)
			{
				curr = parent.m_arrContexts[i];
				arrCommands.Add(curr);
				if(curr.m_arrContexts.Count != 0)
					arrCommands.AddRange(GetCommandContexts(curr));
			}
			return arrCommands;
		}

		private ArrayList GetCommandContexts(NCommandContext parent, ContextType type)
		{
			ArrayList arrContexts = new ArrayList();
			NCommandContext curr;
			for(int i = 0, isize = parent.m_arrContexts.Count; i < isize; i++)
			{
				curr = parent.m_arrContexts[i];
				if(curr.m_Type == type)
				{
					arrContexts.Add(curr);
					if(curr.m_arrContexts.Count != 0)
						arrContexts.AddRange(GetCommandContexts(curr, type));
				}
			}
			return arrContexts;
		}

		/// <summary>
		/// Occurs when some of the single descriptors in Properties is changed.
		/// </summary>
		/// <param name="e">Event args describing the context of the event.</param>
		private void OnPropertiesPropertyChanged(object sender, CommandPropertyChangedEventArgs e)
		{
			// Occurs when s property is changed.
			bool bUpdate = false;
			switch(e.PropertyName)
			{
				// Only Shortcut and ImageList propagate to commands; every other property change
				// triggers no refresh here.
				case "Shortcut":
					SetShortcutForCommands();
					bUpdate = true;
					break;
				case "ImageList":
					// SetImageList is virtual, so derived contexts such as the combo box one also
					// receive the new list.
					SetImageList(m_Properties.m_ImageList);
					SetImageListForCommands();
					bUpdate = true;
					break;
				default:
					break;
			}
			if(bUpdate)
			{
				UpdateCommands();
			}
		}
		/// <summary>
		/// Method used by the combo boxes to execute the command.
		/// </summary>
		/// <param name="comm">Command to be executed.</param>
		/// <returns>True if the command was executed.</returns>
		protected internal virtual bool ExecuteCommand(NCommand comm)
		{
			// m_Current names the invoking command only for the duration of Execute; the previous
			// value is restored afterwards, which keeps nested calls correct.
			object temp = m_Current;
			m_Current = comm;
			bool bResult = Execute();
			m_Current = temp;
			return bResult;
		}
		/// <summary>
		/// Notify derived classes that the shortcut was activated.
		/// </summary>
		protected internal virtual void OnShortcut()
		{
			// A shortcut has no originating command, so handlers see m_Current as null.
			ExecuteCommand(null);
		}

		/// <summary>
		/// Used by the parent command bars manager.
		/// </summary>
		/// <param name="value">New ImageList.</param>
		protected internal virtual void SetImageList(ImageList value)
		{
			m_Properties.m_ImageList = value;
		}
		/// <summary>
		/// Sets event handler to Executing event.
		/// </summary>
		/// <param name="e">Event args describing the context of the event.</param>
		protected internal virtual bool OnExecuting(CommandContextCancelEventArgs e)
		{
			// Call inherited delegates.
			CommandContextCancelEventHandler handler = (CommandContextCancelEventHandler)Events[_Executing];
				
			// The first level that has a handler decides; parents and the manager are consulted
			// only when no handler is attached here.
			if(handler != null)
			{
				handler(this,e);
				return !e.m_Cancel;
			}
			else if(m_ParentContext != null)
			{
				return m_ParentContext.OnExecuting(e);
			}
			else if(m_ParentCollection == null)
				return true;

			if(m_ParentCollection.m_CommandBarsManager == null)
				return true;
			// Only a top-level context in a manager-owned collection reaches the manager's
			// handler; otherwise execution is allowed.
			return m_ParentCollection.m_CommandBarsManager.m_Manager.OnCommandContextExecuting(e);
		}

		/// <summary>
		/// Sets event handler to Executed event.
		/// </summary>
		/// <param name="e">Event args describing the context of the event.</param>
		protected internal virtual bool OnExecuted(CommandContextEventArgs e)
		{
			// Call inherited delegates.
			CommandContextEventHandler handler = (CommandContextEventHandler)Events[_Executed];
				
			if(handler != null)
			{
				handler(this,e);
				return true;
			}
			else if(m_ParentContext != null)
			{
				return m_ParentContext.OnExecuted(e);
			}
			else if(m_ParentCollection == null)
				return false;

			if(m_ParentCollection.m_CommandBarsManager == null)
				return false;
			return m_ParentCollection.m_CommandBarsManager.m_Manager.OnCommandContextExecuted(e);
		}

		/// <summary>
		/// Returns whether this context is in design mode.
		/// </summary>
		internal bool InDesignMode
		{
			get
			{
				return DesignMode;
			}
		}

		internal void SetShortcutForCommands()
		{
			foreach(NCommand comm in m_arrCommands)
				comm.m_Properties.m_Shortcut = m_Properties.m_Shortcut;
		}
		internal void SetImageListForCommands()
		{
			foreach(NCommand comm in m_arrCommands)
			{
				// Commands that set their own ImageList keep it; only the rest follow the context.
				if(!comm.m_Properties.m_bHasOwnImageList)
					comm.SetImageList(m_Properties.m_ImageList);
			}
		}

		#endregion
		#region Properties

		[
		Description("Gets or sets the id of the range this context belongs to."),
		Category("Nevron.CommandContext"),
		DefaultValue(-1)
		]
		public int RangeID
		{
			get
			{
				return m_iRangeID;
			}
			set
			{
				// Commands are refreshed only when the range id actually changes.
				if(value != m_iRangeID)
				{
					m_iRangeID = value;
					UpdateCommands();
				}
			}
		}

		[
		Description("Gets or sets the text that will be displayed when the mouse hovers a command sharing this context."),
		Category("Nevron.CommandContext"),
		DefaultValue(null)
		]
		public string TooltipText
		{
			get
			{
				return m_sTooltip;
			}
			set
			{
				m_sTooltip = value;
			}
		}

		[Browsable(false)]
		public ContextType ContextType
		{
			get
			{
				return m_Type;
			}
		}

		[
		Category("Nevron.CommandContext"),
		Description("Gets nested contexts for this context."),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Content)
		]
		public NCommandContextCollection Contexts
		{
			get
			{
				return m_arrContexts;
			}
		}

		[NObfuscatorVisible(false)]
		private bool ShouldSerializeContexts()
		{
			return m_arrContexts.Count > 0;
		}

		
		[
		Browsable(false)
		]
		public NCommandContext ParentContext
		{
			get
			{
				return m_ParentContext;
			}
		}
		
		[
		Browsable(false)
		]
		public NCommandContext TopContext
		{
			get
			{
				if(m_ParentContext == null)
					return this;

				NCommandContext parent = m_ParentContext;
				// Walks parent links to the root; a cycle in the links would loop forever.
				while(parent.m_ParentContext != null)
					parent = parent.m_ParentContext;
				return parent;
			}
		}
		
		[
		Browsable(false)
		]
		public bool IsTopLevel
		{
			get
			{
				return m_ParentContext == null;
			}
		}

		[
		Browsable(false)
		]
		public NCommandBarsManager Manager
		{
			get
			{
				NCommandContext top = TopContext;
				// Only the top context's collection knows the manager, so nested contexts resolve
				// it through TopContext.
				if(top.m_ParentCollection == null)
					return null;
				if(top.m_ParentCollection.m_CommandBarsManager == null)
					return null;
				return top.m_ParentCollection.m_CommandBarsManager.m_Manager;
			}
		}
		
		[
		Category("Nevron.CommandContext"),
		Description("Gets or sets a value indicating whether the context will appear in the \"Customize\" dialog of the NCommandBarsManager."),
		DefaultValue(true)
		]	
		public bool EditorBrowsable
		{
			get
			{
				return m_bEditorBrowsable;
			}
			set
			{
				m_bEditorBrowsable = value;
			}
		}

		[Browsable(false)]
		public string Description
		{
			get
			{
				return "Context: " + this.m_Properties.m_sText;				
			}
		}

		[
		Description("Gets or sets the command properties for this context."),
		Category("Nevron.CommandContext"),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Content)
		]
		public NCommandProperties Properties
		{
			get
			{
				return m_Properties;
			}
			set
			{
				m_Properties = value;
			}
		}

		[NObfuscatorVisible(false)]
		private bool ShouldSerializeProperties()
		{
			return NUISystem.ShouldSerializeObject(this.m_Properties);
		}

		[
		Description("Gets or sets the keyboard shortcut associated with the context."),
		Category("Nevron.CommandContext"),
		NRunTimeBrowsable(true)
		]
		public NShortcut Shortcut
		{
			get
			{				
				return this.m_Properties.m_Shortcut;
			}
			set
			{
				// Through the properties, so the commands of this context take the shortcut too.
				m_Properties.Shortcut = value;
			}
		}

		[NObfuscatorVisible(false)]
		private bool ShouldSerializeShortcut()
		{
			// Both a key and a modifier must be set; a plain key without modifiers is not
			// serialized.
			return this.m_Properties.m_Shortcut.m_Key != Keys.None &&
				this.m_Properties.m_Shortcut.m_Modifier != Keys.None;
		}
		#endregion
		
	}
	

}

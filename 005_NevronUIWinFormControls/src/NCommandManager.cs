using System;
using System.ComponentModel;
using System.Collections;
using System.Windows.Forms;
using System.Drawing;


namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// Command Manager class. This is one of the most important classes in Nevron Command Bars implememtation.
	/// Using the Command Manager you are able to:
	/// 1) Retrieve commands by ID.
	/// 2) Retrieve command contexts by ID, range or type.
	/// 3) Process keyboard shortcuts for contexts and commands.
	/// </summary>
	[TypeConverter(typeof(ExpandableObjectConverter))]
	public class NCommandManager: IDisposable, INPropertyPageProvider
	{

		#region Constructors and Disposers
		/// <summary>
		/// Command Manager Constructor
		/// </summary>
		/// <param name="manager">NCommandBarsManager</param>
		public NCommandManager(NCommandBarsManager manager)
		{
			// create the command context array
			m_arrContexts = new NCommandContextCollection(null);
			// The collection is created without an owner and then linked back to this manager.
			m_arrContexts.CommandManager = this;

			// create the command range array
			m_arrRanges = new NRangeCollection(this);

			// associate the command bars manager to the command manager
			m_Manager = manager;
		}

		/// <summary>
		/// Finalizer
		/// </summary>
		~NCommandManager()
		{
			// False tells Dispose not to touch other managed objects, which may already be
			// finalized.
			Dispose(false);
		}

		/// <summary>
		/// Returns a string representation of the command manager.
		/// </summary>
		public override string ToString()
		{
			return "Command Manager";
		}

		/// <summary>
		/// Return the NCommandContext object with the passed identifier or null if none exists.
		/// </summary>
		/// <param name="id">Context Identifier</param>
		/// <returns>The NCommandContext object with the passed ID</returns>
		public NCommandContext GetContext(int id)
		{
			foreach(NCommandContext context in m_arrContexts)
			{
				// The first context with the ID is returned; if IDs repeat, later contexts with
				// the same ID are never found here.
				if(context.m_Properties.m_iID == id)
					return context;
			}

			return null;
		}

		/// <summary>
		/// Gets all command conetext associated with the specified range
		/// </summary>
		/// <param name="rangeID">ID of the range to get the contexts of</param>
		/// <param name="includeNonBrowsable">Whether to include not browsable contetxt objects</param>
		/// <returns>ArrayList of NCommandContext objects</returns>
		public ArrayList GetContextsByRangeID(int rangeID, bool includeNonBrowsable)
		{
			ArrayList list = new ArrayList();

			NCommandContext context;
			int count = m_arrContexts.Count;
			for(int i = 0; i < count; i++)
			{
				context = m_arrContexts[i];
				if(context.m_iRangeID == rangeID)
				{
					// Unlike GetEditorBrowsableContexts, this ignores whether the range itself is
					// browsable; only the context's own flag is checked, unless non-browsable
					// contexts are requested.
					if(context.m_bEditorBrowsable || includeNonBrowsable)
						list.Add(context);
				}
			}

			return list;
		}

		/// <summary>
		/// Gets all browsable context objects.
		/// </summary>
		/// <returns>ArrayList of all editor browsable context objects</returns>
		public ArrayList GetEditorBrowsableContexts()
		{
			ArrayList list = new ArrayList();

			NCommandContext context;
			int count = m_arrContexts.Count;
			for(int i = 0; i < count; i++)
			{
				context = m_arrContexts[i];
				if(context.m_bEditorBrowsable)
				{
					// A context with range ID -1 has no range and is listed on its own browsable
					// flag; otherwise its range must also exist and be browsable.
					if(context.m_iRangeID == -1 || IsRangeEditorBrowsable(context.m_iRangeID))
						list.Add(context);
				}
			}

			return list;
		}
		
		/// <summary>
		/// Gets the commands with the specified ID
		/// </summary>
		/// <param name="id">ID of the commands to retrieve</param>
		/// <returns>ArrayList of NCommands objects</returns>
		public ArrayList GetCommandsByID(int id)
		{
			ArrayList arrAll = GetAllCommands();
			ArrayList arrResult = new ArrayList();

			int count = arrAll.Count;
			for(int i = 0; i < count; i++)
			{
				NCommand command = (NCommand)arrAll[i];
				if(command.m_Properties.m_iID == id)
					arrResult.Add(command);
			}

			return arrResult;
		}
		
		/// <summary>
		/// Gets all commands from all toolbars in every NCommandBarsManager
		/// </summary>
		public ArrayList GetAllCommands()
		{
			return GetAllCommands(false);
		}

		/// <summary>
		/// Gets all commands from all toolbars in every NCommandBarsManager
		/// </summary>
		/// <param name="visibleOnly">Whether to return visible commands only</param>
		public ArrayList GetAllCommands(bool visibleOnly)
		{
			ArrayList arrCommands = new ArrayList();
			NToolbar toolbar;			
			int count = m_Manager.m_arrToolbars.Count;
			for(int i = 0; i < count; i++)
			{
				toolbar = m_Manager.m_arrToolbars[i];
				// Commands keep toolbar order, so the first match for an ID or shortcut comes from
				// the earliest toolbar.
				arrCommands.AddRange(toolbar.GetCommands(visibleOnly));
			}
			return arrCommands;
		}

		/// <summary>
		/// Gets all command contexts of the specified type
		/// </summary>
		/// <param name="type">Type of the context objects to retrieve</param>
		/// <returns>ArrayList of NCommandContext objects</returns>
		public ArrayList GetContexts(ContextType type)
		{
			ArrayList list = new ArrayList();

			NCommandContext context;
			int count = m_arrContexts.Count;
			for(int i = 0; i<count; i++)
			{
				context = m_arrContexts[i];
				if(context.m_Type == type)
					list.Add(context);
			}

			return list;
		}
		
		/// <summary>
		/// Checks if a key press event should be processed by any of the managed contexts or commands
		/// and if so, call OnShortcut for the respective
		/// </summary>
		/// <param name="e">The KeyEventArgs object describing the event sent by the Windows KeyDown handler</param>
		/// <returns>TRUE if the event was processed, FALSE otherwise</returns>
		public bool ProcessShortcut(KeyEventArgs e)
		{
			foreach(NCommandContext context in m_arrContexts)
			{
				// Contexts are checked before commands, so a context whose shortcut matches wins
				// over any command with the same keys. Only the first match runs; later duplicates
				// are never reached.
				if(context.m_Properties.m_Shortcut.m_Key == e.KeyCode)
				{
					// Modifiers must match exactly, so Ctrl+Shift+S does not trigger a shortcut
					// defined as Ctrl+S.
					if(context.m_Properties.m_Shortcut.m_Modifier == e.Modifiers)
					{
						context.OnShortcut();
						return true;
					}
				}
			}

			// The command list is rebuilt from every toolbar on each key press, so the cost grows
			// with the total number of commands.
			ArrayList commands = GetAllCommands();
			int count = commands.Count;
			for(int i = 0; i < count; i++)
			{
				NCommand command = commands[i] as NCommand;
				
				if(command.m_Properties.m_Shortcut.m_Key == e.KeyCode)
				{
					if(command.m_Properties.m_Shortcut.m_Modifier == e.Modifiers)
					{
						command.OnShortcut();
						return true;
					}
				}
			}

			return false;
		}
		
		/// <summary>
		/// Checks if a NRange object exists and has it's EditorBrowsable property set to true
		/// </summary>
		/// <param name="rangeID">The ID of the range to check</param>
		/// <returns>TRUE if the range exists and has it's EditorBrowsable property set to true</returns>
		public bool IsRangeEditorBrowsable(int rangeID)
		{

			int count = m_arrRanges.Count;
			for(int i = 0; i < count; i++)
			{
				NRange range = m_arrRanges[i];
				if(range.m_iID == rangeID)
					return range.m_bEditorBrowsable;
			}
					
			// An unknown range ID counts as not browsable, so contexts pointing at a missing range
			// are hidden from GetEditorBrowsableContexts.
			return false;
		}

		#endregion

		#region Color Matrix
		/// <summary>
		/// Called to udpate commands and contexts so that they represent the curent color matrix.
		/// </summary>
		internal  void UpdateColors()
		{
			ArrayList arrComboBoxContexts = GetContexts(ContextType.ComboBox);
			for(int i = 0; i < arrComboBoxContexts.Count; i++)
			{
				NComboBoxCommandContext context = arrComboBoxContexts[i] as NComboBoxCommandContext;
				// The manager palette is applied to each combo box and its list, so later
				// changes to the manager palette reach the combo boxes only when this runs again.
				context.m_ComboBox.ApplyPalette(m_Manager.Palette);
			}
		}
		#endregion

		#region Public Static Utilities

		/// <summary>
		/// Given an ArrayList returns another ArrayList containig only the items with the specified ID.
		/// </summary>
		/// <param name="commands">ArrayList</param>
		/// <param name="id">ID</param>
		public static ArrayList GetCommandsFromID(ArrayList commands, int id)
		{
			ArrayList list = new ArrayList();

			// Every item must be an NCommand; any other item makes the foreach cast throw.
			foreach(NCommand command in commands)
			{
				if(command.m_Properties.m_iID == id)
					list.Add(command);
			}

			return list;
		}
		#endregion

		
		#region INPropertyPageProvider Implementation
		/// <summary>
		/// Returns the associated NPropertyPage class for this object.
		/// </summary>
		[Browsable(false)]
		public NPropertyPage PropertyPage
		{
			get
			{
				// A new property page is built on every get, so two reads give two distinct pages.
				NCommandManagerPropertyPage m_PropertyPage = new NCommandManagerPropertyPage(this);
				return m_PropertyPage as NPropertyPage;
			}
		}
		#endregion	
				
		#region IDisposable Interface Implementation
		protected void Dispose(bool disposing)
		{
			if(m_bDisposed)
				return;
				
			// Release any managed resources
			if(disposing)
			{
				// Managed cleanup runs only from Dispose(); from the finalizer the contexts may
				// already be collected and are left alone.
				foreach(NCommandContext context in m_arrContexts)
					context.Dispose();

				// The collections are emptied after disposing the contexts, so lookups on a
				// disposed manager return nothing instead of disposed contexts.
				m_arrContexts.Clear();
				m_arrRanges.Clear();
			}
			
			// Set on both paths so a later Dispose or the finalizer does no work twice.
			m_bDisposed = true;
		}
				
		/// <summary>
		/// Releases any unmanaged resources assigned to this object.
		/// </summary>
		public void Dispose()
		{
			Dispose(true);
			// The managed work is done, so the finalizer need not run.
			GC.SuppressFinalize(this);
		}
		#endregion

		#region Private Fields
		[NonSerialized]
		internal NCommandContextCollection	m_arrContexts;	//Collection of all NCommandContexts;
		[NonSerialized]
		internal NRangeCollection			m_arrRanges;	//Collection of all NRanges;
	
		[NonSerialized]
		internal NCommandBarsManager		m_Manager;		//The owner NCommandBarsManager;
		[NonSerialized]
		internal	bool					m_bDisposed;	//TRUE if disposed
		#endregion
	}
}

using System;
using System.Collections;
using System.ComponentModel;
using System.Reflection;
using System.Drawing;
using Nevron.Utility;
using System.Windows.Forms;
using Microsoft.Win32;
using System.Runtime.CompilerServices;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// Class that provides global methods regarding component and palette management.
	/// </summary>
	public sealed class NUIManager
	{
		#region Construction

		/// <summary>
		/// Static constructor
		/// </summary>
		static NUIManager()
		{    
			// On exit every registered component is disposed.
			System.Windows.Forms.Application.ApplicationExit += new EventHandler(OnApplicationExit);

			// The first idle marks the application as loaded; the handler then detaches itself.
			System.Windows.Forms.Application.Idle += new EventHandler(OnApplicationIdle);
			
			// A change in system preferences reloads the palette and updates every component and
			// window.
			SystemEvents.UserPreferenceChanged += new UserPreferenceChangedEventHandler(OnUserPreferenceChanged);

			m_Palette = new NUIPalette();
			// Any change to the global palette spreads to all components and windows of this
			// thread.
			m_Palette.PaletteChanged += new PaletteChangeEventHandler(OnPaletteChanged);

			m_MenuOptions = new NGlobalMenuOptions();

			m_Components = new ArrayList();

			m_WindowEnumerator = new NThreadWindowEnumerator();
		}
		#endregion

		#region Methods
		#region Public Methods

		/// <summary>
		/// Make component known to the manager
		/// </summary>
		/// <param name="component">component</param>		
		public static void RegisterComponent(IComponent component)
		{
			// The duplicate check runs before the null check, so a null already in the list
			// returns quietly.
			if(m_Components.Contains(component))
				return;

			if (component == null)
				throw new ArgumentNullException("component");
			
			m_Components.Add(component);

			
			// Keyboard messages are sent only to command-bar managers, so the filter is installed
			// only when one is registered.
			if (component is NCommandBarsManager)
				AddFilter();

		}

		/// <summary>
		/// Remove the specified component
		/// </summary>
		/// <param name="component">component</param>
		public static void UnregisterComponent(IComponent component)
		{
			if(!m_Components.Contains(component))
				return;

			// Unreachable for null, because the Contains check above returns first.
			if (component == null)
				throw new ArgumentNullException("component");
			
			try
			{
				m_Components.Remove(component);
				ArrayList arr = GetComponents(typeof(NCommandBarsManager));
				// The filter is removed once the last command-bar manager is gone.
				if (arr.Count == 0)
					RemoveFilter();

			}
			catch (Exception ex)
			{
				MessageBox.Show("Could not remove the component.\nThe following exception occured:\n"+ex.Message);
			}
		}

		/// <summary>
		/// Get a List of all components of a type
		/// </summary>
		/// <param name="type">type</param>
		/// <returns>List of components of the specified type</returns>
		public static ArrayList GetComponents(Type type)
		{
			if (type == null)
				throw new ArgumentNullException("type");
			
			ArrayList arrRes = new ArrayList();
			foreach (IComponent component in m_Components)
			{
				if (type.IsInstanceOfType(component))
						arrRes.Add(component);
			}
			
			return arrRes;
		}
		#endregion

		#region Private Methods
		/// <summary>
		/// Only components that supply a palette are updated; all others are skipped.
		/// </summary>
		private static void NotifyComponents()
		{
			// Notify all components
			foreach (IComponent component in m_Components)
				if(component is INPaletteProvider)
					((INPaletteProvider)component).ApplyPalette(m_Palette);
		}
		private static void NotifyComponent(IComponent component)
		{
			// Notify the component
			if(component is INPaletteProvider)
				((INPaletteProvider)component).ApplyPalette(m_Palette);
		}

		private static void AddFilter()
		{
			// This flag keeps the filter from being added twice, which would make it see every
			// message twice.
			if (m_MessageFilter.m_Installed)
				return;

			System.Windows.Forms.Application.AddMessageFilter(m_MessageFilter);
			m_MessageFilter.m_Installed = true;
		}
		private static void RemoveFilter()
		{
			if (!m_MessageFilter.m_Installed)
				return;

			System.Windows.Forms.Application.RemoveMessageFilter(m_MessageFilter);
			m_MessageFilter.m_Installed = false;
		}
		#endregion

		#region Events
		/// <summary>
		/// Occurs when the global palette is changed.
		/// </summary>
		public static event EventHandler GlobalPaletteChange;
		#endregion

		#region Helper Methods
		/// <summary>
		/// Applies the NUIManager palette to the specified top level control
		/// </summary>
		public static void ApplyPalette(Control topLevelControl, NPalette palette)
		{
			if (topLevelControl == null || palette == null)
				return;

			// The wait cursor is shown while the palette is applied; if the cursor call itself
			// throws, the old cursor is not restored.
			Cursor oldCursor = Cursor.Current;
			Cursor.Current = Cursors.WaitCursor;

			try
			{
				// Set the BackColor
				if (NControlHelper.IsWindow(topLevelControl))
				{
					// Windows get one pair of colour-table entries and other controls get a
					// different pair.
					topLevelControl.BackColor = palette.m_ColorTable.m_Window.Color;
					topLevelControl.ForeColor = palette.m_ColorTable.m_WindowText.Color;
				}
				else
				{
					topLevelControl.BackColor = palette.m_ColorTable.m_Control.Color;
					topLevelControl.ForeColor = palette.m_ColorTable.m_ControlText.Color;
				}

				// Update child controls
				if (topLevelControl is INPaletteProvider)
					ApplyProviderPalette((INPaletteProvider)topLevelControl, palette);
				else
					UpdateControlPalette(topLevelControl, palette);
			}
			catch
			{
				// just ignore
			} 

			Cursor.Current = oldCursor;
		}

		/// <summary>
		/// Applies the NUIManager palette to the specified top level control
		/// </summary>
		public static void ApplyPalette(Control topLevelControl, NPalette palette, bool updateBackColor)
		{
			if (topLevelControl == null || palette == null)
				return;

			Cursor oldCursor = Cursor.Current;
			Cursor.Current = Cursors.WaitCursor;

			try
			{
				// Set the BackColor
				if (updateBackColor)
				{
					if (NControlHelper.IsWindow(topLevelControl))
					{
						topLevelControl.BackColor = palette.m_ColorTable.m_Window.Color;
						topLevelControl.ForeColor = palette.m_ColorTable.m_WindowText.Color;
					}
					else
					{
						topLevelControl.BackColor = palette.m_ColorTable.m_Control.Color;
						topLevelControl.ForeColor = palette.m_ColorTable.m_ControlText.Color;
					}
				}

				// Update child controls
				if (topLevelControl is INPaletteProvider)
					ApplyProviderPalette((INPaletteProvider)topLevelControl, palette);
				else
					UpdateControlPalette(topLevelControl, palette);
			}
			catch
			{
				// just ignore
			} 

			Cursor.Current = oldCursor;
		}

		/// <summary>
		/// Applies the NUIManager palette to the specified top level control
		/// </summary>
		public static void ApplyPalette(Control topLevelControl)
		{
			// Uses the global palette.
			ApplyPalette(topLevelControl, m_Palette);
		}
		/// <summary>
		/// Applies the NUIManager palette to the specified top level control
		/// </summary>
		public static void ApplyPalette(Control topLevelControl, bool updateBackColor)
		{
			ApplyPalette(topLevelControl, m_Palette, updateBackColor);
		}

		/// <summary>
		/// Update the component palettes
		/// </summary>
		public static void ApplyPalette()
		{
			// Updates every registered component and every Windows Forms window of the thread.
			NotifyPaletteChange();
		}

		/// <summary>
		/// Update the component palettes of the child controls
		/// </summary>
		/// <param name="parent">Parent control</param>
		/// <param name="palette">Palette</param>
		public static void UpdateChildControls(Control parent, NPalette palette)
		{
			if (parent == null || palette == null)
				return;

			Cursor oldCursor = Cursor.Current;
			Cursor.Current = Cursors.WaitCursor;

			try
			{
				// Update child controls
				foreach (Control child in parent.Controls)
					UpdateControlPalette(child, palette);
			}
			catch
			{
				// just ignore
			}

			Cursor.Current = oldCursor;
		}

		/// <summary>
		/// Update the component palettes of the child controls
		/// </summary>
		/// <param name="parent">Parent control</param>
		public static void UpdateChildControls(Control parent)
		{
			UpdateChildControls(parent, m_Palette);
		}

		/// <summary>
		/// Show the about box
		/// </summary>
		public static void ShowAbout()
		{
			// Instantiate an NAbout box
			ShowAbout(false);
		}

		/// <summary>
		/// Show the about box
		/// </summary>
		public static void ShowAbout(bool topMost)
		{
			// Instantiate an NAbout box
			NAboutBox about = new NAboutBox();
			about.ProductText = "Nevron UI for .NET";
			about.ProductType = ProductType.Community;
			about.ProductLogo = NResourceHelper.BitmapFromResource(typeof(NUIManager), @"Nevron.UI.WinForm.Controls.Resources.UILogo.png");
			about.ProductAssemblies = new Assembly[] {typeof(NUIManager).Assembly};
			about.Build = "Release";
			about.TopMost = topMost;
			about.ShowDialog();
		}

		/// <summary>
		/// Show the nag screen
		/// </summary>
		/// <param name="message">Message</param>
		public static void ShowNagScreen(string message)
		{
			// This flag is set only while the modal form is shown; once it closes, the second flag
			// is set.
			NUIRenderer.s_bShowingNagScreen = true;

			NNagScreen nagForm = new NNagScreen();
			nagForm.m_InformationLabel.Text = message;
			nagForm.TopMost = true;
			nagForm.ShowDialog();

			NUIRenderer.s_bShowingNagScreen = false;
			NUIRenderer.s_bLicenseRequested = true;
		}
		#endregion

		#region Helper Methods
		private static void UpdateOwnedForms(Form parent)
		{
			// Update owned forms
			foreach (Form form in parent.OwnedForms)
				ApplyPalette(form, m_Palette);
		}

		private static void UpdateControlPalette(Control parent, NPalette palette)
		{
			// Controls that are being disposed are skipped so their handles are not touched.
			if (parent.Disposing)
				return;

			if (parent is INPaletteProvider)
			{
				ApplyProviderPalette((INPaletteProvider)parent, palette);
				return;
			}

			// A property grid is coloured through its own properties, and its inner controls are
			// not visited.
			if (parent is PropertyGrid)
			{
				UpdatePropertyGrid(parent as PropertyGrid, palette);
				return;
			}

			// If the control is top-level set back color
			if (NControlHelper.IsWindow(parent))
			{
				parent.BackColor = palette.m_ColorTable.m_Window.Color;
				parent.ForeColor = palette.m_ColorTable.m_WindowText.Color;
			}

			// The recursion stops at leaf controls.
			if (parent.Controls.Count == 0)
				return;

			// Recursively update parent
			foreach (Control child in parent.Controls)
				UpdateControlPalette(child, palette);
		}

		private static void UpdatePropertyGrid(PropertyGrid grid, NPalette Palette)
		{
			// Update colors
			grid.HelpBackColor = Palette.m_ColorTable.m_Control.Color;
			grid.HelpForeColor = Palette.m_ColorTable.m_ControlText.Color;
			grid.ViewBackColor = Palette.m_ColorTable.m_Window.Color;
			grid.ViewForeColor = Palette.m_ColorTable.m_WindowText.Color;
			grid.LineColor	   = Palette.m_ColorTable.m_Control.Color;
		}
		#endregion

		#region Notifier Methods
		/// <summary>
		/// Notify controls and registered components
		/// </summary>
		private static void NotifyPaletteChange()
		{
			// Raise paint color change event
			NotifyComponents();

			// Notify desktop
			ArrayList array = m_WindowEnumerator.GetThreadControls();
			int count = array.Count;
			for (int i = 0; i < count; i++)
			{
				Control control = (Control) array[i];
				ApplyPalette(control, m_Palette);
				// Owned forms are updated after their owner.
				if(control is Form)
					UpdateOwnedForms((Form) control);
			}

			if (GlobalPaletteChange!=null)
				GlobalPaletteChange(null, EventArgs.Empty);
		}

		private static void ApplyProviderPalette(INPaletteProvider provider, NPalette palette)
		{
			NPalette paletteToApply = provider.Palette;
			if (paletteToApply == null)
				return;
			
			// Events are suspended so that applying the palette does not raise PaletteChanged and
			// cause another round of updates.
			paletteToApply.SuspendEvents = true;
			provider.ApplyPalette(palette);
			paletteToApply.SuspendEvents = false;
		}
		#endregion

		#region static string GetMessageName(int msg)
		/// <summary>
		/// Determines the message name of the specified windows message
		/// </summary>
		/// <param name="msg">windows message id</param>
		/// <returns>the message name</returns>
		public static string GetMessageName(int msg)
		{
			Type type = typeof(NUser32);
			FieldInfo[] fields = type.GetFields(BindingFlags.Public|BindingFlags.Static);

			int count = fields.Length;
			for(int i = 0; i < count; i++)
			{
				FieldInfo field = fields[i];
				// Only fields whose names start with WM_ are compared; if two share a value, the
				// first one found is returned, and null means no match.
				if(!field.Name.StartsWith("WM_"))
					continue;

				// This cast throws if a WM_ field is not an int.
				int m = (int)field.GetValue(null);
				if(m == msg)
					return field.Name;
			}

			return null;
		}
		#endregion

		#region Event Delegates
		/// <summary>
		/// Application.Idle event handler
		/// </summary>
		/// <param name="sender">Sender</param>
		/// <param name="e">EventArgs</param>
		private static void OnApplicationIdle(object sender, EventArgs e)
		{
			m_ApplicationLoaded = true;

			try
			{
				Cursor cur = Cursor.Current;
				Cursor.Current = Cursors.WaitCursor;

				// The handle is not used after it is read.
				IntPtr hwnd = System.Diagnostics.Process.GetCurrentProcess().MainWindowHandle;

				Cursor.Current = cur;
			}
			catch 
			{ 
				// prevent exceptions from reaching the main application thread
			}

			// detaching from idle event
			Application.Idle -= new EventHandler(OnApplicationIdle);
		}

		/// <summary>
		/// Application ApplicationExit event handler
		/// </summary>
		/// <param name="sender">Sender</param>
		/// <param name="e">EventArgs</param>
		private static void OnApplicationExit(object sender, EventArgs e)
		{
			m_ApplicationExited = true;

			// make all components clean after themselves
			int count = m_Components.Count;
			// The count is taken before the loop, so if a component removes itself during Dispose,
			// the indexing can go past the end.
			for(int i = 0; i < count; i++)
			{
				IComponent component = (IComponent)m_Components[i];
				component.Dispose();
			}					
		}

		/// <summary>
		/// Gets invoked every time the user preferences change
		/// </summary>
		/// <param name="sender">Sender</param>
		/// <param name="e">UserPreferenceChangedEventArgs</param>
		private static void OnUserPreferenceChanged(object sender,UserPreferenceChangedEventArgs e)
		{
			// The palette is reloaded from system settings before it is spread to the components
			// and windows.
			m_Palette.Init();

			NotifyPaletteChange();
		}
		#endregion

		#region Callbacks
		/// <summary>
		/// Callback for palette changes
		/// </summary>
		private static void OnPaletteChanged(NPalette palette, PaletteChangeEventArgs e)
		{
			NotifyPaletteChange();
		}

		#endregion
		#endregion

		#region Properties
		#region public static NPalette Palette {get; set;}
		/// <summary>
		/// get/set the global painter
		/// </summary>
		public static NPalette Palette
		{
			[System.Diagnostics.DebuggerStepThrough]
			get 
			{
				return m_Palette;
			}
			set 
			{
				// Setting the same palette again does nothing and sends no notification.
				if (value==m_Palette)
					return;
				
				if (value == null)
					throw new ArgumentNullException("Palette");

				// The old palette is unhooked so its later changes no longer update the
				// application.
				if (m_Palette  != null)
					m_Palette.PaletteChanged -= new PaletteChangeEventHandler(OnPaletteChanged);
				
				m_Palette = value;
				
				m_Palette.PaletteChanged += new PaletteChangeEventHandler(OnPaletteChanged);
				
				// Setting a new palette updates every component and window at once.
				NotifyPaletteChange();
			}
		}
		#endregion

		#region public static NGlobalMenuOptions MenuOptions {get; set; }
		/// <summary>
		/// Get/set the menu options used by the commandbars manager
		/// </summary>
		public static NGlobalMenuOptions MenuOptions
		{
			[System.Diagnostics.DebuggerStepThrough]
			get
			{
				return m_MenuOptions;
			}
			set
			{
				if (value == null)
					throw new ArgumentNullException("value");
				m_MenuOptions = value;
			}
		}
		#endregion

		#region public static bool ApplicationLoaded {get;}
		/// <summary>
		/// Get a value indicating whether the application is loaded.
		/// </summary>
		public static bool ApplicationLoaded
		{
			[System.Diagnostics.DebuggerStepThrough]
			get
			{
				return m_ApplicationLoaded;
			}
		}
		#endregion

		#region public static bool LockParentUpdates {get; set;}
		/// <summary>
		/// Gets or sets whether a command bars manager freezes its parent control while it lays
		/// out its docks.
		/// </summary>
		public static bool LockParentUpdates
		{
			get
			{
				return m_bLockParentUpdates;
			}
			set
			{
				m_bLockParentUpdates = value;
			}
		}
		internal static bool m_bLockParentUpdates = true;
		#endregion

		#region public static bool ApplicationExitted {get;}
		/// <summary>
		/// Gets value inidicating whether the application is exitted.
		/// </summary>
		public static bool ApplicationExitted
		{
			[System.Diagnostics.DebuggerStepThrough]
			get
			{
				return m_ApplicationExited;
			}
		}
		#endregion

		#region public static Control MainWindow{get;}
		/// <summary>
		/// Retrieves the application form that contains the focus.
		/// </summary>
		public static System.Windows.Forms.Control MainWindow
		{
			// Returns the first form of this thread that contains the focus, or null when no form
			// has it.
			get
			{
				ArrayList wndInfos = m_WindowEnumerator.GetThreadControls();

				int count = wndInfos.Count;
				if (count == 0)
					return null;
				// Enumerate desktop
				for (int i = 0; i < count; i++)
				{
					Control control = (Control) wndInfos[i];
					if ((control is Form) && control.ContainsFocus)
						return control;
				}

				return null;
			}
		}
		#endregion

		#region public static int ThreadID {get;}
		/// <summary>
		/// Gets the ID of the current thread.
		/// </summary>
		public static int ThreadID
		{
			get
			{
				// This is the native thread ID, which is what EnumThreadWindows expects.
				return AppDomain.GetCurrentThreadId();
			}
		}
		#endregion

		#region public static Control[] PopupWindows {get;}
		/// <summary>
		/// Gets an array of the controls of all windows of the current thread.
		/// </summary>
		public static Control[] PopupWindows
		{
			get
			{
				// Retrieve all thread windows
				ArrayList array = m_WindowEnumerator.GetThreadControls();

				// Convert the list to array
				Control[] bounds = new Control[array.Count];
				// A new array is built from a fresh enumeration on each read.
				array.CopyTo(bounds);

				return bounds;
			}
		}
		#endregion

		#endregion

		#region Constants
		/// <summary>
		/// Getav a string that contains all supported image files
		/// </summary>
		public static readonly string AllImageFilesFilter = "All Image Files (*.jpg;*.jpeg;*.bmp;*.gif;*.png)|*.jpg;*.jpeg;*.bmp;*.gif;*.png";
		#endregion

		#region Fields
		/// <summary>
		/// Global Palette palette
		/// </summary>
		internal static NPalette m_Palette;

		/// <summary>
		/// NGlobal menu options
		/// </summary>
		internal static NGlobalMenuOptions m_MenuOptions;

		/// <summary>
		/// Flag that notifies whewther the application is loaded
		/// </summary>
		internal static bool m_ApplicationLoaded;

		/// <summary>
		/// Flag that notifies whether the application is exitted
		/// </summary>
		internal static bool m_ApplicationExited;

		/// <summary>
		/// List of the registered components
		/// </summary>
		internal static ArrayList m_Components;


		/// <summary>
		/// This single filter instance is shared, and its flag records whether it is installed.
		/// </summary>
		internal static NKeyboardMessageFilter m_MessageFilter = new NKeyboardMessageFilter();
			
		internal static NThreadWindowEnumerator m_WindowEnumerator;
		#endregion
	}

	#region class NKeyboardMessageFilter
	internal class NKeyboardMessageFilter : IMessageFilter
	{
		internal NKeyboardMessageFilter()
		{
			m_Installed = false;
		}

		#region IMessageFilter Members
		public bool PreFilterMessage (ref Message m)
		{
			// Handles only the range from WM_KEYDOWN to WM_SYSCHAR, which covers key down, key up
			// and character messages.
			if (m.Msg < WM_KEYDOWN ||
			    m.Msg > WM_SYSCHAR) 
				return false;

			int count = NUIManager.m_Components.Count;
			
			for (int i = 0; i < count; i++)
			{
				object n = NUIManager.m_Components[i];
				if (n is NCommandBarsManager)
				{
					// The first manager that handles the message stops it, so the others never see
					// it.
					if (((NCommandBarsManager)n).PreFilterMessage(ref m))
						return true;
				}
			}
			
			return false;
		}
		#endregion

		private const int WM_KEYDOWN = 0x0100;
		private const int WM_SYSCHAR = 0x0106;

		internal bool m_Installed;
	}
	#endregion
	#region Nested classes

	#region public class NRunTimeBrowsableAttribute : Attribute
	/// <summary>
	/// Used to determine whether a property is browsable in runtime
	/// If it's not, then neither designtime no runtime property
	/// groups will contain it
	/// </summary>
	[
	EditorBrowsable(EditorBrowsableState.Advanced)
	]
	public class NRunTimeBrowsableAttribute : Attribute
	{
		/// <summary>
		/// NRunTimeBrowsableAttribute constructor
		/// </summary>
		/// <param name="isBrowsable">whether the property is browsable in runtime</param>
		public NRunTimeBrowsableAttribute(bool isBrowsable)
		{
			m_IsBrowsable = isBrowsable;
		}
		internal bool m_IsBrowsable;
	}
	#endregion
	#region public class NCloneableField: Attribute
	/// <summary>
	/// Marks a field that is copied by NUISystem.CopyCloneableFields.
	/// </summary>

	[
	EditorBrowsable(EditorBrowsableState.Advanced)
	]

	public class NCloneableField: Attribute
	{
		/// <summary>
		/// NCloneableField constructor
		/// </summary>
		public NCloneableField()
		{
		}
	}
	#endregion
	#region public class NNonCloneableField: Attribute
	/// <summary>
	/// Marks a field that is skipped by NUISystem.CopyFields.
	/// </summary>
	[
	EditorBrowsable(EditorBrowsableState.Advanced)
	]

	public class NNonCloneableField: Attribute
	{
		/// <summary>
		/// NNonCloneableField constructor
		/// </summary>
		public NNonCloneableField()
		{
		}
	}
	#endregion
	#region public class NDesignOnlyBrowsableAttribute : Attribute
	/// <summary>
	/// Used to determine whether a property is browsable in design mode
	/// If it's not, then neither designtime no runtime property
	/// groups will contain it
	/// </summary>
	[
	EditorBrowsable(EditorBrowsableState.Advanced)
	]
	public class NDesignOnlyBrowsableAttribute: Attribute
	{
		/// <summary>
		/// NDesignOnlyBrowsableAttribute constructor
		/// </summary>
		/// <param name="browsable">whether the property is browsable in design mode</param>
		public NDesignOnlyBrowsableAttribute(bool browsable)
		{
			m_Browsable = browsable;
		}

		/// <summary>
		/// get whether the property is browsable in design mode
		/// </summary>
		public bool Browsable
		{
			[System.Diagnostics.DebuggerStepThrough]
			get
			{
				return m_Browsable;
			}
		}

		private bool m_Browsable;
	}
	#endregion

	#region public class CommandEventArgs : EventArgs
	/// <summary>
	/// Event data class used in conjunction with all command events.
	/// </summary>
	public class CommandEventArgs : EventArgs
	{
		#region public CommandEventArgs(NCommand component)
		/// <summary>
		/// Default constructor
		/// </summary>
		/// <param name="comm">new command used for the event</param>
		public CommandEventArgs(NCommand comm)
		{
			m_Command = comm;
			m_Handled = false;
		}
		#endregion

		internal NCommand m_Command;
		internal bool m_Handled;
		#region public NCommand Command {get;}
		/// <summary>
		/// gets the command associated with the event.
		/// </summary>
		public NCommand Command 
		{
			[System.Diagnostics.DebuggerStepThrough]
			get
			{
				return m_Command;
			}
		}
		#endregion

		#region public bool Handled {get; set;}
		/// <summary>
		/// gets a set whether the command event was handled by the signalament.
		/// </summary>
		public bool Handled 
		{
			[System.Diagnostics.DebuggerStepThrough]
			get
			{
				return m_Handled;
			}
			set
			{
				m_Handled = value;
			}
		}
		#endregion
	}
	#endregion
	#region CommandPropertyEventArgs : CommandEventArgs
	/// <summary>
	/// Event data class used as a base for all events triggered by the command
	/// when a property has changed or is about to be changed.
	/// </summary>
	public class CommandPropertyEventArgs : CommandEventArgs
	{
		#region public CommandPropertyEventArgs(NCommand comm, string propName) : base(comm)
		/// <summary>
		/// Default constructor
		/// </summary>
		/// <param name="comm">command used for the event</param>
		/// <param name="propName">property name</param>
		public CommandPropertyEventArgs(NCommand comm, string propName) : base(comm)
		{
			// The base constructor already set this field, so this assignment is repeated.
			m_Command = comm;
			m_PropertyName = propName;
		}
		#endregion

		private string m_PropertyName;
		#region public string PropertyName {get;}
		/// <summary>
		/// gets the name of the property that is affected by the operation
		/// the event is used for.
		/// </summary>
		public string PropertyName
		{
			[System.Diagnostics.DebuggerStepThrough]
			get
			{
				return m_PropertyName;
			}
		}
		#endregion

		
	}
	#endregion
	#region Events With EventArgs

	#region public class CommandPropertyChangedEventArgs : CommandPropertyEventArgs
	/// <summary>
	/// Event data class used by PropertyChanged event.
	/// </summary>
	public class CommandPropertyChangedEventArgs : CommandPropertyEventArgs
	{
		#region public CommandPropertyChangedEventArgs(string propName, object oldValue, NCommand comm) : base(comm, propName)
		/// <summary>
		/// Default constructor
		/// </summary>
		/// <param name="propName">property name</param>
		/// <param name="oldValue">object containing the old property value</param>
		/// <param name="comm">command used for the event</param>
		public CommandPropertyChangedEventArgs(string propName, object oldValue, NCommand comm) : base(comm, propName)
		{
			m_OldValue = oldValue;
		}
		#endregion

		private object m_OldValue;
		#region public object OldValue {get;}
		/// <summary>
		/// gets the property old value.
		/// </summary>
		public object OldValue 
		{
			[System.Diagnostics.DebuggerStepThrough]
			get
			{
				return m_OldValue;
			}
		}
		#endregion
	}
	#endregion
	#region public class CommandPropertyChangingEventArgs : CommandPropertyEventArgs
	/// <summary>
	/// Event data class used by PropertyChanging event.
	/// </summary>
	public class CommandPropertyChangingEventArgs : CommandPropertyEventArgs
	{
		#region public CommandPropertyChangingEventArgs(string propName, object newValue, NCommand comm) : base(comm, propName)
		/// <summary>
		/// Default constructor
		/// </summary>
		/// <param name="propName">property name</param>
		/// <param name="newValue">object containing the new property value</param>
		/// <param name="comm">command used for the event</param>
		public CommandPropertyChangingEventArgs(string propName, object newValue, NCommand comm) : base(comm, propName)
		{
			m_NewValue = newValue;
		}
		#endregion

		private bool m_Cancel;
		private object m_NewValue;
		#region public bool Cancel {get; set;}
		/// <summary>
		/// gets or sets whether the operation for the current event should be
		/// cancelled.
		/// </summary>
		public bool Cancel 
		{
			[System.Diagnostics.DebuggerStepThrough]
			get
			{
				return m_Cancel;
			}
			set
			{
				m_Cancel = value;
			}
		}
		#endregion

		#region public object NewValue {get;}
		/// <summary>
		/// gets the new value for the property.
		/// </summary>
		public object NewValue 
		{
			[System.Diagnostics.DebuggerStepThrough]
			get
			{
				return m_NewValue;
			}
		}
		#endregion

	}
	#endregion

	#region public class MeasureCommandEventArgs : CommandEventArgs
	/// <summary>
	/// Event dat aclass used by MeasureCommand 
	/// </summary>
	public class MeasureCommandEventArgs : CommandEventArgs
	{
		#region public MeasureCommandEventArgs(NCommand comm, Graphics g) : base(comm)
		/// <summary>
		/// Default constructor
		/// </summary>
		/// <param name="comm">Command</param>
		/// <param name="g">Graphics</param>
		public MeasureCommandEventArgs(NCommand comm, Graphics g) : base(comm)
		{
			m_Graphics = g;
			m_Size = Size.Empty;
			m_TextSize = Size.Empty;
			m_ShortcutSize = Size.Empty;
		}
		#endregion
		#region public Graphics Graphics {get;}
		/// <summary>
		/// gets the graphics used for the current measure operation.
		/// </summary>
		public Graphics Graphics
		{
			[System.Diagnostics.DebuggerStepThrough]
			get
			{
				return m_Graphics;
			}
		}
		#endregion

		#region public Size Size {get; set;}
		/// <summary>
		/// Gets or sets the measured size of the command.
		/// </summary>
		public Size Size
		{
			[System.Diagnostics.DebuggerStepThrough]
			get
			{
				return m_Size;
			}
			set
			{
				m_Size = value;
			}
		}
		#endregion

		#region public Size TextSize {get; set;}
		/// <summary>
		/// Gets or sets the measured size of the command text.
		/// </summary>
		public Size TextSize
		{
			[System.Diagnostics.DebuggerStepThrough]
			get
			{
				return m_TextSize;
			}
			set
			{
				m_TextSize = value;
			}
		}
		#endregion

		#region public Size ShortcutSize {get; set;}
		/// <summary>
		/// Gets or sets the measured size of the command shortcut.
		/// </summary>
		public Size ShortcutSize
		{
			[System.Diagnostics.DebuggerStepThrough]
			get
			{
				return m_ShortcutSize;
			}
			set
			{
				m_ShortcutSize = value;
			}
		}
		#endregion

		internal Graphics m_Graphics;
		internal Size m_Size;
		internal Size m_TextSize;
		internal Size m_ShortcutSize;
	}
	#endregion

	#region public class DrawCommandEventArgs : CommandEventArgs
	/// <summary>
	/// Event data class used by DrawCommand methods
	/// </summary>
	public class DrawCommandEventArgs : CommandEventArgs
	{
		#region public DrawCommandEventArgs(NCommand comm, Graphics g) : base(comm)
		/// <summary>
		/// Default constructor
		/// </summary>
		/// <param name="comm">command</param>
		/// <param name="g">Graphics</param>
		public DrawCommandEventArgs(NCommand comm, Graphics g) : base(comm)
		{
			m_Graphics = g;
		}
		#endregion

		internal Graphics m_Graphics;
		#region public Graphics Graphics {get;}
		/// <summary>
		/// gets the graphics used for the current drawing operation.
		/// </summary>
		public Graphics Graphics
		{
			[System.Diagnostics.DebuggerStepThrough]
			get
			{
				return m_Graphics;
			}
		}
		#endregion

	}
	#endregion
	#region public class CommandCancelEventArgs : CommandEventArgs
	/// <summary>
	/// Event data class used by mouse handler events.
	/// 
	/// @exclude
	/// </summary>
	public class CommandCancelEventArgs : CommandEventArgs
	{
		#region public CommandCancelEventArgs(NCommand comm) : base(comm)
		/// <summary>
		/// Default constructor
		/// </summary>
		/// <param name="comm">command</param>
		public CommandCancelEventArgs(NCommand comm) : base(comm)
		{
			// The base constructor already set this field, so this assignment is repeated.
			m_Command = comm;
			m_Cancel = false;
		}
		#endregion

		internal bool m_Cancel;
		#region public bool Cancel {get; set;}
		/// <summary>
		/// gets or sets whether the operation for the current event should be
		/// cancelled.
		/// </summary>
		public bool Cancel 
		{
			[System.Diagnostics.DebuggerStepThrough]
			get
			{
				return m_Cancel;
			}
			set
			{
				m_Cancel = value;
			}
		}
		#endregion
	}
	#endregion

	#region public class QueryCommandUIStateEventArgs : CommandEventArgs
	/// <summary>
	/// Event data class used to retrieve the UI state of a command.
	/// @exclude
	/// </summary>
	public class QueryCommandUIStateEventArgs : CommandEventArgs 
	{
		#region public QueryCommandUIStateEventArgs(NCommand comm, NCommandUIState state) : base(comm)
		/// <summary>
		/// Default constructor
		/// </summary>
		/// <param name="comm">Command</param>
		/// <param name="state">State</param>
		public QueryCommandUIStateEventArgs(NCommand comm, NCommandUIState state) : base(comm)
		{
			UIState = state;
		}
		#endregion

		/// <summary>
		/// Represnets the UI state of the associated command.
		/// </summary>
		public NCommandUIState UIState;
	}
	#endregion
	#region public class CommandContextEventArgs : EventArgs
	/// <summary>
	/// Event data class used by context command handlers
	/// </summary>
	public class CommandContextEventArgs : EventArgs
	{
		#region public CommandContextEventArgs(NCommandContext context)
		/// <summary>
		/// Default constructor
		/// </summary>
		/// <param name="context">current command context</param>
		public CommandContextEventArgs(NCommandContext context)
		{
			m_Context = context;
		}
		#endregion
	
		internal NCommandContext m_Context;
		#region public NCommandContext Context {get;}
		/// <summary>
		/// gets the current command context object.
		/// </summary>
		public NCommandContext Context
		{
			[System.Diagnostics.DebuggerStepThrough]
			get
			{
				return m_Context;
			}
		}
		#endregion

	}
	#endregion
	#region public class CommandContextCancelEventArgs : CommandContextEventArgs
	/// <summary>
	/// Event data class used for cancellable context command delegates
	/// </summary>
	public class CommandContextCancelEventArgs : CommandContextEventArgs
	{
		#region public CommandContextCancelEventArgs(NCommandContext context) : base(context)
		/// <summary>
		/// Default constructor
		/// </summary>
		/// <param name="context">context</param>
		public CommandContextCancelEventArgs(NCommandContext context) : base(context)
		{
		}
		#endregion
		internal bool m_Cancel;
		#region public bool Cancel {get; set;}
		/// <summary>
		/// gets or sets whether the drop menu operation should be canceled.
		/// </summary>
		public bool Cancel 
		{
			[System.Diagnostics.DebuggerStepThrough]
			get
			{
				return m_Cancel;
			}
			set
			{
				m_Cancel = value;
			}
		}
		#endregion

	}
	#endregion
	#region public class PaletteChangeEventArgs : EventArgs
	/// <summary>
	/// Class used for palette events
	/// </summary>
	public class PaletteChangeEventArgs : EventArgs
	{
		#region public PaletteChangeEventArgs(PaletteChange change)
		/// <summary>
		/// PaletteChangeEventArgs constructor
		/// </summary>
		/// <param name="change">type of change that occured</param>
		public PaletteChangeEventArgs(PaletteChange change)
		{
			m_Change = change;
		}
		#endregion

		private PaletteChange m_Change;
		/// <summary>
		/// Gets the type of change that occured
		/// </summary>
		public PaletteChange Change
		{
			[System.Diagnostics.DebuggerStepThrough]
			get
			{
				return m_Change;
			}
		}
	}
	#endregion
	#region public class NListBoxItemCheckEventArgs: EventArgs
	/// <summary>
	/// List Box item check event handler
	/// </summary>
	public class NListBoxItemCheckEventArgs: EventArgs
	{
		#region public NListBoxItemCheckEventArgs(NListBoxItem item, bool check)
		/// <summary>
		/// NListBoxItemCheckEventArgs constructor
		/// </summary>
		/// <param name="item">list box item</param>
		/// <param name="check">whether the item is to be checked</param>
		public NListBoxItemCheckEventArgs(NListBoxItem item, bool check)
		{
			m_Item = item;
			m_Checked = check;
		}
		#endregion
		private NListBoxItem m_Item;
		private bool m_Checked;

		#region public NListBoxItem Item {get;}
		/// <summary>
		/// Gets the list box item
		/// </summary>
		public NListBoxItem Item
		{
			[System.Diagnostics.DebuggerStepThrough]
			get
			{
				return m_Item;
			}
		}
		#endregion

		#region public bool Checked {get; set;}
		/// <summary>
		/// Gets/Sets whether the item is checked
		/// </summary>
		public bool Checked
		{
			[System.Diagnostics.DebuggerStepThrough]
			get
			{
				return m_Checked;
			}
			set
			{
				m_Checked = value;
			}
		}
		#endregion

	}
	#endregion
	#region public class ScrollBarEventArgs : EventArgs
	/// <summary>
	/// Gets the event raised by the scroll bar.
	/// </summary>
	public class ScrollBarEventArgs : EventArgs
	{
		#region public ScrollBarEventArgs(NScrollBar bar, int oldValue)
		/// <summary>
		/// Default constructor
		/// </summary>
		/// <param name="bar">bar object</param>
		/// <param name="oldValue">old value</param>
		public ScrollBarEventArgs(NScrollBar bar, int oldValue)
		{
			m_ScrollBar = bar;
			m_OldValue = oldValue;
		}
		#endregion

		internal NScrollBar m_ScrollBar;
		internal int m_OldValue;

		#region public NScrollBar ScrollBar {get;}
		/// <summary>
		/// Gets the scroll bar object
		/// </summary>
		public NScrollBar ScrollBar 
		{
			[System.Diagnostics.DebuggerStepThrough]
			get
			{
				return m_ScrollBar;
			}
		}
		#endregion

		#region public int OldValue {get;}
		/// <summary>
		/// Gets the old value.
		/// </summary>
		public int OldValue 
		{
			[System.Diagnostics.DebuggerStepThrough]
			get
			{
				return m_OldValue;
			}
		}
		#endregion

	}
	#endregion

	#region public class PropertyChangingEventArgs : EventArgs
	/// <summary>
	/// Event args for the Property changing event
	/// </summary>
	public class PropertyChangingEventArgs : EventArgs
	{
		#region public PropertyChangingEventArgs(string propName, object newValue)
		/// <summary>
		/// Default constructor
		/// </summary>
		/// <param name="propName">Property name</param>
		/// <param name="newValue">Object containing the new property value</param>
		public PropertyChangingEventArgs(string propName, object newValue)
		{
			m_PropertyName = propName;
			m_Cancel = false;
			m_NewValue = newValue;
		}
		#endregion
  
		internal bool m_Cancel;
		internal string m_PropertyName;
		internal object m_NewValue;

		#region public bool Cancel {get; set;}
		/// <summary>
		/// Gets/Sets whether the operation should be cancelled.
		/// </summary>
		public bool Cancel 
		{
			[System.Diagnostics.DebuggerStepThrough]
			get
			{
				return m_Cancel;
			}
			set
			{
				// Cancel the operation
				m_Cancel = value;
			}
		}
		#endregion

		#region public string PropertyName {get;}
		/// <summary>
		/// Gets the changing property's name.
		/// </summary>
		public string PropertyName
		{
			[System.Diagnostics.DebuggerStepThrough]
			get
			{
				return m_PropertyName;
			}
		}
		#endregion

		#region public object NewValue {get; set;}
		/// <summary>
		/// Gets the new property value.
		/// </summary>
		public object NewValue
		{
			[System.Diagnostics.DebuggerStepThrough]
			get
			{
				return m_NewValue;
			}
			set
			{
				m_NewValue = value;
			}
		}
		#endregion

	}
	#endregion
	#region public class NBandEventArgs : EventArgs
	/// <summary>
	/// Event data class for band events.
	/// </summary>
	public class NBandEventArgs : EventArgs
	{
		#region public NBandEventArgs(NBand band)
		/// <summary>
		/// Default constructor
		/// </summary>
		/// <param name="band">Band</param>
		public NBandEventArgs(NBand band)
		{
			m_Band = band;
		}
		#endregion

		internal NBand m_Band;
		#region public NBand Band {get;}
		/// <summary>
		/// Gets the affected band.
		/// </summary>
		public NBand Band
		{
			[System.Diagnostics.DebuggerStepThrough]
			get
			{
				return m_Band;
			}
		}
		#endregion

	}
	#endregion
	#region public class NBandCancelEventArgs : NBandEventArgs
	/// <summary>
	/// Event data class used for cancellable band events.
	/// </summary>
	public class NBandCancelEventArgs : NBandEventArgs
	{
		#region public NBandCancelEventArgs(NBand band)
		/// <summary>
		/// Default constructor
		/// </summary>
		/// <param name="band">Band</param>
		public NBandCancelEventArgs(NBand band) : base(band)
		{
		}
		#endregion

		internal bool m_Cancel;
		#region public bool Cancel {get; set;}
		/// <summary>
		/// Gets or sets whether the band operation should be cancelled.
		/// </summary>
		public bool Cancel 
		{
			[System.Diagnostics.DebuggerStepThrough]
			get
			{
				return m_Cancel;
			}
			set
			{
				m_Cancel = value;
			}
		}
		#endregion
	}
	#endregion
	#endregion

	#endregion
}

using System;
using System.Drawing;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Windows.Forms;
using System.Windows;

using Nevron.Utility;

namespace Nevron.UI.WinForm.Controls
{
	#region NCommand
	/// <summary>
	/// Represents the command element in the Nevron.UI menu system
	/// <para/>
	/// NCommands are the items, which NMenu's, NToolBar's and most importantly, 
	/// NCommandBarsManager can contain. Single command is the simplest way to 
	/// produce in-place edit UI elements.
	/// </summary>
	[Serializable]
	[DesignTimeVisible(false)]
	[TypeConverter(typeof(NCommandConverter))]
	[Designer(typeof(NCommandDesigner))]
	[DefaultProperty("Text")]
	[ToolboxItem(false)]
	public class NCommand : Component, ICloneable, INRendererProvider, INPaletteProvider, 
		INCommandCollection, INCommandBarsObject, INPropertyPageProvider, INSerializable
	{
		#region Construction & destruction
		/// <summary>
		/// Constructs the command, initializes the commands Properties to the defaults.
		/// </summary>
		public NCommand()
		{
			InitDefault();
		}
		/// <summary>
		/// Constructs the command with specified properties.
		/// </summary>
		/// <param name="props">NCommandProperties object with which the new command will be initialized.</param>
		public NCommand(NCommandProperties props)
		{
			InitDefault();
			m_Properties.m_Owner = this;
			m_Properties.Copy(props);
			// Only the stored default visibility is taken from the given properties; the live
			// visual state starts from it.
			m_VisualState.m_bVisible = m_Properties.m_bVisible;
		}
		#endregion

		#region Public events
		private static readonly object EventClick = new object();

		/// <summary>
		/// Fired when the NCommand is clicked(executed).
		/// </summary>
		[Description("Fired when the NCommand is clicked(executed).")]
		[Category("Nevron.Command")]
		public event CommandEventHandler Click
		{
			add
			{
				Events.AddHandler(EventClick, value);
			}
			remove
			{
				Events.RemoveHandler(EventClick, value);
			}
		}

		private static readonly object EventSelect = new object();

		/// <summary>
		/// Fired when the NCommand is hovered(selected).
		/// </summary>
		[Category("Nevron.Command")]
		[Description("Fired when the NCommand is hovered(selected).")]
		public event CommandEventHandler Select
		{
			add
			{
				Events.AddHandler(EventSelect, value);
			}
			remove
			{
				Events.RemoveHandler(EventSelect, value);
			}
		}

		private static readonly object EventDeselect = new object();
		/// <summary>
		/// Fired when the NCommand is unhovered(deselected).
		/// </summary>
		[Description("Fired when the NCommand is unhovered(deselected).")]
		[Category("Nevron.Command")]
		public event CommandEventHandler Deselect
		{
			add
			{
				Events.AddHandler(EventDeselect, value);
			}
			remove
			{
				Events.RemoveHandler(EventDeselect, value);
			}
		}

		private static readonly object EventPopup = new object();
		/// <summary>
		/// Fired when the NCommand is about to show its child menu.
		/// </summary>
		[Description("Fired when the NCommand is about to show its child menu.")]
		[Category("Nevron.Command")]
		public event CommandEventHandler Popup
		{
			add
			{
				Events.AddHandler(EventPopup, value);
			}
			remove
			{
				Events.RemoveHandler(EventPopup, value);
			}
		}

		private static readonly object EventClosePopup = new object();
		/// <summary>
		/// Fired when the NCommand closes its child menu.
		/// </summary>
		[Description("Fired when the NCommand closes its child menu.")]
		[Category("Nevron.Command")]
		public event CommandEventHandler ClosePopup
		{
			add
			{
				Events.AddHandler(EventClosePopup, value);
			}
			remove
			{
				Events.RemoveHandler(EventClosePopup, value);
			}
		}

		private static readonly object EventMeasure = new object();

		/// <summary>
		/// Fired when the NCommand needs measuring (works only if the "OwnMeasure" flag is set to true).
		/// </summary>
		[Description("Fired when the NCommand needs measuring (works only if the \"OwnMeasure\" flag is set to true).")]
		[Category("Nevron.Command")]
		public event MeasureCommandEventHandler Measure
		{
			add
			{
				Events.AddHandler(EventMeasure, value);
			}
			remove
			{
				Events.RemoveHandler(EventMeasure, value);
			}
		}

		private static readonly object EventPaint = new object();

		/// <summary>
		/// Fired when the NCommand needs painting (works only if the "OwnPaint" flag is set to true).
		/// </summary>
		[Description("Fired when the NCommand needs painting (works only if the \"OwnPaint\" flag is set to true).")]
		[Category("Nevron.Command")]
		public event DrawCommandEventHandler Paint
		{
			add
			{
				Events.AddHandler(EventPaint, value);
			}
			remove
			{
				Events.RemoveHandler(EventPaint, value);
			}
		}

		private static readonly object EventQueryUIState = new object();

		/// <summary>
		/// Fired just before the command is painted. Use this event if you want to dynamically 
		/// update its state.
		/// </summary>		
		[Description("Fired just before the command is painted. Use this event if you want to dynamically update its state.")]
		[Category("Nevron.Command")]
		public event QueryCommandUIStateEventHandler QueryUIState
		{
			add
			{
				Events.AddHandler(EventQueryUIState, value);
			}
			remove
			{
				Events.RemoveHandler(EventQueryUIState, value);
			}
		}
		#endregion

		#region Data members
		[NonSerialized]
		internal NCommandParent m_Parent;
		[NonSerialized]
		internal NCommandContext m_Context;
		[NonSerialized]
		internal NCommandCollection m_ParentCollection;
		internal NCommandProperties m_Properties;
		internal LoadType m_Kind;
		[NonSerialized]
		internal NCommandVisualState m_VisualState;
		[NonSerialized]
		internal NMenuWindow m_Menu;
		[NonSerialized]
		internal NCommandCollection m_Commands;
		[NonSerialized]
		internal bool m_bDisposing;
		[NonSerialized]
		internal bool m_bInternalFlag;
		internal bool m_bIsOriginal;
		internal bool m_bEnabled;
		internal bool m_bChecked;
		// selected in the designer or while customizing
		internal bool m_bSelected;
		internal bool m_bOwnMeasure;
		internal bool m_bOwnPaint;
		internal bool m_bExecuteOnMouseDown;
		internal bool m_bDraggable = true;
		internal bool m_bAllowSerialize = true;
		/// <summary>
		/// True for the commands a parent makes for itself (pendant, close, default).
		/// </summary>
		internal bool m_bSystemCommand;
		#endregion

		#region Overridden methods
		/// <summary>
		/// Overridden ToString method.
		/// </summary>
		/// <returns>The corresponding string representation of the object.</returns>
		public override string ToString()
		{
			if(m_Properties.m_sText.Length > 0)
				return m_Properties.m_sText;

			return "Nevron.Command";
		}
		#endregion

		#region Public Methods
		/// <summary>
		/// Determines whether the commad contains the specified command.
		/// </summary>
		/// <param name="comm">The command to lookup.</param>
		/// <returns>True if the command being searched is found; otherwise false.</returns>
		public bool Contains(NCommand comm)
		{
			// The search checks direct children first, then searches each child's subtree
			// depth-first.
			if(m_Commands.Contains(comm))
				return true;

			for(int i = 0, count = m_Commands.Count; i<count; i++)
			{
				NCommand child = m_Commands[i];
				if(child.Contains(comm))
					return true;

			}
			return false;
		}

		/// <summary>
		/// Constructs NCommand from context, converts the whole context hierarchy to a command hierarchy.
		/// </summary>
		/// <param name="context"></param>
		/// <returns></returns>
		public static NCommand FromContext(NCommandContext context)
		{
			if(context == null)
				return null;

			bool bFlag = context.InDesignMode;
			IDesignerHost host = null;
			// In design mode the components are created through the designer host so that they are
			// sited and serialized; this needs the host service to be present.
			if(bFlag)
				host = context.GetService(typeof(IDesignerHost)) as IDesignerHost;

			NCommand comm = null;
			switch(context.m_Type)
			{
				case ContextType.ComboBox:
					if(bFlag)
						comm = host.CreateComponent(typeof(NComboBoxCommand)) as NCommand;
					else
						comm = new NComboBoxCommand();

					NComboBoxCommandContext comboContext = context as NComboBoxCommandContext;
					NComboBoxCommand comboComm = comm as NComboBoxCommand;
					// This assumes a ComboBox type always comes with an NComboBoxCommandContext;
					// any other context class would fail here.
					comboComm.HostedControl.InitFromCombo(comboContext.m_ComboBox);
					comboComm.m_iPrefWidth = comboContext.m_iPrefWidth;
					comboComm.m_iPrefHeight = comboContext.m_iPrefHeight;
					break;
				case ContextType.ListBox:
					if(bFlag)
						comm = host.CreateComponent(typeof(NListBoxCommand)) as NCommand;
					else
						comm = new NListBoxCommand();
					break;
				default:
					if(bFlag)
						comm = host.CreateComponent(typeof(NCommand)) as NCommand;
					else
						comm = new NCommand();
					break;
			}

			// The properties are copied before SetImageList so the image list taken from the
			// context goes through the virtual setter.
			comm.m_Properties.Copy(context.m_Properties);
			comm.SetImageList(comm.m_Properties.m_ImageList);
			comm.m_VisualState.m_Style = context.m_Properties.m_Style;
			comm.m_bChecked = context.GetChecked();
			comm.SetEnabled(context.GetEnabled());
			// The command is registered with its context before the children are built, so each
			// level is linked before recursing.
			context.AddCommand(comm);
            
			foreach(NCommandContext tcon in context.m_arrContexts)
			{
				NCommand childComm = FromContext(tcon);
				comm.m_Commands.Add(childComm);
			}

			return comm;
		}

		/// <summary>
		/// Constructs NCommand from NCommand.
		/// </summary>
		/// <param name="comm"></param>
		/// <returns></returns>
		public static NCommand FromCommand(NCommand comm)
		{
			return comm.Clone() as NCommand;
		}
		#endregion
		
		#region Protected methods
		/// <summary>
		/// Performs custom resource clean-up.
		/// </summary>
		/// <param name="disposing"></param>
		protected override void Dispose(bool disposing)
		{
			// The flag is set first so that TopLevelParent and TopLevelCommand return null while
			// the tree is being torn down.
			m_bDisposing = true;
			if(disposing)
			{
				// An open drop-down is closed before the context link is removed and the children
				// are disposed, so no menu window is left holding disposed commands.
				if(m_VisualState.m_State == CommandState.DroppedDown)
					CloseMenu();

				if(m_Context != null)
					m_Context.RemoveCommand(this);

				// Children are disposed from last to first, so the loop stays valid if disposing a
				// child removes it from m_Commands.
				for(int i = m_Commands.Count - 1; i >= 0; i--)
				{
					m_Commands[i].Dispose();
				}

				// A disposed command leaves the collection that holds it.
				if(m_ParentCollection != null)
					m_ParentCollection.Remove(this);
			}
			base.Dispose(disposing);
		}

		internal void CloseSubMenu(NCommand command)
		{
			// The collection indexer with a CommandState returns the child in that state, or null
			// when no child is dropped down; the recursion walks down the open chain.
			NCommand comm = command.m_Commands[CommandState.DroppedDown];
			if(comm != null)
				CloseSubMenu(comm);

			foreach(NCommand menucomm in command.m_Menu.m_Commands)
				menucomm.m_Parent = null;

			command.m_Menu.m_Commands = null;
			command.m_Commands.ResetStates();
			command.m_Menu.Dispose();
			command.m_Menu = null;
		}

		internal void UpdateParent(bool measure, UpdateScope type)
		{
			if(m_Parent == null)
				return;
		    switch (type)
		    {
		        case UpdateScope.Bounds:
		            m_Parent.UpdateCommands(measure, false);
		            m_Parent.InvalidateCommand(this);
		            return;
		        case UpdateScope.None:
		            m_Parent.UpdateCommands(measure, false);
		            return;
		        case UpdateScope.Total:
		            m_Parent.UpdateCommands(measure, true);
		            return;
		    }
		}

		/// <summary>
		/// Lays out this command's open menu again, after its menu options changed.
		/// </summary>
		internal void LayoutMenus(bool measure, UpdateScope scope)
		{
			if(m_Menu != null)
				m_Menu.UpdateCommands(measure, scope == UpdateScope.Total);
		}

		internal bool ShouldShowArrow()
		{
			// Inside a drop-down menu, any command with children always shows an arrow, whatever
			// ShowArrowStyle says.
			if(m_Parent is NMenuWindow && m_Commands.Count > 0)
				return true;

			switch(m_Properties.m_ShowArrow)
			{
				case ShowArrowStyle.Default:
					return m_Commands.Count > 0;
				case ShowArrowStyle.Always:
					return true;
				case ShowArrowStyle.Never:
				default:
					return false;
			}
		}

		internal bool ShouldDropDown(Point pt, bool checkArrow)
		{
			if(m_Properties.m_DropDownBehaviour == DropDownBehaviour.AlwaysDropDown)
				return true;
			if(m_Properties.m_DropDownBehaviour == DropDownBehaviour.NeverDropDown)
				return false;

			// In a menu window the arrow position does not matter; having children is enough to
			// drop down.
			if(m_Parent is NMenuWindow)
				return m_Commands.Count > 0;

			int count = m_Commands.Count;
			bool bDDown = count > 0;
			if(m_Properties.m_DropDownBehaviour == DropDownBehaviour.AlwaysDropDown)
				return true;

			bool bShowArr = ShouldShowArrow();

			Rectangle arrrect = m_Parent.m_Renderer.GetArrowRect(this);

			bool bInArrow =  arrrect.Contains(pt);

			switch(m_Properties.m_DropDownBehaviour)
			{
				// On a toolbar with a visible arrow, a command drops down only when the point is
				// inside the arrow rectangle, so the body can still act as a plain click.
				case DropDownBehaviour.Default: 
					if(checkArrow == false || bShowArr == false)
						return bDDown;					
					else
					{
						if(bDDown)
							return bInArrow;
						else 
							return false;
					}
			}

			return false;
		}
		#endregion

		#region Protected methods
		/// <summary>
		/// Performs the command.
		/// </summary>
		public virtual void PerformClick()
		{
			// PerformClick first raises the click, then asks for a fresh UI state so that a click
			// which toggles Checked or Enabled is repainted at once.
			if(m_bEnabled == false)
				return;

			OnClick();

			NCommandUIState state = new NCommandUIState(this);
			OnQueryUIState(ref state);

			// The parent is repainted only when a handler actually changed the state.
			if(state.Changed == false)
				return;
            
			state.Apply();

			if(m_Parent != null)
				m_Parent.InvalidateCommand(this);
		}

		/// <summary>
		/// Gets the image to be drawn by the NUIRenderer object.
		/// </summary>
		/// <returns>The image to be drawn by the NUIRenderer object.</returns>
		protected internal virtual System.Drawing.Image GetImage()
		{
			System.Windows.Forms.ImageList imageList = m_Properties.m_ImageList;
			if(imageList == null)
				return null;

			int i = m_Properties.m_ImageIndex;
			switch(m_VisualState.m_State)
			{
				case CommandState.Hovered:
					if(m_Properties.m_HoverImageIndex != -1)
						i = m_Properties.m_HoverImageIndex;
					break;

				case CommandState.Pushed:
					if(m_Properties.m_PressedImageIndex != -1)
						i = m_Properties.m_PressedImageIndex;
					break;
			}

			// A hover or pressed index of -1 falls back to the normal image index. Any index
			// outside the list, for example 5 in a list of 3 images, yields no image rather than
			// an exception.
			if(i < 0 || i > imageList.Images.Count - 1)
				return null;

			return imageList.Images[i];
		}

		/// <summary>
		/// Initializes Properties and VisualState members to their defaults.
		/// </summary>
		protected internal virtual void InitDefault()
		{
			m_Properties = new NCommandProperties(this);
			m_VisualState = new NCommandVisualState(this);
			m_Kind = LoadType.Normal;

			m_Commands = new NCommandCollection(this);
			m_ParentCollection = null;

			m_bIsOriginal = true;

			m_bEnabled = true;
			m_bChecked = false;
		}

		/// <summary>
		/// Called when this command becomes hovered.
		/// </summary>
		protected internal virtual void OnSelect()
		{
			CommandEventHandler der = Events[EventSelect] as CommandEventHandler;
			if(der != null)
				der(this, new CommandEventArgs(this));

		}

		/// <summary>
		/// Called when this command shows it's child menu.
		/// </summary>
		protected internal virtual void OnPopup()
		{
			CommandEventHandler der = Events[EventPopup] as CommandEventHandler;
			CommandEventArgs  eva = new CommandEventArgs(this);

			if(der != null)
			{
				der(this, eva);
				if(eva.m_Handled)
					return;
			}

			NCommandParent topParent = TopLevelParent;
			if(topParent != null)
			{
				topParent.OnCommandPopup(eva);
				if(eva.m_Handled)
					return;
			}

			if(topParent != null && topParent.m_Manager != null)
				topParent.m_Manager.OnCommandPopup(eva);
		}

		/// <summary>
		/// Called when this command is deselected.
		/// </summary>
		protected internal virtual void OnDeselect()
		{
			CommandEventHandler der = Events[EventDeselect] as CommandEventHandler;
			if(der != null)
				der(this, new CommandEventArgs(this));
		}

		/// <summary>
		/// Called when this command is clicked.
		/// </summary>
		protected virtual void OnClick()
		{
			if(m_bEnabled == false)
				return;

			// A pendant copy made by CloneForPendant has m_bIsOriginal false and its source
			// command in m_Source, so its click runs the source's PerformClick instead of its own
			// handlers.
			if(m_Properties.m_Source is NCommand && m_bIsOriginal == false)
			{
				CallParamClick();
				return;
			}

			CommandEventHandler der = Events[EventClick] as CommandEventHandler;
			CommandEventArgs  eva = new CommandEventArgs(this);

			if(der != null)
			{
				// Handlers are tried in order: Click subscribers, then the bound context, then the
				// top-level parent, then the manager. Each stage can stop the chain by setting
				// m_Handled, or for the context by returning true.
				der(this, eva);
				if(eva.m_Handled)
					return;
			}

			if(m_Context != null  && m_Context.ExecuteCommand(this))
				return;

			NCommandParent topParent = TopLevelParent;
			if(topParent == null)
				return;

			topParent.OnCommandClick(eva);
			if(eva.m_Handled)
				return;

			if(topParent.m_Manager != null)
				topParent.m_Manager.OnCommandClicked(eva);
		}

		/// <summary>
		/// Called to pass the click on to the command this command was cloned from.
		/// </summary>
		protected virtual void CallParamClick()
		{
			if(!(m_Properties.m_Source is NCommand))
				return;

			((NCommand)m_Properties.m_Source).PerformClick();
		}

		/// <summary>
		/// Gets the tooltip of this command.
		/// </summary>
		/// <returns></returns>
		protected internal virtual string GetTooltip()
		{
			// The context's tooltip is preferred when a context is bound; an empty tooltip falls
			// back to the command text, with any shortcut appended in parentheses, for example
			// "Save(Ctrl+S)".
			string strT = "";
			string strS = "";

			if(m_Context != null)
			{
				if(m_Context.m_sTooltip != null)
					strT = m_Context.m_sTooltip;
			}
			else
				strT = m_Properties.m_sTooltip;

			if(strT == null || strT.Length == 0)
				strT = m_Properties.m_sText;

			if(m_Properties.m_Shortcut.IsEmpty() == false)
				strS = m_Properties.m_Shortcut.ToString();

			if(strS.Length > 0)
				strT = strT + "(" + strS + ")";

			return strT;
		}

		/// <summary>
		/// Called when the command should be painted.
		/// </summary>
		/// <param name="g"></param>
		protected internal virtual void OnPaint(Graphics g)
		{
			DrawCommandEventHandler bpch = Events[EventPaint] as DrawCommandEventHandler;
			if(bpch == null)
				return;

			DrawCommandEventArgs eva = new DrawCommandEventArgs(this, g);
			bpch(this, eva);
		}

		/// <summary>
		/// Called when the command should be measured.
		/// </summary>
		/// <param name="args"></param>
		protected internal virtual void OnMeasure(MeasureCommandEventArgs args)
		{
			MeasureCommandEventHandler bpx = Events[EventMeasure] as MeasureCommandEventHandler;
			if(bpx == null)
				return;

			bpx(this, args);
		}

		/// <summary>
		/// Sets a new location to the command.
		/// </summary>
		/// <param name="pt">The new location.</param>
		protected internal virtual void SetLocation(Point pt)
		{
			m_VisualState.m_Bounds.Location = pt;
		}

		/// <summary>
		/// Sets a new enabled state to the command.
		/// </summary>
		/// <param name="value">True to enable the command; false to disable it.</param>
		protected internal virtual void SetEnabled(bool value) 
		{
			m_bEnabled = value;
		}

		/// <summary>
		/// Sets a new visibility state to the command.
		/// </summary>
		/// <param name="visible">True to set the command visible; false to make it unvisible.</param>
		/// <param name="defaultAlso"></param>
		protected internal virtual void SetVisibility(bool visible, bool defaultAlso) 
		{
			m_VisualState.m_bVisible = visible;
			if(defaultAlso)
				m_Properties.m_bVisible = visible;
		}

		/// <summary>
		/// Sets a new size to the command.
		/// </summary>
		/// <param name="sz">The new size.</param>
		protected internal virtual void SetSize(Size sz) 
		{
			m_VisualState.m_Bounds.Size = sz;
		}
		
		/// <summary>
		/// Called to inform the command that the key binded to it is pressed.
		/// </summary>
		protected internal virtual void OnShortcut()
		{
			OnClick();
		}

		/// <summary>
		/// Called to query the command for its UI state, which means whether its checked, enabled
		/// or should be visible.
		/// </summary>
		/// <param name="state"></param>
		protected internal virtual void OnQueryUIState(ref NCommandUIState state)
		{
			QueryCommandUIStateEventHandler hpc = Events[EventQueryUIState] as QueryCommandUIStateEventHandler;
			// When a QueryUIState subscriber exists, its result alone is used and the manager is
			// never asked.
			if(hpc != null)
			{
				QueryCommandUIStateEventArgs eva = new QueryCommandUIStateEventArgs(this, state);
				hpc(this, eva);

				// The state is copied back from the event arguments because the handler may have
				// replaced or edited eva.UIState rather than the ref value passed in.
				state.Copy(eva.UIState);
				state.Apply();
				return;
			}

			NCommandBarsManager manager = Manager;
			if(manager != null)
			{
				manager.OnQueryCommandUIState(ref state);
			}

			state.Apply();
		}

		/// <summary>
		/// Updates this command's conext.
		/// </summary>
		protected internal virtual void UpdateFromContext()
		{
		}

		/// <summary>
		/// Called to show this command's child menu.
		/// </summary>
		/// <param name="animate">Determines whether the popup should use OS animation features.</param>
		protected internal virtual void ShowMenu(bool animate)
		{
			bool bAnim = animate;

			if(base.DesignMode || NCommandBarsManager.s_bNoAnimation)
				bAnim = false;

			// The parent is suspended while the popup is built so it does not redraw or react to a
			// half-built menu; it is resumed only after Show returns.
			m_Parent.Suspend = true;
			OnPopup();
			m_Menu = CreateMenu();

			// Each child is restyled for the menu and reparented to it; CloseMenu clears these
			// m_Parent links again.
			foreach(NCommand comm in m_Commands)
			{
				m_Menu.ApplyStyle(comm);
				comm.m_Parent = m_Menu;
			}

			// The menu shares this command's own collection rather than a copy, so children keep
			// their state across open and close.
			m_Menu.m_Commands = m_Commands;
			m_Commands.m_Parent = m_Menu;

			m_Menu.Show(this, bAnim);
			m_Parent.Suspend = false;
		}

		/// <summary>
		/// Called to close this command's child menu.
		/// </summary>
		protected internal virtual void CloseMenu()
		{
			if(m_Menu == null)
				return;

			// Nested submenus are closed first, from the deepest open one outward, before this
			// menu's window is disposed.
			NCommand droppedComm = m_Commands[CommandState.DroppedDown];
			if(droppedComm != null)
				CloseSubMenu(droppedComm);


			foreach(NCommand comm in m_Menu.m_Commands)
				comm.m_Parent = null;

			m_Menu.m_Commands = null;
			// States are reset so that no child stays marked Hovered or DroppedDown when the menu
			// is next shown.
			m_Commands.ResetStates();
			m_Commands.m_Parent = null;

			m_Menu.Dispose();
			m_Menu = null;

			{
				// ClosePopup is raised only after the menu is disposed and m_Menu is null, so
				// handlers see the command already closed.
				CommandEventHandler hpy = Events[EventClosePopup] as CommandEventHandler;
				if(hpy != null)
					hpy(this, new CommandEventArgs(this));
			}
		}

		/// <summary>
		/// Called to create new menu, when this command becomes dropped.
		/// </summary>
		/// <returns></returns>
		protected internal virtual NMenuWindow CreateMenu()
		{
			try
			{
				// The menu type comes from the command's properties when one is set, otherwise
				// from the global default; it must derive from NMenuWindow and have a public
				// parameterless constructor.
				Type menuType = m_Properties.m_MenuType != null ? m_Properties.m_MenuType : typeof(NMenuWindow);
				NMenuWindow pm = (NMenuWindow) System.Activator.CreateInstance(menuType);

				pm.m_Manager = m_Parent.m_Manager;
				pm.m_MenuOptions.Copy(m_Properties.m_MenuOptions);

				// A menu palette set in the menu options wins; otherwise the menu copies the
				// palette of the parent's renderer, so m_Parent must be set.
				NPalette palette = m_Properties.m_MenuOptions.m_Palette != null ? m_Properties.m_MenuOptions.m_Palette : m_Parent.m_Renderer.m_Palette;
				pm.m_Renderer.m_Palette.Copy(palette);
				pm.BackColor = palette.m_ColorTable.m_Menu.Color;

				return pm;
			}
			catch (Exception ex)
			{
				// Any failure while creating or styling the menu, including a bad type, surfaces
				// as an ArgumentException that carries only the inner message.
				throw new ArgumentException("Could not create menu; error was: " + ex.Message);
			}
		}

		protected internal virtual void SetImageList(ImageList list)
		{
			m_Properties.m_ImageList = list;
		}
		#endregion
		#region INPropertyPageProvider Members

		/// <summary>
		/// Gets the property page.
		/// </summary>
		[Browsable(false)]
		public virtual NPropertyPage PropertyPage
		{
			get
			{
				NCommandPropertyPage page = new NCommandPropertyPage();

				page.SetCommand(this);
				return page;
			}
		}

		#endregion
		#region ICloneable Members

		/// <summary>
		/// Creates new command with the same properties.
		/// </summary>
		/// <returns>A clone of this command.</returns>
		public virtual object Clone()
		{
			NCommand clone;

			if(DesignMode)
			{
				IDesignerHost host = GetService(typeof(IDesignerHost)) as IDesignerHost;
				clone = host.CreateComponent(typeof(NCommand)) as NCommand;
			}
			else
				clone = new NCommand(m_Properties);

			// The properties are copied a second time because the design-time branch starts from
			// defaults.
			clone.m_Properties.Copy(m_Properties);
			clone.m_VisualState.m_Style = m_VisualState.m_Style;
			clone.m_VisualState.m_bVisible = m_Properties.m_bVisible;
			clone.m_bEnabled = m_bEnabled;
			clone.m_bChecked = m_bChecked;
            
			for(int count = 0; count<m_Commands.Count; count++)
			{
				NCommand child = m_Commands[count];
				clone.m_Commands.Add(child.Clone() as NCommand);
			}

			// A clone of a context-bound command is added to the same context and bound to it, so
			// the context then drives both.
			if(m_Context == null)
				return clone;

			m_Context.m_arrCommands.Add(clone);
			clone.m_Context = m_Context;
			                                    
			return clone;
		}

		/// <summary>
		/// A pendant copy mirrors its source: it keeps a link in m_Source and forwards clicks, and
		/// its children are built as pendants of their own sources.
		/// </summary>
		protected internal virtual NCommand CloneForPendant(NCommand from)
		{
			NCommand comm = new NCommand(from.m_Properties);
			comm.m_Properties.m_Source = from;
			comm.m_VisualState.m_Style = from.m_VisualState.m_Style;
			comm.m_VisualState.m_bVisible = from.m_Properties.m_bVisible;
			comm.m_bChecked = from.m_bChecked;
			comm.m_bEnabled = from.m_bEnabled;
			comm.m_bIsOriginal = false;
			comm.m_VisualState.m_bPendant = true;

			for(int count = 0; count < from.m_Commands.Count; count++)
			{
				NCommand tcomm = from.m_Commands[count];
				comm.m_Commands.Add(tcomm.CloneForPendant(tcomm));
			}

			return comm;
		}
		#endregion
		#region INCommandBarsObject Members

		/// <summary>
		/// Gets the NCommandBarsManager associated with this command.
		/// </summary>
		[Browsable(false)]
		public NCommandBarsManager Manager
		{
			get
			{
				// The command's own m_Parent is preferred, since a command shown in a drop-down
				// has the menu window as its parent, which carries a manager copied from its
				// creator.
				if(m_Parent != null)
					return m_Parent.m_Manager;

				NCommandParent topParent = TopLevelParent;
				if(topParent != null)
					return topParent.m_Manager;

				return null;
			}
		}

		#endregion
		#region INPaletteProvider Members

		/// <summary>
		/// <para>Applies the palettes color to the current palette.</para>
		/// 
		/// <para>This method should not be used by the end user.</para>
		/// </summary>
		/// <param name="palette"></param>
		[EditorBrowsableAttribute(EditorBrowsableState.Never)]
		public void ApplyPalette(NPalette palette)
		{
			// do nothing here
		}

		/// <summary>
		/// Gets or sets the palette inheritance for this object's palette as RendereProvider.
		///	<para/>
		/// This method should not be used by the end user.
		/// </summary>
		[Browsable(false)]
		[EditorBrowsableAttribute(EditorBrowsableState.Never)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public PaletteInheritance PaletteInheritance
		{
			get
			{
				return PaletteInheritance.All;
			}
			set
			{
				// do nothing
			}
		}
		#endregion
		#region INRendererProvider Members

		/// <summary>
		/// Gets the renderer.
		/// </summary>
		[Description("Gets the Parent's renderer.")]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[Browsable(false)]
		public NUIRenderer Renderer
		{
			get
			{
				if(m_Parent != null)
					return m_Parent.m_Renderer;

				NCommandParent topParent = TopLevelParent;
				if(topParent == null)
					return null;

				return topParent.m_Renderer;
			}
			set
			{
				// do nothing
			}
		}

		/// <summary>
		/// Gets the palette.
		/// </summary>
		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public NPalette Palette
		{
			get
			{
				NUIRenderer renderer = Renderer;
				if(renderer == null)
					return null;

				return renderer.m_Palette;
			}
			set
			{
				throw new ArgumentException("You are not allowed to set the Palette through a NCommand object.");
			}
		}
		#endregion
		#region INSerializable Members

		/// <summary>
		/// Gets the serialization data.
		/// </summary>
		/// <returns></returns>
		public virtual NSerializationData GetSerializationData()
		{
			NCommandData data = new NCommandData();
			data.Command = this;

			return data;
		}
		#endregion
		#region Properties
		internal bool IsNormalOrHost
		{
			get
			{
				return m_Kind == LoadType.Normal || m_Kind == LoadType.ControlHost;
			}
		}

		internal bool IsDesignMode 
		{
			get
			{
				return base.DesignMode;
			}
		}

		/// <summary>
		/// Gets the NCommandParent where it's now showing.
		/// </summary>
		[Browsable(false)]
		public NCommandParent Parent
		{
			get
			{
				return m_Parent;
			}
		}

		/// <summary>
		/// Gets the NCommandCollection where this command resides.
		/// </summary>
		[Browsable(false)]
		public NCommandCollection ParentCollection
		{
			get
			{
				return m_ParentCollection;
			}
		}

		/// <summary>
		/// Gets the parental NCommand containing this command as a descendant.
		/// </summary>
		[Browsable(false)]
		public NCommand ParentCommand
		{
			get
			{
				if(m_ParentCollection == null)
					return null;
				else
					return m_ParentCollection.m_OwnerCommand;
			}
		}

		/// <summary>
		/// Gets the top level NCommandParent of this command.
		/// </summary>
		[Browsable(false)]
		public NCommandParent TopLevelParent
		{
			get
			{
				// A disposing command has no top parent, which also makes Manager and Renderer
				// fall back to null for it when m_Parent is unset.
				if(m_bDisposing)
					return null;

				NCommand topComm = TopLevelCommand;
				if(topComm == null)
					return null;

				return topComm.m_Parent;
			}
		}

		/// <summary>
		/// Gets the top level command in the hierarchy.
		/// </summary>
		[Browsable(false)]
		public NCommand TopLevelCommand
		{
			get
			{
				if(m_bDisposing)
					return null;

				// The walk climbs owner commands through the parent collections until it reaches a
				// collection with no owner or a command outside any collection.
				if(m_ParentCollection == null)
					return this;

				NCommand current = m_ParentCollection.m_OwnerCommand;
				if(current == null)
					return this;
				while(true)
				{	
					if(current.m_ParentCollection == null)
						return current;

					NCommand next = current.m_ParentCollection.m_OwnerCommand;
					if(next == null)
						return current;

					current = next;
				}
			}
		}
		#endregion
		#region Public and internal properties
		/// <summary>
		/// Gets or sets the context, binded to this command.
		/// </summary>
		[Browsable(false)]
		[DefaultValue(null)]
		public virtual NCommandContext Context
		{
			get
			{
				return m_Context;
			}
			set
			{
				if(m_Context == value)
					return;

				// Binding goes through the contexts' RemoveCommand and AddCommand rather than
				// assigning m_Context here, so the contexts set the link themselves; null unbinds.
				if(m_Context != null)
					m_Context.RemoveCommand(this);
				if(value != null)
					value.AddCommand(this);
			}
		}

		/// <summary>
		/// Gets or sets a value whether the command is enapled.
		/// </summary>
		[Description("Gets or sets a value whether the command is enabled.")]
		[Category("Nevron.Command")]
		[DefaultValue(true)]
		public virtual bool Enabled
		{
			get
			{
				return m_bEnabled;
			}

			set
			{
				if(value == m_bEnabled)
					return;

				// A command bound to a context never changes its own flag here; the context
				// receives the new value and the parent is not updated from this setter.
				if(m_Context != null)
				{
					m_Context.SetEnabled(value);
					return;
				}

				SetEnabled(value);
				UpdateParent(false, UpdateScope.Bounds);
			}
		}

		/// <summary>
		/// Gets or sets a value whether the command is checked.
		/// </summary>
		[Category("Nevron.Command")]
		[Description("Gets or sets a value whether the command is checked.")]
		[DefaultValue(false)]
		public virtual bool Checked
		{
			get
			{
				return m_bChecked;
			}
			set
			{
				if(value == m_bChecked)
					return;

				// As with Enabled, a bound command hands the change to its context and returns
				// without touching m_bChecked or the parent.
				if(m_Context != null)
				{
					m_Context.SetChecked(value);
					return;
				}
				// The parent is asked first, so a refused value is never stored.
				if(m_Parent != null &&
					m_Parent.CanAcceptPropertyChange("Checked", value) == false)
					throw new System.ArgumentException("The parent of this command does not accepts this property value!");

				m_bChecked = value;
				
				UpdateParent(false, UpdateScope.Bounds);
			}
		}

		/// <summary>
		/// Gets the commands associated with this command.
		/// </summary>
		[NDesignOnlyBrowsable(true)]
		[Description("Gets the commands associated with this command.")]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		[Category("Nevron.Command")]
		public virtual NCommandCollection Commands 
		{
			get
			{
				return m_Commands;
			}
		}

		/// <summary>
		/// Gets or sets a value whether painting will be handled by the command itself.
		/// </summary>
		[NDesignOnlyBrowsable(true)]
		[Description("Gets or sets a value whether painting will be handled by the command itself.")]
		[DefaultValue(false)]
		[Category("Nevron.Command")]
		public virtual bool OwnPaint
		{
			get
			{
				return m_bOwnPaint;
			}
			set
			{
				m_bOwnPaint = value;
			}
		}

		/// <summary>
		/// Gets or sets a value whether measuring will be handled by the command itself.
		/// </summary>
		[NDesignOnlyBrowsable(true)]
		[Description("Gets or sets a value whether measuring will be handled by the command itself.")]
		[DefaultValue(false)]
		[Category("Nevron.Command")]
		public virtual bool OwnMeasure
		{
			get
			{
				return m_bOwnMeasure;
			}
			set
			{
				m_bOwnMeasure = value;
			}
		}

		internal bool HasMarkedCommands
		{
			get
			{
				foreach(NCommand child in m_Commands)
				{
					if(child.m_Properties.m_bMarked == true)
						return true;
				}

				return false;
			}
		}

		/// <summary>
		/// Gets or sets the common properties for the NCommand.
		/// </summary>
		[Description("Gets or sets the common properties for the NCommand.")]
		[NRunTimeBrowsable(true)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		[Category("Nevron.Command")]
		public NCommandProperties Properties
		{
			get
			{
				return m_Properties;
			}
			set
			{
				// The owner is reassigned so that the new properties point back to this command.
				if(value == null)
					throw new ArgumentException("Cannot set CommandProperties as null.");
				m_Properties = value;
				m_Properties.m_Owner = this;
			}
		}

		[NObfuscatorVisible(false)]
		private bool ShouldSerializeProperties()
		{
			return NUISystem.ShouldSerializeObject(m_Properties);
		}

		/// <summary>
		/// Gets the visual state of the command.
		/// </summary>
		[Browsable(false)]
		public NCommandVisualState VisualState
		{
			get
			{
				return m_VisualState;
			}
		}
		#endregion

	}
	#endregion
}

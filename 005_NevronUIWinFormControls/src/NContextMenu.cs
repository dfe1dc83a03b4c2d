/*
 * Wraps a CommandMenu as a designer component that can be shown as a context menu. Clicks raised
 * by the inner menu are re-raised through this component's own CommandClick event, with the
 * component as sender. Each Show call first picks a palette from the owner, then the commands
 * manager, then the global NUIManager palette, and copies it into the menu's renderer. The
 * remaining properties read and write straight through to the wrapped menu.
 */
using System;
using System.Drawing;
using System.Drawing.Design;

using System.ComponentModel;
using System.Windows.Forms;

using Nevron.UI;
using Nevron.Utility;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// The CommandMenu is created in the constructor and lives as long as this component. It is
	/// disposed only through Dispose(true).
	/// </summary>
	[System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1001:TypesThatOwnDisposableFieldsShouldBeDisposable", Justification="Code Review required.")]
	[ToolboxBitmap(typeof(NContextMenu), "Resources.ToolboxBitmaps.NContextMenu.bmp")]
	[Designer(typeof(NContextMenuDesigner))]
	[LicenseProvider(typeof(NUILicenseProvider))]
	public class NContextMenu : Component
	{
		//////////////////////////////////////////////////////////////////////
		///Special Fields///////////////////////////////////////////////
		protected internal CommandMenu m_Menu;
		/// <summary>
		/// Key under which CommandClick handlers are stored in the inherited Events list.
		/// </summary>
		private static readonly object EventCommandClick = new object();
		//////////////////////////////////////////////////////////////////////////


		///////////////////////////constructors///////////////////////////////////

		///default cons
		public NContextMenu()
		{
			LicenseManager.IsValid(GetType());
			m_Menu = new CommandMenu();
			// Forwards the inner menu's clicks into OnCommandClick, which raises this component's
			// CommandClick.
			m_Menu.CommandClick += new CommandEventHandler(OnCommandClick);
		}
		public NContextMenu(NCommandBarsManager manager) : this()
		{
			// Runs after the default constructor has created m_Menu. Setting the manager here
			// makes its palette the second choice in GetPalette.
			m_Menu.m_Manager = manager;
		}
		///////////////////////////end constructors/////////////////////////////////

		///////////////////////////event handlers///////////////////////////////////

		[Category("Nevron.ContextMenu")]
		[Description("Fired when a command hosted by the NContextMenu is clicked.")]
		public event CommandEventHandler CommandClick
		{
			add
			{
				// Handlers go into Component.Events rather than a delegate field, so adding and
				// removing share the component's event list.
				Events.AddHandler(EventCommandClick, value);
			}
			remove
			{
				Events.RemoveHandler(EventCommandClick, value);
			}
		}

		///////////////////////////end event handlers/////////////////////////////


		/////////////////////////public methods/////////////////////////////////////
		protected override void Dispose(bool disposing) 
		{
			// The menu is disposed only on an explicit Dispose, not when called with disposing
			// false.
			if(disposing)
				if(m_Menu != null)
					m_Menu.Dispose();
			base.Dispose(disposing);
		}
		///////////////////////////Show meths///////////////////////////////////

		public void Show(Point screenLocation)
		{
			// The palette is refreshed on every Show, so a change to the owner's or manager's
			// palette shows up the next time the menu opens.
			m_Menu.m_Renderer.m_Palette.Copy(GetPalette());
			m_Menu.Show(screenLocation);
		}

		//ovelrload the  method
		public void Show(object owner, Point screenLocation)
		{
            // Owner must be set before Show, because GetPalette checks it first when choosing the
            // palette.
            m_Menu.Owner = owner;
			Show(screenLocation);
		}

		/////////////////////////end public methods///////////////////////////////////
		internal object GetService_Version1_1(Type t)
		{
			return GetService(t);
		}

		//////////////////////////protected methods of NContextMenu//////////////////

		protected virtual void OnCommandClick(object sender, CommandEventArgs e)
		{
			// Null when no handler has subscribed, so nothing is raised.
			CommandEventHandler handler = (CommandEventHandler)(Events[EventCommandClick]);
			if(handler != null)
				handler(this,e);
		}
		//////////////////////////protected methods//////////////////////////////////
		protected virtual NPalette GetPalette()
		{
			// Priority order: an owner that implements INPaletteProvider wins, then the manager,
			// then the global NUIManager palette. For example, an owner without a palette plus a
			// manager gives the manager's palette.
			if(m_Menu.Owner is INPaletteProvider)
				return ((INPaletteProvider)m_Menu.Owner).Palette;
			if(m_Menu.m_Manager != null)
				return m_Menu.m_Manager.m_Palette;
			return NUIManager.m_Palette;
		}

		//////////////////////////end protected methods///////////////////////////////
		//////////////////////////public properties/////////////////////////////////


		[Category("Nevron.ContextMenu")]
		[Description("Gets the NCommandCollection for the NContextMenu.")]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public NCommandCollection Commands
		{
			get
			{
				return m_Menu.m_Commands;
			}
		}
		[Category("Nevron.ContextMenu")]
		[Description("Gets or sets the ImageList for the NContextMenu.")]
		[DefaultValue(null)]
		public ImageList ImageList
		{
			get
			{
				return m_Menu.ImageList;
			}
			set
			{
				m_Menu.ImageList = value;
			}
		}
		[Category("Nevron.ContextMenu")]
		[Description("Gets or sets the NPalette used to render the NContextMenu.")]
		public NPalette Palette
		{
			get
			{
				return m_Menu.m_Renderer.m_Palette;
			}
			set
			{
			
				if(value == null)
					throw new ArgumentException("You may not assign null as Palette.");
				// The replacing palette keeps the current PaletteInheritance setting, so swapping
				// palettes does not reset it.
				value.m_Inheritance = m_Menu.m_Renderer.m_Palette.m_Inheritance;
								
				m_Menu.m_Renderer.m_Palette = value;
				
			}
		}
		[Category("Nevron.ContextMenu")]
		[Description("Gets or sets a value which Palette value will be applied on a higher level Palette change.")]
		[DefaultValue(Controls.PaletteInheritance.All)]
		public PaletteInheritance PaletteInheritance
		{
			get
			{
				return m_Menu.m_Renderer.m_Palette.m_Inheritance;
			}
			set
			{
				m_Menu.m_Renderer.m_Palette.m_Inheritance = value;
			}
		}

		[NObfuscatorVisible(false)]
		private bool ShouldSerializePalette()
		{
			// Designer serialization hook: Palette is written only when the renderer palette
			// reports something worth serializing.
			return m_Menu.m_Renderer.m_Palette.ShouldSerialize();
		}
		//false if the control is not in DesignMode
		internal bool DesignMode
		{
			get
			{
				return base.DesignMode;
			}
		}
		[Category("Nevron.ContextMenu")]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		[Description("Gets or sets the customization options for the context menu.")]
		public NMenuOptions MenuOptions
		{
			get
			{
				return m_Menu.m_MenuOptions;
			}
			set
			{
				// Null is rejected, so m_Menu.m_MenuOptions is never null after a set.
				if(value == null)
					throw new ArgumentNullException("Menu Options");
				m_Menu.m_MenuOptions = value;
			}
		}
		////////////////////////end public properties/////////////////////////////////////
	}
}

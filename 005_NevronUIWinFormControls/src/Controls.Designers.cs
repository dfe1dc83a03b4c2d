/*
 * Design-time designers for a panel bar, tab control, tab page, tab strip and toolbar, plus a
 * modal color-picking form. Each designer stores its control and the designer services it needs in
 * Initialize, subscribes to service events there, and unsubscribes in Dispose. When the host
 * removes a child band, a tab page or the parent control itself, the removing handlers keep the
 * control's internal collections in step. They wrap each edit in
 * OnComponentChanging/OnComponentChanged so undo and serialization see it. GetHitTest overrides
 * hand clicks on tabs, strip buttons or commands to the control rather than the designer. The
 * color dialog keeps the chosen color apart from the picker and copies the picker's value into it
 * only on OK.
 */
using System;
using System.Windows.Forms;
using System.Windows.Forms.Design;
using System.ComponentModel;
using System.Collections;
using System.Drawing;
using System.Drawing.Imaging;
using System.Drawing.Drawing2D;
using System.Drawing.Text;

using System.Security;
using System.Security.Cryptography;
using System.Security.Permissions;
using System.Resources;
using System.Runtime;
using System.Runtime.Versioning;
using System.ComponentModel.Design;

namespace Nevron.UI.WinForm.Controls
{
	//************************************************************************
	/// <summary>
	/// Class used to modify the design time behavior of NPanelBar
	/// <see cref="Nevron.UI.WinForm.Controls.NPanelBar"/>
	/// </summary>
	internal class NPanelBarDesigner : NParentControlDesigner
	{
		#region Predefines

		#endregion

		#region Constructors

		#endregion

		#region Properties

		#endregion

		#region State

		/// <summary>
		/// Null when the designed component is not an NPanelBar; OnComponentRemoving then returns
		/// at once.
		/// </summary>
		internal NPanelBar panelBar;
		internal ISelectionService selectionService;
		internal IDesignerHost designerHost;
		/// <summary>
		/// May be null if the host offers no change service; Initialize then skips subscribing and
		/// Dispose skips unsubscribing.
		/// </summary>
		internal IComponentChangeService changeService;

		#endregion

		#region Functions

		#region Public

		/// <summary>
		/// base.Initialize runs first so the designer is bound to the component before services are
		/// requested through it.
		/// </summary>
		public override void Initialize(IComponent component)
		{
			base.Initialize(component);

			panelBar = component as NPanelBar;
			selectionService = (ISelectionService)this.GetService(typeof(ISelectionService));
			designerHost = (IDesignerHost)this.GetService(typeof(IDesignerHost));

			changeService = (IComponentChangeService)this.GetService(typeof(IComponentChangeService));

			if(changeService != null)
			{
				changeService.ComponentRemoving += new ComponentEventHandler(OnComponentRemoving);
			}
		}
		/// <summary>
		/// Only bands may be dropped onto or reparented to the panel bar; any other control is
		/// refused.
		/// </summary>
		public override bool CanParent(Control control)
		{
			if(control is NBand)
				return true;

			return false;
		}
		/// <summary>
		/// The grid is hidden and the setter ignores assignments, so it cannot be switched back on
		/// for the bar.
		/// </summary>
		protected override bool DrawGrid
		{
			get
			{
				return false;
			}
			set
			{
			}
		}
		/// <summary>
		/// Removing a new delegate built from the same method detaches the handler added in
		/// Initialize, since delegate equality compares target and method.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if(disposing && changeService != null)
			{
				changeService.ComponentRemoving -= new ComponentEventHandler(OnComponentRemoving);
			}

			base.Dispose (disposing);
		}
		/// <summary>
		/// Removed names disappear from the property grid; a name not present in the dictionary is
		/// skipped by Remove.
		/// </summary>
		protected override void PreFilterProperties(IDictionary props)
		{
			props.Remove("BackgroundImage");
			props.Remove("DockPadding");
			props.Remove("RightToleft");
			props.Remove("AutoScroll");
			props.Remove("AutoScrollMinSize");
			props.Remove("AutoScrollMargin");

			base.PreFilterProperties (props);
		}		
		#endregion

		#region Private

		/// <summary>
		/// Runs before the host deletes a component: a band is dropped from m_Bands, and deleting
		/// the bar itself takes all its bands with it.
		/// </summary>
		private void OnComponentRemoving(object sender, ComponentEventArgs e)
		{
			if(panelBar == null)
				return;

			if(e.Component is NBand)
			{
				NBand band = e.Component as NBand;

				// Bands that belong to another bar, or were already removed, are left alone.
				if(!panelBar.m_Bands.Contains(band))
					return;

				// The changing/changed pair lets the designer host record the collection edit for
				// undo and code serialization.
				changeService.OnComponentChanging(panelBar, null);
				panelBar.m_Bands.Remove(band);
				changeService.OnComponentChanged(panelBar, null, null, null);
			}
			else if(e.Component == panelBar)
			{
				// Walks backward so removing entry i does not shift entries still to visit; with 3
				// bands it removes indices 2, 1, 0, each with its own notification pair.
				for(int i = panelBar.m_Bands.Count - 1; i >= 0; i--)
				{
					NBand band = panelBar.m_Bands[i] as NBand;

					changeService.OnComponentChanging(panelBar, null);

					panelBar.m_Bands.Remove(band);

					// Destroying the band also removes it from the design surface; without a host
					// the band is only taken out of the collection.
					if(designerHost != null)
						designerHost.DestroyComponent(band);

					changeService.OnComponentChanged(panelBar, null, null, null);
				}
			}
		}

		#endregion
		#endregion
	}
	//************************************************************************
	/// <summary>
	/// Class used to modify the design time behavior of NTabControl
	/// <see cref="Nevron.UI.WinForm.Controls.NTabControl"/>
	/// </summary>
	internal class NTabControlDesigner : NParentControlDesigner
	{
		#region Predefines

		#endregion

		#region Constructors
		#endregion

		#region Properties
		#endregion

		#region State
		internal NTabControl tabControl;
		internal ISelectionService selectionService;
		internal IDesignerHost designerHost;
		internal IComponentChangeService changeService;
		#endregion

		#region Functions

		#region Public
		/// <summary>
		/// Init is called before any strip member is touched; the strip is flagged as design-time
		/// and its mouse-down handler turns a tab click into selecting that tab's page.
		/// </summary>
		public override void Initialize(IComponent component)
		{
			base.Initialize(component);

			tabControl = component as NTabControl;
			tabControl.Init();
			tabControl.m_TabStripHost.m_TabStrip.MouseDown += new MouseEventHandler(OnTabStripMouseDown);
			tabControl.m_TabStripHost.m_TabStrip.m_bDesignTime = true;

			selectionService = (ISelectionService)this.GetService(typeof(ISelectionService));
			// Selecting a control inside a page brings that page to the front; see
			// OnSelectionChanged.
			selectionService.SelectionChanged += new EventHandler(OnSelectionChanged);

			designerHost = (IDesignerHost)this.GetService(typeof(IDesignerHost));

			changeService = (IComponentChangeService)this.GetService(typeof(IComponentChangeService));
			changeService.ComponentRemoving += new ComponentEventHandler(OnComponentRemoving);
		}
		/// <summary>
		/// Only tab pages may be parented to the tab control.
		/// </summary>
		public override bool CanParent(Control control)
		{
			if(control is NTabPage)
				return true;

			return false;
		}
		protected override bool DrawGrid
		{
			get
			{
				return false;
			}
			set
			{
			}
		}
		/// <summary>
		/// The point is in screen coordinates, so tab bounds (relative to the strip) and button
		/// bounds (relative to the button panel) are converted to screen first. A hit on any tab or
		/// on the close or scroll buttons returns true so the control handles the click; other
		/// points fall back to the base designer.
		/// </summary>
		protected override bool GetHitTest(Point point)
		{
			Rectangle rect;

			foreach(NTab tab in this.tabControl.m_TabStripHost.m_TabStrip.m_Tabs)
			{
				rect = this.tabControl.m_TabStripHost.m_TabStrip.RectangleToScreen(tab.m_Bounds);

				if (rect.Contains(point)==true)
					return true;
			}

			rect = this.tabControl.m_TabStripHost.m_ButtonPanel.RectangleToScreen(this.tabControl.m_TabStripHost.m_CloseButton.Bounds);

			if (rect.Contains(point)==true)
				return true;

			rect = this.tabControl.m_TabStripHost.m_ButtonPanel.RectangleToScreen(this.tabControl.m_TabStripHost.m_ScrollLeftButton.Bounds);

			if (rect.Contains(point)==true)
				return true;

			rect = this.tabControl.m_TabStripHost.m_ButtonPanel.RectangleToScreen(this.tabControl.m_TabStripHost.m_ScrollRightButton.Bounds);

			if (rect.Contains(point)==true)
				return true;


			return base.GetHitTest (point);
		}
		/// <summary>
		/// Both subscriptions made in Initialize are undone, each guarded separately against null.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if(disposing)
			{
				if(changeService != null)
				{
					changeService.ComponentRemoving -= new ComponentEventHandler(OnComponentRemoving);
				}
				if(selectionService != null)
				{
					selectionService.SelectionChanged -= new EventHandler(OnSelectionChanged);
				}
			}
            
			base.Dispose (disposing);
		}
		protected override void PreFilterProperties(IDictionary props)
		{
			props.Remove("BackgroundImage");
			props.Remove("DockPadding");
			props.Remove("RightToleft");
			props.Remove("AutoScroll");
			props.Remove("AutoScrollMinSize");
			props.Remove("AutoScrollMargin");

			base.PreFilterProperties (props);
		}		
		#endregion

		#region Private

		/// <summary>
		/// Both checks run independently: a removed page leaves m_TabPages only if this control
		/// holds it, and removing the control destroys every page it still holds.
		/// </summary>
		private void OnComponentRemoving(object sender, ComponentEventArgs e)
		{
			if(e.Component is NTabPage)
			{
				NTabPage tab = e.Component as NTabPage;
				if(tabControl.m_TabPages.Contains(tab))
				{
					changeService.OnComponentChanging(tabControl, null);
					tabControl.m_TabPages.Remove(tab);
					changeService.OnComponentChanged(tabControl, null, null, null);
				}
				
			}
			if(e.Component == tabControl)
			{
				// The backward walk keeps indices valid while pages are removed; each page gets
				// its own changing/changed pair and is destroyed through the host.
				for(int i = tabControl.m_TabPages.Count - 1; i >= 0; i--)
				{
					NTabPage tab = tabControl.m_TabPages[i];

					changeService.OnComponentChanging(tabControl, null);

					tabControl.m_TabPages.Remove(tab);
					designerHost.DestroyComponent(tab);

					changeService.OnComponentChanged(tabControl, null, null, null);
				}
			}
		}
		private void OnSelectionChanged(object sender, EventArgs e)
		{
			// Check if the tab control is null because 
			// this event could be fired after this.Dispose().
			if(tabControl == null)
				return;

			// Get the selected components
			ICollection res = selectionService.GetSelectedComponents();
			int count = res.Count;

			// Exit if nothing is selected
			if(count == 0)
				return;
			
			// Copy the selection into a typed array
			object[] comps = new object[count];
			res.CopyTo(comps, 0);

			// Check to see if the selection should be the tabstrip
			for(int i = 0; i < count; i++)
			{
				Control comp = comps[i] as Control;

				// A selected control nested inside a page, but not the page or the tab control
				// itself, brings its page to the front. With several such controls selected, the
				// last one in the array decides which tab is shown.
				if(comp != null && !(comp is NTabPage) && comp != tabControl && tabControl.Contains(comp))
				{
					// Get the closest parent of type TabPage
					NTabPage tab = NControlHelper.GetParentOfType(comp, typeof(NTabPage)) as NTabPage;

					if(tab != null)
						tabControl.SelectedTab = tab;
				}
			}
		}
		/// <summary>
		/// Makes the page behind the strip's selected tab, held in that tab's m_Param, the only
		/// selected component, so clicking a tab selects its page in the designer.
		/// </summary>
		private void OnTabStripMouseDown(object sender, MouseEventArgs e)
		{
			NTabStrip tabStrip = sender as NTabStrip;

			NTab tab = tabStrip.m_SelectedTab;

			NTabPage tabPage = tab.m_Param as NTabPage;

			ArrayList selection = new ArrayList();

			selection.Add(tabPage);

			selectionService.SetSelectedComponents(selection);
		}

		#endregion
		#endregion
	}
	// ***********************************************************************
	/// <summary>
	/// Class used to modify the design time behavior of NTabPage
	/// <see cref="Nevron.UI.WinForm.Controls.NTabPage"/>
	/// </summary>
	internal class NTabPageDesigner : NParentControlDesigner
	{
		#region Predefines
		#endregion

		#region Constructors
		#endregion

		#region Properties
		#endregion

		#region State
		internal NTabPage tabPage;
		#endregion

		#region Functions

		#region Public
		/// <summary>
		/// Turns the grid on for pages, while the tab control and panel bar designers hide it.
		/// </summary>
		public override void Initialize(IComponent component)
		{
			base.Initialize (component);

			tabPage = component as NTabPage;

			DrawGrid = true;
		}
		/// <summary>
		/// Pages can be moved and sized from the left edge only; the remaining grab handles are not
		/// offered.
		/// </summary>
		public override SelectionRules SelectionRules 
		{
			get { return SelectionRules.Moveable | SelectionRules.LeftSizeable; }
		} 

		protected override bool DrawGrid
		{
			get
			{
				return base.DrawGrid;
			}
			set
			{
				base.DrawGrid = value;
			}
		}
		protected override void OnPaintAdornments(PaintEventArgs pe)
		{
			base.OnPaintAdornments (pe);
		}
		/// <summary>
		/// Placement and visibility properties are hidden from the page's property grid.
		/// </summary>
		protected override void PreFilterProperties(IDictionary props)
		{
			props.Remove("Dock");
			props.Remove("Location");
			props.Remove("Size");
			props.Remove("Visible");
			props.Remove("Anchor");

			base.PreFilterProperties (props);
		}		
		#endregion

		#endregion
	}
	// ***********************************************************************
	// ***********************************************************************
	// ***********************************************************************
	/// <summary>
	/// Class used to modify the design time behavior of NTabStrip
	/// <see cref="Nevron.UI.WinForm.Controls.NTabStrip"/>
	/// </summary>
	internal class NTabStripDesigner : NCommandControlDesigner
	{
		#region Predefines
		#endregion

		#region Constructors
		#endregion

		#region Properties
		/// <summary>
		/// Sizing handles follow the strip orientation. Left- or right-aligned strips resize only
		/// vertically, other alignments only horizontally, and an auto-sized strip gets no sizing
		/// handles. For example, TabAlign.Left with m_bAutoSize false yields Visible | Moveable |
		/// TopSizeable | BottomSizeable.
		/// </summary>
		public override SelectionRules SelectionRules
		{
			
			get
			{ 
				// Before Initialize sets tabStrip, or for a component that is not a strip, the
				// base rules apply.
				if(tabStrip == null)
				{
					return base.SelectionRules;
				}

				SelectionRules result = SelectionRules.Visible | SelectionRules.Moveable;

				switch(tabStrip.m_TabAlign)
				{
					case TabAlign.Left:
					case TabAlign.Right:
					{
						if(!tabStrip.m_bAutoSize)
							result |= SelectionRules.TopSizeable | SelectionRules.BottomSizeable;
						break;
					}
					default:
					{
						if(!tabStrip.m_bAutoSize)
							result |= SelectionRules.RightSizeable | SelectionRules.LeftSizeable;
						break;
					}
				}

				return result; 
			} 
		}
		#endregion

		#region State
		internal NTabStrip tabStrip;

		#endregion

		#region Functions

		#region Public
		public override void Initialize(IComponent component)
		{
			base.Initialize(component);

			tabStrip = component as NTabStrip;
		}
		/// <summary>
		/// Converts the screen point to strip coordinates. The strip takes the click only when it
		/// lands on a tab, and empty strip area is left to the designer for selecting and dragging.
		/// </summary>
		protected override bool GetHitTest(Point point)
		{
			if(tabStrip == null)
			{
				return base.GetHitTest(point);
			}

			Point localPoint = tabStrip.PointToClient(point);

			NTab tab = tabStrip.Tabs.TabFromPoint(localPoint);

			return (tab != null);
		}		
		#endregion

		#endregion
	}
	// ***********************************************************************
	/// <summary>
	/// Class used to modify the design time behavior of NToolbar
	/// <see cref="Nevron.UI.WinForm.Controls.NToolbar"/>
	/// </summary>
	internal class NToolbarControlDesigner : NCommandControlDesigner
	{
		#region Predefines
		#endregion

		#region Constructors
		#endregion

		#region Properties
		/// <summary>
		/// Exposes the toolbar's commands as associated components, so the designer host handles
		/// them together with the toolbar.
		/// </summary>
		public override ICollection AssociatedComponents
		{
			get
			{ 
				if(toolbar == null)
				{
					return base.AssociatedComponents;
				}

				return toolbar.m_Commands; 
			}
		}
		public override Control Control
		{
			get
			{ 
				if(toolbar == null)
				{
					return base.Control;
				}

				return toolbar; 
			}
		}
		/// <summary>
		/// A fresh collection is built on each read; each verb creates one command of its type
		/// through the handlers below.
		/// </summary>
		public override DesignerVerbCollection Verbs
		{
			get
			{ 
				// Create the collection
				DesignerVerbCollection verbs = new DesignerVerbCollection();

				// Create the verbs
				DesignerVerb verb;

				EventHandler e = new EventHandler(OnAddCommand);
				verb = new DesignerVerb("Add Command", e);
				verbs.Add(verb);

				e = new EventHandler(OnAddComboBoxCommand);
				verb = new DesignerVerb("Add ComboBoxCommand", e);
				verbs.Add(verb);

				return verbs;

			}
		}
		#endregion

		#region State
		internal NToolbar toolbar;
		/// <summary>
		/// The command that was last primary selection; ResetEditedCommand clears its selected flag
		/// and repaints it.
		/// </summary>
		internal NCommand editedCommand;
		#endregion

		#region Functions

		#region Public
		/// <summary>
		/// The selection service is looked up again rather than kept in a field; removing an equal
		/// delegate detaches the handler added in Initialize.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if(disposing)
			{
				ISelectionService selectionService = this.GetService(typeof(ISelectionService)) as ISelectionService;
				if(selectionService != null)
				{
					selectionService.SelectionChanged -= new EventHandler(OnSelectionChanged);
				}
			}
            
			base.Dispose (disposing);
		}
		public override void Initialize(IComponent component)
		{
			base.Initialize(component);

			this.toolbar = component as NToolbar;

			ISelectionService selectionService = this.GetService(typeof(ISelectionService)) as ISelectionService;
			if(selectionService != null)
			{
				selectionService.SelectionChanged += new EventHandler(OnSelectionChanged);
			}
		}
		/// <summary>
		/// The indexer on m_Commands maps a client point to the command under it; clicks on a
		/// command go to the toolbar, clicks elsewhere go to the designer.
		/// </summary>
		protected override bool GetHitTest(Point point)
		{
			if(toolbar == null)
			{
				return base.GetHitTest(point);
			}

			Point localPoint = toolbar.PointToClient(point);

			NCommand command = toolbar.m_Commands[localPoint];

			return (command != null);
		}		
		protected override void PreFilterProperties(IDictionary props)
		{
			props.Remove("ContextMenu");
			props.Remove("CausesValidation");
			props.Remove("TabStop");
			props.Remove("TabIndex");
			props.Remove("ImeMode");
			props.Remove("RightToLeft");
			props.Remove("ForeColor");
			props.Remove("BackColor");
			props.Remove("Cursor");
			props.Remove("BackgroundImage");

			base.PreFilterProperties (props);
		}		
		#endregion

		#region Private
		/// <summary>
		/// The transaction makes creating the command and adding it to the collection one undo step
		/// named "Add Command"; CreateComponent sites the command in the container so it is
		/// serialized.
		/// </summary>
		private void OnAddCommand(object sender, EventArgs e)
		{
			if(toolbar == null)
				return;

			IDesignerHost designerHost = this.GetService(typeof(IDesignerHost)) as IDesignerHost;
			DesignerTransaction transaction = designerHost.CreateTransaction("Add Command");

			IComponentChangeService changeService = GetService(typeof(IComponentChangeService)) as IComponentChangeService;
			changeService.OnComponentChanging(toolbar, null);
			NCommand command = designerHost.CreateComponent(typeof(NCommand)) as NCommand;
			toolbar.m_Commands.Add(command);
			changeService.OnComponentChanged(toolbar, null, null, null);

			transaction.Commit();

		}
		/// <summary>
		/// Same sequence as OnAddCommand, but creates a combo box command under its own transaction
		/// name.
		/// </summary>
		private void OnAddComboBoxCommand(object sender, EventArgs e)
		{
			if(toolbar == null)
				return;

			IDesignerHost designerHost = this.GetService(typeof(IDesignerHost)) as IDesignerHost;
			DesignerTransaction transaction = designerHost.CreateTransaction("Add ComboBoxCommand");
			
			IComponentChangeService changeService = GetService(typeof(IComponentChangeService)) as IComponentChangeService;
			changeService.OnComponentChanging(toolbar, null);
			NComboBoxCommand command = designerHost.CreateComponent(typeof(NComboBoxCommand)) as NComboBoxCommand;
			toolbar.m_Commands.Add(command);
			changeService.OnComponentChanged(toolbar, null, null, null);

			transaction.Commit();

		}
		/// <summary>
		/// First deselects the previous command, so at most one command is held as edited; a
		/// primary selection that is not a command leaves editedCommand null.
		/// </summary>
		private void OnSelectionChanged(object sender, EventArgs e)
		{
			// Reset the previous command to selection
			ResetEditedCommand();

			// Get a edit toolbar command that was selected
			ISelectionService selectionService = this.GetService(typeof(ISelectionService)) as ISelectionService;

			if(selectionService == null)
				return;

			// Get a edit toolbar command that was selected
			NCommand command = selectionService.PrimarySelection as NCommand;

			if(command == null)
				return;

			editedCommand = command;
		}
		/// <summary>
		/// Clears the selected flag, repaints only the command's bounds on its parent (children
		/// included), then forgets the command; nothing happens when no command is being edited.
		/// </summary>
		internal void ResetEditedCommand()
		{
			if(editedCommand == null)
				return;

			editedCommand.m_bSelected = false;

			if(editedCommand.m_Parent != null)
				editedCommand.m_Parent.Invalidate(editedCommand.m_VisualState.m_Bounds, true);

			editedCommand = null;
		}

		#endregion
		#endregion
	}
	/// <summary>
	/// Dialog that lets the user pick a color.
	/// </summary>
	public class NColorDialog : Form
	{
		#region Predefines
		#endregion

		#region Constructors
		/// <summary>
		/// Chains to the parameterless constructor first, so the picker and labels exist before
		/// SetColor touches them.
		/// </summary>
		public NColorDialog(Color color) : this()
		{
			SetColor(color);
		}
		public NColorDialog() 
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();

			// Picker changes update only the "new" swatch; selectedColor stays unchanged until OK.
			colorPicker.ColorChanged += new EventHandler(OnColorChanged);
			NUIManager.ApplyPalette(this, NUIManager.m_Palette);
		}

		#endregion

		#region Properties
		/// <summary>
		/// Returns the last color set, or the picker's color after OK; cancelling leaves it
		/// unchanged.
		/// </summary>
		public Color Color
		{
			get { return selectedColor; }
			set { SetColor(value); }
		}
		#endregion

		#region State
		internal NColorPicker colorPicker;
		internal Color selectedColor;
		#endregion

		#region Functions

		#region Public
		#endregion

		#region Protected
		/// <summary>
		/// Both swatches start from selectedColor when the form loads.
		/// </summary>
		protected override void OnLoad(EventArgs e)
		{
			base.OnLoad(e);

			currentColorLabel.BackColor = selectedColor;
			newColorLabel.BackColor = selectedColor;
		}
		/// <summary>
		/// Sets the stored color, the picker and both swatches together, so "current" and "new"
		/// match until the user changes the picker.
		/// </summary>
		internal void SetColor(Color c)
		{
			selectedColor = c;
			colorPicker.SetColor(c);
			currentColorLabel.BackColor = c;
			newColorLabel.BackColor = c;
		}
		#endregion

		#region Private
		private Container components = null;
		protected override void Dispose( bool disposing )
		{
			if (disposing && components != null)
				components.Dispose();

			base.Dispose( disposing );
		}

		/// <summary>
		/// Closes without copying the picker's color, so Color keeps its previous value.
		/// </summary>
		private void OnCancelClick(object sender, EventArgs e)
		{
			DialogResult = DialogResult.Cancel;
			Close();
		}
		private void OnColorChanged(object sender, EventArgs e)
		{
			newColorLabel.BackColor = colorPicker.m_Color;
		}
		/// <summary>
		/// Only OK copies the picker's color into selectedColor, which the Color property then
		/// returns to the caller.
		/// </summary>
		private void OnOkClick(object sender, EventArgs e)
		{
			DialogResult = DialogResult.OK;
			selectedColor = colorPicker.m_Color;
			Close();
		}

		#endregion
		#endregion

		#region Windows Forms Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.colorPicker = new NColorPicker();
			this.label1 = new System.Windows.Forms.Label();
			this.label2 = new System.Windows.Forms.Label();
			this.newColorLabel = new System.Windows.Forms.Label();
			this.currentColorLabel = new System.Windows.Forms.Label();
			this.okButton = new NButton();
			this.cancelButton = new NButton();
			this.SuspendLayout();
			// 
			// nColorPicker1
			// 
			this.colorPicker.Location = new System.Drawing.Point(8, 8);
			this.colorPicker.Name = "nColorPicker1";
			this.colorPicker.Size = new System.Drawing.Size(280, 336);
			this.colorPicker.TabIndex = 0;
			// 
			// label1
			// 
			this.label1.Location = new System.Drawing.Point(304, 232);
			this.label1.Name = "label1";
			this.label1.Size = new System.Drawing.Size(88, 23);
			this.label1.TabIndex = 1;
			this.label1.Text = "New";
			this.label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			// 
			// label2
			// 
			this.label2.Location = new System.Drawing.Point(304, 320);
			this.label2.Name = "label2";
			this.label2.Size = new System.Drawing.Size(88, 23);
			this.label2.TabIndex = 2;
			this.label2.Text = "Current";
			this.label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			// 
			// newColorLabel
			// 
			this.newColorLabel.Location = new System.Drawing.Point(304, 256);
			this.newColorLabel.Name = "newColorLabel";
			this.newColorLabel.Size = new System.Drawing.Size(88, 32);
			this.newColorLabel.TabIndex = 3;
			// 
			// currentColorLabel
			// 
			this.currentColorLabel.Location = new System.Drawing.Point(304, 288);
			this.currentColorLabel.Name = "currentColorLabel";
			this.currentColorLabel.Size = new System.Drawing.Size(88, 32);
			this.currentColorLabel.TabIndex = 4;
			// 
			// nButton1
			// 
			this.okButton.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
			this.okButton.Location = new System.Drawing.Point(304, 8);
			this.okButton.Name = "nButton1";
			this.okButton.Size = new System.Drawing.Size(88, 24);
			this.okButton.TabIndex = 1;
			this.okButton.Text = "&OK";
			this.okButton.Click += new EventHandler(OnOkClick);
			// 
			// nButton2
			// 
			this.cancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.cancelButton.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
			this.cancelButton.Location = new System.Drawing.Point(304, 40);
			this.cancelButton.Name = "nButton2";
			this.cancelButton.Size = new System.Drawing.Size(88, 24);
			this.cancelButton.TabIndex = 2;
			this.cancelButton.Text = "&Cancel";
			this.cancelButton.Click += new EventHandler(OnCancelClick);
			// 
			// NColorDialog
			// 
			this.AcceptButton = this.okButton;
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
			this.CancelButton = this.cancelButton;
			this.ClientSize = new System.Drawing.Size(402, 351);
			this.Controls.Add(this.cancelButton);
			this.Controls.Add(this.okButton);
			this.Controls.Add(this.currentColorLabel);
			this.Controls.Add(this.newColorLabel);
			this.Controls.Add(this.label2);
			this.Controls.Add(this.label1);
			this.Controls.Add(this.colorPicker);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "NColorDialog";
			this.ShowInTaskbar = false;
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
			this.Text = "Edit Color";
			this.ResumeLayout(false);

		}
		#endregion

		#region Windows Forms Designer generated code		
		private System.Windows.Forms.Label label1;
		private System.Windows.Forms.Label label2;
		private System.Windows.Forms.Label newColorLabel;
		private System.Windows.Forms.Label currentColorLabel;
		private NButton okButton;
		private NButton cancelButton;
		#endregion
	}
}

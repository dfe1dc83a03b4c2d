/*
 * Lets the user edit a docking toolbar collection through a sorted, checkable list of its toolbars
 * and New, Rename, Delete and Reset buttons. LoadContent fills the list and button images, then
 * sets which buttons are enabled from the current selection. Changing the selection re-enables the
 * buttons, and ticking an item shows or hides its toolbar. New and Delete rebuild the whole list,
 * while Rename and design-time component changes only repaint it. In design mode the page listens
 * to the component change service from construction until Dispose.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Windows.Forms;
using System.Drawing;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// Property page that edits a collection of docking toolbars.
	/// </summary>
	[ToolboxItem(false)]
	public class NToolbarCollectionPropertyPage : NPropertyPage
	{
	
		#region Constructors & Intializers

		public NToolbarCollectionPropertyPage()
		{
		
			InitializeComponent();

			this.TransparentBackground = true;
		}	
		public NToolbarCollectionPropertyPage(NDockingToolbarCollection coll) : this()
		{

			this.m_Collection = coll;
			this.m_sDescription = "Edit Toolbars";

			// Dispose removes this handler through the same design-mode check and service lookup,
			// so the two places must stay paired.
			if(coll.m_CommandBarsManager.IsDesignMode)
			{

				IComponentChangeService changeService = (IComponentChangeService)coll.m_CommandBarsManager.QueryService(typeof(IComponentChangeService));
                changeService.ComponentChanged += new ComponentChangedEventHandler(this.OnComponentChanged);
			}
		}	
		/// <summary>
		/// Clean up any resourexs being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if(this.components != null)
				{
					this.components.Dispose();
				}

				if(this.m_Collection != null)
				{
					if(this.m_Collection.m_CommandBarsManager.IsDesignMode)
					{
				
						IComponentChangeService changeService = (IComponentChangeService)this.m_Collection.m_CommandBarsManager.QueryService(typeof(IComponentChangeService));
						changeService.ComponentChanged -= new ComponentChangedEventHandler(this.OnComponentChanged);
					}
				}
			}
			base.Dispose( disposing );
		}
		#endregion


		#region Methods

		protected internal override void LoadContent()
		{

			this.InitializeView();
			this.LoadToolbarImages();

			this.m_NewButton.ImageList  = this.imageListToolbars;
			this.m_NewButton.ImageIndex = 0;

			this.m_RenameButton.ImageList  = this.imageListToolbars;
			this.m_RenameButton.ImageIndex = 3;

			this.m_DeleteButton.ImageList  = this.imageListToolbars;
			this.m_DeleteButton.ImageIndex = 1;

			// Passing nulls sets the buttons from whatever is selected after loading and applies
			// the manager's palette to the page.
			this.SelectedIndexChanged(null, null);
		}
		internal void InitializeView()
		{

			this.m_ItemsList.m_ImageList = this.imageListToolbars;

			// With no toolbars the list stays empty and has no selection. Every button except New
			// is disabled.
			if (this.m_Collection.Count == 0)
			{
			
				this.m_RenameButton.Enabled = false;
				this.m_DeleteButton.Enabled = false;
				this.m_ResetButton.Enabled	= false;

				return;
			}
			
			for(int i=0; i<m_Collection.Count; i++)
			{

				NToolbar			toolbar = this.m_Collection[i];

				NListBoxItem		item	= new NListBoxItem(toolbar);
				// Image index 2 is the toolbar picture in the same image strip whose indices 0, 3
				// and 1 go to the New, Rename and Delete buttons.
				item.ImageIndex			= 2;
				// The check box shows current visibility; CheckedChangedHandler writes changes
				// back to the toolbar.
				item.Checked			= toolbar.Visible;

				this.m_ItemsList.Items.Add(item);
			}			
			
			// The list is Sorted, so index 0 is the first toolbar in sort order, not necessarily
			// the collection's first.
			this.m_ItemsList.SelectedIndex = 0;
		}	
		internal void UpdateToolbars()
		{

			// InitializeView only appends items, so without this clear every rebuild would list
			// each toolbar twice.
			this.m_ItemsList.Items.Clear();

			this.InitializeView();
		}	
		internal void LoadToolbarImages()
		{

			string resourceName						= @"Nevron.UI.WinForm.Controls.Resources.Toolbars.bmp";			
			this.imageListToolbars = NResourceHelper.ImageListFromBitmap(
															 typeof(NToolbarCollectionPropertyPage), 
															 new Size(16, 16), Color.Silver, resourceName);
		}	

		#endregion


		#region Events
		
		internal void CheckedChangedHandler(object sender, NListBoxItemCheckEventArgs e)
		{

			NDockingToolbar toolbar = e.Item.Item as NDockingToolbar;
			
			// A toolbar that may not be hidden has its check forced back on, and its Visible
			// property is left untouched.
			if (toolbar.m_bAllowHide == false)
			{

				e.Checked = true;
				return;
			}

			toolbar.Visible = e.Checked;
		}	
		internal void SelectedIndexChanged(object sender, EventArgs e)
		{

			this.UpdateButtonsState(this.m_Collection.m_CommandBarsManager.m_Palette);
		}	
		private void OnComponentChanged(object sender, ComponentChangedEventArgs e)
		{
			// Only toolbar changes repaint the list. The items are not rebuilt.
			if(e.Component is NToolbar)
			{
			
				this.m_ItemsList.Refresh();
			}
		}
		private void NewToolbarClickHandler(object sender, EventArgs e)
		{

			NewToolbarForm form = new NewToolbarForm(m_Collection);
			form.ShowDialog();

			// Only OK rebuilds the list. The dialog is disposed whatever the result.
			if(form.DialogResult == DialogResult.OK)
			{

				this.UpdateToolbars();
			}

			form.Dispose();
		}	
		private void ItemsSelectionChangedHandler(object sender, EventArgs e)
		{

			NListBoxItem   item  = this.m_ItemsList.SelectedItem as NListBoxItem;
			NDockingToolbar toolbar = item == null ? null : item.Item as NDockingToolbar;

			// Delete and Rename follow the selected toolbar's own permissions, and Reset needs
			// only a selected docking toolbar. With no selection, or an item that is not a docking
			// toolbar, all three are disabled.
			this.m_DeleteButton.Enabled = toolbar != null && toolbar.AllowDelete;
			this.m_RenameButton.Enabled = toolbar != null && toolbar.AllowRename;
			this.m_ResetButton.Enabled	= toolbar != null;
		}	
		/// <summary>
		/// Sets the buttons from the selected toolbar and draws the page in the manager's palette.
		/// </summary>
		internal void UpdateButtonsState(NPalette palette)
		{
			this.ItemsSelectionChangedHandler(null, EventArgs.Empty);

			// A null palette leaves the page's colors as they are and only updates the buttons.
			if(palette != null)
				NUIManager.ApplyPalette(this, palette);
		}	
		private void RenameClickHandler(object sender, EventArgs e)
		{

			NListBoxItem   item  = this.m_ItemsList.SelectedItem as NListBoxItem;

			if(item == null)
			{

				return;
			}

			NToolbar	toolbar  = item.Item as NToolbar;
			
			RenameClosableForm form = new RenameClosableForm(toolbar);
			
			form.StartPosition = FormStartPosition.CenterParent;
			form.ShowDialog(FindForm());

			if(form.DialogResult == DialogResult.OK)
			{

				this.m_ItemsList.Refresh();
			}

			form.Dispose();
		}	
		private void DeleteButtonClickHandler(object sender, System.EventArgs e)
		{

			NListBoxItem   item  = this.m_ItemsList.SelectedItem as NListBoxItem;
			
			if(item == null)
			{
			
				return;
			}

			NDockingToolbar toolbar = item.Item as NDockingToolbar;

			DialogResult result = MessageBox.Show("Are you sure you want to delete the \"" + toolbar.Text + "\" toolbar?",
									"Nevron CommandBars", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Warning);

			// Both No and Cancel leave the collection unchanged.
			if(result != DialogResult.Yes)
			{

				return;
			}

			m_Collection.Remove(toolbar);
			
			// Rebuilding drops the removed toolbar's item and moves the selection back to index 0,
			// or clears it if the collection is now empty.
			this.UpdateToolbars();
		}	
		private void ResetClickHandler(object sender, System.EventArgs e)
		{

			NListBoxItem item = this.m_ItemsList.SelectedItem as NListBoxItem;

			if (item == null)
			{

				return;
			}

			NToolbar toolbar = item.Item as NToolbar;

			// The list is not rebuilt or repainted after a reset.
			toolbar.Reset(true); 
		}
		#endregion


		#region Fields

		[NonSerialized]
		internal NDockingToolbarCollection	m_Collection;
		[NonSerialized]
		internal NListBox					m_ItemsList;
		private  Panel						m_ItemsPanel;
		internal NButton					m_RenameButton;
		internal NButton					m_DeleteButton;
		private  NButton					m_ResetButton;
		internal NButton					m_NewButton;
		[NonSerialized]
		internal ImageList					imageListToolbars;

		#endregion


		#region Windows Form Designer generated code

		internal System.ComponentModel.Container components = null;

		internal void InitializeComponent()
		{

			this.m_ItemsList = new NListBox();
			this.m_ItemsPanel = new Panel();
			this.m_NewButton = new NButton();
			this.m_RenameButton = new NButton();
			this.m_DeleteButton = new NButton();
			this.m_ResetButton = new NButton();
			this.m_ItemsPanel.SuspendLayout();
			this.SuspendLayout();
			// 
			// m_ItemsList
			// 
			this.m_ItemsList.CheckBoxes = true;
			this.m_ItemsList.Dock = DockStyle.Fill;
			this.m_ItemsList.Location = new Point(5, 5);
			this.m_ItemsList.Name = "m_ItemsList";
			this.m_ItemsList.Size = new Size(238, 304);
			this.m_ItemsList.Sorted = true;
			this.m_ItemsList.TabIndex = 0;
			this.m_ItemsList.SelectedIndexChanged += new EventHandler(this.ItemsSelectionChangedHandler);
			this.m_ItemsList.CheckedChanged += new NListBoxItemCheckedEventHandler(this.CheckedChangedHandler);
			this.m_ItemsList.Items.AddRange(new NListBoxItem[]{

																 });
			// 
			// m_ItemsPanel
			// 
			this.m_ItemsPanel.Controls.Add(this.m_ItemsList);
			this.m_ItemsPanel.Dock = DockStyle.Left;
			this.m_ItemsPanel.DockPadding.All = 5;
			this.m_ItemsPanel.Location = new Point(2, 2);
			this.m_ItemsPanel.Name = "panel1";
			this.m_ItemsPanel.Size = new Size(248, 324);
			this.m_ItemsPanel.TabIndex = 4;
			// 
			// m_NewButton
			// 
			this.m_NewButton.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
			this.m_NewButton.ImageAlign = ContentAlignment.MiddleLeft;
			this.m_NewButton.Location = new Point(256, 7);
			this.m_NewButton.Name = "m_NewButton";
			this.m_NewButton.Size = new Size(104, 27);
			this.m_NewButton.TabIndex = 0;
			this.m_NewButton.Text = "&New...";
			this.m_NewButton.Click += new EventHandler(this.NewToolbarClickHandler);
			// 
			// m_RenameButton
			// 
			this.m_RenameButton.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
			this.m_RenameButton.Enabled = false ;

			this.m_RenameButton.ImageAlign = ContentAlignment.MiddleLeft;
			this.m_RenameButton.Location = new Point(256, 41);
			this.m_RenameButton.Name = "m_RenameButton";
			this.m_RenameButton.Size = new Size(104, 27);
			this.m_RenameButton.TabIndex = 1;
			this.m_RenameButton.Text = "&Rename";
			this.m_RenameButton.Click += new EventHandler(this.RenameClickHandler);
			// 
			// m_DeleteButton
			// 
			this.m_DeleteButton.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;

			this.m_DeleteButton.ImageAlign = ContentAlignment.MiddleLeft;
			this.m_DeleteButton.Location = new Point(256, 75);
			this.m_DeleteButton.Name = "m_DeleteButton";
			this.m_DeleteButton.Size = new Size(104, 27);
			this.m_DeleteButton.TabIndex = 2;
			this.m_DeleteButton.Text = "&Delete";
			this.m_DeleteButton.Click += new EventHandler(this.DeleteButtonClickHandler);
			// 
			// m_ResetButton
			// 
			this.m_ResetButton.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
			this.m_ResetButton.ImageAlign = ContentAlignment.MiddleLeft;
			this.m_ResetButton.Location = new Point(256, 109);
			this.m_ResetButton.Name = "m_ResetButton";
			this.m_ResetButton.Size = new Size(104, 27);
			this.m_ResetButton.TabIndex = 3;
			this.m_ResetButton.Text = "Re&set...";
			this.m_ResetButton.Click += new EventHandler(this.ResetClickHandler);
			// 
			// NToolbarCollectionPropertyPage
			// 		
			this.Controls.Add(this.m_ResetButton);
			this.Controls.Add(this.m_DeleteButton);
			this.Controls.Add(this.m_RenameButton);
			this.Controls.Add(this.m_NewButton);
			this.Controls.Add(this.m_ItemsPanel);
			this.DockPadding.All = 2;
			this.Name = "NToolbarCollectionPropertyPage";
			this.Size = new Size(368, 328);
			this.m_ItemsPanel.ResumeLayout(false);
			this.ResumeLayout(false);

		}
		#endregion
	}

}

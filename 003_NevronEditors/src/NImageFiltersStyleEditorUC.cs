/*
 * Edits an image filters style as an ordered list of filter objects. The Style setter fills the
 * list view with clones of the given filters, the toolbar adds, removes and reorders entries, and
 * the property grid edits whichever filter is selected. Each list item's Tag holds the live filter
 * object, so property grid edits go straight into the object the Style getter later collects. The
 * getter builds a fresh style from the Tags in list order, so the visible order is the filter
 * order. Toolbar buttons are built in code after InitializeComponent, and UpdateToolbar keeps
 * their enabled state in step with the selection.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using System.Drawing;

using Nevron.GraphicsCore;
using Nevron.Utility;
using Nevron.UI.WinForm.Controls;

namespace Nevron.Editors
{
	/// <summary>
	/// A user controls for manipulating NImageFiltersStyle
	/// </summary>
	[EditorBrowsable(EditorBrowsableState.Never)]
	public class NImageFiltersStyleEditorUC : NStyleEditorUC
	{
		#region UI Controls
		/// <summary>
		/// Single-select details list; item order is filter order, and each item's Tag is the
		/// NImageFilter it shows.
		/// </summary>
		private System.Windows.Forms.ListView FiltersListView;
		private System.Windows.Forms.PropertyGrid PropertyGrid;
		private System.Windows.Forms.ToolBar FiltersToolBar;
		/// <summary>
		/// Created in AddImages rather than in InitializeComponent, so they stay null until the
		/// constructor has run AddImages.
		/// </summary>
		private System.Windows.Forms.ToolBarButton AddFilterTB;
		private System.Windows.Forms.ToolBarButton RemoveFilterTB;
		private System.Windows.Forms.ToolBarButton MoveUpTB;
		private System.Windows.Forms.ToolBarButton MoveDownTB;
		private System.Windows.Forms.Panel FiltersPanel;
		private System.Windows.Forms.Panel FilterPropertyGridPanel;
		private System.ComponentModel.Container components = null;
		#endregion

		#region Constructors
		/// <summary>
		/// Default constructor
		/// </summary>
		public NImageFiltersStyleEditorUC()
		{
			// This call is required by the Windows Form Designer.
			InitializeComponent();

			// Must follow InitializeComponent, because it attaches image lists and buttons to the
			// list view and toolbar created there.
			AddImages();
		}

		/// <summary>
		/// Disposes the object
		/// </summary>
		/// <param name="disposing"></param>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if(components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}
		#endregion

		#region Properties
		/// <summary>
		/// Gets or sets the INAttribute, represented by this style editor
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public override INAttribute Style
		{
			get
			{
				// An empty list yields null rather than an empty NImageFiltersStyle.
				if(FiltersListView.Items.Count == 0)
					return null;

				NImageFiltersStyle style = new NImageFiltersStyle();

				for(int i = 0; i < FiltersListView.Items.Count; i++)
				{
					ListViewItem item = FiltersListView.Items[i];
					// Tags are added as they are, so the returned style shares the same filter
					// objects the property grid has been editing.
					style.Filters.Add(item.Tag);
				}

				return style;
			}
			set
			{
				NImageFiltersStyle imageFiltersStyle = value as NImageFiltersStyle;
				// Create an empty style if the style is not set
				if(imageFiltersStyle == null)
				{
					imageFiltersStyle = new NImageFiltersStyle();
				}
				else
				{
					// The style and each of its filters are cloned, so edits made here reach the
					// caller only when it reads Style back.
					imageFiltersStyle = (NImageFiltersStyle)(imageFiltersStyle.Clone());
				}

				// A details view with its header hidden still needs a column for item text to
				// appear; its width is the list width less 4.
				ColumnHeader col = new ColumnHeader();
				col.Width = FiltersListView.Width - 4;
				FiltersListView.Columns.Add(col);

				foreach(NImageFilter imageFilter in imageFiltersStyle.Filters)
				{
					Type type = imageFilter.GetType();

					ListViewItem item = FiltersListView.Items.Add(NNameConverter.TypeNameToName(type.ToString(), false, false), NImageIndexAttribute.GetImageIndexFromType(type));
					item.Tag = imageFilter.Clone();
				}

				// Select first item if any
				if(FiltersListView.Items.Count != 0)
				{
					// Selecting an item raises OnSelectedFilterChanged, which shows that filter in
					// the property grid.
					FiltersListView.Items[0].Selected = true;
				}
				
				// Called directly so the buttons are correct even when the list is empty and no
				// selection event fires.
				UpdateToolbar();
			}
		}
		#endregion

		#region From Designer
		/// <summary> 
		/// Required method for Designer support - do not modify 
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.FiltersListView = new System.Windows.Forms.ListView();
			this.PropertyGrid = new System.Windows.Forms.PropertyGrid();
			this.FiltersToolBar = new System.Windows.Forms.ToolBar();
			this.FiltersPanel = new System.Windows.Forms.Panel();
			this.FilterPropertyGridPanel = new System.Windows.Forms.Panel();
			this.FiltersPanel.SuspendLayout();
			this.FilterPropertyGridPanel.SuspendLayout();
			this.SuspendLayout();
			// 
			// FiltersListView
			// 
			this.FiltersListView.Dock = System.Windows.Forms.DockStyle.Fill;
			this.FiltersListView.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None;
			this.FiltersListView.Location = new System.Drawing.Point(0, 0);
			this.FiltersListView.MultiSelect = false;
			this.FiltersListView.Name = "FiltersListView";
			this.FiltersListView.Size = new System.Drawing.Size(160, 288);
			this.FiltersListView.TabIndex = 0;
			this.FiltersListView.View = System.Windows.Forms.View.Details;
			this.FiltersListView.SelectedIndexChanged += new System.EventHandler(this.OnSelectedFilterChanged);
			// 
			// PropertyGrid
			// 
			this.PropertyGrid.CommandsVisibleIfAvailable = true;
			this.PropertyGrid.Dock = DockStyle.Fill;
			this.PropertyGrid.LargeButtons = false;
			this.PropertyGrid.LineColor = SystemColors.Control;
			this.PropertyGrid.Location = new Point(0, 0);
			this.PropertyGrid.Name = "PropertyGrid";
			this.PropertyGrid.Size = new Size(248, 288);
			this.PropertyGrid.TabIndex = 2;
			this.PropertyGrid.Text = "PropertyGrid";
			// 
			// FiltersToolBar
			// 
			this.FiltersToolBar.Appearance = System.Windows.Forms.ToolBarAppearance.Flat;
			this.FiltersToolBar.Dock = System.Windows.Forms.DockStyle.Bottom;
			this.FiltersToolBar.DropDownArrows = true;
			this.FiltersToolBar.Location = new System.Drawing.Point(0, 246);
			this.FiltersToolBar.Name = "FiltersToolBar";
			this.FiltersToolBar.ShowToolTips = true;
			this.FiltersToolBar.Size = new System.Drawing.Size(160, 42);
			this.FiltersToolBar.TabIndex = 1;
			this.FiltersToolBar.ButtonClick += new ToolBarButtonClickEventHandler(this.OnToolbarButtonClick);
			// 
			// FiltersPanel
			// 
			this.FiltersPanel.Controls.Add(this.FiltersToolBar);
			this.FiltersPanel.Controls.Add(this.FiltersListView);
			this.FiltersPanel.Dock = System.Windows.Forms.DockStyle.Left;
			this.FiltersPanel.Location = new System.Drawing.Point(0, 0);
			this.FiltersPanel.Name = "FiltersPanel";
			this.FiltersPanel.Size = new System.Drawing.Size(160, 288);
			this.FiltersPanel.TabIndex = 0;
			// 
			// FilterPropertyGridPanel
			// 
			this.FilterPropertyGridPanel.Controls.Add(this.PropertyGrid);
			this.FilterPropertyGridPanel.Dock = System.Windows.Forms.DockStyle.Fill;
			this.FilterPropertyGridPanel.Location = new System.Drawing.Point(160, 0);
			this.FilterPropertyGridPanel.Name = "FilterPropertyGridPanel";
			this.FilterPropertyGridPanel.Size = new System.Drawing.Size(248, 288);
			this.FilterPropertyGridPanel.TabIndex = 3;
			// 
			// NImageFiltersStyleEditorUC
			// 
			this.Controls.Add(this.FilterPropertyGridPanel);
			this.Controls.Add(this.FiltersPanel);
			this.Name = "NImageFiltersStyleEditorUC";
			this.Size = new System.Drawing.Size(408, 288);
			this.Load += new System.EventHandler(this.OnLoad);
			this.FiltersPanel.ResumeLayout(false);
			this.FilterPropertyGridPanel.ResumeLayout(false);
			this.ResumeLayout(false);

		}
		#endregion

		#region Private Methods
		/// <summary>
		/// Enables buttons from the selection: with 3 items and index 2 selected, Remove and Move
		/// up are on and Move down is off.
		/// </summary>
		private void UpdateToolbar()
		{
			int selectedIndex = GetSelectedFilter();
			if(selectedIndex == -1)
			{
				RemoveFilterTB.Enabled = false;
				MoveDownTB.Enabled = false;
				MoveUpTB.Enabled = false;

				return;
			}
			else
			{
				RemoveFilterTB.Enabled = true;
				MoveDownTB.Enabled = (selectedIndex != FiltersListView.Items.Count - 1);
				MoveUpTB.Enabled = (selectedIndex != 0);
			}
		}
		/// <summary>
		/// Swaps two list items by cloning each one, Tag included, and writing each clone into the
		/// other's slot.
		/// </summary>
		private void SwitchFilters(int nIndex, int newIndex)
		{
			object temp = FiltersListView.Items[newIndex].Clone();
			FiltersListView.Items[newIndex] = (ListViewItem)(FiltersListView.Items[nIndex].Clone());
			FiltersListView.Items[nIndex] = (ListViewItem)temp;
		}
		/// <summary>
		/// Returns the index of the single selected item, or -1 when nothing is selected.
		/// </summary>
		private int GetSelectedFilter()
		{
			if(FiltersListView.SelectedIndices.Count == 0)
				return -1;

			return FiltersListView.SelectedIndices[0];
		}
		private void AddImages()
		{
			FiltersListView.SmallImageList = NImageFilterIconImageList.CreateSmallImageList();

			// The order here fixes the ImageIndex values below: 0 add, 1 delete, 2 up arrow, 3
			// down arrow.
			string[] imageNames = new string[]{
												  "Framework.New.ico", 
												  "Framework.Delete.ico", 
												  "Framework.UpArrow.ico", 
												  "Framework.DownArrow.ico"
											  };

			FiltersToolBar.ImageList = NImageProvider.CreateImageList(imageNames, new Size(16, 16));

			AddFilterTB = new ToolBarButton();
			MoveDownTB = new ToolBarButton();
			RemoveFilterTB = new ToolBarButton();
			MoveUpTB = new ToolBarButton();

			AddFilterTB.ImageIndex = 0;
			AddFilterTB.ToolTipText = "Add filter";

			MoveDownTB.ImageIndex = 3;
			MoveDownTB.ToolTipText = "Move down";

			RemoveFilterTB.ImageIndex = 1;
			RemoveFilterTB.ToolTipText = "Delete filter";

			MoveUpTB.ImageIndex = 2;
			MoveUpTB.ToolTipText = "Move up";

			FiltersToolBar.Buttons.Add(AddFilterTB);
			FiltersToolBar.Buttons.Add(RemoveFilterTB);
			FiltersToolBar.Buttons.Add(MoveUpTB);
			FiltersToolBar.Buttons.Add(MoveDownTB);
		}
		#endregion

		#region Event Handlers
		/// <summary>
		/// Points the property grid at the selected filter itself, so its edits change the Tag
		/// object directly.
		/// </summary>
		private void OnSelectedFilterChanged(object sender, System.EventArgs e)
		{
			int selectedIndex = GetSelectedFilter();
			if(selectedIndex == -1)
				PropertyGrid.SelectedObject = null;
			else
				PropertyGrid.SelectedObject = FiltersListView.Items[selectedIndex].Tag;

			UpdateToolbar();
		}
		private void OnToolbarButtonClick(object sender, System.Windows.Forms.ToolBarButtonClickEventArgs e)
		{
			if(e.Button == AddFilterTB)
			{
				// These four filter types are the only ones the add dialog offers.
				Type[] images = new Type[]
								{
									typeof(NBlurImageFilter), 
									typeof(NGlowImageFilter), 
									typeof(NLightingImageFilter),
									typeof(NBevelAndEmbossImageFilter),
								};

				NAddObjectForm frm = new NAddObjectForm("Add Filter", "Filters", NImageFilterIconImageList.CreateSmallImageList(), images);

				// A cancelled dialog leaves the list and toolbar unchanged.
				if(frm.ShowDialog() != DialogResult.OK)
					return;

				NImageFilter imageFilter = (NImageFilter)frm.NewObject;

				ListViewItem item = 
					FiltersListView.Items.Add(NNameConverter.TypeNameToName(imageFilter.GetType().ToString(), false, false), NImageIndexAttribute.GetImageIndexFromType(imageFilter.GetType()));

				item.Tag = imageFilter;
				// Selects the appended item, which also shows it in the property grid.
				FiltersListView.Items[FiltersListView.Items.Count-1].Selected = true;
			}
			else if(e.Button == RemoveFilterTB)
			{
				int selectedIndex = GetSelectedFilter();

				FiltersListView.Items.RemoveAt(selectedIndex);
				selectedIndex --;

				// Selects the previous item. Removing index 0 of 3 items gives -1, which becomes
				// Math.Min(0, 1) = 0. Removing the only item gives Math.Min(0, -1) = -1, so
				// nothing is selected.
				if(selectedIndex < 0)
					selectedIndex = Math.Min(0, FiltersListView.Items.Count - 1);
				if(selectedIndex != -1)
					FiltersListView.Items[selectedIndex].Selected = true;
			}
			else if(e.Button == MoveUpTB)
			{
				// Move up is enabled only when the selection is above index 0, so newIndex is at
				// least 0.
				int selectedIndex = GetSelectedFilter();
				int newIndex = selectedIndex-1;

				SwitchFilters(selectedIndex, newIndex);

				selectedIndex--;
				FiltersListView.Items[selectedIndex].Selected = true;
			}
			else if(e.Button == MoveDownTB)
			{
				// Here selectedIndex is the item below the selection and newIndex is the selection
				// itself; after the swap the moved filter sits at selectedIndex, which is then
				// selected again.
				int selectedIndex = GetSelectedFilter() + 1;
				int newIndex = selectedIndex-1;

				SwitchFilters(selectedIndex, newIndex);

				FiltersListView.Items[selectedIndex].Selected = true;
			}

			UpdateToolbar();
		}
		/// <summary>
		/// Applies the shared UI palette once the control is loaded.
		/// </summary>
		private void OnLoad(object sender, System.EventArgs e)
		{
			NUIManager.ApplyPalette(this);
		}		
		#endregion
	}
}
